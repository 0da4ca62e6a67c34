Imports System.IO
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports iTextSharp.text.pdf
Imports Xunit
Imports QA = focus.subjects.questionItem.QA

''' <summary>
''' The review forms, 解説のポイント and the print history, started behind the licence check with a
''' test, its periods, results, review rows and questions, and sheet PDFs encrypted as
''' prints/cipher reads them. A preview is recorded by the viewer stand-in (stubs/viewer); a print
''' ends at the print agent, which user32 would reach, with the code's own message E-300.
''' </summary>
Public Class reviewTests

    Private Const AGENT_MSG As String = "focus 印刷エージェントとの通信時にエラーが発生しました。"
    Private Const DIVISION As String = "方程式"
    Private Const SECTION As String = "一次方程式の解き方"

    ''' <summary>
    ''' 全体での復習: the start form lists the test, the rate range ticks period 1 (50 %) and not
    ''' period 2 (95 %), its review sheet is previewed as question and answer (the answer through
    ''' the preview button's menu) with the names stamped, and two sets are merged for the agent.
    ''' </summary>
    <Fact>
    Public Sub WholeTestReviewTicksByRatePreviewsAndPrintsSheets()
        Dim vConn = testEnv.StartBehindLicence()
        Dim vSheets As New List(Of String)
        Try
            seed(vConn)
            Dim vViewed As String = setHosts()
            Dim vBefore As String() = Nothing
            review(Of focus.frmFBAll)(Sub(f)
                                f.numResultTo.Value = 60
                                f.numResultFrom.Value = 30
                                f.btnSelectionAll.PerformClick()
                                vSheets.AddRange(sheetNames(f.dgvPrint, f.colPrintQuestionName.Index))
                                tick(f.dgvPrint, 0, f.colPrintCheck.Index)
                                f.btnPrintPreview.PerformClick()
                                f.btnPrintPreview.ContextMenuStrip.Items("mnuPreviewA").PerformClick()
                                f.numPrintCount.Value = 2
                                vBefore = tempPdfs()
                                f.btnPrintAll.PerformClick()
                            End Sub, AddressOf openWholeTest, AGENT_MSG)
            Assert.Equal({"基本プリント"}, vSheets)
            assertStamped(vViewed, 1, 2)
            Assert.Equal(2, pageCount(mergedPdf(vBefore)))
        Finally
            endHosts(vConn)
        End Try
    End Sub

    ''' <summary>
    ''' 解答を見る (the preview button's menu) previews the selected sheet, not the one that was
    ''' selected when a tick last changed: sheet 1 ticked, sheet 2 selected, sheet 2's answer.
    ''' </summary>
    <Fact>
    Public Sub AnswerPreviewShowsTheSelectedSheet()
        Dim vConn = testEnv.StartBehindLicence()
        Dim vSheets As New List(Of String)
        Try
            seed(vConn)
            Dim vViewed As String = setHosts()
            review(Of focus.frmFBAll)(Sub(f)
                                f.numResultTo.Value = 100
                                f.numResultFrom.Value = 0
                                f.btnSelectionAll.PerformClick()
                                vSheets.AddRange(sheetNames(f.dgvPrint, f.colPrintQuestionName.Index))
                                tick(f.dgvPrint, 0, f.colPrintCheck.Index)
                                f.dgvPrint.CurrentCell = f.dgvPrint.Rows(1).Cells(0)
                                f.btnPrintPreview.ContextMenuStrip.Items("mnuPreviewA").PerformClick()
                            End Sub, AddressOf openWholeTest)
            Assert.Equal({"基本プリント", "比例プリント"}, vSheets)
            Dim vFile As String = Directory.GetFiles(vViewed).Single()
            Assert.Equal(2, pageCount(vFile))
            Assert.Equal({"関数", "比例の式"}, stampedTexts(vFile))
        Finally
            endHosts(vConn)
        End Try
    End Sub

    ''' <summary>
    ''' 個人での復習: the start form lists the test's students, the checked student's own rates
    ''' tick period 1 (40 %), and its sheet is previewed stamped and printed up to the agent.
    ''' </summary>
    <Fact>
    Public Sub PersonReviewTicksByOwnRatePreviewsAndPrintsSheets()
        Dim vConn = testEnv.StartBehindLicence()
        Dim vStudents As New List(Of String)
        Dim vSheets As New List(Of String)
        Try
            seed(vConn)
            Dim vViewed As String = setHosts()
            Dim vBefore As String() = Nothing
            review(Of focus.frmFBPerson)(Sub(f)
                                             f.numResultTo.Value = 60
                                             f.numResultFrom.Value = 0
                                             f.btnSelectionRoom.PerformClick()
                                             vSheets.AddRange(sheetNames(f.dgvPrint, f.colPrintQuestionName.Index))
                                             tick(f.dgvPrint, 0, f.colPrintCheck.Index)
                                             f.btnPrintPreview.PerformClick()
                                             vBefore = tempPdfs()
                                             f.btnPrintAll.PerformClick()
                                         End Sub,
                                         Sub()
                                             Dim vStart As New focus.frmFBPersonStart
                                             vStart.Show()
                                             vStart.lstTest.Items(0).Selected = True
                                             vStudents.AddRange(vStart.lstPerson.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(3).Text))
                                             vStart.lstPerson.Items(0).Checked = True
                                             vStart.btnStart.PerformClick()
                                             vStart.Close()
                                         End Sub, AGENT_MSG)
            Assert.Equal({"生徒一", "生徒二"}, vStudents)
            Assert.Equal({"基本プリント"}, vSheets)
            assertStamped(vViewed, 1)
            Assert.Equal(1, pageCount(mergedPdf(vBefore)))
        Finally
            endHosts(vConn)
        End Try
    End Sub

    ''' <summary>
    ''' 個人での復習 of two students: a period ticked by hand lists its sheet, and choosing the other
    ''' student, whose rows are unticked, empties the print list.
    ''' </summary>
    <Fact>
    Public Sub PersonReviewListsOnlyTheChosenStudentsSheets()
        Dim vConn = testEnv.StartBehindLicence()
        Dim vSheets As New List(Of String())
        Try
            seed(vConn)
            review(Of focus.frmFBPerson)(Sub(f)
                                             tick(f.dgvResult, 0, f.colFeedBack.Index)
                                             vSheets.Add(sheetNames(f.dgvPrint, f.colPrintQuestionName.Index))
                                             f.cmbStudents.SelectedIndex = 1
                                             vSheets.Add(sheetNames(f.dgvPrint, f.colPrintQuestionName.Index))
                                         End Sub,
                                         Sub()
                                             Dim vStart As New focus.frmFBPersonStart
                                             vStart.Show()
                                             vStart.lstTest.Items(0).Selected = True
                                             vStart.lstPerson.Items(0).Checked = True
                                             vStart.lstPerson.Items(1).Checked = True
                                             vStart.btnStart.PerformClick()
                                             vStart.Close()
                                         End Sub)
            Assert.Equal({New String() {"基本プリント"}, New String() {}}, vSheets)
        Finally
            endHosts(vConn)
        End Try
    End Sub

    ''' <summary>
    ''' The print menus follow the ticked sheets while no row is selected (as after Ctrl+click on the
    ''' selected row), in the three review forms: 全選択 enables them with no error, unticking each disables them.
    ''' </summary>
    <Fact>
    Public Sub PrintMenusFollowTheTickedSheetsWithNoRowSelected()
        Dim vConn = testEnv.StartBehindLicence()
        Dim vEnabled As New List(Of Boolean)
        Dim vSteps As Action(Of DataGridView, Integer, ToolStripMenuItem) = Sub(pGrid, pColumn, pPrintQ)
                                                                                pGrid.ClearSelection()
                                                                                pGrid.ContextMenuStrip.Items("mnuCheckAll").PerformClick()
                                                                                vEnabled.Add(pPrintQ.Enabled)
                                                                                For Each vRow As DataGridViewRow In pGrid.Rows
                                                                                    vRow.Cells(pColumn).Value = False
                                                                                Next
                                                                                vEnabled.Add(pPrintQ.Enabled)
                                                                            End Sub
        Try
            seed(vConn)
            review(Of focus.frmFBAll)(Sub(f)
                                          f.btnSelectionAll.PerformClick()
                                          vSteps(f.dgvPrint, f.colPrintCheck.Index, f.mnuPrintQ)
                                      End Sub, AddressOf openWholeTest)
            review(Of focus.frmFBPerson)(Sub(f)
                                             f.btnSelectionRoom.PerformClick()
                                             vSteps(f.dgvPrint, f.colPrintCheck.Index, f.mnuPrintQ)
                                         End Sub, Sub() startOnFirst(New focus.frmFBPersonStart, "lstPerson"))
            review(Of focus.frmFBClass)(Sub(f) vSteps(f.dgvPrint, f.colPrintCheck.Index, f.mnuPrintQ),
                                        Sub() startOnFirst(New focus.frmFBClassStart, "lstClass"))
            Assert.Equal({True, False, True, False, True, False}, vEnabled)
        Finally
            endHosts(vConn)
        End Try
    End Sub

    ''' <summary>
    ''' Review per class (opened from its start form, which has no menu entry): the checked class's
    ''' rates tick period 1 as the range is entered, the print button stays enabled once the
    ''' current cell leaves the ticked box, and the print count gives two merged sets.
    ''' </summary>
    <Fact>
    Public Sub ClassReviewTicksByRangePreviewsAndPrintsSets()
        Dim vConn = testEnv.StartBehindLicence()
        Dim vClasses As New List(Of String)
        Dim vSheets As New List(Of String)
        Try
            seed(vConn)
            Dim vViewed As String = setHosts()
            Dim vBefore As String() = Nothing
            review(Of focus.frmFBClass)(Sub(f)
                                            f.numResultTo.Value = 60
                                            f.numResultFrom.Value = 30
                                            vSheets.AddRange(sheetNames(f.dgvPrint, f.colPrintQuestionName.Index))
                                            tick(f.dgvPrint, 0, f.colPrintCheck.Index)
                                            f.dgvPrint.CurrentCell = f.dgvPrint.Rows(0).Cells(f.colPrintQuestionName.Index)
                                            f.btnPrintPreview.PerformClick()
                                            f.numPrintCount.Value = 2
                                            vBefore = tempPdfs()
                                            f.btnPrintAll.PerformClick()
                                        End Sub,
                                        Sub()
                                            Dim vStart As New focus.frmFBClassStart
                                            vStart.Show()
                                            vStart.lstTest.Items(0).Selected = True
                                            vClasses.AddRange(vStart.lstClass.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text & " " & i.SubItems(2).Text))
                                            vStart.lstClass.Items(0).Checked = True
                                            vStart.btnStart.PerformClick()
                                            vStart.Close()
                                        End Sub, AGENT_MSG)
            Assert.Equal({"中学 2年 1"}, vClasses)
            Assert.Equal({"基本プリント"}, vSheets)
            assertStamped(vViewed, 1)
            Assert.Equal(2, pageCount(mergedPdf(vBefore)))
        Finally
            endHosts(vConn)
        End Try
    End Sub

    ''' <summary>
    ''' 解説のポイント: the test's point sheet (lsdt\fkpo\fk&lt;test code&gt;.pdf) is decrypted and
    ''' previewed whole, and printed up to the agent.
    ''' </summary>
    <Fact>
    Public Sub PointSheetPreviewsAndPrints()
        Dim vConn = testEnv.StartBehindLicence()
        Try
            seed(vConn)
            Dim vViewed As String = setHosts()
            Directory.CreateDirectory(Path.Combine(focus.modPublic.LsdtPath, "fkpo"))
            File.WriteAllBytes(Path.Combine(focus.modPublic.LsdtPath, "fkpo", "fk1.pdf"), encrypt(makePdf(3, iTextSharp.text.PageSize.A4)))
            Dim vBefore As String() = Nothing
            testEnv.OnUiThread(Sub()
                                   Using vWatcher As New dialogWatcher, vDriver As New formDriver(Of Form)(Nothing)
                                       Dim f As New focus.frmPrintPoint
                                       f.Show()
                                       Assert.True(f.btnPrintPreview.Enabled)
                                       f.lstTest.Items(0).Selected = True
                                       f.btnPrintPreview.PerformClick()
                                       vBefore = tempPdfs()
                                       f.btnPrintAll.PerformClick()
                                       f.Close()
                                       Assert.Equal({AGENT_MSG}, vWatcher.Messages.Select(AddressOf messageText))
                                   End Using
                               End Sub)
            Assert.Equal({3}, Directory.GetFiles(vViewed).Select(AddressOf pageCount))
            Assert.Equal(3, pageCount(mergedPdf(vBefore)))
        Finally
            endHosts(vConn)
        End Try
    End Sub

    ''' <summary>
    ''' 印刷履歴: the prints frmFBAll records (as it does once the agent has taken them) are listed
    ''' for this month with their division, question, target and count, follow the grade filter
    ''' and sort by a clicked column; the month picker shows last month's print, which has no
    ''' target level.
    ''' </summary>
    <Fact>
    Public Sub PrintHistoryListsPrintsOfTheMonthFiltersAndSorts()
        Dim vConn = testEnv.StartBehindLicence()
        Dim vRows, vAscending, vDescending, vOtherGrade, vLastMonth As String()
        Try
            seed(vConn)
            addRow(vConn, "t_print (print_date, seq_no, subject_code, sch_level_code, division_code, section_code, question_code, step, qa, subject_name, division_name, section_name, question_name, target_sch_level, test_code, teacher_code, print_pages)",
                   Date.Today.AddMonths(-1), 1, 1, 12, 1, 1, 1, 1, 1, "数学", DIVISION, SECTION, "前月のプリント", 0, 1, 0, 1)
            testEnv.OnUiThread(Sub()
                                   Using vWatcher As New dialogWatcher
                                       Dim vTest = focus.feedbacks.fbTestItem.getAllData(vConn, focus.feedbacks.fbTestItem.TEST_DIV.Feedback)(0)
                                       Dim vReview As New focus.frmFBAll With {.TestInfo = vTest}
                                       vReview.Show()
                                       vReview.numResultFrom.Value = 0
                                       vReview.numResultTo.Value = 100
                                       vReview.btnSelectionAll.PerformClick()
                                       tick(vReview.dgvPrint, 0, vReview.colPrintCheck.Index)
                                       tick(vReview.dgvPrint, 1, vReview.colPrintCheck.Index)
                                       vReview.numPrintCount.Value = 3
                                       GetType(focus.frmFBAll).GetMethod("addPrintHistory", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(vReview, {QA.Question})
                                       vReview.Close()

                                       Dim f As New focus.frmPrintHistory With {.DisplayMode = focus.frmPrintHistory.DISPLAY_MODE.Feedback, .TestCode = 1}
                                       f.Show()
                                       vRows = rowTexts(f.lst, 4, 7, 8, 9)
                                       clickColumn(f.lst, 7)
                                       vAscending = rowTexts(f.lst, 7)
                                       clickColumn(f.lst, 7)
                                       vDescending = rowTexts(f.lst, 7)
                                       f.cmbSch.SelectedIndex = f.cmbSch.FindStringExact("中学 1年")
                                       vOtherGrade = rowTexts(f.lst, 7)
                                       f.cmbSch.SelectedIndex = 0
                                       f.dtpMonth.Value = Date.Today.AddMonths(-1)
                                       vLastMonth = rowTexts(f.lst, 7, 9)
                                       f.Close()
                                       Assert.Empty(vWatcher.Messages)
                                   End Using
                               End Sub)
            Assert.Equal({"方程式 基本プリント 3 中学 2年", "関数 比例プリント 3 中学 2年"}, vRows.OrderBy(Function(s) s, StringComparer.Ordinal))
            Assert.Equal(vAscending.OrderBy(Function(s) s), vAscending)
            Assert.Equal(vAscending.Reverse(), vDescending)
            Assert.Empty(vOtherGrade)
            Assert.Equal({"前月のプリント －"}, vLastMonth)
        Finally
            focus.modDB.DisconnectMDB(vConn)
        End Try
    End Sub

    ''' <summary>
    ''' The sheet chain refuses what it cannot print: a missing sheet (cipher's error), a sheet
    ''' without cipher's header (nothing decrypted, error 307), and an answer sheet whose file is
    ''' missing (no print item, so nothing is printed).
    ''' </summary>
    <Fact>
    Public Sub SheetChainRefusesMissingAndUnencryptedSheets()
        Dim vConn = testEnv.StartBehindLicence()
        Try
            seed(vConn)
            Dim vDir As String = Path.Combine(focus.modPublic.LsdtPath, "m1")
            File.WriteAllBytes(Path.Combine(vDir, "plain.pdf"), makePdf(1, iTextSharp.text.PageSize.A4))
            File.Delete(Path.Combine(vDir, "002A.pdf"))

            Dim vMissing As New focus.prints.printItem(vConn) With {.SrcFileName = Path.Combine(vDir, "none.pdf")}
            Assert.Equal(&H35, Assert.Throws(Of focus.et7Exception)(Function() vMissing.getPrintableName(vConn)).ErrorNum)
            Dim vPlain As New focus.prints.printItem(vConn) With {.SrcFileName = Path.Combine(vDir, "plain.pdf")}
            Assert.Equal(307, Assert.Throws(Of focus.et7Exception)(Function() vPlain.getPrintableName(vConn)).ErrorNum)
            Dim vQuestion As focus.subjects.questionItem = focus.subjects.sectionItem.getData(vConn, 1, 12, 2, 1).getQuestions(vConn)(0)
            Assert.Null(focus.prints.printCtrl.getPrintingParameterByQuesion(QA.Answer, vQuestion))
            Assert.NotNull(focus.prints.printCtrl.getPrintingParameterByQuesion(QA.Question, vQuestion))
        Finally
            focus.modDB.DisconnectMDB(vConn)
        End Try
    End Sub

    ''' <summary>
    ''' The merge keeps every page of every file in list order, each at its own size.
    ''' </summary>
    <Fact>
    Public Sub MergeKeepsEveryPageInListOrder()
        Dim vConn = testEnv.StartBehindLicence()
        Try
            Dim vViewed As String = setHosts()
            Dim vFirst As String = Path.Combine(testEnv.SystemDrive(), "first.pdf")
            Dim vSecond As String = Path.Combine(testEnv.SystemDrive(), "second.pdf")
            File.WriteAllBytes(vFirst, makePdf(1, iTextSharp.text.PageSize.A4))
            File.WriteAllBytes(vSecond, makePdf(2, iTextSharp.text.PageSize.A4.Rotate()))
            testEnv.OnUiThread(Sub()
                                   Using vDriver As New formDriver(Of Form)(Nothing), vForm As New Form
                                       vForm.Show()
                                       Dim vProcessor As New focus.prints.pdfPrintProcessor With {.Items = New ArrayList({vFirst, vSecond})}
                                       vProcessor.Preview(vConn, vForm)
                                   End Using
                               End Sub)
            Dim vReader As New PdfReader(Directory.GetFiles(vViewed).Single())
            Assert.Equal({"portrait", "landscape", "landscape"},
                         Enumerable.Range(1, vReader.NumberOfPages).Select(Function(p) If(vReader.GetPageSizeWithRotation(p).Width < vReader.GetPageSizeWithRotation(p).Height, "portrait", "landscape")))
            vReader.Close()
        Finally
            endHosts(vConn)
        End Try
    End Sub

#Region "helpers"

    ''' <summary>
    ''' Opens a review form through its start form (pOpen plays the user there), runs the steps on
    ''' it and checks the messages shown (their text without the heading line).
    ''' </summary>
    Private Shared Sub review(Of T As Form)(ByVal pSteps As Action(Of T), ByVal pOpen As Action, ParamArray pMessages() As String)
        testEnv.OnUiThread(Sub()
                               Using vWatcher As New dialogWatcher, vDriver As New formDriver(Of T)(pSteps)
                                   pOpen()
                                   vDriver.Check()
                                   Assert.Equal(pMessages, vWatcher.Messages.Select(AddressOf messageText))
                               End Using
                           End Sub)
    End Sub

    ''' <summary>全体での復習: the start form opens frmFBAll on the test, as the menu does.</summary>
    Private Shared Sub openWholeTest()
        Dim vStart As New focus.frmFBAllStart
        vStart.Show()
        vStart.lstTest.Items(0).Selected = True
        vStart.btnStart.PerformClick()
        vStart.Close()
    End Sub

    ''' <summary>
    ''' Plays the user of a start form: the test and the first student or class of the list named
    ''' pList are chosen, then 開始.
    ''' </summary>
    Private Shared Sub startOnFirst(ByVal pStart As Form, ByVal pList As String)
        pStart.Show()
        CType(pStart.Controls.Find("lstTest", True)(0), ListView).Items(0).Selected = True
        CType(pStart.Controls.Find(pList, True)(0), ListView).Items(0).Checked = True
        CType(pStart.Controls.Find("btnStart", True)(0), Button).PerformClick()
        pStart.Close()
    End Sub

    ''' <summary>
    ''' Plays the user of a form that its start form opens with ShowDialog, and the window manager
    ''' that Xvfb lacks. On Application.Idle (raised inside modal dialogs under Mono) it activates
    ''' each frmWait once (frmWait starts the viewer from its Activated event, and nothing else
    ''' activates a window here), and runs the steps once on the first shown form of type T, then
    ''' closes it. A failure of the steps is kept for Check.
    ''' </summary>
    Private Class formDriver(Of T As Form)
        Implements IDisposable

        Private ReadOnly vSteps As Action(Of T)
        Private ReadOnly vActivated As New HashSet(Of Form)
        Private vIsDone As Boolean = False
        Private vFailure As Exception = Nothing

        Public Sub New(ByVal pSteps As Action(Of T))
            vSteps = pSteps
            AddHandler Application.Idle, AddressOf onIdle
        End Sub

        Private Sub onIdle(ByVal sender As Object, ByVal e As EventArgs)
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                Try
                    If TypeOf f Is focus.frmWait Then
                        If vActivated.Add(f) Then GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {EventArgs.Empty})
                    ElseIf vSteps IsNot Nothing AndAlso TypeOf f Is T AndAlso f.Visible AndAlso Not vIsDone Then
                        vIsDone = True
                        vSteps(CType(f, T))
                        f.Close()
                    End If
                Catch ex As Exception
                    If vFailure Is Nothing Then vFailure = ex
                    f.Close()
                End Try
            Next
        End Sub

        Public Sub Check()
            Assert.True(vIsDone, GetType(T).Name & " was not shown")
            If vFailure IsNot Nothing Then ExceptionDispatchInfo.Capture(vFailure).Throw()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            RemoveHandler Application.Idle, AddressOf onIdle
        End Sub

    End Class

    ''' <summary>
    ''' What a run sets beside focus: windir with Fonts\msgothic.ttc (Debian's Japanese TTC from
    ''' fonts-wqy-zenhei), the viewer stand-in as e7w\e7vf\e7vf.exe beside the program (the
    ''' viewer chosen when no PDF program is registered) and the folder it records into.
    ''' </summary>
    Private Shared Function setHosts() As String
        Dim vWindows As String = Path.Combine(testEnv.SystemDrive(), "Windows")
        Directory.CreateDirectory(Path.Combine(vWindows, "Fonts"))
        File.Copy("/usr/share/fonts/truetype/wqy/wqy-zenhei.ttc", Path.Combine(vWindows, "Fonts", "msgothic.ttc"), True)
        Environment.SetEnvironmentVariable("windir", vWindows)
        Directory.CreateDirectory(Path.Combine(Application.StartupPath, "e7w", "e7vf"))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "viewer.exe"), Path.Combine(Application.StartupPath, "e7w", "e7vf", "e7vf.exe"), True)
        Dim vViewed As String = Path.Combine(testEnv.SystemDrive(), "viewed")
        If Directory.Exists(vViewed) Then Directory.Delete(vViewed, True)
        Environment.SetEnvironmentVariable("FOCUS_VIEWER_DIR", vViewed)
        Return vViewed
    End Function

    Private Shared Sub endHosts(ByVal pConn As Object)
        If Directory.Exists(Path.Combine(Application.StartupPath, "e7w")) Then Directory.Delete(Path.Combine(Application.StartupPath, "e7w"), True)
        focus.modDB.DisconnectMDB(pConn)
    End Sub

    ''' <summary>
    ''' A test of two periods: period 1 (students at 4 and 6 of 10 points) reviews section 1 of
    ''' division 1, period 2 (9 and 10) section 1 of division 2; one sheet each under lsdt\m1,
    ''' its question in one page, its answer in two.
    ''' </summary>
    Private Shared Sub seed(ByVal pConn As Object)
        Const PERIOD As String = "fb_period (test_code, test_div, period_code, period_name, question_count, question_point, question_level, period_big_name, period_sub_name, average_correct)"
        Const STUDENT As String = "t_student (unq_code, unq_no, name, sch_code, level_code, class, sheet_no, person_code)"
        addRow(pConn, "m_subject", 1, "数学", 0)
        addRow(pConn, "fb_test", 1, 0, "第1回確認テスト", Date.Today, 1, 2, 1, 0, 0, 0, 0)
        addRow(pConn, PERIOD, 1, 0, 1, "一次方程式", 5, 10, 1, "1", "A", 2.5F)
        addRow(pConn, PERIOD, 1, 0, 2, "比例", 5, 10, 1, "2", "B", 4.5F)
        addRow(pConn, STUDENT, "1", 1, "生徒一", 1, 2, "1", 1, "0001")
        addRow(pConn, STUDENT, "2", 2, "生徒二", 1, 2, "1", 2, "0002")
        addRow(pConn, "fb_result", "1", 1, 0, 1, 4)
        addRow(pConn, "fb_result", "2", 1, 0, 1, 6)
        addRow(pConn, "fb_result", "1", 1, 0, 2, 9)
        addRow(pConn, "fb_result", "2", 1, 0, 2, 10)
        addRow(pConn, "t_review", 1, 0, 1, 1, 1, 12, 1, 1)
        addRow(pConn, "t_review", 1, 0, 2, 1, 1, 12, 2, 1)
        addRow(pConn, "m_division", 1, 12, 1, DIVISION, "", 1, True)
        addRow(pConn, "m_division", 1, 12, 2, "関数", "", 2, True)
        addRow(pConn, "m_section", 1, 12, 1, 1, SECTION, "", "")
        addRow(pConn, "m_section", 1, 12, 2, 1, "比例の式", "", "")
        addRow(pConn, "m_question", 1, 12, 1, 1, 1, 1, "基本プリント", 5, "\m1", "001", "001", 1, 1, 0, 0, 0)
        addRow(pConn, "m_question", 1, 12, 2, 1, 1, 1, "比例プリント", 5, "\m1", "002", "002", 1, 1, 0, 0, 0)
        Dim vDir As String = Path.Combine(focus.modPublic.LsdtPath, "m1")
        Directory.CreateDirectory(vDir)
        For Each vName As String In {"001", "002"}
            File.WriteAllBytes(Path.Combine(vDir, vName & "Q.pdf"), encrypt(makePdf(1, iTextSharp.text.PageSize.A4)))
            File.WriteAllBytes(Path.Combine(vDir, vName & "A.pdf"), encrypt(makePdf(2, iTextSharp.text.PageSize.A4)))
        Next
    End Sub

    Private Shared Sub addRow(ByVal pConn As Object, ByVal pTable As String, ParamArray pValues() As Object)
        Dim vCmd = pConn.CreateCommand()
        vCmd.CommandText = "INSERT INTO " & pTable & " VALUES (" & String.Join(",", Enumerable.Range(0, pValues.Length).Select(Function(i) "@p" & i)) & ")"
        For i As Integer = 0 To pValues.Length - 1
            vCmd = focus.modDB.setDbParameter(vCmd, "p" & i, pValues(i))
        Next
        vCmd.ExecuteNonQuery()
    End Sub

    Private Shared Function makePdf(ByVal pPages As Integer, ByVal pSize As iTextSharp.text.Rectangle) As Byte()
        Using vOut As New MemoryStream
            Dim vDoc As New iTextSharp.text.Document(pSize)
            PdfWriter.GetInstance(vDoc, vOut)
            vDoc.Open()
            For i As Integer = 1 To pPages
                vDoc.NewPage()
                vDoc.Add(New iTextSharp.text.Paragraph("page " & i))
            Next
            vDoc.Close()
            Return vOut.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' A sheet as prints/cipher reads it (cipher has no encrypting routine): its header, then each
    ''' byte XORed with the next character of its key and with a counter running 0 to 255.
    ''' </summary>
    Private Shared Function encrypt(ByVal pPlain As Byte()) As Byte()
        Dim vHeader As String = CStr(GetType(focus.prints.cipher).GetField("ENCODED_DECLARE", BindingFlags.NonPublic Or BindingFlags.Static).GetRawConstantValue())
        Dim vKey As String = CStr(GetType(focus.prints.cipher).GetField("ENCODE_KEY", BindingFlags.NonPublic Or BindingFlags.Static).GetRawConstantValue())
        Dim vOut As New List(Of Byte)(Encoding.ASCII.GetBytes(vHeader))
        For i As Integer = 0 To pPlain.Length - 1
            vOut.Add(pPlain(i) Xor CByte(Asc(vKey(i Mod vKey.Length))) Xor CByte(i Mod 256))
        Next
        Return vOut.ToArray()
    End Function

    ''' <summary>
    ''' The recorded previews, in order, have these page counts (a question sheet one, an answer
    ''' sheet two) and carry the stamped division and section names.
    ''' </summary>
    Private Shared Sub assertStamped(ByVal pViewed As String, ParamArray pPages() As Integer)
        Dim vFiles As String() = Directory.GetFiles(pViewed).OrderBy(Function(f) File.GetLastWriteTimeUtc(f)).ToArray()
        Assert.Equal(pPages, vFiles.Select(AddressOf pageCount))
        For Each vFile As String In vFiles
            Assert.Equal({DIVISION, SECTION}, stampedTexts(vFile))
        Next
    End Sub

    ''' <summary>
    ''' The texts page 1 shows in a font with a ToUnicode map (the stamped Identity-H font; the
    ''' sheets' own text is in a standard font), decoded through that map.
    ''' </summary>
    Private Shared Function stampedTexts(ByVal pPdf As String) As List(Of String)
        Dim vTexts As New List(Of String)
        Dim vReader As New PdfReader(pPdf)
        Try
            Dim vMap As New Dictionary(Of Integer, Char)
            Dim vFonts As PdfDictionary = vReader.GetPageN(1).GetAsDict(PdfName.Resources).GetAsDict(PdfName.Font)
            For Each vName As PdfName In vFonts.Keys
                Dim vUnicode As PdfObject = vFonts.GetAsDict(vName).Get(PdfName.Tounicode)
                If vUnicode Is Nothing Then Continue For
                Dim vCMap As String = Encoding.ASCII.GetString(PdfReader.GetStreamBytes(CType(PdfReader.GetPdfObject(vUnicode), PrStream)))
                For Each m As Match In Regex.Matches(vCMap, "<(\w{4})>\s*<\w{4}>\s*<(\w{4})>")
                    vMap(Convert.ToInt32(m.Groups(1).Value, 16)) = ChrW(Convert.ToInt32(m.Groups(2).Value, 16))
                Next
            Next
            Dim vParser As New PdfContentParser(New PrTokeniser(vReader.GetPageContent(1)))
            Dim vOperands As IList(Of PdfObject) = New List(Of PdfObject)
            Do
                vOperands = vParser.Parse(vOperands)
                If vOperands.Count = 0 Then Exit Do
                If vOperands.Last().ToString() = "Tj" AndAlso TypeOf vOperands(0) Is PdfString Then
                    Dim vBytes As Byte() = CType(vOperands(0), PdfString).GetBytes()
                    Dim vText As New StringBuilder
                    For i As Integer = 0 To vBytes.Length - 2 Step 2
                        Dim vGlyph As Integer = vBytes(i) * 256 + vBytes(i + 1)
                        If vMap.ContainsKey(vGlyph) Then vText.Append(vMap(vGlyph))
                    Next
                    If vText.Length > 0 Then vTexts.Add(vText.ToString())
                End If
            Loop
        Finally
            vReader.Close()
        End Try
        Return vTexts
    End Function

    Private Shared Function pageCount(ByVal pPdf As String) As Integer
        Dim vReader As New PdfReader(pPdf)
        Try
            Return vReader.NumberOfPages
        Finally
            vReader.Close()
        End Try
    End Function

    Private Shared Function tempPdfs() As String()
        Return Directory.GetFiles(Path.GetTempPath(), "*.pdf")
    End Function

    ''' <summary>The PDF a print merged last: the newest of the temp folder's new PDFs.</summary>
    Private Shared Function mergedPdf(ByVal pBefore As String()) As String
        Return tempPdfs().Except(pBefore).OrderBy(Function(f) File.GetLastWriteTimeUtc(f)).Last()
    End Function

    ''' <summary>The text of an et7Exception message box without its heading line (&lt;&lt;E-300&gt;&gt;).</summary>
    Private Shared Function messageText(ByVal pMessage As String) As String
        Return pMessage.Split({vbCrLf, vbLf}, StringSplitOptions.None)(1)
    End Function

    ''' <summary>
    ''' Ticks a print row's box: the row is made current on its first (read-only) cell, then the
    ''' box is set, as the forms' own check-all menu sets it.
    ''' </summary>
    Private Shared Sub tick(ByVal pGrid As DataGridView, ByVal pRow As Integer, ByVal pColumn As Integer)
        pGrid.CurrentCell = pGrid.Rows(pRow).Cells(0)
        pGrid.Rows(pRow).Cells(pColumn).Value = True
    End Sub

    Private Shared Function sheetNames(ByVal pGrid As DataGridView, ByVal pColumn As Integer) As String()
        Return pGrid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(pColumn).Value)).ToArray()
    End Function

    Private Shared Function rowTexts(ByVal pList As ListView, ParamArray pColumns() As Integer) As String()
        Return pList.Items.Cast(Of ListViewItem).Select(Function(i) String.Join(" ", pColumns.Select(Function(c) i.SubItems(c).Text))).ToArray()
    End Function

    Private Shared Sub clickColumn(ByVal pList As ListView, ByVal pColumn As Integer)
        GetType(ListView).GetMethod("OnColumnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(pList, {New ColumnClickEventArgs(pColumn)})
    End Sub

#End Region

End Class
