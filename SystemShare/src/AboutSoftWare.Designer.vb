<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutSoftWare
    Inherits System.Windows.Forms.Form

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

    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblCopyRight As System.Windows.Forms.Label
    Friend WithEvents lblTel As System.Windows.Forms.Label
    Friend WithEvents lblNetAddress As System.Windows.Forms.Label
    Friend WithEvents libNetAddress As System.Windows.Forms.LinkLabel
    Friend WithEvents lblVersionText As System.Windows.Forms.Label
    Friend WithEvents lblJUserCode As System.Windows.Forms.Label
    Friend WithEvents lblJMachineID As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AboutSoftWare))
        Me.lblVersion = New System.Windows.Forms.Label
        Me.lblVersionText = New System.Windows.Forms.Label
        Me.lblCopyRight = New System.Windows.Forms.Label
        Me.lblTel = New System.Windows.Forms.Label
        Me.lblNetAddress = New System.Windows.Forms.Label
        Me.libNetAddress = New System.Windows.Forms.LinkLabel
        Me.lblJUserCode = New System.Windows.Forms.Label
        Me.lblJMachineID = New System.Windows.Forms.Label
        Me.lblVerName = New System.Windows.Forms.Label
        Me.lblSoftWareName = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblVersion.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblVersion.Location = New System.Drawing.Point(38, 183)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(53, 12)
        Me.lblVersion.TabIndex = 1
        Me.lblVersion.Text = "版本号："
        '
        'lblVersionText
        '
        Me.lblVersionText.AutoSize = True
        Me.lblVersionText.BackColor = System.Drawing.Color.Transparent
        Me.lblVersionText.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblVersionText.Location = New System.Drawing.Point(98, 183)
        Me.lblVersionText.Name = "lblVersionText"
        Me.lblVersionText.Size = New System.Drawing.Size(0, 12)
        Me.lblVersionText.TabIndex = 2
        '
        'lblCopyRight
        '
        Me.lblCopyRight.AutoSize = True
        Me.lblCopyRight.BackColor = System.Drawing.Color.Transparent
        Me.lblCopyRight.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblCopyRight.Location = New System.Drawing.Point(38, 255)
        Me.lblCopyRight.Name = "lblCopyRight"
        Me.lblCopyRight.Size = New System.Drawing.Size(215, 12)
        Me.lblCopyRight.TabIndex = 3
        Me.lblCopyRight.Text = "版权所有(C)  广州市启网软件有限公司"
        '
        'lblTel
        '
        Me.lblTel.AutoSize = True
        Me.lblTel.BackColor = System.Drawing.Color.Transparent
        Me.lblTel.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblTel.Location = New System.Drawing.Point(38, 207)
        Me.lblTel.Name = "lblTel"
        Me.lblTel.Size = New System.Drawing.Size(179, 12)
        Me.lblTel.TabIndex = 5
        Me.lblTel.Text = "电话： 020-55501000　55501001"
        '
        'lblNetAddress
        '
        Me.lblNetAddress.AutoSize = True
        Me.lblNetAddress.BackColor = System.Drawing.Color.Transparent
        Me.lblNetAddress.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblNetAddress.Location = New System.Drawing.Point(38, 231)
        Me.lblNetAddress.Name = "lblNetAddress"
        Me.lblNetAddress.Size = New System.Drawing.Size(41, 12)
        Me.lblNetAddress.TabIndex = 6
        Me.lblNetAddress.Text = "网址："
        '
        'libNetAddress
        '
        Me.libNetAddress.ActiveLinkColor = System.Drawing.SystemColors.ControlText
        Me.libNetAddress.AutoSize = True
        Me.libNetAddress.BackColor = System.Drawing.Color.Transparent
        Me.libNetAddress.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.libNetAddress.LinkColor = System.Drawing.SystemColors.ControlText
        Me.libNetAddress.Location = New System.Drawing.Point(83, 230)
        Me.libNetAddress.Name = "libNetAddress"
        Me.libNetAddress.Size = New System.Drawing.Size(161, 12)
        Me.libNetAddress.TabIndex = 8
        Me.libNetAddress.TabStop = True
        Me.libNetAddress.Text = "http://www.tallazo.example"
        Me.libNetAddress.VisitedLinkColor = System.Drawing.SystemColors.ControlText
        '
        'lblJUserCode
        '
        Me.lblJUserCode.AutoSize = True
        Me.lblJUserCode.BackColor = System.Drawing.Color.Transparent
        Me.lblJUserCode.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblJUserCode.Location = New System.Drawing.Point(38, 135)
        Me.lblJUserCode.Name = "lblJUserCode"
        Me.lblJUserCode.Size = New System.Drawing.Size(0, 12)
        Me.lblJUserCode.TabIndex = 10
        '
        'lblJMachineID
        '
        Me.lblJMachineID.AutoSize = True
        Me.lblJMachineID.BackColor = System.Drawing.Color.Transparent
        Me.lblJMachineID.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblJMachineID.Location = New System.Drawing.Point(38, 159)
        Me.lblJMachineID.Name = "lblJMachineID"
        Me.lblJMachineID.Size = New System.Drawing.Size(0, 12)
        Me.lblJMachineID.TabIndex = 11
        '
        'lblVerName
        '
        Me.lblVerName.AutoSize = True
        Me.lblVerName.BackColor = System.Drawing.Color.Transparent
        Me.lblVerName.Font = New System.Drawing.Font("幼圆", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblVerName.ForeColor = System.Drawing.Color.DimGray
        Me.lblVerName.Location = New System.Drawing.Point(169, 41)
        Me.lblVerName.Name = "lblVerName"
        Me.lblVerName.Size = New System.Drawing.Size(0, 16)
        Me.lblVerName.TabIndex = 16
        Me.lblVerName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblVerName.Visible = False
        '
        'lblSoftWareName
        '
        Me.lblSoftWareName.AutoSize = True
        Me.lblSoftWareName.BackColor = System.Drawing.Color.Transparent
        Me.lblSoftWareName.Font = New System.Drawing.Font("幼圆", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblSoftWareName.ForeColor = System.Drawing.Color.DimGray
        Me.lblSoftWareName.Location = New System.Drawing.Point(134, 7)
        Me.lblSoftWareName.Name = "lblSoftWareName"
        Me.lblSoftWareName.Size = New System.Drawing.Size(237, 24)
        Me.lblSoftWareName.TabIndex = 15
        Me.lblSoftWareName.Text = "启网分销.NET客户机"
        Me.lblSoftWareName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblSoftWareName.Visible = False
        '
        'AboutSoftWare
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(504, 286)
        Me.Controls.Add(Me.lblVerName)
        Me.Controls.Add(Me.lblSoftWareName)
        Me.Controls.Add(Me.lblJMachineID)
        Me.Controls.Add(Me.lblJUserCode)
        Me.Controls.Add(Me.libNetAddress)
        Me.Controls.Add(Me.lblNetAddress)
        Me.Controls.Add(Me.lblTel)
        Me.Controls.Add(Me.lblCopyRight)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblVersionText)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutSoftWare"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblVerName As System.Windows.Forms.Label
    Friend WithEvents lblSoftWareName As System.Windows.Forms.Label
End Class
