Partial Public Class BackForm

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents lblAutoAccDef As System.Windows.Forms.Label
    Friend WithEvents lblCredSort As System.Windows.Forms.Label
    Friend WithEvents lblSaveCardStart As System.Windows.Forms.Label
    Friend WithEvents lblBurSar As System.Windows.Forms.Label
    Friend WithEvents lblSettle As System.Windows.Forms.Label
    Friend WithEvents lblFactureMem As System.Windows.Forms.Label
    Friend WithEvents lblRamusSetup As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents pnlLsv As System.Windows.Forms.Panel
    Public WithEvents pnlMemFacture As System.Windows.Forms.Panel
    Public WithEvents lblSetTopDesk As System.Windows.Forms.Label

    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Private WithEvents pnlSetTopDesk As System.Windows.Forms.Panel
    Friend WithEvents lblVoucherFind As System.Windows.Forms.Label
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents lblCharge As System.Windows.Forms.Label
    Friend WithEvents lblVoucherAud As System.Windows.Forms.Label
    Friend WithEvents lblAutoAcc As System.Windows.Forms.Label

    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BackForm))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.pnlLsv = New System.Windows.Forms.Panel
        Me.pnlMemFacture = New System.Windows.Forms.Panel
        Me.lblAutoAcc = New System.Windows.Forms.Label
        Me.lblCharge = New System.Windows.Forms.Label
        Me.lblVoucherAud = New System.Windows.Forms.Label
        Me.PictureBox5 = New System.Windows.Forms.PictureBox
        Me.PictureBox4 = New System.Windows.Forms.PictureBox
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.PictureBox6 = New System.Windows.Forms.PictureBox
        Me.lblVoucherFind = New System.Windows.Forms.Label
        Me.lblAutoAccDef = New System.Windows.Forms.Label
        Me.lblCredSort = New System.Windows.Forms.Label
        Me.lblSaveCardStart = New System.Windows.Forms.Label
        Me.lblBurSar = New System.Windows.Forms.Label
        Me.lblSettle = New System.Windows.Forms.Label
        Me.lblFactureMem = New System.Windows.Forms.Label
        Me.lblRamusSetup = New System.Windows.Forms.Label
        Me.pnlRight = New System.Windows.Forms.Panel
        Me.pnlSetTopDesk = New System.Windows.Forms.Panel
        Me.lblSetTopDesk = New System.Windows.Forms.Label
        Me.PictureBox7 = New System.Windows.Forms.PictureBox
        Me.pnlLsv.SuspendLayout()
        Me.pnlMemFacture.SuspendLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSetTopDesk.SuspendLayout()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(16, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(688, 25)
        Me.Panel1.TabIndex = 5
        '
        'pnlLsv
        '
        Me.pnlLsv.BackColor = System.Drawing.Color.Transparent
        Me.pnlLsv.Controls.Add(Me.pnlMemFacture)
        Me.pnlLsv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLsv.Location = New System.Drawing.Point(16, 0)
        Me.pnlLsv.Name = "pnlLsv"
        Me.pnlLsv.Size = New System.Drawing.Size(688, 473)
        Me.pnlLsv.TabIndex = 7
        '
        'pnlMemFacture
        '
        Me.pnlMemFacture.Controls.Add(Me.PictureBox7)
        Me.pnlMemFacture.Controls.Add(Me.lblAutoAcc)
        Me.pnlMemFacture.Controls.Add(Me.lblCharge)
        Me.pnlMemFacture.Controls.Add(Me.lblVoucherAud)
        Me.pnlMemFacture.Controls.Add(Me.PictureBox5)
        Me.pnlMemFacture.Controls.Add(Me.PictureBox4)
        Me.pnlMemFacture.Controls.Add(Me.PictureBox3)
        Me.pnlMemFacture.Controls.Add(Me.PictureBox2)
        Me.pnlMemFacture.Controls.Add(Me.PictureBox1)
        Me.pnlMemFacture.Controls.Add(Me.PictureBox6)
        Me.pnlMemFacture.Controls.Add(Me.lblVoucherFind)
        Me.pnlMemFacture.Controls.Add(Me.lblAutoAccDef)
        Me.pnlMemFacture.Controls.Add(Me.lblCredSort)
        Me.pnlMemFacture.Controls.Add(Me.lblSaveCardStart)
        Me.pnlMemFacture.Controls.Add(Me.lblBurSar)
        Me.pnlMemFacture.Controls.Add(Me.lblSettle)
        Me.pnlMemFacture.Controls.Add(Me.lblFactureMem)
        Me.pnlMemFacture.Controls.Add(Me.lblRamusSetup)
        Me.pnlMemFacture.Font = New System.Drawing.Font("宋体", 11.0!)
        Me.pnlMemFacture.Location = New System.Drawing.Point(-1, 25)
        Me.pnlMemFacture.Name = "pnlMemFacture"
        Me.pnlMemFacture.Size = New System.Drawing.Size(689, 429)
        Me.pnlMemFacture.TabIndex = 1
        '
        'lblAutoAcc
        '
        Me.lblAutoAcc.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAutoAcc.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.lblAutoAcc.Image = CType(resources.GetObject("lblAutoAcc.Image"), System.Drawing.Image)
        Me.lblAutoAcc.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblAutoAcc.Location = New System.Drawing.Point(162, 312)
        Me.lblAutoAcc.Name = "lblAutoAcc"
        Me.lblAutoAcc.Size = New System.Drawing.Size(79, 54)
        Me.lblAutoAcc.TabIndex = 26
        Me.lblAutoAcc.Tag = "80128"
        Me.lblAutoAcc.Text = "自动转帐"
        Me.lblAutoAcc.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblCharge
        '
        Me.lblCharge.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCharge.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.lblCharge.Image = CType(resources.GetObject("lblCharge.Image"), System.Drawing.Image)
        Me.lblCharge.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblCharge.Location = New System.Drawing.Point(446, 180)
        Me.lblCharge.Name = "lblCharge"
        Me.lblCharge.Size = New System.Drawing.Size(79, 69)
        Me.lblCharge.TabIndex = 25
        Me.lblCharge.Tag = "80119"
        Me.lblCharge.Text = "记   账"
        Me.lblCharge.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblVoucherAud
        '
        Me.lblVoucherAud.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblVoucherAud.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.lblVoucherAud.Image = CType(resources.GetObject("lblVoucherAud.Image"), System.Drawing.Image)
        Me.lblVoucherAud.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblVoucherAud.Location = New System.Drawing.Point(303, 170)
        Me.lblVoucherAud.Name = "lblVoucherAud"
        Me.lblVoucherAud.Size = New System.Drawing.Size(71, 79)
        Me.lblVoucherAud.TabIndex = 24
        Me.lblVoucherAud.Tag = "17012"
        Me.lblVoucherAud.Text = "凭证审核"
        Me.lblVoucherAud.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'PictureBox5
        '
        Me.PictureBox5.Image = CType(resources.GetObject("PictureBox5.Image"), System.Drawing.Image)
        Me.PictureBox5.Location = New System.Drawing.Point(189, 258)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(25, 45)
        Me.PictureBox5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox5.TabIndex = 23
        Me.PictureBox5.TabStop = False
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = My.Resources.Resources.right
        Me.PictureBox4.Location = New System.Drawing.Point(531, 201)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(55, 24)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox4.TabIndex = 22
        Me.PictureBox4.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = My.Resources.Resources.right
        Me.PictureBox3.Location = New System.Drawing.Point(385, 201)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(55, 24)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox3.TabIndex = 22
        Me.PictureBox3.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(189, 132)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(25, 45)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox2.TabIndex = 22
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.right
        Me.PictureBox1.Location = New System.Drawing.Point(242, 201)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(55, 24)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 22
        Me.PictureBox1.TabStop = False
        '
        'PictureBox6
        '
        Me.PictureBox6.Image = My.Resources.Resources.right
        Me.PictureBox6.Location = New System.Drawing.Point(101, 201)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(55, 24)
        Me.PictureBox6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox6.TabIndex = 22
        Me.PictureBox6.TabStop = False
        '
        'lblVoucherFind
        '
        Me.lblVoucherFind.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblVoucherFind.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.lblVoucherFind.Image = CType(resources.GetObject("lblVoucherFind.Image"), System.Drawing.Image)
        Me.lblVoucherFind.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblVoucherFind.Location = New System.Drawing.Point(162, 180)
        Me.lblVoucherFind.Name = "lblVoucherFind"
        Me.lblVoucherFind.Size = New System.Drawing.Size(79, 69)
        Me.lblVoucherFind.TabIndex = 21
        Me.lblVoucherFind.Tag = "17015"
        Me.lblVoucherFind.Text = "凭证查询"
        Me.lblVoucherFind.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblAutoAccDef
        '
        Me.lblAutoAccDef.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAutoAccDef.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.lblAutoAccDef.Image = CType(resources.GetObject("lblAutoAccDef.Image"), System.Drawing.Image)
        Me.lblAutoAccDef.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblAutoAccDef.Location = New System.Drawing.Point(412, 14)
        Me.lblAutoAccDef.Name = "lblAutoAccDef"
        Me.lblAutoAccDef.Size = New System.Drawing.Size(117, 17)
        Me.lblAutoAccDef.TabIndex = 16
        Me.lblAutoAccDef.Tag = "30775"
        Me.lblAutoAccDef.Text = " 自动转账定义"
        Me.lblAutoAccDef.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCredSort
        '
        Me.lblCredSort.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCredSort.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.lblCredSort.Image = CType(resources.GetObject("lblCredSort.Image"), System.Drawing.Image)
        Me.lblCredSort.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblCredSort.Location = New System.Drawing.Point(160, 14)
        Me.lblCredSort.Name = "lblCredSort"
        Me.lblCredSort.Size = New System.Drawing.Size(94, 17)
        Me.lblCredSort.TabIndex = 4
        Me.lblCredSort.Tag = "33520"
        Me.lblCredSort.Text = " 凭证类别"
        Me.lblCredSort.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSaveCardStart
        '
        Me.lblSaveCardStart.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblSaveCardStart.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.lblSaveCardStart.Image = CType(resources.GetObject("lblSaveCardStart.Image"), System.Drawing.Image)
        Me.lblSaveCardStart.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblSaveCardStart.Location = New System.Drawing.Point(18, 180)
        Me.lblSaveCardStart.Name = "lblSaveCardStart"
        Me.lblSaveCardStart.Size = New System.Drawing.Size(79, 69)
        Me.lblSaveCardStart.TabIndex = 10
        Me.lblSaveCardStart.Tag = "17011"
        Me.lblSaveCardStart.Text = "填制凭证"
        Me.lblSaveCardStart.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblBurSar
        '
        Me.lblBurSar.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblBurSar.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.lblBurSar.Image = CType(resources.GetObject("lblBurSar.Image"), System.Drawing.Image)
        Me.lblBurSar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblBurSar.Location = New System.Drawing.Point(286, 14)
        Me.lblBurSar.Name = "lblBurSar"
        Me.lblBurSar.Size = New System.Drawing.Size(94, 17)
        Me.lblBurSar.TabIndex = 7
        Me.lblBurSar.Tag = "30770"
        Me.lblBurSar.Text = "  会计科目"
        Me.lblBurSar.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSettle
        '
        Me.lblSettle.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblSettle.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.lblSettle.Image = CType(resources.GetObject("lblSettle.Image"), System.Drawing.Image)
        Me.lblSettle.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblSettle.Location = New System.Drawing.Point(591, 180)
        Me.lblSettle.Name = "lblSettle"
        Me.lblSettle.Size = New System.Drawing.Size(79, 69)
        Me.lblSettle.TabIndex = 4
        Me.lblSettle.Tag = "80116"
        Me.lblSettle.Text = "结    账"
        Me.lblSettle.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblFactureMem
        '
        Me.lblFactureMem.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblFactureMem.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.lblFactureMem.Image = CType(resources.GetObject("lblFactureMem.Image"), System.Drawing.Image)
        Me.lblFactureMem.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblFactureMem.Location = New System.Drawing.Point(166, 61)
        Me.lblFactureMem.Name = "lblFactureMem"
        Me.lblFactureMem.Size = New System.Drawing.Size(69, 64)
        Me.lblFactureMem.TabIndex = 0
        Me.lblFactureMem.Tag = "80121"
        Me.lblFactureMem.Text = "结转损益"
        Me.lblFactureMem.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblRamusSetup
        '
        Me.lblRamusSetup.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblRamusSetup.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.lblRamusSetup.Image = CType(resources.GetObject("lblRamusSetup.Image"), System.Drawing.Image)
        Me.lblRamusSetup.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblRamusSetup.Location = New System.Drawing.Point(45, 14)
        Me.lblRamusSetup.Name = "lblRamusSetup"
        Me.lblRamusSetup.Size = New System.Drawing.Size(83, 17)
        Me.lblRamusSetup.TabIndex = 2
        Me.lblRamusSetup.Tag = "30100"
        Me.lblRamusSetup.Text = "分支机构"
        Me.lblRamusSetup.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlRight
        '
        Me.pnlRight.BackColor = System.Drawing.Color.Transparent
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlRight.Location = New System.Drawing.Point(0, 0)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(16, 473)
        Me.pnlRight.TabIndex = 6
        '
        'pnlSetTopDesk
        '
        Me.pnlSetTopDesk.BackColor = System.Drawing.Color.Transparent
        Me.pnlSetTopDesk.Controls.Add(Me.lblSetTopDesk)
        Me.pnlSetTopDesk.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlSetTopDesk.Location = New System.Drawing.Point(704, 0)
        Me.pnlSetTopDesk.Name = "pnlSetTopDesk"
        Me.pnlSetTopDesk.Size = New System.Drawing.Size(20, 473)
        Me.pnlSetTopDesk.TabIndex = 4
        '
        'lblSetTopDesk
        '
        Me.lblSetTopDesk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSetTopDesk.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblSetTopDesk.Image = CType(resources.GetObject("lblSetTopDesk.Image"), System.Drawing.Image)
        Me.lblSetTopDesk.Location = New System.Drawing.Point(2, 2)
        Me.lblSetTopDesk.Name = "lblSetTopDesk"
        Me.lblSetTopDesk.Size = New System.Drawing.Size(16, 16)
        Me.lblSetTopDesk.TabIndex = 16
        Me.lblSetTopDesk.Visible = False
        '
        'PictureBox7
        '
        Me.PictureBox7.BackgroundImage = My.Resources.Resources.splite1
        Me.PictureBox7.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox7.Location = New System.Drawing.Point(33, 44)
        Me.PictureBox7.Margin = New System.Windows.Forms.Padding(0, 0, 0, 0)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(604, 9)
        Me.PictureBox7.TabIndex = 27
        Me.PictureBox7.TabStop = False
        '
        'BackForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.AutoScroll = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(724, 473)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnlLsv)
        Me.Controls.Add(Me.pnlRight)
        Me.Controls.Add(Me.pnlSetTopDesk)
        Me.DisableTheme = True
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "BackForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "导航窗口"
        Me.pnlLsv.ResumeLayout(False)
        Me.pnlMemFacture.ResumeLayout(False)
        Me.pnlMemFacture.PerformLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSetTopDesk.ResumeLayout(False)
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
