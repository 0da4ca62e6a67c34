Imports System.Data.OleDb

Public Class frmLogin

	Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
		oMsg = New et7Exception()

		' When Validate reports False the handler leaves before the cursor or button is changed,
		' so there is nothing to restore.
		If Validate() = False Then Exit Sub

		Me.Cursor = Cursors.WaitCursor
		btnLogin.Enabled = False
		Try

			' The shared conn is passed in so that ConnectToMDB closes and disposes any earlier
			' connection; the new connection it returns replaces conn.
			conn = modDB.ConnectToMDB(conn, String.Concat(System.Windows.Forms.Application.StartupPath, modCommon.FILE_PASS_DB))
			oSys = New contructs.Contruct()
			oSys.isGetData()

			oUser = New users.userInfo(tbxUserId.Text.Trim(), tbxPwd.Text)
			' Exit Sub skips the Catch blocks, so the cursor and button are restored here and the
			' form stays open for another try.
			If oUser.isExists(conn) = False Then
				Me.Cursor = Cursors.Arrow
				btnLogin.Enabled = True
				Exit Sub
			End If
			oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "Login User:[" & oUser.UserID & "] " & oUser.UserName)

			Me.Cursor = Cursors.Arrow
			' The form closes only after the user was found and the login was logged.
			Me.Close()
		Catch ex As et7Exception
			ex.showMessage()
			btnLogin.Enabled = True
			Me.Cursor = Cursors.Arrow
			Exit Sub
		Catch ex As Exception
			oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 25, False, "ログイン処理中にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
			btnLogin.Enabled = True
			Me.Cursor = Cursors.Arrow
			Exit Sub
		End Try

	End Sub

	Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
		Me.Close()
	End Sub
End Class
