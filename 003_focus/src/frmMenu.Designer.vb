<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMenu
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMenu))
        Me.btnFeedback = New System.Windows.Forms.Button
        Me.btnSelectPrint = New System.Windows.Forms.Button
        Me.btnTest = New System.Windows.Forms.Button
        Me.btnPersonal = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblSchoolName = New System.Windows.Forms.Label
        Me.lblConfig = New System.Windows.Forms.LinkLabel
        Me.tt = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblImport = New System.Windows.Forms.LinkLabel
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.btnFeedbackClass = New System.Windows.Forms.Button
        Me.btnFeedbackPerson = New System.Windows.Forms.Button
        Me.btnImport = New System.Windows.Forms.Button
        Me.btnPoint = New System.Windows.Forms.Button
        Me.mnuImport = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuImportStudent = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuImportTeacher = New System.Windows.Forms.ToolStripMenuItem
        Me.dlgImport = New System.Windows.Forms.OpenFileDialog
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblLimitDate = New System.Windows.Forms.Label
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuImport.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnFeedback
        '
        Me.btnFeedback.BackColor = System.Drawing.Color.Azure
        Me.btnFeedback.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnFeedback.ForeColor = System.Drawing.Color.DodgerBlue
        Me.btnFeedback.Location = New System.Drawing.Point(201, 6)
        Me.btnFeedback.Name = "btnFeedback"
        Me.btnFeedback.Size = New System.Drawing.Size(137, 33)
        Me.btnFeedback.TabIndex = 10
        Me.btnFeedback.Text = "テストの復習プリントだな"
        Me.tt.SetToolTip(Me.btnFeedback, "学力調査やまとめテストの復習プリントを出力します。")
        Me.btnFeedback.UseVisualStyleBackColor = False
        Me.btnFeedback.Visible = False
        '
        'btnSelectPrint
        '
        Me.btnSelectPrint.BackColor = System.Drawing.Color.Azure
        Me.btnSelectPrint.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSelectPrint.ForeColor = System.Drawing.Color.DodgerBlue
        Me.btnSelectPrint.Location = New System.Drawing.Point(390, 147)
        Me.btnSelectPrint.Name = "btnSelectPrint"
        Me.btnSelectPrint.Size = New System.Drawing.Size(137, 40)
        Me.btnSelectPrint.TabIndex = 11
        Me.btnSelectPrint.Text = "単元別のプリントだな"
        Me.tt.SetToolTip(Me.btnSelectPrint, "単元別のプリントを出力します。")
        Me.btnSelectPrint.UseVisualStyleBackColor = False
        Me.btnSelectPrint.Visible = False
        '
        'btnTest
        '
        Me.btnTest.BackColor = System.Drawing.Color.Azure
        Me.btnTest.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnTest.ForeColor = System.Drawing.Color.DodgerBlue
        Me.btnTest.Location = New System.Drawing.Point(58, 8)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(137, 31)
        Me.btnTest.TabIndex = 9
        Me.btnTest.Text = "まとめテストのプリントだな"
        Me.tt.SetToolTip(Me.btnTest, "まとめテストを出力します。")
        Me.btnTest.UseVisualStyleBackColor = False
        Me.btnTest.Visible = False
        '
        'btnPersonal
        '
        Me.btnPersonal.BackColor = System.Drawing.Color.White
        Me.btnPersonal.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPersonal.ForeColor = System.Drawing.Color.DodgerBlue
        Me.btnPersonal.Location = New System.Drawing.Point(390, 193)
        Me.btnPersonal.Name = "btnPersonal"
        Me.btnPersonal.Size = New System.Drawing.Size(133, 48)
        Me.btnPersonal.TabIndex = 12
        Me.btnPersonal.Text = "個人勉強"
        Me.tt.SetToolTip(Me.btnPersonal, "個人別のプリント印刷や成績の入力を行います。")
        Me.btnPersonal.UseVisualStyleBackColor = False
        Me.btnPersonal.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.DarkOliveGreen
        Me.Label1.Location = New System.Drawing.Point(93, 386)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(396, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "全国高校共通テスト診断復習システム"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Times New Roman", 36.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.DarkOliveGreen
        Me.Label2.Location = New System.Drawing.Point(88, 410)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(143, 55)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Focus"
        '
        'lblSchoolName
        '
        Me.lblSchoolName.AutoSize = True
        Me.lblSchoolName.BackColor = System.Drawing.Color.Transparent
        Me.lblSchoolName.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSchoolName.ForeColor = System.Drawing.Color.DarkOliveGreen
        Me.lblSchoolName.Location = New System.Drawing.Point(237, 433)
        Me.lblSchoolName.Name = "lblSchoolName"
        Me.lblSchoolName.Size = New System.Drawing.Size(49, 24)
        Me.lblSchoolName.TabIndex = 2
        Me.lblSchoolName.Text = "***"
        '
        'lblConfig
        '
        Me.lblConfig.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblConfig.AutoSize = True
        Me.lblConfig.BackColor = System.Drawing.Color.Transparent
        Me.lblConfig.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblConfig.Location = New System.Drawing.Point(386, 9)
        Me.lblConfig.Name = "lblConfig"
        Me.lblConfig.Size = New System.Drawing.Size(118, 21)
        Me.lblConfig.TabIndex = 7
        Me.lblConfig.TabStop = True
        Me.lblConfig.Text = "システム設定"
        Me.tt.SetToolTip(Me.lblConfig, "システム設定画面を開きます。")
        '
        'lblImport
        '
        Me.lblImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblImport.AutoSize = True
        Me.lblImport.BackColor = System.Drawing.Color.Transparent
        Me.lblImport.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblImport.Location = New System.Drawing.Point(386, 40)
        Me.lblImport.Name = "lblImport"
        Me.lblImport.Size = New System.Drawing.Size(156, 21)
        Me.lblImport.TabIndex = 8
        Me.lblImport.TabStop = True
        Me.lblImport.Text = "データのインポート"
        Me.tt.SetToolTip(Me.lblImport, "Focusにデータをインポートします。")
        Me.lblImport.Visible = False
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(500, 298)
        Me.NumericUpDown1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(54, 19)
        Me.NumericUpDown1.TabIndex = 16
        Me.NumericUpDown1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tt.SetToolTip(Me.NumericUpDown1, "どのテストの復習プリントを印刷したのか、テストコードを入力してください。")
        Me.NumericUpDown1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown1.Visible = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(364, 275)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(190, 22)
        Me.Button2.TabIndex = 14
        Me.Button2.Text = "復習プリントだなの印刷履歴"
        Me.tt.SetToolTip(Me.Button2, "「テストの復習プリントだな」画面より印刷した際の履歴を表示します。")
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(364, 247)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(190, 22)
        Me.Button1.TabIndex = 13
        Me.Button1.Text = "単元別のプリントだなの印刷履歴"
        Me.tt.SetToolTip(Me.Button1, "「単元別のプリントだな」画面より印刷した際の履歴を表示します。")
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'btnFeedbackClass
        '
        Me.btnFeedbackClass.BackColor = System.Drawing.Color.Azure
        Me.btnFeedbackClass.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnFeedbackClass.ForeColor = System.Drawing.Color.DodgerBlue
        Me.btnFeedbackClass.Location = New System.Drawing.Point(58, 40)
        Me.btnFeedbackClass.Name = "btnFeedbackClass"
        Me.btnFeedbackClass.Size = New System.Drawing.Size(300, 77)
        Me.btnFeedbackClass.TabIndex = 3
        Me.btnFeedbackClass.Text = "全体での復習"
        Me.tt.SetToolTip(Me.btnFeedbackClass, "全体の成績をもとに、共通テストの復習プリントを出力します。")
        Me.btnFeedbackClass.UseVisualStyleBackColor = False
        '
        'btnFeedbackPerson
        '
        Me.btnFeedbackPerson.BackColor = System.Drawing.Color.Azure
        Me.btnFeedbackPerson.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnFeedbackPerson.ForeColor = System.Drawing.Color.DodgerBlue
        Me.btnFeedbackPerson.Location = New System.Drawing.Point(58, 124)
        Me.btnFeedbackPerson.Name = "btnFeedbackPerson"
        Me.btnFeedbackPerson.Size = New System.Drawing.Size(300, 77)
        Me.btnFeedbackPerson.TabIndex = 4
        Me.btnFeedbackPerson.Text = "個人での復習"
        Me.tt.SetToolTip(Me.btnFeedbackPerson, "個人の成績をもとに、共通テストの復習プリントを出力します。")
        Me.btnFeedbackPerson.UseVisualStyleBackColor = False
        '
        'btnImport
        '
        Me.btnImport.BackColor = System.Drawing.Color.Azure
        Me.btnImport.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnImport.ForeColor = System.Drawing.Color.DodgerBlue
        Me.btnImport.Location = New System.Drawing.Point(58, 290)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(300, 77)
        Me.btnImport.TabIndex = 6
        Me.btnImport.Text = "データのインポート"
        Me.tt.SetToolTip(Me.btnImport, "データのインポートを行います。")
        Me.btnImport.UseVisualStyleBackColor = False
        '
        'btnPoint
        '
        Me.btnPoint.BackColor = System.Drawing.Color.Azure
        Me.btnPoint.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPoint.ForeColor = System.Drawing.Color.DodgerBlue
        Me.btnPoint.Location = New System.Drawing.Point(58, 207)
        Me.btnPoint.Name = "btnPoint"
        Me.btnPoint.Size = New System.Drawing.Size(300, 77)
        Me.btnPoint.TabIndex = 5
        Me.btnPoint.Text = "解説のポイント"
        Me.tt.SetToolTip(Me.btnPoint, "インポートされたテストの、解説のポイントを印刷します。")
        Me.btnPoint.UseVisualStyleBackColor = False
        '
        'mnuImport
        '
        Me.mnuImport.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImportStudent, Me.mnuImportTeacher})
        Me.mnuImport.Name = "mnuImport"
        Me.mnuImport.Size = New System.Drawing.Size(200, 48)
        '
        'mnuImportStudent
        '
        Me.mnuImportStudent.Name = "mnuImportStudent"
        Me.mnuImportStudent.Size = New System.Drawing.Size(199, 22)
        Me.mnuImportStudent.Text = "生徒データをインポート(&S)"
        '
        'mnuImportTeacher
        '
        Me.mnuImportTeacher.Name = "mnuImportTeacher"
        Me.mnuImportTeacher.Size = New System.Drawing.Size(199, 22)
        Me.mnuImportTeacher.Text = "教師データをインポート(&T)"
        '
        'dlgImport
        '
        Me.dlgImport.Filter = "csvファイル(*.csv)|*.csv|すべてのファイル(*.*)|*.*"
        Me.dlgImport.Title = "インポートするファイルを開く"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(436, 300)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 12)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "テストコード"
        Me.Label3.Visible = False
        '
        'lblLimitDate
        '
        Me.lblLimitDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLimitDate.AutoSize = True
        Me.lblLimitDate.Location = New System.Drawing.Point(421, 462)
        Me.lblLimitDate.Name = "lblLimitDate"
        Me.lblLimitDate.Size = New System.Drawing.Size(133, 12)
        Me.lblLimitDate.TabIndex = 17
        Me.lblLimitDate.Text = "有効期限：YYYY/MM/DD"
        Me.lblLimitDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ClientSize = New System.Drawing.Size(582, 483)
        Me.Controls.Add(Me.lblLimitDate)
        Me.Controls.Add(Me.btnPoint)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.lblImport)
        Me.Controls.Add(Me.btnFeedbackPerson)
        Me.Controls.Add(Me.btnFeedbackClass)
        Me.Controls.Add(Me.lblConfig)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.NumericUpDown1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblSchoolName)
        Me.Controls.Add(Me.btnTest)
        Me.Controls.Add(Me.btnPersonal)
        Me.Controls.Add(Me.btnFeedback)
        Me.Controls.Add(Me.btnSelectPrint)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(590, 510)
        Me.MinimumSize = New System.Drawing.Size(590, 510)
        Me.Name = "frmMenu"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmMenu"
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuImport.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnFeedback As System.Windows.Forms.Button
    Friend WithEvents btnSelectPrint As System.Windows.Forms.Button
    Friend WithEvents btnTest As System.Windows.Forms.Button
    Friend WithEvents btnPersonal As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblSchoolName As System.Windows.Forms.Label
    Friend WithEvents lblConfig As System.Windows.Forms.LinkLabel
    Friend WithEvents tt As System.Windows.Forms.ToolTip
    Friend WithEvents lblImport As System.Windows.Forms.LinkLabel
    Friend WithEvents mnuImport As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuImportStudent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImportTeacher As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dlgImport As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btnFeedbackClass As System.Windows.Forms.Button
    Friend WithEvents btnFeedbackPerson As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnPoint As System.Windows.Forms.Button
    Friend WithEvents lblLimitDate As System.Windows.Forms.Label

End Class
