Option Explicit On

''' <summary>
''' 追加お試し版の使用期限を過ぎたときの案内（frmMain.isAuthorized が表示し、focus は開始しない）。
''' frmAlertFinishedTrial の画面に追加お試しの題名を出す。
''' </summary>
Public Class frmAlertFinishedTrialAddition
    Inherits frmAlertFinishedTrial

    Private Sub frmAlertFinishedTrialAddition_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The fixed text never uses TimeLimit, unlike frmOvertime, so this screen shows no end
        ' date for the additional trial.
        Me.lblTitle.Text = "focusの追加お試し利用期間が終了しました"
    End Sub

End Class
