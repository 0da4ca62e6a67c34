' Shows one feedback test's score rate for each test period across the chosen classes. The user
' ticks the periods whose rate falls inside a from–to range, and the ticked periods become a
' deduplicated list of review worksheets that can be previewed, printed and logged. TestInfo and
' Classes must be set before the form loads, because Load and every later step read them. Data
' moves from dgvResult (one row per period, Tag holds the period) through getChkBox and
' refreshPrintTab into dgvPrint (one row per worksheet, Tag holds the question). From there,
' ticked rows go through getSelectedQuestions into the print job and the history records.
Imports focus.feedbacks

Public Class frmFBClass

#Region " フィールド "
    Private Const TAB_TITLE_RESULT As String = " - 結果"
    Private Const TAB_TITLE_STUDY As String = " - 復習"

    Private Const PRINTED_MSG As String = "済"
    Private Const NOT_PRINTED_MSG As String = "未"
    Private Const PART_PRINTED_MSG As String = "※"

    Private Const PRINT_COMPLETE_MSG As String = "プリンタへ印刷データを送信しました。"
    Private Const PRINT_NOT_DATA As String = "印刷されたプリントはありませんでした。"

    ''' <summary>
    ''' Set through TestInfo before Load. Its Periods list is filled in localInitializeForm, and
    ''' each period becomes one row of dgvResult.
    ''' </summary>
    Private vTestInfo As fbTestItem = Nothing
    ''' <summary>
    ''' Set through Classes before Load, holding schoolLevelClass items. It selects the tested
    ''' students and gets one history record per class. A Nothing value makes the For Each in Load
    ''' throw.
    ''' </summary>
    Private vClasses As ArrayList = Nothing
    ''' <summary>
    ''' Loaded once in localInitializeForm. It must exist before refreshResultList runs, because
    ''' every result row asks it for a symbol.
    ''' </summary>
    Private vSymbols As fbResultSymbol = Nothing
    Private vSelectedPrintCount As Integer = 0
#End Region

#Region " プロパティ "
    Public Property TestInfo() As fbTestItem
        Get
            Return vTestInfo
        End Get
        Set(ByVal Value As fbTestItem)
            vTestInfo = Value
        End Set
    End Property
    Public Property Classes() As ArrayList
        Get
            Return vClasses
        End Get
        Set(ByVal Value As ArrayList)
            vClasses = Value
        End Set
    End Property
#End Region

#Region " フォームイベント実装関数群 "
    ''' <summary>
    ''' Saves the current lower bound as the review rate so the next opening starts from it, then
    ''' lets FinalizeForm decide whether the close is cancelled. Any exception is swallowed, so a
    ''' failed save does not block closing, and the cursor is always restored.
    ''' </summary>
    Private Sub frmFeedbackResult_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Cursor = Cursors.WaitCursor
            Call Global.focus.config.fbConfig.setReviewRate(conn, CInt(numResultFrom.Value))
            e.Cancel = Global.focus.forms.modFormCommon.FinalizeForm(Me, e)
        Catch ex As Exception

        Finally
            Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub frmFeedbackResult_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim vTitle As String = String.Empty
        Dim vCount As Integer = 0
        Try
            Cursor = Cursors.WaitCursor

            vTitle = "全体・クラスでの復習"

            'クラスを設定する
            For Each vClass As focus.students.schoolLevelClass In vClasses
                ' One dark-blue label per class goes into flpClasses, in the order of vClasses, so
                ' the user sees which classes the rates cover.
                Dim vLabel = New Label()
                vLabel.Text = vClass.ClassName
                vLabel.ForeColor = Color.MidnightBlue
                flpClasses.Controls.Add(vLabel)
            Next
            'フォームの初期化
            Call Global.focus.forms.modFormCommon.InitializeForm(Me, vTitle, conn, True)

            Call localInitializeForm()

        Catch oEx As et7Exception
            Throw oEx
        Catch ex As Exception
            Throw ex
        Finally
            Cursor = Cursors.Default

        End Try
    End Sub
    ''' <summary>
    ''' The order matters: symbols and periods must be loaded before refreshResultList, which reads
    ''' vTestInfo.Periods and vSymbols for every row.
    ''' </summary>
    Private Sub localInitializeForm()
        Try
            lblTestName.Text = vTestInfo.TestName
            vSymbols = fbResultSymbol.getData(conn)

            ' Setting the value can raise numResult_ValueChanged. At this point the result grid is
            ' still empty, so that handler only rebuilds an empty print list and adjusts the two
            ' bounds.
            numResultFrom.Value = Global.focus.config.fbConfig.getReviewRate(conn)
            ' Replaces any Periods already on the test item with the feedback periods read from
            ' the database; refreshResultList iterates exactly this list.
            vTestInfo.Periods = fbPeriodItem.getAllData(conn, vTestInfo.TestCode, fbTestItem.TEST_DIV.Feedback, False, Nothing)
            'テスト結果
            refreshResultList()
        Catch oEx As et7Exception
            Throw oEx
        Catch ex As Exception
            Throw ex
        Finally
        End Try
    End Sub
