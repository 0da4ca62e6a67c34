' Shows a notice dialog whose title, support name and support phone number come from shared helper
' functions on load, and which closes when OK is pressed. The e-mail link opens the mail program
' using the label's own text as the address, and it reports failures through the message routines
' instead of letting them escape. TimeLimit only keeps a date set by the caller, and nothing in
' this form reads it.
Option Explicit On 

Public Class frmAlertFinishedTrial

    'お試し使用期限
    Private vTimeLimit As Date = Nothing

    '****************************************************************************
    '* Name             :frmAlert_Load
    '* Description      :フォームのLoadイベント
    '*                   
    '****************************************************************************
    Private Sub frmAlert_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The wait cursor is set before the helpers run and restored in Finally, so it returns
            ' to Default even when a helper throws.
            Me.Cursor = Cursors.WaitCursor

            'フォームタイトル設定
            Me.Text = getAplTitle()

            'サポート名設定
            Me.lblEsupportTitle.Text = getSupportName(False)
            '電話番号設定
            Me.lblTel.Text = getEsupportTel(False)
        Catch ex As et7Exception

            Throw ex

        Catch ex As Exception

            Throw ex

        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    '****************************************************************************
    '* Name             :btnOK_Click
    '* Description      :ボタン押下時処理
    '*                   
    '****************************************************************************
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Try

            ' Any exception raised while closing is swallowed, so this click never passes an error
            ' on.
            Me.Close()

        Catch ex As Exception

        End Try


    End Sub

    '****************************************************************************
    '* Name             :lblEmail_LinkClicked
    '* Description      :「email」クリック時
    '*                   
    '****************************************************************************
    Private Sub lblEmail_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblEmail.LinkClicked
        Try
            ' The address is built from the displayed text, so changing the label's Text changes
            ' where the mail is addressed.
            Call StartByLinkLabel(Me.lblEmail, "mailto:" & Me.lblEmail.Text)
        Catch ex As et7Exception
            '例外ハンドル
            ex.showMessage()
        Catch ex As Exception
            ' Any other exception is shown as a warning with an exclamation icon and an OK button,
            ' and the original exception is passed along.
            oMsg.showMessage(et7Exception.ERROR_DIV.Warning, 56, False, _
                                "メールプログラムの呼び出しに失敗しました。", MessageBoxIcon.Exclamation, MessageBoxButtons.OK, ex)

        End Try
    End Sub

#Region " プロパティ"

    '****************************************************************************
    '* Name             :TimeLimit
    '* Description      :プロパティ 
    '*                   
    '****************************************************************************
    Public Property TimeLimit() As Date
        Get
            Return vTimeLimit
        End Get
        Set(ByVal Value As Date)
            vTimeLimit = Value
        End Set
    End Property

#End Region

End Class
