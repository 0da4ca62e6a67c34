''' <summary>
''' A wait dialog that runs an external program while hiding the form that opened it. On its first
''' activation in waitForProcessingPDF mode it hides TriggerForm and passes ExecPath and Args to
''' util.getProcessExitCode. The result is stored in ReturnCode, TriggerForm is shown again unless
''' IsContinualHide is set, and the dialog closes itself. WndProc also sets the shared quit flag
''' when a WM_COPYDATA message carries "quit"; that flag is acted on only inside the Activated
''' handler. In waitForFormShow mode both paths are skipped, so the form simply stays open until
''' btnQuit is clicked.
''' </summary>
Public Class frmWait

    Public Enum SHOW_MODE As Integer
        waitForProcessingPDF = 0
        waitForFormShow = 1
    End Enum

    ''' <summary>
    ''' Mirrors the Win32 COPYDATASTRUCT so that WndProc can unpack a WM_COPYDATA lParam with
    ''' GetLParam; lpData is declared as String so the payload can be compared directly with "quit".
    ''' </summary>
    Public Structure COPYDATASTRUCT
        Dim dwData As IntPtr
        Dim cbData As Integer
        Dim lpData As String
    End Structure

#Region " Win32 APIフラグ "


    Public Const WM_COPYDATA As Int32 = 74
    Public Const WM_USER As Int32 = &H400

#End Region

    Dim mystr As COPYDATASTRUCT = New COPYDATASTRUCT ' IntPtr型の文字列置き場
    Dim mytype As Type = mystr.GetType() 'ポインタから構造体に以降するためのタイプ

    ''' <summary>
    ''' 実行ファイルのパス
    ''' </summary>
    Private vExecPath As String = String.Empty

    ''' <summary>
    ''' 起動引数
    ''' </summary>
    Private vArgs As String = String.Empty

    ''' <summary>
    ''' 呼び出し元
    ''' </summary>
    Private vTriggerForm As Form = Nothing


    ''' <summary>
    ''' 処理結果終了コード
    ''' </summary>
    Private vReturnCode As Integer = -1

    ''' <summary>
    ''' 呼び出し状態
    ''' </summary>
    Private vIsCalled As Boolean = False

    ''' <summary>
    ''' 終了したか
    ''' </summary>
    Private vIsQuit As Boolean = False

    ''' <summary>
    ''' 表示モード
    ''' </summary>
    Private vShowMode As SHOW_MODE = SHOW_MODE.waitForProcessingPDF

    ''' <summary>
    ''' 呼び出し後非表示にするか
    ''' </summary>
    Private vIsContinualHide As Boolean = False


#Region " プロパティ一覧 "
    Public Property ExecPath() As String
        Get
            Return vExecPath
        End Get
        Set(value As String)
            vExecPath = value
        End Set
    End Property

    Public Property Args() As String
        Get
            Return vArgs
        End Get
        Set(value As String)
            'スペースがある場合は全体をダブルクォーテーションで囲う
            If (value.IndexOf(" ") >= 0) Then
                vArgs = util.getAppendedDoubleQuote(value)
            Else
                vArgs = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stays at its initial -1 until the external program has returned in frmWait_Activated.
    ''' </summary>
    Public Property ReturnCode() As Integer
        Get
            Return vReturnCode
        End Get
        Set(value As Integer)
            vReturnCode = value
        End Set
    End Property


    Public Property TriggerForm() As Form
        Get
            Return vTriggerForm
        End Get
        Set(value As Form)
            vTriggerForm = value
        End Set
    End Property


    Public Property ShowMode() As SHOW_MODE
        Get
            Return vShowMode
        End Get
        Set(value As SHOW_MODE)
            vShowMode = value
        End Set
    End Property

    Public Property IsContinualHide() As Boolean
        Get
            Return vIsContinualHide
        End Get
        Set(value As Boolean)
            vIsContinualHide = value
        End Set
    End Property

#End Region

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        'イベントの処理前に、基本クラスの処理が行われる
        MyBase.WndProc(m)

        Try
            ' MyBase.WndProc has already handled the message above, so returning here only skips
            ' the quit check in this mode.
            If Me.ShowMode = SHOW_MODE.waitForFormShow Then Exit Sub

            If m.Msg = WM_COPYDATA Then

                mystr = m.GetLParam(mytype)


                '中身がquitなら時
                If (mystr.lpData = "quit") Then
                    Me.vIsQuit = True
                End If

            End If

        Catch ex As System.Exception
            ' A message that cannot be unpacked is treated like a "quit" request.
            vIsQuit = True
        End Try


    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Try
            Me.Close()
        Catch ex As Exception
            '特に何もしない
        End Try

    End Sub

    Private Sub frmWait_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            Application.DoEvents()
            If Me.ShowMode = SHOW_MODE.waitForFormShow Then Exit Sub

            ' Activated fires every time the form regains focus; vIsCalled ensures that the
            ' program is launched only on the first activation.
            If (vIsCalled = False) Then
                vIsCalled = True
                vTriggerForm.Hide()

                Application.DoEvents()

                Me.ReturnCode = util.getProcessExitCode(ExecPath, Args)
                Me.vIsQuit = True
            End If

            If (vIsQuit) Then
                ' Because vIsQuit was just set above, the first activation restores the caller and
                ' closes the dialog in the same pass.
                If Not (vIsContinualHide) Then vTriggerForm.Visible = True
                btnQuit_Click(sender, e)
            End If
        Catch ex As appException
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

End Class
