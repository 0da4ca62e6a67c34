' Shows the system settings dialog and saves the program chosen for PDF preview and for PDF
' printing to the default MDB database through clsConfig. Load runs InitializeForm and then
' localInitializeForm, which fills the version, license and limit-date labels, picks the
' connection and loads both combo selections. Each combo change refreshes its label through
' refreshPrintLabel. Commit asks for confirmation, saves both selections and raises
' RequireRefresh, while closing is delegated to FinalizeForm.
Imports focus.forms.modFormCommon
Imports focus.config

Public Class frmConfig
    Inherits System.Windows.Forms.Form


    Private Const LIMIT_DATE_TITLE_NORMAL As String = "アップデート期限"
    Private Const LIMIT_DATE_TITLE_TRIAL As String = "使用期限"

    ''' <summary>
    ''' Connection used to read and write the print settings: either the shared conn itself or one
    ''' opened by ConnectToMDB.
    ''' </summary>
    Private vConn As OleDb.OleDbConnection = Nothing
    ''' <summary>
    ''' Becomes True only after a save finishes without an exception, and is exposed through
    ''' RequireRefresh.
    ''' </summary>
    Private vRequireRefresh As Boolean = False

    Public ReadOnly Property RequireRefresh() As Boolean
        Get
            Return vRequireRefresh
        End Get
    End Property

    Private Sub frmConfigMisc_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try
            ' FinalizeForm's result decides whether closing is cancelled; if it throws, the
            ' exception is swallowed and e.Cancel keeps its prior value.
            e.Cancel = FinalizeForm(Me, e)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmConfigMisc_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Try

            Me.Cursor = Cursors.WaitCursor

            ' Common initialization runs before the form-specific fill, and the Finally block
            ' restores the cursor even when an exception is rethrown.
            InitializeForm(Me, "システム設定", conn, False)
            localInitializeForm()

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex

        Finally
            Me.Cursor = Cursors.Default

        End Try

    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click

        Try

            Me.Close()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub localInitializeForm()

        Dim oData As Object = Nothing
        Dim iRet As Integer = 0

        Try

            lblVersion.Text = System.Windows.Forms.Application.ProductVersion.ToString() + oSys.getSymbol()

            ' A free trial shows fixed text instead of a license ID.
            If oSys.getTrialDiv() = contructs.Contruct.TRIAL_DIV.FreeTrial Then
                lblLicenseID.Text = "無料トライアル"
            Else
                lblLicenseID.Text = oSys.getUserLicenseID()
            End If

            ' A free trial also hides both limit-date labels; every other trial division shows the
            ' limited date.
            If oSys.getTrialDiv() = contructs.Contruct.TRIAL_DIV.FreeTrial Then
                lblLimitDateTitle.Visible = False
                lblLimitDate.Visible = False
            Else
                lblLimitDate.Text = oSys.getLimitedDate()
            End If

            ' When the shared conn already points at the default MDB it is reused, so no second
            ' connection is opened.
            If conn.DataSource = getDefaultMdbPath() Then
                vConn = conn
            Else
                vConn = ConnectToMDB(vConn, getDefaultMdbPath())
            End If

            ' The stored program division is used directly as the combo index, so the item order
            ' must match PRINT_PROGRAM_DIV. Changing SelectedIndex raises SelectedIndexChanged,
            ' which fills the labels on load.
            cmbPreviewProgram.SelectedIndex = clsConfig.getPrintProgramDiv(vConn, clsConfig.PDF_OUTPUT_MODE.Preview)
            cmbPrintProgram.SelectedIndex = clsConfig.getPrintProgramDiv(vConn, clsConfig.PDF_OUTPUT_MODE.Print)

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub refreshPrintLabel(ByVal pMode As clsConfig.PDF_OUTPUT_MODE, ByVal pCmb As ComboBox, ByVal pLabel As Label)

        Try

            ' Only index 0 shows a program name, the one getUsingProgram reports for this mode;
            ' for example, Reader gives "Adobe Reader". Any other index clears the label.
            If pCmb.SelectedIndex = 0 Then

                Select Case getUsingProgram(pMode, Nothing)
                    Case USING_PROGRAMS.Standard
                        pLabel.Text = "Adobe Acrobat"
                    Case USING_PROGRAMS.Reader
                        pLabel.Text = "Adobe Reader"
                    Case USING_PROGRAMS.Foxit
                        pLabel.Text = "Foxit Reader"

                    Case Else
                        pLabel.Text = String.Empty

                End Select

            Else
                pLabel.Text = String.Empty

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

    Private Sub btnCommit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCommit.Click

        Dim oData As Object = Nothing

        Try

            checkInput()

            ' Any answer other than Yes leaves the settings and RequireRefresh unchanged.
            If oMsg.showMessage(et7Exception.ERROR_DIV.Question, 11, False, "保存しますか？", MessageBoxIcon.Question, MessageBoxButtons.YesNo, Nothing) <> Windows.Forms.DialogResult.Yes Then
                Exit Sub
            End If

            ' Casts the indexes back to PRINT_PROGRAM_DIV, mirroring how they are loaded.
            clsConfig.setPrintProgramDiv(vConn, CType(cmbPreviewProgram.SelectedIndex, clsConfig.PRINT_PROGRAM_DIV), CType(cmbPrintProgram.SelectedIndex, clsConfig.PRINT_PROGRAM_DIV))
            vRequireRefresh = True
            oMsg.showMessage(et7Exception.ERROR_DIV.Information, 6, False, "保存が完了しました。", MessageBoxIcon.Information, MessageBoxButtons.OK, Nothing)

        Catch ex As et7Exception
            ' An et7Exception shows its own message, while any other exception shows a generic
            ' save error.
            ex.showMessage()

        Catch ex As Exception
            oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 199, False, "環境設定の保存中にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)

        End Try


    End Sub

    Private Sub cmbPreviewProgram_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPreviewProgram.SelectedIndexChanged

        Try

            ' Passes the preview mode and label; the print combo handler does the same with its
            ' own mode and label.
            refreshPrintLabel(clsConfig.PDF_OUTPUT_MODE.Preview, cmbPreviewProgram, Me.lblAutoPreview)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub cmbPrintProgram_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPrintProgram.SelectedIndexChanged

        Try

            refreshPrintLabel(clsConfig.PDF_OUTPUT_MODE.Print, cmbPrintProgram, Me.lblAutoPrint)

        Catch ex As Exception

        End Try

    End Sub
End Class
