<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.Drawing.ToolboxBitmapAttribute("E:\documents\90-tools\icons\VistaICO_Toolbar_Icons\ICO\Connected.i" & _
    "co")> _
Partial Class lsListView
    Inherits System.Windows.Forms.ListView

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.View = System.Windows.Forms.View.Details
        Me.FullRowSelect = True
        Me.HideSelection = False
        Me.GridLines = True
    End Sub

End Class
