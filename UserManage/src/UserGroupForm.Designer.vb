<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserGroupForm
    Inherits UIUser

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

    Friend WithEvents lblJGroupName As System.Windows.Forms.Label
    Friend WithEvents txtJGroupName As System.Windows.Forms.TextBox
    Friend WithEvents btnPSure As System.Windows.Forms.Button
    Friend WithEvents btnPCancel As System.Windows.Forms.Button
    Friend WithEvents cmbJParentGroupID As System.Windows.Forms.ComboBox
    Friend WithEvents lblJParentGroupID As System.Windows.Forms.Label

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserGroupForm))
        Me.lblJGroupName = New System.Windows.Forms.Label
        Me.txtJGroupName = New System.Windows.Forms.TextBox
        Me.btnPSure = New System.Windows.Forms.Button
        Me.btnPCancel = New System.Windows.Forms.Button
        Me.cmbJParentGroupID = New System.Windows.Forms.ComboBox
        Me.lblJParentGroupID = New System.Windows.Forms.Label
        Me.pnlUIUser.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlUIUser
        '
        Me.pnlUIUser.Controls.Add(Me.lblJParentGroupID)
        Me.pnlUIUser.Controls.Add(Me.cmbJParentGroupID)
        Me.pnlUIUser.Controls.Add(Me.lblJGroupName)
        Me.pnlUIUser.Controls.Add(Me.txtJGroupName)
        Me.pnlUIUser.Controls.Add(Me.btnPSure)
        Me.pnlUIUser.Controls.Add(Me.btnPCancel)
        Me.pnlUIUser.Size = New System.Drawing.Size(290, 162)
        '
        'imgUIUser
        '
        Me.imgUIUser.ImageStream = CType(resources.GetObject("imgUIUser.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgUIUser.Images.SetKeyName(0, "")
        Me.imgUIUser.Images.SetKeyName(1, "")
        Me.imgUIUser.Images.SetKeyName(2, "")
        Me.imgUIUser.Images.SetKeyName(3, "")
        '
        'lblJGroupName
        '
        Me.lblJGroupName.AutoSize = True
        Me.lblJGroupName.Location = New System.Drawing.Point(40, 40)
        Me.lblJGroupName.Name = "lblJGroupName"
        Me.lblJGroupName.Size = New System.Drawing.Size(77, 12)
        Me.lblJGroupName.TabIndex = 2
        Me.lblJGroupName.Text = "组　　　名："
        '
        'txtJGroupName
        '
        Me.txtJGroupName.BackColor = System.Drawing.SystemColors.Window
        Me.txtJGroupName.Location = New System.Drawing.Point(128, 35)
        Me.txtJGroupName.MaxLength = 60
        Me.txtJGroupName.Name = "txtJGroupName"
        Me.txtJGroupName.Size = New System.Drawing.Size(112, 21)
        Me.txtJGroupName.TabIndex = 3
        '
        'btnPSure
        '
        Me.btnPSure.BackColor = System.Drawing.SystemColors.Control
        Me.btnPSure.Location = New System.Drawing.Point(49, 120)
        Me.btnPSure.Name = "btnPSure"
        Me.btnPSure.Size = New System.Drawing.Size(80, 23)
        Me.btnPSure.TabIndex = 50
        Me.btnPSure.Text = "确认(&O)"
        Me.btnPSure.UseVisualStyleBackColor = True
        '
        'btnPCancel
        '
        Me.btnPCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnPCancel.Location = New System.Drawing.Point(162, 120)
        Me.btnPCancel.Name = "btnPCancel"
        Me.btnPCancel.Size = New System.Drawing.Size(80, 23)
        Me.btnPCancel.TabIndex = 51
        Me.btnPCancel.Text = "取消(&X)"
        Me.btnPCancel.UseVisualStyleBackColor = True
        '
        'cmbJParentGroupID
        '
        Me.cmbJParentGroupID.BackColor = System.Drawing.SystemColors.Window
        Me.cmbJParentGroupID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbJParentGroupID.Location = New System.Drawing.Point(128, 73)
        Me.cmbJParentGroupID.Name = "cmbJParentGroupID"
        Me.cmbJParentGroupID.Size = New System.Drawing.Size(112, 20)
        Me.cmbJParentGroupID.TabIndex = 52
        '
        'lblJParentGroupID
        '
        Me.lblJParentGroupID.AutoSize = True
        Me.lblJParentGroupID.Location = New System.Drawing.Point(40, 77)
        Me.lblJParentGroupID.Name = "lblJParentGroupID"
        Me.lblJParentGroupID.Size = New System.Drawing.Size(77, 12)
        Me.lblJParentGroupID.TabIndex = 53
        Me.lblJParentGroupID.Text = "隶属用户组："
        '
        'UserGroupForm
        '
        Me.ClientSize = New System.Drawing.Size(290, 162)
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.Name = "UserGroupForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "设置用户组"
        Me.pnlUIUser.ResumeLayout(False)
        Me.pnlUIUser.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
