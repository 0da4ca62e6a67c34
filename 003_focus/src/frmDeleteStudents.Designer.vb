<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDeleteStudents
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDeleteStudents))
        Me.lst = New System.Windows.Forms.ListView()
        Me.colDummy = New System.Windows.Forms.ColumnHeader()
        Me.colSchLvl = New System.Windows.Forms.ColumnHeader()
        Me.colClass = New System.Windows.Forms.ColumnHeader()
        Me.colStNo = New System.Windows.Forms.ColumnHeader()
        Me.colStName = New System.Windows.Forms.ColumnHeader()
        Me.colActive = New System.Windows.Forms.ColumnHeader()
        Me.tip = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnClose = New lsImageButton.lsImageButton()
        Me.btnDelete = New lsImageButton.lsImageButton()
        Me.pnlButton = New System.Windows.Forms.Panel()
        Me.flpButton = New System.Windows.Forms.FlowLayoutPanel()
        Me.ss = New System.Windows.Forms.StatusStrip()
        Me.tsl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnlButton.SuspendLayout()
        Me.flpButton.SuspendLayout()
        Me.ss.SuspendLayout()
        Me.SuspendLayout()
        '
        'lst
        '
        Me.lst.CheckBoxes = True
        Me.lst.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colDummy, Me.colSchLvl, Me.colClass, Me.colStNo, Me.colStName, Me.colActive})
        Me.lst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lst.FullRowSelect = True
        Me.lst.GridLines = True
        Me.lst.HideSelection = False
        Me.lst.Location = New System.Drawing.Point(0, 0)
        Me.lst.Name = "lst"
        Me.lst.Size = New System.Drawing.Size(412, 387)
        Me.lst.TabIndex = 0
        Me.lst.UseCompatibleStateImageBehavior = False
        Me.lst.View = System.Windows.Forms.View.Details
        '
        'colDummy
        '
        Me.colDummy.Text = ""
        Me.colDummy.Width = 0
        '
        'colSchLvl
        '
        Me.colSchLvl.Text = "学年"
        '
        'colClass
        '
        Me.colClass.Text = "クラス"
        '
        'colStNo
        '
        Me.colStNo.Text = "席番"
        Me.colStNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colStNo.Width = 75
        '
        'colStName
        '
        Me.colStName.Text = "氏名"
        Me.colStName.Width = 160
        '
        'colActive
        '
        Me.colActive.Text = "受講中"
        '
        'btnClose
        '
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(309, 0)
        Me.btnClose.lsLeavedImage = CType(resources.GetObject("btnClose.lsLeavedImage"), System.Drawing.Image)
        Me.btnClose.lsMouseOverImage = CType(resources.GetObject("btnClose.lsMouseOverImage"), System.Drawing.Image)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(0)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(99, 53)
        Me.btnClose.TabIndex = 0
        Me.tip.SetToolTip(Me.btnClose, "この画面を閉じます。")
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Enabled = False
        Me.btnDelete.FlatAppearance.BorderSize = 0
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDelete.Image = CType(resources.GetObject("btnDelete.Image"), System.Drawing.Image)
        Me.btnDelete.Location = New System.Drawing.Point(210, 0)
        Me.btnDelete.lsLeavedImage = CType(resources.GetObject("btnDelete.lsLeavedImage"), System.Drawing.Image)
        Me.btnDelete.lsMouseOverImage = CType(resources.GetObject("btnDelete.lsMouseOverImage"), System.Drawing.Image)
        Me.btnDelete.Margin = New System.Windows.Forms.Padding(0)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(99, 53)
        Me.btnDelete.TabIndex = 4
        Me.tip.SetToolTip(Me.btnDelete, "選択された成績を削除します。")
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'pnlButton
        '
        Me.pnlButton.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlButton.Controls.Add(Me.flpButton)
        Me.pnlButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButton.Location = New System.Drawing.Point(0, 387)
        Me.pnlButton.Name = "pnlButton"
        Me.pnlButton.Size = New System.Drawing.Size(412, 57)
        Me.pnlButton.TabIndex = 1
        '
        'flpButton
        '
        Me.flpButton.BackColor = System.Drawing.Color.MidnightBlue
        Me.flpButton.Controls.Add(Me.btnClose)
        Me.flpButton.Controls.Add(Me.btnDelete)
        Me.flpButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpButton.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.flpButton.Location = New System.Drawing.Point(0, 0)
        Me.flpButton.Margin = New System.Windows.Forms.Padding(0)
        Me.flpButton.Name = "flpButton"
        Me.flpButton.Size = New System.Drawing.Size(408, 53)
        Me.flpButton.TabIndex = 0
        '
        'ss
        '
        Me.ss.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsl})
        Me.ss.Location = New System.Drawing.Point(0, 444)
        Me.ss.Name = "ss"
        Me.ss.Size = New System.Drawing.Size(412, 22)
        Me.ss.TabIndex = 2
        Me.ss.Text = "StatusStrip1"
        '
        'tsl
        '
        Me.tsl.Name = "tsl"
        Me.tsl.Size = New System.Drawing.Size(0, 17)
        '
        'frmDeleteStudents
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(412, 466)
        Me.Controls.Add(Me.lst)
        Me.Controls.Add(Me.pnlButton)
        Me.Controls.Add(Me.ss)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(420, 500)
        Me.Name = "frmDeleteStudents"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "生徒情報の削除"
        Me.pnlButton.ResumeLayout(False)
        Me.flpButton.ResumeLayout(False)
        Me.ss.ResumeLayout(False)
        Me.ss.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lst As System.Windows.Forms.ListView
    Friend WithEvents colDummy As System.Windows.Forms.ColumnHeader
    Friend WithEvents colStNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents colStName As System.Windows.Forms.ColumnHeader
    Friend WithEvents tip As System.Windows.Forms.ToolTip
    Friend WithEvents pnlButton As System.Windows.Forms.Panel
    Friend WithEvents flpButton As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnClose As lsImageButton.lsImageButton
    Friend WithEvents colSchLvl As System.Windows.Forms.ColumnHeader
    Friend WithEvents colActive As System.Windows.Forms.ColumnHeader
    Friend WithEvents ss As System.Windows.Forms.StatusStrip
    Friend WithEvents tsl As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnDelete As lsImageButton.lsImageButton
    Friend WithEvents colClass As System.Windows.Forms.ColumnHeader
End Class
