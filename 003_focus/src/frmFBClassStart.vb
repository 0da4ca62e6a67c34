' Starts a class-wide review. The form lists feedback tests that have result data, lets the user
' pick one test and check the classes that took it, and then opens frmFBClass with that test and
' those classes. Selecting a test rebuilds the class list, and checking classes turns the Start
' button on or off. Each refresh ends by updating the guide label. Data moves between the steps
' through the Tag of each list item and the shared connection conn.
Imports System.Windows.Forms
Imports focus.forms.modFormCommon
Imports focus.subjects
Imports focus.feedbacks
Imports focus.students
Imports focus.customPrint


Public Class frmFBClassStart
#Region "イベント"
    ''' <summary>
    ''' closing
    ''' </summary>
    Private Sub frmFBClassStart_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' FinalizeForm's result decides whether closing is cancelled; if it throws, the error
            ' is swallowed and e.Cancel keeps its prior value.
            e.Cancel = FinalizeForm(Me, e)
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Load
    ''' </summary>
    Private Sub frmFBClassStart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Me.Cursor = Cursors.WaitCursor

            ' 画面の初期化
            InitializeForm(Me, "全体・クラスでの復習 - スタート", conn, True)

            ' form initialize process
            localInitializeForm()
        Catch exp As et7Exception
            Throw exp
        Catch ex As Exception
            Throw ex
        Finally
            ' Restores the cursor whether loading succeeded or failed.
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region

#Region "private method"
    ''' <summary>
    ''' form内の初期化　共通処理
    ''' </summary>
    Private Sub localInitializeForm()
        Try
            ' The test list is filled before focus, button state and guide are set, because all
            ' three depend on its contents.
            refreshTestList()

            lstTest.Select()

            ' set Start button enabled
            setButtonEnabled()
        Catch exp As et7Exception
            Throw exp
        Catch ex As Exception
            Throw ex
        Finally
            ' Runs in Finally so the guide matches whatever state loading reached, even after an
            ' error.
            showGuide()
        End Try
    End Sub

    ''' <summary>
    ''' set button(s) enabled
    ''' </summary>
    ''' <remarks>
    ''' 例外は <code> Try～Catch </code> で握りつぶしています
    ''' </remarks>
    Private Sub setButtonEnabled()
        Try
            ' Only checked classes are tested here; classes can only be checked once a test is
            ' selected, because a test change or deselection clears lstClass.
            btnStart.Enabled = lstClass.CheckedItems.Count > 0
            showGuide()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' <code>lstTest</code>に表示されている テスト一覧を更新します
    ''' </summary>
    Private Sub refreshTestList()
        Dim targetSubject As subjectItem = Nothing

        Try
            Me.Cursor = Cursors.WaitCursor

            lstTest.BeginUpdate()
            lstTest.Items.Clear()

            ' Only Feedback-division tests are listed, and a test with no stored results is
            ' skipped.
            For Each targetTest As fbTestItem In fbTestItem.getAllData(conn, fbTestItem.TEST_DIV.Feedback)
                ' データが存在しないテストは表示しない
                If fbResultItem.isExists(conn, targetTest.TestCode, fbTestItem.TEST_DIV.Feedback) = False Then
                    Continue For
                End If

                ' The item's own text stays empty; the added sub-items become the school level,
                ' subject and test-name columns.
                Dim lvitem As New Windows.Forms.ListViewItem
                lvitem.SubItems.Add(schoolLevelItem.getSchoolLevelName(targetTest.TestHeader.SchLvl.SchCode, targetTest.TestHeader.SchLvl.Level))

                targetSubject = subjectItem.getSubjectData(conn, targetTest.TestHeader.SubjectCode, False)
                If targetSubject Is Nothing Then
                    ' A placeholder is shown when no subject is found for the code.
                    lvitem.SubItems.Add("－－")
                Else
                    lvitem.SubItems.Add(targetSubject.Name)
                End If
                lvitem.SubItems.Add(targetTest.TestName)
                ' The fbTestItem is kept in Tag so the selection and Start handlers can get it
                ' back.
                lvitem.Tag = targetTest

                lstTest.Items.Add(lvitem)
            Next

            Call resizeListViewHeader(lstTest)
        Catch exp As et7Exception
            Throw exp
        Catch ex As Exception
            Throw ex
        Finally
            Me.Cursor = Cursors.Default
            ' EndUpdate in Finally pairs with BeginUpdate, so the list redraws even if loading
            ' failed.
            lstTest.EndUpdate()
            showGuide()
        End Try
    End Sub
