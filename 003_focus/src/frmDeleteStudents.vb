''' <summary>
''' Lets the user delete registered students until their number no longer exceeds LimitedCount, and
''' reports through IsContinuable whether the limit was met when the form closed. Load fills a
''' checkable list from all students and shows a warning. Checking rows enables Delete and refreshes
''' the status text, and Delete removes each chosen student and then reloads the list. Closing
''' recomputes IsContinuable from the current row count and, while still over the limit, cancels the
''' close unless the user answers Yes. LimitedCount must be set before the form is shown, because
''' Load's message and the status text read it.
''' </summary>
Public Class frmDeleteStudents
    ''' <summary>
    ''' Created by the first localInitializeForm call and reused by lst_ColumnClick to change the
    ''' sort column.
    ''' </summary>
    Private vlvSorter As forms.ListViewItemComparer = Nothing
    Private vLimitedCount As Integer = 0
    ''' <summary>
    ''' Stays False until a close reaches the limit check; callers read it through IsContinuable
    ''' after the form ends.
    ''' </summary>
    Private vIsContinuable As Boolean = False

    Public Property LimitedCount() As Integer
        Get
            Return vLimitedCount
        End Get
        Set(ByVal value As Integer)
            vLimitedCount = value
        End Set
    End Property

    Public ReadOnly Property IsContinuable() As Boolean
        Get
            Return vIsContinuable
        End Get
    End Property

    Private Sub frmSelectedStudents_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' A close with CloseReason.None (a DialogResult set from code) is cancelled. The
            ' buttons set no DialogResult (Mono closes a dialog for one as UserClosing, before the
            ' click runs), so only Me.Close and the window's own close button reach the limit check.
            If e.CloseReason = CloseReason.None Then
                e.Cancel = True
            Else
                ' Equality counts as within the limit: a limit of 100 with 100 rows gives True,
                ' and with 102 rows gives False.
                vIsContinuable = Me.vLimitedCount >= lst.Items.Count
                If Not vIsContinuable Then
                    If oMsg.showMessage(et7Exception.ERROR_DIV.Warning, 166, False, "focusに登録されている生徒の人数が超過しています。" & vbCrLf & _
                                        "focusの起動を中止しますか？", MessageBoxIcon.Exclamation, MessageBoxButtons.YesNo, Nothing) _
                    <> Windows.Forms.DialogResult.Yes Then
                        ' No keeps the form open for further deletions; Yes lets it close with
                        ' IsContinuable still False.
                        e.Cancel = True
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmSelectedStudents_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Me.Cursor = Cursors.WaitCursor
            forms.modFormCommon.InitializeForm(Me, "生徒情報の削除", conn, False)

            Call localInitializeForm()

            ' Shown on every load, whatever the actual row count.
            Call oMsg.showMessage(et7Exception.ERROR_DIV.Warning, 168, False, "focusに登録されている生徒が" & vLimitedCount.ToString & "名を超えています。" & vbCrLf & _
                                        "生徒情報の削除を行ってください。", MessageBoxIcon.Exclamation, MessageBoxButtons.OK, Nothing)

        Catch ex As Exception
            Throw ex
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub localInitializeForm()
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Clearing first makes a reload after deletion rebuild from the database instead of
            ' appending to the old rows.
            lst.Items.Clear()
            lst.BeginUpdate()

            ' Only the first fill creates the sorter, so later reloads keep the column the user
            ' last sorted by.
            If lst.ListViewItemSorter Is Nothing Then
                vlvSorter = New forms.ListViewItemComparer
                ' Modes apply by column index: index 1 compares as SchoolLevel, index 3
                ' numerically as Int32, the others as strings.
                vlvSorter.ColumnModes = New lsListViewZweite.ListViewItemComparer.ComparerMode() _
                {lsListViewZweite.ListViewItemComparer.ComparerMode.String, _
                 lsListViewZweite.ListViewItemComparer.ComparerMode.SchoolLevel, _
                 lsListViewZweite.ListViewItemComparer.ComparerMode.String, _
                 lsListViewZweite.ListViewItemComparer.ComparerMode.Int32, _
                 lsListViewZweite.ListViewItemComparer.ComparerMode.String}
                lst.ListViewItemSorter = vlvSorter
            End If

            Dim row As ListViewItem = Nothing

            For Each s As focus.students.studentItem In students.studentCtrl.getAllData(conn, False, "", "")
                ' The item's own text is left empty, so the school level lands at index 1 and the
                ' sheet number at index 3, matching the sorter's modes.
                row = New ListViewItem()
                row.SubItems.Add(students.schoolLevelItem.getSchoolLevelName(s.SchoolLevel.SchCode, s.SchoolLevel.Level))
                row.SubItems.Add(s.ClassName)
                row.SubItems.Add(s.SheetNo.ToString)
                row.SubItems.Add(s.Name)
                If s.IsActive Then
                    row.SubItems.Add("受講中")
                Else
                    row.SubItems.Add("受講中止")
                End If
                ' Tag keeps the studentItem so btnDelete_Click can read its UnqCode.
                row.Tag = s
                lst.Items.Add(row)
            Next

            ' Status is rebuilt after every fill, since the new rows replace any earlier checks.
            showStatusBar()
            lst.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)

        Catch ex As et7Exception
            Throw ex
        Catch ex As System.Exception
            Throw ex
        Finally
            ' Runs even on failure so BeginUpdate is always paired; the wait cursor is reset by
            ' the callers' Finally blocks, not here.
            lst.EndUpdate()
        End Try
    End Sub

    Private Sub showStatusBar()
        Dim sb As System.Text.StringBuilder = Nothing
        Try
            sb = New System.Text.StringBuilder

            ' With 105 rows and a limit of 100 the text says 5 more must be deleted; the checked
            ' count is appended after it.
            If lst.Items.Count > vLimitedCount Then
                sb.Append("あと" & (lst.Items.Count - vLimitedCount).ToString & "人の生徒を削除する必要があります。")
            Else
                sb.Append("これ以上生徒を削除する必要はありません。")
            End If

            If lst.CheckedItems.Count > 0 Then
                sb.Append(lst.CheckedItems.Count.ToString)
                sb.Append("人の生徒が選ばれています。")
            End If

            tsl.Text = sb.ToString

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub lst_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lst.ColumnClick
        vlvSorter.Column = e.Column
        lst.Sort()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim lstDelete As ArrayList = Nothing
        Try
            If oMsg.showMessage(et7Exception.ERROR_DIV.Warning, 167, False, "選択された生徒を削除しようとしています。" & vbCrLf & _
                             "削除された生徒を元に戻すことはできません。" & vbCrLf & _
                             "削除を行いますか？", MessageBoxIcon.Exclamation, MessageBoxButtons.YesNo, Nothing) _
            = Windows.Forms.DialogResult.Yes Then
                btnDelete.Enabled = False
                Me.Cursor = Cursors.WaitCursor
                tsl.Text = "削除中です。お待ちください。"
                ' Lets the disabled button and status text paint before the blocking delete loop.
                Application.DoEvents()

                ' Students are deleted one at a time. If one fails, the earlier deletions stay
                ' committed and the list is still reloaded.
                Try
                    ' Each row's Tag supplies the UnqCode passed to Delete.
                    For Each li As ListViewItem In forms.modFormCommon.getSelectedItems(lst)
                        students.studentItem.Delete(conn, CType(li.Tag, students.studentItem).UnqCode)
                    Next
                Finally
                    ' Reloading in Finally makes the list match the committed deletions even when
                    ' one fails; the exception then reaches the outer Catch and the completion
                    ' message is skipped.
                    Call localInitializeForm()
                End Try
                oMsg.showMessage(et7Exception.ERROR_DIV.Information, 4, False, "削除が完了しました。", MessageBoxIcon.Information, MessageBoxButtons.OK, Nothing)
            End If


        Catch ex As et7Exception
            ' Application exceptions show their own message; any other error gets the generic
            ' critical message with the exception attached.
            ex.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub lst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst.SelectedIndexChanged
        Try
            If lst.SelectedItems.Count > 0 Then
                ' Selection is cleared on every change, so rows are marked only by their check
                ' boxes.
                lst.SelectedItems.Clear()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub lst_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lst.ItemChecked
        Try
            ' Delete is usable only while at least one row is checked.
            btnDelete.Enabled = lst.CheckedItems.Count > 0

            showStatusBar()
        Catch ex As Exception

        End Try
    End Sub

End Class
