<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GetUnitIDForm
    Inherits ImeForm

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GetUnitIDForm))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtJUnitID = New System.Windows.Forms.TextBox()
        Me.btnRegister = New System.Windows.Forms.Button()
        Me.lblMachineCodeText = New System.Windows.Forms.Label()
        Me.lblMachineCode = New System.Windows.Forms.Label()
        Me.btnOnTrial = New System.Windows.Forms.Button()
        Me.lblJMemo1 = New System.Windows.Forms.Label()
        Me.grbJRegisterInfo = New System.Windows.Forms.GroupBox()
        Me.txtTel = New System.Windows.Forms.TextBox()
        Me.txtLinkMan = New System.Windows.Forms.TextBox()
        Me.txtClient = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.grbJMemo = New System.Windows.Forms.GroupBox()
        Me.lblJMemo3 = New System.Windows.Forms.Label()
        Me.lblJMemo2 = New System.Windows.Forms.Label()
        Me.grbJRegisterInfo.SuspendLayout()
        Me.grbJMemo.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(25, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "用户号："
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtJUnitID
        '
        Me.txtJUnitID.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtJUnitID.Location = New System.Drawing.Point(92, 17)
        Me.txtJUnitID.MaxLength = 50
        Me.txtJUnitID.Name = "txtJUnitID"
        Me.txtJUnitID.Size = New System.Drawing.Size(176, 23)
        Me.txtJUnitID.TabIndex = 1
        '
        'btnRegister
        '
        Me.btnRegister.BackColor = System.Drawing.SystemColors.Control
        Me.btnRegister.Location = New System.Drawing.Point(155, 307)
        Me.btnRegister.Name = "btnRegister"
        Me.btnRegister.Size = New System.Drawing.Size(101, 24)
        Me.btnRegister.TabIndex = 5
        Me.btnRegister.Text = "提交注册"
        Me.btnRegister.UseVisualStyleBackColor = True
        '
        'lblMachineCodeText
        '
        Me.lblMachineCodeText.BackColor = System.Drawing.SystemColors.Window
        Me.lblMachineCodeText.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMachineCodeText.Location = New System.Drawing.Point(92, 153)
        Me.lblMachineCodeText.Name = "lblMachineCodeText"
        Me.lblMachineCodeText.Size = New System.Drawing.Size(176, 24)
        Me.lblMachineCodeText.TabIndex = 3
        Me.lblMachineCodeText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMachineCode
        '
        Me.lblMachineCode.Location = New System.Drawing.Point(25, 161)
        Me.lblMachineCode.Name = "lblMachineCode"
        Me.lblMachineCode.Size = New System.Drawing.Size(56, 16)
        Me.lblMachineCode.TabIndex = 10
        Me.lblMachineCode.Text = "机器号："
        Me.lblMachineCode.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnOnTrial
        '
        Me.btnOnTrial.BackColor = System.Drawing.SystemColors.Control
        Me.btnOnTrial.Location = New System.Drawing.Point(24, 311)
        Me.btnOnTrial.Name = "btnOnTrial"
        Me.btnOnTrial.Size = New System.Drawing.Size(75, 23)
        Me.btnOnTrial.TabIndex = 6
        Me.btnOnTrial.Text = "软件试用"
        Me.btnOnTrial.UseVisualStyleBackColor = True
        Me.btnOnTrial.Visible = False
        '
        'lblJMemo1
        '
        Me.lblJMemo1.AutoSize = True
        Me.lblJMemo1.Location = New System.Drawing.Point(16, 16)
        Me.lblJMemo1.Name = "lblJMemo1"
        Me.lblJMemo1.Size = New System.Drawing.Size(275, 12)
        Me.lblJMemo1.TabIndex = 6
        Me.lblJMemo1.Text = "请输入用户号并提交注册,本公司将尽快给予办理。"
        '
        'grbJRegisterInfo
        '
        Me.grbJRegisterInfo.BackColor = System.Drawing.Color.Transparent
        Me.grbJRegisterInfo.Controls.Add(Me.txtTel)
        Me.grbJRegisterInfo.Controls.Add(Me.txtLinkMan)
        Me.grbJRegisterInfo.Controls.Add(Me.txtClient)
        Me.grbJRegisterInfo.Controls.Add(Me.Label4)
        Me.grbJRegisterInfo.Controls.Add(Me.Label3)
        Me.grbJRegisterInfo.Controls.Add(Me.lblMachineCodeText)
        Me.grbJRegisterInfo.Controls.Add(Me.lblMachineCode)
        Me.grbJRegisterInfo.Controls.Add(Me.Label1)
        Me.grbJRegisterInfo.Controls.Add(Me.txtJUnitID)
        Me.grbJRegisterInfo.Controls.Add(Me.Label2)
        Me.grbJRegisterInfo.Location = New System.Drawing.Point(28, 16)
        Me.grbJRegisterInfo.Name = "grbJRegisterInfo"
        Me.grbJRegisterInfo.Size = New System.Drawing.Size(328, 192)
        Me.grbJRegisterInfo.TabIndex = 0
        Me.grbJRegisterInfo.TabStop = False
        Me.grbJRegisterInfo.Text = "注册提交信息"
        '
        'txtTel
        '
        Me.txtTel.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtTel.Location = New System.Drawing.Point(92, 119)
        Me.txtTel.MaxLength = 50
        Me.txtTel.Name = "txtTel"
        Me.txtTel.Size = New System.Drawing.Size(176, 23)
        Me.txtTel.TabIndex = 4
        '
        'txtLinkMan
        '
        Me.txtLinkMan.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtLinkMan.Location = New System.Drawing.Point(92, 85)
        Me.txtLinkMan.MaxLength = 50
        Me.txtLinkMan.Name = "txtLinkMan"
        Me.txtLinkMan.Size = New System.Drawing.Size(176, 23)
        Me.txtLinkMan.TabIndex = 3
        '
        'txtClient
        '
        Me.txtClient.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtClient.Location = New System.Drawing.Point(92, 51)
        Me.txtClient.MaxLength = 50
        Me.txtClient.Name = "txtClient"
        Me.txtClient.Size = New System.Drawing.Size(176, 23)
        Me.txtClient.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(17, 92)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 16)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "联系人："
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(33, 126)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 16)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "电话："
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(9, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "客户名称："
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'grbJMemo
        '
        Me.grbJMemo.BackColor = System.Drawing.Color.Transparent
        Me.grbJMemo.Controls.Add(Me.lblJMemo3)
        Me.grbJMemo.Controls.Add(Me.lblJMemo2)
        Me.grbJMemo.Controls.Add(Me.lblJMemo1)
        Me.grbJMemo.Location = New System.Drawing.Point(28, 213)
        Me.grbJMemo.Name = "grbJMemo"
        Me.grbJMemo.Size = New System.Drawing.Size(328, 80)
        Me.grbJMemo.TabIndex = 1
        Me.grbJMemo.TabStop = False
        '
        'lblJMemo3
        '
        Me.lblJMemo3.AutoSize = True
        Me.lblJMemo3.Location = New System.Drawing.Point(16, 56)
        Me.lblJMemo3.Name = "lblJMemo3"
        Me.lblJMemo3.Size = New System.Drawing.Size(197, 12)
        Me.lblJMemo3.TabIndex = 8
        Me.lblJMemo3.Text = "版权所有：广州市启网软件有限公司"
        '
        'lblJMemo2
        '
        Me.lblJMemo2.AutoSize = True
        Me.lblJMemo2.Location = New System.Drawing.Point(16, 36)
        Me.lblJMemo2.Name = "lblJMemo2"
        Me.lblJMemo2.Size = New System.Drawing.Size(239, 12)
        Me.lblJMemo2.TabIndex = 7
        Me.lblJMemo2.Text = "软件注册咨询电话：020-55501234 55505678"
        '
        'GetUnitIDForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(384, 341)
        Me.Controls.Add(Me.grbJMemo)
        Me.Controls.Add(Me.grbJRegisterInfo)
        Me.Controls.Add(Me.btnOnTrial)
        Me.Controls.Add(Me.btnRegister)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GetUnitIDForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "启网分销.NET软件注册"
        Me.grbJRegisterInfo.ResumeLayout(False)
        Me.grbJRegisterInfo.PerformLayout()
        Me.grbJMemo.ResumeLayout(False)
        Me.grbJMemo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtJUnitID As System.Windows.Forms.TextBox
    Friend WithEvents lblMachineCodeText As System.Windows.Forms.Label
    Friend WithEvents lblMachineCode As System.Windows.Forms.Label
    Friend WithEvents btnRegister As System.Windows.Forms.Button
    Friend WithEvents btnOnTrial As System.Windows.Forms.Button
    Friend WithEvents lblJMemo1 As System.Windows.Forms.Label
    Friend WithEvents grbJRegisterInfo As System.Windows.Forms.GroupBox
    Friend WithEvents grbJMemo As System.Windows.Forms.GroupBox
    Friend WithEvents lblJMemo2 As System.Windows.Forms.Label
    Friend WithEvents lblJMemo3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtClient As System.Windows.Forms.TextBox
    Friend WithEvents txtLinkMan As System.Windows.Forms.TextBox
    Friend WithEvents txtTel As System.Windows.Forms.TextBox
End Class
