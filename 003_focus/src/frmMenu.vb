' Main menu form. On load it marks the session so that closing asks for confirmation, then runs
' the shared form setup and a local setup that fills the expiry label, school name and background
' image. Most buttons hide the menu, open a modal screen inside a Using block, and show the menu
' again in Finally. The shared modPublic.SystemContinueStatus value links the menu to closing:
' btnPersonal switches it to ResumeBase, which skips the confirmation prompt. Student and teacher
' imports write any warning text to a timestamped desktop log and open it.
Imports focus.config
Imports focus.forms

Public Class frmMenu

    ''' <summary>
    ''' A close with CloseReason.None is always cancelled, so the menu survives it. Any other close
    ''' may be stopped by the prompt; otherwise it runs modFormCommon.FinalizeForm. Exceptions
    ''' raised while closing are swallowed.
    ''' </summary>
    Private Sub frmMenu_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.None Then
                '---------------------------------------
                '制御文より呼ばれた場合はここで終了する。
                '---------------------------------------
                e.Cancel = True
                ' Sub-screens hide the menu, so a cancelled close has to make it visible again or
                ' the application would keep running with no window.
                If Me.Visible = False Then Me.Visible = True
                Exit Sub
            Else
                '------------------------
                '閉じるボタンや×ボタンより、アプリケーションの終了が命ぜられた場合は、
                '必要に応じて終了確認をおこなった上で、アプリケーションを終了する。
                '------------------------
                If modPublic.SystemContinueStatus = modConst.SYSTEM_CONTINUE_STATUS.QuitWithConfirm Then
                    ' The prompt appears only while the status is QuitWithConfirm. Other statuses,
                    ' such as the ResumeBase set by btnPersonal, go straight to FinalizeForm.
                    If oMsg.showMessage(et7Exception.ERROR_DIV.Question, _
                                        1, _
                                        False, _
                                        "システムを終了しますか？", _
                                        MessageBoxIcon.Question, _
                                        MessageBoxButtons.YesNo, _
                                        Nothing) = DialogResult.No Then
                        ' Answering No cancels the close and returns before FinalizeForm, so no
                        ' cleanup runs.
                        e.Cancel = True
                        Exit Sub
                    End If
                End If
                '-----------
                'フォームの終了処理をおこない、アプリケーションを閉じる。
                '-----------
                Call modFormCommon.FinalizeForm(Me, e)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The status is set before initialization, so a user close at any later point asks for
    ''' confirmation. Finally runs even when initialization throws: the form is shown, the cursor
    ''' reset and the wait form hidden before the exception is rethrown.
    ''' </summary>
    Private Sub frmMenu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Me.Cursor = Cursors.WaitCursor
            '実行制御値に、継続実行を設定
            modPublic.SystemContinueStatus = modConst.SYSTEM_CONTINUE_STATUS.QuitWithConfirm

            ' The shared initialization runs first, then localInitializeForm fills the
            ' menu-specific labels and image using the same conn.
            Call modFormCommon.InitializeForm(Me, String.Empty, conn, False)
            Call localInitializeForm()
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            Me.ResumeLayout()
            Me.Visible = True
            Me.Cursor = Cursors.Default
            ' fWait may be Nothing at this point, so the visibility check is guarded.
            If fWait IsNot Nothing Then
                If fWait.Visible = True Then
                    fWait.Hide()
                End If
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Recomputes the expiry label, school name and background. It is called on load, after the
    ''' configuration dialog, and after a feedback import that reports changes. Every exception is
    ''' swallowed, so a failing step leaves the settings made by earlier steps in place.
    ''' </summary>
    Private Sub localInitializeForm()
        Dim lblText As String = String.Empty
        Dim LimitDate As DateTime = DateTime.MinValue
        Try
            ' A free trial hides the expiry label entirely. Otherwise the label shows the
            ' TimeLimit entry from SecurityInfo, but only if it parses as a date.
            If oSys.getTrialDiv() = contructs.Contruct.TRIAL_DIV.FreeTrial Then
                Me.lblLimitDate.Visible = False
            Else
                If oSys.SecurityInfo.Contains("TimeLimit") Then
                    If IsDate(oSys.SecurityInfo("TimeLimit").ToString) Then
                        ' .Date drops the time part, so the 10-day comparison below works on whole
                        ' days.
                        LimitDate = CDate(oSys.SecurityInfo("TimeLimit").ToString).Date
                        Me.lblLimitDate.Text = "有効期限日：" & LimitDate.ToString("yyyy/MM/dd")
                        ' If the limit is day D, the warning style starts on day D-10. Because the
                        ' test is >=, it stays on after D has passed.
                        If DateAndTime.Now.Date >= LimitDate.AddDays(-10) Then
                            '期限切れの10日前より、赤文字でを警告表示する
                            Me.lblLimitDate.Font = New Font(Me.lblLimitDate.Font, FontStyle.Bold)
                            Me.lblLimitDate.ForeColor = Color.Red
                        End If
                    Else
                        ' A TimeLimit entry that is not a valid date blanks the label, but the
                        ' label stays visible.
                        Me.lblLimitDate.Text = String.Empty
                    End If
                Else
                    Me.lblLimitDate.Text = String.Empty
                End If
            End If

            ' Lets pending paint messages run before the school name and background lookups use
            ' the connection.
            Call Application.DoEvents()

            Me.lblSchoolName.Text = clsConfig.getLoginSchoolName(conn) '学校名の設定
            lblText = clsConfig.getLoginBackGround(conn)    '背景イメージの設定
            ' lblText holds the background image path here. A missing file keeps the current
            ' background instead of clearing it.
            If System.IO.File.Exists(lblText) Then
                '存在した場合のみ
                Dim oldImage As System.Drawing.Image = Me.BackgroundImage
                Me.BackgroundImage = System.Drawing.Image.FromFile(lblText)
                If oldImage IsNot Nothing Then oldImage.Dispose()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Like the other handlers, an et7Exception shows its own message, any other exception shows
    ''' the generic critical message with code 52, and Finally makes the menu visible.
    ''' </summary>
    Private Sub btnFeedback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFeedback.Click

        Try


        Catch ex As et7Exception
            ex.showMessage()
        Catch ex As Exception
            Call oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            Me.Visible = True
        End Try

    End Sub

    Private Sub btnSelectPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectPrint.Click

        Try

        Catch ex As et7Exception
            ex.showMessage()
        Catch ex As Exception
            Call oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            Me.Visible = True
        End Try


    End Sub

    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click

        Try

        Catch ex As et7Exception
            ex.showMessage()
        Catch ex As Exception
            Call oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            Me.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' Launches e7w\e7w.exe from the startup folder, passing the configured print program type as
    ''' its integer value in text form. It then preloads the Acrobat object and sets the status so
    ''' that a later close skips confirmation.
    ''' </summary>
    Private Sub btnPersonal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPersonal.Click

        Try

            '個人一覧を開く
            Dim PrintProgramType As clsConfig.PRINT_PROGRAM_DIV = clsConfig.PRINT_PROGRAM_DIV.Auto
            PrintProgramType = clsConfig.getPrintProgramDiv(conn, clsConfig.PDF_OUTPUT_MODE.Print)
            Call StartProcess(Application.StartupPath & "\e7w\e7w.exe", CInt(PrintProgramType).ToString, True, False)
            '個人勉強をおこなう場合、成績はおそらく印刷しているはず
            '//【ACROBAT】
            '印刷するタイミングでAcrobatのオブジェクトをキャッシュする
            Try
                Me.Cursor = Cursors.WaitCursor
                ' The Acrobat object is cached if either preview or print mode uses the Standard
                ' program.
                If modCommon.getUsingProgram(clsConfig.PDF_OUTPUT_MODE.Preview, conn) = modConst.USING_PROGRAMS.Standard OrElse _
                   modCommon.getUsingProgram(clsConfig.PDF_OUTPUT_MODE.Print, conn) = modConst.USING_PROGRAMS.Standard Then
                    ' The current shared object is passed in and the result stored back, so later
                    ' print and preview code reuses AcrobatStandardObject.
                    AcrobatStandardObject = getAcrobatWorker(AcrobatStandardObject, "AcroExch.App", False)
                    '//-------------------------------------------------
                End If
            Catch ex As Exception
            Finally
                Me.Cursor = Cursors.Default
            End Try

            '制御変数の入れ書き
            modPublic.SystemContinueStatus = modConst.SYSTEM_CONTINUE_STATUS.ResumeBase

        Catch ex As et7Exception
            ex.showMessage()
        Catch ex As Exception
            Call oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            Me.Visible = True
        End Try

    End Sub

    Private Sub lblConfig_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblConfig.LinkClicked
        Try
            ' The Using block disposes the dialog after ShowDialog returns. localInitializeForm
            ' runs again because the configuration screen may have changed the school name,
            ' background or limit.
            Using frm As frmConfig = New frmConfig
                '画面を非表示状態にする
                Call Me.Hide()
                Call frm.ShowDialog()
                Call localInitializeForm()
            End Using
        Catch ex As et7Exception
            ex.showMessage()
        Catch ex As Exception
            Call oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            Me.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Opens print history in NotTest mode; no test code is set.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '履歴表示画面を表示する
        Try
            Using frm As frmPrintHistory = New frmPrintHistory
                Call Me.Hide()
                frm.DisplayMode = frmPrintHistory.DISPLAY_MODE.NotTest
                Call frm.ShowDialog()
            End Using
        Catch ex As et7Exception
            ex.showMessage()
        Catch ex As Exception
            Call oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            Me.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Opens print history in Feedback mode, filtered by the number in NumericUpDown1.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '履歴表示画面を表示する
        Try
            Using frm As frmPrintHistory = New frmPrintHistory
                Call Me.Hide()
                frm.DisplayMode = frmPrintHistory.DISPLAY_MODE.Feedback
                ' CType from the Decimal Value to Integer rounds half to even, so 2.5 becomes 2
                ' and 3.5 becomes 4.
                frm.TestCode = CType(Me.NumericUpDown1.Value, Integer)
                Call frm.ShowDialog()
            End Using
        Catch ex As et7Exception
            ex.showMessage()
        Catch ex As Exception
            Call oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            Me.Visible = True
        End Try

    End Sub

    Private Sub lblImport_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblImport.LinkClicked
        Try

            ' The visibility check keeps a second click from reopening a menu that is already
            ' shown. The menu appears at the current cursor position.
            If Me.mnuImport.Visible = False Then
                Me.mnuImport.Show(System.Windows.Forms.Control.MousePosition)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' One handler serves both menu items and tells them apart by the control name. Any sender not
    ''' named mnuImportStudent is treated as a teacher import. Cancelling the file dialog does
    ''' nothing.
    ''' </summary>
    Private Sub mnuImportMaterial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImportStudent.Click, mnuImportTeacher.Click

        Dim ImportDetail As String = String.Empty
        Try
            If Me.dlgImport.ShowDialog = Windows.Forms.DialogResult.OK Then
                If CType(sender, ToolStripMenuItem).Name = "mnuImportStudent" Then
                    '生徒データ取り込みの場合
                    ImportDetail = students.studentCtrl.importData(conn, dlgImport.FileName)
                Else
                    '教師データ取り込みの場合
                    ImportDetail = students.teacherItem.importData(conn, dlgImport.FileName)
                End If
                ' An empty result means success. Any returned text is treated as warnings, written
                ' to a log that is opened for the user, and followed by a warning message.
                If ImportDetail = String.Empty Then
                    Call oMsg.showMessage(et7Exception.ERROR_DIV.Information, _
                                            15, False, "インポートが完了しました。", _
                                           MessageBoxIcon.Information, MessageBoxButtons.OK, Nothing)
                Else
                    '警告があった場合
                    Call outputImportLog(ImportDetail)
                    Call oMsg.showMessage(et7Exception.ERROR_DIV.Warning, _
                                            167, False, "インポート中にエラーが発生しました。" & Chr(13) & Chr(10) & "ログファイルを表示しますのでご確認ください。", _
                                             MessageBoxIcon.Exclamation, MessageBoxButtons.OK, Nothing)
                End If

            End If
        Catch ex As et7Exception
            ex.showMessage()
        Catch ex As Exception
            Call oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the import warnings in Shift_JIS to a desktop file named with the time to the second,
    ''' then opens it. A second import within the same second overwrites that file, because append
    ''' is False.
    ''' </summary>
    Private Sub outputImportLog(ByVal pLog As String)
        Dim sw As System.IO.StreamWriter = Nothing
        Dim logFile As String = String.Empty
        Try
            logFile = Environment.GetFolderPath(System.Environment.SpecialFolder.DesktopDirectory) & "\インポート-" & Now.ToString("yyyy-MM-dd-HH-mm-ss") & ".log"
            sw = New System.IO.StreamWriter(logFile, False, System.Text.Encoding.GetEncoding("Shift_JIS"))
            sw.Write(pLog)
            sw.Flush()
            sw.Close()
            sw.Dispose()
            ' Setting sw to Nothing after a normal close means the Finally cleanup runs only when
            ' writing failed partway. Errors in that cleanup are ignored.
            sw = Nothing
            '----------------------------
            'ログを開く
            '----------------------------
            Call StartProcess(logFile, String.Empty, False, False)

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            If sw IsNot Nothing Then
                Try
                    sw.Flush()
                    sw.Close()
                    sw.Dispose()
                    sw = Nothing
                Catch exIn As Exception
                End Try
            End If
        End Try

    End Sub


    ''' <summary>
    ''' After the import screen closes, the menu is refreshed only when frm.IsModified reports a
    ''' change.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Try
            Using frm As frmFeedbackImport = New frmFeedbackImport
                Call Me.Hide()
                Call frm.ShowDialog()
                If frm.IsModified = True Then
                    '初期化処理
                    Call localInitializeForm()
                End If
            End Using
        Catch ex As et7Exception
            ex.showMessage()
        Catch ex As Exception
            Call oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            Me.Visible = True
        End Try

    End Sub


    ''' <summary>
    ''' Opens the class feedback start screen modally while the menu is hidden.
    ''' </summary>
    Private Sub btnFeedbackClass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFeedbackClass.Click
        Try
            Using frm As frmFBAllStart = New frmFBAllStart
                Call Me.Hide()
                Call frm.ShowDialog()
            End Using
        Catch ex As et7Exception
            ex.showMessage()
        Catch ex As Exception
            Call oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            Me.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' Opens the individual feedback start screen modally while the menu is hidden.
    ''' </summary>
    Private Sub btnFeedbackPerson_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFeedbackPerson.Click
        Try
            Using frm As frmFBPersonStart = New frmFBPersonStart
                Call Me.Hide()
                Call frm.ShowDialog()
            End Using
        Catch ex As et7Exception
            ex.showMessage()
        Catch ex As Exception
            Call oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            Me.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' Every key press is passed to modFormCommon.refreshAcrobat. The existing comment ties Ctrl+F5
    ''' to refreshing Acrobat.
    ''' </summary>
    Private Sub frmMenu_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        'Ctrl+F5：Acrobatのリフレッシュ
        Call modFormCommon.refreshAcrobat(e)
    End Sub

    ''' <summary>
    ''' Opens the point printing screen modally while the menu is hidden. The menu becomes visible
    ''' again in Finally.
    ''' </summary>
    Private Sub btnPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPoint.Click
        Try
            Using frm As frmPrintPoint = New frmPrintPoint
                Call Me.Hide()
                Call frm.ShowDialog()
            End Using
        Catch ex As et7Exception
            ex.showMessage()
        Catch ex As Exception
            Call oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            Me.Visible = True
        End Try

    End Sub

End Class
