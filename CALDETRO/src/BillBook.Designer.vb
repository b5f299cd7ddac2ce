<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BillBook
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

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BillBook))
        Me.pnlBack = New System.Windows.Forms.Panel
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.lblBalance = New System.Windows.Forms.Label
        Me.lblContract = New System.Windows.Forms.Label
        Me.lblInput = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lblBankInput = New System.Windows.Forms.Label
        Me.lblAccountAcc = New System.Windows.Forms.Label
        Me.lblBankAccount = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblPayment = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.lblSetTopDesk = New System.Windows.Forms.Label
        Me.cmInput = New System.Windows.Forms.ContextMenu
        Me.miDaily = New System.Windows.Forms.MenuItem
        Me.miBank = New System.Windows.Forms.MenuItem
        Me.pnlBack.SuspendLayout()
        Me.Panel5.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBack
        '
        Me.pnlBack.BackColor = System.Drawing.Color.Transparent
        Me.pnlBack.Controls.Add(Me.Panel5)
        Me.pnlBack.Controls.Add(Me.Panel3)
        Me.pnlBack.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBack.Location = New System.Drawing.Point(16, 0)
        Me.pnlBack.Name = "pnlBack"
        Me.pnlBack.Size = New System.Drawing.Size(656, 459)
        Me.pnlBack.TabIndex = 3
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.lblBalance)
        Me.Panel5.Controls.Add(Me.lblContract)
        Me.Panel5.Controls.Add(Me.lblInput)
        Me.Panel5.Controls.Add(Me.Label1)
        Me.Panel5.Controls.Add(Me.PictureBox1)
        Me.Panel5.Controls.Add(Me.lblBankInput)
        Me.Panel5.Controls.Add(Me.lblAccountAcc)
        Me.Panel5.Controls.Add(Me.lblBankAccount)
        Me.Panel5.Controls.Add(Me.Label6)
        Me.Panel5.Controls.Add(Me.Label2)
        Me.Panel5.Controls.Add(Me.lblPayment)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(0, 25)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(656, 434)
        Me.Panel5.TabIndex = 0
        Me.Panel5.Tag = "11792"
        '
        'lblBalance
        '
        Me.lblBalance.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblBalance.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.lblBalance.Image = My.Resources.Resources.adjust
        Me.lblBalance.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblBalance.Location = New System.Drawing.Point(271, 215)
        Me.lblBalance.Name = "lblBalance"
        Me.lblBalance.Size = New System.Drawing.Size(69, 69)
        Me.lblBalance.TabIndex = 26
        Me.lblBalance.Tag = "11791"
        Me.lblBalance.Text = "余额调节表"
        Me.lblBalance.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblContract
        '
        Me.lblContract.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblContract.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.lblContract.Image = My.Resources.Resources.com
        Me.lblContract.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblContract.Location = New System.Drawing.Point(272, 86)
        Me.lblContract.Name = "lblContract"
        Me.lblContract.Size = New System.Drawing.Size(60, 69)
        Me.lblContract.TabIndex = 22
        Me.lblContract.Tag = "11790"
        Me.lblContract.Text = "对账"
        Me.lblContract.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblInput
        '
        Me.lblInput.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblInput.Image = My.Resources.Resources._1298015203_stock_task
        Me.lblInput.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblInput.Location = New System.Drawing.Point(54, 87)
        Me.lblInput.Name = "lblInput"
        Me.lblInput.Size = New System.Drawing.Size(72, 68)
        Me.lblInput.TabIndex = 8
        Me.lblInput.Tag = ""
        Me.lblInput.Text = "业务录入"
        Me.lblInput.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label1
        '
        Me.Label1.Image = My.Resources.Resources.billl
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label1.Location = New System.Drawing.Point(119, 105)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(158, 23)
        Me.Label1.TabIndex = 24
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImage = My.Resources.Resources.splite1
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox1.Location = New System.Drawing.Point(15, 42)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(589, 9)
        Me.PictureBox1.TabIndex = 23
        Me.PictureBox1.TabStop = False
        '
        'lblBankInput
        '
        Me.lblBankInput.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblBankInput.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.lblBankInput.Image = CType(resources.GetObject("lblBankInput.Image"), System.Drawing.Image)
        Me.lblBankInput.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblBankInput.Location = New System.Drawing.Point(426, 13)
        Me.lblBankInput.Name = "lblBankInput"
        Me.lblBankInput.Size = New System.Drawing.Size(113, 21)
        Me.lblBankInput.TabIndex = 5
        Me.lblBankInput.Tag = "11786"
        Me.lblBankInput.Text = "初始未达项录入"
        Me.lblBankInput.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAccountAcc
        '
        Me.lblAccountAcc.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAccountAcc.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.lblAccountAcc.Image = CType(resources.GetObject("lblAccountAcc.Image"), System.Drawing.Image)
        Me.lblAccountAcc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblAccountAcc.Location = New System.Drawing.Point(253, 13)
        Me.lblAccountAcc.Name = "lblAccountAcc"
        Me.lblAccountAcc.Size = New System.Drawing.Size(79, 21)
        Me.lblAccountAcc.TabIndex = 4
        Me.lblAccountAcc.Tag = "11792"
        Me.lblAccountAcc.Text = "账户期初"
        Me.lblAccountAcc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblBankAccount
        '
        Me.lblBankAccount.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblBankAccount.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.lblBankAccount.Image = CType(resources.GetObject("lblBankAccount.Image"), System.Drawing.Image)
        Me.lblBankAccount.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblBankAccount.Location = New System.Drawing.Point(75, 13)
        Me.lblBankAccount.Name = "lblBankAccount"
        Me.lblBankAccount.Size = New System.Drawing.Size(101, 21)
        Me.lblBankAccount.TabIndex = 3
        Me.lblBankAccount.Tag = "30710"
        Me.lblBankAccount.Text = "现金银行账户"
        Me.lblBankAccount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Image = My.Resources.Resources.down
        Me.Label6.Location = New System.Drawing.Point(290, 162)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(34, 52)
        Me.Label6.TabIndex = 18
        '
        'Label2
        '
        Me.Label2.Image = My.Resources.Resources.billl
        Me.Label2.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label2.Location = New System.Drawing.Point(322, 105)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(166, 23)
        Me.Label2.TabIndex = 14
        '
        'lblPayment
        '
        Me.lblPayment.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblPayment.Image = My.Resources.Resources._1298015518_kwallet
        Me.lblPayment.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblPayment.Location = New System.Drawing.Point(483, 87)
        Me.lblPayment.Name = "lblPayment"
        Me.lblPayment.Size = New System.Drawing.Size(62, 65)
        Me.lblPayment.TabIndex = 13
        Me.lblPayment.Tag = "11794"
        Me.lblPayment.Text = "结账"
        Me.lblPayment.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(656, 25)
        Me.Panel3.TabIndex = 0
        '
        'pnlLeft
        '
        Me.pnlLeft.BackColor = System.Drawing.Color.Transparent
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(16, 459)
        Me.pnlLeft.TabIndex = 4
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.Transparent
        Me.Panel4.Controls.Add(Me.lblSetTopDesk)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel4.Location = New System.Drawing.Point(672, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(20, 459)
        Me.Panel4.TabIndex = 5
        '
        'lblSetTopDesk
        '
        Me.lblSetTopDesk.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblSetTopDesk.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSetTopDesk.Image = CType(resources.GetObject("lblSetTopDesk.Image"), System.Drawing.Image)
        Me.lblSetTopDesk.Location = New System.Drawing.Point(0, 0)
        Me.lblSetTopDesk.Name = "lblSetTopDesk"
        Me.lblSetTopDesk.Size = New System.Drawing.Size(20, 16)
        Me.lblSetTopDesk.TabIndex = 19
        Me.lblSetTopDesk.Visible = False
        '
        'cmInput
        '
        Me.cmInput.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miDaily, Me.miBank})
        '
        'miDaily
        '
        Me.miDaily.Index = 0
        Me.miDaily.Tag = "11787"
        Me.miDaily.Text = "日记账录入"
        '
        'miBank
        '
        Me.miBank.Index = 1
        Me.miBank.Tag = "11789"
        Me.miBank.Text = "银行对账单录入"
        '
        'BillBook
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(692, 459)
        Me.Controls.Add(Me.pnlBack)
        Me.Controls.Add(Me.pnlLeft)
        Me.Controls.Add(Me.Panel4)
        Me.DisableTheme = True
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "BillBook"
        Me.Text = "出纳管理"
        Me.pnlBack.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblContract As System.Windows.Forms.Label
    Friend WithEvents pnlBack As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents lblInput As System.Windows.Forms.Label
    Friend WithEvents lblBankInput As System.Windows.Forms.Label
    Friend WithEvents lblAccountAcc As System.Windows.Forms.Label
    Friend WithEvents lblBankAccount As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblPayment As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Public WithEvents lblSetTopDesk As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblBalance As System.Windows.Forms.Label
    Public WithEvents cmInput As System.Windows.Forms.ContextMenu
    Public WithEvents miDaily As System.Windows.Forms.MenuItem
    Public WithEvents miBank As System.Windows.Forms.MenuItem
End Class
