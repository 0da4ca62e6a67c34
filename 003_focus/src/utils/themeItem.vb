' Loads a visual theme from the m_appearance table and applies its colours and grid font to a
' control tree. getThemeInfo reads the selected theme code from m_config. It then calls
' getAppData, which fills the colours, the logo paths, and the message, image and sound for each
' of the four result cases, and turns relative sound names into paths under the focus sounds
' folder. setTheme later walks a control recursively, painting container backgrounds, flat button
' borders and list fonts, and does nothing when AppCode is 0. Failures surface as et7Exception
' warnings whose text says the Windows default colours will be used.
Imports System.Data.OleDb

Namespace utils
''' <summary>
''' テーマに関する項目を管理するための項目
''' </summary>
''' <remarks></remarks>
Public Class themeItem
    ''' <summary>
    ''' Code 0 means no theme: getAppData skips the colour columns for it, and setTheme leaves
    ''' controls untouched.
    ''' </summary>
    Private vAppCode As Integer = 0
    Private vName As String = String.Empty
    ''' <summary>
    ''' Colours here are ARGB integers, turned into Color values with Color.FromArgb when they are
    ''' applied.
    ''' </summary>
    Private vBack As Integer = 0
    Private vForeLabel As Integer = 0
    Private vForeButton As Integer = 0
    Private vBorderButton As Integer = 0
    ''' <summary>
    ''' This is the point size that setTheme uses for ListBox and ListView fonts, so it must be
    ''' above 0 once a theme is applied.
    ''' </summary>
    Private vGridSize As Integer = 0
    ''' <summary>
    ''' Logo paths are stored as read; unlike the sounds, they are not joined to a base folder.
    ''' </summary>
    Private vLogoPathS As String = String.Empty
    Private vLogoPathP As String = String.Empty
    ''' <summary>
    ''' Each result case has its own message, image and sound, which getAppData fills from the
    ''' matching comment_, image_ and sound_ columns.
    ''' </summary>
    Private vPerfectMessage As String = String.Empty
    Private vPerfectImage As String = String.Empty
    Private vPerfectSound As String = String.Empty
    Private vPassedMessage As String = String.Empty
    Private vPassedImage As String = String.Empty
    Private vPassedSound As String = String.Empty
    Private vRejectedMessage As String = String.Empty
    Private vRejectedImage As String = String.Empty
    Private vRejectedSound As String = String.Empty
    Private vLearningMessage As String = String.Empty
    Private vLearningImage As String = String.Empty
    Private vLearningSound As String = String.Empty

    Private vSubItems As System.Collections.ArrayList = Nothing

    Public Const DEFAULT_PERFECT_MESSAGE As String = "You Win!! 満点です。"
    Public Const DEFAULT_PASSED_MESSAGE As String = "You Win!! 合格です。"
    Public Const DEFAULT_REJECTED_MESSAGE As String = "You Lose!! 合格できませんでした。"
    Public Const DEFAULT_LEARNING_MESSAGE As String = ""

    Public Const DEFAULT_PERFECT_SOUND As String = "perfect.wav"
    Public Const DEFAULT_PASSED_SOUND As String = "passed.wav"
    Public Const DEFAULT_REJECTED_SOUND As String = "rejected.wav"
    Public Const DEFAULT_LEARNING_SOUND As String = "learning.wav"

    Const DEFAULT_PERFECT_IMAGE As String = "fireworks.gif"
    Const DEFAULT_PASSED_IMAGE As String = "fireworks.gif"
    Const DEFAULT_REJECTED_IMAGE As String = "ghost.gif"
    Const DEFAULT_NOT_JUDGE_SOUND As String = "next.wav"

    Const DEFAULT_FONT_SIZE As Single = 11

    ''' <summary>
    ''' テーマID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AppCode() As Integer
        Get
            Return vAppCode
        End Get
        Set(ByVal value As Integer)
            vAppCode = value
        End Set
    End Property

    ''' <summary>
    ''' テーマ名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Name() As String
        Get
            Return vName
        End Get
        Set(ByVal value As String)
            vName = value
        End Set
    End Property

    ''' <summary>
    ''' 背景色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Back() As Integer
        Get
            Return vBack
        End Get
        Set(ByVal value As Integer)
            vBack = value
        End Set
    End Property

    ''' <summary>
    ''' ラベル色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ForeLabel() As Integer
        Get
            Return vForeLabel
        End Get
        Set(ByVal value As Integer)
            vForeLabel = value
        End Set
    End Property

    ''' <summary>
    ''' ボタン内の色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ForeButton() As Integer
        Get
            Return vForeButton
        End Get
        Set(ByVal value As Integer)
            vForeButton = value
        End Set
    End Property

    ''' <summary>
    ''' ボタン・枠色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property BorderButton() As Integer
        Get
            Return vBorderButton
        End Get
        Set(ByVal value As Integer)
            vBorderButton = value
        End Set
    End Property

    ''' <summary>
    ''' グリッド文字サイズ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property GridSize() As Integer
        Get
            Return vGridSize
        End Get
        Set(ByVal value As Integer)
            vGridSize = value
        End Set
    End Property

    ''' <summary>
    ''' ロゴパス(スクリーン)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LogoPathS() As String
        Get
            Return vLogoPathS
        End Get
        Set(ByVal value As String)
            vLogoPathS = value
        End Set
    End Property

    ''' <summary>
    ''' ロゴパス(印刷)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LogoPathP() As String
        Get
            Return vLogoPathP
        End Get
        Set(ByVal value As String)
            vLogoPathP = value
        End Set
    End Property

    ''' <summary>
    ''' 完全勝利の場合のメッセージ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PerfectMessage() As String
        Get
            Return vPerfectMessage
        End Get
        Set(ByVal value As String)
            vPerfectMessage = value
        End Set
    End Property

    ''' <summary>
    ''' 完全勝利の場合に出力する画像
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PerfectImage() As String
        Get
            Return vPerfectImage
        End Get
        Set(ByVal value As String)
            vPerfectImage = value
        End Set
    End Property

    ''' <summary>
    ''' 完全勝利の場合に出力する音
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PerfectSound() As String
        Get
            Return vPerfectSound
        End Get
        Set(ByVal value As String)
            vPerfectSound = value
        End Set
    End Property

    ''' <summary>
    ''' 合格の場合のメッセージ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PassedMessage() As String
        Get
            Return vPassedMessage
        End Get
        Set(ByVal value As String)
            vPassedMessage = value
        End Set
    End Property

    ''' <summary>
    ''' 合格の場合に出力する画像
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PassedImage() As String
        Get
            Return vPassedImage
        End Get
        Set(ByVal value As String)
            vPassedImage = value
        End Set
    End Property

    ''' <summary>
    ''' 合格の場合に出力する音
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PassedSound() As String
        Get
            Return vPassedSound
        End Get
        Set(ByVal value As String)
            vPassedSound = value
        End Set
    End Property

    ''' <summary>
    ''' 不合格の場合のメッセージ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RejectedMessage() As String
        Get
            Return vRejectedMessage
        End Get
        Set(ByVal value As String)
            vRejectedMessage = value
        End Set
    End Property

    ''' <summary>
    ''' 不合格の場合に出力する画像
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RejectedImage() As String
        Get
            Return vRejectedImage
        End Get
        Set(ByVal value As String)
            vRejectedImage = value
        End Set
    End Property

    ''' <summary>
    ''' 不合格の場合に出力する音
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RejectedSound() As String
        Get
            Return vRejectedSound
        End Get
        Set(ByVal value As String)
            vRejectedSound = value
        End Set
    End Property

    ''' <summary>
    ''' 学習モードのメッセージ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LearningMessage() As String
        Get
            Return vLearningMessage
        End Get
        Set(ByVal value As String)
            vLearningMessage = value
        End Set
    End Property

    ''' <summary>
    ''' 学習モードの画像
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LearningImage() As String
        Get
            Return vLearningImage
        End Get
        Set(ByVal value As String)
            vLearningImage = value
        End Set
    End Property

    ''' <summary>
    ''' 学習モードの音声
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LearningSound() As String
        Get
            Return vLearningSound
        End Get
        Set(ByVal value As String)
            vLearningSound = value
        End Set
    End Property

    ''' <summary>
    ''' New
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' new
    ''' </summary>
    ''' <param name="pAppCode"></param>
    ''' <param name="pName"></param>
    ''' <param name="pBack"></param>
    ''' <param name="pForeLabel"></param>
    ''' <param name="pForeButton"></param>
    ''' <param name="pBorderButton"></param>
    ''' <param name="pGridSize"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal pAppCode As Integer, ByVal pName As String, ByVal pBack As Integer, ByVal pForeLabel As Integer, ByVal pForeButton As Integer, ByVal pBorderButton As Integer, ByVal pGridSize As Integer)
        ' Fills the code, name, colours and grid size only; the logos, messages, images and sounds
        ' stay empty until getAppData runs.
        Me.AppCode = pAppCode
        Me.Name = pName
        Me.Back = pBack
        Me.ForeLabel = pForeLabel
        Me.ForeButton = pForeButton
        Me.BorderButton = pBorderButton
        Me.GridSize = pGridSize
    End Sub

    ''' <summary>
    ''' ID指定でテーマデータの取得
    ''' </summary>
    ''' <param name="pAppCode"></param>
    ''' <param name="pConn"></param>
    ''' <remarks></remarks>
    Public Sub getAppData(ByVal pAppCode As Integer, ByVal pConn As OleDbConnection)
        Dim oCmd As OleDbCommand = Nothing
        Dim oDr As OleDbDataReader = Nothing

        Try
            oCmd = pConn.CreateCommand()
            ' OleDb matches parameters by order, so the one parameter added below fills this
            ' single placeholder.
            oCmd.CommandText = "SELECT * FROM m_appearance WHERE app_code = @p_app_code "
            oCmd.Parameters.Add(New OleDbParameter("p_app_code", pAppCode))
            oDr = oCmd.ExecuteReader()

            ' Only the first matching row is used, so a later row with the same code is ignored.
            If oDr.Read Then
                Me.AppCode = getDataFromDataReader(oDr, "app_code", False, 0)
                Me.Name = getDataFromDataReader(oDr, "name", True, String.Empty)

                ' Tests the requested code, not the stored one. For code 0 the colours keep their
                ' earlier values, which are 0 on a new instance, while the name, logos and
                ' messages still load.
                If pAppCode <> 0 Then
                    Me.Back = getDataFromDataReader(oDr, "back", False, 0)
                    Me.ForeLabel = getDataFromDataReader(oDr, "fore_label", False, 0)
                    Me.ForeButton = getDataFromDataReader(oDr, "fore_button", False, 0)
                    Me.BorderButton = getDataFromDataReader(oDr, "border_button", False, 0)
                    Me.GridSize = getDataFromDataReader(oDr, "grid_size", False, 0)
                End If
                Me.LogoPathS = getDataFromDataReader(oDr, "logo_path_scrn", True, String.Empty)
                Me.LogoPathP = getDataFromDataReader(oDr, "logo_path_print", True, String.Empty)

                Me.PerfectMessage = getDataFromDataReader(oDr, "comment_perfect", True, String.Empty)
                Me.PerfectSound = getDataFromDataReader(oDr, "sound_perfect", True, String.Empty)
                Me.PerfectImage = getDataFromDataReader(oDr, "image_perfect", True, String.Empty)
                Me.PassedMessage = getDataFromDataReader(oDr, "comment_passed", True, String.Empty)
                Me.PassedSound = getDataFromDataReader(oDr, "sound_passed", True, String.Empty)
                Me.PassedImage = getDataFromDataReader(oDr, "image_passed", True, String.Empty)
                Me.RejectedMessage = getDataFromDataReader(oDr, "comment_rejected", True, String.Empty)
                Me.RejectedSound = getDataFromDataReader(oDr, "sound_rejected", True, String.Empty)
                Me.RejectedImage = getDataFromDataReader(oDr, "image_rejected", True, String.Empty)
                Me.LearningMessage = getDataFromDataReader(oDr, "comment_learning", True, String.Empty)
                Me.LearningSound = getDataFromDataReader(oDr, "sound_learning", True, String.Empty)
                Me.LearningImage = getDataFromDataReader(oDr, "image_learning", True, String.Empty)

                '音ファイルパスの正規化
                vPerfectSound = getRelatedPath(vPerfectSound, getWindowsDrive() & "\focus\sounds")
                ' The backing fields are overwritten after the properties were set, so the stored
                ' sounds become full paths. For example, passed.wav becomes the drive's
                ' \focus\sounds\passed.wav, and an empty entry stays empty.
                vPassedSound = getRelatedPath(vPassedSound, getWindowsDrive() & "\focus\sounds")
                vRejectedSound = getRelatedPath(vRejectedSound, getWindowsDrive() & "\focus\sounds")
                vLearningSound = getRelatedPath(vLearningSound, getWindowsDrive() & "\focus\sounds")
            Else
                ' A missing row raises code 7, while any other failure below becomes code 8; both
                ' are warnings.
                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 7, False, "テーマデータの取得に失敗しました。Windowsデフォルトの配色で動作します。", MessageBoxIcon.Warning)
            End If
        Catch ex1 As et7Exception
            ' Rethrown as is, so the code 7 raised above is not rewrapped as code 8 by the next
            ' Catch.
            Throw ex1
        Catch ex As Exception
            ' The original message is appended after a line break, so the warning keeps the
            ' underlying cause.
            Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 8, False, "テーマデータの取得に失敗しました。Windowsデフォルトの配色で動作します。" & vbCrLf & ex.Message, MessageBoxIcon.Warning)
        Finally
            ' Runs on every path, including the thrown ones, so the reader and command are
            ' released before the exception leaves.
            DestroyDB(oDr, oCmd)
        End Try
    End Sub

    ''' <summary>
    ''' 音ファイルに関する相対パスを取得する
    ''' </summary>
    ''' <param name="pFileName">ファイル名</param>
    ''' <returns>相対パス</returns>
    ''' <remarks></remarks>
    Public Function getRelatedPath(ByVal pFileName As String, ByVal pBasePath As String) As String
        Try
            ' An empty name stays empty instead of turning into the bare folder path with a
            ' trailing backslash.
            If pFileName = String.Empty Then
                Return String.Empty
            Else
                ' A colon is taken as the sign of an absolute path with a drive letter. Example:
                ' with the base C:\focus\sounds, passed.wav gives C:\focus\sounds\passed.wav,
                ' while D:\a.wav is returned unchanged.
                If pFileName.IndexOf(":") < 0 Then
                    Return pBasePath & "\" & pFileName
                Else
                    Return pFileName
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' なんの判定とも関係のない音の場所を返す
    ''' </summary>
    ''' <returns>解答判定不能音声パス</returns>
    ''' <remarks></remarks>
    Public Function getNotJudgeSound() As String
        ' Not taken from the theme, so every theme plays the same file from the sounds folder on
        ' the Windows drive.
        Return getWindowsDrive() & "\focus\sounds\next.wav"
    End Function

    ''' <summary>
    ''' コントロールに関する項目を取得する
    ''' </summary>
    ''' <param name="pConn"></param>
    ''' <param name="f"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getSubItem(ByVal pConn As OleDbConnection, ByVal f As Form) As System.Collections.ArrayList
        Dim oCmd As OleDbCommand = Nothing
        Dim oDr As OleDbDataReader = Nothing
        Dim oSubItemList As System.Collections.ArrayList = Nothing
        Dim oSubItem As themeSubItem = Nothing
        Dim iColor_Font As Integer = 0
        Dim iColor_Border As Integer = 0

        Try
            ' System colours read at call time are the fallbacks used when a row gives no font or
            ' back colour.
            iColor_Font = Color.FromKnownColor(KnownColor.WindowText).ToArgb()
            iColor_Border = Color.FromKnownColor(KnownColor.WindowFrame).ToArgb()

            oCmd = pConn.CreateCommand

            ' Rows match on the theme code and the form's Name, so settings are kept per form and
            ' per theme.
            oCmd.CommandText = "SELECT * FROM m_control_app WHERE app_code = @p_app_code AND form_name = @p_form_name"
            ' The command is reassigned from each call, and the parameters are added in the order
            ' of their placeholders, which OleDb requires.
            oCmd = setDbParameter(oCmd, "p_app_code", AppCode)
            oCmd = setDbParameter(oCmd, "p_form_name", f.Name)

            oDr = oCmd.ExecuteReader

            oSubItemList = New System.Collections.ArrayList

            ' Builds one themeSubItem per row, in reader order; no rows gives an empty list, never
            ' Nothing.
            While oDr.Read()
                oSubItem = New themeSubItem
                oSubItem.FormName = f.Name
                ' This value is later compared with Control.Name, so it must match the control's
                ' Name exactly.
                oSubItem.ControlName = getDataFromDataReader(oDr, "control_name", False, String.Empty)
                ' The stored integer is read as ARGB, so an alpha byte of 0 would give a
                ' transparent colour.
                oSubItem.FontColor = Color.FromArgb(getDataFromDataReader(oDr, "font_color", True, iColor_Font))
                ' Falls back to 11 points, the same value as DEFAULT_FONT_SIZE.
                oSubItem.FontSize = getDataFromDataReader(oDr, "font_size", True, 11)
                ' The fallback for back_color is the WindowFrame colour read above.
                oSubItem.BackColor = Color.FromArgb(getDataFromDataReader(oDr, "back_color", True, iColor_Border))

                oSubItemList.Add(oSubItem)
            End While

            ' Finally still runs after this Return, so the reader is closed before the list
            ' reaches the caller.
            Return oSubItemList
        Catch ex1 As et7Exception
            Throw ex1
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(oDr, oCmd)
        End Try
    End Function

    ''' <summary>
    ''' フォームにテーマを適用する
    ''' </summary>
    ''' <param name="f"></param>
    ''' <remarks></remarks>
    Public Sub setTheme(ByVal f As Control)
        Dim c As Control
        Dim oFont As Font = Nothing

        Try
            ' Code 0 leaves the whole control tree unchanged, including nested children.
            If AppCode = 0 Then
                Exit Sub
            Else
                ' Only these container types take the theme background. Any other control keeps
                ' its own, though its children are still reached by the recursion below.
                If TypeOf f Is Form OrElse _
                   TypeOf f Is StatusStrip OrElse _
                   TypeOf f Is TabPage OrElse _
                   TypeOf f Is TabControl Then

                    ' The same colour goes to every matched container, from the form itself down
                    ' to nested tab pages.
                    f.BackColor = Color.FromArgb(Me.Back)

                End If

                For Each c In f.Controls
                    ' Labels take this empty branch, so they are neither recoloured nor searched
                    ' for children.
                    If TypeOf c Is System.Windows.Forms.Label Then
                    ElseIf TypeOf c Is lsFlatButton.lsFlatButton Then
                        ' The cast to Button throws unless lsFlatButton derives from Button; such
                        ' a failure would surface as warning code 9.
                        CType(c, System.Windows.Forms.Button).FlatStyle = FlatStyle.Flat
                        ' The border comes from BorderButton; the button's text colour and
                        ' background are not changed here.
                        CType(c, System.Windows.Forms.Button).FlatAppearance.BorderColor = Color.FromArgb(BorderButton)
                    ElseIf TypeOf c Is System.Windows.Forms.ListBox OrElse _
                           TypeOf c Is System.Windows.Forms.ListView Then
                        ' Builds a new Font from the parent's family at GridSize points. A
                        ' GridSize of 0 or less makes the Font constructor throw, which becomes
                        ' code 9.
                        oFont = New Font(f.Font.FontFamily, Me.GridSize, FontStyle.Regular)
                        c.Font = oFont
                    ElseIf c.HasChildren Then
                        ' Recursion applies the same rules at any depth, for example to a panel
                        ' inside a tab page. An et7Exception from an inner call passes through
                        ' unchanged.
                        setTheme(c)
                    End If
                Next
            End If
        Catch ex1 As et7Exception
            Throw ex1
        Catch ex As Exception
            ' Any other failure becomes warning code 9, with the original message after a line
            ' break.
            Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 9, False, "テーマ情報の設定に失敗しました。" & vbCrLf & ex.Message, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' テーマに関する項目を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getThemeInfo(ByVal pConn As OleDbConnection) As themeItem
        Dim oSubItem As themeSubItem = Nothing
        Dim oThemeItem As themeItem = Nothing
        Dim oCmd As OleDbCommand = Nothing
        Dim oDr As OleDbDataReader = Nothing

        Try
            ' A new instance starts at code 0, which is also the result when m_config has no row.
            oThemeItem = New themeItem

            '現在選択中のメニュー情報を取得する
            oCmd = pConn.CreateCommand()
            ' Only the first row of m_config is read; with no row, the code stays 0.
            oCmd.CommandText = "SELECT app_code FROM m_config "
            oDr = oCmd.ExecuteReader()

            If oDr.Read Then
                oThemeItem.AppCode = getDataFromDataReader(oDr, "app_code", True, 0)
            End If

            ' Called even for code 0, so a theme row with code 0 must exist in m_appearance or
            ' code 7 is raised.
            oThemeItem.getAppData(oThemeItem.AppCode, pConn)

            getThemeInfo = oThemeItem
        Catch ex1 As et7Exception
            Throw ex1
        Catch ex As Exception
            ' Unlike getAppData, this wrapper does not append ex.Message, so only the general text
            ' reaches the caller.
            Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 8, False, "テーマデータの取得に失敗しました。", MessageBoxIcon.Warning)
        Finally
            ' Closes the m_config reader, which stays open while getAppData runs its own query on
            ' the same connection.
            DestroyDB(oDr, oCmd)
        End Try
    End Function

    ''' <summary>
    ''' テーマに関する項目を取得する
    ''' </summary>
    ''' <param name="subItems"></param>
    ''' <param name="c"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getSubItemByControl(ByVal subItems As System.Collections.ArrayList, ByVal c As Control) As themeSubItem
        Try
            ' Linear search: the first entry whose ControlName equals the control's Name wins.
            ' Each element must be a themeSubItem, or the loop's cast throws.
            For Each oSubItem As themeSubItem In subItems
                If oSubItem.ControlName = c.Name Then
                    Return oSubItem
                End If
            Next

            ' Nothing tells the caller that no per-control setting exists for this control.
            Return Nothing
        Catch ex1 As et7Exception
            Throw ex1
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
End Namespace
