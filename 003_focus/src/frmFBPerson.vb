' Shows one chosen student's correct rate for each period of a feedback test next to the overall
' rate, lets the user tick periods for review, and lists the review questions of the ticked
' periods so their question or answer sheets can be previewed and printed. TestInfo and Students
' must be set before the form loads. Load fills the student list, then localInitializeForm loads
' symbols, periods and the saved rate range and calls refreshResultList. That builds the result
' grid, reapplies the last selection mode through setChkBox and rebuilds the print grid through
' refreshPrintTab from the ticked rows that getChkBox returns. Printing goes through
' getPrintPdfProcessor for the chosen student and the checked questions, and addPrintHistory runs
' after each print.
Option Explicit On
Option Strict On
Imports focus.feedbacks
Imports focus.subjects
Imports focus.forms
Public Class frmFBPerson

#Region "定数定義"
    Const TAB_TITLE_RESULT As String = " - 結果"
    Const TAB_TITLE_STUDY As String = " - 復習"
    Private Const PRINTED_MSG As String = "済"
    Private Const NOT_PRINTED_MSG As String = "未"
    Private Const PART_PRINTED_MSG As String = "※"

    Private Const PRINT_COMPLETE_MSG As String = "プリンタへ印刷データを送信しました。"
    Private Const PRINT_NOT_DATA As String = "印刷されたプリントはありませんでした。"

    ''' <summary>
    ''' Subkey under General\ that FormClosing writes and localInitializeForm reads, holding the
    ''' From and To values of the rate range.
    ''' </summary>
    Private Const REG_FEEDBACK_PERSON As String = "FeedbackPerson"

    ''' <summary>
    ''' Defaults used when the registry has no From or To value, which give a starting range of 0 to
    ''' 60.
    ''' </summary>
    Private Const INITIAL_RESULT_FROM As String = "0"
    Private Const INITIAL_RESULT_TO As String = "60"
#End Region

