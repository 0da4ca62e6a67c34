' Tooltip component that mirrors each hint into a status-strip label. Whenever a tip is about to
' pop up, the text registered for the associated control is copied to StatusLabel, if one is
' assigned. The constructors and Dispose follow the designer pattern, and the container
' constructor registers the component so its owner disposes it.
Imports System.ComponentModel

Public Class lsToolTip
    Inherits ToolTip

    Private vStatusLabel As ToolStripStatusLabel = Nothing

    ''' <summary>
    ''' 必要なデザイナ変数です。
    ''' </summary>
    ''' <remarks></remarks>
    Private components As System.ComponentModel.IContainer

    Public Property StatusLabel() As ToolStripStatusLabel
        Get
            Return vStatusLabel
        End Get
        Set(ByVal value As ToolStripStatusLabel)
            vStatusLabel = value
        End Set
    End Property

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Windows.Forms クラス作成デザイナのサポートに必要です
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'この呼び出しは、コンポーネント デザイナで必要です。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' 使われているすべてのリソースをクリーンアップします。
    ''' </summary>
    ''' <param name="disposing">マネージ リソースを破棄する場合は True、破棄しない場合は False です。</param>
    ''' <remarks></remarks>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components is created in InitializeComponent and is disposed only on the managed
            ' path.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'メモ: 以下のプロシージャは、Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

    Private Sub lsToolTip_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles Me.Popup

        Try
            If vStatusLabel Is Nothing = False Then
                ' GetToolTip returns the text set for that control; any failure is swallowed, so
                ' the popup always proceeds.
                vStatusLabel.Text = Me.GetToolTip(e.AssociatedControl)
            End If
        Catch ex As Exception

        End Try

    End Sub
End Class
