<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LocalRegForm
    Inherits SystemShare.ImeForm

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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblServerAddress As System.Windows.Forms.Label
    Friend WithEvents lblHttpPort As System.Windows.Forms.Label
    Friend WithEvents txtServerAddress As System.Windows.Forms.TextBox
    Friend WithEvents txtHttpPort As System.Windows.Forms.TextBox
    Friend WithEvents txtUnitID As System.Windows.Forms.TextBox
    Friend WithEvents txtMachineID As System.Windows.Forms.TextBox
    Friend WithEvents grbConnectMethod As System.Windows.Forms.GroupBox
    Friend WithEvents lblMachineID As System.Windows.Forms.Label
    Friend WithEvents rdbWWW As System.Windows.Forms.RadioButton
    Friend WithEvents rdbVPN As System.Windows.Forms.RadioButton
    Friend WithEvents btnSoftReg As System.Windows.Forms.Button
    Friend WithEvents pnlPOSTxt As System.Windows.Forms.Panel
    Friend WithEvents txtAccNO As System.Windows.Forms.TextBox
    Friend WithEvents txtMachineNO As System.Windows.Forms.TextBox
    Friend WithEvents lblAccNO As System.Windows.Forms.Label
    Friend WithEvents lblMachineNO As System.Windows.Forms.Label
    Friend WithEvents pnlVPNTxt As System.Windows.Forms.Panel
    Friend WithEvents lblUserCode As System.Windows.Forms.Label
    Friend WithEvents pnlBasic As System.Windows.Forms.Panel

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LocalRegForm))
        Me.lblMachineID = New System.Windows.Forms.Label
        Me.txtUnitID = New System.Windows.Forms.TextBox
        Me.txtMachineID = New System.Windows.Forms.TextBox
        Me.btnSoftReg = New System.Windows.Forms.Button
        Me.lblServerAddress = New System.Windows.Forms.Label
        Me.lblHttpPort = New System.Windows.Forms.Label
        Me.txtServerAddress = New System.Windows.Forms.TextBox
        Me.txtHttpPort = New System.Windows.Forms.TextBox
        Me.rdbWWW = New System.Windows.Forms.RadioButton
        Me.rdbVPN = New System.Windows.Forms.RadioButton
        Me.grbConnectMethod = New System.Windows.Forms.GroupBox
        Me.pnlPOSTxt = New System.Windows.Forms.Panel
        Me.txtAccNO = New System.Windows.Forms.TextBox
        Me.txtMachineNO = New System.Windows.Forms.TextBox
        Me.lblAccNO = New System.Windows.Forms.Label
        Me.lblMachineNO = New System.Windows.Forms.Label
        Me.pnlVPNTxt = New System.Windows.Forms.Panel
        Me.pnlBasic = New System.Windows.Forms.Panel
        Me.lblUserCode = New System.Windows.Forms.Label
        Me.grbConnectMethod.SuspendLayout()
        Me.pnlPOSTxt.SuspendLayout()
        Me.pnlVPNTxt.SuspendLayout()
        Me.pnlBasic.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblMachineID
        '
        Me.lblMachineID.AutoSize = True
        Me.lblMachineID.Location = New System.Drawing.Point(8, 40)
        Me.lblMachineID.Name = "lblMachineID"
        Me.lblMachineID.Size = New System.Drawing.Size(53, 12)
        Me.lblMachineID.TabIndex = 2
        Me.lblMachineID.Text = "机器号："
        Me.lblMachineID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtUnitID
        '
        Me.txtUnitID.Location = New System.Drawing.Point(112, 8)
        Me.txtUnitID.Name = "txtUnitID"
        Me.txtUnitID.Size = New System.Drawing.Size(144, 21)
        Me.txtUnitID.TabIndex = 1
        '
        'txtMachineID
        '
        Me.txtMachineID.BackColor = System.Drawing.SystemColors.Window
        Me.txtMachineID.Enabled = False
        Me.txtMachineID.Location = New System.Drawing.Point(112, 40)
        Me.txtMachineID.Name = "txtMachineID"
        Me.txtMachineID.Size = New System.Drawing.Size(144, 21)
        Me.txtMachineID.TabIndex = 3
        '
        'btnSoftReg
        '
        Me.btnSoftReg.BackColor = System.Drawing.SystemColors.Control
        Me.btnSoftReg.Location = New System.Drawing.Point(144, 264)
        Me.btnSoftReg.Name = "btnSoftReg"
        Me.btnSoftReg.Size = New System.Drawing.Size(96, 32)
        Me.btnSoftReg.TabIndex = 4
        Me.btnSoftReg.Text = "提交注册"
        Me.btnSoftReg.UseVisualStyleBackColor = True
        '
        'lblServerAddress
        '
        Me.lblServerAddress.AutoSize = True
        Me.lblServerAddress.Location = New System.Drawing.Point(8, 12)
        Me.lblServerAddress.Name = "lblServerAddress"
        Me.lblServerAddress.Size = New System.Drawing.Size(77, 12)
        Me.lblServerAddress.TabIndex = 4
        Me.lblServerAddress.Text = "服务器地址："
        Me.lblServerAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHttpPort
        '
        Me.lblHttpPort.AutoSize = True
        Me.lblHttpPort.Location = New System.Drawing.Point(8, 40)
        Me.lblHttpPort.Name = "lblHttpPort"
        Me.lblHttpPort.Size = New System.Drawing.Size(161, 12)
        Me.lblHttpPort.TabIndex = 6
        Me.lblHttpPort.Text = "通信端口(建议使用默认值)："
        Me.lblHttpPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtServerAddress
        '
        Me.txtServerAddress.Location = New System.Drawing.Point(112, 6)
        Me.txtServerAddress.Name = "txtServerAddress"
        Me.txtServerAddress.Size = New System.Drawing.Size(144, 21)
        Me.txtServerAddress.TabIndex = 5
        '
        'txtHttpPort
        '
        Me.txtHttpPort.Location = New System.Drawing.Point(200, 34)
        Me.txtHttpPort.Name = "txtHttpPort"
        Me.txtHttpPort.Size = New System.Drawing.Size(56, 21)
        Me.txtHttpPort.TabIndex = 7
        Me.txtHttpPort.Text = "8088"
        '
        'rdbWWW
        '
        Me.rdbWWW.Location = New System.Drawing.Point(224, 16)
        Me.rdbWWW.Name = "rdbWWW"
        Me.rdbWWW.Size = New System.Drawing.Size(104, 24)
        Me.rdbWWW.TabIndex = 10
        Me.rdbWWW.Text = "动态IP方式"
        '
        'rdbVPN
        '
        Me.rdbVPN.Location = New System.Drawing.Point(16, 16)
        Me.rdbVPN.Name = "rdbVPN"
        Me.rdbVPN.Size = New System.Drawing.Size(200, 24)
        Me.rdbVPN.TabIndex = 11
        Me.rdbVPN.Text = "固定IP/域名/VPN/局域网"
        '
        'grbConnectMethod
        '
        Me.grbConnectMethod.BackColor = System.Drawing.Color.Transparent
        Me.grbConnectMethod.Controls.Add(Me.rdbWWW)
        Me.grbConnectMethod.Controls.Add(Me.rdbVPN)
        Me.grbConnectMethod.Location = New System.Drawing.Point(24, 8)
        Me.grbConnectMethod.Name = "grbConnectMethod"
        Me.grbConnectMethod.Size = New System.Drawing.Size(336, 48)
        Me.grbConnectMethod.TabIndex = 0
        Me.grbConnectMethod.TabStop = False
        Me.grbConnectMethod.Text = "通信方式"
        '
        'pnlPOSTxt
        '
        Me.pnlPOSTxt.BackColor = System.Drawing.Color.Transparent
        Me.pnlPOSTxt.Controls.Add(Me.txtAccNO)
        Me.pnlPOSTxt.Controls.Add(Me.txtMachineNO)
        Me.pnlPOSTxt.Controls.Add(Me.lblAccNO)
        Me.pnlPOSTxt.Controls.Add(Me.lblMachineNO)
        Me.pnlPOSTxt.Location = New System.Drawing.Point(32, 180)
        Me.pnlPOSTxt.Name = "pnlPOSTxt"
        Me.pnlPOSTxt.Size = New System.Drawing.Size(272, 64)
        Me.pnlPOSTxt.TabIndex = 3
        '
        'txtAccNO
        '
        Me.txtAccNO.BackColor = System.Drawing.SystemColors.Window
        Me.txtAccNO.Location = New System.Drawing.Point(112, 40)
        Me.txtAccNO.Name = "txtAccNO"
        Me.txtAccNO.Size = New System.Drawing.Size(144, 21)
        Me.txtAccNO.TabIndex = 3
        Me.txtAccNO.Text = "1001"
        '
        'txtMachineNO
        '
        Me.txtMachineNO.Location = New System.Drawing.Point(112, 8)
        Me.txtMachineNO.Name = "txtMachineNO"
        Me.txtMachineNO.Size = New System.Drawing.Size(144, 21)
        Me.txtMachineNO.TabIndex = 1
        Me.txtMachineNO.Text = "1"
        '
        'lblAccNO
        '
        Me.lblAccNO.AutoSize = True
        Me.lblAccNO.Location = New System.Drawing.Point(8, 40)
        Me.lblAccNO.Name = "lblAccNO"
        Me.lblAccNO.Size = New System.Drawing.Size(53, 12)
        Me.lblAccNO.TabIndex = 2
        Me.lblAccNO.Text = "账套号："
        Me.lblAccNO.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMachineNO
        '
        Me.lblMachineNO.AutoSize = True
        Me.lblMachineNO.Location = New System.Drawing.Point(8, 8)
        Me.lblMachineNO.Name = "lblMachineNO"
        Me.lblMachineNO.Size = New System.Drawing.Size(53, 12)
        Me.lblMachineNO.TabIndex = 0
        Me.lblMachineNO.Text = "台  号："
        Me.lblMachineNO.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlVPNTxt
        '
        Me.pnlVPNTxt.BackColor = System.Drawing.Color.Transparent
        Me.pnlVPNTxt.Controls.Add(Me.txtHttpPort)
        Me.pnlVPNTxt.Controls.Add(Me.txtServerAddress)
        Me.pnlVPNTxt.Controls.Add(Me.lblHttpPort)
        Me.pnlVPNTxt.Controls.Add(Me.lblServerAddress)
        Me.pnlVPNTxt.Location = New System.Drawing.Point(32, 122)
        Me.pnlVPNTxt.Name = "pnlVPNTxt"
        Me.pnlVPNTxt.Size = New System.Drawing.Size(272, 56)
        Me.pnlVPNTxt.TabIndex = 2
        '
        'pnlBasic
        '
        Me.pnlBasic.BackColor = System.Drawing.Color.Transparent
        Me.pnlBasic.Controls.Add(Me.lblUserCode)
        Me.pnlBasic.Controls.Add(Me.txtMachineID)
        Me.pnlBasic.Controls.Add(Me.txtUnitID)
        Me.pnlBasic.Controls.Add(Me.lblMachineID)
        Me.pnlBasic.Location = New System.Drawing.Point(32, 58)
        Me.pnlBasic.Name = "pnlBasic"
        Me.pnlBasic.Size = New System.Drawing.Size(272, 64)
        Me.pnlBasic.TabIndex = 1
        '
        'lblUserCode
        '
        Me.lblUserCode.AutoSize = True
        Me.lblUserCode.Location = New System.Drawing.Point(8, 8)
        Me.lblUserCode.Name = "lblUserCode"
        Me.lblUserCode.Size = New System.Drawing.Size(53, 12)
        Me.lblUserCode.TabIndex = 0
        Me.lblUserCode.Text = "用户号："
        Me.lblUserCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LocalRegForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(384, 308)
        Me.Controls.Add(Me.pnlBasic)
        Me.Controls.Add(Me.pnlVPNTxt)
        Me.Controls.Add(Me.pnlPOSTxt)
        Me.Controls.Add(Me.btnSoftReg)
        Me.Controls.Add(Me.grbConnectMethod)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LocalRegForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "启网软件注册"
        Me.grbConnectMethod.ResumeLayout(False)
        Me.pnlPOSTxt.ResumeLayout(False)
        Me.pnlPOSTxt.PerformLayout()
        Me.pnlVPNTxt.ResumeLayout(False)
        Me.pnlVPNTxt.PerformLayout()
        Me.pnlBasic.ResumeLayout(False)
        Me.pnlBasic.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
