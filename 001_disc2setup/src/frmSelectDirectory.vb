' Asks for a folder. The caller sets DataName, shown as the window title and prompt, and may
' preset SelectedPath. The user types or browses a path, and OK turns it into a path whose last
' folder is plsdt, then closes the form so the caller can read SelectedPath.
Option Strict On
Option Explicit On

Public Class frmSelectDirectory

    ''データ名
    Private vDataName As String = String.Empty
    Public Property DataName() As String
        Get
            Return Me.vDataName
        End Get
        Set(ByVal value As String)
            Me.vDataName = value
            Me.Text = Me.vDataName
            lblMessage.Text = Me.vDataName
        End Set
    End Property

    ''選択されたフォルダパス
    Private vSelectedPath As String = String.Empty
    Public Property SelectedPath() As String
        Get
            Return Me.vSelectedPath
        End Get
        Set(ByVal value As String)
            Me.vSelectedPath = value
            Me.txtPath.Text = Me.vSelectedPath
        End Set
    End Property

    ''' <summary>
    ''' 参照ボタンをクリックした場合に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベント引数</param>
    Private Sub btnRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRef.Click
        Try
            With Me.dlg
                ' The browser starts at the typed path; cancelling leaves the text unchanged, and
                ' any error is ignored.
                .SelectedPath = Me.txtPath.Text
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    txtPath.Text = .SelectedPath
                End If
            End With

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' OKボタンをクリックした場合に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベント引数</param>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim vDir As IO.DirectoryInfo = Nothing

        Try
            If Me.txtPath.Text.Trim() = String.Empty Then
                MessageBox.Show("保存するフォルダを指定してください。", "focus セットアップ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            ' Written to the field, not the property, so the text box keeps what was typed; if
            ' DirectoryInfo rejects the path, vSelectedPath already holds the raw text and the
            ' form stays open after the message.
            vSelectedPath = Me.txtPath.Text
            vDir = New System.IO.DirectoryInfo(vSelectedPath)
            ' For example, "D:\data" becomes "D:\data\plsdt", "D:\" becomes "D:\plsdt", and
            ' "D:\x\plsdt" is kept as is.
            If vDir.Name <> "plsdt" Then
                If vSelectedPath.EndsWith("\") = False Then
                    vSelectedPath = vSelectedPath & "\"
                End If
                vSelectedPath = vSelectedPath & "plsdt"
            End If

            Me.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "focus セットアップ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            vDir = DirectCast(DestroyObject(vDir), IO.DirectoryInfo)
        End Try
    End Sub
End Class
