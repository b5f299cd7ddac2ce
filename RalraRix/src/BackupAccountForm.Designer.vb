<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BackupAccountForm
    Inherits UISer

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
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents lblSeleAccSet As System.Windows.Forms.Label
    Friend WithEvents cmbSeleAccSet As System.Windows.Forms.ComboBox
    Friend WithEvents grbBackup As System.Windows.Forms.GroupBox
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents btnPath As System.Windows.Forms.Button
    Friend WithEvents lblPath As System.Windows.Forms.Label
    Friend WithEvents btnPSure As System.Windows.Forms.Button
    Friend WithEvents btnPCancel As System.Windows.Forms.Button
    Friend WithEvents ofdPath As System.Windows.Forms.OpenFileDialog
    Friend WithEvents fbdPath As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lblExplain As System.Windows.Forms.Label
    Friend WithEvents nudYear As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudMonth As System.Windows.Forms.NumericUpDown
    Friend WithEvents pnlDataToDate As System.Windows.Forms.Panel
    Friend WithEvents rdbClearAll As System.Windows.Forms.RadioButton
    Friend WithEvents rdbClearPart As System.Windows.Forms.RadioButton
    Friend WithEvents lblMonth As System.Windows.Forms.Label
    Friend WithEvents lblYear As System.Windows.Forms.Label
    Friend WithEvents lblDateTo As System.Windows.Forms.Label
    Friend WithEvents lblClearType As System.Windows.Forms.Label
    Friend WithEvents lblLine As System.Windows.Forms.Label
    Friend WithEvents chkDelGoods As System.Windows.Forms.CheckBox
    Private components As System.ComponentModel.IContainer

    'Windows 窗体设计器所必需的
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BackupAccountForm))
        Me.lblSeleAccSet = New System.Windows.Forms.Label
        Me.cmbSeleAccSet = New System.Windows.Forms.ComboBox
        Me.btnPSure = New System.Windows.Forms.Button
        Me.btnPCancel = New System.Windows.Forms.Button
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.ofdPath = New System.Windows.Forms.OpenFileDialog
        Me.grbBackup = New System.Windows.Forms.GroupBox
        Me.pnlClearDate = New System.Windows.Forms.Panel
        Me.dtpEnd = New System.Windows.Forms.DateTimePicker
        Me.Label1 = New System.Windows.Forms.Label
        Me.dtpBegin = New System.Windows.Forms.DateTimePicker
        Me.lblClearDate = New System.Windows.Forms.Label
        Me.pnlJDeptID = New System.Windows.Forms.Panel
        Me.cmbJDeptID = New System.Windows.Forms.ComboBox
        Me.lblJDeptID = New System.Windows.Forms.Label
        Me.pnlDataToDate = New System.Windows.Forms.Panel
        Me.rdbClearPart = New System.Windows.Forms.RadioButton
        Me.rdbClearAll = New System.Windows.Forms.RadioButton
        Me.lblClearType = New System.Windows.Forms.Label
        Me.lblMonth = New System.Windows.Forms.Label
        Me.lblYear = New System.Windows.Forms.Label
        Me.nudMonth = New System.Windows.Forms.NumericUpDown
        Me.nudYear = New System.Windows.Forms.NumericUpDown
        Me.lblDateTo = New System.Windows.Forms.Label
        Me.lblLine = New System.Windows.Forms.Label
        Me.lblExplain = New System.Windows.Forms.Label
        Me.lblPath = New System.Windows.Forms.Label
        Me.btnPath = New System.Windows.Forms.Button
        Me.txtPath = New System.Windows.Forms.TextBox
        Me.fbdPath = New System.Windows.Forms.FolderBrowserDialog
        Me.chkDelGoods = New System.Windows.Forms.CheckBox
        Me.pnlUIServer.SuspendLayout()
        Me.grbBackup.SuspendLayout()
        Me.pnlClearDate.SuspendLayout()
        Me.pnlJDeptID.SuspendLayout()
        Me.pnlDataToDate.SuspendLayout()
        CType(Me.nudMonth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlUIServer
        '
        Me.pnlUIServer.BackColor = System.Drawing.Color.Transparent
        Me.pnlUIServer.Controls.Add(Me.chkDelGoods)
        Me.pnlUIServer.Controls.Add(Me.grbBackup)
        Me.pnlUIServer.Controls.Add(Me.btnPCancel)
        Me.pnlUIServer.Controls.Add(Me.btnPSure)
        Me.pnlUIServer.Size = New System.Drawing.Size(432, 261)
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
        'lblSeleAccSet
        '
        Me.lblSeleAccSet.AutoSize = True
        Me.lblSeleAccSet.Location = New System.Drawing.Point(19, 22)
        Me.lblSeleAccSet.Name = "lblSeleAccSet"
        Me.lblSeleAccSet.Size = New System.Drawing.Size(65, 12)
        Me.lblSeleAccSet.TabIndex = 0
        Me.lblSeleAccSet.Text = "备份账套："
        '
        'cmbSeleAccSet
        '
        Me.cmbSeleAccSet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSeleAccSet.ItemHeight = 12
        Me.cmbSeleAccSet.Location = New System.Drawing.Point(18, 40)
        Me.cmbSeleAccSet.MaxDropDownItems = 20
        Me.cmbSeleAccSet.Name = "cmbSeleAccSet"
        Me.cmbSeleAccSet.Size = New System.Drawing.Size(167, 20)
        Me.cmbSeleAccSet.TabIndex = 1
        '
        'btnPSure
        '
        Me.btnPSure.BackColor = System.Drawing.Color.Transparent
        Me.btnPSure.Location = New System.Drawing.Point(123, 223)
        Me.btnPSure.Name = "btnPSure"
        Me.btnPSure.Size = New System.Drawing.Size(75, 23)
        Me.btnPSure.TabIndex = 3
        Me.btnPSure.Text = "确定(&O)"
        Me.btnPSure.UseVisualStyleBackColor = False
        '
        'btnPCancel
        '
        Me.btnPCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnPCancel.Location = New System.Drawing.Point(235, 223)
        Me.btnPCancel.Name = "btnPCancel"
        Me.btnPCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnPCancel.TabIndex = 4
        Me.btnPCancel.Text = "取消(&X)"
        Me.btnPCancel.UseVisualStyleBackColor = False
        '
        'grbBackup
        '
        Me.grbBackup.BackColor = System.Drawing.Color.Transparent
        Me.grbBackup.Controls.Add(Me.pnlClearDate)
        Me.grbBackup.Controls.Add(Me.pnlJDeptID)
        Me.grbBackup.Controls.Add(Me.pnlDataToDate)
        Me.grbBackup.Controls.Add(Me.lblLine)
        Me.grbBackup.Controls.Add(Me.lblExplain)
        Me.grbBackup.Controls.Add(Me.lblPath)
        Me.grbBackup.Controls.Add(Me.btnPath)
        Me.grbBackup.Controls.Add(Me.txtPath)
        Me.grbBackup.Controls.Add(Me.cmbSeleAccSet)
        Me.grbBackup.Controls.Add(Me.lblSeleAccSet)
        Me.grbBackup.Location = New System.Drawing.Point(23, 16)
        Me.grbBackup.Name = "grbBackup"
        Me.grbBackup.Size = New System.Drawing.Size(387, 192)
        Me.grbBackup.TabIndex = 10
        Me.grbBackup.TabStop = False
        Me.grbBackup.Text = "数据备份"
        '
        'pnlClearDate
        '
        Me.pnlClearDate.Controls.Add(Me.dtpEnd)
        Me.pnlClearDate.Controls.Add(Me.Label1)
        Me.pnlClearDate.Controls.Add(Me.dtpBegin)
        Me.pnlClearDate.Controls.Add(Me.lblClearDate)
        Me.pnlClearDate.Enabled = False
        Me.pnlClearDate.Location = New System.Drawing.Point(17, 100)
        Me.pnlClearDate.Name = "pnlClearDate"
        Me.pnlClearDate.Size = New System.Drawing.Size(368, 37)
        Me.pnlClearDate.TabIndex = 15
        Me.pnlClearDate.Visible = False
        '
        'dtpEnd
        '
        Me.dtpEnd.CustomFormat = "yyyy-MM"
        Me.dtpEnd.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpEnd.Location = New System.Drawing.Point(198, 4)
        Me.dtpEnd.Name = "dtpEnd"
        Me.dtpEnd.Size = New System.Drawing.Size(72, 21)
        Me.dtpEnd.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(181, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(11, 12)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "-"
        '
        'dtpBegin
        '
        Me.dtpBegin.CustomFormat = "yyyy-MM"
        Me.dtpBegin.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpBegin.Location = New System.Drawing.Point(100, 4)
        Me.dtpBegin.Name = "dtpBegin"
        Me.dtpBegin.Size = New System.Drawing.Size(74, 21)
        Me.dtpBegin.TabIndex = 1
        '
        'lblClearDate
        '
        Me.lblClearDate.AutoSize = True
        Me.lblClearDate.Location = New System.Drawing.Point(0, 10)
        Me.lblClearDate.Name = "lblClearDate"
        Me.lblClearDate.Size = New System.Drawing.Size(65, 12)
        Me.lblClearDate.TabIndex = 0
        Me.lblClearDate.Text = "单据时间："
        '
        'pnlJDeptID
        '
        Me.pnlJDeptID.Controls.Add(Me.cmbJDeptID)
        Me.pnlJDeptID.Controls.Add(Me.lblJDeptID)
        Me.pnlJDeptID.Location = New System.Drawing.Point(233, 22)
        Me.pnlJDeptID.Name = "pnlJDeptID"
        Me.pnlJDeptID.Size = New System.Drawing.Size(143, 38)
        Me.pnlJDeptID.TabIndex = 14
        Me.pnlJDeptID.Visible = False
        '
        'cmbJDeptID
        '
        Me.cmbJDeptID.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.cmbJDeptID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbJDeptID.FormattingEnabled = True
        Me.cmbJDeptID.Location = New System.Drawing.Point(0, 18)
        Me.cmbJDeptID.Name = "cmbJDeptID"
        Me.cmbJDeptID.Size = New System.Drawing.Size(143, 20)
        Me.cmbJDeptID.TabIndex = 1
        '
        'lblJDeptID
        '
        Me.lblJDeptID.AutoSize = True
        Me.lblJDeptID.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblJDeptID.Location = New System.Drawing.Point(0, 0)
        Me.lblJDeptID.Name = "lblJDeptID"
        Me.lblJDeptID.Size = New System.Drawing.Size(65, 12)
        Me.lblJDeptID.TabIndex = 0
        Me.lblJDeptID.Text = "清除机构："
        '
        'pnlDataToDate
        '
        Me.pnlDataToDate.Controls.Add(Me.rdbClearPart)
        Me.pnlDataToDate.Controls.Add(Me.rdbClearAll)
        Me.pnlDataToDate.Controls.Add(Me.lblClearType)
        Me.pnlDataToDate.Controls.Add(Me.lblMonth)
        Me.pnlDataToDate.Controls.Add(Me.lblYear)
        Me.pnlDataToDate.Controls.Add(Me.nudMonth)
        Me.pnlDataToDate.Controls.Add(Me.nudYear)
        Me.pnlDataToDate.Controls.Add(Me.lblDateTo)
        Me.pnlDataToDate.Location = New System.Drawing.Point(17, 74)
        Me.pnlDataToDate.Name = "pnlDataToDate"
        Me.pnlDataToDate.Size = New System.Drawing.Size(368, 56)
        Me.pnlDataToDate.TabIndex = 11
        Me.pnlDataToDate.Visible = False
        '
        'rdbClearPart
        '
        Me.rdbClearPart.Location = New System.Drawing.Point(240, 0)
        Me.rdbClearPart.Name = "rdbClearPart"
        Me.rdbClearPart.Size = New System.Drawing.Size(104, 24)
        Me.rdbClearPart.TabIndex = 7
        Me.rdbClearPart.Text = "部分清除"
        '
        'rdbClearAll
        '
        Me.rdbClearAll.Location = New System.Drawing.Point(112, 0)
        Me.rdbClearAll.Name = "rdbClearAll"
        Me.rdbClearAll.Size = New System.Drawing.Size(104, 24)
        Me.rdbClearAll.TabIndex = 6
        Me.rdbClearAll.Text = "全部清除"
        '
        'lblClearType
        '
        Me.lblClearType.Location = New System.Drawing.Point(0, 0)
        Me.lblClearType.Name = "lblClearType"
        Me.lblClearType.Size = New System.Drawing.Size(104, 23)
        Me.lblClearType.TabIndex = 5
        Me.lblClearType.Text = "清除类型："
        Me.lblClearType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMonth
        '
        Me.lblMonth.Location = New System.Drawing.Point(266, 31)
        Me.lblMonth.Name = "lblMonth"
        Me.lblMonth.Size = New System.Drawing.Size(30, 15)
        Me.lblMonth.TabIndex = 4
        Me.lblMonth.Text = "月"
        '
        'lblYear
        '
        Me.lblYear.Location = New System.Drawing.Point(180, 31)
        Me.lblYear.Name = "lblYear"
        Me.lblYear.Size = New System.Drawing.Size(30, 15)
        Me.lblYear.TabIndex = 3
        Me.lblYear.Text = "年"
        '
        'nudMonth
        '
        Me.nudMonth.Location = New System.Drawing.Point(216, 28)
        Me.nudMonth.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.nudMonth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMonth.Name = "nudMonth"
        Me.nudMonth.Size = New System.Drawing.Size(40, 21)
        Me.nudMonth.TabIndex = 2
        Me.nudMonth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'nudYear
        '
        Me.nudYear.Location = New System.Drawing.Point(112, 28)
        Me.nudYear.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudYear.Minimum = New Decimal(New Integer() {1990, 0, 0, 0})
        Me.nudYear.Name = "nudYear"
        Me.nudYear.Size = New System.Drawing.Size(56, 21)
        Me.nudYear.TabIndex = 1
        Me.nudYear.Value = New Decimal(New Integer() {1990, 0, 0, 0})
        '
        'lblDateTo
        '
        Me.lblDateTo.Location = New System.Drawing.Point(0, 27)
        Me.lblDateTo.Name = "lblDateTo"
        Me.lblDateTo.Size = New System.Drawing.Size(104, 23)
        Me.lblDateTo.TabIndex = 0
        Me.lblDateTo.Text = "数据保留至："
        Me.lblDateTo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLine
        '
        Me.lblLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLine.Location = New System.Drawing.Point(8, 159)
        Me.lblLine.Name = "lblLine"
        Me.lblLine.Size = New System.Drawing.Size(368, 2)
        Me.lblLine.TabIndex = 13
        Me.lblLine.Visible = False
        '
        'lblExplain
        '
        Me.lblExplain.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblExplain.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblExplain.Location = New System.Drawing.Point(8, 167)
        Me.lblExplain.Name = "lblExplain"
        Me.lblExplain.Size = New System.Drawing.Size(368, 14)
        Me.lblExplain.TabIndex = 12
        Me.lblExplain.Text = "说明：本功能保留基本资料，清除所有单据和账簿数据！"
        Me.lblExplain.Visible = False
        '
        'lblPath
        '
        Me.lblPath.AutoSize = True
        Me.lblPath.Location = New System.Drawing.Point(19, 74)
        Me.lblPath.Name = "lblPath"
        Me.lblPath.Size = New System.Drawing.Size(65, 12)
        Me.lblPath.TabIndex = 10
        Me.lblPath.Text = "备份路径："
        '
        'btnPath
        '
        Me.btnPath.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnPath.Image = CType(resources.GetObject("btnPath.Image"), System.Drawing.Image)
        Me.btnPath.Location = New System.Drawing.Point(344, 94)
        Me.btnPath.Name = "btnPath"
        Me.btnPath.Size = New System.Drawing.Size(16, 20)
        Me.btnPath.TabIndex = 9
        Me.btnPath.TabStop = False
        '
        'txtPath
        '
        Me.txtPath.BackColor = System.Drawing.SystemColors.Window
        Me.txtPath.Location = New System.Drawing.Point(19, 94)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.ReadOnly = True
        Me.txtPath.Size = New System.Drawing.Size(341, 21)
        Me.txtPath.TabIndex = 3
        '
        'fbdPath
        '
        Me.fbdPath.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'chkDelGoods
        '
        Me.chkDelGoods.Location = New System.Drawing.Point(42, 147)
        Me.chkDelGoods.Name = "chkDelGoods"
        Me.chkDelGoods.Size = New System.Drawing.Size(270, 22)
        Me.chkDelGoods.TabIndex = 11
        Me.chkDelGoods.Text = "自动删除不需要货品(包括未使用部分)"
        Me.chkDelGoods.Visible = False
        '
        'BackupAccountForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(432, 261)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BackupAccountForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.pnlUIServer.ResumeLayout(False)
        Me.grbBackup.ResumeLayout(False)
        Me.grbBackup.PerformLayout()
        Me.pnlClearDate.ResumeLayout(False)
        Me.pnlClearDate.PerformLayout()
        Me.pnlJDeptID.ResumeLayout(False)
        Me.pnlJDeptID.PerformLayout()
        Me.pnlDataToDate.ResumeLayout(False)
        CType(Me.nudMonth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlClearDate As System.Windows.Forms.Panel
    Friend WithEvents lblClearDate As System.Windows.Forms.Label
    Friend WithEvents pnlJDeptID As System.Windows.Forms.Panel
    Friend WithEvents cmbJDeptID As System.Windows.Forms.ComboBox
    Friend WithEvents lblJDeptID As System.Windows.Forms.Label
    Friend WithEvents dtpEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtpBegin As System.Windows.Forms.DateTimePicker
End Class