#End Region

#Region " 全体/クラス成績"
    ''' <summary>
    ''' Rebuilds dgvResult from scratch with one row per period. Cells are added in grid column
    ''' order (big name, sub name, name, rate, symbol, level, check), so the cell positions must
    ''' stay aligned with the designer columns that other methods index by. The rows are filled
    ''' before they are added to the grid, so no CellValueChanged fires until setChkBox runs at the
    ''' end.
    ''' </summary>
    Private Sub refreshResultList()
        Dim vRow As DataGridViewRow = Nothing
        Dim vCount As Integer = 0
        Dim vResultRate As Single = 0
        Dim vClassList As ArrayList = Nothing
        Dim vList As System.Collections.Specialized.OrderedDictionary = Nothing
        Try
            Cursor = Cursors.WaitCursor
            dgvResult.SuspendLayout()
            'クリア
            dgvResult.Rows.Clear()

            ' The tested-student list is fetched once and passed to every getResultRate call, so
            ' the rate of each period is computed over the same students.
            Global.focus.forms.modFormCommon.showStatusMessage("データを取得中です。お待ちください・・・", tsl, True)

            'テストを受けた生徒リスト
            vList = fbTestItem.getTestedStudents(conn, vTestInfo.TestCode, vClasses, tsl)



            For Each vPeriod As fbPeriodItem In vTestInfo.Periods
                vRow = New DataGridViewRow()
                vRow.Height = dgvResult.RowTemplate.Height    '行の高さはグリッドの行テンプレートに合わせる
                'データの設定
                Dim vBigNameCell As New DataGridViewTextBoxCell()
                vBigNameCell.Value = vPeriod.PeriodBigName
                vRow.Cells.Add(vBigNameCell)
                Dim vSubNameCell As New DataGridViewTextBoxCell()
                vSubNameCell.Value = vPeriod.PeriodSubName
                vRow.Cells.Add(vSubNameCell)
                Dim vNameCell As New DataGridViewTextBoxCell()
                vNameCell.Value = vPeriod.PeriodName
                vRow.Cells.Add(vNameCell)

                Dim vRateCell As New DataGridViewTextBoxCell()

                ' A negative rate means no rate is available for the period. It leaves the rate
                ' cell empty, and setChkBox then skips that row because the empty text is not
                ' numeric.
                vResultRate = Global.focus.feedbacks.fbResultItem.getResultRate(conn, vTestInfo.TestCode, vTestInfo.TestDiv, vPeriod.PeriodCode, vPeriod.QuestionPoint, vList)
                If vResultRate < 0 Then
                    vRateCell.Value = String.Empty
                Else
                    vRateCell.Value = vResultRate.ToString("##0.0")
                End If
                vRow.Cells.Add(vRateCell)

                Dim vSymbolCell As New DataGridViewTextBoxCell()
                ' The symbol uses the rate rounded to a whole number with Math.Round's default
                ' to-even rule. For example, 72.46 shows "72.5" in the rate cell and looks up the
                ' symbol for 72. A negative rate is also passed here as it is.
                vSymbolCell.Value = vSymbols.getResultSymbol(CInt(Math.Round(vResultRate)))
                vRow.Cells.Add(vSymbolCell)

                Dim vLevelCell As New DataGridViewTextBoxCell()
                vLevelCell.Value = vPeriod.QuestionLevel.ToString()
                vRow.Cells.Add(vLevelCell)

                Dim vCheckCell As New DataGridViewCheckBoxCell()
                vRow.Cells.Add(vCheckCell)
                vCheckCell.ReadOnly = False

                ' The period kept in Tag is what getChkBox returns, so the print list is built
                ' from the period object, not from the displayed text.
                vRow.Tag = vPeriod
                dgvResult.Rows.Add(vRow)

                'ステータスバーに進捗状況表示
                Call Global.focus.forms.modFormCommon.showStatusMessage("成績情報を読み込み中です。お待ちください・・・（" & (vCount + 1).ToString() & " / " & vTestInfo.Periods.Count.ToString() & "）", tsl, True)
                vCount += 1
            Next
            ' Applies the current from–to range to the freshly built rows. Each value set there
            ' can raise dgvResult.CellValueChanged and rebuild the print list.
            Call setChkBox()
        Catch oEx As et7Exception
            Throw oEx
        Catch ex As Exception
            Throw ex
        Finally
            dgvResult.ResumeLayout()
            Cursor = Cursors.Default
            'ステータスバークリア
            Call Global.focus.forms.modFormCommon.showStatusMessage(String.Empty, tsl, True)
        End Try
    End Sub
    ''' <summary>
    ''' Ticks a result row when its rate, converted to a whole number, lies within
    ''' numResultFrom..numResultTo inclusive, and unticks it otherwise. Rows with an empty rate keep
    ''' whatever check value they had.
    ''' </summary>
    Private Sub setChkBox()
        Dim vChk As Boolean = False
        Try
            For Each vRow As DataGridViewRow In dgvResult.Rows
                vChk = False

                If IsNumeric(vRow.Cells(colResultRate.Index).Value.ToString()) Then
                    ' CInt on the rate text rounds to the nearest even integer. With From=60 and
                    ' To=100, "59.6" becomes 60 and is ticked (If yields 1, CBool gives True), and
                    ' "59.4" becomes 59 and is unticked.
                    vRow.Cells(colFeedBack.Index).Value = CBool( _
                        If( _
                            CInt(vRow.Cells(colResultRate.Index).Value) < Convert.ToInt32(numResultFrom.Value) OrElse _
                            CInt(vRow.Cells(colResultRate.Index).Value) > Convert.ToInt32(numResultTo.Value), _
                            0, _
                            1 _
                        ) _
                    )
                End If
            Next
        Catch oEx As et7Exception
            Throw oEx
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

