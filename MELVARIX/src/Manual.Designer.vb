<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Manual
    Inherits SystemShare.ImeForm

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Manual))
        Me.pnlManual = New System.Windows.Forms.Panel()
        Me.lblImg6 = New System.Windows.Forms.Label()
        Me.lblImg5 = New System.Windows.Forms.Label()
        Me.lblImg8 = New System.Windows.Forms.Label()
        Me.lblImg7 = New System.Windows.Forms.Label()
        Me.lblImg3 = New System.Windows.Forms.Label()
        Me.lblImg4 = New System.Windows.Forms.Label()
        Me.lblImg2 = New System.Windows.Forms.Label()
        Me.lblImg1 = New System.Windows.Forms.Label()
        Me.rtbManual = New System.Windows.Forms.RichTextBox()
        Me.pnlTermExplain = New System.Windows.Forms.Panel()
        Me.tipManual = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlTitel = New System.Windows.Forms.Panel()
        Me.pnlManual.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlManual
        '
        Me.pnlManual.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlManual.AutoScroll = True
        Me.pnlManual.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlManual.Controls.Add(Me.lblImg6)
        Me.pnlManual.Controls.Add(Me.lblImg5)
        Me.pnlManual.Controls.Add(Me.lblImg8)
        Me.pnlManual.Controls.Add(Me.lblImg7)
        Me.pnlManual.Controls.Add(Me.lblImg3)
        Me.pnlManual.Controls.Add(Me.lblImg4)
        Me.pnlManual.Controls.Add(Me.lblImg2)
        Me.pnlManual.Controls.Add(Me.lblImg1)
        Me.pnlManual.Controls.Add(Me.rtbManual)
        Me.pnlManual.Location = New System.Drawing.Point(0, 35)
        Me.pnlManual.Name = "pnlManual"
        Me.pnlManual.Size = New System.Drawing.Size(712, 348)
        Me.pnlManual.TabIndex = 0
        '
        'lblImg6
        '
        Me.lblImg6.Image = CType(resources.GetObject("lblImg6.Image"), System.Drawing.Image)
        Me.lblImg6.Location = New System.Drawing.Point(45, 126)
        Me.lblImg6.Name = "lblImg6"
        Me.lblImg6.Size = New System.Drawing.Size(602, 116)
        Me.lblImg6.TabIndex = 48
        Me.lblImg6.Visible = False
        '
        'lblImg5
        '
        Me.lblImg5.Image = CType(resources.GetObject("lblImg5.Image"), System.Drawing.Image)
        Me.lblImg5.Location = New System.Drawing.Point(45, 149)
        Me.lblImg5.Name = "lblImg5"
        Me.lblImg5.Size = New System.Drawing.Size(600, 107)
        Me.lblImg5.TabIndex = 47
        Me.lblImg5.Visible = False
        '
        'lblImg8
        '
        Me.lblImg8.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblImg8.Image = CType(resources.GetObject("lblImg8.Image"), System.Drawing.Image)
        Me.lblImg8.Location = New System.Drawing.Point(26, 72)
        Me.lblImg8.Name = "lblImg8"
        Me.lblImg8.Size = New System.Drawing.Size(674, 194)
        Me.lblImg8.TabIndex = 45
        Me.lblImg8.Visible = False
        '
        'lblImg7
        '
        Me.lblImg7.Image = CType(resources.GetObject("lblImg7.Image"), System.Drawing.Image)
        Me.lblImg7.Location = New System.Drawing.Point(43, 147)
        Me.lblImg7.Name = "lblImg7"
        Me.lblImg7.Size = New System.Drawing.Size(635, 119)
        Me.lblImg7.TabIndex = 45
        Me.lblImg7.Visible = False
        '
        'lblImg3
        '
        Me.lblImg3.Image = CType(resources.GetObject("lblImg3.Image"), System.Drawing.Image)
        Me.lblImg3.Location = New System.Drawing.Point(45, 163)
        Me.lblImg3.Name = "lblImg3"
        Me.lblImg3.Size = New System.Drawing.Size(589, 93)
        Me.lblImg3.TabIndex = 45
        Me.lblImg3.Visible = False
        '
        'lblImg4
        '
        Me.lblImg4.Image = CType(resources.GetObject("lblImg4.Image"), System.Drawing.Image)
        Me.lblImg4.Location = New System.Drawing.Point(43, 149)
        Me.lblImg4.Name = "lblImg4"
        Me.lblImg4.Size = New System.Drawing.Size(589, 93)
        Me.lblImg4.TabIndex = 46
        Me.lblImg4.Visible = False
        '
        'lblImg2
        '
        Me.lblImg2.Image = CType(resources.GetObject("lblImg2.Image"), System.Drawing.Image)
        Me.lblImg2.Location = New System.Drawing.Point(43, 163)
        Me.lblImg2.Name = "lblImg2"
        Me.lblImg2.Size = New System.Drawing.Size(589, 93)
        Me.lblImg2.TabIndex = 44
        Me.lblImg2.Visible = False
        '
        'lblImg1
        '
        Me.lblImg1.Image = CType(resources.GetObject("lblImg1.Image"), System.Drawing.Image)
        Me.lblImg1.Location = New System.Drawing.Point(43, 184)
        Me.lblImg1.Name = "lblImg1"
        Me.lblImg1.Size = New System.Drawing.Size(590, 82)
        Me.lblImg1.TabIndex = 44
        Me.lblImg1.Visible = False
        '
        'rtbManual
        '
        Me.rtbManual.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbManual.BackColor = System.Drawing.Color.WhiteSmoke
        Me.rtbManual.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbManual.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbManual.Font = New System.Drawing.Font("宋体", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.rtbManual.Location = New System.Drawing.Point(23, 3)
        Me.rtbManual.MaxLength = 30
        Me.rtbManual.Name = "rtbManual"
        Me.rtbManual.Size = New System.Drawing.Size(681, 342)
        Me.rtbManual.TabIndex = 44
        Me.rtbManual.Text = ""
        '
        'pnlTermExplain
        '
        Me.pnlTermExplain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTermExplain.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlTermExplain.Location = New System.Drawing.Point(0, 381)
        Me.pnlTermExplain.Name = "pnlTermExplain"
        Me.pnlTermExplain.Size = New System.Drawing.Size(712, 38)
        Me.pnlTermExplain.TabIndex = 50
        '
        'tipManual
        '
        Me.tipManual.AutomaticDelay = 100
        Me.tipManual.AutoPopDelay = 60000
        Me.tipManual.InitialDelay = 100
        Me.tipManual.IsBalloon = True
        Me.tipManual.ReshowDelay = 10
        '
        'pnlTitel
        '
        Me.pnlTitel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTitel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlTitel.Location = New System.Drawing.Point(0, 0)
        Me.pnlTitel.Name = "pnlTitel"
        Me.pnlTitel.Size = New System.Drawing.Size(712, 37)
        Me.pnlTitel.TabIndex = 51
        '
        'Manual
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(712, 419)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlTitel)
        Me.Controls.Add(Me.pnlTermExplain)
        Me.Controls.Add(Me.pnlManual)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Manual"
        Me.Text = "业务指南"
        Me.pnlManual.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tipManual As System.Windows.Forms.ToolTip
    Private WithEvents lblImg2 As System.Windows.Forms.Label
    Private WithEvents pnlManual As System.Windows.Forms.Panel
    Private WithEvents lblImg1 As System.Windows.Forms.Label
    Friend WithEvents pnlTermExplain As System.Windows.Forms.Panel
    Friend WithEvents pnlTitel As System.Windows.Forms.Panel
    Private WithEvents rtbManual As System.Windows.Forms.RichTextBox
    Private WithEvents lblImg4 As System.Windows.Forms.Label
    Private WithEvents lblImg3 As System.Windows.Forms.Label
    Private WithEvents lblImg5 As System.Windows.Forms.Label
    Private WithEvents lblImg6 As System.Windows.Forms.Label
    Private WithEvents lblImg7 As System.Windows.Forms.Label
    Private WithEvents lblImg8 As System.Windows.Forms.Label

End Class
