<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CompanyInfo
    Inherits RalraRix.UISer

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CompanyInfo))
        Me.txtMSN = New System.Windows.Forms.TextBox
        Me.txtEmail = New System.Windows.Forms.TextBox
        Me.txtQQ = New System.Windows.Forms.TextBox
        Me.txtFax = New System.Windows.Forms.TextBox
        Me.txtPhone = New System.Windows.Forms.TextBox
        Me.txtAddress = New System.Windows.Forms.TextBox
        Me.txtCompanyName = New System.Windows.Forms.TextBox
        Me.lblMSN = New System.Windows.Forms.Label
        Me.lblEmail = New System.Windows.Forms.Label
        Me.lblQQ = New System.Windows.Forms.Label
        Me.lblFax = New System.Windows.Forms.Label
        Me.lblPhone = New System.Windows.Forms.Label
        Me.lblAddress = New System.Windows.Forms.Label
        Me.lblCompanyName = New System.Windows.Forms.Label
        Me.btnPSure = New System.Windows.Forms.Button
        Me.btnPCacel = New System.Windows.Forms.Button
        Me.lblImagesPath = New System.Windows.Forms.Label
        Me.txtImagesPath = New System.Windows.Forms.TextBox
        Me.chkUpload = New System.Windows.Forms.CheckBox
        Me.btnPath = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'pnlUIServer
        '
        Me.pnlUIServer.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlUIServer.Location = New System.Drawing.Point(341, 284)
        Me.pnlUIServer.Size = New System.Drawing.Size(25, 10)
        Me.pnlUIServer.Visible = False
        '
        'imgUIServer
        '
        Me.imgUIServer.ImageStream = CType(resources.GetObject("imgUIServer.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgUIServer.Images.SetKeyName(0, "")
        Me.imgUIServer.Images.SetKeyName(1, "")
        Me.imgUIServer.Images.SetKeyName(2, "")
        Me.imgUIServer.Images.SetKeyName(3, "")
        Me.imgUIServer.Images.SetKeyName(4, "")
        Me.imgUIServer.Images.SetKeyName(5, "")
        '
        'txtMSN
        '
        Me.txtMSN.Location = New System.Drawing.Point(94, 185)
        Me.txtMSN.Name = "txtMSN"
        Me.txtMSN.Size = New System.Drawing.Size(253, 21)
        Me.txtMSN.TabIndex = 20
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(94, 158)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(253, 21)
        Me.txtEmail.TabIndex = 19
        '
        'txtQQ
        '
        Me.txtQQ.Location = New System.Drawing.Point(94, 131)
        Me.txtQQ.Name = "txtQQ"
        Me.txtQQ.Size = New System.Drawing.Size(253, 21)
        Me.txtQQ.TabIndex = 18
        '
        'txtFax
        '
        Me.txtFax.Location = New System.Drawing.Point(94, 104)
        Me.txtFax.Name = "txtFax"
        Me.txtFax.Size = New System.Drawing.Size(253, 21)
        Me.txtFax.TabIndex = 17
        '
        'txtPhone
        '
        Me.txtPhone.Location = New System.Drawing.Point(94, 77)
        Me.txtPhone.Name = "txtPhone"
        Me.txtPhone.Size = New System.Drawing.Size(253, 21)
        Me.txtPhone.TabIndex = 16
        '
        'txtAddress
        '
        Me.txtAddress.Location = New System.Drawing.Point(94, 50)
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(253, 21)
        Me.txtAddress.TabIndex = 15
        '
        'txtCompanyName
        '
        Me.txtCompanyName.Location = New System.Drawing.Point(94, 23)
        Me.txtCompanyName.Name = "txtCompanyName"
        Me.txtCompanyName.Size = New System.Drawing.Size(253, 21)
        Me.txtCompanyName.TabIndex = 14
        '
        'lblMSN
        '
        Me.lblMSN.AutoSize = True
        Me.lblMSN.BackColor = System.Drawing.Color.Transparent
        Me.lblMSN.Location = New System.Drawing.Point(23, 192)
        Me.lblMSN.Name = "lblMSN"
        Me.lblMSN.Size = New System.Drawing.Size(65, 12)
        Me.lblMSN.TabIndex = 27
        Me.lblMSN.Text = "M S N   ："
        '
        'lblEmail
        '
        Me.lblEmail.AutoSize = True
        Me.lblEmail.BackColor = System.Drawing.Color.Transparent
        Me.lblEmail.Location = New System.Drawing.Point(23, 165)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(65, 12)
        Me.lblEmail.TabIndex = 26
        Me.lblEmail.Text = "E-Mail  ："
        '
        'lblQQ
        '
        Me.lblQQ.AutoSize = True
        Me.lblQQ.BackColor = System.Drawing.Color.Transparent
        Me.lblQQ.Location = New System.Drawing.Point(23, 138)
        Me.lblQQ.Name = "lblQQ"
        Me.lblQQ.Size = New System.Drawing.Size(65, 12)
        Me.lblQQ.TabIndex = 25
        Me.lblQQ.Text = "Q Q     ："
        '
        'lblFax
        '
        Me.lblFax.AutoSize = True
        Me.lblFax.BackColor = System.Drawing.Color.Transparent
        Me.lblFax.Location = New System.Drawing.Point(23, 111)
        Me.lblFax.Name = "lblFax"
        Me.lblFax.Size = New System.Drawing.Size(65, 12)
        Me.lblFax.TabIndex = 24
        Me.lblFax.Text = "传    真："
        '
        'lblPhone
        '
        Me.lblPhone.AutoSize = True
        Me.lblPhone.BackColor = System.Drawing.Color.Transparent
        Me.lblPhone.Location = New System.Drawing.Point(23, 84)
        Me.lblPhone.Name = "lblPhone"
        Me.lblPhone.Size = New System.Drawing.Size(65, 12)
        Me.lblPhone.TabIndex = 23
        Me.lblPhone.Text = "电    话："
        '
        'lblAddress
        '
        Me.lblAddress.AutoSize = True
        Me.lblAddress.BackColor = System.Drawing.Color.Transparent
        Me.lblAddress.Location = New System.Drawing.Point(23, 57)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(65, 12)
        Me.lblAddress.TabIndex = 22
        Me.lblAddress.Text = "公司地址："
        '
        'lblCompanyName
        '
        Me.lblCompanyName.AutoSize = True
        Me.lblCompanyName.BackColor = System.Drawing.Color.Transparent
        Me.lblCompanyName.Location = New System.Drawing.Point(23, 30)
        Me.lblCompanyName.Name = "lblCompanyName"
        Me.lblCompanyName.Size = New System.Drawing.Size(65, 12)
        Me.lblCompanyName.TabIndex = 21
        Me.lblCompanyName.Text = "公司名称："
        '
        'btnPSure
        '
        Me.btnPSure.Location = New System.Drawing.Point(108, 262)
        Me.btnPSure.Name = "btnPSure"
        Me.btnPSure.Size = New System.Drawing.Size(75, 23)
        Me.btnPSure.TabIndex = 28
        Me.btnPSure.Text = "确认"
        Me.btnPSure.UseVisualStyleBackColor = True
        '
        'btnPCacel
        '
        Me.btnPCacel.Location = New System.Drawing.Point(211, 262)
        Me.btnPCacel.Name = "btnPCacel"
        Me.btnPCacel.Size = New System.Drawing.Size(75, 23)
        Me.btnPCacel.TabIndex = 29
        Me.btnPCacel.Text = "取消"
        Me.btnPCacel.UseVisualStyleBackColor = True
        '
        'lblImagesPath
        '
        Me.lblImagesPath.AutoSize = True
        Me.lblImagesPath.BackColor = System.Drawing.Color.Transparent
        Me.lblImagesPath.Location = New System.Drawing.Point(23, 219)
        Me.lblImagesPath.Name = "lblImagesPath"
        Me.lblImagesPath.Size = New System.Drawing.Size(65, 12)
        Me.lblImagesPath.TabIndex = 31
        Me.lblImagesPath.Text = "图片路径："
        '
        'txtImagesPath
        '
        Me.txtImagesPath.Location = New System.Drawing.Point(94, 212)
        Me.txtImagesPath.Name = "txtImagesPath"
        Me.txtImagesPath.Size = New System.Drawing.Size(213, 21)
        Me.txtImagesPath.TabIndex = 30
        '
        'chkUpload
        '
        Me.chkUpload.AutoSize = True
        Me.chkUpload.Location = New System.Drawing.Point(94, 240)
        Me.chkUpload.Name = "chkUpload"
        Me.chkUpload.Size = New System.Drawing.Size(252, 16)
        Me.chkUpload.TabIndex = 32
        Me.chkUpload.Text = "打勾表示保存图片时同时上传到以上文件夹"
        Me.chkUpload.UseVisualStyleBackColor = True
        '
        'btnPath
        '
        Me.btnPath.Location = New System.Drawing.Point(318, 212)
        Me.btnPath.Name = "btnPath"
        Me.btnPath.Size = New System.Drawing.Size(29, 22)
        Me.btnPath.TabIndex = 33
        Me.btnPath.Text = ".."
        Me.btnPath.UseVisualStyleBackColor = True
        '
        'CompanyInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(378, 306)
        Me.Controls.Add(Me.btnPCacel)
        Me.Controls.Add(Me.btnPath)
        Me.Controls.Add(Me.btnPSure)
        Me.Controls.Add(Me.chkUpload)
        Me.Controls.Add(Me.lblImagesPath)
        Me.Controls.Add(Me.txtImagesPath)
        Me.Controls.Add(Me.lblMSN)
        Me.Controls.Add(Me.lblEmail)
        Me.Controls.Add(Me.lblQQ)
        Me.Controls.Add(Me.lblFax)
        Me.Controls.Add(Me.lblPhone)
        Me.Controls.Add(Me.lblAddress)
        Me.Controls.Add(Me.lblCompanyName)
        Me.Controls.Add(Me.txtMSN)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.txtQQ)
        Me.Controls.Add(Me.txtFax)
        Me.Controls.Add(Me.txtPhone)
        Me.Controls.Add(Me.txtAddress)
        Me.Controls.Add(Me.txtCompanyName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "CompanyInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "商城信息设置"
        Me.Controls.SetChildIndex(Me.txtCompanyName, 0)
        Me.Controls.SetChildIndex(Me.txtAddress, 0)
        Me.Controls.SetChildIndex(Me.txtPhone, 0)
        Me.Controls.SetChildIndex(Me.txtFax, 0)
        Me.Controls.SetChildIndex(Me.txtQQ, 0)
        Me.Controls.SetChildIndex(Me.txtEmail, 0)
        Me.Controls.SetChildIndex(Me.txtMSN, 0)
        Me.Controls.SetChildIndex(Me.lblCompanyName, 0)
        Me.Controls.SetChildIndex(Me.lblAddress, 0)
        Me.Controls.SetChildIndex(Me.lblPhone, 0)
        Me.Controls.SetChildIndex(Me.lblFax, 0)
        Me.Controls.SetChildIndex(Me.lblQQ, 0)
        Me.Controls.SetChildIndex(Me.lblEmail, 0)
        Me.Controls.SetChildIndex(Me.lblMSN, 0)
        Me.Controls.SetChildIndex(Me.txtImagesPath, 0)
        Me.Controls.SetChildIndex(Me.lblImagesPath, 0)
        Me.Controls.SetChildIndex(Me.pnlUIServer, 0)
        Me.Controls.SetChildIndex(Me.chkUpload, 0)
        Me.Controls.SetChildIndex(Me.btnPSure, 0)
        Me.Controls.SetChildIndex(Me.btnPath, 0)
        Me.Controls.SetChildIndex(Me.btnPCacel, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtMSN As System.Windows.Forms.TextBox
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents txtQQ As System.Windows.Forms.TextBox
    Friend WithEvents txtFax As System.Windows.Forms.TextBox
    Friend WithEvents txtPhone As System.Windows.Forms.TextBox
    Friend WithEvents txtAddress As System.Windows.Forms.TextBox
    Friend WithEvents txtCompanyName As System.Windows.Forms.TextBox
    Friend WithEvents lblMSN As System.Windows.Forms.Label
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents lblQQ As System.Windows.Forms.Label
    Friend WithEvents lblFax As System.Windows.Forms.Label
    Friend WithEvents lblPhone As System.Windows.Forms.Label
    Friend WithEvents lblAddress As System.Windows.Forms.Label
    Friend WithEvents lblCompanyName As System.Windows.Forms.Label
    Friend WithEvents btnPSure As System.Windows.Forms.Button
    Friend WithEvents btnPCacel As System.Windows.Forms.Button
    Friend WithEvents lblImagesPath As System.Windows.Forms.Label
    Friend WithEvents txtImagesPath As System.Windows.Forms.TextBox
    Friend WithEvents chkUpload As System.Windows.Forms.CheckBox
    Friend WithEvents btnPath As System.Windows.Forms.Button

End Class
