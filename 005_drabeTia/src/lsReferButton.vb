''' <summary>
''' 参照ボタンControl
''' </summary>
''' <remarks></remarks>
Partial Public Class lsReferButton
    Inherits System.Windows.Forms.Button

    ''' <summary>
    ''' This is the default caption. Text is overridden to read this field, and its setter also
    ''' passes the value to the base Text.
    ''' </summary>
    Private vText As String = "参照"
    ''' <summary>
    ''' Text box that receives the chosen file path or folder path.
    ''' </summary>
    Private vTextBox As System.Windows.Forms.TextBox = Nothing
    ''' <summary>
    ''' Dialog shown on click; any CommonDialog can be assigned, but only the file and folder dialog
    ''' types write a result back.
    ''' </summary>
    Private vDialog As System.Windows.Forms.CommonDialog = Nothing

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' Chains to the parameterless constructor first so InitializeComponent runs before the
        ' button joins the container, which then disposes it together with its owner.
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
    ''' ボタンの表示文字列
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Property Text() As String
        Get
            Return vText
        End Get
        Set(ByVal value As String)
            vText = value
            MyBase.Text = value
        End Set
    End Property

    ''' <summary>
    ''' 選択結果を設定するテキストボックス
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TextBox() As System.Windows.Forms.TextBox
        Get
            Return vTextBox
        End Get
        Set(ByVal value As System.Windows.Forms.TextBox)
            vTextBox = value
        End Set
    End Property

    ''' <summary>
    ''' 表示するダイアログ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Dialog() As System.Windows.Forms.CommonDialog
        Get
            Return vDialog
        End Get
        Set(ByVal value As System.Windows.Forms.CommonDialog)
            vDialog = value
        End Set
    End Property

    ''' <summary>
    ''' クリック時にダイアログを表示し、選択結果をテキストボックスに設定する
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        ' Raising the base Click first lets Click subscribers run before the modal dialog opens.
        MyBase.OnClick(e)
        Try
            ' Both TextBox and Dialog must be set; if either is missing, the click ends silently.
            If vTextBox Is Nothing Then
                Exit Sub
            End If
            If vDialog Is Nothing Then
                Exit Sub
            End If

            ' Cancel, or any result other than OK, leaves the text box unchanged.
            If vDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' Each supported type is checked in turn. OpenFileDialog and SaveFileDialog give
                ' FileName, and FolderBrowserDialog gives SelectedPath. Any other CommonDialog,
                ' such as a color dialog, is shown but writes nothing.
                If TypeOf vDialog Is System.Windows.Forms.OpenFileDialog Then
                    vTextBox.Text = CType(vDialog, System.Windows.Forms.OpenFileDialog).FileName
                ElseIf TypeOf vDialog Is System.Windows.Forms.SaveFileDialog Then
                    vTextBox.Text = CType(vDialog, System.Windows.Forms.SaveFileDialog).FileName
                ElseIf TypeOf vDialog Is System.Windows.Forms.FolderBrowserDialog Then
                    vTextBox.Text = CType(vDialog, System.Windows.Forms.FolderBrowserDialog).SelectedPath
                End If
            End If
        Catch ex As Exception
            ' Errors from the dialog or from the text box assignment reach the caller of OnClick.
            Throw ex
        End Try
    End Sub

End Class
