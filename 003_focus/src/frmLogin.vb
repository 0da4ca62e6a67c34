Imports System.Data.OleDb

Public Class frmLogin

	Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
		oMsg.ClearMessage()

		If Validate() = False Then Exit Sub

		Me.Cursor = Cursors.WaitCursor
		btnLogin.Enabled = False
		Try

			conn = modDB.ConnectToMDB(conn, String.Concat(System.Windows.Forms.Application.StartupPath, modCommon.FILE_PASS_DB))
			oSys = New contructs.Contruct(conn)
			oSys.PrepareData(conn)

			oUser = New users.userInfo()
			If oUser.Login(tbxUserId.Text.Trim(), tbxPwd.Text, conn) = False Then
				Me.Cursor = Cursors.Arrow
				btnLogin.Enabled = True
				Exit Sub
			End If
			oLog.saveLog(utils.logCtrl.LogKind.Info, "Login User:[" & oUser.iId.ToString & "] " & oUser.sName & ":" & oUser.sMail)

			Me.Cursor = Cursors.Arrow
			Me.Close()
		Catch ex As et7Exception
			oMsg.ShowMessage(ex)
			btnLogin.Enabled = True
			Me.Cursor = Cursors.Arrow
			Exit Sub
		Catch ex As Exception
			oMsg.ShowMessage(ex)
			btnLogin.Enabled = True
			Me.Cursor = Cursors.Arrow
			Exit Sub
		End Try

	End Sub

	Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
		Me.Close()
	End Sub
End Class
