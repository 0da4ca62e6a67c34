' This form imports survey feedback data from a zip file that the user picks. The zip is opened
' with the license ID as its password and unpacked into an "unzip" folder under the focus path.
' The unpacked files are sorted by name fragments, and the old test data is deleted. Analysis,
' student and review data are then imported, the registration limits are updated from an optional
' license file, and the folder is cleaned. The chosen path is kept in the user registry: it is
' read on load and written on close. IsModified tells the caller whether anything was changed.
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip
Imports focus.forms
Imports focus.feedbacks
Imports focus.subjects

Public Class frmFeedbackImport

    Private Const REG_IMPORT_FOLDER_PATH As String = "FeedbackFrom"
    Private Const TEST_IMPORT_NAME As String = "t.dat"
    Private Const PERIOD_IMPORT_NAME As String = "q.dat"
    Private Const STUDENT_IMPORT_NAME As String = "s.dat"
    Private Const RESULT_IMPORT_NAME As String = "r.dat"
    Private Const REVIEW_IMPORT_NAME As String = "v.dat"

    Private vIsProcessing As Boolean = False
    ''' <summary>
    ''' Set to True when student data is imported or when the license update reports success. It is
    ''' exposed through IsModified.
    ''' </summary>
    Private vIsModified As Boolean = False

    Public Property IsModified As Boolean
        Get
            Return vIsModified
        End Get
        Set(ByVal value As Boolean)
            vIsModified = value
        End Set
    End Property

    Private Sub frmFeedbackImport_FormClosing(ByVal sender As Object, _
                                              ByVal e As FormClosingEventArgs) _
                                              Handles Me.FormClosing

        Dim oReg As Microsoft.Win32.RegistryKey = Nothing
        Try
            ' The shared finalizer decides first. The import-in-progress prompt only appears if
            ' the finalizer lets the form close.
            e.Cancel = forms.modFormCommon.FinalizeForm(Me, e)

            If Not e.Cancel = True Then
                If vIsProcessing = True Then
                    ' Any answer other than Yes keeps the form open.
                    e.Cancel = Not (oMsg.showMessage(et7Exception.ERROR_DIV.Warning, 168, False, _
                        "インポートの処理中です。インポートを中断して画面を閉じますか？", MessageBoxIcon.Exclamation, MessageBoxButtons.YesNo, Nothing) = System.Windows.Forms.DialogResult.Yes)
                End If
            End If

            ' The path is saved only when closing goes ahead and the box is not empty. Errors here
            ' are swallowed, so a registry failure never stops the form from closing.
            Dim exportFilePath As String = Me.txtImportPath.Text.Trim
            If Not e.Cancel = True Then
                If Not exportFilePath = String.Empty Then
                    oReg = modCommon.getUserRegistory("General\FeedbackFrom")
                    oReg.SetValue("importPath", _
                                       exportFilePath, Microsoft.Win32.RegistryValueKind.String)
                End If
            End If
        Catch ex As Exception

        Finally
            ' The key is closed in Finally, so it is released even when SetValue throws.
            If oReg IsNot Nothing Then oReg.Close()
        End Try

    End Sub

    Private Sub frmFeedbackImport_Load(ByVal sender As System.Object, _
                                       ByVal e As System.EventArgs) _
                                       Handles MyBase.Load


        Try
            Me.Cursor = Cursors.WaitCursor

            forms.modFormCommon.InitializeForm(Me, "学力調査データのインポート", modPublic.conn, True)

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
        Dim oReg As Microsoft.Win32.RegistryKey = Nothing
        Try
            oReg = modCommon.getUserRegistory("General\FeedbackFrom")
            ' The default of String.Empty leaves the box blank on first use, before any path has
            ' been saved.
            Me.txtImportPath.Text = oReg.GetValue("importPath", String.Empty).ToString()
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            If oReg IsNot Nothing Then oReg.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Locks the header panel while an import runs. Any error is ignored, so toggling the panel can
    ''' never abort the import or its cleanup.
    ''' </summary>
    Private Sub setControlEnabled(ByVal pIsEnabled As Boolean)
        Try
            Me.pnlHead.Enabled = pIsEnabled
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) _
                                Handles btnImport.Click

        Dim aryAddAgreementIds As ArrayList = Nothing
        Dim importFilePath As String = String.Empty
        Dim studentFilePath As String = String.Empty
        Dim reviewFilePath As String = String.Empty
        Dim licenseFilePath As String = String.Empty

        Try
            ' A False result means the entry was empty or the user declined. In that case the
            ' method returns without logging anything.
            If checkInput() <> True Then Return
        Catch ex As et7Exception
            ex.showMessage()
            Return
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
            Return
        End Try

        'インポート処理の実行
        Try
            Me.Cursor = Cursors.WaitCursor
            setControlEnabled(False)

            Me.txtLog.Clear()
            showLog(Me.txtLog, "インポートを開始します。")

            '初期化
            unzipData(txtImportPath.Text)

            ' Each extracted file is matched against the branches in order. A name containing two
            ' fragments falls into the first branch, and a later match of the same kind replaces
            ' an earlier one.
            For Each unzipFile As String In Directory.GetFiles(getfocusPath() + "\unzip", "*.*", SearchOption.AllDirectories)

                If unzipFile.IndexOf("小問") >= 0 Then
                    importFilePath = unzipFile
                ElseIf unzipFile.IndexOf("成績") >= 0 Then
                    studentFilePath = unzipFile
                ElseIf unzipFile.IndexOf("復習") >= 0 Then
                    reviewFilePath = unzipFile
                ElseIf unzipFile.IndexOf("KTcfg.dat") >= 0 Then
                    licenseFilePath = unzipFile
                ElseIf (Path.GetDirectoryName(unzipFile).IndexOf("fkpo") > 0) AndAlso (Path.GetExtension(unzipFile) = ".pdf") Then

                    If Not Directory.Exists(LsdtPath + "\fkpo") Then
                        Directory.CreateDirectory(LsdtPath + "\fkpo")
                    End If

                    File.Copy(unzipFile, LsdtPath + "\fkpo\" + Path.GetFileName(unzipFile), True)
                End If
            Next

            ' The license file is not required here. Only the analysis, student and review files
            ' must all be present.
            If importFilePath = String.Empty OrElse studentFilePath = String.Empty OrElse reviewFilePath = String.Empty Then
                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 178, False, "インポート用のファイルが見つかりませんでした。", _
                                       MessageBoxIcon.Warning, MessageBoxButtons.OK, Nothing)
            End If

            '過去のテストデータをすべてクリアする
            showStatusMessage("過去のテストデータをクリアしています・・・", tsl, True)
            ' Opens the default database only when no connection exists yet, because the delete
            ' and import calls below all share conn.
            If conn Is Nothing Then
                conn = ConnectToMDB(conn, getDefaultMdbPath())
            End If
            ' Old data is removed before any new file is read. If a later step throws, the tables
            ' stay emptied.
            fbTestItem.deleteAllData(conn)
            showLog(Me.txtLog, "過去のテストデータをクリアしました。")

            '分析データのインポート
            aryAddAgreementIds = fbTestItem.ImportAnalyzedDataWithoutExcel(conn, importFilePath, tsl, txtLog)
            '受講者データのインポート
            If aryAddAgreementIds.Count > 0 Then
                ' Student data is imported only when the analysis import returned at least one
                ' agreement ID. It is read from the whole unzip folder rather than from
                ' studentFilePath.
                fbTestItem.ImportStudentDataWithoutExcel(conn, getfocusPath() + "\unzip", aryAddAgreementIds, tsl, txtLog)
                '復習データのインポート
                If File.Exists(reviewFilePath) Then
                    intReviewItem.importFromFeedback(conn, _
                                                     reviewFilePath, _
                                                     fbTestItem.TEST_DIV.Feedback, _
                                                     tsl, _
                                                     txtLog)
                End If

                vIsModified = True
            End If


            '登録制限の更新
            If oSys.updateByFile(licenseFilePath) = True Then
                ' licenseFilePath can still be empty at this point, since the loop may not have
                ' found KTcfg.dat.
                vIsModified = True
            End If


            ' Cleanup runs only on success. After a failure, the extracted files stay until the
            ' next unzipData clears them.
            cleanupUnzipData()

            showStatusMessage("インポート処理がすべて完了しました。", tsl, True)
            showLog(Me.txtLog, "インポート処理がすべて完了しました。")
            oMsg.showMessage(et7Exception.ERROR_DIV.Information, _
                             15, False, "インポート処理がすべて完了しました。", MessageBoxIcon.Information, MessageBoxButtons.OK, Nothing)

        Catch ex As et7Exception
            Try
                ' The log write is wrapped in its own Try, so a failure while logging cannot hide
                ' the error dialog.
                showLog(Me.txtLog, "インポート処理中にエラーが発生しました。" + ex.et7Message)
            Catch
            End Try
            ex.showMessage()
            Return
        Catch ex As Exception
            Try
                showLog(Me.txtLog, "インポート処理中にエラーが発生しました。" + ex.Message)
            Catch
            End Try

            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
            Return
        Finally
            ' Runs on success, failure and early Return alike, so the panel and cursor are always
            ' restored.
            setControlEnabled(True)
            Me.Cursor = Cursors.Default
        End Try

    End Sub


    Private Function checkInput() As Boolean

        Try
            ' When the entry check fails, the method returns False without throwing, so
            ' btnImport_Click shows no extra message.
            If Not isNullEntry(Me.txtImportPath, "学力調査ファイル名") Then
                Me.txtImportPath.Focus()
                Return False
            Else
                If Not File.Exists(Me.txtImportPath.Text) Then
                    Me.txtImportPath.Focus()
                    Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 169, False, "学力調査ファイルが存在しません。", MessageBoxIcon.Warning, MessageBoxButtons.OK, Nothing)
                End If
            End If


            ' The ID must exist because unzipData uses it as the zip password.
            If Not oSys.UserInfo.Contains("ID") Then
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 174, False, "ライセンスIDを認識することができません。", MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
            End If

            ' The confirmation comes last, so the user is asked only after every check has passed.
            If ((oMsg.showMessage(et7Exception.ERROR_DIV.Question, 64, False, "インポートを行いますか？", MessageBoxIcon.Question, MessageBoxButtons.YesNo, Nothing)) <> System.Windows.Forms.DialogResult.Yes) Then Return False

            Return True

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Private Sub setButtonEnabled(ByVal pIsEnabled As Boolean)

        Try
            Me.txtImportPath.Enabled = pIsEnabled
            Me.btnRefImportPath.Enabled = pIsEnabled
            Me.btnClose.Enabled = pIsEnabled
            Me.btnImport.Enabled = pIsEnabled
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnClose.Click

        Try
            Me.Close()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnRefImportPath_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles btnRefImportPath.Click

        Try
            ' Only an OK result replaces the path. Cancelling keeps the current text.
            If dlgZip.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                txtImportPath.Text = dlgZip.FileName
            End If
        Catch ex As et7Exception
            ex.showMessage()
        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 52, False, "エラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try

    End Sub
    Private Sub unzipData(ByVal pPath As String)

        Dim oFastZip As FastZip = Nothing

        Try
            ' Makes sure the target folder exists before cleanupUnzipData enumerates it.
            If Not Directory.Exists(getfocusPath() + "\unzip") Then
                Directory.CreateDirectory(getfocusPath() + "\unzip")
            End If

            '初期化
            '過去のデータが残っていれば不具合が生じる為
            cleanupUnzipData()

            ' Files left from an earlier run have already been cleared. Otherwise the
            ' classification loop in btnImport_Click could pick up stale files.
            oFastZip = New FastZip

            '展開
            oFastZip.RestoreAttributesOnExtract = True
            oFastZip.RestoreDateTimeOnExtract = True
            oFastZip.CreateEmptyDirectories = True

            'パスの設定
            oFastZip.Password = oSys.UserInfo.Item("ID").ToString()

            ' Extraction overwrites existing files without asking and uses empty file and
            ' directory filters, so every entry is unpacked.
            oFastZip.ExtractZip(pPath, getfocusPath() + "\unzip", FastZip.Overwrite.Always, Nothing, "", "", True)

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            ' The check compares the exact exception message text. A wrong password, meaning a zip
            ' made for another license ID, becomes a warning; every other error is rethrown
            ' unchanged.
            If ex.Message = "Invalid password" Then
                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 177, False, "このインポートデータは、この教室用のものではありません。", MessageBoxIcon.Warning, MessageBoxButtons.OK, Nothing)
            Else
                Throw ex
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Files are deleted before directories. Each delete is wrapped on its own, so a locked file is
    ''' skipped and the rest are still removed.
    ''' </summary>
    Private Sub cleanupUnzipData()

        Try

            For Each unzipFile As String In Directory.GetFiles(getfocusPath() + "\unzip", "*.*", SearchOption.AllDirectories)
                Try
                    File.Delete(unzipFile)
                Catch ex As Exception

                End Try
            Next

            ' Only top-level folders are listed, and DeleteAllContents removes everything beneath
            ' each one.
            For Each unzipDir As String In Directory.GetDirectories(getfocusPath() + "\unzip")
                Try
                    My.Computer.FileSystem.DeleteDirectory(unzipDir, _
                                                           Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                Catch ex As Exception

                End Try
            Next

        Catch ex As Exception

        End Try


    End Sub

End Class
