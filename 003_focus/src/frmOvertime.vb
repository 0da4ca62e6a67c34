Option Explicit On

''' <summary>
''' 使用期限を過ぎたときの案内（frmMain.isAuthorized が期限日を TimeLimit に渡して表示し、focus は
''' 開始しない）。frmAlertFinishedTrial の画面に期限日入りの題名を出す。
''' </summary>
Public Class frmOvertime
    Inherits frmAlertFinishedTrial

    Private Sub frmOvertime_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.lblTitle.Text = "focusの使用期限（" & Me.TimeLimit.ToString("yyyy/MM/dd") & "）を過ぎました"
    End Sub

End Class
