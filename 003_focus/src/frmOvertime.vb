Option Explicit On

''' <summary>
''' 使用期限を過ぎたときの案内（frmMain.isAuthorized が期限日を渡して表示し、focus は開始しない）。
''' </summary>
Public Class frmOvertime

    '使用期限
    Private vTimeLimit As Date = Nothing

    Public Property TimeLimit() As Date
        Get
            Return vTimeLimit
        End Get
        Set(ByVal Value As Date)
            vTimeLimit = Value
        End Set
    End Property

    Private Sub frmOvertime_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'フォームタイトル設定
        Me.Text = getAplTitle()
        '使用期限の表示
        Me.lblTitle.Text = "focusの使用期限（" & vTimeLimit.ToString("yyyy/MM/dd") & "）を過ぎました"
    End Sub

End Class