#Region " 印刷リスト作成 "
    ''' <summary>
    ''' Rebuilds dgvPrint from the ticked periods. All ticks the user had set in the print grid are
    ''' lost each time it runs.
    ''' </summary>
    Private Sub refreshPrintTab()
        Dim vRow As DataGridViewRow = Nothing
        Dim vList As Hashtable = Nothing
        Try
            Cursor = Cursors.WaitCursor
            dgvPrint.SuspendLayout()

            pnlPrintMainHead.SuspendLayout()
            lblTitleTest.SuspendLayout()

            'クリア
            dgvPrint.Rows.Clear()
            ' Keyed by question Key. A worksheet reached from several ticked periods or sections
            ' is listed once, under the first period in dgvResult row order.
            vList = New Hashtable()
            For Each vPeriod As fbPeriodItem In getChkBox()
                For Each vSection As focus.subjects.sectionItem In vPeriod.getReviewItems(conn, vTestInfo.TestCode, fbTestItem.TEST_DIV.Feedback)
                    For Each vQuestion As focus.subjects.questionItem In vSection.getQuestions(conn)
                        If Not vList.ContainsKey(vQuestion.Key) Then
                            vRow = New DataGridViewRow()
                            vRow.Height = dgvPrint.RowTemplate.Height    '行の高さはグリッドの行テンプレートに合わせる

                            Dim vBigNameCell As New DataGridViewTextBoxCell()
                            vBigNameCell.Value = vPeriod.PeriodBigName
                            vRow.Cells.Add(vBigNameCell)
                            vBigNameCell.ReadOnly = True

                            Dim vNameCell As New DataGridViewTextBoxCell()
                            vNameCell.Value = vPeriod.PeriodName
                            vRow.Cells.Add(vNameCell)
                            vNameCell.ReadOnly = True

                            Dim vCheckCell As New DataGridViewCheckBoxCell()
                            vRow.Cells.Add(vCheckCell)
                            vCheckCell.ReadOnly = False
                            ' New rows start unticked, so after any rebuild nothing is printed
                            ' until the user ticks rows again.
                            vCheckCell.Value = False

                            Dim vSectionCell As New DataGridViewTextBoxCell()
                            vSectionCell.Value = vSection.Name
                            vRow.Cells.Add(vSectionCell)
                            vSectionCell.ReadOnly = True

                            Dim vQuestionCell As New DataGridViewTextBoxCell()
                            vQuestionCell.Value = vQuestion.Name
                            vRow.Cells.Add(vQuestionCell)
                            vQuestionCell.ReadOnly = True

                            ' The question kept in Tag is what the preview, print and history code
                            ' later reads back from each row.
                            vRow.Tag = vQuestion
                            dgvPrint.Rows.Add(vRow)
                            vList.Add(vQuestion.Key, vQuestion)
                        End If
                    Next
                Next
            Next
        Catch oEx As et7Exception
            Throw oEx
        Catch ex As Exception
            Throw ex
        Finally
            dgvPrint.ResumeLayout()
            pnlPrintMainHead.ResumeLayout()
            lblTitleTest.ResumeLayout()
            Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Returns the Tags (periods) of the dgvResult rows whose feedback check is set, in grid row
    ''' order. CBool turns an unset (Nothing) cell into False, so rows never touched count as
    ''' unticked.
    ''' </summary>
    Private Function getChkBox() As ArrayList
        Dim vList As ArrayList = Nothing
        Dim vPeriodList As ArrayList = Nothing
        Try
            vList = New ArrayList()

            For Each vRow As DataGridViewRow In dgvResult.Rows
                If CBool(vRow.Cells(colFeedBack.Index).Value) Then
                    vList.Add(vRow.Tag)
                End If
            Next

            Return vList
        Catch oEx As et7Exception
            Throw oEx
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region " 印刷チェックリスト "
    ''' <summary>
    ''' Keeps the header label lblTitleTest exactly as wide as the first two print columns, for
    ''' example 80 + 200 = 280 pixels, so it lines up above them after a resize.
    ''' </summary>
    Private Sub dgvPrint_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dgvPrint.ColumnWidthChanged
        Try
            lblTitleTest.Width = colPrintTestCode.Width + colPrintTestName.Width
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Commits a checkbox click straight away. Without this, the grid would hold the change as a
    ''' pending edit and CellValueChanged would fire only when the user leaves the cell, so the menu
    ''' states would lag by one click.
    ''' </summary>
    Private Sub dgvPrint_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvPrint.CurrentCellDirtyStateChanged
        Try
            If dgvPrint.CurrentCellAddress.X = colPrintCheck.Index AndAlso dgvPrint.IsCurrentCellDirty Then
                dgvPrint.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Recomputes the print-tab buttons and menus from the current ticks. vCount counts every
    ''' ticked row, and vPrintCount counts only the ticked rows whose question PDF path is not
    ''' empty.
    ''' </summary>
    Private Sub setButtonEnabled()
        Dim vCount As Integer = 0
        Dim vPrintCount As Integer = 0
        Dim vQuestion As focus.subjects.questionItem = Nothing
        Try
            'チェックの確認
            tsl.Text = String.Empty
            For Each vRow As DataGridViewRow In dgvPrint.Rows
                If CBool(vRow.Cells(colPrintCheck.Index).Value) Then
                    vCount += 1

                    vQuestion = CType(vRow.Tag, focus.subjects.questionItem)
                    ' Any ticked worksheet without a question file leaves this warning in the
                    ' status label. A later row with a file does not clear it.
                    If Global.focus.subjects.questionItem.getPDFpath(conn, vQuestion, Global.focus.subjects.questionItem.QA.Question) = String.Empty Then
                        tsl.Text = "印刷できない復習プリントがあります。"
                    Else
                        vPrintCount += 1
                    End If
                End If
            Next
            'プリントタブのチェック
            If dgvPrint.Rows.GetRowCount(DataGridViewElementStates.Selected) = 1 Then
                ' Preview is enabled only when exactly one row is selected and that worksheet has
                ' either a question or an answer file.
                vQuestion = CType(dgvPrint.SelectedRows(0).Tag, focus.subjects.questionItem)
                btnPrintPreview.Enabled = ((Global.focus.subjects.questionItem.getPDFpath(conn, vQuestion, Global.focus.subjects.questionItem.QA.Question) = String.Empty) AndAlso (Global.focus.subjects.questionItem.getPDFpath(conn, vQuestion, Global.focus.subjects.questionItem.QA.Answer) = String.Empty)) = False
            Else
                btnPrintPreview.Enabled = False
            End If
            ' Print-all needs at least one ticked worksheet that has a question file, since
            ' btnPrintAll prints questions only.
            btnPrintAll.Enabled = vPrintCount > 0

            ' Example with 5 rows: 3 ticked enables both Check all and Clear all; 5 ticked
            ' disables Check all; 0 ticked disables Clear all.
            mnuCheckAll.Enabled = (dgvPrint.Rows.Count - vCount) > 0
            mnuClearAll.Enabled = vCount > 0

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Writes pValue into every row's check cell. Each write can raise dgvPrint_CellValueChanged,
    ''' which re-evaluates the print menus.
    ''' </summary>
    Private Sub setAllCheck(ByVal pValue As Boolean)
        Try
            Cursor = Cursors.WaitCursor
            'チェックを付ける
            For Each vRow As DataGridViewRow In dgvPrint.Rows
                vRow.Cells(colPrintCheck.Index).Value = pValue
            Next
            ' If the current cell sits in the check column, it is released so that no check cell
            ' stays current while all the values are overwritten from code. Any exception here,
            ' including one from the current cell check, is swallowed.
            If dgvPrint.CurrentCell.ColumnIndex = colPrintCheck.Index Then
                dgvPrint.CurrentCell = Nothing
            End If
        Catch ex As Exception

        Finally
            Cursor = Cursors.Default
        End Try
    End Sub
#End Region

#Region " 印刷プレビュー "
    ''' <summary>
    ''' One handler serves both menu items: the item named mnuCheckAll ticks every row, and any
    ''' other item (mnuClearAll) clears them all.
    ''' </summary>
    Private Sub mnuCheckAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCheckAll.Click, mnuClearAll.Click
        Call setAllCheck(CType(sender, ToolStripMenuItem).Name = "mnuCheckAll")
    End Sub

    ''' <summary>
    ''' Returns the questions of the ticked dgvPrint rows in displayed row order. Both
    ''' getPrintPdfProcessor and addPrintHistory call it, so they see the same selection while the
    ''' ticks do not change in between.
    ''' </summary>
    Private Function getSelectedQuestions() As ArrayList
        Dim vList As ArrayList = Nothing
        Dim vResultList As ArrayList = Nothing
        Dim vQuestion As focus.subjects.questionItem = Nothing
        Try
            vList = New ArrayList

            For Each vRow As DataGridViewRow In dgvPrint.Rows
                If CBool(vRow.Cells(colPrintCheck.Index).Value) Then
                    vList.Add(vRow.Tag)
                End If
            Next

            vResultList = New ArrayList()
            ' The loop variable is typed questionItem, so each Tag is cast on the way into the
            ' result list.
            For Each vQuestion In vList
                vResultList.Add(vQuestion)
            Next

            Return vResultList
        Catch oEx As et7Exception
            Throw oEx
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Shared by both preview menu items; the sender's name chooses the question sheet or the
    ''' answer sheet.
    ''' </summary>
    Private Sub mnuPreviewQ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPreviewQ.Click, mnuPreviewA.Click
        Dim vQA As focus.subjects.questionItem.QA = Global.focus.subjects.questionItem.QA.Question
        Try
            If CType(sender, ToolStripMenuItem).Name = "mnuPreviewQ" Then
                vQA = Global.focus.subjects.questionItem.QA.Question
            Else
                vQA = Global.focus.subjects.questionItem.QA.Answer
            End If
            ' The selected row's sheet is previewed, as btnPrintPreview_Click does.
            Call PreviewPrint(vQA, CType(dgvPrint.SelectedRows(0).Tag, focus.subjects.questionItem))
        Catch oEx As et7Exception
            oEx.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 137, False, "データのプレビュー時にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a processor holding at most one item, the preview-mode printable for pItem and pQA.
    ''' When getFileInfo finds no file, nothing is added and Preview is skipped, so no window opens
    ''' and no message is shown.
    ''' </summary>
    Private Sub PreviewPrint(ByVal pQA As focus.subjects.questionItem.QA, ByVal pItem As focus.subjects.questionItem)
        Dim vProcessor As focus.prints.pdfPrintProcessor = Nothing
        Try
            vProcessor = New focus.prints.pdfPrintProcessor()
            vProcessor.Items = New ArrayList()
            If pItem.getFileInfo(pQA) IsNot Nothing Then
                vProcessor.Items.Add(Global.focus.prints.printCtrl.getPrintingParameterByQuesion(pQA, pItem, Nothing).getPrintableName(conn, Global.focus.prints.printItem.PRINTING_MODE.Preview))
            End If

            If vProcessor.Items.Count > 0 Then
                Call vProcessor.Preview(conn, Me)
            End If
        Catch oEx As et7Exception
            Throw oEx
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Private Sub checkInput()
        Try

        Catch oEx As et7Exception
            Throw oEx
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Shared by the question and answer print menus. The sender's name picks the sheet kind, and
    ''' the job is built by getPrintPdfProcessor.
    ''' </summary>
    Private Sub mnuPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrintQ.Click, mnuPrintA.Click
        Dim vProcessor As focus.prints.pdfPrintProcessor = Nothing
        Dim vQA As focus.subjects.questionItem.QA = Global.focus.subjects.questionItem.QA.Question
        Try
            Call checkInput()

            If CType(sender, ToolStripMenuItem).Name = "mnuPrintQ" Then
                vQA = Global.focus.subjects.questionItem.QA.Question
            Else
                vQA = Global.focus.subjects.questionItem.QA.Answer
            End If
            vProcessor = getPrintPdfProcessor(vQA)
            ' When no item could be produced, only the status label reports it. Nothing is sent to
            ' the printer and no history is written.
            If vProcessor.Items.Count < 1 Then
                tsl.Text = PRINT_NOT_DATA
            Else
                vProcessor.Print(conn, Me.Text, 1)
                tsl.Text = PRINT_COMPLETE_MSG

                ' History is written only after Print returns without an exception, so a failed
                ' print leaves no record.
                addPrintHistory(vQA)
            End If
        Catch oEx As et7Exception
            oEx.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 200, False, "プリントの印刷中にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds and prints a question job and an answer job separately, each covering every selected
    ''' worksheet and every student or set. The question job goes first, and each job logs its own
    ''' history only if it had items.
    ''' </summary>
    Private Sub mnuPrintBoth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrintBoth.Click
        Dim vProcessorQ As focus.prints.pdfPrintProcessor = Nothing
        Dim vProcessorA As focus.prints.pdfPrintProcessor = Nothing
        Try
            Call checkInput()

            vProcessorQ = getPrintPdfProcessor(Global.focus.subjects.questionItem.QA.Question)
            vProcessorA = getPrintPdfProcessor(Global.focus.subjects.questionItem.QA.Answer)

            If vProcessorQ.Items.Count < 1 AndAlso vProcessorA.Items.Count < 1 Then
                tsl.Text = PRINT_NOT_DATA
            Else
                If vProcessorQ.Items.Count > 0 Then
                    vProcessorQ.Print(conn, Me.Text, 1)
                    Call addPrintHistory(Global.focus.subjects.questionItem.QA.Question)
                End If
                If vProcessorA.Items.Count > 0 Then
                    vProcessorA.Print(conn, Me.Text, 1)
                    Call addPrintHistory(Global.focus.subjects.questionItem.QA.Answer)
                End If
                tsl.Text = PRINT_COMPLETE_MSG
            End If
        Catch oEx As et7Exception
            oEx.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 200, False, "プリントの印刷中にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds one print job for the ticked worksheets. When names are printed, there is one item
    ''' per tested student for each worksheet. For example, 30 students and 4 worksheets give 120
    ''' items. Otherwise there is one item per worksheet in each of the numPrintCount sets.
    ''' </summary>
    Private Function getPrintPdfProcessor(ByVal pQA As focus.subjects.questionItem.QA) As focus.prints.pdfPrintProcessor
        ' The progress bar maximum counts every worksheet–student or worksheet–set pair, for
        ' example 3 sets × 4 worksheets = 12. The bar advances once per pair, even when no
        ' printable item comes back for it.
        Dim vProcessor As focus.prints.pdfPrintProcessor = Nothing
        Dim vPrintingItem As focus.prints.printItem = Nothing
        Dim vList As Collections.ArrayList = Nothing
        Dim vQuestion As focus.subjects.questionItem = Nothing
        Dim vStudents As System.Collections.Specialized.OrderedDictionary = Nothing
        Dim vStudent As focus.students.studentItem = Nothing
        Dim vStudentCode As String

        Try
            Cursor = Cursors.WaitCursor
            ' The form is disabled while the loops call DoEvents, so clicks queued during the
            ' preparation cannot start another job or change the ticks. Finally re-enables the
            ' form on every path.
            Enabled = False

            ' The tested students are re-read here rather than taken from refreshResultList.
            ' Students are printed in the order of this ordered dictionary's keys.
            vStudents = fbTestItem.getTestedStudents(conn, vTestInfo.TestCode, vClasses, Nothing)


            vList = getSelectedQuestions()
            ' With names printed, the count of copies is the number of tested students and
            ' numPrintCount is not read. Without names, numPrintCount gives how many full sets are
            ' laid out one after another.
            If chkPrintName.Checked Then
                sBar.Maximum = vStudents.Count * vList.Count
            Else
                sBar.Maximum = CInt(numPrintCount.Value) * vList.Count
            End If
            sBar.Value = 0

            vProcessor = New focus.prints.pdfPrintProcessor()
            vProcessor.Items = New ArrayList()
            If chkPrintName.Checked Then
                '生徒名を印字する場合
                For Each vStudentCode In vStudents.Keys
                    vStudent = CType(vStudents(vStudentCode), focus.students.studentItem)

                    For Each vQuestion In vList
                        vPrintingItem = Global.focus.prints.printCtrl.getPrintingParameterByQuesion(pQA, vQuestion, vStudent)
                        If vPrintingItem IsNot Nothing Then
                            vProcessor.Items.Add(vPrintingItem.getPrintableName(conn, Global.focus.prints.printItem.PRINTING_MODE.Print))
                        End If

                        ' The guard keeps Value from going above Maximum, which the progress bar
                        ' would reject.
                        If sBar.Value < sBar.Maximum Then
                            sBar.Value += 1
                        End If
                        tsl.Text = "印刷の準備中です（" & sBar.Value.ToString() & " / " & sBar.Maximum.ToString() & "）"

                        ' Lets the status text and progress bar repaint between items during a
                        ' long preparation.
                        System.Windows.Forms.Application.DoEvents()
                    Next
                Next
            Else
                '生徒名を印字しない場合（印刷部数のセットを並べる）
                For vSet As Integer = 1 To CInt(numPrintCount.Value)
                    For Each vQuestion In vList
                        vPrintingItem = Global.focus.prints.printCtrl.getPrintingParameterByQuesion(pQA, vQuestion, Nothing)
                        If vPrintingItem IsNot Nothing Then
                            'プリント生成
                            vProcessor.Items.Add(vPrintingItem.getPrintableName(conn, Global.focus.prints.printItem.PRINTING_MODE.Print))
                        End If

                        If sBar.Value < sBar.Maximum Then
                            sBar.Value += 1
                        End If
                        tsl.Text = "印刷の準備中です（" & sBar.Value.ToString() & " / " & sBar.Maximum.ToString() & "）"

                        System.Windows.Forms.Application.DoEvents()
                    Next
                Next
            End If
            Return vProcessor
        Catch oEx As et7Exception
            Throw oEx
        Catch ex As Exception
            Throw ex
        Finally
            Enabled = True
            Cursor = Cursors.Default
        End Try
    End Function
    ''' <summary>
    ''' Adds history records for the worksheets that have a file of kind pQA, with one record per
    ''' selected class. Worksheets without that file are left out, which matches the items
    ''' getPrintPdfProcessor could not produce.
    ''' </summary>
    Private Sub addPrintHistory(ByVal pQA As focus.subjects.questionItem.QA)
        Dim vPages As Integer = 0
        Try
            ' 印刷したプリントごとに、選ばれているクラスを対象として記録する
            ' （枚数は、生徒名を印字した場合はクラスの受験者数、しない場合は印刷部数）
            For Each vQuestion As focus.subjects.questionItem In getSelectedQuestions()
                If Global.focus.subjects.questionItem.getPDFpath(conn, vQuestion, pQA) <> String.Empty Then
                    For Each vClass As focus.students.schoolLevelClass In vClasses
                        vPages = CInt(numPrintCount.Value)
                        ' For example, with names printed, 2 classes with 18 and 12 tested
                        ' students and 3 ticked worksheets give 6 records, of 18 and 12 pages
                        ' each. Without names and numPrintCount = 2, the same 6 records each get 2
                        ' pages.
                        If chkPrintName.Checked Then vPages = fbTestItem.getTestedStudents(conn, vTestInfo.TestCode, New ArrayList({vClass}), Nothing).Count
                        Call New Global.focus.prints.historyItem(conn, Now, vQuestion, pQA, vClass, vClass.ClassName, New Global.focus.students.teacherItem, vPages, vTestInfo.TestCode).addData(conn)
                    Next
                End If
            Next
        Catch oEx As et7Exception
            Throw oEx
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the button states whenever the current cell moves; any error there is swallowed so
    ''' navigation is never interrupted.
    ''' </summary>
    Private Sub dgvPrint_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvPrint.CurrentCellChanged
        Try
            Call setButtonEnabled()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Either bound changing re-ticks the result rows and rebuilds the print list. The bounds are
    ''' then tied so From cannot exceed To. For example, From=40 and To=80 make 80 the largest value
    ''' From accepts and 40 the smallest value To accepts.
    ''' </summary>
    Private Sub numResult_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numResultFrom.ValueChanged, numResultTo.ValueChanged
        Try
            'チェックボックスの操作
            Call setChkBox()
            'リスト作成
            Call refreshPrintTab()
            numResultFrom.Maximum = numResultTo.Value
            numResultTo.Minimum = numResultFrom.Value
        Catch oEx As et7Exception
            oEx.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Column 6 is the seventh cell that refreshResultList adds, the period check cell. Committing
    ''' the edit at once lets colResultCheck_Changed rebuild the print list as soon as the box is
    ''' clicked.
    ''' </summary>
    Private Sub dgvResult_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvResult.CurrentCellDirtyStateChanged
        If dgvResult.CurrentCellAddress.X = 6 AndAlso dgvResult.IsCurrentCellDirty Then
            dgvResult.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub
    ''' <summary>
    ''' Runs on a value change in any dgvResult cell, not only the check column, and always rebuilds
    ''' the whole print list.
    ''' </summary>
    Private Sub colResultCheck_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvResult.CellValueChanged
        Try
            Call refreshPrintTab()
        Catch oEx As et7Exception
            oEx.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Sub
    '印刷タブのボタン
    Private Sub btnPrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintPreview.Click
        ' Works on the first selected row; btnPrintPreview is enabled only when a selected row
        ' exists.
        Dim vQuestion As focus.subjects.questionItem = Nothing
        Try
            vQuestion = CType(dgvPrint.SelectedRows(0).Tag, focus.subjects.questionItem)
            'プレビュー
            If Global.focus.subjects.questionItem.getPDFpath(conn, vQuestion, Global.focus.subjects.questionItem.QA.Question) = String.Empty Then
                ' A worksheet with no question file raises a warning, which the handler's own
                ' catch shows to the user instead of starting a preview.
                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 137, False, "プリントデータがない為、プレビューすることができません。", MessageBoxIcon.Exclamation, MessageBoxButtons.OK, Nothing)
            End If
            Call PreviewPrint(Global.focus.subjects.questionItem.QA.Question, vQuestion)
        Catch oEx As et7Exception
            oEx.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 137, False, "データのプレビュー時にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Prints question sheets only and records history for them; the answer sheets are reached
    ''' through the menus.
    ''' </summary>
    Private Sub btnPrintAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintAll.Click
        Dim vProcessor As focus.prints.pdfPrintProcessor = Nothing
        Try
            Call checkInput()
            Cursor = Cursors.WaitCursor
            vProcessor = getPrintPdfProcessor(Global.focus.subjects.questionItem.QA.Question)
            If vProcessor.Items.Count < 1 Then
                tsl.Text = PRINT_NOT_DATA
            Else
                vProcessor.Print(conn, Me.Text, 1)
                tsl.Text = PRINT_COMPLETE_MSG

                Call addPrintHistory(Global.focus.subjects.questionItem.QA.Question)
            End If
        Catch oEx As et7Exception
            oEx.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 200, False, "プリントの印刷中にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            ' Close raises FormClosing, where the lower bound is saved as the review rate.
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub


