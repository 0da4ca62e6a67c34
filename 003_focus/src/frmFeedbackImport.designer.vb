<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFeedbackImport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFeedbackImport))
        Me.pnlHead = New System.Windows.Forms.Panel
        Me.btnRefImportPath = New System.Windows.Forms.Button
        Me.txtImportPath = New lsTextBox.lsTextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnImport = New System.Windows.Forms.Button
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.txtLog = New System.Windows.Forms.TextBox
        Me.cMnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuLog = New System.Windows.Forms.ToolStripMenuItem
        Me.dlg = New System.Windows.Forms.OpenFileDialog
        Me.ss = New System.Windows.Forms.StatusStrip
        Me.tsl = New System.Windows.Forms.ToolStripStatusLabel
        Me.dlgCsv = New System.Windows.Forms.OpenFileDialog
        Me.dlgZip = New System.Windows.Forms.OpenFileDialog
        Me.pnlHead.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.cMnu.SuspendLayout()
        Me.ss.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlHead
        '
        Me.pnlHead.BackColor = System.Drawing.Color.MidnightBlue
        Me.pnlHead.Controls.Add(Me.btnRefImportPath)
        Me.pnlHead.Controls.Add(Me.txtImportPath)
        Me.pnlHead.Controls.Add(Me.Label4)
        Me.pnlHead.Controls.Add(Me.btnClose)
        Me.pnlHead.Controls.Add(Me.btnImport)
        Me.pnlHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHead.Location = New System.Drawing.Point(0, 0)
        Me.pnlHead.Name = "pnlHead"
        Me.pnlHead.Size = New System.Drawing.Size(640, 96)
        Me.pnlHead.TabIndex = 0
        '
        'btnRefImportPath
        '
        Me.btnRefImportPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRefImportPath.BackColor = System.Drawing.Color.Silver
        Me.btnRefImportPath.ForeColor = System.Drawing.Color.DarkBlue
        Me.btnRefImportPath.Location = New System.Drawing.Point(540, 17)
        Me.btnRefImportPath.Name = "btnRefImportPath"
        Me.btnRefImportPath.Size = New System.Drawing.Size(88, 33)
        Me.btnRefImportPath.TabIndex = 2
        Me.btnRefImportPath.Text = "参照"
        Me.btnRefImportPath.UseVisualStyleBackColor = False
        '
        'txtImportPath
        '
        Me.txtImportPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtImportPath.BackColor = System.Drawing.SystemColors.Window
        Me.txtImportPath.IsFocusAndSelection = True
        Me.txtImportPath.IsFocusNextByEnter = False
        Me.txtImportPath.IsInputRequired = False
        Me.txtImportPath.Location = New System.Drawing.Point(14, 24)
        Me.txtImportPath.Name = "txtImportPath"
        Me.txtImportPath.NotRequiredBackColor = System.Drawing.KnownColor.Window
        Me.txtImportPath.RequiredBackColor = System.Drawing.Color.MistyRose
        Me.txtImportPath.Size = New System.Drawing.Size(520, 19)
        Me.txtImportPath.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(12, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(166, 12)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "インポートするデータファイルの場所"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.White
        Me.btnClose.ForeColor = System.Drawing.Color.DarkBlue
        Me.btnClose.Location = New System.Drawing.Point(540, 60)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(88, 33)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "戻る(&C)"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnImport
        '
        Me.btnImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImport.BackColor = System.Drawing.Color.White
        Me.btnImport.ForeColor = System.Drawing.Color.DarkBlue
        Me.btnImport.Location = New System.Drawing.Point(446, 60)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(88, 33)
        Me.btnImport.TabIndex = 3
        Me.btnImport.Text = "インポート(&I)"
        Me.btnImport.UseVisualStyleBackColor = False
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.txtLog)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 96)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(640, 312)
        Me.pnlMain.TabIndex = 1
        '
        'txtLog
        '
        Me.txtLog.ContextMenuStrip = Me.cMnu
        Me.txtLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtLog.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLog.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtLog.Location = New System.Drawing.Point(0, 0)
        Me.txtLog.Multiline = True
        Me.txtLog.Name = "txtLog"
        Me.txtLog.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtLog.Size = New System.Drawing.Size(640, 312)
        Me.txtLog.TabIndex = 0
        '
        'cMnu
        '
        Me.cMnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuLog})
        Me.cMnu.Name = "cMnu"
        Me.cMnu.Size = New System.Drawing.Size(143, 26)
        '
        'mnuLog
        '
        Me.mnuLog.Name = "mnuLog"
        Me.mnuLog.Size = New System.Drawing.Size(142, 22)
        Me.mnuLog.Text = "ログを出力(&L)"
        '
        'dlg
        '
        Me.dlg.Filter = "Microsoft Excel ワークブック(*.xls)|*.xls|すべてのファイル(*.*)|*.*"
        Me.dlg.Title = "学力調査データを開く"
        '
        'ss
        '
        Me.ss.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsl})
        Me.ss.Location = New System.Drawing.Point(0, 408)
        Me.ss.Name = "ss"
        Me.ss.Size = New System.Drawing.Size(640, 22)
        Me.ss.TabIndex = 2
        Me.ss.Text = "StatusStrip1"
        '
        'tsl
        '
        Me.tsl.BackColor = System.Drawing.SystemColors.Control
        Me.tsl.Name = "tsl"
        Me.tsl.Size = New System.Drawing.Size(0, 17)
        '
        'dlgCsv
        '
        Me.dlgCsv.Filter = "csvファイル(*.csv)|*.csv|すべてのファイル(*.*)|*.*"
        Me.dlgCsv.Title = "復習データを開く"
        '
        'dlgZip
        '
        Me.dlgZip.Filter = "Zip形式圧縮ファイル(*.zip)|*.zip|すべてのファイル(*.*)|*.*"
        Me.dlgZip.Title = "学力調査データを開く"
        '
        'frmFeedbackImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.MidnightBlue
        Me.ClientSize = New System.Drawing.Size(640, 430)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.ss)
        Me.Controls.Add(Me.pnlHead)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmFeedbackImport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "テストデータのインポート"
        Me.pnlHead.ResumeLayout(False)
        Me.pnlHead.PerformLayout()
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.cMnu.ResumeLayout(False)
        Me.ss.ResumeLayout(False)
        Me.ss.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlHead As System.Windows.Forms.Panel
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents cMnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuLog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ss As System.Windows.Forms.StatusStrip
    Friend WithEvents tsl As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents txtLog As System.Windows.Forms.TextBox
    Friend WithEvents dlgCsv As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnRefImportPath As System.Windows.Forms.Button
    Friend WithEvents txtImportPath As lsTextBox.lsTextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents dlgZip As System.Windows.Forms.OpenFileDialog
End Class
