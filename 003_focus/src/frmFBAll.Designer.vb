<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFBAll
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle10 = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFBAll))
        Me.pnlHead = New System.Windows.Forms.Panel()
        Me.grpTestName = New System.Windows.Forms.GroupBox()
        Me.lblTestName = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.pnlAutoSelection = New System.Windows.Forms.Panel()
        Me.btnSelectionAll = New System.Windows.Forms.Button()
        Me.btnSelectionRoom = New System.Windows.Forms.Button()
        Me.btnSelectionBoth = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.numResultTo = New lsNumericUpDown.lsNumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.numResultFrom = New lsNumericUpDown.lsNumericUpDown()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.pnlPrintMain = New System.Windows.Forms.Panel()
        Me.dgvPrint = New System.Windows.Forms.DataGridView()
        Me.colPrintTestCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPrintTestName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPrintCheck = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colPrintSectionName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPrintQuestionName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuCheckAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuClearAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlPrintMainHead = New System.Windows.Forms.Panel()
        Me.lblTitleFeedback = New System.Windows.Forms.Label()
        Me.lblTitleTest = New System.Windows.Forms.Label()
        Me.pnlMainPrintHead = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.splt = New System.Windows.Forms.Splitter()
        Me.pnlResultMain = New System.Windows.Forms.Panel()
        Me.dgvResult = New System.Windows.Forms.DataGridView()
        Me.pnlMainResultHead = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.pnlPrintBottom = New System.Windows.Forms.Panel()
        Me.pnlPrintCount = New System.Windows.Forms.Panel()
        Me.pnlPrintConfig = New System.Windows.Forms.Panel()
        Me.numPrintCount = New lsNumericUpDown.lsNumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkPrintName = New System.Windows.Forms.CheckBox()
        Me.btnPrintAll = New System.Windows.Forms.Button()
        Me.btnPrintPreview = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.ss = New System.Windows.Forms.StatusStrip()
        Me.sBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.tsl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.cmnPreview = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPreviewQ = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPreviewA = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnPrint = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPrintQ = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintA = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintBoth = New System.Windows.Forms.ToolStripMenuItem()
        Me.tt = New System.Windows.Forms.ToolTip(Me.components)
        Me.colResultNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colQuestionName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colResultName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAllResultRate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colResultRate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colResultSymbol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFeedBack = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.pnlHead.SuspendLayout
        Me.grpTestName.SuspendLayout
        Me.GroupBox1.SuspendLayout
        Me.pnlAutoSelection.SuspendLayout
        CType(Me.numResultTo,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.numResultFrom,System.ComponentModel.ISupportInitialize).BeginInit
        Me.pnlMain.SuspendLayout
        Me.pnlPrintMain.SuspendLayout
        CType(Me.dgvPrint,System.ComponentModel.ISupportInitialize).BeginInit
        Me.cmnu.SuspendLayout
        Me.pnlPrintMainHead.SuspendLayout
        Me.pnlMainPrintHead.SuspendLayout
        Me.pnlResultMain.SuspendLayout
        CType(Me.dgvResult,System.ComponentModel.ISupportInitialize).BeginInit
        Me.pnlMainResultHead.SuspendLayout
        Me.pnlPrintBottom.SuspendLayout
        Me.pnlPrintCount.SuspendLayout
        Me.pnlPrintConfig.SuspendLayout
        CType(Me.numPrintCount,System.ComponentModel.ISupportInitialize).BeginInit
        Me.ss.SuspendLayout
        Me.cmnPreview.SuspendLayout
        Me.cmnPrint.SuspendLayout
        Me.SuspendLayout
        '
        'pnlHead
        '
        Me.pnlHead.Controls.Add(Me.grpTestName)
        Me.pnlHead.Controls.Add(Me.GroupBox1)
        Me.pnlHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHead.Location = New System.Drawing.Point(0, 0)
        Me.pnlHead.Name = "pnlHead"
        Me.pnlHead.Size = New System.Drawing.Size(1202, 85)
        Me.pnlHead.TabIndex = 0
        '
        'grpTestName
        '
        Me.grpTestName.BackColor = System.Drawing.Color.White
        Me.grpTestName.Controls.Add(Me.lblTestName)
        Me.grpTestName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpTestName.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.grpTestName.ForeColor = System.Drawing.Color.MidnightBlue
        Me.grpTestName.Location = New System.Drawing.Point(0, 0)
        Me.grpTestName.Name = "grpTestName"
        Me.grpTestName.Size = New System.Drawing.Size(743, 85)
        Me.grpTestName.TabIndex = 0
        Me.grpTestName.TabStop = false
        Me.grpTestName.Text = "テスト名"
        '
        'lblTestName
        '
        Me.lblTestName.BackColor = System.Drawing.Color.White
        Me.lblTestName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTestName.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.lblTestName.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblTestName.Location = New System.Drawing.Point(3, 22)
        Me.lblTestName.Name = "lblTestName"
        Me.lblTestName.Size = New System.Drawing.Size(737, 60)
        Me.lblTestName.TabIndex = 0
        Me.lblTestName.Text = "***"
        Me.lblTestName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.btnSelectionBoth)
        Me.GroupBox1.Controls.Add(Me.pnlAutoSelection)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.numResultTo)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.numResultFrom)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Right
        Me.GroupBox1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.MidnightBlue
        Me.GroupBox1.Location = New System.Drawing.Point(743, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(459, 85)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = false
        Me.GroupBox1.Text = "正答率が次の範囲のものを復習"
        '
        'pnlAutoSelection
        '
        Me.pnlAutoSelection.Controls.Add(Me.btnSelectionAll)
        Me.pnlAutoSelection.Controls.Add(Me.btnSelectionRoom)
        Me.pnlAutoSelection.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlAutoSelection.Location = New System.Drawing.Point(288, 22)
        Me.pnlAutoSelection.Name = "pnlAutoSelection"
        Me.pnlAutoSelection.Size = New System.Drawing.Size(168, 60)
        Me.pnlAutoSelection.TabIndex = 4
        '
        'btnSelectionAll
        '
        Me.btnSelectionAll.BackColor = System.Drawing.Color.Firebrick
        Me.btnSelectionAll.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSelectionAll.ForeColor = System.Drawing.Color.White
        Me.btnSelectionAll.Location = New System.Drawing.Point(4, 0)
        Me.btnSelectionAll.Name = "btnSelectionAll"
        Me.btnSelectionAll.Size = New System.Drawing.Size(82, 60)
        Me.btnSelectionAll.TabIndex = 0
        Me.btnSelectionAll.Text = "受験者全体"
        Me.tt.SetToolTip(Me.btnSelectionAll, "「全正答率」を対象に、入力された範囲で復習を行います。")
        Me.btnSelectionAll.UseVisualStyleBackColor = false
        '
        'btnSelectionRoom
        '
        Me.btnSelectionRoom.BackColor = System.Drawing.Color.MidnightBlue
        Me.btnSelectionRoom.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSelectionRoom.ForeColor = System.Drawing.Color.White
        Me.btnSelectionRoom.Location = New System.Drawing.Point(86, 0)
        Me.btnSelectionRoom.Name = "btnSelectionRoom"
        Me.btnSelectionRoom.Size = New System.Drawing.Size(82, 60)
        Me.btnSelectionRoom.TabIndex = 1
        Me.btnSelectionRoom.Text = "教室" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "全体"
        Me.tt.SetToolTip(Me.btnSelectionRoom, "「正答率」を対象に、入力された範囲で復習を行います。")
        Me.btnSelectionRoom.UseVisualStyleBackColor = false
        '
        'btnSelectionBoth
        '
        Me.btnSelectionBoth.BackColor = System.Drawing.Color.MidnightBlue
        Me.btnSelectionBoth.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSelectionBoth.ForeColor = System.Drawing.Color.White
        Me.btnSelectionBoth.Location = New System.Drawing.Point(287, 22)
        Me.btnSelectionBoth.Name = "btnSelectionBoth"
        Me.btnSelectionBoth.Size = New System.Drawing.Size(1, 60)
        Me.btnSelectionBoth.TabIndex = 2
        Me.btnSelectionBoth.Text = "両方"
        Me.tt.SetToolTip(Me.btnSelectionBoth, "「全正答率」と「正答率」の両方を対象に、入力された範囲で復習を行います。")
        Me.btnSelectionBoth.UseVisualStyleBackColor = false
        Me.btnSelectionBoth.Visible = false
        '
        'Label7
        '
        Me.Label7.AutoSize = true
        Me.Label7.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.Label7.Location = New System.Drawing.Point(216, 43)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(66, 19)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "％以下"
        '
        'numResultTo
        '
        Me.numResultTo.BackColor = System.Drawing.SystemColors.Window
        Me.numResultTo.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.numResultTo.IsFocusNextByEnter = false
        Me.numResultTo.IsInputRequired = false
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
        Me.Label1.AutoSize = true
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.Label1.Location = New System.Drawing.Point(75, 43)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 19)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "％以上"
        '
        'numResultFrom
        '
        Me.numResultFrom.BackColor = System.Drawing.SystemColors.Window
        Me.numResultFrom.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.numResultFrom.IsFocusNextByEnter = false
        Me.numResultFrom.IsInputRequired = false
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
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.MidnightBlue
        Me.pnlMain.Controls.Add(Me.pnlPrintMain)
        Me.pnlMain.Controls.Add(Me.splt)
        Me.pnlMain.Controls.Add(Me.pnlResultMain)
        Me.pnlMain.Controls.Add(Me.pnlPrintBottom)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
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
        Me.dgvPrint.AllowUserToAddRows = false
        Me.dgvPrint.AllowUserToDeleteRows = false
        Me.dgvPrint.AllowUserToResizeColumns = false
        Me.dgvPrint.AllowUserToResizeRows = false
        Me.dgvPrint.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvPrint.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgvPrint.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPrint.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colPrintTestCode, Me.colPrintTestName, Me.colPrintCheck, Me.colPrintSectionName, Me.colPrintQuestionName})
        Me.dgvPrint.ContextMenuStrip = Me.cmnu
        Me.dgvPrint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvPrint.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvPrint.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.dgvPrint.Location = New System.Drawing.Point(0, 64)
        Me.dgvPrint.MultiSelect = false
        Me.dgvPrint.Name = "dgvPrint"
        Me.dgvPrint.RowHeadersVisible = false
        Me.dgvPrint.RowTemplate.Height = 30
        Me.dgvPrint.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvPrint.Size = New System.Drawing.Size(674, 472)
        Me.dgvPrint.TabIndex = 3
        Me.tt.SetToolTip(Me.dgvPrint, "テストおよびフィードバック学習の一覧です。")
        '
        'colPrintTestCode
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.colPrintTestCode.DefaultCellStyle = DataGridViewCellStyle1
        Me.colPrintTestCode.HeaderText = "大問"
        Me.colPrintTestCode.Name = "colPrintTestCode"
        Me.colPrintTestCode.ReadOnly = true
        Me.colPrintTestCode.Width = 58
        '
        'colPrintTestName
        '
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.colPrintTestName.DefaultCellStyle = DataGridViewCellStyle2
        Me.colPrintTestName.HeaderText = "領域名"
        Me.colPrintTestName.Name = "colPrintTestName"
        Me.colPrintTestName.ReadOnly = true
        Me.colPrintTestName.Width = 71
        '
        'colPrintCheck
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        DataGridViewCellStyle3.NullValue = false
        Me.colPrintCheck.DefaultCellStyle = DataGridViewCellStyle3
        Me.colPrintCheck.HeaderText = "印刷"
        Me.colPrintCheck.Name = "colPrintCheck"
        Me.colPrintCheck.Width = 39
        '
        'colPrintSectionName
        '
        DataGridViewCellStyle4.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.colPrintSectionName.DefaultCellStyle = DataGridViewCellStyle4
        Me.colPrintSectionName.HeaderText = "単元"
        Me.colPrintSectionName.Name = "colPrintSectionName"
        Me.colPrintSectionName.ReadOnly = true
        Me.colPrintSectionName.Width = 58
        '
        'colPrintQuestionName
        '
        Me.colPrintQuestionName.HeaderText = "プリント"
        Me.colPrintQuestionName.Name = "colPrintQuestionName"
        Me.colPrintQuestionName.ReadOnly = true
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
        Me.lblTitleFeedback.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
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
        Me.lblTitleTest.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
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
        Me.Label2.Text = "復習したいプリントにチェックを入れてください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "選択され"& _ 
            "て色がついたプリントを、画面で確認することができます。"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.MidnightBlue
        Me.Label11.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label11.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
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
        Me.splt.TabStop = false
        '
        'pnlResultMain
        '
        Me.pnlResultMain.BackColor = System.Drawing.Color.MidnightBlue
        Me.pnlResultMain.Controls.Add(Me.dgvResult)
        Me.pnlResultMain.Controls.Add(Me.pnlMainResultHead)
        Me.pnlResultMain.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlResultMain.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.pnlResultMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlResultMain.Name = "pnlResultMain"
        Me.pnlResultMain.Size = New System.Drawing.Size(520, 536)
        Me.pnlResultMain.TabIndex = 0
        '
        'dgvResult
        '
        Me.dgvResult.AllowUserToAddRows = false
        Me.dgvResult.AllowUserToDeleteRows = false
        Me.dgvResult.AllowUserToResizeColumns = false
        Me.dgvResult.AllowUserToResizeRows = false
        Me.dgvResult.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvResult.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgvResult.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvResult.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvResult.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colResultNo, Me.colQuestionName, Me.colResultName, Me.colAllResultRate, Me.colResultRate, Me.colResultSymbol, Me.colFeedBack})
        Me.dgvResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvResult.GridColor = System.Drawing.Color.CadetBlue
        Me.dgvResult.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.dgvResult.Location = New System.Drawing.Point(0, 39)
        Me.dgvResult.Name = "dgvResult"
        Me.dgvResult.RowHeadersVisible = false
        Me.dgvResult.RowTemplate.Height = 30
        Me.dgvResult.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvResult.Size = New System.Drawing.Size(520, 497)
        Me.dgvResult.TabIndex = 0
        Me.tt.SetToolTip(Me.dgvResult, "テストの結果一覧です。")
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
        Me.Label9.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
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
        Me.numPrintCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.numPrintCount.BackColor = System.Drawing.SystemColors.Window
        Me.numPrintCount.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.numPrintCount.IsFocusNextByEnter = false
        Me.numPrintCount.IsInputRequired = false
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
        Me.chkPrintName.AutoSize = true
        Me.chkPrintName.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkPrintName.ForeColor = System.Drawing.Color.White
        Me.chkPrintName.Location = New System.Drawing.Point(0, 0)
        Me.chkPrintName.Name = "chkPrintName"
        Me.chkPrintName.Size = New System.Drawing.Size(122, 55)
        Me.chkPrintName.TabIndex = 0
        Me.chkPrintName.Text = "生徒名を印字する"
        Me.tt.SetToolTip(Me.chkPrintName, "復習プリントに生徒名を印字する場合、チェックを入れてください。")
        Me.chkPrintName.UseVisualStyleBackColor = true
        Me.chkPrintName.Visible = false
        '
        'btnPrintAll
        '
        Me.btnPrintAll.BackColor = System.Drawing.Color.Silver
        Me.btnPrintAll.ContextMenuStrip = Me.cmnPrint
        Me.btnPrintAll.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnPrintAll.Font = New System.Drawing.Font("MS UI Gothic", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.btnPrintAll.ForeColor = System.Drawing.Color.DarkBlue
        Me.btnPrintAll.Location = New System.Drawing.Point(821, 0)
        Me.btnPrintAll.Margin = New System.Windows.Forms.Padding(2)
        Me.btnPrintAll.Name = "btnPrintAll"
        Me.btnPrintAll.Size = New System.Drawing.Size(127, 55)
        Me.btnPrintAll.TabIndex = 1
        Me.btnPrintAll.Text = "印刷する"
        Me.tt.SetToolTip(Me.btnPrintAll, "選ばれているプリントを印刷します。")
        Me.btnPrintAll.UseVisualStyleBackColor = false
        '
        'btnPrintPreview
        '
        Me.btnPrintPreview.BackColor = System.Drawing.Color.Silver
        Me.btnPrintPreview.ContextMenuStrip = Me.cmnPreview
        Me.btnPrintPreview.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnPrintPreview.Font = New System.Drawing.Font("MS UI Gothic", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.btnPrintPreview.ForeColor = System.Drawing.Color.DarkBlue
        Me.btnPrintPreview.Location = New System.Drawing.Point(948, 0)
        Me.btnPrintPreview.Margin = New System.Windows.Forms.Padding(2)
        Me.btnPrintPreview.Name = "btnPrintPreview"
        Me.btnPrintPreview.Size = New System.Drawing.Size(127, 55)
        Me.btnPrintPreview.TabIndex = 2
        Me.btnPrintPreview.Text = "プリントの内容を見る"
        Me.tt.SetToolTip(Me.btnPrintPreview, "プリントの内容を画面に表示します。")
        Me.btnPrintPreview.UseVisualStyleBackColor = false
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.Silver
        Me.btnClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnClose.Font = New System.Drawing.Font("MS UI Gothic", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.DarkBlue
        Me.btnClose.Location = New System.Drawing.Point(1075, 0)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(2)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(127, 55)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "戻る"
        Me.tt.SetToolTip(Me.btnClose, "前の画面に戻ります。")
        Me.btnClose.UseVisualStyleBackColor = false
        '
        'ss
        '
        Me.ss.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.sBar, Me.tsl})
        Me.ss.Location = New System.Drawing.Point(0, 676)
        Me.ss.Name = "ss"
        Me.ss.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        Me.ss.Size = New System.Drawing.Size(1202, 22)
        Me.ss.TabIndex = 3
        Me.ss.Text = "StatusStrip1"
        '
        'sBar
        '
        Me.sBar.BackColor = System.Drawing.SystemColors.Control
        Me.sBar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.sBar.Name = "sBar"
        Me.sBar.Size = New System.Drawing.Size(100, 16)
        '
        'tsl
        '
        Me.tsl.Name = "tsl"
        Me.tsl.Size = New System.Drawing.Size(0, 17)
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
        'colResultNo
        '
        Me.colResultNo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.colResultNo.DefaultCellStyle = DataGridViewCellStyle5
        Me.colResultNo.HeaderText = "大問"
        Me.colResultNo.Name = "colResultNo"
        Me.colResultNo.ReadOnly = true
        Me.colResultNo.Width = 58
        '
        'colQuestionName
        '
        Me.colQuestionName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.colQuestionName.DefaultCellStyle = DataGridViewCellStyle6
        Me.colQuestionName.HeaderText = "小問"
        Me.colQuestionName.Name = "colQuestionName"
        Me.colQuestionName.ReadOnly = true
        Me.colQuestionName.Width = 58
        '
        'colResultName
        '
        Me.colResultName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.colResultName.DefaultCellStyle = DataGridViewCellStyle7
        Me.colResultName.HeaderText = "領域名"
        Me.colResultName.Name = "colResultName"
        Me.colResultName.ReadOnly = true
        Me.colResultName.Width = 71
        '
        'colAllResultRate
        '
        Me.colAllResultRate.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle8.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.colAllResultRate.DefaultCellStyle = DataGridViewCellStyle8
        Me.colAllResultRate.HeaderText = "全体正答率"
        Me.colAllResultRate.Name = "colAllResultRate"
        Me.colAllResultRate.ReadOnly = true
        Me.colAllResultRate.Width = 97
        '
        'colResultRate
        '
        Me.colResultRate.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle9.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.colResultRate.DefaultCellStyle = DataGridViewCellStyle9
        Me.colResultRate.HeaderText = "校内正答率"
        Me.colResultRate.Name = "colResultRate"
        Me.colResultRate.ReadOnly = true
        Me.colResultRate.Width = 97
        '
        'colResultSymbol
        '
        Me.colResultSymbol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle10.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.colResultSymbol.DefaultCellStyle = DataGridViewCellStyle10
        Me.colResultSymbol.HeaderText = "正誤"
        Me.colResultSymbol.Name = "colResultSymbol"
        Me.colResultSymbol.ReadOnly = true
        Me.colResultSymbol.Width = 58
        '
        'colFeedBack
        '
        Me.colFeedBack.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colFeedBack.HeaderText = "復習する"
        Me.colFeedBack.Name = "colFeedBack"
        Me.colFeedBack.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colFeedBack.Width = 60
        '
        'frmFBAll
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 12!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.MidnightBlue
        Me.ClientSize = New System.Drawing.Size(1202, 698)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlHead)
        Me.Controls.Add(Me.ss)
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1210, 725)
        Me.Name = "frmFBAll"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "全体・クラスでの復習"
        Me.pnlHead.ResumeLayout(false)
        Me.grpTestName.ResumeLayout(false)
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox1.PerformLayout
        Me.pnlAutoSelection.ResumeLayout(false)
        CType(Me.numResultTo,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.numResultFrom,System.ComponentModel.ISupportInitialize).EndInit
        Me.pnlMain.ResumeLayout(false)
        Me.pnlPrintMain.ResumeLayout(false)
        CType(Me.dgvPrint,System.ComponentModel.ISupportInitialize).EndInit
        Me.cmnu.ResumeLayout(false)
        Me.pnlPrintMainHead.ResumeLayout(false)
        Me.pnlMainPrintHead.ResumeLayout(false)
        Me.pnlResultMain.ResumeLayout(false)
        CType(Me.dgvResult,System.ComponentModel.ISupportInitialize).EndInit
        Me.pnlMainResultHead.ResumeLayout(false)
        Me.pnlPrintBottom.ResumeLayout(false)
        Me.pnlPrintCount.ResumeLayout(false)
        Me.pnlPrintConfig.ResumeLayout(false)
        Me.pnlPrintConfig.PerformLayout
        CType(Me.numPrintCount,System.ComponentModel.ISupportInitialize).EndInit
        Me.ss.ResumeLayout(false)
        Me.ss.PerformLayout
        Me.cmnPreview.ResumeLayout(false)
        Me.cmnPrint.ResumeLayout(false)
        Me.ResumeLayout(false)
        Me.PerformLayout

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
    Friend WithEvents colPrintTestCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPrintTestName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPrintCheck As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colPrintSectionName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPrintQuestionName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents pnlAutoSelection As System.Windows.Forms.Panel
    Friend WithEvents btnSelectionBoth As System.Windows.Forms.Button
    Friend WithEvents btnSelectionRoom As System.Windows.Forms.Button
    Friend WithEvents btnSelectionAll As System.Windows.Forms.Button
    Friend WithEvents colResultNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colQuestionName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colResultName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAllResultRate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colResultRate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colResultSymbol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFeedBack As System.Windows.Forms.DataGridViewCheckBoxColumn
End Class
