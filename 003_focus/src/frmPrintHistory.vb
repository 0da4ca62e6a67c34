' Shows one month of print history records in a list view, filtered by school level, class,
' student and teacher, and ordered by date or by school level. Each filter combo box stores a
' parallel ArrayList in its Tag, so SelectedIndex picks the matching object, and index 0 stands
' for "no filter". Choosing a school level rebuilds the class combo, and choosing a class rebuilds
' the student combo. Every filter, order or month change ends in refreshList, which queries
' historyItem.getAllData and rebuilds all rows. Column clicks re-sort the rows already loaded,
' with a shared ListViewItemComparer.
Imports focus.forms
Imports focus.forms.modFormCommon
Imports focus.students
Imports focus.prints
Imports drabeTia.ListViewItemComparer

Public Class frmPrintHistory
    ''' <summary>
    ''' Shown in a cell when a history row has no target school level, no target student, or a
    ''' student code that no longer resolves.
    ''' </summary>
    Private Const DATA_NONE As String = "－"
    Private Const ALL_STUDENTS As String = "指定なし"
    Private Const ALL_TEACHER As String = "指定なし"

    Public Enum DISPLAY_MODE
        NotTest = 0
        Feedback = 1
    End Enum
    ''' <summary>
    ''' Nothing in this form reads this value; it is only stored for callers.
    ''' </summary>
    Private vDisplayMode As DISPLAY_MODE = DISPLAY_MODE.NotTest
    Public Property DisplayMode() As DISPLAY_MODE
        Get
            Return vDisplayMode
        End Get
        Set(ByVal value As DISPLAY_MODE)
            vDisplayMode = value
        End Set
    End Property

    ''' <summary>
    ''' Passed unchanged to historyItem.getAllData on every refresh, so it must be set before the
    ''' form loads.
    ''' </summary>
    Private vTestCode As Integer = 0
    Public Property TestCode() As Integer
        Get
            Return vTestCode
        End Get
        Set(ByVal value As Integer)
            vTestCode = value
        End Set
    End Property

    Private Sub frmPrintHistory_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' FinalizeForm decides whether closing is cancelled. If it throws, the exception is
            ' swallowed and e.Cancel keeps its default, so the form still closes.
            e.Cancel = FinalizeForm(Me, e)
        Catch oExcept As Exception
        End Try
    End Sub

    Private Sub frmPrintHistory_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Cursor = Cursors.WaitCursor
            ' InitializeForm runs before localInitializeForm, since the combos and sorter below
            ' rely on the shared connection conn.
            InitializeForm(Me, "印刷履歴", conn, True)
            localInitializeForm()
        Catch oExcept As et7Exception
            Throw oExcept
        Catch oExcept As Exception
            Throw oExcept
        Finally
            ' Runs on success and on rethrow, so the wait cursor never stays on the form.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub localInitializeForm()
        Dim vlResult As ArrayList
        Dim vlTeacher As ArrayList = New ArrayList

        Try
            ' refreshList and cmbSch_SelectedIndexChanged read cmbSch.Tag as a list indexed like
            ' the items, so the combo returned here must carry that list. Setting index 0 raises
            ' cmbSch_SelectedIndexChanged, which disables class and student and runs the first
            ' refresh.
            cmbSch = schoolLevelItem.initializeComboBox(cmbSch, True, False)
            If cmbSch.Items.Count > 0 Then cmbSch.SelectedIndex = 0

            ' When no teacher data comes back, the teacher combo stays empty and the sorter is
            ' still installed.
            vlResult = teacherItem.getAllData(conn)
            If vlResult IsNot Nothing Then
                Dim oTeacherItem As teacherItem
                Dim oAllItem As teacherItem
                For Each oTeacherItem In vlResult
                    ' The "all" placeholder is added only when the first teacher arrives. An empty
                    ' teacher item goes into the Tag list at index 0, so Tag indices line up with
                    ' combo indices.
                    If cmbTeacher.Items.Count < 1 Then
                        oAllItem = New teacherItem
                        vlTeacher.Add(oAllItem)
                        cmbTeacher.Items.Add(ALL_TEACHER)
                    End If
                    vlTeacher.Add(oTeacherItem)
                    cmbTeacher.Items.Add(oTeacherItem.TeacherName)
                Next
                ' The Tag is set even when the loop adds nothing, so a later lookup finds a list
                ' instead of Nothing.
                cmbTeacher.Tag = vlTeacher
                If cmbTeacher.Items.Count > 0 Then cmbTeacher.SelectedIndex = 0
            Else
                cmbTeacher.Tag = vlTeacher
            End If

            ' The sorter is built once. lst_ColumnClick and this method share it through
            ' vlvSorter.
            If lst.ListViewItemSorter Is Nothing Then
                vlvSorter = New ListViewItemComparer
                With vlvSorter
                    ' Modes are indexed by list column. Column 0 is the blank item text, column 1
                    ' holds the print date (compared as Date), and column 8 holds the page count
                    ' (compared as Number).
                    .ColumnModes = New ComparerMode(11) {ComparerMode.Text, ComparerMode.Date, _
                                                         ComparerMode.String, ComparerMode.String, _
                                                         ComparerMode.String, ComparerMode.String, _
                                                         ComparerMode.String, ComparerMode.String, ComparerMode.Number, _
                                                         ComparerMode.NumberText, ComparerMode.NumberText, ComparerMode.Text}
                End With
                lst.ListViewItemSorter = vlvSorter
            End If

        Catch et7 As et7Exception
            et7.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Sub

    Private Sub cmbSch_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSch.SelectedIndexChanged
        Try
            vIsProcessing = True
            ' Index 0 is the "all" entry, so only a real school level loads its classes. The Tag
            ' list is read at the same index as the combo.
            If cmbSch.SelectedIndex > 0 Then
                cmbClass.Enabled = True
                cmbClass = schoolLevelItem.initializeClassComboBox(conn, cmbClass, CType(CType(cmbSch.Tag, ArrayList)(cmbSch.SelectedIndex), schoolLevelItem), True)
                If cmbClass.Items.Count > 0 Then cmbClass.SelectedIndex = 0
            Else
                ' With no school level chosen, the class and student filters cannot apply, so both
                ' are emptied and disabled. refreshList then sees index -1 and passes no class or
                ' student.
                cmbClass.Items.Clear()
                cmbStudent.Items.Clear()
                cmbClass.Enabled = False
                cmbStudent.Enabled = False
            End If
            ' Setting cmbClass.SelectedIndex above can already trigger its own handler and
            ' refresh, so the list may be rebuilt more than once for one change.
            refreshList()
        Catch et7 As et7Exception
            et7.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            vIsProcessing = False
        End Try
    End Sub

    Private Sub refreshList()
        Dim dDateFrom As Date = Nothing
        Dim dDateTo As Date = Nothing
        Dim oTeacher As teacherItem = Nothing
        Dim oStudent As studentItem = Nothing
        Dim oSchLvl As schoolLevelItem = Nothing
        Dim sClassName As String = String.Empty
        Dim iTeacherCode As Integer = 0
        Dim oCurStudent As studentItem = Nothing
        Dim sCurUnqCode As String = String.Empty

        Try
            Me.Cursor = Cursors.WaitCursor
            lst.BeginUpdate()
            lst.Items.Clear()

            ' Day 1 of the picked month is the start. Adding one month and stepping back a day
            ' gives the last day, for example day 1 to day 30 for a 30-day month, or to day 29 for
            ' February in a leap year.
            dDateFrom = Date.Parse(dtpMonth.Value.ToString("yyyy/MM") & "/01")
            dDateTo = dDateFrom.AddMonths(1).AddDays(-1)

            If cmbSch.SelectedIndex > 0 Then
                oSchLvl = CType(CType(cmbSch.Tag, ArrayList)(cmbSch.SelectedIndex), schoolLevelItem)
            End If
            If cmbClass.SelectedIndex > 0 Then
                sClassName = CType(CType(cmbClass.Tag, ArrayList)(cmbClass.SelectedIndex), String)
            End If
            ' A chosen student overrides the level and class filters. Both are cleared, so the
            ' query matches on the student's unique code alone.
            If cmbStudent.SelectedIndex > 0 Then
                oCurStudent = CType(CType(cmbStudent.Tag, ArrayList)(cmbStudent.SelectedIndex), studentItem)
                sCurUnqCode = oCurStudent.UnqCode
                oSchLvl = Nothing
                sClassName = String.Empty
            End If
            ' Teacher code 0 is passed when the "all" entry (index 0) or nothing is selected.
            If cmbTeacher.SelectedIndex > 0 Then
                oTeacher = CType(CType(cmbTeacher.Tag, ArrayList)(cmbTeacher.SelectedIndex), teacherItem)
                iTeacherCode = oTeacher.TeacherCode
            End If

            ' The results arrive already ordered by vOrderMode. A later column click re-sorts them
            ' in place.
            For Each oPrint As historyItem In historyItem.getAllData(conn, dDateFrom, dDateTo, vTestCode, vOrderMode, oSchLvl, sClassName, sCurUnqCode, iTeacherCode)
                ' The item's own text stays blank, so the first data value lands in column 1,
                ' which matches the sorter's Date mode.
                Dim oItem As New ListViewItem
                With oItem
                    .SubItems.Add(oPrint.PrintDate.ToString("yyyy/MM/dd"))
                    .SubItems.Add(oPrint.SubjectName)
                    .SubItems.Add(schoolLevelItem.getSchoolLevelName(oPrint.SchLvl.SchCode, oPrint.SchLvl.Level))
                    .SubItems.Add(oPrint.DivisionName)
                    .SubItems.Add(oPrint.SectionCode.ToString)
                    .SubItems.Add(oPrint.SectionName)
                    .SubItems.Add(oPrint.QuestionName)
                    .SubItems.Add(oPrint.PrintPages.ToString)
                    ' A run without a target level (stored as 0) reads back with TargetSchLvl Nothing.
                    If oPrint.TargetSchLvl Is Nothing Then
                        .SubItems.Add(DATA_NONE)
                    Else
                        .SubItems.Add(schoolLevelItem.getSchoolLevelName(oPrint.TargetSchLvl.SchCode, oPrint.TargetSchLvl.Level))
                    End If
                    .SubItems.Add(oPrint.TargetClassName)
                    If oPrint.TargetUnqCode = String.Empty Then
                        .SubItems.Add(DATA_NONE)
                    Else
                        ' Each row with a target student makes its own studentItem.getData lookup.
                        ' A code that no longer resolves shows the dash instead of failing.
                        oStudent = studentItem.getData(conn, oPrint.TargetUnqCode)
                        If oStudent Is Nothing Then
                            .SubItems.Add(DATA_NONE)
                        Else
                            .SubItems.Add(oStudent.Name)
                        End If
                    End If
                    If oPrint.Teacher Is Nothing Then
                        .SubItems.Add(String.Empty)
                    Else
                        .SubItems.Add(oPrint.Teacher.TeacherName)
                    End If
                    ' The row keeps its historyItem in Tag, so the record behind a row stays
                    ' reachable.
                    .Tag = oPrint
                    ' Rows whose QuestionCode equals vBasic, vPracticeOne or vPracticeTwo get
                    ' their own background colour. All other rows keep the default background.
                    If oPrint.QuestionCode = vBasic Then .BackColor = Color.FromKnownColor(KnownColor.MistyRose)
                    If oPrint.QuestionCode = vPracticeOne Then .BackColor = Color.FromKnownColor(KnownColor.LightCyan)
                    If oPrint.QuestionCode = vPracticeTwo Then .BackColor = Color.FromKnownColor(KnownColor.LightYellow)
                    .ForeColor = Color.FromKnownColor(KnownColor.DarkBlue)
                    lst.Items.Add(oItem)
                End With
            Next
            ' Column widths are recalculated after all rows are in, so they fit the new content.
            resizeListViewHeader(lst)
        Catch et7 As et7Exception
            ' Errors go back to the calling handler, which shows the message. The Finally block
            ' still ends the update and restores the cursor.
            Throw et7
        Catch ex As Exception
            Throw ex
        Finally
            ' BeginUpdate must be matched here, or the list view would stay frozen after an error.
            lst.EndUpdate()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub lst_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lst.ColumnClick
        Try
            ' The comparer sorts by whichever column was last clicked. Any error in comparing is
            ' swallowed, leaving the current order.
            vlvSorter.Column = e.Column
            lst.Sort()
        Catch oExcept As Exception
        End Try
    End Sub

    Private vlvSorter As ListViewItemComparer = Nothing
    ''' <summary>
    ''' Starts as date order. btnDateOrder_Click and btnClassOrder_Click switch it, and every
    ''' refresh sends it to getAllData.
    ''' </summary>
    Private vOrderMode As historyItem.GET_ORDER_TYPE = historyItem.GET_ORDER_TYPE.DateOrder
    Private vIsProcessing As Boolean = False
    ''' <summary>
    ''' Question codes compared in refreshList to pick a row's background colour.
    ''' </summary>
    Private vBasic As Integer = 11
    Private vPracticeOne As Integer = 21
    Private vPracticeTwo As Integer = 31

    Private Sub btnDateOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDateOrder.Click
        Try
            vIsProcessing = True
            ' Only the server-side order changes. The filters stay as they are for the refresh.
            vOrderMode = historyItem.GET_ORDER_TYPE.DateOrder

            refreshList()

        Catch et7 As et7Exception
            et7.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            vIsProcessing = False
        End Try
    End Sub

    Private Sub btnCurMonth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCurMonth.Click
        Try
            vIsProcessing = True
            ' If the picker already shows the current month, assigning Now may still raise
            ' dtpMonth_ValueChanged, so the list can refresh twice.
            dtpMonth.Value = Now

            refreshList()

        Catch et7 As et7Exception
            et7.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            vIsProcessing = False
        End Try
    End Sub

    Private Sub btnPriMonth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPriMonth.Click
        Try
            vIsProcessing = True
            ' The date keeps today's day and moves back one month. refreshList uses only its year
            ' and month, so the exact day has no effect.
            dtpMonth.Value = Now.AddMonths(-1)

            refreshList()

        Catch et7 As et7Exception
            et7.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            vIsProcessing = False
        End Try
    End Sub

    Private Sub dtpMonth_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpMonth.ValueChanged
        Try
            ' 指定された月の履歴を表示する
            refreshList()

        Catch et7 As et7Exception
            et7.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Sub

    Private Sub btnClassOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClassOrder.Click
        Try
            vIsProcessing = True
            ' Asks getAllData for rows ordered by school level instead of by date.
            vOrderMode = historyItem.GET_ORDER_TYPE.SchLvlOrder

            refreshList()

        Catch et7 As et7Exception
            et7.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            vIsProcessing = False
        End Try
    End Sub

    Private Sub cmbClass_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbClass.SelectedIndexChanged
        vIsProcessing = True

        Dim sCurText As String = String.Empty
        Dim iCurIndex As Integer = 0
        Dim vlStudents As ArrayList = Nothing
        Dim vlData As ArrayList = Nothing
        Dim iItemIndex As Integer = 0
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Any selection in the student combo is dropped because the items are rebuilt below.
            sCurText = cmbStudent.Text
            iCurIndex = cmbStudent.SelectedIndex

            cmbStudent.BeginUpdate()
            cmbStudent.Items.Clear()
            vlStudents = New ArrayList
            ' Students are loaded only for a real class. Index 0 (all classes) empties and
            ' disables the student filter.
            If cmbClass.SelectedIndex > 0 Then
                cmbStudent.Enabled = True
                ' The class index can only be above 0 after cmbSch_SelectedIndexChanged has loaded
                ' classes for the selected level, so cmbSch.Tag at cmbSch.SelectedIndex gives that
                ' level.
                For Each oStudent As studentItem In studentItem.getDataByClass(conn, CType(CType(cmbSch.Tag, ArrayList)(cmbSch.SelectedIndex), schoolLevelItem), _
                                                                   CType(CType(cmbClass.Tag, ArrayList)(cmbClass.SelectedIndex), String))
                    ' Same placeholder scheme as the teacher combo: an empty studentItem at Tag
                    ' index 0 keeps indices aligned with the "all students" entry. A class with no
                    ' students leaves the combo empty.
                    If cmbStudent.Items.Count < 1 Then
                        Dim oAllStudent As New studentItem
                        vlStudents.Add(oAllStudent)
                        cmbStudent.Items.Add(ALL_STUDENTS)
                    End If
                    vlStudents.Add(oStudent)
                    cmbStudent.Items.Add(oStudent.Name)
                Next
                cmbStudent.Tag = vlStudents
                ' Selecting index 0 can raise cmbStudents_SelectedIndexChanged, which refreshes
                ' before the refresh below.
                If cmbStudent.Items.Count > 0 Then cmbStudent.SelectedIndex = 0
            Else
                cmbStudent.Items.Clear()
                cmbStudent.Enabled = False
            End If
            refreshList()

        Catch et7 As et7Exception
            et7.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            ' Always paired with the BeginUpdate above, even when loading students fails.
            cmbStudent.EndUpdate()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cmbStudents_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbStudent.SelectedIndexChanged
        vIsProcessing = True

        Try
            Me.Cursor = Cursors.WaitCursor
            cmbStudent.BeginUpdate()

            ' The chosen student is read from cmbStudent.Tag inside refreshList, which then
            ' ignores the level and class filters.
            refreshList()

        Catch et7 As et7Exception
            et7.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            cmbStudent.EndUpdate()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cmbTeacher_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTeacher.SelectedIndexChanged
        vIsProcessing = True

        Try
            Me.Cursor = Cursors.WaitCursor
            cmbTeacher.BeginUpdate()

            ' refreshList reads the teacher from cmbTeacher.Tag at the selected index and filters
            ' by its TeacherCode.
            refreshList()

        Catch et7 As et7Exception
            et7.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            cmbTeacher.EndUpdate()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

End Class
