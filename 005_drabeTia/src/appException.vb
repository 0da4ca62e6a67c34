' Carries an application message identified by a division letter and a three-digit number. It
' looks up the message text in a ResourceManager, then logs it and shows it in a Windows Forms
' message box. An instance built with the systemInfoItem and ResourceManager constructor is passed
' as pMsgInfo to the other constructors, and they copy its SystemInfo, MsgRm and LogItem. The
' division and number form a resource key such as W012, and the looked-up text has CRLF_MARK and
' REPLACE_MARK substituted, with any inner exception's text appended. getMessage frames that text
' with the number and the support contact, and showMessage logs and displays the result.
Imports drabeTia.util

Public Class appException
    Inherits Exception

    ''' <summary>
    ''' MSG_NUM_LEFT and MSG_NUM_RIGHT frame the number in the displayed header, so division Warning
    ''' with number 12 shows as &lt;&lt;W-012&gt;&gt;.
    ''' </summary>
    Public Const MSG_NUM_LEFT As String = "<<"
    Public Const MSG_NUM_RIGHT As String = ">>"
    ''' <summary>
    ''' Resource strings hold CRLF_MARK where a line break belongs, and getExceptionMessage turns it
    ''' into vbCrLf; REPLACE_MARK is the placeholder that the caller's pReplaceMessage replaces.
    ''' </summary>
    Public Const CRLF_MARK As String = "[[CRLF]]"
    Public Const REPLACE_MARK As String = "***"

    ''' <summary>
    ''' Holds the raw code given to the code-string constructor; key lookup and display read the
    ''' division and number fields below instead.
    ''' </summary>
    Private vErrorCode As String
    Private vErrorDiv As ERROR_DIV
    Private vErrorNum As Integer
    Private vSupportInfo As supportItem
    Private vMessage As String
    Private vIcon As MessageBoxIcon
    Private vButtons As MessageBoxButtons
    Private vMsgRm As System.Resources.ResourceManager
    ''' <summary>
    ''' Logger shared with the template instance; when it is Nothing, showMessage skips logging but
    ''' still shows the box.
    ''' </summary>
    Private vLogItem As logCtrl
    Private vSystemInfo As systemInfoItem
    ''' <summary>
    ''' Set by the constructors, but showMessage focuses the control passed to it, not this one.
    ''' </summary>
    Private vControl As Control

    Public Property ErrorCode() As String
        Get
            Return vErrorCode
        End Get
        Set(ByVal Value As String)
            vErrorCode = Value
        End Set
    End Property

    Public Property ErrorDiv() As ERROR_DIV
        Get
            Return vErrorDiv
        End Get
        Set(ByVal Value As ERROR_DIV)
            vErrorDiv = Value
        End Set
    End Property

    Public Property ErrorNum() As Integer
        Get
            Return vErrorNum
        End Get
        Set(ByVal Value As Integer)
            vErrorNum = Value
        End Set
    End Property

    Public Property SupportInfo() As supportItem
        Get
            Return vSupportInfo
        End Get
        Set(ByVal Value As supportItem)
            vSupportInfo = Value
        End Set
    End Property

    Public Property appMessage() As String
        Get
            Return vMessage
        End Get
        Set(ByVal Value As String)
            vMessage = Value
        End Set
    End Property

    Public Property Icon() As MessageBoxIcon
        Get
            Return vIcon
        End Get
        Set(ByVal Value As MessageBoxIcon)
            vIcon = Value
        End Set
    End Property

    Public Property Buttons() As MessageBoxButtons
        Get
            Return vButtons
        End Get
        Set(ByVal Value As MessageBoxButtons)
            vButtons = Value
        End Set
    End Property

    Public Property MsgRm() As System.Resources.ResourceManager
        Get
            Return vMsgRm
        End Get
        Set(ByVal Value As System.Resources.ResourceManager)
            vMsgRm = Value
        End Set
    End Property

    Public Property LogItem() As logCtrl
        Get
            Return vLogItem
        End Get
        Set(ByVal Value As logCtrl)
            vLogItem = Value
        End Set
    End Property
    ''' <summary>
    ''' Parses a four-character code such as W012 into a division and a number, then builds the
    ''' message. pMsgInfo must not be Nothing, because its SystemInfo and MsgRm are read first.
    ''' </summary>
    Public Sub New(ByVal pErrorCode As String, ByVal pIcon As MessageBoxIcon, ByVal pButtons As MessageBoxButtons, _
                    ByVal pMsgInfo As appException, _
                    Optional ByVal ex As Exception = Nothing, _
                    Optional ByVal pReplaceMessage As String = "", _
                    Optional ByVal pSupportInfo As supportItem = Nothing, _
                    Optional ByVal pControl As Control = Nothing)

        ' Delegating first resets every field to its default. An early Exit Sub below therefore
        ' leaves ErrorCode set but the division Information, number 0, an empty message and no
        ' logger.
        Me.New(pMsgInfo.SystemInfo, pMsgInfo.MsgRm)

        Dim lErrorDiv As ERROR_DIV = ERROR_DIV.Information
        Dim lErrorNum As Integer = 0

        vErrorCode = pErrorCode

        '***** エラーコードのチェック
        If pErrorCode.Length <> 4 Then
            ' Reached for any length other than four, e.g. E12 or W0123; it shows an error box and
            ' abandons construction without throwing.
            System.Windows.Forms.MessageBox.Show("メッセージを特定できません。[" & pErrorCode & "]", "error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' The letters are searched anywhere in the code, tried in the order E, I, W, Q, so the
        ' first of these found decides the division; showMessage's parsing reads only the first
        ' character.
        If pErrorCode.IndexOf("E") >= 0 Then
            lErrorDiv = ERROR_DIV.Critical
        ElseIf pErrorCode.IndexOf("I") >= 0 Then
            lErrorDiv = ERROR_DIV.Information
        ElseIf pErrorCode.IndexOf("W") >= 0 Then
            lErrorDiv = ERROR_DIV.Warning
        ElseIf pErrorCode.IndexOf("Q") >= 0 Then
            lErrorDiv = ERROR_DIV.Question
        Else
            System.Windows.Forms.MessageBox.Show("メッセージを特定できません。[" & pErrorCode & "]", "error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If


        ' The characters after the first must pass IsNumeric, so W012 yields 12; a value like I1.5
        ' also passes, and CInt rounds it to 2.
        If IsNumeric(pErrorCode.Substring(1)) = False Then
            System.Windows.Forms.MessageBox.Show("メッセージを特定できません。[" & pErrorCode & "]", "error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Else
            lErrorNum = CInt(pErrorCode.Substring(1))
        End If

        vErrorDiv = lErrorDiv
        vErrorNum = lErrorNum
        vSupportInfo = pSupportInfo
        vIcon = pIcon
        vButtons = pButtons
        ' getExceptionMessage reads vErrorDiv and vErrorNum, so both must be assigned before this
        ' call.
        vMessage = getExceptionMessage().Replace(REPLACE_MARK, pReplaceMessage)

        ' An inner appException adds its bare appMessage directly with no line break; any other
        ' exception goes through getExMessage, which adds a line break and the exception's
        ' Message.
        If ex IsNot Nothing Then
            If TypeOf ex Is appException Then
                vMessage &= CType(ex, appException).appMessage
            Else
                vMessage &= getExMessage(ex)
            End If
        End If

        ' The logger comes from the template, so every message built from it shares that logCtrl
        ' instance.
        vLogItem = pMsgInfo.LogItem
        vControl = pControl
    End Sub


    ''' <summary>
    ''' Works like the code-string constructor but takes the division and number directly, so no
    ''' validation or error box occurs. A non-appException inner exception gets two line breaks
    ''' before its text: one here and one from getExMessage.
    ''' </summary>
    Public Sub New(ByVal pErrorDiv As ERROR_DIV, ByVal pErrorNum As Integer, ByVal pIcon As MessageBoxIcon, ByVal pButtons As MessageBoxButtons, _
                    ByVal pMsgInfo As appException, _
                    Optional ByVal ex As Exception = Nothing, _
                    Optional ByVal pReplaceMessage As String = "", _
                    Optional ByVal pSupportInfo As supportItem = Nothing, _
                    Optional ByVal pControl As Control = Nothing)

        Me.New(pMsgInfo.SystemInfo, pMsgInfo.MsgRm)

        vErrorDiv = pErrorDiv
        vErrorNum = pErrorNum
        vSupportInfo = pSupportInfo
        vIcon = pIcon
        vButtons = pButtons
        vMessage = getExceptionMessage().Replace(REPLACE_MARK, pReplaceMessage)

        If ex IsNot Nothing Then
            If TypeOf ex Is appException Then
                vMessage &= vbCrLf & CType(ex, appException).appMessage
            Else
                vMessage &= vbCrLf & getExMessage(ex)
            End If
        End If

        vLogItem = pMsgInfo.LogItem
        vControl = pControl
    End Sub

    ''' <summary>
    ''' Base constructor: sets every field to its default, then stores the system info and resource
    ''' manager. An instance built only this way is what the other constructors take as pMsgInfo.
    ''' </summary>
    Public Sub New(ByVal pSystemInfo As systemInfoItem, ByVal pMsgRm As System.Resources.ResourceManager)
        MyBase.New()

        vErrorCode = String.Empty
        vErrorDiv = ERROR_DIV.Information
        vErrorNum = 0
        vSupportInfo = Nothing
        vMessage = String.Empty
        vIcon = MessageBoxIcon.Information
        vButtons = MessageBoxButtons.OK
        vMsgRm = Nothing
        vLogItem = Nothing
        vSystemInfo = Nothing
        vControl = Nothing

        vSystemInfo = pSystemInfo
        vMsgRm = pMsgRm
    End Sub

    ''' <summary>
    ''' Builds the resource key from the division letter and the number padded to three digits. For
    ''' example, Critical 5 gives E005 and number 1234 gives E1234. It returns that resource string
    ''' with CRLF_MARK expanded to line breaks.
    ''' </summary>
    Private Function getExceptionMessage() As String
        Dim tMsgId As System.Text.StringBuilder = Nothing

        Try
            tMsgId = New System.Text.StringBuilder
            tMsgId.Append(getErrorDiv())
            tMsgId.Append(vErrorNum.ToString("000"))

            ' Without a resource manager, a fixed English notice becomes the message text instead
            ' of throwing.
            If vMsgRm Is Nothing Then
                Return "resource manager is nothing."
            End If

            Return MsgRm.GetString(tMsgId.ToString).Replace(CRLF_MARK, vbCrLf)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Composes the display text: a header like &lt;&lt;E-005&gt;&gt;, a line break, then the
    ''' message body. When support info is set, it adds a contact sentence naming vSupportInfo.Name,
    ''' a blank line and its getSupportInfo text. Any exception while building yields an empty
    ''' string.
    ''' </summary>
    Public Function getMessage() As String
        Dim lMsg As System.Text.StringBuilder = Nothing
        Try
            lMsg = New System.Text.StringBuilder
            lMsg.Append(MSG_NUM_LEFT)
            lMsg.Append(getErrorDiv())
            lMsg.Append("-")
            lMsg.Append(vErrorNum.ToString("000"))
            lMsg.Append(MSG_NUM_RIGHT)

            lMsg.Append(vbCrLf)
            lMsg.Append(vMessage)

            If vSupportInfo IsNot Nothing Then
                lMsg.Append(vbCrLf)
                ' The sentence is split in two so the support party's Name sits between its
                ' halves.
                lMsg.Append("このメッセージの内容を控えたうえ、")
                lMsg.Append(vSupportInfo.Name)
                lMsg.Append("までご連絡ください。")
                lMsg.Append(vbCrLf)
                lMsg.Append(vbCrLf)
                lMsg.Append(vSupportInfo.getSupportInfo)
            End If

            Return lMsg.ToString
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Maps the division to its key letter; any value outside the four enum members gives U, which
    ''' none of the code parsers here accept.
    ''' </summary>
    Private Function getErrorDiv() As String
        Select Case ErrorDiv
            Case ERROR_DIV.Information
                Return "I"
            Case ERROR_DIV.Warning
                Return "W"
            Case ERROR_DIV.Critical
                Return "E"
            Case ERROR_DIV.Question
                Return "Q"
            Case Else
                Return "U"
        End Select
    End Function

    ''' <summary>
    ''' Reconfigures this instance from a four-character code and shows it at once. Validation
    ''' matches the code-string constructor, except that only the first character selects the
    ''' division.
    ''' </summary>
    Public Overloads Function showMessage(ByVal pErrorCode As String, _
        ByVal pIcon As MessageBoxIcon, _
        ByVal pButtons As MessageBoxButtons, _
        ByVal pMsgInfo As appException, _
        Optional ByVal ex As Exception = Nothing, _
        Optional ByVal pReplaceMessage As String = "", _
        Optional ByVal pSupportInfo As supportItem = Nothing, _
        Optional ByVal pControl As Control = Nothing) As DialogResult

        Dim lErrorDiv As ERROR_DIV = ERROR_DIV.Information
        Dim lErrorNum As Integer = 0

        '***** エラーコードのチェック
        If pErrorCode.Length <> 4 Then
            ' Returning without a value here and at the other exits yields DialogResult.None.
            System.Windows.Forms.MessageBox.Show("メッセージを特定できません。[" & pErrorCode & "]", "error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Function
        End If

        Select Case pErrorCode.Substring(0, 1)
            Case "E"
                lErrorDiv = ERROR_DIV.Critical
            Case "I"
                lErrorDiv = ERROR_DIV.Information
            Case "W"
                lErrorDiv = ERROR_DIV.Warning
            Case "Q"
                lErrorDiv = ERROR_DIV.Question
            Case Else
                System.Windows.Forms.MessageBox.Show("メッセージを特定できません。[" & pErrorCode & "]", "error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Function
        End Select


        If IsNumeric(pErrorCode.Substring(1)) = False Then
            System.Windows.Forms.MessageBox.Show("メッセージを特定できません。[" & pErrorCode & "]", "error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Function
        Else
            lErrorNum = CInt(pErrorCode.Substring(1))
        End If

        vErrorDiv = lErrorDiv
        vErrorNum = lErrorNum
        vSupportInfo = pSupportInfo
        vIcon = pIcon
        vButtons = pButtons
        ' Inner exception text always goes through getExMessage here, so an appException adds its
        ' full framed getMessage, not just its appMessage.
        vMessage = getExceptionMessage().Replace(REPLACE_MARK, pReplaceMessage)

        If ex IsNot Nothing Then
            vMessage &= getExMessage(ex)
        End If
        Return showMessage(pControl)
    End Function

    ''' <summary>
    ''' Logs and then shows the current state. Logging needs vLogItem: Information, Warning and
    ''' Critical map to the matching log levels, and Question messages are not logged. The box shows
    ''' getMessage, is titled with vSystemInfo.getAplTitle and defaults to Button1.
    ''' </summary>
    Public Overloads Function showMessage(Optional ByVal pControl As Control = Nothing) As DialogResult
        Dim rValue As DialogResult
        Dim tMessage As String = String.Empty
        Dim tLogAlign As logCtrl.LOG_ALIGN = logCtrl.LOG_ALIGN.Info

        Try
            If vLogItem IsNot Nothing Then

                tMessage = Message.Replace(vbCrLf, " ")
                Select Case ErrorDiv
                    Case appException.ERROR_DIV.Information
                        tLogAlign = logCtrl.LOG_ALIGN.Info
                    Case appException.ERROR_DIV.Warning
                        tLogAlign = logCtrl.LOG_ALIGN.Warning
                    Case appException.ERROR_DIV.Critical
                        tLogAlign = logCtrl.LOG_ALIGN.Critical
                End Select


                If ErrorDiv <> ERROR_DIV.Question Then
                    ' The log line puts the code before the full getMessage text, e.g. W-012
                    ' followed by <<W-012>>, the line break and the body.
                    vLogItem.Write(tLogAlign, getErrorDiv() & "-" & vErrorNum.ToString("000") & " " & getMessage)
                End If
            End If

            ' Focus moves to the given control before the modal box, but only when that control is
            ' a tab stop.
            If Not (pControl Is Nothing) Then
                If pControl.TabStop = True Then
                    pControl.Focus()
                End If
            End If

            rValue = System.Windows.Forms.MessageBox.Show(getMessage, vSystemInfo.getAplTitle, Buttons, Icon, MessageBoxDefaultButton.Button1)

        Catch ex As Exception
            ' A failure in logging or display is reported in a separate error box, and the method
            ' then returns DialogResult.None because rValue was never assigned.
            System.Windows.Forms.MessageBox.Show("メッセージ表示時にエラーが発生しました。" & vbCrLf & ex.Message, vSystemInfo.getAplTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return rValue
    End Function

    ''' <summary>
    ''' Division-and-number variant: sets the state without validation and shows it, resolving the
    ''' text through this instance's own MsgRm, logger and system info.
    ''' </summary>
    Public Overloads Function showMessage(ByVal pErrorDiv As ERROR_DIV, _
                                            ByVal pErrorNum As Integer, _
                                                ByVal pIcon As MessageBoxIcon, _
                                                ByVal pButtons As MessageBoxButtons, _
                                                ByVal pMsgInfo As appException, _
                                                Optional ByVal ex As Exception = Nothing, _
                                                Optional ByVal pReplaceMessage As String = "", _
                                                Optional ByVal pSupportInfo As supportItem = Nothing, _
                                                Optional ByVal pControl As Control = Nothing) As DialogResult

        vErrorDiv = pErrorDiv
        vErrorNum = pErrorNum
        vSupportInfo = pSupportInfo
        vIcon = pIcon
        vButtons = pButtons
        vMessage = getExceptionMessage().Replace(REPLACE_MARK, pReplaceMessage)

        If ex IsNot Nothing Then
            vMessage &= getExMessage(ex)
        End If
        Return showMessage(pControl)

    End Function

    ''' <summary>
    ''' Returns the inner exception's text on a new line: the full framed getMessage for an
    ''' appException, otherwise the exception's Message.
    ''' </summary>
    Public Function getExMessage(ByVal ex As Exception) As String
        If TypeOf ex Is appException Then
            Return vbCrLf & CType(ex, appException).getMessage
        Else
            Return vbCrLf & ex.Message
        End If
    End Function
    ''' <summary>
    ''' The member order fixes their integer values at 0 to 3; Information, value 0, is the default
    ''' that every constructor starts from.
    ''' </summary>
    Public Enum ERROR_DIV As Integer
        Information
        Warning
        Critical
        Question
    End Enum

    Public Property SystemInfo() As systemInfoItem
        Get
            Return vSystemInfo
        End Get
        Set(ByVal Value As systemInfoItem)
            vSystemInfo = Value
        End Set
    End Property

    Public Property Control() As Control
        Get
            Return vControl
        End Get
        Set(ByVal Value As Control)
            vControl = Value
        End Set
    End Property
End Class
