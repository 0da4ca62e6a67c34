' Application exception that carries a severity, a number, display text and message-box settings,
' and can format and show itself. The constructor or the seven-argument showMessage fills the
' properties and appends the text of an inner exception. getMessage builds a header such as
' <<E-012>> from getErrorDiv and ErrorNum, then the text, then contact details when support is
' required. The parameterless showMessage writes a one-line entry to oLog, except for Question,
' and then shows getMessage in a MessageBox titled by getAplTitle.
Option Explicit On
Option Strict On

Public Class et7Exception
  Inherits System.Exception

  'エラー区分
  Public Enum ERROR_DIV
    Information
    Warning
    Critical
    Question
  End Enum

  'エラー番号（呼び出し元が番号を名前で渡すもの）
  Public Enum ERROR_CD
    ''' <summary>
    ''' ErrorNum is formatted as "000" in headers and logs, so 382 shows as 382 and 5 as 005.
    ''' </summary>
    SUBJECT_LOAD_ERROR = 382
    RESULT_LOAD_ERROR = 383
  End Enum

  '<< ERROR_DIV + "-" + 000 >>

  Private vErrorDiv As ERROR_DIV = ERROR_DIV.Information
  Private vErrorNum As Integer = 0
  Private vIsRequireSupport As Boolean = False
  Private vMessage As String = String.Empty
  Private vIcon As MessageBoxIcon = MessageBoxIcon.Information
  Private vButtons As MessageBoxButtons = MessageBoxButtons.OK

  Public Property ErrorDiv() As ERROR_DIV
    Get
      Return vErrorDiv
    End Get
    Set(ByVal value As ERROR_DIV)
      vErrorDiv = value
    End Set
  End Property

  Public Property ErrorNum() As Integer
    Get
      Return vErrorNum
    End Get
    Set(ByVal value As Integer)
      vErrorNum = value
    End Set
  End Property

  Public Property IsRequireSupport() As Boolean
    Get
      Return vIsRequireSupport
    End Get
    Set(ByVal value As Boolean)
      vIsRequireSupport = value
    End Set
  End Property

  Public Property et7Message() As String
    Get
      Return Me.vMessage
    End Get
    Set(ByVal value As String)
      Me.vMessage = value
    End Set
  End Property

  Public Property Icon() As MessageBoxIcon
    Get
      Return vIcon
    End Get
    Set(ByVal value As MessageBoxIcon)
      vIcon = value
    End Set
  End Property

  Public Property Buttons() As MessageBoxButtons
    Get
      Return vButtons
    End Get
    Set(ByVal value As MessageBoxButtons)
      vButtons = value
    End Set
  End Property

  Public Sub New()
    MyBase.New()
  End Sub

  Public Sub New(ByVal pErrorDiv As ERROR_DIV,
                  ByVal pErrorNum As Integer,
                  Optional ByVal pIsRequireSupport As Boolean = False,
                  Optional ByVal pMessage As String = "",
                  Optional ByVal pIcon As MessageBoxIcon = MessageBoxIcon.Information,
                  Optional ByVal pButtons As MessageBoxButtons = MessageBoxButtons.OK,
                  Optional ByVal ex As Exception = Nothing)

    ' The inner exception is not handed to the base Exception; only its text is appended to
    ' et7Message. An et7Exception contributes its own et7Message, and any other exception the text
    ' returned by getExMessage.
    Me.New()

    Me.ErrorDiv = pErrorDiv
    Me.ErrorNum = pErrorNum
    Me.IsRequireSupport = pIsRequireSupport
    Me.vIcon = pIcon
    Me.vButtons = pButtons
    Me.et7Message = pMessage
    If ex IsNot Nothing Then
      If TypeOf ex Is et7Exception Then
        Me.et7Message = Me.et7Message & CType(ex, et7Exception).et7Message
      Else
        Me.et7Message = Me.et7Message & getExMessage(ex)
      End If
    End If

  End Sub

  Public Function getMessage() As String

    Dim sb As System.Text.StringBuilder = Nothing

    Try
      sb = New System.Text.StringBuilder
      ' Example: Warning with ErrorNum 7 gives the first line <<W-007>>, with et7Message on the
      ' next line.
      sb.Append("<<")
      sb.Append(getErrorDiv)
      sb.Append("-")
      sb.Append(Me.ErrorNum.ToString("000"))
      sb.Append(">>")

      sb.Append(vbCrLf)
      sb.Append(Me.et7Message)

      ' The contact block is appended only when IsRequireSupport is True.
      If Me.IsRequireSupport = True Then
        sb.Append(vbCrLf)
        sb.Append("このメッセージの内容を控えたうえ、")
        sb.Append("サンプル教材センター")
        sb.Append("までご連絡ください。")
        sb.Append(vbCrLf)
        sb.Append(vbCrLf)
        sb.Append("サンプル教材センター" & vbCrLf &
                  "　　TEL　 　 00-0000-0000" & vbCrLf &
                  "　　FAX　 　 00-0000-0001" & vbCrLf &
                  "    営業時間 平日10:00～18:00（土・日祝祭日除く）")
      End If

      Return sb.ToString

    Catch ex As Exception
      Return String.Empty
    End Try
  End Function

  ''' <summary>
  ''' Maps the severity to the letter used in headers and logs; a value outside the four enum
  ''' members gives U.
  ''' </summary>
  Private Function getErrorDiv() As String
    Select Case Me.ErrorDiv
      Case ERROR_DIV.Information
        Return "I"
      Case ERROR_DIV.Warning
        Return "W"
      Case ERROR_DIV.Critical
        Return "E"
      Case ERROR_DIV.Question
        Return "Q"
    End Select
    Return "U"
  End Function

  Public Function showMessage() As DialogResult

    Dim ret As MsgBoxResult = MsgBoxResult.Ok
    Dim msgb As String = String.Empty
    Dim alg As focus.utils.logCtrl.LOG_ALIGN = utils.logCtrl.LOG_ALIGN.laInfo

    Try

      ' Logging happens only when oLog has been set. Line breaks in the text become spaces, so
      ' each entry stays on one line.
      If oLog IsNot Nothing Then

        msgb = Me.et7Message.Replace(vbCrLf, " ")
        ' Question has no log level here and is excluded below; any other unlisted value keeps the
        ' initial laInfo.
        Select Case Me.ErrorDiv
          Case ERROR_DIV.Information
            alg = utils.logCtrl.LOG_ALIGN.laInfo
          Case ERROR_DIV.Warning
            alg = utils.logCtrl.LOG_ALIGN.laWarning
          Case ERROR_DIV.Critical
            alg = utils.logCtrl.LOG_ALIGN.laCritical
        End Select
        If Me.ErrorDiv <> ERROR_DIV.Question Then
          ' Entry example: Critical with number 12 writes "E-012 " followed by the flattened text.
          oLog.Write(alg, Me.getErrorDiv & "-" & Me.ErrorNum.ToString("000") & " " & msgb)
        End If

      End If

      Return MessageBox.Show(Me.getMessage, getAplTitle(), Me.Buttons, Me.Icon, MessageBoxDefaultButton.Button1)

    Catch ex As Exception
      MessageBox.Show("メッセージ表示時にグローバルエラーが発生しました。" & vbCrLf & ex.Message,
                      getAplTitle,
                      MessageBoxButtons.OK,
                      MessageBoxIcon.Error)
    End Try

  End Function

  Public Function showMessage(ByVal pErrorDiv As ERROR_DIV,
                  ByVal pErrorNum As Integer,
                  ByVal pIsRequireSupport As Boolean,
                  ByVal pMessage As String,
                  ByVal pIcon As MessageBoxIcon,
                  ByVal pButtons As MessageBoxButtons,
                  Optional ByVal ex As Exception = Nothing) As DialogResult

    ' Overwrites every display property of this instance before showing it. Unlike the
    ' constructor, the inner exception's text always comes from getExMessage, even for an
    ' et7Exception.
    Me.ErrorDiv = pErrorDiv
    Me.ErrorNum = pErrorNum
    Me.IsRequireSupport = pIsRequireSupport
    Me.et7Message = pMessage
    If ex IsNot Nothing Then
      Me.et7Message = Me.et7Message & getExMessage(ex)
    End If
    Me.Icon = pIcon
    Me.Buttons = pButtons

    Return Me.showMessage

  End Function

  ''' <summary>
  ''' Shows a message that has no number of its own (shown as 000).
  ''' </summary>
  Public Function showMessage(ByVal pErrorDiv As ERROR_DIV,
                  ByVal pMessage As String,
                  ByVal pIcon As MessageBoxIcon,
                  ByVal pButtons As MessageBoxButtons,
                  ByVal ex As Exception) As DialogResult

    ' Number 0 is shown as 000, and the support block is turned off.
    Return Me.showMessage(pErrorDiv, 0, False, pMessage, pIcon, pButtons, ex)

  End Function

End Class
