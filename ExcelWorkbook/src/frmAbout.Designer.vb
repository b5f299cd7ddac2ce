<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
        Me.pnlbgPhoto = New System.Windows.Forms.Panel()
        Me.lblVerName = New System.Windows.Forms.Label()
        Me.lblSoftWareName = New System.Windows.Forms.Label()
        Me.libNetAddress = New System.Windows.Forms.LinkLabel()
        Me.lblNetAddress = New System.Windows.Forms.Label()
        Me.lblTel = New System.Windows.Forms.Label()
        Me.lblCopyRight = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.btnPOK = New System.Windows.Forms.Button()
        Me.lblVer = New System.Windows.Forms.Label()
        Me.pnlbgPhoto.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlbgPhoto
        '
        Me.pnlbgPhoto.BackgroundImage = CType(resources.GetObject("pnlbgPhoto.BackgroundImage"), System.Drawing.Image)
        Me.pnlbgPhoto.Controls.Add(Me.lblVerName)
        Me.pnlbgPhoto.Controls.Add(Me.lblSoftWareName)
        Me.pnlbgPhoto.Location = New System.Drawing.Point(-2, -1)
        Me.pnlbgPhoto.Name = "pnlbgPhoto"
        Me.pnlbgPhoto.Size = New System.Drawing.Size(358, 70)
        Me.pnlbgPhoto.TabIndex = 20
        '
        'lblVerName
        '
        Me.lblVerName.AutoSize = True
        Me.lblVerName.BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(67, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.lblVerName.Font = New System.Drawing.Font("宋体", 13.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblVerName.Location = New System.Drawing.Point(164, 43)
        Me.lblVerName.Name = "lblVerName"
        Me.lblVerName.Size = New System.Drawing.Size(0, 18)
        Me.lblVerName.TabIndex = 12
        Me.lblVerName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSoftWareName
        '
        Me.lblSoftWareName.AutoSize = True
        Me.lblSoftWareName.BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(67, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.lblSoftWareName.Font = New System.Drawing.Font("宋体", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblSoftWareName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSoftWareName.Location = New System.Drawing.Point(65, 23)
        Me.lblSoftWareName.Name = "lblSoftWareName"
        Me.lblSoftWareName.Size = New System.Drawing.Size(221, 20)
        Me.lblSoftWareName.TabIndex = 0
        Me.lblSoftWareName.Text = "启网分销.NET格式设计"
        Me.lblSoftWareName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'libNetAddress
        '
        Me.libNetAddress.AutoSize = True
        Me.libNetAddress.Location = New System.Drawing.Point(84, 147)
        Me.libNetAddress.Name = "libNetAddress"
        Me.libNetAddress.Size = New System.Drawing.Size(161, 12)
        Me.libNetAddress.TabIndex = 19
        Me.libNetAddress.TabStop = True
        Me.libNetAddress.Text = "http://www.example-software.example"
        '
        'lblNetAddress
        '
        Me.lblNetAddress.AutoSize = True
        Me.lblNetAddress.Location = New System.Drawing.Point(36, 147)
        Me.lblNetAddress.Name = "lblNetAddress"
        Me.lblNetAddress.Size = New System.Drawing.Size(41, 12)
        Me.lblNetAddress.TabIndex = 18
        Me.lblNetAddress.Text = "网址："
        '
        'lblTel
        '
        Me.lblTel.AutoSize = True
        Me.lblTel.Location = New System.Drawing.Point(36, 123)
        Me.lblTel.Name = "lblTel"
        Me.lblTel.Size = New System.Drawing.Size(173, 12)
        Me.lblTel.TabIndex = 17
        Me.lblTel.Text = "电话：020-55501234　55505678"
        '
        'lblCopyRight
        '
        Me.lblCopyRight.AutoSize = True
        Me.lblCopyRight.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblCopyRight.Location = New System.Drawing.Point(36, 99)
        Me.lblCopyRight.Name = "lblCopyRight"
        Me.lblCopyRight.Size = New System.Drawing.Size(215, 12)
        Me.lblCopyRight.TabIndex = 15
        Me.lblCopyRight.Text = "版权所有(C)  广州市启网软件有限公司"
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Location = New System.Drawing.Point(36, 75)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(53, 12)
        Me.lblVersion.TabIndex = 14
        Me.lblVersion.Text = "版本号："
        '
        'btnPOK
        '
        Me.btnPOK.Location = New System.Drawing.Point(264, 142)
        Me.btnPOK.Name = "btnPOK"
        Me.btnPOK.Size = New System.Drawing.Size(75, 23)
        Me.btnPOK.TabIndex = 16
        Me.btnPOK.Text = "确定(&O)"
        '
        'lblVer
        '
        Me.lblVer.AutoSize = True
        Me.lblVer.Location = New System.Drawing.Point(96, 75)
        Me.lblVer.Name = "lblVer"
        Me.lblVer.Size = New System.Drawing.Size(23, 12)
        Me.lblVer.TabIndex = 21
        Me.lblVer.Text = "1.0"
        '
        'frmAbout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(351, 179)
        Me.Controls.Add(Me.lblVer)
        Me.Controls.Add(Me.pnlbgPhoto)
        Me.Controls.Add(Me.libNetAddress)
        Me.Controls.Add(Me.lblNetAddress)
        Me.Controls.Add(Me.lblTel)
        Me.Controls.Add(Me.lblCopyRight)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.btnPOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "关于启网格式设计"
        Me.pnlbgPhoto.ResumeLayout(False)
        Me.pnlbgPhoto.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlbgPhoto As System.Windows.Forms.Panel
    Friend WithEvents lblVerName As System.Windows.Forms.Label
    Friend WithEvents lblSoftWareName As System.Windows.Forms.Label
    Friend WithEvents libNetAddress As System.Windows.Forms.LinkLabel
    Friend WithEvents lblNetAddress As System.Windows.Forms.Label
    Friend WithEvents lblTel As System.Windows.Forms.Label
    Friend WithEvents lblCopyRight As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents btnPOK As System.Windows.Forms.Button
    Friend WithEvents lblVer As System.Windows.Forms.Label
End Class
