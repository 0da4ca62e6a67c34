' Collects an install ID typed into two fixed-length boxes and, after the user confirms, uses it
' to create initial data in the default Access database. Pressing OK first normalizes and
' length-checks both boxes, then joins them and passes the key to createVxd. createVxd looks up a
' Contruct record, shows its license ID for confirmation and records the creation date. The shared
' oMsg and oLog objects are set up on Load and the log is disposed on close, so Load must run
' before any message is shown. The miss counter field is written to a per-user registry value on
' every exit from createVxd.
#Region ""

Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Text

#End Region

Public Class frmMain

#Region "private member variable"
    ''' <summary>
    ''' Set to True on the first idle tick after Load; OnIdle returns early once it is set.
    ''' </summary>
    Private vIsShown As Boolean = False
    ''' <summary>
    ''' Written to the registry by createVxd's Finally block and reset to 0 after a successful
    ''' creation.
    ''' </summary>
    Private vMissCount As Integer = 0
#End Region

#Region "event processing"
    Private Sub txt1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt1.TextChanged
        ' Once the first box holds MaxLength characters, focus jumps to the second box so the ID
        ' can be typed without tabbing.
        If Me.txt1.Text.Length >= Me.txt1.MaxLength Then
            Me.txt2.Focus()
        End If
    End Sub

    Private Sub txt2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt2.TextChanged
        ' A full second box moves focus to OK, so Enter can submit straight away.
        If Me.txt2.Text.Length >= Me.txt2.MaxLength Then
            Me.btnOK.Focus()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            ' The form closes only on Yes; any other answer leaves it open, and any exception from
            ' the dialog is swallowed.
            If oMsg.showMessage(et7Exception.ERROR_DIV.Warning, "キャンセルするとFocus KTの起動に必要な初期データが作成されません。" & vbCrLf & "初期データの作成を中断しますか？", MessageBoxIcon.Exclamation, MessageBoxButtons.YesNo, Nothing) = Windows.Forms.DialogResult.Yes Then
                Me.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' メッセージクラス
        oMsg = New et7Exception
        ' ログ（Contruct が書き込む）
        If oLog Is Nothing Then oLog = New utils.logCtrl(getWindowsDrive() & PATH_SEPARATOR & LOG_PATH, LOG_NAME)
        Me.Text = getAplTitle()
        ' OnIdle runs on every idle period of the application; the vIsShown flag limits its work
        ' to the first one.
        AddHandler Application.Idle, AddressOf OnIdle
    End Sub

    Private Sub frmMain_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' ログを閉じる（logCtrl は Dispose で書き出す）
        Try
            ' If oLog is already Nothing, the Dispose call fails and the error is ignored.
            oLog.Dispose()
            oLog = Nothing
        Catch ex As Exception

        End Try
    End Sub

    Private Sub OnIdle(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If Me.vIsShown = True Then
                Exit Sub
            End If
            Me.vIsShown = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            ' Validation failures arrive as et7Exception, which shows its own message, and any
            ' other exception gets a generic critical message. In both cases createVxd is not
            ' called.
            Me.checkInput()
        Catch ex As et7Exception
            ex.showMessage()
            Exit Sub
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
            Exit Sub
        End Try

        Try
            ' The key is the two parts joined without a separator, so "ABCD" and "EFGH" give
            ' "ABCDEFGH".
            Me.createVxd(Me.txt1.Text.Trim.ToUpper & Me.txt2.Text.Trim.ToUpper)
        Catch ex As et7Exception
            ex.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Sub

    Private Sub checkInput()
        Try
            ' Writing the normalized text back raises TextChanged again, which can move focus when
            ' a box is full; the Focus calls below override that on failure.
            Me.txt1.Text = Me.txt1.Text.Trim.ToUpper
            Me.txt2.Text = Me.txt2.Text.Trim.ToUpper

            ' A box is valid only when its trimmed text fills MaxLength. Shorter input focuses
            ' that box and throws a warning, and the first box is checked before the second.
            If Me.txt1.Text.Trim.Length < Me.txt1.MaxLength Then
                Me.txt1.Focus()
                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 0, False, "インストールIDを正しく入力してください。", MessageBoxIcon.Exclamation, MessageBoxButtons.OK, Nothing)
            End If

            If Me.txt2.Text.Trim.Length < Me.txt2.MaxLength Then
                Me.txt2.Focus()
                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 0, False, "インストールIDを正しく入力してください。", MessageBoxIcon.Exclamation, MessageBoxButtons.OK, Nothing)
            End If
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 有効なライセンスキーの場合、DBのVXD関連のDBにレコードを登録する
    ''' </summary>
    ''' <param name="pInitKey">ライセンスキー文字列（ハイフン連結なし）</param>
    ''' <remarks></remarks>
    Private Sub createVxd(ByVal pInitKey As String)
        Dim oConnection As OleDbConnection = Nothing
        Dim oCons As contructs.Contruct = Nothing
        Dim oSb As StringBuilder = Nothing
        Dim oSbLicenseID As StringBuilder = Nothing

        Try
            ' 待機中カーソルに切替
            Me.Cursor = Cursors.WaitCursor

            ' データベースパスにアクセス
            oConnection = ConnectToMDB(oConnection, getDefaultMdbPath)

            ' Nothing means no data matches the key; the user is warned and the method exits, but
            ' the Finally block still runs.
            oCons = contructs.Contruct.getNewContruct(oConnection, pInitKey)

            ' 該当データがない場合
            If oCons Is Nothing Then
                oSb = New StringBuilder
                oSb.Append("入力されたインストールIDに該当するデータはありません。")

                ' 警告を表示して終了
                oMsg.showMessage(et7Exception.ERROR_DIV.Warning, oSb.ToString, MessageBoxIcon.Exclamation, _
                    MessageBoxButtons.OK, Nothing)
                Exit Sub
            End If

            oSbLicenseID = New StringBuilder
            oSbLicenseID.Append("Focus KT ライセンスIDは以下の通りです。よろしいですか？")
            oSbLicenseID.Append(vbCrLf)
            oSbLicenseID.Append(vbCrLf)
            oSbLicenseID.Append(oCons.getUserLicenseID)

            ' Any answer other than Yes stops here without writing anything.
            If oMsg.showMessage(et7Exception.ERROR_DIV.Question, oSbLicenseID.ToString, MessageBoxIcon.Question, _
                MessageBoxButtons.YesNo, Nothing) <> Windows.Forms.DialogResult.Yes Then
                Exit Sub
            End If

            ' DB/VXD追加処理
            If oCons.isSetData Then

                ' DBに登録する
                oCons.setCreateDate(oConnection, pInitKey)
                oMsg.showMessage(et7Exception.ERROR_DIV.Information, "初期データの作成が完了しました。", MessageBoxIcon.Information, MessageBoxButtons.OK, Nothing)

                Me.vMissCount = 0
                ' Closing raises FormClosed, which disposes the log.
                Me.Close()
            End If
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            Try
                ' This runs on every exit path, including exceptions, and its own failures are
                ' ignored so they do not replace the exception being rethrown.
                Me.setMissCount(Me.vMissCount)
            Catch ex As Exception

            End Try

            ' 待機中カーソル解除
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' ミス回数取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getMissCount() As Integer
        Dim oRegKey As Microsoft.Win32.RegistryKey = Nothing

        Try
            oRegKey = getUserRegistory("Settings\Value")

            ' Reads the default unnamed value of Settings\Value and falls back to 0 if the key is
            ' missing, unreadable or not numeric.
            getMissCount = CInt(oRegKey.GetValue("", 0))
        Catch ex As Exception
            getMissCount = 0
        End Try
    End Function

    ''' <summary>
    ''' ミス回数記録
    ''' </summary>
    ''' <param name="pValue"></param>
    ''' <remarks></remarks>
    Private Sub setMissCount(ByVal pValue As Integer)
        Dim oRegKey As Microsoft.Win32.RegistryKey = Nothing

        Try
            oRegKey = getUserRegistory("Settings\Value")

            ' The count is stored as a string in the default value, and getMissCount converts it
            ' back with CInt.
            oRegKey.SetValue("", pValue.ToString, Microsoft.Win32.RegistryValueKind.String)
        Catch ex As Exception

        End Try
    End Sub
#End Region
End Class
