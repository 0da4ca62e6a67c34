' Lets the user pick a feedback test and some of the students who took it, then opens the
' individual review window for that selection. On load the test list is filled, each row holding
' its fbTestItem in Tag, and selecting a test refills the student list from that test's tested
' students, each row holding a studentItem. Checking students turns the Start button on, and the
' guide label is recomputed after nearly every change to show the next required step. Start hands
' the chosen test and the checked students to frmFBPerson, and this form stays hidden until that
' dialog returns.
Imports focus.feedbacks
Imports focus.forms.modFormCommon
Imports focus.forms
Imports focus.modPublic

Public Class frmFBPersonStart
    Private Sub frmFBClassStart_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            'キャンセルの場合は閉じない
            e.Cancel = forms.modFormCommon.FinalizeForm(Me, e)
        Catch ex As Exception
            'その他例外
        End Try
    End Sub

    Private Sub frmFBClassStart_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The cursor is reset in Finally, so it never stays busy when initialization throws
            ' out of the Load handler.
            Me.Cursor = Cursors.WaitCursor

            'フォームコントロールをセットアップ
            InitializeForm(Me, "個人での復習 - スタート", conn, True)

            '画面を初期化
            Me.localInitializeForm()
        Catch et7Ex As et7Exception
            'アプリケーション例外
            Throw et7Ex
        Catch ex As Exception
            'その他例外
            Throw ex
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Fills the tests, focuses the list, and sets the Start button; the guide is shown in Finally
    ''' so the label is current even when the refresh fails.
    ''' </summary>
    Private Sub localInitializeForm()
        Try
            'テスト一覧を更新
            Me.refreshTestList()
            'リストをアクティブにする
            Me.lstTest.Select()
            'ボタンの状況を更新する
            Me.setButtonEnabled()
        Catch et7Ex As et7Exception
            'アプリケーション例外
            Throw et7Ex
        Catch ex As Exception
            'その他例外
            Throw ex
        Finally
            'ガイドを表示する
            Me.showGuide()
        End Try
    End Sub

    ''' <summary>
    ''' Start is enabled only while at least one student is checked: zero checked rows disables it,
    ''' and one or more enables it.
    ''' </summary>
    Private Sub setButtonEnabled()
        Try
            '始めるボタン
            Me.btnStart.Enabled = (Me.lstPerson.CheckedItems.Count > 0)

            'ガイドを表示
            Me.showGuide()
        Catch ex As Exception
            '終了
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the test list from scratch; BeginUpdate/EndUpdate are paired through Finally so the
    ''' list is never left frozen after an error.
    ''' </summary>
    Private Sub refreshTestList()
        Dim subj As subjects.subjectItem = Nothing

        Try
            'カーソルをビジー状態にする
            Me.Cursor = Cursors.WaitCursor

            '更新中フラグを立てる
            Me.lstTest.BeginUpdate()

            'まず一覧をクリア
            Me.lstTest.Items.Clear()

            '（書式：学年, 教科, テスト名）
            For Each test As fbTestItem In fbTestItem.getAllData(conn, fbTestItem.TEST_DIV.Feedback)
                '個人フィードバックのみ
                If fbResultItem.isExists(conn, test.TestCode, fbTestItem.TEST_DIV.Feedback) = False Then
                    ' Tests for which isExists reports no feedback results are left out of the
                    ' list.
                    Continue For
                End If

                ' The item's own text stays empty, so the added sub-items fill the columns after
                ' it in the order grade, subject, test name.
                Dim itm As New ListViewItem()

                '学年
                itm.SubItems.Add(students.schoolLevelItem.getSchoolLevelName(test.TestHeader.SchLvl.SchCode, test.TestHeader.SchLvl.Level))

                '教科
                subj = subjects.subjectItem.getSubjectData(conn, test.TestHeader.SubjectCode, False)
                ' A subject code with no matching subject shows a dash placeholder instead of
                ' failing the row.
                If subj Is Nothing = True Then
                    itm.SubItems.Add("－－")
                Else
                    itm.SubItems.Add(subj.Name)
                End If

                '名前
                itm.SubItems.Add(test.TestName)

                '要素を持たせる
                itm.Tag = test

                '一覧に追加
                Me.lstTest.Items.Add(itm)
            Next

            '列幅を調整する
            forms.modFormCommon.resizeListViewHeader(Me.lstTest)
        Catch et7Ex As et7Exception
            'アプリケーション例外
            Throw et7Ex
        Catch ex As Exception
            'その他例外
            Throw ex
        Finally
            'カーソルをビジー状態から元に戻す
            Me.Cursor = Cursors.Default

            '更新中フラグを倒す
            Me.lstTest.EndUpdate()

            'ガイドを表示する
            Me.showGuide()
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            '終了
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Selection changes also fire when a row is deselected; the student list is cleared first, so
    ''' it stays empty while no test is selected.
    ''' </summary>
    Private Sub lstTest_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTest.SelectedIndexChanged
        Try
            Me.lstPerson.Items.Clear()

            'テストが選ばれた場合
            If lstTest.SelectedItems.Count > 0 Then
                ' The Tag holds the fbTestItem stored when the test list was built.
                Me.refreshClassList(CType(lstTest.SelectedItems(0).Tag, fbTestItem))
            End If
        Catch et7Ex As et7Exception
            ' Errors end here as user messages instead of propagating, unlike the refresh helpers,
            ' which rethrow to their caller.
            et7Ex.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            'ガイドを表示する
            Me.showGuide()
        End Try
    End Sub

    Private Sub refreshClassList(ByVal pItem As fbTestItem)
        Dim subj As subjects.subjectItem = Nothing

        Try
            'カーソルをビジー状態にする
            Me.Cursor = Cursors.WaitCursor

            '更新中フラグを立てる
            Me.lstPerson.BeginUpdate()

            'まず一覧をクリア
            Me.lstPerson.Items.Clear()

            'テストを行った生徒を取得
            For Each pers As students.studentItem In pItem.getTestedStudents(conn)
                ' As with the test rows, the item text stays empty and the sub-items fill grade,
                ' student number, and name.
                Dim itm As New ListViewItem()

                '学年
                itm.SubItems.Add(students.schoolLevelItem.getSchoolLevelName(pers.SchoolLevel.SchCode, pers.SchoolLevel.Level))

                '個人番号
                itm.SubItems.Add(pers.PersonCode)

                '名前
                itm.SubItems.Add(pers.Name)

                '要素を持たせる
                itm.Tag = pers

                '一覧に追加
                Me.lstPerson.Items.Add(itm)
            Next

            '列幅を調整する
            forms.modFormCommon.resizeListViewHeader(Me.lstPerson)
        Catch et7Ex As et7Exception
            'アプリケーション例外
            Throw et7Ex
        Catch ex As Exception
            'その他例外
            Throw ex
        Finally
            'カーソルをビジー状態から元に戻す
            Me.Cursor = Cursors.Default

            '更新中フラグを倒す
            Me.lstPerson.EndUpdate()

            'ガイドを表示する
            Me.showGuide()
        End Try
    End Sub

    ''' <summary>
    ''' Runs for every check or uncheck in the student list, keeping Start and the guide in step
    ''' with the checked count.
    ''' </summary>
    Private Sub lstClass_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lstPerson.ItemChecked
        Try
            'ボタンの状況を更新する
            Me.setButtonEnabled()

            'ガイドを表示する
            Me.showGuide()
        Catch ex As Exception
            '終了
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Checks run in order and the first unmet condition picks the message; for example, with tests
    ''' listed, one selected, and no students checked, the third message is shown.
    ''' </summary>
    Private Sub showGuide()
        Try
            'テスト一覧なし
            If lstTest.Items.Count < 1 Then
                Me.lblGuide.Text = "復習できるテストはありません。"
                Return
            End If

            'テスト未選択
            If lstTest.SelectedItems.Count < 1 Then
                Me.lblGuide.Text = "復習するテストを選んでください。"
                Return
            End If

            '生徒未選択
            If Me.lstPerson.CheckedItems.Count < 1 Then
                Me.lblGuide.Text = "復習する生徒にチェックを入れてください。"
                Return
            End If

            '始めてよい
            Me.lblGuide.Text = "復習する生徒を選び終えたら、「始める」をクリックしてください。"
            Return
        Catch ex As Exception
            '終了
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Start is only enabled while students are checked, and those rows come only from a selected
    ''' test, so SelectedItems(0) is expected to exist here.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Dim lstStudents As ArrayList = Nothing

        Try
            'ウィンドウを開く
            Using frm As New frmFBPerson()
                'テスト情報をセット
                frm.TestInfo = CType(Me.lstTest.SelectedItems(0).Tag, fbTestItem)

                'すでに選ばれている生徒の一覧を取得する
                lstStudents = New ArrayList()
                ' Each checked row's Tag, a studentItem, is passed on as the student list.
                For Each itm As ListViewItem In Me.lstPerson.CheckedItems
                    lstStudents.Add(itm.Tag)
                Next
                frm.Students = lstStudents

                'このフォームは非表示にする
                Me.Hide()

                'ウィンドウを開く
                frm.ShowDialog()
            End Using
        Catch et7Ex As et7Exception
            'アプリケーション例外
            et7Ex.showMessage()
        Catch ex As Exception
            'その他例外
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            ' Runs whether the dialog closed normally or an error occurred, bringing back this
            ' form, which was hidden before ShowDialog.
            Me.Visible = True
        End Try
    End Sub
End Class
