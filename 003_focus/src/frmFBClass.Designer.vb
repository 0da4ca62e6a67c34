<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFBClass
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
        Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle29 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle30 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle31 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle32 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle33 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle34 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle35 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle36 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFBClass))
        Me.pnlHead = New System.Windows.Forms.Panel
        Me.grpClasses = New System.Windows.Forms.GroupBox
        Me.flpClasses = New System.Windows.Forms.FlowLayoutPanel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.numResultTo = New lsNumericUpDown.lsNumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.numResultFrom = New lsNumericUpDown.lsNumericUpDown
        Me.grpTestName = New System.Windows.Forms.GroupBox
        Me.lblTestName = New System.Windows.Forms.Label
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.pnlPrintMain = New System.Windows.Forms.Panel
        Me.dgvPrint = New System.Windows.Forms.DataGridView
        Me.colPrintTestCode = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colPrintTestName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colPrintCheck = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.colPrintSectionName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colPrintQuestionName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.cmnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuCheckAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuClearAll = New System.Windows.Forms.ToolStripMenuItem
        Me.pnlPrintMainHead = New System.Windows.Forms.Panel
        Me.lblTitleFeedback = New System.Windows.Forms.Label
        Me.lblTitleTest = New System.Windows.Forms.Label
        Me.pnlMainPrintHead = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.splt = New System.Windows.Forms.Splitter
        Me.pnlResultMain = New System.Windows.Forms.Panel
        Me.dgvResult = New System.Windows.Forms.DataGridView
        Me.colResultNo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colQuestionName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colResultName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colResultRate = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colResultSymbol = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colResultLevel = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colFeedBack = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.pnlMainResultHead = New System.Windows.Forms.Panel
        Me.Label9 = New System.Windows.Forms.Label
        Me.pnlPrintBottom = New System.Windows.Forms.Panel
        Me.pnlPrintCount = New System.Windows.Forms.Panel
        Me.pnlPrintConfig = New System.Windows.Forms.Panel
        Me.numPrintCount = New lsNumericUpDown.lsNumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.chkPrintName = New System.Windows.Forms.CheckBox
        Me.btnPrintAll = New System.Windows.Forms.Button
        Me.btnPrintPreview = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.ss = New System.Windows.Forms.StatusStrip
        Me.tsl = New System.Windows.Forms.ToolStripStatusLabel
        Me.sBar = New System.Windows.Forms.ToolStripProgressBar
        Me.cmnPreview = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPreviewQ = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPreviewA = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnPrint = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPrintQ = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPrintA = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPrintBoth = New System.Windows.Forms.ToolStripMenuItem
        Me.tt = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlHead.SuspendLayout()
        Me.grpClasses.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.numResultTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numResultFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpTestName.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.pnlPrintMain.SuspendLayout()
        CType(Me.dgvPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmnu.SuspendLayout()
        Me.pnlPrintMainHead.SuspendLayout()
        Me.pnlMainPrintHead.SuspendLayout()
        Me.pnlResultMain.SuspendLayout()
        CType(Me.dgvResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMainResultHead.SuspendLayout()
        Me.pnlPrintBottom.SuspendLayout()
        Me.pnlPrintCount.SuspendLayout()
        Me.pnlPrintConfig.SuspendLayout()
        CType(Me.numPrintCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ss.SuspendLayout()
        Me.cmnPreview.SuspendLayout()
        Me.cmnPrint.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlHead
        '
        Me.pnlHead.Controls.Add(Me.grpClasses)
        Me.pnlHead.Controls.Add(Me.GroupBox1)
        Me.pnlHead.Controls.Add(Me.grpTestName)
        Me.pnlHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHead.Location = New System.Drawing.Point(0, 0)
        Me.pnlHead.Name = "pnlHead"
        Me.pnlHead.Size = New System.Drawing.Size(1202, 85)
        Me.pnlHead.TabIndex = 0
        '
        'grpClasses
        '
        Me.grpClasses.BackColor = System.Drawing.Color.White
        Me.grpClasses.Controls.Add(Me.flpClasses)
        Me.grpClasses.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpClasses.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpClasses.ForeColor = System.Drawing.Color.MidnightBlue
        Me.grpClasses.Location = New System.Drawing.Point(274, 0)
        Me.grpClasses.Name = "grpClasses"
        Me.grpClasses.Size = New System.Drawing.Size(630, 85)
        Me.grpClasses.TabIndex = 1
        Me.grpClasses.TabStop = False
        Me.grpClasses.Text = "選択されているクラス"
        '
        'flpClasses
        '
        Me.flpClasses.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpClasses.Location = New System.Drawing.Point(3, 22)
        Me.flpClasses.Name = "flpClasses"
        Me.flpClasses.Size = New System.Drawing.Size(624, 60)
        Me.flpClasses.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.numResultTo)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.numResultFrom)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Right
        Me.GroupBox1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.MidnightBlue
        Me.GroupBox1.Location = New System.Drawing.Point(904, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(298, 85)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "正答率が次の範囲のものを復習"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(216, 43)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(66, 19)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "％以下"
        '
        'numResultTo
        '
        Me.numResultTo.BackColor = System.Drawing.SystemColors.Window
        Me.numResultTo.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.numResultTo.IsFocusNextByEnter = False
        Me.numResultTo.IsInputRequired = False
        Me.numResultTo.Location = New System.Drawing.Point(149, 41)
        Me.numResultTo.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.numResultTo.Name = "numResultTo"
        Me.numResultTo.NotRequiredBackColor = System.Drawing.KnownColor.Window
        Me.numResultTo.RequiredBackColor = System.Drawing.Color.MistyRose
        Me.numResultTo.Size = New System.Drawing.Size(59, 26)
        Me.numResultTo.TabIndex = 2
        Me.numResultTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tt.SetToolTip(Me.numResultTo, "復習の対象とする正答率を設定してください。")
        Me.numResultTo.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(75, 43)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 19)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "％以上"
        '
        'numResultFrom
        '
        Me.numResultFrom.BackColor = System.Drawing.SystemColors.Window
        Me.numResultFrom.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.numResultFrom.IsFocusNextByEnter = False
        Me.numResultFrom.IsInputRequired = False
        Me.numResultFrom.Location = New System.Drawing.Point(8, 41)
        Me.numResultFrom.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.numResultFrom.Name = "numResultFrom"
        Me.numResultFrom.NotRequiredBackColor = System.Drawing.KnownColor.Window
        Me.numResultFrom.RequiredBackColor = System.Drawing.Color.MistyRose
        Me.numResultFrom.Size = New System.Drawing.Size(59, 26)
        Me.numResultFrom.TabIndex = 0
        Me.numResultFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tt.SetToolTip(Me.numResultFrom, "復習の対象とする正答率を設定してください。")
        '
        'grpTestName
        '
        Me.grpTestName.BackColor = System.Drawing.Color.White
        Me.grpTestName.Controls.Add(Me.lblTestName)
        Me.grpTestName.Dock = System.Windows.Forms.DockStyle.Left
        Me.grpTestName.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpTestName.ForeColor = System.Drawing.Color.MidnightBlue
        Me.grpTestName.Location = New System.Drawing.Point(0, 0)
        Me.grpTestName.Name = "grpTestName"
        Me.grpTestName.Size = New System.Drawing.Size(274, 85)
        Me.grpTestName.TabIndex = 0
        Me.grpTestName.TabStop = False
        Me.grpTestName.Text = "テスト名"
        '
        'lblTestName
        '
        Me.lblTestName.BackColor = System.Drawing.Color.White
        Me.lblTestName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTestName.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTestName.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblTestName.Location = New System.Drawing.Point(3, 22)
        Me.lblTestName.Name = "lblTestName"
        Me.lblTestName.Size = New System.Drawing.Size(268, 60)
        Me.lblTestName.TabIndex = 0
        Me.lblTestName.Text = "***"
        Me.lblTestName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.MidnightBlue
        Me.pnlMain.Controls.Add(Me.pnlPrintMain)
        Me.pnlMain.Controls.Add(Me.splt)
        Me.pnlMain.Controls.Add(Me.pnlResultMain)
        Me.pnlMain.Controls.Add(Me.pnlPrintBottom)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.pnlMain.Location = New System.Drawing.Point(0, 85)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(1202, 591)
        Me.pnlMain.TabIndex = 1
        '
        'pnlPrintMain
        '
        Me.pnlPrintMain.Controls.Add(Me.dgvPrint)
        Me.pnlPrintMain.Controls.Add(Me.pnlPrintMainHead)
        Me.pnlPrintMain.Controls.Add(Me.pnlMainPrintHead)
        Me.pnlPrintMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPrintMain.Location = New System.Drawing.Point(528, 0)
        Me.pnlPrintMain.Name = "pnlPrintMain"
        Me.pnlPrintMain.Size = New System.Drawing.Size(674, 536)
        Me.pnlPrintMain.TabIndex = 2
        '
        'dgvPrint
        '
        Me.dgvPrint.AllowUserToAddRows = False
        Me.dgvPrint.AllowUserToDeleteRows = False
        Me.dgvPrint.AllowUserToResizeColumns = False
        Me.dgvPrint.AllowUserToResizeRows = False
        Me.dgvPrint.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvPrint.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgvPrint.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPrint.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colPrintTestCode, Me.colPrintTestName, Me.colPrintCheck, Me.colPrintSectionName, Me.colPrintQuestionName})
        Me.dgvPrint.ContextMenuStrip = Me.cmnu
        Me.dgvPrint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvPrint.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvPrint.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.dgvPrint.Location = New System.Drawing.Point(0, 64)
        Me.dgvPrint.MultiSelect = False
        Me.dgvPrint.Name = "dgvPrint"
        Me.dgvPrint.RowHeadersVisible = False
        Me.dgvPrint.RowTemplate.Height = 30
        Me.dgvPrint.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvPrint.Size = New System.Drawing.Size(674, 472)
        Me.dgvPrint.TabIndex = 3
        Me.tt.SetToolTip(Me.dgvPrint, "学力調査およびフィードバック学習の一覧です。")
        '
        'colPrintTestCode
        '
        DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle27.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.colPrintTestCode.DefaultCellStyle = DataGridViewCellStyle27
        Me.colPrintTestCode.HeaderText = "大問"
        Me.colPrintTestCode.Name = "colPrintTestCode"
        Me.colPrintTestCode.ReadOnly = True
        Me.colPrintTestCode.Width = 58
        '
        'colPrintTestName
        '
        DataGridViewCellStyle28.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.colPrintTestName.DefaultCellStyle = DataGridViewCellStyle28
        Me.colPrintTestName.HeaderText = "領域名"
        Me.colPrintTestName.Name = "colPrintTestName"
        Me.colPrintTestName.ReadOnly = True
        Me.colPrintTestName.Width = 71
        '
        'colPrintCheck
        '
        DataGridViewCellStyle29.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle29.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle29.NullValue = False
        Me.colPrintCheck.DefaultCellStyle = DataGridViewCellStyle29
        Me.colPrintCheck.HeaderText = "印刷"
        Me.colPrintCheck.Name = "colPrintCheck"
        Me.colPrintCheck.Width = 39
        '
        'colPrintSectionName
        '
        DataGridViewCellStyle30.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.colPrintSectionName.DefaultCellStyle = DataGridViewCellStyle30
        Me.colPrintSectionName.HeaderText = "単元"
        Me.colPrintSectionName.Name = "colPrintSectionName"
        Me.colPrintSectionName.ReadOnly = True
        Me.colPrintSectionName.Width = 58
        '
        'colPrintQuestionName
        '
        Me.colPrintQuestionName.HeaderText = "プリント"
        Me.colPrintQuestionName.Name = "colPrintQuestionName"
        Me.colPrintQuestionName.ReadOnly = True
        Me.colPrintQuestionName.Width = 69
        '
        'cmnu
        '
        Me.cmnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCheckAll, Me.mnuClearAll})
        Me.cmnu.Name = "cmnu"
        Me.cmnu.Size = New System.Drawing.Size(169, 48)
        '
        'mnuCheckAll
        '
        Me.mnuCheckAll.Name = "mnuCheckAll"
        Me.mnuCheckAll.Size = New System.Drawing.Size(168, 22)
        Me.mnuCheckAll.Text = "すべて選択する(&A)"
        '
        'mnuClearAll
        '
        Me.mnuClearAll.Name = "mnuClearAll"
        Me.mnuClearAll.Size = New System.Drawing.Size(168, 22)
        Me.mnuClearAll.Text = "選択をクリアする(&C)"
        '
        'pnlPrintMainHead
        '
        Me.pnlPrintMainHead.BackColor = System.Drawing.SystemColors.Control
        Me.pnlPrintMainHead.Controls.Add(Me.lblTitleFeedback)
        Me.pnlPrintMainHead.Controls.Add(Me.lblTitleTest)
        Me.pnlPrintMainHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlPrintMainHead.ForeColor = System.Drawing.Color.Black
        Me.pnlPrintMainHead.Location = New System.Drawing.Point(0, 39)
        Me.pnlPrintMainHead.Name = "pnlPrintMainHead"
        Me.pnlPrintMainHead.Size = New System.Drawing.Size(674, 25)
        Me.pnlPrintMainHead.TabIndex = 2
        '
        'lblTitleFeedback
        '
        Me.lblTitleFeedback.BackColor = System.Drawing.SystemColors.Control
        Me.lblTitleFeedback.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTitleFeedback.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTitleFeedback.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitleFeedback.Location = New System.Drawing.Point(205, 0)
        Me.lblTitleFeedback.Name = "lblTitleFeedback"
        Me.lblTitleFeedback.Size = New System.Drawing.Size(469, 25)
        Me.lblTitleFeedback.TabIndex = 1
        Me.lblTitleFeedback.Text = "フィードバック学習"
        Me.lblTitleFeedback.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTitleTest
        '
        Me.lblTitleTest.BackColor = System.Drawing.SystemColors.Control
        Me.lblTitleTest.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTitleTest.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblTitleTest.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitleTest.Location = New System.Drawing.Point(0, 0)
        Me.lblTitleTest.Name = "lblTitleTest"
        Me.lblTitleTest.Size = New System.Drawing.Size(205, 25)
        Me.lblTitleTest.TabIndex = 0
        Me.lblTitleTest.Text = "テスト"
        Me.lblTitleTest.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlMainPrintHead
        '
        Me.pnlMainPrintHead.BackColor = System.Drawing.SystemColors.Control
        Me.pnlMainPrintHead.Controls.Add(Me.Label2)
        Me.pnlMainPrintHead.Controls.Add(Me.Label11)
        Me.pnlMainPrintHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMainPrintHead.Location = New System.Drawing.Point(0, 0)
        Me.pnlMainPrintHead.Name = "pnlMainPrintHead"
        Me.pnlMainPrintHead.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlMainPrintHead.Size = New System.Drawing.Size(674, 39)
        Me.pnlMainPrintHead.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label2.ForeColor = System.Drawing.Color.DarkBlue
        Me.Label2.Location = New System.Drawing.Point(119, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(398, 33)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "復習したいプリントにチェックを入れてください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "選択されて色がついたプリントを、画面で確認することができます。"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.MidnightBlue
        Me.Label11.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label11.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.White
        Me.Label11.Location = New System.Drawing.Point(3, 3)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(116, 33)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "復習プリント"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'splt
        '
        Me.splt.BackColor = System.Drawing.Color.MidnightBlue
        Me.splt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.splt.Location = New System.Drawing.Point(520, 0)
        Me.splt.Name = "splt"
        Me.splt.Size = New System.Drawing.Size(8, 536)
        Me.splt.TabIndex = 1
        Me.splt.TabStop = False
        '
        'pnlResultMain
        '
        Me.pnlResultMain.BackColor = System.Drawing.Color.MidnightBlue
        Me.pnlResultMain.Controls.Add(Me.dgvResult)
        Me.pnlResultMain.Controls.Add(Me.pnlMainResultHead)
        Me.pnlResultMain.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlResultMain.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.pnlResultMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlResultMain.Name = "pnlResultMain"
        Me.pnlResultMain.Size = New System.Drawing.Size(520, 536)
        Me.pnlResultMain.TabIndex = 0
        '
        'dgvResult
        '
        Me.dgvResult.AllowUserToAddRows = False
        Me.dgvResult.AllowUserToDeleteRows = False
        Me.dgvResult.AllowUserToResizeColumns = False
        Me.dgvResult.AllowUserToResizeRows = False
        Me.dgvResult.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvResult.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgvResult.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvResult.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvResult.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colResultNo, Me.colQuestionName, Me.colResultName, Me.colResultRate, Me.colResultSymbol, Me.colResultLevel, Me.colFeedBack})
        Me.dgvResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvResult.GridColor = System.Drawing.Color.CadetBlue
        Me.dgvResult.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.dgvResult.Location = New System.Drawing.Point(0, 39)
        Me.dgvResult.Name = "dgvResult"
        Me.dgvResult.RowHeadersVisible = False
        Me.dgvResult.RowTemplate.Height = 30
        Me.dgvResult.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvResult.Size = New System.Drawing.Size(520, 497)
        Me.dgvResult.TabIndex = 0
        Me.tt.SetToolTip(Me.dgvResult, "学力調査の結果一覧です。")
        '
        'colResultNo
        '
        DataGridViewCellStyle31.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle31.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.colResultNo.DefaultCellStyle = DataGridViewCellStyle31
        Me.colResultNo.HeaderText = "大問"
        Me.colResultNo.Name = "colResultNo"
        Me.colResultNo.ReadOnly = True
        Me.colResultNo.Width = 58
        '
        'colQuestionName
        '
        DataGridViewCellStyle32.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.colQuestionName.DefaultCellStyle = DataGridViewCellStyle32
        Me.colQuestionName.HeaderText = "小問"
        Me.colQuestionName.Name = "colQuestionName"
        Me.colQuestionName.ReadOnly = True
        Me.colQuestionName.Width = 58
        '
        'colResultName
        '
        DataGridViewCellStyle33.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle33.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.colResultName.DefaultCellStyle = DataGridViewCellStyle33
        Me.colResultName.HeaderText = "領域名"
        Me.colResultName.Name = "colResultName"
        Me.colResultName.ReadOnly = True
        Me.colResultName.Width = 71
        '
        'colResultRate
        '
        DataGridViewCellStyle34.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle34.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.colResultRate.DefaultCellStyle = DataGridViewCellStyle34
        Me.colResultRate.HeaderText = "正答率％"
        Me.colResultRate.Name = "colResultRate"
        Me.colResultRate.ReadOnly = True
        Me.colResultRate.Width = 84
        '
        'colResultSymbol
        '
        DataGridViewCellStyle35.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle35.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.colResultSymbol.DefaultCellStyle = DataGridViewCellStyle35
        Me.colResultSymbol.HeaderText = "正誤"
        Me.colResultSymbol.Name = "colResultSymbol"
        Me.colResultSymbol.ReadOnly = True
        Me.colResultSymbol.Width = 58
        '
        'colResultLevel
        '
        DataGridViewCellStyle36.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle36.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.colResultLevel.DefaultCellStyle = DataGridViewCellStyle36
        Me.colResultLevel.HeaderText = "難易"
        Me.colResultLevel.Name = "colResultLevel"
        Me.colResultLevel.ReadOnly = True
        Me.colResultLevel.Width = 58
        '
        'colFeedBack
        '
        Me.colFeedBack.HeaderText = "復習する"
        Me.colFeedBack.Name = "colFeedBack"
        Me.colFeedBack.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colFeedBack.Width = 60
        '
        'pnlMainResultHead
        '
        Me.pnlMainResultHead.BackColor = System.Drawing.SystemColors.Control
        Me.pnlMainResultHead.Controls.Add(Me.Label9)
        Me.pnlMainResultHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMainResultHead.Location = New System.Drawing.Point(0, 0)
        Me.pnlMainResultHead.MinimumSize = New System.Drawing.Size(480, 39)
        Me.pnlMainResultHead.Name = "pnlMainResultHead"
        Me.pnlMainResultHead.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlMainResultHead.Size = New System.Drawing.Size(520, 39)
        Me.pnlMainResultHead.TabIndex = 0
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.MidnightBlue
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label9.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(3, 3)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(116, 33)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "テストの結果"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlPrintBottom
        '
        Me.pnlPrintBottom.BackColor = System.Drawing.Color.MidnightBlue
        Me.pnlPrintBottom.Controls.Add(Me.pnlPrintCount)
        Me.pnlPrintBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlPrintBottom.Location = New System.Drawing.Point(0, 536)
        Me.pnlPrintBottom.Name = "pnlPrintBottom"
        Me.pnlPrintBottom.Size = New System.Drawing.Size(1202, 55)
        Me.pnlPrintBottom.TabIndex = 3
        '
        'pnlPrintCount
        '
        Me.pnlPrintCount.Controls.Add(Me.pnlPrintConfig)
        Me.pnlPrintCount.Controls.Add(Me.btnPrintAll)
        Me.pnlPrintCount.Controls.Add(Me.btnPrintPreview)
        Me.pnlPrintCount.Controls.Add(Me.btnClose)
        Me.pnlPrintCount.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlPrintCount.Location = New System.Drawing.Point(0, 0)
        Me.pnlPrintCount.Name = "pnlPrintCount"
        Me.pnlPrintCount.Size = New System.Drawing.Size(1202, 55)
        Me.pnlPrintCount.TabIndex = 0
        '
        'pnlPrintConfig
        '
        Me.pnlPrintConfig.Controls.Add(Me.numPrintCount)
        Me.pnlPrintConfig.Controls.Add(Me.Label3)
        Me.pnlPrintConfig.Controls.Add(Me.chkPrintName)
        Me.pnlPrintConfig.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlPrintConfig.Location = New System.Drawing.Point(531, 0)
        Me.pnlPrintConfig.Name = "pnlPrintConfig"
        Me.pnlPrintConfig.Size = New System.Drawing.Size(290, 55)
        Me.pnlPrintConfig.TabIndex = 0
        '
        'numPrintCount
        '
        Me.numPrintCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numPrintCount.BackColor = System.Drawing.SystemColors.Window
        Me.numPrintCount.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.numPrintCount.IsFocusNextByEnter = False
        Me.numPrintCount.IsInputRequired = False
        Me.numPrintCount.Location = New System.Drawing.Point(156, 15)
        Me.numPrintCount.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.numPrintCount.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.numPrintCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numPrintCount.Name = "numPrintCount"
        Me.numPrintCount.NotRequiredBackColor = System.Drawing.KnownColor.Window
        Me.numPrintCount.RequiredBackColor = System.Drawing.Color.MistyRose
        Me.numPrintCount.Size = New System.Drawing.Size(59, 26)
        Me.numPrintCount.TabIndex = 1
        Me.numPrintCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tt.SetToolTip(Me.numPrintCount, "印刷する部数を入力してください。")
        Me.numPrintCount.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(223, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(67, 55)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "セット印刷"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkPrintName
        '
        Me.chkPrintName.AutoSize = True
        Me.chkPrintName.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkPrintName.ForeColor = System.Drawing.Color.White
        Me.chkPrintName.Location = New System.Drawing.Point(0, 0)
        Me.chkPrintName.Name = "chkPrintName"
        Me.chkPrintName.Size = New System.Drawing.Size(122, 55)
        Me.chkPrintName.TabIndex = 0
        Me.chkPrintName.Text = "生徒名を印字する"
        Me.tt.SetToolTip(Me.chkPrintName, "復習プリントに生徒名を印字する場合、チェックを入れてください。")
        Me.chkPrintName.UseVisualStyleBackColor = True
        Me.chkPrintName.Visible = False
        '
        'btnPrintAll
        '
        Me.btnPrintAll.BackColor = System.Drawing.Color.Silver
        Me.btnPrintAll.ContextMenuStrip = Me.cmnPrint
        Me.btnPrintAll.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnPrintAll.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPrintAll.ForeColor = System.Drawing.Color.DarkBlue
        Me.btnPrintAll.Location = New System.Drawing.Point(821, 0)
        Me.btnPrintAll.Margin = New System.Windows.Forms.Padding(2)
        Me.btnPrintAll.Name = "btnPrintAll"
        Me.btnPrintAll.Size = New System.Drawing.Size(127, 55)
        Me.btnPrintAll.TabIndex = 1
        Me.btnPrintAll.Text = "印刷する"
        Me.tt.SetToolTip(Me.btnPrintAll, "選ばれているプリントを印刷します。")
        Me.btnPrintAll.UseVisualStyleBackColor = False
        '
        'btnPrintPreview
        '
        Me.btnPrintPreview.BackColor = System.Drawing.Color.Silver
        Me.btnPrintPreview.ContextMenuStrip = Me.cmnPreview
        Me.btnPrintPreview.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnPrintPreview.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPrintPreview.ForeColor = System.Drawing.Color.DarkBlue
        Me.btnPrintPreview.Location = New System.Drawing.Point(948, 0)
        Me.btnPrintPreview.Margin = New System.Windows.Forms.Padding(2)
        Me.btnPrintPreview.Name = "btnPrintPreview"
        Me.btnPrintPreview.Size = New System.Drawing.Size(127, 55)
        Me.btnPrintPreview.TabIndex = 2
        Me.btnPrintPreview.Text = "プリントの内容を見る"
        Me.tt.SetToolTip(Me.btnPrintPreview, "プリントの内容を画面に表示します。")
        Me.btnPrintPreview.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.Silver
        Me.btnClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnClose.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.DarkBlue
        Me.btnClose.Location = New System.Drawing.Point(1075, 0)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(2)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(127, 55)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "戻る"
        Me.tt.SetToolTip(Me.btnClose, "プリントの内容を画面に表示します。")
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'ss
        '
        Me.ss.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsl, Me.sBar})
        Me.ss.Location = New System.Drawing.Point(0, 676)
        Me.ss.Name = "ss"
        Me.ss.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        Me.ss.Size = New System.Drawing.Size(1202, 22)
        Me.ss.TabIndex = 3
        Me.ss.Text = "StatusStrip1"
        '
        'tsl
        '
        Me.tsl.Name = "tsl"
        Me.tsl.Size = New System.Drawing.Size(0, 17)
        '
        'sBar
        '
        Me.sBar.BackColor = System.Drawing.SystemColors.Control
        Me.sBar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.sBar.Name = "sBar"
        Me.sBar.Size = New System.Drawing.Size(100, 16)
        '
        'cmnPreview
        '
        Me.cmnPreview.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPreviewQ, Me.mnuPreviewA})
        Me.cmnPreview.Name = "cmnPreview"
        Me.cmnPreview.Size = New System.Drawing.Size(148, 48)
        '
        'mnuPreviewQ
        '
        Me.mnuPreviewQ.Name = "mnuPreviewQ"
        Me.mnuPreviewQ.Size = New System.Drawing.Size(147, 22)
        Me.mnuPreviewQ.Text = "問題を見る(&Q)"
        '
        'mnuPreviewA
        '
        Me.mnuPreviewA.Name = "mnuPreviewA"
        Me.mnuPreviewA.Size = New System.Drawing.Size(147, 22)
        Me.mnuPreviewA.Text = "解答を見る(&A)"
        '
        'cmnPrint
        '
        Me.cmnPrint.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPrintQ, Me.mnuPrintA, Me.mnuPrintBoth})
        Me.cmnPrint.Name = "ContextMenuStrip1"
        Me.cmnPrint.Size = New System.Drawing.Size(151, 70)
        '
        'mnuPrintQ
        '
        Me.mnuPrintQ.Name = "mnuPrintQ"
        Me.mnuPrintQ.Size = New System.Drawing.Size(150, 22)
        Me.mnuPrintQ.Text = "問題を印刷(&Q)"
        '
        'mnuPrintA
        '
        Me.mnuPrintA.Name = "mnuPrintA"
        Me.mnuPrintA.Size = New System.Drawing.Size(150, 22)
        Me.mnuPrintA.Text = "解答を印刷(&A)"
        '
        'mnuPrintBoth
        '
        Me.mnuPrintBoth.Name = "mnuPrintBoth"
        Me.mnuPrintBoth.Size = New System.Drawing.Size(150, 22)
        Me.mnuPrintBoth.Text = "両方印刷(&B)"
        '
        'frmFBClass
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.MidnightBlue
        Me.ClientSize = New System.Drawing.Size(1202, 698)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlHead)
        Me.Controls.Add(Me.ss)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1210, 725)
        Me.Name = "frmFBClass"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "全体・クラスでの復習"
        Me.pnlHead.ResumeLayout(False)
        Me.grpClasses.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.numResultTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numResultFrom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpTestName.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlPrintMain.ResumeLayout(False)
        CType(Me.dgvPrint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmnu.ResumeLayout(False)
        Me.pnlPrintMainHead.ResumeLayout(False)
        Me.pnlMainPrintHead.ResumeLayout(False)
        Me.pnlResultMain.ResumeLayout(False)
        CType(Me.dgvResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMainResultHead.ResumeLayout(False)
        Me.pnlPrintBottom.ResumeLayout(False)
        Me.pnlPrintCount.ResumeLayout(False)
        Me.pnlPrintConfig.ResumeLayout(False)
        Me.pnlPrintConfig.PerformLayout()
        CType(Me.numPrintCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ss.ResumeLayout(False)
        Me.ss.PerformLayout()
        Me.cmnPreview.ResumeLayout(False)
        Me.cmnPrint.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlHead As System.Windows.Forms.Panel
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents cmnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuCheckAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClearAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ss As System.Windows.Forms.StatusStrip
    Friend WithEvents sBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents tsl As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents cmnPreview As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnPrint As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPreviewQ As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPreviewA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintQ As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintBoth As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tt As System.Windows.Forms.ToolTip
    Friend WithEvents pnlResultMain As System.Windows.Forms.Panel
    Friend WithEvents dgvResult As System.Windows.Forms.DataGridView
    Friend WithEvents pnlPrintMain As System.Windows.Forms.Panel
    Friend WithEvents dgvPrint As System.Windows.Forms.DataGridView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlPrintMainHead As System.Windows.Forms.Panel
    Friend WithEvents lblTitleFeedback As System.Windows.Forms.Label
    Friend WithEvents lblTitleTest As System.Windows.Forms.Label
    Friend WithEvents pnlPrintBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlPrintCount As System.Windows.Forms.Panel
    Friend WithEvents btnPrintAll As System.Windows.Forms.Button
    Friend WithEvents btnPrintPreview As System.Windows.Forms.Button
    Friend WithEvents pnlMainResultHead As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents splt As System.Windows.Forms.Splitter
    Friend WithEvents pnlMainPrintHead As System.Windows.Forms.Panel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents grpClasses As System.Windows.Forms.GroupBox
    Friend WithEvents flpClasses As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents numResultTo As lsNumericUpDown.lsNumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents numResultFrom As lsNumericUpDown.lsNumericUpDown
    Friend WithEvents grpTestName As System.Windows.Forms.GroupBox
    Friend WithEvents lblTestName As System.Windows.Forms.Label
    Friend WithEvents pnlPrintConfig As System.Windows.Forms.Panel
    Friend WithEvents numPrintCount As lsNumericUpDown.lsNumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkPrintName As System.Windows.Forms.CheckBox
    Friend WithEvents colResultNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colQuestionName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colResultName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colResultRate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colResultSymbol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colResultLevel As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFeedBack As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colPrintTestCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPrintTestName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPrintCheck As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colPrintSectionName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPrintQuestionName As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