#End Region

#Region " 印刷対象項目 "

#End Region

    ''' <summary>
    ''' Sorts the symbol column by the numeric result each symbol stands for, instead of by its
    ''' text. The number and rate columns are compared as whole numbers.
    ''' </summary>
    Private Sub dgvResult_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles dgvResult.SortCompare
        Dim vRate1 As Integer = 0
        Dim vRate2 As Integer = 0
        Try
            If e.Column.Index = colResultSymbol.Index Then
                vRate1 = Global.focus.feedbacks.fbResultSymbol.getResultFromSymbol(e.CellValue1.ToString())
                vRate2 = Global.focus.feedbacks.fbResultSymbol.getResultFromSymbol(e.CellValue2.ToString())
                e.SortResult = vRate1 - vRate2
                e.Handled = True

            ElseIf e.Column.Index = colResultNo.Index _
            OrElse e.Column.Index = colResultRate.Index Then
                ' CInt rounds the rate text, so "72.4" and "72.1" compare as equal. An empty rate
                ' cell makes CInt throw; the exception is swallowed and Handled stays False, so
                ' the grid falls back to its default comparison.
                e.SortResult = CInt(e.CellValue1) - CInt(e.CellValue2)
                e.Handled = True
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The test-code column is compared as integers, so for example "9" sorts before "10" instead
    ''' of after it as text.
    ''' </summary>
    Private Sub dgvPrint_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles dgvPrint.SortCompare
        Try
            If e.Column.Index = colPrintTestCode.Index Then
                e.SortResult = CInt(e.CellValue1) - CInt(e.CellValue2)
                e.Handled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' With names printed, numPrintCount shows the number of tested students across the selected
    ''' classes and is locked. Otherwise it goes back to 1 and becomes editable. Errors here are
    ''' swallowed.
    ''' </summary>
    Private Sub chkPrintName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPrintName.CheckedChanged
        Try
            If chkPrintName.Checked Then
                numPrintCount.Value = fbTestItem.getTestedStudents(conn, vTestInfo.TestCode, vClasses, Nothing).Count
            Else
                numPrintCount.Value = 1
            End If
            numPrintCount.Enabled = Not chkPrintName.Checked

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Re-evaluates the print menus when a check cell changes. Question and answer printing are
    ''' each enabled when at least one ticked worksheet has the matching file.
    ''' </summary>
    Private Sub dgvPrint_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvPrint.CellValueChanged
        Dim vQuestion As focus.subjects.questionItem = Nothing
        Try
            If e.ColumnIndex = colPrintCheck.Index Then
                'チェックボックス
                mnuPrintQ.Enabled = False
                mnuPrintA.Enabled = False
                For Each vRow As DataGridViewRow In dgvPrint.Rows
                    ' While the context menu is visible, the row scan is skipped. Both menus then
                    ' stay disabled, and so do Both and Print-all.
                    If Not cmnPreview.Visible Then
                        ' The selected row's question is stored on the context menu's Tag so the
                        ' menu has the worksheet it was opened for.
                        If dgvPrint.SelectedRows.Count > 0 Then
                            vQuestion = CType(dgvPrint.SelectedRows(0).Tag, focus.subjects.questionItem)
                            cmnPreview.Tag = vQuestion
                        End If
                        vQuestion = CType(vRow.Tag, focus.subjects.questionItem)
                        ' The flags start off above and are switched on by each ticked worksheet
                        ' that has a file.
                        If Not mnuPrintQ.Enabled AndAlso CBool(vRow.Cells(colPrintCheck.Index).Value) Then
                            mnuPrintQ.Enabled = (Global.focus.subjects.questionItem.getPDFpath(conn, vQuestion, Global.focus.subjects.questionItem.QA.Question) = String.Empty) = False
                        End If
                        If Not mnuPrintA.Enabled AndAlso CBool(vRow.Cells(colPrintCheck.Index).Value) Then
                            mnuPrintA.Enabled = (Global.focus.subjects.questionItem.getPDFpath(conn, vQuestion, Global.focus.subjects.questionItem.QA.Answer) = String.Empty) = False
                        End If
                        ' The scan stops as soon as both kinds are known to be printable, since
                        ' later rows cannot change the result.
                        If mnuPrintQ.Enabled AndAlso mnuPrintA.Enabled Then
                            Exit For
                        End If
                    End If
                Next

                ' Printing both sheets needs a question file and an answer file among the ticked
                ' rows. Print-all here needs either kind.
                mnuPrintBoth.Enabled = mnuPrintQ.Enabled AndAlso mnuPrintA.Enabled
                btnPrintAll.Enabled = mnuPrintQ.Enabled OrElse mnuPrintA.Enabled
            End If
        Catch oEx As et7Exception
            oEx.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Preview is enabled only when the first selected worksheet has a question file, because
    ''' btnPrintPreview previews questions only.
    ''' </summary>
    Private Sub dgvPrint_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvPrint.SelectionChanged
        Dim vQuestion As focus.subjects.questionItem = Nothing
        Try
            If dgvPrint.SelectedRows.Count < 1 Then
                btnPrintPreview.Enabled = False
            Else
                Cursor = Cursors.WaitCursor
                vQuestion = CType(dgvPrint.SelectedRows(0).Tag, focus.subjects.questionItem)
                btnPrintPreview.Enabled = (Global.focus.subjects.questionItem.getPDFpath(conn, vQuestion, Global.focus.subjects.questionItem.QA.Question) = String.Empty) = False
            End If
        Catch oEx As et7Exception
            oEx.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub
End Class
