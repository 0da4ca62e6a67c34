' Wait dialog that, once activated in waitForProcessingPDF mode, hides TriggerForm and runs
' getProcessExitCode with ExecPath and Args. It stores the result in ReturnCode and then closes.
' TriggerForm must be set before the form is shown, or the Activated handler fails. A WM_COPYDATA
' message whose text is "quit" also sets the quit flag. The Activated handler checks that flag to
' make the trigger form visible again, unless IsContinualHide is set, and to close. In
' waitForFormShow mode both the message check and the Activated work are skipped.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Public Class frmWait
#Region "Win32 API"
    <StructLayout(LayoutKind.Sequential)> _
        Structure COPYDATASTRUCT
        ''' <summary>
        ''' A pointer-sized field keeps the layout matching the Win32 structure on both 32-bit and
        ''' 64-bit builds.
        ''' </summary>
        Dim dwData As IntPtr ' ここではintとしない点に注意
        Dim cbData As Integer
        ''' <summary>
        ''' The sender's buffer is read as a null-terminated ANSI string.
        ''' </summary>
        <MarshalAs(UnmanagedType.LPStr)> Dim lpData As String
    End Structure
    Public Const WM_COPYDATA As Integer = &H4A
    Public Const WM_USER As Integer = &H400
#End Region
    Dim mystr As New COPYDATASTRUCT
    ''' <summary>
    ''' Cached so WndProc can pass it to GetLParam for each message.
    ''' </summary>
    Private mytype As Type = mystr.GetType()
#Region "Enum"
    Public Enum SHOW_MODE
        waitForProcessingPDF
        waitForFormShow
    End Enum
#End Region
#Region "メンバー変数"
    Private vExecPath As String = String.Empty
    Private vArgs As String = String.Empty
    Private vTriggerForm As Form = Nothing
    ''' <summary>
    ''' Stays -1 until getProcessExitCode has returned.
    ''' </summary>
    Private vReturnCode As Integer = -1
    ''' <summary>
    ''' Activated fires every time the form regains focus, so this flag makes the program run only
    ''' once.
    ''' </summary>
    Private vIsCalled As Boolean = False
    Private vIsQuit As Boolean = False
    Private vShowMode As SHOW_MODE = SHOW_MODE.waitForProcessingPDF
    Private vIsContinualHide As Boolean = False
#End Region
#Region "Public Property"
    Public Property ExecPath() As String
        Set(ByVal value As String)
            Me.vExecPath = value
        End Set
        Get
            ExecPath = vExecPath
        End Get
    End Property
    Public Property Args() As String
        Set(ByVal value As String)
            ' A value containing a space is passed through getAppendedDoubleQuote before it is
            ' stored; other values are stored as given.
            If value.IndexOf(" ") >= 0 Then
                Me.vArgs = getAppendedDoubleQuote(value)
            Else
                Me.vArgs = value
            End If
        End Set
        Get
            Args = vArgs
        End Get
    End Property
    Public Property ReturnCode() As Integer
        Set(ByVal value As Integer)
            Me.vReturnCode = value
        End Set
        Get
            ReturnCode = vReturnCode
        End Get
    End Property
    Public Property TriggerForm() As Form
        Set(ByVal value As Form)
            Me.vTriggerForm = value
        End Set
        Get
            TriggerForm = vTriggerForm
        End Get
    End Property
    Public Property ShowMode() As SHOW_MODE
        Set(ByVal value As SHOW_MODE)
            Me.vShowMode = value
        End Set
        Get
            ShowMode = vShowMode
        End Get
    End Property
    Public Property IsContinualHide() As Boolean
        Set(ByVal value As Boolean)
            Me.vIsContinualHide = value
        End Set
        Get
            IsContinualHide = vIsContinualHide
        End Get
    End Property
#End Region

    '**********************************************
    '
    '   WndProc
    '
    '**********************************************
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' The base handler runs first so normal window processing is unaffected by the checks
        ' below.
        MyBase.WndProc(m)
        Try
            If Me.ShowMode = SHOW_MODE.waitForFormShow Then
                Exit Sub
            End If

            If m.Msg <> WM_COPYDATA Then
                Exit Sub
            End If

            ' GetLParam copies the structure that lParam points to, including the marshalled
            ' string.
            Me.mystr = CType(m.GetLParam(mytype), COPYDATASTRUCT)

            If mystr.lpData = "quit" Then
                vIsQuit = True
            End If
        Catch ex As Exception
            ' Any failure while reading the message is treated as a quit request.
            vIsQuit = True
        End Try
    End Sub

    '************************************************
    '
    '   イベントプロシージャ
    '
    '************************************************


    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Try
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub


    Private Sub frmWait_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Try
            Application.DoEvents()
            If Me.ShowMode = SHOW_MODE.waitForFormShow Then
                Exit Sub
            End If
            If vIsCalled = False Then
                vIsCalled = True

                '入力フォームを隠す
                vTriggerForm.Hide()

                Application.DoEvents()

                ' vIsQuit is set only after getProcessExitCode returns.
                ReturnCode = getProcessExitCode(ExecPath, Args)

                vIsQuit = True

            End If
            ' The flag can also come from an earlier WM_COPYDATA "quit", in which case a later
            ' activation makes the trigger form visible again and closes the form.
            If vIsQuit = True Then
                If vIsContinualHide = False Then
                    vTriggerForm.Visible = True
                End If
                btnQuit_Click(sender, e)
            End If

        Catch et7ex As et7Exception
            ' Errors are rethrown to the caller rather than swallowed like elsewhere in these
            ' forms.
            Throw et7ex
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

End Class
