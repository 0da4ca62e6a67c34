Option Explicit On

''' <summary>
''' 追加お試し版の使用期限を過ぎたときの案内（frmMain.isAuthorized が表示し、focus は開始しない）。
''' </summary>
Public Class frmAlertFinishedTrialAddition

    Private Sub frmAlertFinishedTrialAddition_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'フォームタイトル設定
        Me.Text = getAplTitle()
    End Sub

End Class