#End Region

#Region "イベント"
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch
        End Try
    End Sub

    Private Sub lstTest_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstTest.SelectedIndexChanged
        Try
            ' Clearing first means a deselection leaves no classes, which disables Start.
            lstClass.Items.Clear()

            ' This event also fires when the selection is removed, leaving SelectedItems empty.
            If lstTest.SelectedItems.Count > 0 Then
                refreshClassList(CType(lstTest.SelectedItems(0).Tag, fbTestItem))
            End If
        Catch exp As et7Exception
            exp.showMessage()
        Catch ex As Exception
            ' Errors are shown here rather than rethrown, since nothing above an event handler
            ' would catch them.
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, _
                             MessageBoxButtons.OK, ex)
        Finally
            setButtonEnabled()
        End Try
    End Sub

    Private Sub refreshClassList(ByVal pItem As fbTestItem)
        Dim targetSubject As subjectItem = Nothing

        Try
            Me.Cursor = Cursors.WaitCursor

            lstClass.BeginUpdate()
            lstClass.Items.Clear()

            For Each targetClass As schoolLevelClass In fbTestItem.getTestedClasses(conn, pItem.TestCode, fbTestItem.TEST_DIV.Feedback)
                Dim lvitem As New Windows.Forms.ListViewItem
                lvitem.SubItems.Add(schoolLevelItem.getSchoolLevelName(targetClass.SchCode, targetClass.Level))

                lvitem.SubItems.Add(targetClass.ClassName)
                ' The schoolLevelClass in Tag is what btnStart_Click passes to the review form.
                lvitem.Tag = targetClass

                lstClass.Items.Add(lvitem)
            Next

            Call resizeListViewHeader(lstClass)
        Catch exp As et7Exception
            Throw exp
        Catch ex As Exception
            Throw ex
        Finally
            Me.Cursor = Cursors.Default
            lstClass.EndUpdate()
            showGuide()
        End Try
    End Sub

    Private Sub lstClass_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lstClass.ItemChecked
        Try
            ' Checking or unchecking a class re-evaluates the Start button and the guide.
            setButtonEnabled()
            showGuide()
        Catch
        End Try
    End Sub

    Private Sub showGuide()
        Try
            '状態に応じて案内を表示する
            If lstTest.Items.Count < 1 Then
                lblGuide.Text = "復習できるテストはありません。"
            ElseIf lstTest.SelectedItems.Count < 1 Then
                '一覧にデータがあり、選択されていない場合	復習するテストを選んでください	
                lblGuide.Text = "復習するテストを選んでください。"
            ElseIf lstClass.CheckedItems.Count < 1 Then
                'テストが選択され、クラスにチェックがない場合	復習するクラスにチェックを入れてください。	
                lblGuide.Text = "復習するクラスにチェックを入れてください。"
            Else
                lblGuide.Text = "復習するクラスを選び終えたら、「始める」をクリックしてください。"
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' start button(start feedback)
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Dim wClassList As ArrayList = Nothing

        Try
            Using fbform As New frmFBClass
                ' SelectedItems(0) exists here because Start is only enabled while classes are
                ' checked, which needs a selected test.
                fbform.TestInfo = CType(lstTest.SelectedItems(0).Tag, fbTestItem)

                wClassList = New ArrayList
                For Each li As Windows.Forms.ListViewItem In lstClass.CheckedItems
                    ' The checked classes are passed in list order as schoolLevelClass objects.
                    wClassList.Add(li.Tag)
                Next

                fbform.Classes = wClassList


                ' This form stays hidden while the modal review runs; Using disposes the review
                ' form once it closes.
                Me.Hide()
                fbform.ShowDialog()
            End Using
        Catch exp As et7Exception
            exp.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, _
                             MessageBoxButtons.OK, ex)
        Finally
            ' In Finally, so this form reappears even if creating or showing the review form
            ' failed.
            Me.Visible = True
        End Try
    End Sub
#End Region

End Class
