' Lists each sub-question period of one feedback test with its overall and in-school correct
' rates, lets the user tick which periods to review, expands the ticked periods into their review
' print sheets, and then previews, prints and logs those sheets. TestInfo must be set before the
' form loads, because localInitializeForm reads vTestInfo, loads its Periods and then fills
' dgvResult through refreshResultList. The From/To range, restored from and saved to the user
' registry, drives setChkBox. Changes to the review ticks rebuild dgvPrint through
' refreshPrintTab, whose rows carry questionItem tags that getSelectedQuestions, the enable logic
' and the print paths all read. getPrintPdfProcessor builds the list of items to print, and
' addPrintHistory records what was printed once Print returns.
Imports focus.config
Imports focus.feedbacks
Imports focus.subjects
Imports focus.prints
Imports focus.students

''' <summary>
''' 一括プリント印刷・PDF作成を行うフォーム
''' </summary>
Partial Public Class frmFBAll

#Region "定数・変数の宣言"
    Private Const TAB_TITLE_RESULT As String = " - 結果"
    Private Const TAB_TITLE_STUDY As String = " - 復習"
    Private Const PRINTED_MSG As String = "済"
    Private Const NOT_PRINTED_MSG As String = "未"
    Private Const PART_PRINTED_MSG As String = "※"
    ''' <summary>
    ''' Status texts written to tsl after a print attempt: the first when at least one processor
    ''' held items and was sent, the second when nothing was collected.
    ''' </summary>
    Private Const PRINT_COMPLETE_MSG As String = "プリンタへ印刷データを送信しました。"
    Private Const PRINT_NOT_DATA As String = "印刷されたプリントはありませんでした。"

    ''' <summary>
    ''' Subkey under "General\" that holds the "From" and "To" values; it is written on closing and
    ''' read in localInitializeForm.
    ''' </summary>
    Private Const REG_FEEDBACK_ALL As String = "FeedbackAll"
    ''' <summary>
    ''' Defaults returned when the registry has no stored value; both pass the 0 to 100 check that
    ''' localInitializeForm applies.
    ''' </summary>
    Private Const INITIAL_RESULT_FROM As String = "30"
    Private Const INITIAL_RESULT_TO As String = "60"

    ''' <summary>
    ''' Must be assigned through TestInfo before Load runs; localInitializeForm dereferences it and
    ''' replaces its Periods collection.
    ''' </summary>
    Private vTestInfo As fbTestItem = Nothing
    ''' <summary>
    ''' Loaded once in localInitializeForm; refreshResultList uses it to turn a rounded in-school
    ''' rate into the symbol cell.
    ''' </summary>
    Private vSymbols As fbResultSymbol = Nothing
    Private vSelectedPrintCount As Integer = 0

    Private vIsInitializing As Boolean = False
#End Region

#Region "プロパティ"
    Public Property TestInfo() As fbTestItem
        Get
            Return vTestInfo
        End Get
        Set(ByVal value As fbTestItem)
            vTestInfo = value
        End Set
    End Property
#End Region

#Region "フォームのイベント処理"
    ''' <summary>
    ''' Saves the current range before calling FinalizeForm, whose result decides e.Cancel, so the
    ''' range is written even when the close is then cancelled. If the registry write throws,
    ''' FinalizeForm is skipped and e.Cancel keeps its incoming value.
    ''' </summary>
    Private Sub frmFeedbackResult_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim wKey As Microsoft.Win32.RegistryKey = Nothing
        Try
            Cursor = Cursors.WaitCursor
            wKey = getUserRegistory("General\" & REG_FEEDBACK_ALL)
            wKey.SetValue("From", numResultFrom.Value.ToString)
            wKey.SetValue("To", numResultTo.Value.ToString)
            wKey.Close()

            e.Cancel = forms.modFormCommon.FinalizeForm(Me, e) '共通版

        Catch ex As Exception

        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Runs the shared InitializeForm with the window title first, then the form-specific setup;
    ''' exceptions are rethrown to the caller after the cursor and flag are reset.
    ''' </summary>
    Private Sub frmFeedbackResult_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim wMsg As String = String.Empty
        Dim wCnt As Integer = 0
        Try
            Cursor = Cursors.WaitCursor

            vIsInitializing = True

            'システム共通初期処理
            wMsg = "全体での復習"
            forms.modFormCommon.InitializeForm(Me, wMsg, conn, True)
            '画面個別初期処理
            localInitializeForm()
        Catch insEx As et7Exception
            Throw insEx
        Catch ex As Exception
            Throw ex
        Finally
            Cursor = Cursors.Default
            vIsInitializing = False
        End Try
    End Sub

    ''' <summary>
    ''' Order matters: symbols and Periods must be loaded before refreshResultList, which reads
    ''' both. The configured review rate is written into numResultFrom first, but a valid registry
    ''' value overwrites it. Because a missing value falls back to "30", the configured rate only
    ''' survives when the stored value is non-numeric or outside 0 to 100.
    ''' </summary>
    Private Sub localInitializeForm()

        Dim wKey As Microsoft.Win32.RegistryKey = Nothing
        Dim wValue As String = String.Empty

        Try

            lblTestName.Text = vTestInfo.TestName
            'シンボル情報を取得する
            vSymbols = fbResultSymbol.getData(conn)
            '復習設定情報を取得する
            numResultFrom.Value = fbConfig.getReviewRate(conn)

            '====================　この範囲は、forms/frmfbresult.vb と同じ ====================
            'テスト実施回数を取得する
            vTestInfo.Periods = fbPeriodItem.getAllData(conn, vTestInfo.TestCode, fbTestItem.TEST_DIV.Feedback, False, Nothing)

            wKey = getUserRegistory("General\" & REG_FEEDBACK_ALL)
            wValue = wKey.GetValue("From", INITIAL_RESULT_FROM).ToString
            ' From and To are validated independently, so a stored "120" or "abc" leaves the
            ' earlier value. A pair such as From 70 with To 50 is accepted here and only rejected
            ' later, in btnSelectionAll_Click.
            If IsNumeric(wValue) AndAlso CInt(wValue) >= 0 AndAlso CInt(wValue) <= 100 Then
                numResultFrom.Value = CInt(wValue)
            End If
            wValue = wKey.GetValue("To", INITIAL_RESULT_TO).ToString
            wKey.Close()
            If IsNumeric(wValue) AndAlso CInt(wValue) >= 0 AndAlso CInt(wValue) <= 100 Then
                numResultTo.Value = CInt(wValue)
            End If

            '結果一覧の表示
            refreshResultList()

            '復習リストに対する印刷ボタン利用可能可否の設定
            If dgvPrint.SelectedRows.Count < 1 Then
                btnPrintPreview.Enabled = False
            Else
                ' Only the Question-side PDF of the first selected row decides the preview button
                ' here.
                btnPrintPreview.Enabled = Not (questionItem.getPDFpath(conn, CType(dgvPrint.SelectedRows(0).Tag, questionItem), questionItem.QA.Question) = String.Empty)
            End If
        Catch insEx As et7Exception
            Throw insEx
        Catch ex As Exception
            Throw ex
        Finally

        End Try
    End Sub
#End Region

#Region "「全体での復習」タブに関する処理"
    ''' <summary>
    ''' 指定されたテストの結果と「復習する」を表示した一覧を更新する。
    ''' </summary>
    Private Sub refreshResultList()

        Dim wRow As DataGridViewRow = Nothing
        Dim wCell As DataGridViewTextBoxCell = Nothing
        Dim wCell2 As DataGridViewTextBoxCell = Nothing
        Dim wCell3 As DataGridViewTextBoxCell = Nothing
        Dim wCell4 As DataGridViewTextBoxCell = Nothing
        Dim wCell5 As DataGridViewTextBoxCell = Nothing
        Dim wResult As Single = 0

        Dim wChk As DataGridViewCheckBoxCell = Nothing
        Dim wStudents As ArrayList = Nothing
        Dim wStudentHash As Specialized.OrderedDictionary = Nothing
        Dim wCheckedCnt As Integer = 0

        Try

            Cursor = Cursors.WaitCursor

            dgvResult.SuspendLayout()

            '表示の初期化
            dgvResult.Rows.Clear()

            forms.modFormCommon.showStatusMessage("データを取得中です。お待ちください・・・", tsl, True)
            ' The tested students are fetched once and passed to every getResultRate call, so
            ' every period's in-school rate is computed over the same student set.
            wStudentHash = fbTestItem.getTestedStudents(conn, vTestInfo.TestCode, tsl)

            '対象のテストのデータを一覧に表示する
            For Each wPeriod As fbPeriodItem In vTestInfo.Periods
                wRow = New DataGridViewRow
                wRow.Height = dgvResult.RowTemplate.Height    '行の高さはグリッドの行テンプレートに合わせる

                '大問名
                wCell = New DataGridViewTextBoxCell
                wCell.Value = wPeriod.PeriodBigName
                wRow.Cells.Add(wCell)

                '領域名 A
                wCell3 = New DataGridViewTextBoxCell
                wCell3.Value = wPeriod.PeriodSubName
                wRow.Cells.Add(wCell3)

                '小問名 B
                wCell2 = New DataGridViewTextBoxCell
                wCell2.Value = wPeriod.PeriodName
                wRow.Cells.Add(wCell2)

                '正答率(テスト全体での正答率）
                wCell4 = New DataGridViewTextBoxCell
                ' The overall rate is AverageCorrect divided by QuestionCount, times 100, rounded
                ' to one decimal. For example, 1.5 of 4 gives 37.5 and displays as "37.5".
                wCell4.Value = Math.Round(CDbl((wPeriod.AverageCorrect / wPeriod.QuestionCount) * 100), 1).ToString("##0.0")

                wRow.Cells.Add(wCell4)

                '校内正答率
                wCell5 = New DataGridViewTextBoxCell
                wResult = fbResultItem.getResultRate(conn, vTestInfo.TestCode, vTestInfo.TestDiv, wPeriod.PeriodCode, wPeriod.QuestionPoint, wStudentHash)
                ' A negative result is shown blank. A blank cell fails IsNumeric in setChkBox, so
                ' that row's review tick is never changed automatically.
                If wResult < 0 Then
                    wCell5.Value = String.Empty
                Else
                    wCell5.Value = wResult.ToString("##0.0")
                End If

                wRow.Cells.Add(wCell5)

                '正誤記号
                wCell = New DataGridViewTextBoxCell
                ' The symbol uses the in-school rate rounded to an integer with Math.Round's
                ' default to-even rule: 66.7 becomes 67, and 62.5 becomes 62.
                wCell.Value = vSymbols.getResultSymbol(CInt(Math.Round(wResult)))
                wRow.Cells.Add(wCell)

                '復習するのチェックボックス
                wChk = New DataGridViewCheckBoxCell
                wRow.Cells.Add(wChk)
                wChk.ReadOnly = False

                ' The Tag set here is the only link from a result row back to its period for
                ' getChkBox.
                wRow.Tag = wPeriod
                dgvResult.Rows.Add(wRow)
                forms.modFormCommon.showStatusMessage("成績情報を読み込み中です。お待ちください・・・（" & (wCheckedCnt + 1).ToString & " / " & vTestInfo.Periods.Count.ToString & "）", tsl, True)

                wCheckedCnt += 1
            Next

            tsl.Text = String.Empty
        Catch insEx As et7Exception
            Throw insEx
        Catch ex As Exception
            Throw ex
        Finally
            dgvResult.ResumeLayout()
            Cursor = Cursors.Default
            forms.modFormCommon.showStatusMessage(String.Empty, tsl, True)
        End Try
    End Sub

    ''' <summary>
    ''' 復習するのチェックを設定します。
    ''' </summary>
    ''' <param name="pSelectMode">設定するモード: AllStudentsならば全体の正答率のみ、RoomOnlyならば校内正答率のみがチェックの対象となります。</param>
    Private Sub setChkBox(ByVal pSelectMode As CORRECT_SELECTION_MODE)
        Dim wResult As Boolean = False
        Dim wCnt As Integer = 0
        Dim wResultAll As Single = 0
        Dim wResultRoom As Single = 0

        Try
            Cursor = Cursors.WaitCursor

            For Each wRow As DataGridViewRow In dgvResult.Rows
                wResult = False

                ' Rows whose in-school rate is blank are skipped in every mode, including
                ' AllStudents, so their existing tick stays as it is.
                If IsNumeric(wRow.Cells(colResultRate.Index).Value.ToString) Then

                    'invalidキャストの原因になったため。
                    If IsNumeric(wRow.Cells(colAllResultRate.Index).Value) Then
                        wResultAll = CSng(wRow.Cells(colAllResultRate.Index).Value)
                    Else
                        wResultAll = 0
                    End If

                    If IsNumeric(wRow.Cells(colResultRate.Index).Value) Then
                        wResultRoom = CSng(wRow.Cells(colResultRate.Index).Value)
                    Else
                        wResultRoom = 0
                    End If

                    ' The bounds are inclusive. With From 30 and To 60, a row at 45.0 overall and
                    ' 62.3 in-school is ticked in AllStudents mode, unticked in RoomOnly mode and
                    ' unticked in Both mode. An overall rate that is not numeric counts as 0 and
                    ' is ticked only when From is 0.
                    Select Case pSelectMode
                        Case CORRECT_SELECTION_MODE.AllStudents
                            ' Each assignment to the review cell raises
                            ' dgvResult.CellValueChanged, so colResultCheck_Changed rebuilds the
                            ' print list once for every row processed.
                            wRow.Cells(colFeedBack.Index).Value = (wResultAll >= CSng(numResultFrom.Value) AndAlso wResultAll <= CSng(numResultTo.Value))
                        Case CORRECT_SELECTION_MODE.RoomOnly
                            wRow.Cells(colFeedBack.Index).Value = (wResultRoom >= CSng(numResultFrom.Value) AndAlso wResultRoom <= CSng(numResultTo.Value))
                        Case CORRECT_SELECTION_MODE.Both
                            wRow.Cells(colFeedBack.Index).Value = ((wResultAll >= CSng(numResultFrom.Value) AndAlso wResultAll <= CSng(numResultTo.Value)) AndAlso wResultRoom >= CSng(numResultFrom.Value) AndAlso wResultRoom <= CSng(numResultTo.Value))
                    End Select

                End If
                tsl.Text = "復習情報の設定中です。お待ちください・・・（" & (wCnt + 1).ToString & " / " & dgvResult.Rows.Count.ToString & "）"
                ' Lets the status label repaint between rows during a long pass.
                Application.DoEvents()

                wCnt += 1
            Next

            tsl.Text = String.Empty

        Catch insEx As et7Exception
            Throw insEx
        Catch ex As Exception
            Throw ex
        Finally
            Cursor = Cursors.Default
        End Try

    End Sub

#End Region

#Region "「復習プリントの作成」タブに関する処理"
    ''' <summary>
    ''' 復習プリントの表示を更新する
    ''' </summary>
    Private Sub refreshPrintTab()
        Dim wRow As DataGridViewRow = Nothing

        Dim wChk As DataGridViewCheckBoxCell = Nothing
        Dim wKeyList As Collections.Hashtable = Nothing
        Dim wCell0 As DataGridViewTextBoxCell = Nothing
        Dim wCell1 As DataGridViewTextBoxCell = Nothing
        Dim wCell2 As DataGridViewTextBoxCell = Nothing
        Dim wCell3 As DataGridViewTextBoxCell = Nothing

        Try
            Cursor = Cursors.WaitCursor

            dgvPrint.SuspendLayout()
            pnlPrintMainHead.SuspendLayout()
            lblTitleTest.SuspendLayout()

            '表示の初期化
            dgvPrint.Rows.Clear()

            wKeyList = New Collections.Hashtable
            '対象のテストのデータを一覧に表示する
            For Each wPeriod As fbPeriodItem In getChkBox()
                '印刷が必要な設問の一覧と、その設問の属している単元を表示する
                For Each wSection As sectionItem In wPeriod.getReviewItems(conn, vTestInfo.TestCode, fbTestItem.TEST_DIV.Feedback)

                    For Each wQuestion As questionItem In wSection.getQuestions(conn)

                        ' wKeyList is shared by all periods, so a question reachable from several
                        ' periods or sections appears once, under the first period in grid order
                        ' that reaches it.
                        If Not wKeyList.ContainsKey(wQuestion.Key) Then '連立方程式のように、複数回実施の小問でQuestionNameが１ではなく2のような値になっている場合を考慮
                            wRow = New DataGridViewRow
                            wRow.Height = dgvPrint.RowTemplate.Height    '行の高さはグリッドの行テンプレートに合わせる

                            '大問名
                            wCell0 = New DataGridViewTextBoxCell
                            wCell0.Value = wPeriod.PeriodBigName
                            wRow.Cells.Add(wCell0)
                            wCell0.ReadOnly = True

                            '小問名 
                            wCell1 = New DataGridViewTextBoxCell
                            wCell1.Value = wPeriod.PeriodName
                            wRow.Cells.Add(wCell1)
                            wCell1.ReadOnly = True

                            '印刷するのチェックボックス
                            wChk = New DataGridViewCheckBoxCell
                            wRow.Cells.Add(wChk)
                            wChk.ReadOnly = False
                            wChk.Value = False

                            '単元名
                            wCell2 = New DataGridViewTextBoxCell
                            wCell2.Value = wSection.Name
                            wRow.Cells.Add(wCell2)
                            wCell2.ReadOnly = True

                            'プリント名
                            wCell3 = New DataGridViewTextBoxCell
                            wCell3.Value = wQuestion.Name
                            wRow.Cells.Add(wCell3)
                            wCell3.ReadOnly = True

                            ' dgvPrint row Tags are always questionItem; setButtonEnabled,
                            ' getSelectedQuestions and the preview handlers cast them without
                            ' checking.
                            wRow.Tag = wQuestion

                            dgvPrint.Rows.Add(wRow)

                            wKeyList.Add(wQuestion.Key, wQuestion)
                        End If
                    Next
                Next
            Next
        Catch insEx As et7Exception
            Throw insEx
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
    ''' Returns the Tags of the ticked result rows in their current display order, so sorting
    ''' dgvResult changes the period order in dgvPrint. A tick cell that was never set holds
    ''' Nothing, and CBool turns it into False.
    ''' </summary>
    Private Function getChkBox() As ArrayList
        Dim wRet As ArrayList = Nothing
        Dim wList As ArrayList = Nothing
        Dim wCell As DataGridViewCheckBoxCell = Nothing

        Try
            wList = New ArrayList
            For Each wRow As DataGridViewRow In dgvResult.Rows
                If CBool(wRow.Cells(colFeedBack.Index).Value) Then
                    wList.Add(wRow.Tag)
                End If
            Next
            wRet = wList
        Catch insEx As et7Exception
            Throw insEx
        Catch ex As Exception
            Throw ex
        End Try
        Return wRet
    End Function

#Region "印刷対象の単元を表示する一覧で実行するイベント"
    ''' <summary>
    ''' Keeps the header label exactly as wide as the two columns it sits above.
    ''' </summary>
    Private Sub dgvPrint_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dgvPrint.ColumnWidthChanged

        Try
            lblTitleTest.Width = colPrintTestCode.Width + colPrintTestName.Width
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Commits a print-tick click at once, so CellValueChanged fires on the click rather than when
    ''' the cell loses focus.
    ''' </summary>
    Private Sub dgvPrint_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvPrint.CurrentCellDirtyStateChanged
        Try
            If dgvPrint.CurrentCellAddress.X = colPrintCheck.Index AndAlso dgvPrint.IsCurrentCellDirty() = True Then
                dgvPrint.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
        Catch ex As Exception
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Counts the ticked rows, and separately the ticked rows that have a Question PDF. For
    ''' example, with 5 rows, 2 ticked and one of those lacking a PDF, the counts are 2 and 1:
    ''' PrintAll stays enabled, both menus are enabled and the warning is shown. Preview here
    ''' accepts either a Question or an Answer PDF, unlike the load and selection handlers.
    ''' </summary>
    Private Sub setButtonEnabled()
        Dim wQCount As Integer = 0
        Dim wCheckCount As Integer = 0
        Dim wQ As questionItem = Nothing

        Try
            tsl.Text = String.Empty
            For Each wRow As DataGridViewRow In dgvPrint.Rows
                If CBool(wRow.Cells(colPrintCheck.Index).Value) Then

                    wCheckCount += 1

                    wQ = CType(wRow.Tag, questionItem)

                    If questionItem.getPDFpath(conn, wQ, questionItem.QA.Question) = String.Empty Then
                        tsl.Text = "印刷できない復習プリントがあります。"
                    Else
                        wQCount += 1
                    End If
                End If
            Next

            ' Preview is enabled only when exactly one row is selected; with several rows selected
            ' it is turned off.
            If dgvPrint.Rows.GetRowCount(DataGridViewElementStates.Selected) = 1 Then
                wQ = CType(dgvPrint.SelectedRows(0).Tag, questionItem)
                btnPrintPreview.Enabled = Not (questionItem.getPDFpath(conn, wQ, questionItem.QA.Question) = String.Empty AndAlso questionItem.getPDFpath(conn, wQ, questionItem.QA.Answer) = String.Empty)
            Else
                btnPrintPreview.Enabled = False
            End If

            btnPrintAll.Enabled = (wQCount > 0)

            mnuCheckAll.Enabled = ((dgvPrint.Rows.Count - wCheckCount) > 0)
            mnuClearAll.Enabled = (wCheckCount > 0)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Each assignment raises dgvPrint.CellValueChanged, which recomputes the print menus for every
    ''' row.
    ''' </summary>
    Private Sub setAllCheck(ByVal pValue As Boolean)
        Try
            Cursor = Cursors.WaitCursor
            For Each wRow As DataGridViewRow In dgvPrint.Rows
                wRow.Cells(colPrintCheck.Index).Value = pValue
            Next
            If dgvPrint.CurrentCell.ColumnIndex = colPrintCheck.Index Then
                dgvPrint.CurrentCell = Nothing
            End If
        Catch ex As Exception
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub mnuCheckAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCheckAll.Click, mnuClearAll.Click
        ' One handler serves both menus; the sender's name picks ticking (mnuCheckAll) or
        ' clearing.
        setAllCheck(CType(sender, ToolStripMenuItem).Name = "mnuCheckAll")
    End Sub


    ''' <summary>
    ''' Returns the ticked questions in row order, or an empty list when none is ticked.
    ''' addPrintHistory calls it again after printing, so it reflects the ticks at that moment.
    ''' </summary>
    Private Function getSelectedQuestions() As ArrayList
        Dim wList As ArrayList = Nothing
        Dim wRet As ArrayList = Nothing

        Try
            wList = New ArrayList

            For Each wRow As DataGridViewRow In dgvPrint.Rows
                If CBool(wRow.Cells(colPrintCheck.Index).Value) Then
                    wList.Add(wRow.Tag)
                End If
            Next

            wRet = New ArrayList

            For Each wQ As questionItem In wList
                wRet.Add(wQ)
            Next

        Catch insEx As et7Exception
            Throw insEx
        Catch ex As Exception
            Throw ex
        End Try
        Return wRet
    End Function

    Private Sub mnuPreviewQ_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPreviewQ.Click, mnuPreviewA.Click
        Dim wQA As questionItem.QA = questionItem.QA.Question
        Try

            If CType(sender, ToolStripMenuItem).Name = "mnuPreviewQ" Then
                wQA = questionItem.QA.Question
            Else
                wQA = questionItem.QA.Answer
            End If

            ' The selected row's sheet is previewed, as btnPrintPreview_Click does.
            PreviewPrint(wQA, CType(dgvPrint.SelectedRows(0).Tag, questionItem))

        Catch insEx As et7Exception
            insEx.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 137, False, "データのプレビュー時にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a one-item processor in Preview mode. When getFileInfo gives Nothing for the chosen
    ''' side, the item list stays empty and nothing is shown.
    ''' </summary>
    Private Sub PreviewPrint(ByVal pQA As questionItem.QA, ByVal pItem As questionItem)
        Dim wPrinter As pdfPrintProcessor = Nothing

        Try

            wPrinter = New pdfPrintProcessor()
            wPrinter.Items = New ArrayList()
            If pItem.getFileInfo(pQA) IsNot Nothing Then
                wPrinter.Items.Add(printCtrl.getPrintingParameterByQuesion(pQA, pItem, Nothing).getPrintableName(conn, printItem.PRINTING_MODE.Preview))
            End If
            If wPrinter.Items.Count > 0 Then
                wPrinter.Preview(conn, Me)
            End If

        Catch insEx As et7Exception
            Throw insEx
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub checkInput()
        Try
        Catch insEx As et7Exception
            Throw insEx
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#Region "印刷する"
    ''' <summary>
    ''' The menu name selects the Question or Answer side. History is written only after Print
    ''' returns without throwing.
    ''' </summary>
    Private Sub mnuPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPrintQ.Click, mnuPrintA.Click
        Dim wProcessor As pdfPrintProcessor = Nothing
        Dim wQA As questionItem.QA = questionItem.QA.Question
        Try
            'チェック
            checkInput()

            If CType(sender, ToolStripMenuItem).Name = "mnuPrintQ" Then
                wQA = questionItem.QA.Question
            Else
                wQA = questionItem.QA.Answer
            End If
            wProcessor = getPrintPdfProcessor(wQA)

            If wProcessor.Items.Count < 1 Then
                tsl.Text = PRINT_NOT_DATA
            Else
                wProcessor.Print(conn, Me.Text, 1)
                tsl.Text = PRINT_COMPLETE_MSG

                addPrintHistory(wQA) '印刷履歴の更新
            End If

        Catch insEx As et7Exception
            insEx.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 200, False, "プリントの印刷中にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds both processors before printing either, so the student and question loops run twice.
    ''' Each side is printed and logged only if it has items, and the completion text appears when
    ''' at least one side had items.
    ''' </summary>
    Private Sub mnuPrintBoth_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPrintBoth.Click
        Dim wQProcessor As pdfPrintProcessor = Nothing
        Dim wAProcessor As pdfPrintProcessor = Nothing
        Try
            'チェック
            checkInput()

            wQProcessor = getPrintPdfProcessor(questionItem.QA.Question)
            wAProcessor = getPrintPdfProcessor(questionItem.QA.Answer)

            If wQProcessor.Items.Count < 1 AndAlso wAProcessor.Items.Count < 1 Then
                tsl.Text = PRINT_NOT_DATA
                Exit Sub
            End If

            If wQProcessor.Items.Count > 0 Then
                wQProcessor.Print(conn, Me.Text, 1)
                addPrintHistory(questionItem.QA.Question) '印刷履歴の更新
            End If

            If wAProcessor.Items.Count > 0 Then
                wAProcessor.Print(conn, Me.Text, 1)
                addPrintHistory(questionItem.QA.Answer) '印刷履歴の更新
            End If

            tsl.Text = PRINT_COMPLETE_MSG
        Catch insEx As et7Exception
            insEx.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 200, False, "プリントの印刷中にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Disables the form while it collects the items and re-enables it in Finally. A Nothing print
    ''' parameter is skipped, but it still advances the progress bar.
    ''' </summary>
    Private Function getPrintPdfProcessor(ByVal pQA As questionItem.QA) As pdfPrintProcessor
        Dim wPrinter As pdfPrintProcessor = Nothing
        Dim wPrintItem As printItem = Nothing
        Dim wStudents As Specialized.OrderedDictionary = Nothing
        Dim wQuestions As ArrayList = Nothing
        Dim s As studentItem = Nothing
        Dim wKey As String

        Dim wSet As Integer = 0

        Dim wSingleData As ArrayList = Nothing

        Try

            Cursor = Cursors.WaitCursor
            Enabled = False

            wStudents = fbTestItem.getTestedStudents(conn, vTestInfo.TestCode)
            wQuestions = getSelectedQuestions()

            ' With per-student printing, the bar covers students times questions: 25 students and
            ' 4 questions give 100 steps.
            If chkPrintName.Checked Then
                sBar.Maximum = wStudents.Count * wQuestions.Count
            Else
                sBar.Maximum = wQuestions.Count
            End If

            sBar.Value = 0
            wPrinter = New pdfPrintProcessor()
            wPrinter.Items = New ArrayList()

            ' Per-student mode creates one personalised item for each student and question,
            ' student by student, so each student's sheets come out together. numPrintCount is not
            ' used for copies here.
            If chkPrintName.Checked Then
                '復習プリントは基本的に一括印刷
                'それを欠席者が出た時に個別に印刷する
                For Each wKey In wStudents.Keys

                    s = CType(wStudents(wKey), studentItem)

                    For Each wQuestion As questionItem In wQuestions
                        wPrintItem = printCtrl.getPrintingParameterByQuesion(pQA, wQuestion, s)
                        If Not wPrintItem Is Nothing Then
                            wPrinter.Items.Add(wPrintItem.getPrintableName(conn, printItem.PRINTING_MODE.Print))
                        End If

                        ' Guards against setting Value above Maximum, which would throw.
                        If sBar.Value < sBar.Maximum Then
                            sBar.Value += 1
                        End If
                        tsl.Text = "印刷の準備中です（" & sBar.Value.ToString & " / " & sBar.Maximum.ToString & "）"
                        Application.DoEvents()
                    Next

                Next

            Else
                wSingleData = New ArrayList()
                For Each wQuestion As questionItem In wQuestions
                    wPrintItem = printCtrl.getPrintingParameterByQuesion(pQA, wQuestion, Nothing)
                    If Not wPrintItem Is Nothing Then
                        wSingleData.Add(wPrintItem.getPrintableName(conn, printItem.PRINTING_MODE.Print))
                    End If

                    If sBar.Value < sBar.Maximum Then
                        sBar.Value += 1
                    End If
                    tsl.Text = "印刷の準備中です（" & sBar.Value.ToString & " / " & sBar.Maximum.ToString & "）"
                    Application.DoEvents()
                Next

                ' Without names, the single set is repeated numPrintCount times. With 3 questions
                ' and a count of 2, the order is Q1 Q2 Q3 Q1 Q2 Q3.
                For wSet = 0 To CInt(numPrintCount.Value) - 1
                    wPrinter.Items.AddRange(wSingleData)
                Next

            End If
            Return wPrinter

        Catch insEx As et7Exception
            Throw insEx
        Catch ex As Exception
            Throw ex
        Finally
            Enabled = True
            Cursor = Cursors.Default
        End Try

    End Function

    ''' <summary>
    ''' Adds one history record for each ticked question that has a PDF for the printed side. The
    ''' record stores numPrintCount as the copy count, and that field equals the tested-student
    ''' count when per-student printing is on.
    ''' </summary>
    Private Sub addPrintHistory(ByVal pQA As questionItem.QA)
        Try
            ' 印刷したプリントごとに、テストの学年を対象として部数とともに記録する
            For Each wQ As questionItem In getSelectedQuestions()
                If questionItem.getPDFpath(conn, wQ, pQA) <> String.Empty Then
                    Call New historyItem(conn, Now, wQ, pQA, vTestInfo.TestHeader.SchLvl, String.Empty, New teacherItem, CInt(numPrintCount.Value), vTestInfo.TestCode).addData(conn)
                End If
            Next
        Catch insEx As et7Exception
            Throw insEx
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Recomputes the buttons and menus whenever the current cell moves, which also covers the
    ''' state left behind by a rebuild.
    ''' </summary>
    Private Sub dgvPrint_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvPrint.CurrentCellChanged
        Try
            setButtonEnabled()
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "執行ボタン/戻るボタン"
    ''' <summary>
    ''' Commits a review-tick click at once, so the print list is rebuilt on the click itself.
    ''' </summary>
    Private Sub dgvResult_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvResult.CurrentCellDirtyStateChanged
        If dgvResult.CurrentCellAddress.X = colFeedBack.Index AndAlso dgvResult.IsCurrentCellDirty = True Then
            dgvResult.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    ''' <summary>
    ''' 復習するのチェックボタンをクリックしたときに実行するイベント処理
    ''' </summary>
    Private Sub colResultCheck_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvResult.CellValueChanged
        Try
            refreshPrintTab()
        Catch insEx As et7Exception
            insEx.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Previews only the Question side. A missing path is raised as a warning and caught right here
    ''' to show the message.
    ''' </summary>
    Private Sub btnPrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintPreview.Click
        Dim wQ As questionItem = Nothing

        Try
            wQ = CType(dgvPrint.SelectedRows(0).Tag, questionItem)

            If questionItem.getPDFpath(conn, wQ, questionItem.QA.Question) = String.Empty Then
                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 137, False, "プリントデータがない為、プレビューすることができません。", MessageBoxIcon.Warning, MessageBoxButtons.OK, Nothing)
            Else
                PreviewPrint(questionItem.QA.Question, wQ)
            End If

        Catch insEx As et7Exception
            insEx.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 137, False, "データのプレビュー時にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Prints the Question side only, then records it in the history.
    ''' </summary>
    Private Sub btnPrintAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintAll.Click
        Dim wQProcessor As pdfPrintProcessor = Nothing
        Try
            'チェック
            checkInput()
            Cursor = Cursors.WaitCursor

            wQProcessor = getPrintPdfProcessor(questionItem.QA.Question)

            If wQProcessor.Items.Count < 1 Then
                tsl.Text = PRINT_NOT_DATA
                Exit Sub
            End If

            wQProcessor.Print(conn, Me.Text, 1)
            tsl.Text = PRINT_COMPLETE_MSG

            addPrintHistory(questionItem.QA.Question) '印刷履歴の更新


        Catch insEx As et7Exception
            insEx.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 200, False, "プリントの印刷中にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Close()
        Catch ex As Exception
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Symbol cells sort by the number getResultFromSymbol maps them to. The other two columns sort
    ''' by CInt, so "9.5" and "10.0" both become 10 and count as equal. A blank cell makes CInt
    ''' throw before Handled is set, and the grid then uses its default comparison.
    ''' </summary>
    Private Sub dgvResult_SortCompare(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles dgvResult.SortCompare
        Dim wSymbolIntValue1 As Integer = 0
        Dim wSymbolIntValue2 As Integer = 0

        Try

            If e.Column.Index = colResultSymbol.Index Then

                wSymbolIntValue1 = CType(fbResultSymbol.getResultFromSymbol(e.CellValue1.ToString), Integer)
                wSymbolIntValue2 = CType(fbResultSymbol.getResultFromSymbol(e.CellValue2.ToString), Integer)
                e.SortResult = wSymbolIntValue1 - wSymbolIntValue2
                e.Handled = True

            ElseIf e.Column.Index = colResultNo.Index OrElse e.Column.Index = colResultRate.Index Then
                e.SortResult = CInt(e.CellValue1) - CInt(e.CellValue2)
                e.Handled = True
            End If

        Catch ex As Exception
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Compares this column as integers. A value that CInt cannot convert leaves Handled false, so
    ''' the default comparison applies.
    ''' </summary>
    Private Sub dgvPrint_SortCompare(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles dgvPrint.SortCompare
        Try
            If e.Column.Index = colPrintTestCode.Index Then
                e.SortResult = CInt(e.CellValue1) - CInt(e.CellValue2)
                e.Handled = True
            End If
        Catch ex As Exception
        Finally

        End Try
    End Sub

#Region "印刷部数/受験者分印刷"

    ''' <summary>
    ''' 受験者分印刷のチェックボックスの値が変更された時に、印刷部数の操作可/不可をかえる
    ''' </summary>
    Private Sub chkPrintName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPrintName.CheckedChanged
        Try
            If chkPrintName.Checked Then
                numPrintCount.Value = fbTestItem.getTestedStudents(conn, vTestInfo.TestCode).Count
            Else
                numPrintCount.Value = 1
            End If
            numPrintCount.Enabled = Not chkPrintName.Checked
        Catch ex As Exception
        Finally

        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Runs only for the print-tick column. The scan happens only while cmnPreview is hidden; while
    ''' it is shown, both flags stay False and every print menu is disabled.
    ''' </summary>
    Private Sub dgvPrint_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvPrint.CellValueChanged
        Dim wQ As questionItem = Nothing
        Dim wExistQPdf As Boolean = False
        Dim wExistAPdf As Boolean = False

        Try
            If e.ColumnIndex = colPrintCheck.Index Then
                For Each wRow As DataGridViewRow In dgvPrint.Rows
                    If Not cmnPreview.Visible Then
                        If dgvPrint.SelectedRows.Count > 0 Then
                            wQ = CType(dgvPrint.SelectedRows(0).Tag, questionItem)
                            cmnPreview.Tag = wQ
                        End If

                        ' A side counts as available when any ticked row has that PDF, so Both can
                        ' be enabled even when no single row has both sides.
                        If CType(wRow.Cells(colPrintCheck.Index), DataGridViewCheckBoxCell).Value Then
                            wQ = CType(wRow.Tag, questionItem)
                            If questionItem.getPDFpath(conn, wQ, questionItem.QA.Question) <> String.Empty Then
                                wExistQPdf = True
                            End If
                            If questionItem.getPDFpath(conn, wQ, questionItem.QA.Answer) <> String.Empty Then
                                wExistAPdf = True
                            End If
                        End If
                    End If

                Next
                mnuPrintQ.Enabled = wExistQPdf
                mnuPrintA.Enabled = wExistAPdf
                mnuPrintBoth.Enabled = (mnuPrintQ.Enabled AndAlso mnuPrintA.Enabled)

                ' This enables PrintAll when either side exists, which is looser than
                ' setButtonEnabled's Question-only rule; whichever handler runs last decides the
                ' state.
                btnPrintAll.Enabled = (mnuPrintQ.Enabled OrElse mnuPrintA.Enabled)

            End If
        Catch insEx As et7Exception
            insEx.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Enables preview from the first selected row's Question PDF only; with no row selected, the
    ''' button is disabled and the method exits early.
    ''' </summary>
    Private Sub dgvPrint_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvPrint.SelectionChanged
        Dim wQ As questionItem = Nothing

        Try

            If dgvPrint.SelectedRows.Count < 1 Then
                btnPrintPreview.Enabled = False
                Exit Sub
            End If

            Cursor = Cursors.WaitCursor

            wQ = CType(dgvPrint.SelectedRows(0).Tag, questionItem)
            btnPrintPreview.Enabled = Not (questionItem.getPDFpath(conn, wQ, questionItem.QA.Question) = String.Empty)

        Catch insEx As et7Exception
            insEx.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnSelectionAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectionAll.Click, btnSelectionBoth.Click, btnSelectionRoom.Click
        Dim wSelectionMode As CORRECT_SELECTION_MODE = CORRECT_SELECTION_MODE.Both

        Try

            ' From must not exceed To. For example, From 70 with To 50 moves focus to From and
            ' changes no ticks.
            If numResultFrom.Value > numResultTo.Value Then
                numResultFrom.Select()
                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 179, False, "正答率の指定に誤りがあります。", MessageBoxIcon.Exclamation, MessageBoxButtons.OK, Nothing)
            End If

            Select Case CType(sender, Button).Name
                Case "btnSelectionAll"
                    wSelectionMode = CORRECT_SELECTION_MODE.AllStudents
                Case "btnSelectionRoom"
                    wSelectionMode = CORRECT_SELECTION_MODE.RoomOnly
                Case "btnSelectionBoth"
                    wSelectionMode = CORRECT_SELECTION_MODE.Both
            End Select

            '復習するチェックボックスのチェック状態を正答率に従って復元する
            setChkBox(wSelectionMode)
            ' refreshPrintTab must run before setButtonEnabled, which reads the rebuilt dgvPrint
            ' rows.
            refreshPrintTab()
            '決定ボタンの使用可否を設定する
            setButtonEnabled()

        Catch insEx As et7Exception
            insEx.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Sub


End Class
