<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfig
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfig))
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog
        Me.pnlButton = New System.Windows.Forms.Panel
        Me.btnCommit = New lsImageButton.lsImageButton
        Me.btnQuit = New lsImageButton.lsImageButton
        Me.tip = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbPrintProgram = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.lblAutoPrint = New System.Windows.Forms.Label
        Me.cmbPreviewProgram = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblAutoPreview = New System.Windows.Forms.Label
        Me.pnlHead = New System.Windows.Forms.Panel
        Me.lblProductKey = New System.Windows.Forms.Label
        Me.lblLimitDate = New System.Windows.Forms.Label
        Me.lblLimitDateTitle = New System.Windows.Forms.Label
        Me.lblLicenseID = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblVersion = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.pnlButton.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.pnlHead.SuspendLayout()
        Me.SuspendLayout()
        '
        'dlgOpen
        '
        Me.dlgOpen.Filter = "MS-Access データベース(*.mdb)|*.mdb|すべてのファイル(*.*)|*.*"
        Me.dlgOpen.Title = "データベースの選択"
        '
        'pnlButton
        '
        Me.pnlButton.BackColor = System.Drawing.Color.MidnightBlue
        Me.pnlButton.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlButton.Controls.Add(Me.btnCommit)
        Me.pnlButton.Controls.Add(Me.btnQuit)
        Me.pnlButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButton.Location = New System.Drawing.Point(0, 166)
        Me.pnlButton.Name = "pnlButton"
        Me.pnlButton.Size = New System.Drawing.Size(592, 57)
        Me.pnlButton.TabIndex = 2
        '
        'btnCommit
        '
        Me.btnCommit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCommit.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnCommit.FlatAppearance.BorderSize = 0
        Me.btnCommit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCommit.Image = CType(resources.GetObject("btnCommit.Image"), System.Drawing.Image)
        Me.btnCommit.Location = New System.Drawing.Point(390, 0)
        Me.btnCommit.lsLeavedImage = CType(resources.GetObject("btnCommit.lsLeavedImage"), System.Drawing.Image)
        Me.btnCommit.lsMouseOverImage = CType(resources.GetObject("btnCommit.lsMouseOverImage"), System.Drawing.Image)
        Me.btnCommit.Margin = New System.Windows.Forms.Padding(0)
        Me.btnCommit.Name = "btnCommit"
        Me.btnCommit.Size = New System.Drawing.Size(99, 53)
        Me.btnCommit.TabIndex = 0
        Me.tip.SetToolTip(Me.btnCommit, "この設定を保存します。")
        Me.btnCommit.UseVisualStyleBackColor = True
        '
        'btnQuit
        '
        Me.btnQuit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnQuit.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnQuit.FlatAppearance.BorderSize = 0
        Me.btnQuit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnQuit.Image = CType(resources.GetObject("btnQuit.Image"), System.Drawing.Image)
        Me.btnQuit.Location = New System.Drawing.Point(489, 0)
        Me.btnQuit.lsLeavedImage = CType(resources.GetObject("btnQuit.lsLeavedImage"), System.Drawing.Image)
        Me.btnQuit.lsMouseOverImage = CType(resources.GetObject("btnQuit.lsMouseOverImage"), System.Drawing.Image)
        Me.btnQuit.Margin = New System.Windows.Forms.Padding(0)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(99, 53)
        Me.btnQuit.TabIndex = 1
        Me.tip.SetToolTip(Me.btnQuit, "この画面を閉じます。")
        Me.btnQuit.UseVisualStyleBackColor = True
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.White
        Me.pnlMain.Controls.Add(Me.GroupBox4)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 55)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(592, 111)
        Me.pnlMain.TabIndex = 1
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Controls.Add(Me.cmbPrintProgram)
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Controls.Add(Me.lblAutoPrint)
        Me.GroupBox4.Controls.Add(Me.cmbPreviewProgram)
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Controls.Add(Me.lblAutoPreview)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox4.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(592, 111)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(126, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "データ印刷プログラム設定"
        '
        'cmbPrintProgram
        '
        Me.cmbPrintProgram.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPrintProgram.FormattingEnabled = True
        Me.cmbPrintProgram.Items.AddRange(New Object() {"自動認識", "Adobe Acrobat", "Adobe Reader", "Adobe Reader（直接起動）", "Foxit Reader"})
        Me.cmbPrintProgram.Location = New System.Drawing.Point(83, 79)
        Me.cmbPrintProgram.Name = "cmbPrintProgram"
        Me.cmbPrintProgram.Size = New System.Drawing.Size(175, 20)
        Me.cmbPrintProgram.TabIndex = 5
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(13, 82)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(29, 12)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "印刷"
        '
        'lblAutoPrint
        '
        Me.lblAutoPrint.AutoSize = True
        Me.lblAutoPrint.Location = New System.Drawing.Point(273, 82)
        Me.lblAutoPrint.Name = "lblAutoPrint"
        Me.lblAutoPrint.Size = New System.Drawing.Size(23, 12)
        Me.lblAutoPrint.TabIndex = 6
        Me.lblAutoPrint.Text = "***"
        '
        'cmbPreviewProgram
        '
        Me.cmbPreviewProgram.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPreviewProgram.FormattingEnabled = True
        Me.cmbPreviewProgram.Items.AddRange(New Object() {"自動認識", "Adobe Acrobat", "Adobe Reader"})
        Me.cmbPreviewProgram.Location = New System.Drawing.Point(83, 42)
        Me.cmbPreviewProgram.Name = "cmbPreviewProgram"
        Me.cmbPreviewProgram.Size = New System.Drawing.Size(175, 20)
        Me.cmbPreviewProgram.TabIndex = 2
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(13, 45)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(49, 12)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "プレビュー"
        '
        'lblAutoPreview
        '
        Me.lblAutoPreview.AutoSize = True
        Me.lblAutoPreview.Location = New System.Drawing.Point(273, 45)
        Me.lblAutoPreview.Name = "lblAutoPreview"
        Me.lblAutoPreview.Size = New System.Drawing.Size(23, 12)
        Me.lblAutoPreview.TabIndex = 3
        Me.lblAutoPreview.Text = "***"
        '
        'pnlHead
        '
        Me.pnlHead.BackColor = System.Drawing.Color.White
        Me.pnlHead.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHead.Controls.Add(Me.lblProductKey)
        Me.pnlHead.Controls.Add(Me.lblLimitDate)
        Me.pnlHead.Controls.Add(Me.lblLimitDateTitle)
        Me.pnlHead.Controls.Add(Me.lblLicenseID)
        Me.pnlHead.Controls.Add(Me.Label4)
        Me.pnlHead.Controls.Add(Me.lblVersion)
        Me.pnlHead.Controls.Add(Me.Label2)
        Me.pnlHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHead.Location = New System.Drawing.Point(0, 0)
        Me.pnlHead.Name = "pnlHead"
        Me.pnlHead.Size = New System.Drawing.Size(592, 55)
        Me.pnlHead.TabIndex = 0
        '
        'lblProductKey
        '
        Me.lblProductKey.AutoSize = True
        Me.lblProductKey.Location = New System.Drawing.Point(316, 8)
        Me.lblProductKey.Name = "lblProductKey"
        Me.lblProductKey.Size = New System.Drawing.Size(0, 12)
        Me.lblProductKey.TabIndex = 10
        '
        'lblLimitDate
        '
        Me.lblLimitDate.AutoSize = True
        Me.lblLimitDate.Location = New System.Drawing.Point(404, 30)
        Me.lblLimitDate.Name = "lblLimitDate"
        Me.lblLimitDate.Size = New System.Drawing.Size(0, 12)
        Me.lblLimitDate.TabIndex = 9
        '
        'lblLimitDateTitle
        '
        Me.lblLimitDateTitle.AutoSize = True
        Me.lblLimitDateTitle.Location = New System.Drawing.Point(316, 30)
        Me.lblLimitDateTitle.Name = "lblLimitDateTitle"
        Me.lblLimitDateTitle.Size = New System.Drawing.Size(82, 12)
        Me.lblLimitDateTitle.TabIndex = 8
        Me.lblLimitDateTitle.Text = "アップデート期限"
        '
        'lblLicenseID
        '
        Me.lblLicenseID.AutoSize = True
        Me.lblLicenseID.Location = New System.Drawing.Point(134, 30)
        Me.lblLicenseID.Name = "lblLicenseID"
        Me.lblLicenseID.Size = New System.Drawing.Size(48, 12)
        Me.lblLicenseID.TabIndex = 5
        Me.lblLicenseID.Text = "X999999"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 30)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(101, 12)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "ユーザーライセンスID"
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Location = New System.Drawing.Point(134, 9)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(76, 12)
        Me.lblVersion.TabIndex = 1
        Me.lblVersion.Text = "X.XX.XX SPXX"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "バージョン"
        '
        'frmConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(592, 223)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlHead)
        Me.Controls.Add(Me.pnlButton)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(600, 250)
        Me.Name = "frmConfig"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmConfigMisc"
        Me.pnlButton.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.pnlHead.ResumeLayout(False)
        Me.pnlHead.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents pnlButton As System.Windows.Forms.Panel
    Friend WithEvents btnQuit As lsImageButton.lsImageButton
    Friend WithEvents btnCommit As lsImageButton.lsImageButton
    Friend WithEvents tip As System.Windows.Forms.ToolTip
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents lblAutoPreview As System.Windows.Forms.Label
    Friend WithEvents cmbPrintProgram As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblAutoPrint As System.Windows.Forms.Label
    Friend WithEvents cmbPreviewProgram As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents pnlHead As System.Windows.Forms.Panel
    Friend WithEvents lblProductKey As System.Windows.Forms.Label
    Friend WithEvents lblLimitDate As System.Windows.Forms.Label
    Friend WithEvents lblLimitDateTitle As System.Windows.Forms.Label
    Friend WithEvents lblLicenseID As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
