Partial Class BackUpAutos
    Inherits SystemShare.ImeForm

    '窗体重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmbJBackUpType As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblJBackUpDays2 As System.Windows.Forms.Label
    Friend WithEvents lblJBackUpHour As System.Windows.Forms.Label
    Friend WithEvents nudJBackUpDays As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblJBackUpType As System.Windows.Forms.Label
    Friend WithEvents nudJBackUpHour As System.Windows.Forms.NumericUpDown
    Friend WithEvents grbSet As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnPath As System.Windows.Forms.Button
    Friend WithEvents fbdPath As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword2 As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword2 As System.Windows.Forms.Label
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lblExplain As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BackUpAutos))
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.cmbJBackUpType = New System.Windows.Forms.ComboBox
        Me.grbSet = New System.Windows.Forms.GroupBox
        Me.txtPassword2 = New System.Windows.Forms.TextBox
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.lblPassword2 = New System.Windows.Forms.Label
        Me.lblPassword = New System.Windows.Forms.Label
        Me.btnPath = New System.Windows.Forms.Button
        Me.txtPath = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.nudJBackUpHour = New System.Windows.Forms.NumericUpDown
        Me.nudJBackUpDays = New System.Windows.Forms.NumericUpDown
        Me.lblJBackUpDays2 = New System.Windows.Forms.Label
        Me.lblJBackUpHour = New System.Windows.Forms.Label
        Me.lblJBackUpType = New System.Windows.Forms.Label
        Me.fbdPath = New System.Windows.Forms.FolderBrowserDialog
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.lblExplain = New System.Windows.Forms.Label
        Me.grbSet.SuspendLayout()
        CType(Me.nudJBackUpHour, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudJBackUpDays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(160, 224)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "确定 "
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(280, 224)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "取消"
        '
        'cmbJBackUpType
        '
        Me.cmbJBackUpType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbJBackUpType.Items.AddRange(New Object() {"手动备份", "自动备份", "退出提示"})
        Me.cmbJBackUpType.Location = New System.Drawing.Point(130, 14)
        Me.cmbJBackUpType.Name = "cmbJBackUpType"
        Me.cmbJBackUpType.Size = New System.Drawing.Size(160, 20)
        Me.cmbJBackUpType.TabIndex = 2
        '
        'grbSet
        '
        Me.grbSet.BackColor = System.Drawing.Color.Transparent
        Me.grbSet.Controls.Add(Me.txtPassword2)
        Me.grbSet.Controls.Add(Me.txtPassword)
        Me.grbSet.Controls.Add(Me.lblPassword2)
        Me.grbSet.Controls.Add(Me.lblPassword)
        Me.grbSet.Controls.Add(Me.btnPath)
        Me.grbSet.Controls.Add(Me.txtPath)
        Me.grbSet.Controls.Add(Me.Label1)
        Me.grbSet.Controls.Add(Me.nudJBackUpHour)
        Me.grbSet.Controls.Add(Me.nudJBackUpDays)
        Me.grbSet.Controls.Add(Me.lblJBackUpDays2)
        Me.grbSet.Controls.Add(Me.lblJBackUpHour)
        Me.grbSet.Location = New System.Drawing.Point(32, 48)
        Me.grbSet.Name = "grbSet"
        Me.grbSet.Size = New System.Drawing.Size(448, 160)
        Me.grbSet.TabIndex = 3
        Me.grbSet.TabStop = False
        Me.grbSet.Text = "参数设置"
        '
        'txtPassword2
        '
        Me.txtPassword2.Location = New System.Drawing.Point(324, 71)
        Me.txtPassword2.Name = "txtPassword2"
        Me.txtPassword2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword2.Size = New System.Drawing.Size(100, 21)
        Me.txtPassword2.TabIndex = 16
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(324, 33)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(100, 21)
        Me.txtPassword.TabIndex = 15
        '
        'lblPassword2
        '
        Me.lblPassword2.AutoSize = True
        Me.lblPassword2.Location = New System.Drawing.Point(253, 75)
        Me.lblPassword2.Name = "lblPassword2"
        Me.lblPassword2.Size = New System.Drawing.Size(65, 12)
        Me.lblPassword2.TabIndex = 14
        Me.lblPassword2.Text = "确认密码："
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(253, 37)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(65, 12)
        Me.lblPassword.TabIndex = 13
        Me.lblPassword.Text = "备份密码："
        '
        'btnPath
        '
        Me.btnPath.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnPath.Image = CType(resources.GetObject("btnPath.Image"), System.Drawing.Image)
        Me.btnPath.Location = New System.Drawing.Point(416, 128)
        Me.btnPath.Name = "btnPath"
        Me.btnPath.Size = New System.Drawing.Size(16, 20)
        Me.btnPath.TabIndex = 12
        Me.btnPath.TabStop = False
        '
        'txtPath
        '
        Me.txtPath.Location = New System.Drawing.Point(16, 128)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(416, 21)
        Me.txtPath.TabIndex = 11
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 104)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(184, 23)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "备份路径："
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'nudJBackUpHour
        '
        Me.nudJBackUpHour.Location = New System.Drawing.Point(152, 72)
        Me.nudJBackUpHour.Maximum = New Decimal(New Integer() {23, 0, 0, 0})
        Me.nudJBackUpHour.Name = "nudJBackUpHour"
        Me.nudJBackUpHour.Size = New System.Drawing.Size(64, 21)
        Me.nudJBackUpHour.TabIndex = 9
        Me.nudJBackUpHour.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'nudJBackUpDays
        '
        Me.nudJBackUpDays.Location = New System.Drawing.Point(152, 33)
        Me.nudJBackUpDays.Name = "nudJBackUpDays"
        Me.nudJBackUpDays.Size = New System.Drawing.Size(64, 21)
        Me.nudJBackUpDays.TabIndex = 8
        Me.nudJBackUpDays.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblJBackUpDays2
        '
        Me.lblJBackUpDays2.Location = New System.Drawing.Point(16, 32)
        Me.lblJBackUpDays2.Name = "lblJBackUpDays2"
        Me.lblJBackUpDays2.Size = New System.Drawing.Size(128, 23)
        Me.lblJBackUpDays2.TabIndex = 6
        Me.lblJBackUpDays2.Text = "备份周期(天)："
        Me.lblJBackUpDays2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblJBackUpHour
        '
        Me.lblJBackUpHour.Location = New System.Drawing.Point(16, 70)
        Me.lblJBackUpHour.Name = "lblJBackUpHour"
        Me.lblJBackUpHour.Size = New System.Drawing.Size(128, 23)
        Me.lblJBackUpHour.TabIndex = 7
        Me.lblJBackUpHour.Text = "备份时间(时点)："
        Me.lblJBackUpHour.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblJBackUpType
        '
        Me.lblJBackUpType.BackColor = System.Drawing.Color.Transparent
        Me.lblJBackUpType.Location = New System.Drawing.Point(0, 16)
        Me.lblJBackUpType.Name = "lblJBackUpType"
        Me.lblJBackUpType.Size = New System.Drawing.Size(104, 16)
        Me.lblJBackUpType.TabIndex = 9
        Me.lblJBackUpType.Text = "备份方式："
        Me.lblJBackUpType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblExplain
        '
        Me.lblExplain.BackColor = System.Drawing.Color.Transparent
        Me.lblExplain.Location = New System.Drawing.Point(46, 268)
        Me.lblExplain.Name = "lblExplain"
        Me.lblExplain.Size = New System.Drawing.Size(434, 46)
        Me.lblExplain.TabIndex = 11
        Me.lblExplain.Text = "注：备份密码用于加密备份文件，当在本机或其他电脑上恢复备份文件时需要用到该密码，请牢记。密码为空时表示不加密备份文件。所有账套的密" & _
            "码相同。"
        Me.lblExplain.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BackUpAutos
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(514, 323)
        Me.Controls.Add(Me.lblExplain)
        Me.Controls.Add(Me.grbSet)
        Me.Controls.Add(Me.cmbJBackUpType)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblJBackUpType)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BackUpAutos"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "自动备份参数设置"
        Me.grbSet.ResumeLayout(False)
        Me.grbSet.PerformLayout()
        CType(Me.nudJBackUpHour, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudJBackUpDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