#Region "プライベート変数"
    ''' <summary>
    ''' Holds the test passed in through TestInfo. localInitializeForm replaces its Periods, and
    ''' refreshResultList builds one result row per period in it.
    ''' </summary>
    Private vTestInfo As fbTestItem = Nothing
    ''' <summary>
    ''' The list order must match cmbStudents, because getSelectedStudent reads this list with the
    ''' combo's SelectedIndex.
    ''' </summary>
    Private vStudents As ArrayList = Nothing
    ''' <summary>
    ''' Loaded in localInitializeForm and used to turn a rounded rate into the symbol cell of each
    ''' result row.
    ''' </summary>
    Private vSymbols As fbResultSymbol = Nothing
    Private vSelectedPrintCount As Integer = 0
    ''' <summary>
    ''' True only while Load runs. It makes setChkBox return at once and stops
    ''' cmbStudents_SelectedIndexChanged from showing error messages.
    ''' </summary>
    Private vIsInitializing As Boolean = False
    ''' <summary>
    ''' Last mode picked with a selection button, reapplied by refreshResultList whenever the
    ''' student changes. While it is still Undefined, no Case in setChkBox matches and no feedback
    ''' cell is written.
    ''' </summary>
    Private vSelectionMode As CORRECT_SELECTION_MODE = CORRECT_SELECTION_MODE.Undefined
#End Region

#Region "プロパティ"
    ''' <summary>
    ''' Must be set before the form is shown; localInitializeForm reads TestName, TestCode and
    ''' Periods from it without a Nothing check.
    ''' </summary>
    Public Property TestInfo() As fbTestItem
        Get
            Return vTestInfo
        End Get
        Set(ByVal value As fbTestItem)
            vTestInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Items are read as students.studentItem; an empty or unset list makes Load throw before
    ''' anything is shown.
    ''' </summary>
    Public Property Students() As ArrayList
        Get
            Return vStudents
        End Get
        Set(ByVal value As ArrayList)
            vStudents = value
        End Set
    End Property
#End Region

#Region "フォームイベント"
    ''' <summary>
    ''' Saves the rate range before FinalizeForm decides whether to cancel the close. Any exception
    ''' is swallowed. If the registry write throws, FinalizeForm is never reached, and e.Cancel
    ''' keeps the value it came in with.
    ''' </summary>
    Private Sub frmFeedbackResult_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim regUser As Microsoft.Win32.RegistryKey = Nothing
        Try
            Me.Cursor = Cursors.WaitCursor

            '正答率をレジストに書く
            regUser = getUserRegistory("General\" & REG_FEEDBACK_PERSON)
            ' The Decimal values are stored as text, for example "60", and localInitializeForm
            ' reads them back through IsNumeric and CType.
            regUser.SetValue("From", Me.numResultFrom.Value.ToString)
            regUser.SetValue("To", Me.numResultTo.Value.ToString)
            regUser.Close()
            e.Cancel = FinalizeForm(Me, e)
        Catch ex As Exception

        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The steps run in a fixed order: fill the student combo, select the first entry, call
    ''' InitializeForm, then call localInitializeForm. Every exception is rethrown out of Load, and
    ''' vIsInitializing is reset in Finally whether or not loading succeeds.
    ''' </summary>
    Private Sub frmFeedbackResult_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lSubFormName As String = String.Empty
        Dim lFeedbackIndex As Integer = 0
        Try
            Me.Cursor = Cursors.WaitCursor
            vIsInitializing = True

            lSubFormName = "個人での復習"

            '生徒の一覧を設定
            Me.cmbStudents.Items.Clear()
            ' Both a missing list and an empty list end in the same critical error, code 384.
            If Me.vStudents Is Nothing Then
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, _
                                       384, False, _
                                       "復習対象の生徒データがありません。処理を中断します。", _
                                       MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
            End If
            If Me.vStudents.Count < 1 Then
                '生徒がいないときは処理を抜ける
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, _
                                       384, False, _
                                       "復習対象の生徒データがありません。処理を中断します。", _
                                       MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
            End If
            Dim tmpStudent As students.studentItem
            ' Names are added in list order, so combo index n is always student n of vStudents.
            For Each tmpStudent In Me.vStudents
                Me.cmbStudents.Items.Add(tmpStudent.Name)
            Next
            If Me.cmbStudents.Items.Count > 0 Then
                ' Setting the index raises SelectedIndexChanged, whose handler ignores errors while loading.
                ' That refresh runs before localInitializeForm loads Periods, and
                ' localInitializeForm builds the list again afterwards.
                Me.cmbStudents.SelectedIndex = 0
            End If

            InitializeForm(Me, lSubFormName, conn, True)

            localInitializeForm()

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            Me.Cursor = Cursors.Default
            vIsInitializing = False
        End Try
    End Sub

    ''' <summary>
    ''' Reads the rate range in this order: the config review rate first, then the registry value. A
    ''' registry value that is numeric and from 0 to 100 replaces the config value. A missing From
    ''' value reads as "0", so it also replaces the config value, giving 0. Only text that is not
    ''' numeric, or a number outside 0 to 100, leaves the config value in place.
    ''' </summary>
    Private Sub localInitializeForm()
        Dim regUser As Microsoft.Win32.RegistryKey = Nothing
        Dim ptnRate As String = String.Empty
        Try
            Me.lblTestName.Text = Me.vTestInfo.TestName
            ' Symbols must be loaded before refreshResultList, which calls getResultSymbol on
            ' every row.
            Me.vSymbols = fbResultSymbol.getData(conn)
            Me.numResultFrom.Value = config.fbConfig.getReviewRate(conn)

            'テストの大問を取得
            vTestInfo.Periods = fbPeriodItem.getAllData(conn, vTestInfo.TestCode, fbTestItem.TEST_DIV.Feedback, False, Nothing)

            '正答率設定を設定
            regUser = getUserRegistory("General\" & REG_FEEDBACK_PERSON)
            ptnRate = regUser.GetValue("From", INITIAL_RESULT_FROM).ToString
            If IsNumeric(ptnRate) Then
                ' A number such as 150 or -5 is ignored and the control keeps its current value.
                If CType(ptnRate, Integer) >= 0 AndAlso CType(ptnRate, Integer) <= 100 Then
                    Me.numResultFrom.Value = CType(ptnRate, Integer)
                End If
            End If
            ptnRate = regUser.GetValue("To", INITIAL_RESULT_TO).ToString
            regUser.Close()
            If IsNumeric(ptnRate) Then
                If CType(ptnRate, Integer) >= 0 AndAlso CType(ptnRate, Integer) <= 100 Then
                    Me.numResultTo.Value = CType(ptnRate, Integer)
                End If
            End If

            ' vIsInitializing is still true here, so the setChkBox call inside refreshResultList
            ' does nothing and no period starts ticked.
            refreshResultList()

            ' The preview button depends only on whether the first selected print row has a
            ' question PDF path.
            If Me.dgvPrint.SelectedRows.Count < 1 Then
                Me.btnPrintPreview.Enabled = False
            Else
                Me.btnPrintPreview.Enabled = questionItem.getPDFpath(conn, _
                                                        CType(Me.dgvPrint.SelectedRows(0).Tag, questionItem), _
                                                        questionItem.QA.Question) <> String.Empty
            End If
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the result grid for the student now chosen in cmbStudents, one row per period of
    ''' vTestInfo. Cells are added by position, so their order must match the designer columns. The
    ''' checkbox is the seventh cell, index 6, which dgvResult_CurrentCellDirtyStateChanged tests by
    ''' number. After the rows are built it reapplies vSelectionMode and rebuilds the print grid.
    ''' </summary>
    Private Sub refreshResultList()
        Dim lRow As DataGridViewRow = Nothing
        Dim lResultRateAll As Single = 0
        Dim lStudents As ArrayList = Nothing
        Dim lStudent As students.studentItem = Nothing
        Dim lTmpOrderedList As Collections.Specialized.OrderedDictionary = Nothing
        Dim lIndex As Integer = 0

        Try
            Me.Cursor = Cursors.WaitCursor
            Me.dgvResult.SuspendLayout()
            Me.cmbStudents.Enabled = False
            Me.dgvResult.Rows.Clear()

            lStudent = getSelectedStudent()

            '選択された生徒で結果を作成
            lTmpOrderedList = New Collections.Specialized.OrderedDictionary
            ' getResultRate takes a keyed collection of students; here it holds just the chosen
            ' one, so the rate is that student's alone.
            lTmpOrderedList.Add(lStudent.getStudentKey, lStudent)
            '各大問ごとに結果を作成
            Dim dtoPeriod As fbPeriodItem
            For Each dtoPeriod In Me.vTestInfo.Periods
                lRow = New DataGridViewRow
                lRow.Height = Me.dgvResult.RowTemplate.Height    '行の高さはグリッドの行テンプレートに合わせる

                Dim tsCell As DataGridViewTextBoxCell

                '大問番号
                tsCell = New DataGridViewTextBoxCell
                tsCell.Value = dtoPeriod.PeriodBigName
                lRow.Cells.Add(tsCell)

                '大問名
                tsCell = New DataGridViewTextBoxCell
                tsCell.Value = dtoPeriod.PeriodSubName
                lRow.Cells.Add(tsCell)

                '領域
                tsCell = New DataGridViewTextBoxCell
                tsCell.Value = dtoPeriod.PeriodName
                lRow.Cells.Add(tsCell)

                '全体の正答率
                tsCell = New DataGridViewTextBoxCell
                ' Overall rate as a percentage rounded to one decimal place. For example,
                ' AverageCorrect 3.5 over QuestionCount 5 gives 70, shown as "70.0".
                tsCell.Value = Math.Round(dtoPeriod.AverageCorrect / dtoPeriod.QuestionCount * 100, 1).ToString("##0.0")
                lRow.Cells.Add(tsCell)

                '該当生徒の正答率
                tsCell = New DataGridViewTextBoxCell
                lResultRateAll = fbResultItem.getResultRate(conn, _
                                                            Me.vTestInfo.TestCode, _
                                                            Me.vTestInfo.TestDiv, _
                                                            dtoPeriod.PeriodCode, _
                                                            dtoPeriod.QuestionPoint, _
                                                            lTmpOrderedList)
                ' A negative rate means there is no result, and the cell is left empty. setChkBox
                ' then skips the row because its rate is not numeric.
                If lResultRateAll < 0 Then
                    tsCell.Value = String.Empty
                Else
                    tsCell.Value = lResultRateAll.ToString("##0.0")
                End If
                lRow.Cells.Add(tsCell)

                '結果記号
                tsCell = New DataGridViewTextBoxCell
                ' Math.Round rounds halves to even, so a rate of 72.5 picks the symbol for 72 and
                ' 73.5 picks the symbol for 74.
                tsCell.Value = Me.vSymbols.getResultSymbol(CType(Math.Round(lResultRateAll), Integer))
                lRow.Cells.Add(tsCell)

                'チェックボックス
                Dim lChkBox As New DataGridViewCheckBoxCell
                lRow.Cells.Add(lChkBox)
                lChkBox.ReadOnly = False

                ' The period stored in the row tag is what getChkBox hands to refreshPrintTab.
                lRow.Tag = dtoPeriod
                Me.dgvResult.Rows.Add(lRow)
                Me.tsl.Text = _
                    "成績情報を読み込み中です。お待ちください・・・（" & _
                    (lIndex + 1).ToString & " / " & Me.vTestInfo.Periods.Count.ToString & "）"
                ' Lets the status label repaint while the rows are being built. Other user input is
                ' also handled during the loop, but the student list stays disabled until the build ends.
                Application.DoEvents()
                lIndex += 1
            Next

            Me.tsl.Text = String.Empty

            ' Reapplies the last button's rule to the new student's rows; it does nothing during
            ' Load or while the mode is Undefined.
            setChkBox(Me.vSelectionMode)
            refreshPrintTab()
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            ' Runs even on failure, so the student list is never left disabled and the status text
            ' is always cleared.
            Me.dgvResult.ResumeLayout()
            Me.cmbStudents.Enabled = True
            Me.Cursor = Cursors.Default
            showStatusMessage(String.Empty, Me.tsl, True)

        End Try
    End Sub

    ''' <summary>
    ''' Ticks or unticks the feedback cell of each row whose student rate is numeric, using the
    ''' inclusive range numResultFrom to numResultTo. AllStudents tests the overall rate, RoomOnly
    ''' tests the student's rate, and Both needs both rates in range. Example with range 0 to 60,
    ''' overall 72.0 and student 55.0: AllStudents gives False, RoomOnly gives True, Both gives
    ''' False. A row with an empty student rate keeps whatever value it had.
    ''' </summary>
    Private Sub setChkBox(ByVal pSelectMode As CORRECT_SELECTION_MODE)
        Dim lIndex As Integer = 0
        Dim lIsTarget As Boolean = False


        Dim lAll As Single = 0
        Dim lPart As Single = 0

        Try
            If vIsInitializing Then Return

            Me.Cursor = Cursors.WaitCursor

            ' Writing a feedback cell raises dgvResult.CellValueChanged, so colResultCheck_Changed
            ' rebuilds the print grid for each row written; callers still call refreshPrintTab
            ' once the loop ends.
            For Each lRow As DataGridViewRow In Me.dgvResult.Rows
                lIsTarget = False
                'セルの内容が数値の場合のみ
                If IsNumeric(lRow.Cells.Item(Me.colResultRate.Index).Value.ToString) Then
                    ' A non-numeric overall rate counts as 0, so it passes only a range that
                    ' starts at 0.
                    If IsNumeric(lRow.Cells.Item(Me.colAllResultRate.Index).Value) Then
                        lAll = CType(lRow.Cells.Item(Me.colAllResultRate.Index).Value, Single)
                    Else
                        lAll = 0
                    End If

                    If IsNumeric(lRow.Cells.Item(Me.colResultRate.Index).Value) Then
                        lPart = CType(lRow.Cells.Item(Me.colResultRate.Index).Value, Single)
                    Else
                        lPart = 0
                    End If


                    Select Case pSelectMode
                        Case CORRECT_SELECTION_MODE.AllStudents
                            lRow.Cells.Item(Me.colFeedBack.Index).Value = _
                                (lAll >= Convert.ToSingle(Me.numResultFrom.Value) AndAlso _
                                lAll <= Convert.ToSingle(Me.numResultTo.Value))
                        Case CORRECT_SELECTION_MODE.RoomOnly
                            lRow.Cells.Item(Me.colFeedBack.Index).Value = _
                                (lPart >= Convert.ToSingle(Me.numResultFrom.Value) AndAlso _
                                lPart <= Convert.ToSingle(Me.numResultTo.Value))
                        Case CORRECT_SELECTION_MODE.Both
                            lRow.Cells.Item(Me.colFeedBack.Index).Value = _
                                (lAll >= Convert.ToSingle(Me.numResultFrom.Value) AndAlso _
                                lAll <= Convert.ToSingle(Me.numResultTo.Value) AndAlso _
                                lPart >= Convert.ToSingle(Me.numResultFrom.Value) AndAlso _
                                lPart <= Convert.ToSingle(Me.numResultTo.Value))

                    End Select
                End If
                Me.tsl.Text = _
                    "復習情報の設定中です。お待ちください・・・（" & _
                    (lIndex + 1).ToString & " / " & Me.dgvResult.Rows.Count.ToString & "）"
                Application.DoEvents()
                lIndex += 1
            Next
            Me.tsl.Text = String.Empty

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            Me.Cursor = Cursors.Default

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the print grid from the ticked periods, listing every question of every review
    ''' section once. Questions are deduplicated by Key across all ticked periods, so a question
    ''' shared by two periods appears only under the first period in the result grid's current row
    ''' order. Every rebuild starts each print check as False, so checks made earlier are lost.
    ''' </summary>
    Private Sub refreshPrintTab()
        Dim lRow As DataGridViewRow = Nothing
        Dim lQuestions As Collections.Hashtable = Nothing
  
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.dgvPrint.SuspendLayout()
            Me.pnlPrintMainHead.SuspendLayout()
            Me.lblTitleTest.SuspendLayout()

            '前回の行を削除
            Me.dgvPrint.Rows.Clear()

            lQuestions = New Collections.Hashtable
            'チェックの入っているテスト単位を1件ずつ処理
            For Each dtoPeriod As fbPeriodItem In getChkBox()
                ' Sections come from the period's review items for this test, read with the
                ' Feedback test kind.
                For Each dtoSection As subjects.sectionItem In dtoPeriod.getReviewItems(conn, Me.vTestInfo.TestCode, fbTestItem.TEST_DIV.Feedback)
                    '単元に含まれる問題を取得・設定
                    For Each dtoQuestion As subjects.questionItem In dtoSection.getQuestions(conn)
                        If Not lQuestions.ContainsKey(dtoQuestion.Key) Then
                            '行の作成
                            lRow = New DataGridViewRow
                            lRow.Height = Me.dgvPrint.RowTemplate.Height    '行の高さはグリッドの行テンプレートに合わせる

                            Dim tsCellTestCode As DataGridViewTextBoxCell
                            Dim tsCellTestName As DataGridViewTextBoxCell
                            Dim tsCellSectionName As DataGridViewTextBoxCell
                            Dim tsCellQName As DataGridViewTextBoxCell

                            '大問番号
                            tsCellTestCode = New DataGridViewTextBoxCell
                            tsCellTestCode.Value = dtoPeriod.PeriodBigName
                            lRow.Cells.Add(tsCellTestCode)
                            tsCellTestCode.ReadOnly = True

                            '領域名
                            tsCellTestName = New DataGridViewTextBoxCell
                            tsCellTestName.Value = dtoPeriod.PeriodName
                            lRow.Cells.Add(tsCellTestName)
                            tsCellTestName.ReadOnly = True

                            '選択チェックボックス
                            Dim tsCellCheckBox As New DataGridViewCheckBoxCell
                            lRow.Cells.Add(tsCellCheckBox)
                            tsCellCheckBox.ReadOnly = False
                            tsCellCheckBox.Value = False

                            '単元名
                            tsCellSectionName = New DataGridViewTextBoxCell
                            tsCellSectionName.Value = dtoSection.Name
                            lRow.Cells.Add(tsCellSectionName)
                            tsCellSectionName.ReadOnly = True

                            '問題名
                            tsCellQName = New DataGridViewTextBoxCell
                            tsCellQName.Value = dtoQuestion.Name
                            lRow.Cells.Add(tsCellQName)
                            tsCellQName.ReadOnly = True

                            'タグに問題データを設定
                            lRow.Tag = dtoQuestion

                            'グリッドに追加
                            Me.dgvPrint.Rows.Add(lRow)

                            '問題一覧に追加
                            lQuestions.Add(dtoQuestion.Key, dtoQuestion)

                        End If
                    Next dtoQuestion

                Next
            Next dtoPeriod

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            Me.dgvPrint.ResumeLayout()
            Me.pnlPrintMainHead.ResumeLayout()
            Me.lblTitleTest.ResumeLayout()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Returns the period tags of ticked result rows in the grid's current display order. A cell
    ''' that was never written holds Nothing, which CType turns into False, so that row is left out.
    ''' </summary>
    Private Function getChkBox() As ArrayList
        Dim lTmpChkBox As ArrayList = Nothing
        Dim lRet As ArrayList = Nothing
        Try
            lTmpChkBox = New ArrayList
            For Each lRow As DataGridViewRow In Me.dgvResult.Rows
                If CType(lRow.Cells.Item(Me.colFeedBack.Index).Value, Boolean) Then
                    lTmpChkBox.Add(lRow.Tag)
                End If
            Next
            lRet = lTmpChkBox
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
        Return lRet
    End Function

    '　つまみが移動した時の動きを記述できる
    Private Sub dgvPrint_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dgvPrint.ColumnWidthChanged
        Try
            ' Keeps the header label as wide as the first two print columns together.
            Me.lblTitleTest.Width = Me.colPrintTestCode.Width + Me.colPrintTestName.Width
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Commits a click in the print check column at once, so CellValueChanged fires right away and
    ''' not when the cell loses focus. dgvPrint_CellValueChanged then updates the print menus.
    ''' </summary>
    Private Sub dgvPrint_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvPrint.CurrentCellDirtyStateChanged
        Try
            If (Me.dgvPrint.CurrentCellAddress.X = Me.colPrintCheck.Index AndAlso _
                Me.dgvPrint.IsCurrentCellDirty) Then
                '変更がコミットされていることを保証する
                Me.dgvPrint.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Counts the checked print rows and the checked rows that have a question PDF. It shows a
    ''' status warning if any checked row lacks one. Preview is allowed only when exactly one row is
    ''' selected and that row has either a question or an answer PDF. Example: 5 rows with 2 checked
    ''' enables both Check All and Clear All. btnPrintAll needs at least one checked row with a
    ''' question PDF.
    ''' </summary>
    Private Sub setButtonEnabled()
        Dim lChkCount As Integer = 0
        Dim lChkCountEnabled As Integer = 0
        Dim lQuestion As questionItem = Nothing
        Try
            Me.tsl.Text = String.Empty
            For Each lRow As DataGridViewRow In Me.dgvPrint.Rows
                If CType(lRow.Cells.Item(Me.colPrintCheck.Index).Value, Boolean) Then
                    lChkCount += 1
                    lQuestion = CType(lRow.Tag, questionItem)
                    If questionItem.getPDFpath(conn, lQuestion, questionItem.QA.Question) = String.Empty Then
                        '印刷できない問題がある
                        Me.tsl.Text = "印刷できない復習プリントがあります。"
                    Else
                        lChkCountEnabled += 1
                    End If
                End If
            Next

            '1行だけ選択されている場合
            If Me.dgvPrint.Rows.GetRowCount(DataGridViewElementStates.Selected) = 1 Then
                lQuestion = CType(Me.dgvPrint.SelectedRows(0).Tag, questionItem)
                Me.btnPrintPreview.Enabled = _
                    questionItem.getPDFpath(conn, lQuestion, questionItem.QA.Question) <> String.Empty OrElse _
                    questionItem.getPDFpath(conn, lQuestion, questionItem.QA.Answer) <> String.Empty
            Else
                'それ以外の場合
                Me.btnPrintPreview.Enabled = False
            End If

            Me.btnPrintAll.Enabled = (lChkCountEnabled > 0)
            Me.mnuCheckAll.Enabled = (Me.dgvPrint.Rows.Count - lChkCount) > 0
            Me.mnuClearAll.Enabled = (lChkCount > 0)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Each write raises dgvPrint.CellValueChanged, so the print menus are recomputed for every
    ''' row. On an empty grid CurrentCell is Nothing and the column test throws, but only after the
    ''' loop has run, and the exception is swallowed.
    ''' </summary>
    Private Sub setAllCheck(ByVal pValue As Boolean)
        Try
            Me.Cursor = Cursors.WaitCursor
            For Each lRow As DataGridViewRow In Me.dgvPrint.Rows
                lRow.Cells.Item(Me.colPrintCheck.Index).Value = pValue
            Next
            '選択セルが変更列にある場合、変更内容を確定する
            If Me.dgvPrint.CurrentCell.ColumnIndex = Me.colPrintCheck.Index Then
                Me.dgvPrint.CurrentCell = Nothing
            End If


        Catch ex As Exception

        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub
    Private Sub mnuCheckAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCheckAll.Click, mnuClearAll.Click
        ' The sender's name picks the value: the Check All item gives True, and the Clear All item
        ' gives False.
        setAllCheck(CType(sender, ToolStripMenuItem).Name = Me.mnuCheckAll.Name)
    End Sub

    ''' <summary>
    ''' Returns the questions of checked print rows in display order. The second loop casts each tag
    ''' to questionItem, so a tag of another type throws here.
    ''' </summary>
    Private Function getSelectedQuestions() As ArrayList
        Dim lTmpQuestions As ArrayList = Nothing
        Dim lRet As ArrayList = Nothing
        Try
            lTmpQuestions = New ArrayList
            For Each tmpRow As DataGridViewRow In Me.dgvPrint.Rows
                If CType(tmpRow.Cells.Item(Me.colPrintCheck.Index).Value, Boolean) Then
                    lTmpQuestions.Add(tmpRow.Tag)
                End If
            Next

            lRet = New ArrayList
            For Each lPrintableQuestion As questionItem In lTmpQuestions
                lRet.Add(lPrintableQuestion)
            Next

            Return lRet
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
        Return lRet
    End Function
#End Region

#Region "プリント"

    ''' <summary>
    ''' One handler serves both menu items; the sender's name decides whether the question or the
    ''' answer sheet is shown. With no selected row, SelectedRows(0) throws and the general preview
    ''' error, code 137, is shown.
    ''' </summary>
    Private Sub mnuPreviewQ_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPreviewQ.Click, mnuPreviewA.Click
        Dim pQA As questionItem.QA = questionItem.QA.Question
        Try
            If CType(sender, ToolStripMenuItem).Name = Me.mnuPreviewQ.Name Then
                pQA = questionItem.QA.Question
            Else
                pQA = questionItem.QA.Answer
            End If
            ' The selected row's sheet is previewed, as btnPrintPreview_Click does.
            PreviewPrint(pQA, CType(Me.dgvPrint.SelectedRows(0).Tag, questionItem))
        Catch ex As et7Exception
            ex.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 137, False, "データのプレビュー時にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Previews a single sheet with no student attached. If the question has no file of the
    ''' requested kind, nothing is added and the method returns without showing anything.
    ''' </summary>
    Private Sub PreviewPrint(ByVal pQA As questionItem.QA, ByVal pItem As questionItem)
        Dim lProcessor As prints.pdfPrintProcessor = Nothing
        Try
            lProcessor = New prints.pdfPrintProcessor
            lProcessor.Items = New ArrayList
            If Not pItem.getFileInfo(pQA) Is Nothing Then
                lProcessor.Items.Add( _
                    prints.printCtrl.getPrintingParameterByQuesion(pQA, pItem, Nothing). _
                        getPrintableName(conn, prints.printItem.PRINTING_MODE.Preview))
            End If
            If lProcessor.Items.Count > 0 Then
                lProcessor.Preview(conn, Me)
            End If
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub checkInput()
        Try
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Prints the question or answer sheets of all checked rows for the chosen student. History is
    ''' written only after Print returns without throwing. When no sheet can be built, it only sets
    ''' the status text.
    ''' </summary>
    Private Sub mnuPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPrintQ.Click, mnuPrintA.Click
        Dim lPrintProc As prints.pdfPrintProcessor = Nothing
        Dim pQA As questionItem.QA = questionItem.QA.Question
        Try
            checkInput()
            If CType(sender, ToolStripMenuItem).Name = Me.mnuPrintQ.Name Then
                pQA = questionItem.QA.Question
            Else
                pQA = questionItem.QA.Answer
            End If
            lPrintProc = getPrintPdfProcessor(pQA)

            If lPrintProc.Items.Count < 1 Then
                Me.tsl.Text = PRINT_NOT_DATA
                Exit Sub
            End If
            lPrintProc.Print(conn, MyBase.Text, 1)
            Me.tsl.Text = PRINT_COMPLETE_MSG
            addPrintHistory(pQA)
        Catch ex As et7Exception
            ex.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 200, False, "プリントの印刷中にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds both processors before printing anything, then prints questions and then answers.
    ''' Each kind's history is added right after its own print. If the answer print throws, the
    ''' question history is already saved.
    ''' </summary>
    Private Sub mnuPrintBoth_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPrintBoth.Click
        Dim lPrintProcQ As prints.pdfPrintProcessor = Nothing
        Dim lPrintProcA As prints.pdfPrintProcessor = Nothing
        Try
            checkInput()
            lPrintProcQ = getPrintPdfProcessor(questionItem.QA.Question)
            lPrintProcA = getPrintPdfProcessor(questionItem.QA.Answer)

            If lPrintProcQ.Items.Count < 1 AndAlso lPrintProcA.Items.Count < 1 Then
                Me.tsl.Text = PRINT_NOT_DATA
                Exit Sub
            End If
            If lPrintProcQ.Items.Count > 0 Then
                lPrintProcQ.Print(conn, MyBase.Text, 1)
                addPrintHistory(questionItem.QA.Question)
            End If
            If lPrintProcA.Items.Count > 0 Then
                lPrintProcA.Print(conn, MyBase.Text, 1)
                addPrintHistory(questionItem.QA.Answer)
            End If

            Me.tsl.Text = PRINT_COMPLETE_MSG
        Catch ex As et7Exception
            ex.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 200, False, "プリントの印刷中にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one printable item per checked question for the chosen student and skips any question
    ''' whose parameter comes back Nothing. Example: 3 checked questions, one giving Nothing,
    ''' produce 2 items while the bar reaches 3 / 3. The form is disabled while the items are built,
    ''' so the DoEvents calls repaint it without taking input. Finally always turns it back on.
    ''' </summary>
    Private Function getPrintPdfProcessor(ByVal pQA As questionItem.QA) As prints.pdfPrintProcessor
        Dim lStudents As Collections.Specialized.OrderedDictionary = Nothing
        Dim lQuestions As ArrayList = Nothing
        Dim lPrintable As prints.pdfPrintProcessor = Nothing
        Dim lPrintingItem As prints.printItem = Nothing
        Dim lStudent As students.studentItem = Nothing
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.Enabled = False

            ' Holds a single student, so the outer loop runs exactly once.
            lStudents = New Collections.Specialized.OrderedDictionary
            lStudent = getSelectedStudent()
            lStudents.Add(lStudent.getStudentKey, lStudent)

            lQuestions = getSelectedQuestions()

            Me.sBar.Maximum = lQuestions.Count
            Me.sBar.Value = 0

            lPrintable = New prints.pdfPrintProcessor
            lPrintable.Items = New ArrayList
            'テスト単位で処理
            For Each lKey As String In lStudents.Keys
                lStudent = CType(lStudents.Item(lKey), students.studentItem)

                For Each lQuestion As questionItem In lQuestions
                    lPrintingItem = prints.printCtrl.getPrintingParameterByQuesion(pQA, lQuestion, lStudent)
                    If Not lPrintingItem Is Nothing Then
                        lPrintable.Items.Add(lPrintingItem.getPrintableName(conn, prints.printItem.PRINTING_MODE.Print))
                    End If
                    ' The guard stops the bar from going past Maximum, which was set to the
                    ' question count.
                    If Me.sBar.Value < Me.sBar.Maximum Then
                        Me.sBar.Value += 1
                    End If

                    Me.tsl.Text = _
                        "印刷の準備中です（" & (Me.sBar.Value).ToString & " / " & Me.sBar.Maximum.ToString & "）"
                    Application.DoEvents()

                Next
            Next
            Return lPrintable

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            Me.Enabled = True
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Writes one history record per checked question, read again from the grid, that has a PDF
    ''' path of the given kind. Each record carries the chosen student's UnqCode, a new teacherItem,
    ''' a count of 1 and the test code.
    ''' </summary>
    Private Sub addPrintHistory(ByVal pQA As questionItem.QA)
        Try
            ' 印刷したプリントごとに、選ばれている生徒を対象として記録する
            For Each lQuestion As questionItem In getSelectedQuestions()
                If questionItem.getPDFpath(conn, lQuestion, pQA) <> String.Empty Then
                    Call New prints.historyItem(conn, Now, lQuestion, pQA, getSelectedStudent().UnqCode, New students.teacherItem, 1, Me.vTestInfo.TestCode).addData(conn)
                End If
            Next
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Each move of the current cell re-evaluates the print buttons; any failure is swallowed.
    ''' </summary>
    Private Sub dgvPrint_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvPrint.CurrentCellChanged
        Try
            Me.setButtonEnabled()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub dgvResult_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvResult.CurrentCellDirtyStateChanged
        ' 6 is the position of the feedback checkbox cell added in refreshResultList; committing
        ' at once lets colResultCheck_Changed rebuild the print grid as soon as the box is
        ' clicked.
        If (Me.dgvResult.CurrentCellAddress.X = 6 AndAlso _
            Me.dgvResult.IsCurrentCellDirty) Then
            '変更がコミットされていることを保証する
            Me.dgvResult.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub
#End Region

#Region "イベント"
    ''' <summary>
    ''' Fires for any value change in the result grid, including writes made by setChkBox. Each one
    ''' rebuilds the print grid and clears its checks.
    ''' </summary>
    Private Sub colResultCheck_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvResult.CellValueChanged
        Try
            'チェックボックスの状態を復習プリントの一覧（印刷タブ）に反映
            refreshPrintTab()
        Catch ex As et7Exception
            ex.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Sub

    '各種ボタンの動作
    Private Sub btnPrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintPreview.Click
        Dim lQuestionItem As questionItem = Nothing
        Try

            ' Only the question sheet of the first selected row is previewed. A row with no
            ' question PDF gives a warning instead.
            lQuestionItem = CType(Me.dgvPrint.SelectedRows(0).Tag, questionItem)
            If questionItem.getPDFpath(conn, lQuestionItem, questionItem.QA.Question) = String.Empty Then
                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 137, False, "プリントデータがない為、プレビューすることができません。", MessageBoxIcon.Warning, MessageBoxButtons.OK, Nothing)
            End If
            PreviewPrint(questionItem.QA.Question, lQuestionItem)
        Catch ex As et7Exception
            ex.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 137, False, "データのプレビュー時にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Prints only the question sheets of the checked rows and records history for the question
    ''' kind only.
    ''' </summary>
    Private Sub btnPrintAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintAll.Click
        Dim lPrintProc As prints.pdfPrintProcessor = Nothing
        Try
            checkInput()
            Me.Cursor = Cursors.WaitCursor
            lPrintProc = getPrintPdfProcessor(questionItem.QA.Question)

            If lPrintProc.Items.Count < 1 Then
                Me.tsl.Text = PRINT_NOT_DATA
                Exit Sub
            End If
            lPrintProc.Print(conn, MyBase.Text, 1)
            Me.tsl.Text = PRINT_COMPLETE_MSG
            addPrintHistory(questionItem.QA.Question)
        Catch ex As et7Exception
            ex.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 200, False, "プリントの印刷中にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            ' Closing goes through FormClosing, which saves the rate range.
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The symbol column is ordered by the number getResultFromSymbol returns for each symbol. The
    ''' two other listed columns are compared with CInt, which rounds half to even, so "72.5"
    ''' compares as 72. An empty or non-numeric cell throws before Handled is set, and the exception
    ''' is swallowed, so that pair falls back to the grid's default comparison.
    ''' </summary>
    Private Sub dgvResult_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles dgvResult.SortCompare
        Dim val1 As Integer = 0
        Dim val2 As Integer = 0

        Try
            If e.Column.Index = colResultSymbol.Index Then
                val1 = CType(fbResultSymbol.getResultFromSymbol(e.CellValue1.ToString), Integer)
                val2 = CType(fbResultSymbol.getResultFromSymbol(e.CellValue2.ToString), Integer)
                e.SortResult = val1 - val2
                e.Handled = True
            ElseIf e.Column.Index = Me.colResultNo.Index OrElse e.Column.Index = Me.colResultRate.Index Then
                e.SortResult = CInt(e.CellValue1) - CInt(e.CellValue2)
                e.Handled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub dgvPrint_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles dgvPrint.SortCompare
        Try
            ' Compares the first print column as whole numbers; a value that CInt cannot convert
            ' leaves that pair to the default comparison.
            If e.Column.Index = Me.colPrintTestCode.Index Then
                e.SortResult = CInt(e.CellValue1) - CInt(e.CellValue2)
                e.Handled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Function getSelectedStudent() As students.studentItem
        ' Depends on the combo and vStudents sharing order. With no selection, SelectedIndex is -1
        ' and the indexer throws.
        Return CType(Me.vStudents.Item(Me.cmbStudents.SelectedIndex), students.studentItem)
    End Function

    ''' <summary>
    ''' Runs only for the check column, and only while the context menu cmnPreview is hidden. It
    ''' stores the selected row's question in the menu's Tag. The print menus are enabled from the
    ''' checked rows: Both needs a question PDF and an answer PDF among them, though not on the same
    ''' row. Example: row A with only a question PDF and row B with only an answer PDF, both
    ''' checked, enable all three. While the menu is showing, no row is counted, so every print menu
    ''' and btnPrintAll end up disabled.
    ''' </summary>
    Private Sub dgvPrint_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvPrint.CellValueChanged
        Dim lQuestion As questionItem = Nothing
        Dim lExistQPdf As Boolean = False
        Dim lExistAPdf As Boolean = False

        Try
            If e.ColumnIndex = Me.colPrintCheck.Index Then
                For Each lRow As DataGridViewRow In Me.dgvPrint.Rows
                    '右クリックの場合
                    If Not Me.cmnPreview.Visible Then
                        '現在の問題をメニューに持たせる
                        If Me.dgvPrint.SelectedRows.Count > 0 Then
                            lQuestion = CType(Me.dgvPrint.SelectedRows(0).Tag, questionItem)
                            Me.cmnPreview.Tag = lQuestion
                        End If
                        If CType(CType(lRow.Cells(Me.colPrintCheck.Index), DataGridViewCheckBoxCell).Value, Boolean) Then
                            lQuestion = CType(lRow.Tag, questionItem)
                            '問題が存在する場合
                            If questionItem.getPDFpath(conn, lQuestion, questionItem.QA.Question) <> String.Empty Then
                                lExistQPdf = True
                            End If
                            '解答が存在する場合
                            If questionItem.getPDFpath(conn, lQuestion, questionItem.QA.Answer) <> String.Empty Then
                                lExistAPdf = True
                            End If
                        End If
                    End If
                Next
                Me.mnuPrintQ.Enabled = lExistQPdf
                Me.mnuPrintA.Enabled = lExistAPdf
                Me.mnuPrintBoth.Enabled = (Me.mnuPrintQ.Enabled AndAlso Me.mnuPrintA.Enabled)

                Me.btnPrintAll.Enabled = (Me.mnuPrintQ.Enabled OrElse Me.mnuPrintA.Enabled)
            End If
        Catch ex As et7Exception
            ex.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Sub

    Private Sub dgvPrint_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvPrint.SelectionChanged
        Dim lQuestionItem As questionItem = Nothing

        Try
            ' With nothing selected there is no tag to read, so the button is simply turned off.
            If Me.dgvPrint.SelectedRows.Count < 1 Then
                Me.btnPrintPreview.Enabled = False
                Return
            End If

            Me.Cursor = Cursors.WaitCursor
            lQuestionItem = CType(Me.dgvPrint.SelectedRows(0).Tag, questionItem)
           
            Me.btnPrintPreview.Enabled = questionItem.getPDFpath(conn, _
                                                        lQuestionItem, _
                                                        questionItem.QA.Question) <> String.Empty
        Catch ex As et7Exception
            ex.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            Me.Cursor = Cursors.Default

        End Try
    End Sub

    Private Sub cmbStudents_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbStudents.SelectedIndexChanged
        Try
            ' Skips the -1 index that the combo reports when it has no selection.
            If Me.cmbStudents.SelectedIndex < 0 Then Exit Sub
            refreshResultList()

        Catch ex As et7Exception
            ' Errors raised during Load, including the early refresh from setting SelectedIndex,
            ' are dropped without a message.
            If Not vIsInitializing Then ex.showMessage()
        Catch ex As Exception
            If Not vIsInitializing Then
                oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
            End If
        End Try
    End Sub

    Private Sub btnSelectionAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectionAll.Click, btnSelectionRoom.Click, btnSelectionBoth.Click
        Dim lMode As CORRECT_SELECTION_MODE = CORRECT_SELECTION_MODE.Both
        Try
            ' The range must not be reversed; equal bounds are allowed, for example From 60 and To
            ' 60 selects rates of exactly 60.0.
            If Me.numResultFrom.Value > Me.numResultTo.Value Then
                Me.numResultFrom.Select()
                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 179, False, _
                                       "正答率の指定に誤りがあります。", MessageBoxIcon.Warning, MessageBoxButtons.OK, Nothing)
            End If
            Select Case CType(sender, System.Windows.Forms.Button).Name
                Case Me.btnSelectionAll.Name '全体
                    lMode = CORRECT_SELECTION_MODE.AllStudents
                Case Me.btnSelectionRoom.Name '個人
                    lMode = CORRECT_SELECTION_MODE.RoomOnly
                Case Me.btnSelectionBoth.Name '両方
                    lMode = CORRECT_SELECTION_MODE.Both
            End Select
            ' The mode is stored before it is applied, so a later student change reapplies the
            ' same rule.
            vSelectionMode = lMode

            ' The order matters: tick the periods, rebuild the print grid from those ticks, then
            ' set the buttons from the new print rows.
            setChkBox(lMode)
            refreshPrintTab()
            setButtonEnabled()

        Catch ex As et7Exception
            ex.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try

    End Sub
#End Region
End Class
