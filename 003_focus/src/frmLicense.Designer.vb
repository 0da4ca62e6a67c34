<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLicense
    Inherits System.Windows.Forms.Form

    'Form は dispose をオーバーライドしてコンポーネントのリストをクリーンアップします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLicense))
        Me.lblMessage = New System.Windows.Forms.Label
        Me.lblDate = New System.Windows.Forms.Label
        Me.tip = New System.Windows.Forms.ToolTip(Me.components)
        Me.grpOffline = New System.Windows.Forms.GroupBox
        Me.lblMail = New System.Windows.Forms.Label
        Me.lblFAX = New System.Windows.Forms.Label
        Me.lblOpen = New System.Windows.Forms.Label
        Me.lblMailTitle = New System.Windows.Forms.Label
        Me.lblFaxTitle = New System.Windows.Forms.Label
        Me.lnlOpenTitle = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.dlg = New System.Windows.Forms.OpenFileDialog
        Me.lblSupportName = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        Me.grpOffline.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMessage.BackColor = System.Drawing.Color.White
        Me.lblMessage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMessage.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lblMessage.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMessage.Location = New System.Drawing.Point(12, 21)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(548, 67)
        Me.lblMessage.TabIndex = 2
        '
        'lblDate
        '
        Me.lblDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDate.Location = New System.Drawing.Point(202, 9)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(364, 12)
        Me.lblDate.TabIndex = 1
        Me.lblDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpOffline
        '
        Me.grpOffline.Controls.Add(Me.btnClose)
        Me.grpOffline.Controls.Add(Me.lblSupportName)
        Me.grpOffline.Controls.Add(Me.lblMail)
        Me.grpOffline.Controls.Add(Me.lblFAX)
        Me.grpOffline.Controls.Add(Me.lblOpen)
        Me.grpOffline.Controls.Add(Me.lblMailTitle)
        Me.grpOffline.Controls.Add(Me.lblFaxTitle)
        Me.grpOffline.Controls.Add(Me.lnlOpenTitle)
        Me.grpOffline.Controls.Add(Me.Label1)
        Me.grpOffline.Location = New System.Drawing.Point(18, 101)
        Me.grpOffline.Name = "grpOffline"
        Me.grpOffline.Size = New System.Drawing.Size(548, 152)
        Me.grpOffline.TabIndex = 0
        Me.grpOffline.TabStop = False
        '
        'lblMail
        '
        Me.lblMail.AutoSize = True
        Me.lblMail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMail.Location = New System.Drawing.Point(84, 119)
        Me.lblMail.Name = "lblMail"
        Me.lblMail.Size = New System.Drawing.Size(0, 12)
        Me.lblMail.TabIndex = 18
        '
        'lblFAX
        '
        Me.lblFAX.AutoSize = True
        Me.lblFAX.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFAX.Location = New System.Drawing.Point(84, 98)
        Me.lblFAX.Name = "lblFAX"
        Me.lblFAX.Size = New System.Drawing.Size(0, 12)
        Me.lblFAX.TabIndex = 16
        '
        'lblOpen
        '
        Me.lblOpen.AutoSize = True
        Me.lblOpen.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOpen.Location = New System.Drawing.Point(84, 77)
        Me.lblOpen.Name = "lblOpen"
        Me.lblOpen.Size = New System.Drawing.Size(106, 12)
        Me.lblOpen.TabIndex = 14
        Me.lblOpen.Text = "平日10:00～18:00"
        '
        'lblMailTitle
        '
        Me.lblMailTitle.AutoSize = True
        Me.lblMailTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMailTitle.Location = New System.Drawing.Point(19, 119)
        Me.lblMailTitle.Name = "lblMailTitle"
        Me.lblMailTitle.Size = New System.Drawing.Size(39, 12)
        Me.lblMailTitle.TabIndex = 17
        Me.lblMailTitle.Text = "Email："
        '
        'lblFaxTitle
        '
        Me.lblFaxTitle.AutoSize = True
        Me.lblFaxTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFaxTitle.Location = New System.Drawing.Point(19, 98)
        Me.lblFaxTitle.Name = "lblFaxTitle"
        Me.lblFaxTitle.Size = New System.Drawing.Size(33, 12)
        Me.lblFaxTitle.TabIndex = 15
        Me.lblFaxTitle.Text = "FAX："
        '
        'lnlOpenTitle
        '
        Me.lnlOpenTitle.AutoSize = True
        Me.lnlOpenTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lnlOpenTitle.Location = New System.Drawing.Point(19, 77)
        Me.lnlOpenTitle.Name = "lnlOpenTitle"
        Me.lnlOpenTitle.Size = New System.Drawing.Size(59, 12)
        Me.lnlOpenTitle.TabIndex = 13
        Me.lnlOpenTitle.Text = "営業時間："
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(6, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(269, 24)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "上記の理由により、システムを起動することができません。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "以下の連絡先までお問い合わせ" & _
            "ください。"
        '
        'dlg
        '
        Me.dlg.Filter = "システムファイル(*.vxd)|*.vxd|すべてのファイル(*.*)|*.*"
        Me.dlg.Title = "システムファイルを開く"
        '
        'lblSupportName
        '
        Me.lblSupportName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSupportName.AutoSize = True
        Me.lblSupportName.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSupportName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSupportName.Location = New System.Drawing.Point(18, 52)
        Me.lblSupportName.Name = "lblSupportName"
        Me.lblSupportName.Size = New System.Drawing.Size(135, 15)
        Me.lblSupportName.TabIndex = 19
        Me.lblSupportName.Text = "西北出版株式会社"
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.IndianRed
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Location = New System.Drawing.Point(445, 104)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(97, 43)
        Me.btnClose.TabIndex = 20
        Me.btnClose.Text = "終了"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'frmLicense
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(572, 273)
        Me.Controls.Add(Me.grpOffline)
        Me.Controls.Add(Me.lblDate)
        Me.Controls.Add(Me.lblMessage)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(580, 300)
        Me.Name = "frmLicense"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmLicense"
        Me.grpOffline.ResumeLayout(False)
        Me.grpOffline.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents tip As System.Windows.Forms.ToolTip
    Friend WithEvents grpOffline As System.Windows.Forms.GroupBox
    Friend WithEvents lblMail As System.Windows.Forms.Label
    Friend WithEvents lblFAX As System.Windows.Forms.Label
    Friend WithEvents lblOpen As System.Windows.Forms.Label
    Friend WithEvents lblMailTitle As System.Windows.Forms.Label
    Friend WithEvents lblFaxTitle As System.Windows.Forms.Label
    Friend WithEvents lnlOpenTitle As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lblSupportName As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
