<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFBPersonStart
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFBPersonStart))
        Me.pnlFoot = New System.Windows.Forms.Panel()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.splt = New System.Windows.Forms.Splitter()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.iList = New System.Windows.Forms.ImageList(Me.components)
        Me.colClassSchLvl = New System.Windows.Forms.ColumnHeader()
        Me.pnlTest = New System.Windows.Forms.Panel()
        Me.lstTest = New lsListViewZweite.lsListViewZweite()
        Me.colTestDummy = New System.Windows.Forms.ColumnHeader()
        Me.colTestSchLvl = New System.Windows.Forms.ColumnHeader()
        Me.colTestSubject = New System.Windows.Forms.ColumnHeader()
        Me.colFeedbackName = New System.Windows.Forms.ColumnHeader()
        Me.pnlTestHead = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.colClassDummy = New System.Windows.Forms.ColumnHeader()
        Me.lstPerson = New lsListViewZweite.lsListViewZweite()
        Me.pnlPerson = New System.Windows.Forms.Panel()
        Me.pnlClassHead = New System.Windows.Forms.Panel()
        Me.btnSelectAll = New lsSelectAllButton.lsSelectAllButton()
        Me.LeftToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.RightToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.TopToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.BottomToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.pnlHead = New System.Windows.Forms.Panel()
        Me.lblGuide = New System.Windows.Forms.Label()
        Me.tt = New System.Windows.Forms.ToolTip(Me.components)
        Me.colPersonCode = New System.Windows.Forms.ColumnHeader()
        Me.colName = New System.Windows.Forms.ColumnHeader()
        Me.pnlFoot.SuspendLayout()
        Me.pnlTest.SuspendLayout()
        Me.pnlTestHead.SuspendLayout()
        Me.pnlPerson.SuspendLayout()
        Me.pnlClassHead.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.pnlHead.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlFoot
        '
        Me.pnlFoot.BackColor = System.Drawing.Color.MidnightBlue
        Me.pnlFoot.Controls.Add(Me.btnStart)
        Me.pnlFoot.Controls.Add(Me.btnCancel)
        Me.pnlFoot.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFoot.Location = New System.Drawing.Point(0, 521)
        Me.pnlFoot.Name = "pnlFoot"
        Me.pnlFoot.Size = New System.Drawing.Size(632, 52)
        Me.pnlFoot.TabIndex = 1
        '
        'btnStart
        '
        Me.btnStart.BackColor = System.Drawing.Color.Silver
        Me.btnStart.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnStart.ForeColor = System.Drawing.Color.DarkBlue
        Me.btnStart.Location = New System.Drawing.Point(420, 0)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(106, 52)
        Me.btnStart.TabIndex = 2
        Me.btnStart.Text = "始める(&S)"
        Me.tt.SetToolTip(Me.btnStart, "復習を開始します。")
        Me.btnStart.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.Silver
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnCancel.ForeColor = System.Drawing.Color.DarkBlue
        Me.btnCancel.Location = New System.Drawing.Point(526, 0)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(106, 52)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "閉じる(&C)"
        Me.tt.SetToolTip(Me.btnCancel, "メニュー画面に戻ります。")
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'splt
        '
        Me.splt.BackColor = System.Drawing.Color.MidnightBlue
        Me.splt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.splt.Location = New System.Drawing.Point(304, 60)
        Me.splt.Name = "splt"
        Me.splt.Size = New System.Drawing.Size(8, 461)
        Me.splt.TabIndex = 1
        Me.splt.TabStop = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Silver
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.DarkBlue
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Padding = New System.Windows.Forms.Padding(5)
        Me.Label3.Size = New System.Drawing.Size(77, 34)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "生徒"
        '
        'iList
        '
        Me.iList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.iList.ImageSize = New System.Drawing.Size(16, 30)
        Me.iList.TransparentColor = System.Drawing.Color.Transparent
        '
        'colClassSchLvl
        '
        Me.colClassSchLvl.Text = "学年"
        '
        'pnlTest
        '
        Me.pnlTest.Controls.Add(Me.lstTest)
        Me.pnlTest.Controls.Add(Me.pnlTestHead)
        Me.pnlTest.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlTest.Location = New System.Drawing.Point(0, 60)
        Me.pnlTest.Name = "pnlTest"
        Me.pnlTest.Size = New System.Drawing.Size(304, 461)
        Me.pnlTest.TabIndex = 0
        '
        'lstTest
        '
        Me.lstTest.BackColor = System.Drawing.SystemColors.Window
        Me.lstTest.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colTestDummy, Me.colTestSchLvl, Me.colTestSubject, Me.colFeedbackName})
        Me.lstTest.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstTest.FullRowSelect = True
        Me.lstTest.GridLines = True
        Me.lstTest.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstTest.HideSelection = False
        Me.lstTest.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.lstTest.IsProcessing = False
        Me.lstTest.Location = New System.Drawing.Point(0, 34)
        Me.lstTest.lvSorter = Nothing
        Me.lstTest.Name = "lstTest"
        Me.lstTest.Size = New System.Drawing.Size(304, 427)
        Me.lstTest.SmallImageList = Me.iList
        Me.lstTest.TabIndex = 0
        Me.tt.SetToolTip(Me.lstTest, "テストの結果一覧です")
        Me.lstTest.UseCompatibleStateImageBehavior = False
        Me.lstTest.View = System.Windows.Forms.View.Details
        '
        'colTestDummy
        '
        Me.colTestDummy.Text = ""
        Me.colTestDummy.Width = 25
        '
        'colTestSchLvl
        '
        Me.colTestSchLvl.Text = "学年"
        '
        'colTestSubject
        '
        Me.colTestSubject.Text = "科目"
        '
        'colFeedbackName
        '
        Me.colFeedbackName.Text = "テスト名"
        '
        'pnlTestHead
        '
        Me.pnlTestHead.BackColor = System.Drawing.Color.Silver
        Me.pnlTestHead.Controls.Add(Me.Label2)
        Me.pnlTestHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTestHead.Location = New System.Drawing.Point(0, 0)
        Me.pnlTestHead.Name = "pnlTestHead"
        Me.pnlTestHead.Size = New System.Drawing.Size(304, 34)
        Me.pnlTestHead.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Silver
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.DarkBlue
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Padding = New System.Windows.Forms.Padding(5)
        Me.Label2.Size = New System.Drawing.Size(104, 34)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "テスト"
        '
        'colClassDummy
        '
        Me.colClassDummy.Text = ""
        Me.colClassDummy.Width = 25
        '
        'lstPerson
        '
        Me.lstPerson.CheckBoxes = True
        Me.lstPerson.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colClassDummy, Me.colClassSchLvl, Me.colPersonCode, Me.colName})
        Me.lstPerson.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstPerson.FullRowSelect = True
        Me.lstPerson.GridLines = True
        Me.lstPerson.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstPerson.HideSelection = False
        Me.lstPerson.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.lstPerson.IsProcessing = False
        Me.lstPerson.Location = New System.Drawing.Point(0, 34)
        Me.lstPerson.lvSorter = Nothing
        Me.lstPerson.Name = "lstPerson"
        Me.lstPerson.Size = New System.Drawing.Size(320, 427)
        Me.lstPerson.SmallImageList = Me.iList
        Me.lstPerson.TabIndex = 0
        Me.tt.SetToolTip(Me.lstPerson, "選ばれたテストを行ったクラスの一覧です")
        Me.lstPerson.UseCompatibleStateImageBehavior = False
        Me.lstPerson.View = System.Windows.Forms.View.Details
        '
        'pnlPerson
        '
        Me.pnlPerson.Controls.Add(Me.lstPerson)
        Me.pnlPerson.Controls.Add(Me.pnlClassHead)
        Me.pnlPerson.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPerson.Location = New System.Drawing.Point(312, 60)
        Me.pnlPerson.Name = "pnlPerson"
        Me.pnlPerson.Size = New System.Drawing.Size(320, 461)
        Me.pnlPerson.TabIndex = 2
        '
        'pnlClassHead
        '
        Me.pnlClassHead.BackColor = System.Drawing.Color.Silver
        Me.pnlClassHead.Controls.Add(Me.btnSelectAll)
        Me.pnlClassHead.Controls.Add(Me.Label3)
        Me.pnlClassHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlClassHead.Location = New System.Drawing.Point(0, 0)
        Me.pnlClassHead.Name = "pnlClassHead"
        Me.pnlClassHead.Size = New System.Drawing.Size(320, 34)
        Me.pnlClassHead.TabIndex = 0
        '
        'btnSelectAll
        '
        Me.btnSelectAll.BackColor = System.Drawing.Color.Silver
        Me.btnSelectAll.ClickMode = lsSelectAllButton.lsSelectAllButton.CLICK_MODE.AllSelect
        Me.btnSelectAll.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSelectAll.ForeColor = System.Drawing.Color.DarkBlue
        Me.btnSelectAll.ListView = Me.lstPerson
        Me.btnSelectAll.Location = New System.Drawing.Point(243, 0)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(77, 34)
        Me.btnSelectAll.TabIndex = 1
        Me.btnSelectAll.Text = "すべて選択"
        Me.btnSelectAll.UseVisualStyleBackColor = False
        '
        'LeftToolStripPanel
        '
        Me.LeftToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.LeftToolStripPanel.Name = "LeftToolStripPanel"
        Me.LeftToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.LeftToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.LeftToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'RightToolStripPanel
        '
        Me.RightToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.RightToolStripPanel.Name = "RightToolStripPanel"
        Me.RightToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.RightToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.RightToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'TopToolStripPanel
        '
        Me.TopToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopToolStripPanel.Name = "TopToolStripPanel"
        Me.TopToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.TopToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.TopToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'BottomToolStripPanel
        '
        Me.BottomToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.BottomToolStripPanel.Name = "BottomToolStripPanel"
        Me.BottomToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.BottomToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.BottomToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.MidnightBlue
        Me.pnlMain.Controls.Add(Me.pnlPerson)
        Me.pnlMain.Controls.Add(Me.splt)
        Me.pnlMain.Controls.Add(Me.pnlTest)
        Me.pnlMain.Controls.Add(Me.pnlHead)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(632, 521)
        Me.pnlMain.TabIndex = 0
        '
        'pnlHead
        '
        Me.pnlHead.BackColor = System.Drawing.Color.MidnightBlue
        Me.pnlHead.Controls.Add(Me.lblGuide)
        Me.pnlHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHead.Location = New System.Drawing.Point(0, 0)
        Me.pnlHead.Name = "pnlHead"
        Me.pnlHead.Size = New System.Drawing.Size(632, 60)
        Me.pnlHead.TabIndex = 0
        '
        'lblGuide
        '
        Me.lblGuide.BackColor = System.Drawing.Color.MidnightBlue
        Me.lblGuide.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblGuide.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblGuide.ForeColor = System.Drawing.Color.White
        Me.lblGuide.Location = New System.Drawing.Point(0, 0)
        Me.lblGuide.Name = "lblGuide"
        Me.lblGuide.Size = New System.Drawing.Size(632, 60)
        Me.lblGuide.TabIndex = 0
        Me.lblGuide.Text = "テストを選び、復習する生徒にチェックを入れてください。"
        Me.lblGuide.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'colPersonCode
        '
        Me.colPersonCode.Text = "番号"
        Me.colPersonCode.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'colName
        '
        Me.colName.Text = "氏名"
        '
        'frmFBPersonStart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(632, 573)
        Me.Controls.Add(Me.LeftToolStripPanel)
        Me.Controls.Add(Me.RightToolStripPanel)
        Me.Controls.Add(Me.TopToolStripPanel)
        Me.Controls.Add(Me.BottomToolStripPanel)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlFoot)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(640, 600)
        Me.Name = "frmFBPersonStart"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "個人での復習 - スタート"
        Me.pnlFoot.ResumeLayout(False)
        Me.pnlTest.ResumeLayout(False)
        Me.pnlTestHead.ResumeLayout(False)
        Me.pnlPerson.ResumeLayout(False)
        Me.pnlClassHead.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlHead.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlFoot As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents tt As System.Windows.Forms.ToolTip
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents splt As System.Windows.Forms.Splitter
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents iList As System.Windows.Forms.ImageList
    Friend WithEvents colClassSchLvl As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlTest As System.Windows.Forms.Panel
    Friend WithEvents lstTest As lsListViewZweite.lsListViewZweite
    Friend WithEvents colTestDummy As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTestSubject As System.Windows.Forms.ColumnHeader
    Friend WithEvents colFeedbackName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTestSchLvl As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlTestHead As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents colClassDummy As System.Windows.Forms.ColumnHeader
    Friend WithEvents lstPerson As lsListViewZweite.lsListViewZweite
    Friend WithEvents pnlPerson As System.Windows.Forms.Panel
    Friend WithEvents pnlClassHead As System.Windows.Forms.Panel
    Friend WithEvents LeftToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents RightToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents TopToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents BottomToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlHead As System.Windows.Forms.Panel
    Friend WithEvents lblGuide As System.Windows.Forms.Label
    Friend WithEvents btnSelectAll As lsSelectAllButton.lsSelectAllButton
    Friend WithEvents colPersonCode As System.Windows.Forms.ColumnHeader
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
End Class
