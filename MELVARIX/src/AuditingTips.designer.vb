<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AuditingTips
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlContainer = New System.Windows.Forms.Panel()
        Me.cmbTrackBill = New System.Windows.Forms.ComboBox()
        Me.btnChange = New System.Windows.Forms.Button()
        Me.pnlMessage = New System.Windows.Forms.Panel()
        Me.rtbMessage = New System.Windows.Forms.RichTextBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.Process1 = New System.Diagnostics.Process()
        Me.pnlContainer.SuspendLayout()
        Me.pnlMessage.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlContainer
        '
        Me.pnlContainer.BackColor = System.Drawing.Color.Transparent
        Me.pnlContainer.Controls.Add(Me.cmbTrackBill)
        Me.pnlContainer.Controls.Add(Me.btnChange)
        Me.pnlContainer.Controls.Add(Me.pnlMessage)
        Me.pnlContainer.Location = New System.Drawing.Point(2, 23)
        Me.pnlContainer.Name = "pnlContainer"
        Me.pnlContainer.Padding = New System.Windows.Forms.Padding(1, 24, 1, 1)
        Me.pnlContainer.Size = New System.Drawing.Size(316, 215)
        Me.pnlContainer.TabIndex = 0
        Me.pnlContainer.Visible = False
        '
        'cmbTrackBill
        '
        Me.cmbTrackBill.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cmbTrackBill.FormattingEnabled = True
        Me.cmbTrackBill.Location = New System.Drawing.Point(1, 2)
        Me.cmbTrackBill.Name = "cmbTrackBill"
        Me.cmbTrackBill.Size = New System.Drawing.Size(198, 20)
        Me.cmbTrackBill.TabIndex = 5
        Me.cmbTrackBill.Text = "-单据跟踪-"
        '
        'btnChange
        '
        Me.btnChange.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.btnChange.Location = New System.Drawing.Point(234, 1)
        Me.btnChange.Name = "btnChange"
        Me.btnChange.Size = New System.Drawing.Size(81, 22)
        Me.btnChange.TabIndex = 4
        Me.btnChange.Text = "打开消息栏"
        Me.btnChange.UseVisualStyleBackColor = True
        '
        'pnlMessage
        '
        Me.pnlMessage.BackColor = System.Drawing.Color.Transparent
        Me.pnlMessage.Controls.Add(Me.rtbMessage)
        Me.pnlMessage.Controls.Add(Me.TextBox1)
        Me.pnlMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMessage.Location = New System.Drawing.Point(1, 24)
        Me.pnlMessage.Name = "pnlMessage"
        Me.pnlMessage.Size = New System.Drawing.Size(314, 190)
        Me.pnlMessage.TabIndex = 3
        '
        'rtbMessage
        '
        Me.rtbMessage.AcceptsTab = True
        Me.rtbMessage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbMessage.AutoWordSelection = True
        Me.rtbMessage.BackColor = System.Drawing.SystemColors.Window
        Me.rtbMessage.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbMessage.EnableAutoDragDrop = True
        Me.rtbMessage.Location = New System.Drawing.Point(2, 2)
        Me.rtbMessage.Name = "rtbMessage"
        Me.rtbMessage.ReadOnly = True
        Me.rtbMessage.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedVertical
        Me.rtbMessage.ShowSelectionMargin = True
        Me.rtbMessage.Size = New System.Drawing.Size(311, 187)
        Me.rtbMessage.TabIndex = 1
        Me.rtbMessage.Text = ""
        '
        'TextBox1
        '
        Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox1.Location = New System.Drawing.Point(0, 0)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(314, 190)
        Me.TextBox1.TabIndex = 0
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.BackgroundImage = My.Resources.Resources.close
        Me.PictureBox1.Location = New System.Drawing.Point(284, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(22, 17)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("幼圆", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(10, 4)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(53, 12)
        Me.lblTitle.TabIndex = 2
        Me.lblTitle.Text = "业务提示"
        Me.lblTitle.Visible = False
        '
        'Process1
        '
        Me.Process1.StartInfo.Domain = ""
        Me.Process1.StartInfo.LoadUserProfile = False
        Me.Process1.StartInfo.Password = Nothing
        Me.Process1.StartInfo.StandardErrorEncoding = Nothing
        Me.Process1.StartInfo.StandardOutputEncoding = Nothing
        Me.Process1.StartInfo.UserName = ""
        Me.Process1.SynchronizingObject = Me
        '
        'AuditingTips
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Lime
        Me.BackgroundImage = My.Resources.Resources.tips
        Me.ClientSize = New System.Drawing.Size(320, 240)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.pnlContainer)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(320, 240)
        Me.MinimizeBox = False
        Me.Name = "AuditingTips"
        Me.Opacity = 0R
        Me.Padding = New System.Windows.Forms.Padding(2, 23, 2, 2)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "业务通知"
        Me.TopMost = True
        Me.TransparencyKey = System.Drawing.Color.Lime
        Me.pnlContainer.ResumeLayout(False)
        Me.pnlMessage.ResumeLayout(False)
        Me.pnlMessage.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlContainer As System.Windows.Forms.Panel
    Friend WithEvents btnChange As System.Windows.Forms.Button
    Friend WithEvents pnlMessage As System.Windows.Forms.Panel
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Protected Friend WithEvents rtbMessage As System.Windows.Forms.RichTextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents cmbTrackBill As System.Windows.Forms.ComboBox

    Friend WithEvents Process1 As System.Diagnostics.Process

End Class
