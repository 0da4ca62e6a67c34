<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintHistory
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintHistory))
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.lst = New lsListView.lsListView()
        Me.colCheck = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colDate = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colSubject = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colSch = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colDivision = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colSectionCode = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colSectionName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colQuestion = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colPrintPages = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colTargetSch = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colTargetLvl = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colStName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colTeacherName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.iList = New System.Windows.Forms.ImageList(Me.components)
        Me.btnDateOrder = New System.Windows.Forms.Button()
        Me.btnCurMonth = New System.Windows.Forms.Button()
        Me.btnPriMonth = New System.Windows.Forms.Button()
        Me.flpDate = New System.Windows.Forms.FlowLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtpMonth = New System.Windows.Forms.DateTimePicker()
        Me.lblDummy = New System.Windows.Forms.Label()
        Me.btnClassOrder = New System.Windows.Forms.Button()
        Me.flpSch = New System.Windows.Forms.FlowLayoutPanel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbSch = New System.Windows.Forms.ComboBox()
        Me.flpClass = New System.Windows.Forms.FlowLayoutPanel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbClass = New System.Windows.Forms.ComboBox()
        Me.pnlHead = New System.Windows.Forms.Panel()
        Me.FlowLayoutPanel2 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbTeacher = New System.Windows.Forms.ComboBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbStudent = New System.Windows.Forms.ComboBox()
        Me.pnlMain.SuspendLayout()
        Me.flpDate.SuspendLayout()
        Me.flpSch.SuspendLayout()
        Me.flpClass.SuspendLayout()
        Me.pnlHead.SuspendLayout()
        Me.FlowLayoutPanel2.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.SkyBlue
        Me.pnlMain.Controls.Add(Me.lst)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 74)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Padding = New System.Windows.Forms.Padding(5)
        Me.pnlMain.Size = New System.Drawing.Size(1112, 492)
        Me.pnlMain.TabIndex = 1
        '
        'lst
        '
        Me.lst.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colCheck, Me.colDate, Me.colSubject, Me.colSch, Me.colDivision, Me.colSectionCode, Me.colSectionName, Me.colQuestion, Me.colPrintPages, Me.colTargetSch, Me.colTargetLvl, Me.colStName, Me.colTeacherName})
        Me.lst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lst.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lst.FullRowSelect = True
        Me.lst.GridLines = True
        Me.lst.HideSelection = False
        Me.lst.IsProcessing = False
        Me.lst.Location = New System.Drawing.Point(5, 5)
        Me.lst.Name = "lst"
        Me.lst.Size = New System.Drawing.Size(1102, 482)
        Me.lst.SmallImageList = Me.iList
        Me.lst.TabIndex = 0
        Me.lst.UseCompatibleStateImageBehavior = False
        Me.lst.View = System.Windows.Forms.View.Details
        '
        'colCheck
        '
        Me.colCheck.Text = ""
        Me.colCheck.Width = 25
        '
        'colDate
        '
        Me.colDate.Text = "印刷日"
        Me.colDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colDate.Width = 89
        '
        'colSubject
        '
        Me.colSubject.Text = "教科"
        '
        'colSch
        '
        Me.colSch.Text = "学年"
        '
        'colDivision
        '
        Me.colDivision.Text = "種別"
        '
        'colSectionCode
        '
        Me.colSectionCode.Text = "No"
        '
        'colSectionName
        '
        Me.colSectionName.Text = "単元"
        '
        'colQuestion
        '
        Me.colQuestion.Text = "プリント"
        '
        'colPrintPages
        '
        Me.colPrintPages.Text = "印刷枚数"
        Me.colPrintPages.Width = 79
        '
        'colTargetSch
        '
        Me.colTargetSch.Text = "学年"
        '
        'colTargetLvl
        '
        Me.colTargetLvl.Text = "組"
        '
        'colStName
        '
        Me.colStName.Text = "個人"
        '
        'colTeacherName
        '
        Me.colTeacherName.Text = "教師"
        '
        'iList
        '
        Me.iList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.iList.ImageSize = New System.Drawing.Size(16, 30)
        Me.iList.TransparentColor = System.Drawing.Color.Transparent
        '
        'btnDateOrder
        '
        Me.btnDateOrder.BackColor = System.Drawing.Color.Silver
        Me.btnDateOrder.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnDateOrder.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDateOrder.ForeColor = System.Drawing.Color.DarkBlue
        Me.btnDateOrder.Location = New System.Drawing.Point(0, 0)
        Me.btnDateOrder.Name = "btnDateOrder"
        Me.btnDateOrder.Size = New System.Drawing.Size(114, 74)
        Me.btnDateOrder.TabIndex = 0
        Me.btnDateOrder.Text = "日付順"
        Me.btnDateOrder.UseVisualStyleBackColor = False
        '
        'btnCurMonth
        '
        Me.btnCurMonth.BackColor = System.Drawing.Color.Silver
        Me.btnCurMonth.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnCurMonth.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCurMonth.ForeColor = System.Drawing.Color.DarkBlue
        Me.btnCurMonth.Location = New System.Drawing.Point(114, 0)
        Me.btnCurMonth.Name = "btnCurMonth"
        Me.btnCurMonth.Size = New System.Drawing.Size(62, 74)
        Me.btnCurMonth.TabIndex = 1
        Me.btnCurMonth.Text = "今月"
        Me.btnCurMonth.UseVisualStyleBackColor = False
        '
        'btnPriMonth
        '
        Me.btnPriMonth.BackColor = System.Drawing.Color.Silver
        Me.btnPriMonth.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnPriMonth.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPriMonth.ForeColor = System.Drawing.Color.DarkBlue
        Me.btnPriMonth.Location = New System.Drawing.Point(176, 0)
        Me.btnPriMonth.Name = "btnPriMonth"
        Me.btnPriMonth.Size = New System.Drawing.Size(62, 74)
        Me.btnPriMonth.TabIndex = 2
        Me.btnPriMonth.Text = "先月"
        Me.btnPriMonth.UseVisualStyleBackColor = False
        '
        'flpDate
        '
        Me.flpDate.BackColor = System.Drawing.Color.MidnightBlue
        Me.flpDate.Controls.Add(Me.Label1)
        Me.flpDate.Controls.Add(Me.dtpMonth)
        Me.flpDate.Dock = System.Windows.Forms.DockStyle.Left
        Me.flpDate.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.flpDate.Location = New System.Drawing.Point(238, 0)
        Me.flpDate.Name = "flpDate"
        Me.flpDate.Padding = New System.Windows.Forms.Padding(3)
        Me.flpDate.Size = New System.Drawing.Size(147, 74)
        Me.flpDate.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(6, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(3)
        Me.Label1.Size = New System.Drawing.Size(72, 25)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "月指定"
        '
        'dtpMonth
        '
        Me.dtpMonth.CustomFormat = "yyyy年MM月"
        Me.dtpMonth.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dtpMonth.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpMonth.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.dtpMonth.Location = New System.Drawing.Point(6, 31)
        Me.dtpMonth.Name = "dtpMonth"
        Me.dtpMonth.ShowUpDown = True
        Me.dtpMonth.Size = New System.Drawing.Size(133, 26)
        Me.dtpMonth.TabIndex = 1
        '
        'lblDummy
        '
        Me.lblDummy.BackColor = System.Drawing.Color.MidnightBlue
        Me.lblDummy.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblDummy.Location = New System.Drawing.Point(385, 0)
        Me.lblDummy.Name = "lblDummy"
        Me.lblDummy.Size = New System.Drawing.Size(78, 74)
        Me.lblDummy.TabIndex = 4
        '
        'btnClassOrder
        '
        Me.btnClassOrder.BackColor = System.Drawing.Color.Silver
        Me.btnClassOrder.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnClassOrder.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClassOrder.ForeColor = System.Drawing.Color.DarkBlue
        Me.btnClassOrder.Location = New System.Drawing.Point(463, 0)
        Me.btnClassOrder.Name = "btnClassOrder"
        Me.btnClassOrder.Size = New System.Drawing.Size(114, 74)
        Me.btnClassOrder.TabIndex = 5
        Me.btnClassOrder.Text = "クラス順"
        Me.btnClassOrder.UseVisualStyleBackColor = False
        '
        'flpSch
        '
        Me.flpSch.BackColor = System.Drawing.Color.MidnightBlue
        Me.flpSch.Controls.Add(Me.Label2)
        Me.flpSch.Controls.Add(Me.cmbSch)
        Me.flpSch.Dock = System.Windows.Forms.DockStyle.Left
        Me.flpSch.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.flpSch.Location = New System.Drawing.Point(577, 0)
        Me.flpSch.Name = "flpSch"
        Me.flpSch.Padding = New System.Windows.Forms.Padding(3)
        Me.flpSch.Size = New System.Drawing.Size(133, 74)
        Me.flpSch.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(6, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Padding = New System.Windows.Forms.Padding(3)
        Me.Label2.Size = New System.Drawing.Size(53, 25)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "学年"
        '
        'cmbSch
        '
        Me.cmbSch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSch.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbSch.FormattingEnabled = True
        Me.cmbSch.Location = New System.Drawing.Point(6, 31)
        Me.cmbSch.Name = "cmbSch"
        Me.cmbSch.Size = New System.Drawing.Size(121, 27)
        Me.cmbSch.TabIndex = 1
        '
        'flpClass
        '
        Me.flpClass.BackColor = System.Drawing.Color.MidnightBlue
        Me.flpClass.Controls.Add(Me.Label3)
        Me.flpClass.Controls.Add(Me.cmbClass)
        Me.flpClass.Dock = System.Windows.Forms.DockStyle.Left
        Me.flpClass.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.flpClass.ForeColor = System.Drawing.Color.OldLace
        Me.flpClass.Location = New System.Drawing.Point(710, 0)
        Me.flpClass.Name = "flpClass"
        Me.flpClass.Padding = New System.Windows.Forms.Padding(3)
        Me.flpClass.Size = New System.Drawing.Size(133, 74)
        Me.flpClass.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(6, 3)
        Me.Label3.Name = "Label3"
        Me.Label3.Padding = New System.Windows.Forms.Padding(3)
        Me.Label3.Size = New System.Drawing.Size(34, 25)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "組"
        '
        'cmbClass
        '
        Me.cmbClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbClass.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbClass.FormattingEnabled = True
        Me.cmbClass.Location = New System.Drawing.Point(6, 31)
        Me.cmbClass.Name = "cmbClass"
        Me.cmbClass.Size = New System.Drawing.Size(121, 27)
        Me.cmbClass.TabIndex = 1
        '
        'pnlHead
        '
        Me.pnlHead.BackColor = System.Drawing.Color.MidnightBlue
        Me.pnlHead.Controls.Add(Me.FlowLayoutPanel2)
        Me.pnlHead.Controls.Add(Me.FlowLayoutPanel1)
        Me.pnlHead.Controls.Add(Me.flpClass)
        Me.pnlHead.Controls.Add(Me.flpSch)
        Me.pnlHead.Controls.Add(Me.btnClassOrder)
        Me.pnlHead.Controls.Add(Me.lblDummy)
        Me.pnlHead.Controls.Add(Me.flpDate)
        Me.pnlHead.Controls.Add(Me.btnPriMonth)
        Me.pnlHead.Controls.Add(Me.btnCurMonth)
        Me.pnlHead.Controls.Add(Me.btnDateOrder)
        Me.pnlHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHead.Location = New System.Drawing.Point(0, 0)
        Me.pnlHead.Name = "pnlHead"
        Me.pnlHead.Size = New System.Drawing.Size(1112, 74)
        Me.pnlHead.TabIndex = 0
        '
        'FlowLayoutPanel2
        '
        Me.FlowLayoutPanel2.BackColor = System.Drawing.Color.MidnightBlue
        Me.FlowLayoutPanel2.Controls.Add(Me.Label5)
        Me.FlowLayoutPanel2.Controls.Add(Me.cmbTeacher)
        Me.FlowLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.FlowLayoutPanel2.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowLayoutPanel2.ForeColor = System.Drawing.Color.OldLace
        Me.FlowLayoutPanel2.Location = New System.Drawing.Point(976, 0)
        Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
        Me.FlowLayoutPanel2.Padding = New System.Windows.Forms.Padding(3)
        Me.FlowLayoutPanel2.Size = New System.Drawing.Size(133, 74)
        Me.FlowLayoutPanel2.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.MidnightBlue
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(6, 3)
        Me.Label5.Name = "Label5"
        Me.Label5.Padding = New System.Windows.Forms.Padding(3)
        Me.Label5.Size = New System.Drawing.Size(53, 25)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "先生"
        '
        'cmbTeacher
        '
        Me.cmbTeacher.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTeacher.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbTeacher.FormattingEnabled = True
        Me.cmbTeacher.Location = New System.Drawing.Point(6, 31)
        Me.cmbTeacher.Name = "cmbTeacher"
        Me.cmbTeacher.Size = New System.Drawing.Size(121, 27)
        Me.cmbTeacher.TabIndex = 1
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.BackColor = System.Drawing.Color.MidnightBlue
        Me.FlowLayoutPanel1.Controls.Add(Me.Label4)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmbStudent)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(843, 0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Padding = New System.Windows.Forms.Padding(3)
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(133, 74)
        Me.FlowLayoutPanel1.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.MidnightBlue
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(6, 3)
        Me.Label4.Name = "Label4"
        Me.Label4.Padding = New System.Windows.Forms.Padding(3)
        Me.Label4.Size = New System.Drawing.Size(53, 25)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "生徒"
        '
        'cmbStudent
        '
        Me.cmbStudent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStudent.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbStudent.FormattingEnabled = True
        Me.cmbStudent.Location = New System.Drawing.Point(6, 31)
        Me.cmbStudent.Name = "cmbStudent"
        Me.cmbStudent.Size = New System.Drawing.Size(121, 27)
        Me.cmbStudent.TabIndex = 1
        '
        'frmPrintHistory
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.RoyalBlue
        Me.ClientSize = New System.Drawing.Size(1112, 566)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlHead)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1120, 600)
        Me.Name = "frmPrintHistory"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "印刷一覧"
        Me.pnlMain.ResumeLayout(False)
        Me.flpDate.ResumeLayout(False)
        Me.flpDate.PerformLayout()
        Me.flpSch.ResumeLayout(False)
        Me.flpSch.PerformLayout()
        Me.flpClass.ResumeLayout(False)
        Me.flpClass.PerformLayout()
        Me.pnlHead.ResumeLayout(False)
        Me.FlowLayoutPanel2.ResumeLayout(False)
        Me.FlowLayoutPanel2.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents lst As lsListView.lsListView
    Friend WithEvents colCheck As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents colSubject As System.Windows.Forms.ColumnHeader
    Friend WithEvents colSch As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDivision As System.Windows.Forms.ColumnHeader
    Friend WithEvents colSectionCode As System.Windows.Forms.ColumnHeader
    Friend WithEvents colSectionName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colQuestion As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTargetSch As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTargetLvl As System.Windows.Forms.ColumnHeader
    Friend WithEvents colStName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTeacherName As System.Windows.Forms.ColumnHeader
    Friend WithEvents iList As System.Windows.Forms.ImageList
    Friend WithEvents btnDateOrder As System.Windows.Forms.Button
    Friend WithEvents btnCurMonth As System.Windows.Forms.Button
    Friend WithEvents btnPriMonth As System.Windows.Forms.Button
    Friend WithEvents flpDate As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtpMonth As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDummy As System.Windows.Forms.Label
    Friend WithEvents btnClassOrder As System.Windows.Forms.Button
    Friend WithEvents flpSch As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbSch As System.Windows.Forms.ComboBox
    Friend WithEvents flpClass As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbClass As System.Windows.Forms.ComboBox
    Friend WithEvents pnlHead As System.Windows.Forms.Panel
    Friend WithEvents FlowLayoutPanel2 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbTeacher As System.Windows.Forms.ComboBox
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbStudent As System.Windows.Forms.ComboBox
    Friend WithEvents colPrintPages As System.Windows.Forms.ColumnHeader
End Class
