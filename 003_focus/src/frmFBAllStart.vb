' Lists the feedback tests that already have review results, lets the user pick exactly one, and
' opens the whole-class review form for it. Loading builds the list first, then sets the Start
' button state and the guide text. Each selection change re-runs the button and guide logic. Each
' row keeps its test object in Tag, and the start handler passes that object to the review form.
' This form is hidden while the review form is shown modally, and it becomes visible again whether
' the review ends normally or with an error.
Imports focus.subjects
Imports focus.students
Imports focus.feedbacks
Imports focus.forms.modFormCommon

Public Class frmFBAllStart

#Region "FormClose影響なし"

    Private Sub frmFBClassStart_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' FinalizeForm's result decides whether closing is cancelled, and any exception is
            ' swallowed so the form still closes.
            e.Cancel = FinalizeForm(Me, e)
        Catch ex As Exception
            'エラーが発生しても終了する
        End Try
    End Sub

#End Region

#Region "フォーム初期処理"

    Private Sub frmFBClassStart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Cursor = Cursors.WaitCursor

            ' Common setup runs before the list is built, because the list queries use conn.
            InitializeForm(Me, "全体での復習 - スタート", conn, True)
            localInitializeForm()
        Catch fex As et7Exception
            Throw fex
        Catch ex As Exception
            Throw ex
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    '================================================================================
    '機能      : 共通の初期処理を行う
    '引数      : なし
    '返り値    : なし
    '================================================================================
    Private Sub localInitializeForm()
        Try
            'テスト一覧作成
            Call refreshTestList()
            ' Focus goes to the list so the user can choose a test with the keyboard right away.
            lstTest.Select()
            'ボタン制御
            Call setButtonEnabled()
        Catch fex As et7Exception
            Throw fex
        Catch ex As Exception
            Throw ex
        Finally
            ' The guide text is refreshed in Finally, so the label matches the list even if
            ' building it failed.
            showGuide()
        End Try
    End Sub


    '================================================================================
    '機能      : 各種ボタンの使用可・不可を制御する
    '引数      : なし
    '返り値    : なし
    '================================================================================
    Private Sub setButtonEnabled()
        ' Start is enabled only when exactly one row is selected, which btnStart_Click relies on
        ' when it reads SelectedItems(0).
        Try
            '1つだけ選択されている時、有効
            btnStart.Enabled = (lstTest.SelectedItems.Count = 1)

            Call showGuide()
        Catch ex As Exception
            'エラーが発生しても変化なし
        End Try
    End Sub

    '================================================================================
    '引数      : なし
    '返り値    : なし
    '================================================================================
    Private Sub refreshTestList()
        Dim sub1 As subjects.subjectItem = Nothing
        Dim lvItem As ListViewItem
        Try
            Me.Cursor = Cursors.WaitCursor

            ' BeginUpdate stops redrawing while the list is cleared and refilled, and the matching
            ' EndUpdate sits in Finally.
            lstTest.BeginUpdate()
            lstTest.Items.Clear()

            For Each test1 As fbTestItem In fbTestItem.getAllData(conn, fbTestItem.TEST_DIV.Feedback)

                ' Only tests with recorded review results are listed. For example, if there are
                ' three feedback tests and one has no results, two rows appear.
                If fbResultItem.isExists(conn, test1.TestCode, fbTestItem.TEST_DIV.Feedback) = False Then
                    '復習していないテストは対象外
                    Continue For
                End If


                ' The item's own text stays empty, so the grade, subject and test name added as
                ' sub-items fill the following columns.
                lvItem = New ListViewItem()

                '学年
                lvItem.SubItems.Add(schoolLevelItem.getSchoolLevelName(test1.TestHeader.SchLvl.SchCode, test1.TestHeader.SchLvl.Level))

                ' If no subject is found, a dash placeholder is shown instead of skipping the row
                ' or failing.
                sub1 = subjectItem.getSubjectData(conn, test1.TestHeader.SubjectCode, False)
                If sub1 Is Nothing Then
                    '科目情報がない場合
                    lvItem.SubItems.Add("－－")
                Else
                    lvItem.SubItems.Add(sub1.Name)
                End If

                lvItem.SubItems.Add(test1.TestName)

                ' The test object is kept on the row so the start handler can pass it to the
                ' review form without another query.
                lvItem.Tag = test1
                lstTest.Items.Add(lvItem)
            Next

            '一覧リサイズ
            resizeListViewHeader(lstTest)
        Catch fex As et7Exception
            Throw fex
        Catch ex As Exception
            Throw ex
        Finally
            Me.Cursor = Cursors.Default
            ' EndUpdate runs in Finally so the list is redrawn even after an exception.
            lstTest.EndUpdate()

            Call showGuide()
        End Try

    End Sub

    '================================================================================
    '引数      : なし
    '返り値    : なし
    '================================================================================
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
        End Try

    End Sub

    '================================================================================
    '機能      : 各種ガイドの文言表示
    '引数      : なし
    '返り値    : なし
    '================================================================================
    Private Sub showGuide()
        Try
            ' The message is chosen in priority order: empty list first, then no selection, then
            ' ready to start.
            If lstTest.Items.Count < 1 Then
                '何もない場合
                lblGuide.Text = "復習できるテストはありません。"
            ElseIf lstTest.SelectedItems.Count < 1 Then
                '未選択の場合
                lblGuide.Text = "復習するテストを選んでください。"
            Else
                '選択済でスタート可能の場合
                lblGuide.Text = "「始める」をクリックすると、復習画面が表示されます。"
            End If
        Catch ex As Exception
            '何もしない！！
        End Try
    End Sub


    '================================================================================
    '引数      : なし
    '返り値    : なし
    '================================================================================
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click

        Try
            ' Using disposes the review form once its modal dialog returns.
            Using fb1 As New frmFBAll
                fb1.TestInfo = CType(lstTest.SelectedItems(0).Tag, fbTestItem)
                ' Hiding this form before ShowDialog leaves only the review form on screen, and
                ' the Finally below makes this form visible again even after an error.
                Me.Hide()
                fb1.ShowDialog()
            End Using
        Catch ef As et7Exception
            ef.showMessage()
        Catch ex As Exception
            ' Other exceptions are reported through oMsg as critical instead of escaping the click
            ' handler.
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, _
                             "エラーが発生しました。", System.Windows.Forms.MessageBoxIcon.Error, _
                             System.Windows.Forms.MessageBoxButtons.OK, ex)
        Finally
            Me.Visible = True
        End Try
    End Sub

    '================================================================================
    '引数      : なし
    '返り値    : なし
    '================================================================================
    Private Sub lstTest_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstTest.SelectedIndexChanged
        Try
            ' Errors are shown to the user here rather than rethrown, because this runs as an
            ' event handler.
            Call setButtonEnabled()
            Call showGuide()
        Catch fex As et7Exception
            fex.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, _
                            "エラーが発生しました。", System.Windows.Forms.MessageBoxIcon.Error, _
                            System.Windows.Forms.MessageBoxButtons.OK, ex)
        Finally
            showGuide()
        End Try


    End Sub


#End Region


End Class
