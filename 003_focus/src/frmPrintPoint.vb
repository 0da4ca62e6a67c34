''' <summary>
''' Lists feedback tests that already have results and lets the user preview or print each test's
''' "points of explanation" PDF. On load the test list is filled and the first entry selected. Print
''' and preview are then enabled only when the selected test's PDF file exists on disk. Each list
''' item's Tag holds its fbTestItem, which the existence check and the print path both read.
''' Printing passes that PDF through a cipher object and hands the resulting file to a
''' pdfPrintProcessor.
''' </summary>
Public Class frmPrintPoint
    ''' <summary>
    ''' PDFファイルの有無状態
    ''' </summary>
    Private Enum PDF_EXISTS_STATUS As Integer
        ''' <summary>なにもない</summary>
        Empty
        ''' <summary>一部あり</summary>
        PieceExists
        ''' <summary>すべてあり</summary>
        AllExists
    End Enum

    Private Sub frmFBClassStart_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Whatever FinalizeForm returns becomes e.Cancel, so a True result keeps the form
            ' open.
            e.Cancel = forms.modFormCommon.FinalizeForm(Me, e)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmFBClassStart_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Me.Cursor = Cursors.WaitCursor

            ' Formの初期化
            forms.modFormCommon.InitializeForm(Me, "解説のポイント", conn, True)

            ' Runs after the common initialization, so the list can be filled using conn.
            localInitializeForm()

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub localInitializeForm()
        Try
            ' テストの一覧を読み込む
            refreshTestList()

            ' 先頭のテストを選択状態にする
            If lstTest.Items.Count > 0 Then lstTest.Items(0).Selected = True
            ' Gives the list keyboard focus so the preselected first test is active.
            lstTest.Select()

            ' The automatic first selection may not have updated the buttons yet, so their state
            ' is recomputed here.
            setButtonEnabled()

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            ' Runs from Finally, so the guide text is refreshed even when loading the list fails.
            showGuide()

        End Try
    End Sub

    Private Sub setButtonEnabled()
        Try
            ' The result is cached in vPdfExistsStatus, which only this method writes and reads.
            Me.vPdfExistsStatus = isReadyPDF()
            ' isReadyPDF returns only AllExists or Empty, so "not Empty" gives the same answer as
            ' the AllExists test in lstTest_SelectedIndexChanged.
            Me.btnPrintAll.Enabled = (vPdfExistsStatus <> PDF_EXISTS_STATUS.Empty)
            Me.btnPrintPreview.Enabled = (vPdfExistsStatus <> PDF_EXISTS_STATUS.Empty)

            showGuide()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>選択中のテストに対応する「解説のポイント」が存在するかどうか</summary>
    Private Function isReadyPDF() As PDF_EXISTS_STATUS
        ' If an exception is swallowed below, execution falls off the end and the function returns
        ' the enum default, Empty (value 0).
        Dim existsPDF As Boolean = False
        Dim existsBackCoverPdf As Boolean = False
        Dim oTest As feedbacks.fbTestItem = Nothing

        Try
            If lstTest.SelectedItems.Count > 0 Then
                oTest = lstTest.SelectedItems.Item(0).Tag
                ' The path comes from the LsdtPath root plus the test; only the file's presence is
                ' checked, not whether it can be read or decrypted.
                If IO.File.Exists(feedbacks.fbTestItem.getPointPdfPath(modPublic.LsdtPath, oTest)) Then
                    Return PDF_EXISTS_STATUS.AllExists
                Else
                    Return PDF_EXISTS_STATUS.Empty
                End If
            Else
                Return PDF_EXISTS_STATUS.Empty
            End If

        Catch ex As Exception
        End Try
    End Function

    Private Sub refreshTestList()
        Dim oSubject As subjects.subjectItem = Nothing
        Dim tList As ArrayList
        Dim lstItem As ListViewItem

        Try
            Me.Cursor = Cursors.WaitCursor

            ' Suspends repainting while items are rebuilt; EndUpdate in Finally resumes it even if
            ' loading throws.
            lstTest.BeginUpdate()

            ' いったんクリアする
            lstTest.Items.Clear()

            ' 振り返りテストの一覧を取得する
            tList = feedbacks.fbTestItem.getAllData(conn, feedbacks.fbTestItem.TEST_DIV.Feedback)
            For Each oTest As feedbacks.fbTestItem In tList

                ' Tests with no feedback result rows are skipped, so an empty result set leaves
                ' the list empty and the guide says there is nothing to print.
                If feedbacks.fbResultItem.isExists(conn, oTest.TestCode, feedbacks.fbTestItem.TEST_DIV.Feedback) Then
                    ' The item is created without text, so the first column stays blank, followed
                    ' by the school level, subject and test name subitems.
                    lstItem = New ListViewItem()
                    lstItem.SubItems.Add(students.schoolLevelItem.getSchoolLevelName(oTest.TestHeader.SchLvl.SchCode, oTest.TestHeader.SchLvl.Level))
                    oSubject = subjects.subjectItem.getSubjectData(conn, oTest.TestHeader.SubjectCode, False)
                    ' An unknown subject code still lists the test, shown with "－－" in the subject
                    ' column.
                    If oSubject Is Nothing Then
                        lstItem.SubItems.Add("－－")
                    Else
                        lstItem.SubItems.Add(oSubject.Name)
                    End If
                    lstItem.SubItems.Add(oTest.TestName)
                    ' The Tag is what isReadyPDF and getPrintPdfProcessor read back for the
                    ' selection.
                    lstItem.Tag = oTest
                    lstTest.Items.Add(lstItem)
                End If
            Next

            forms.modFormCommon.resizeListViewHeader(Me.lstTest)

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            Me.Cursor = Cursors.Default
            lstTest.EndUpdate()
            showGuide()
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub lstTest_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTest.SelectedIndexChanged
        Try
            ' Both buttons follow the same rule, so either one works only when the selected test's
            ' PDF exists.
            Me.btnPrintAll.Enabled = (isReadyPDF() = PDF_EXISTS_STATUS.AllExists)
            Me.btnPrintPreview.Enabled = Me.btnPrintAll.Enabled

        Catch ex As et7Exception
            ex.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            showGuide()
        End Try
    End Sub

    Private Sub showGuide()
        Try
            ' Checks run in order: an empty list first, then no selection, then the ready message.
            If lstTest.Items.Count < 1 Then
                Me.lblGuide.Text = "「解説のポイント」を印刷できるテストはありません。"
            ElseIf lstTest.SelectedItems.Count < 1 Then
                Me.lblGuide.Text = "「解説のポイント」を印刷するテストを選んでください。"
            Else
                Me.lblGuide.Text = "「印刷する」「プリントを見る」ボタンで、プリントの表示や印刷を行ってください。"
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves both buttons and chooses print or preview by comparing the sender's Name
    ''' with btnPrintAll's.
    ''' </summary>
    Private Sub btnPrintAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintAll.Click, btnPrintPreview.Click
        Dim printer As focus.prints.pdfPrintProcessor = Nothing

        Try
            printer = getPrintPdfProcessor()

            ' When the file from OpenCipher was not found, the queue is empty and the click does
            ' nothing without a message.
            If printer.Items.Count < 1 Then Exit Sub

            If CType(sender, Control).Name = btnPrintAll.Name Then
                printer.Print(conn, Me.Text, 1)
            Else
                printer.Preview(conn, Me)
            End If

        Catch ex As et7Exception
            ex.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 200, False, "プリントの印刷中にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Sub

    Private Function getPrintPdfProcessor() As focus.prints.pdfPrintProcessor
        Dim tgtTest As feedbacks.fbTestItem = Nothing
        Dim cipherPdf As String = String.Empty
        Dim printer As focus.prints.pdfPrintProcessor = Nothing
        Dim decodeProcessor As focus.prints.cipher = Nothing
        Dim targetPdfPath As String = String.Empty

        Try
            Me.Cursor = Cursors.WaitCursor
            ' The form is disabled while the file is prepared and re-enabled in Finally, even if
            ' an error occurs.
            Me.Enabled = False

            ' Assumes a selected item; the buttons are enabled only when a selection with an
            ' existing PDF is present.
            tgtTest = lstTest.SelectedItems(0).Tag

            ' PDF印刷管理クラスのインスタンス生成。
            printer = New prints.pdfPrintProcessor()
            printer.Items = New ArrayList()

            ' 復号処理クラスのインスタンス生成。
            decodeProcessor = New focus.prints.cipher()
            ' The cipher object writes its output under \focus\tmp on the Windows drive.
            decodeProcessor.DstFolder = modCommon.getWindowsDrive() + "\focus\tmp"

            ' PDFファイルのパスを設定する。
            targetPdfPath = feedbacks.fbTestItem.getPointPdfPath(modPublic.LsdtPath, lstTest.SelectedItems(0).Tag)

            ' ファイルを復号して、作成されたファイルのパスを取得する。
            cipherPdf = decodeProcessor.OpenCipher(targetPdfPath)
            ' Only a path that exists after OpenCipher is queued, so a failed decode leaves Items
            ' empty rather than throwing.
            If IO.File.Exists(cipherPdf) Then
                ' 復号化に成功
                printer.Items.Add(cipherPdf)
            End If

            Return printer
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
    ''' Starts as Empty until setButtonEnabled first runs during load.
    ''' </summary>
    Dim vPdfExistsStatus As PDF_EXISTS_STATUS = PDF_EXISTS_STATUS.Empty

End Class
