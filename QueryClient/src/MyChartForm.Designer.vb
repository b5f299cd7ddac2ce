<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyChartForm
    Inherits SystemShare.ImeForm

    'Form 重写 Dispose，以清理组件列表。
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

    Friend WithEvents lblElev As System.Windows.Forms.Label
    Friend WithEvents lblDepth As System.Windows.Forms.Label
    Friend WithEvents grb3D As System.Windows.Forms.GroupBox
    Friend WithEvents nudElev As System.Windows.Forms.NumericUpDown
    Friend WithEvents chk3D As System.Windows.Forms.CheckBox
    Friend WithEvents nudDepth As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudRotation As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chlCheck As System.Windows.Forms.CheckedListBox
    Friend WithEvents rdbPie As System.Windows.Forms.RadioButton
    Friend WithEvents rdbBar As System.Windows.Forms.RadioButton
    Friend WithEvents rdbPlot As System.Windows.Forms.RadioButton
    Friend WithEvents grbChartType As System.Windows.Forms.GroupBox
    Friend WithEvents chkGrid As System.Windows.Forms.CheckBox
    Friend WithEvents lblSign As System.Windows.Forms.Label
    Friend WithEvents grbSeleCol As System.Windows.Forms.GroupBox
    Friend WithEvents C1Chart1 As C1.Win.C1Chart.C1Chart
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyChartForm))
        Me.grb3D = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.nudRotation = New System.Windows.Forms.NumericUpDown
        Me.nudElev = New System.Windows.Forms.NumericUpDown
        Me.lblElev = New System.Windows.Forms.Label
        Me.chk3D = New System.Windows.Forms.CheckBox
        Me.nudDepth = New System.Windows.Forms.NumericUpDown
        Me.lblDepth = New System.Windows.Forms.Label
        Me.chlCheck = New System.Windows.Forms.CheckedListBox
        Me.grbChartType = New System.Windows.Forms.GroupBox
        Me.rdbPie = New System.Windows.Forms.RadioButton
        Me.rdbBar = New System.Windows.Forms.RadioButton
        Me.rdbPlot = New System.Windows.Forms.RadioButton
        Me.chkGrid = New System.Windows.Forms.CheckBox
        Me.lblSign = New System.Windows.Forms.Label
        Me.grbSeleCol = New System.Windows.Forms.GroupBox
        Me.C1Chart1 = New C1.Win.C1Chart.C1Chart
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.grb3D.SuspendLayout()
        CType(Me.nudRotation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudElev, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDepth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grbChartType.SuspendLayout()
        Me.grbSeleCol.SuspendLayout()
        CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grb3D
        '
        Me.grb3D.BackColor = System.Drawing.Color.Transparent
        Me.grb3D.Controls.Add(Me.Label1)
        Me.grb3D.Controls.Add(Me.nudRotation)
        Me.grb3D.Controls.Add(Me.nudElev)
        Me.grb3D.Controls.Add(Me.lblElev)
        Me.grb3D.Controls.Add(Me.chk3D)
        Me.grb3D.Controls.Add(Me.nudDepth)
        Me.grb3D.Controls.Add(Me.lblDepth)
        Me.grb3D.Location = New System.Drawing.Point(8, 120)
        Me.grb3D.Name = "grb3D"
        Me.grb3D.Size = New System.Drawing.Size(192, 96)
        Me.grb3D.TabIndex = 7
        Me.grb3D.TabStop = False
        Me.grb3D.Text = "三维"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(56, 72)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 17)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "旋转视觉："
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'nudRotation
        '
        Me.nudRotation.Enabled = False
        Me.nudRotation.Location = New System.Drawing.Point(136, 70)
        Me.nudRotation.Maximum = New Decimal(New Integer() {45, 0, 0, 0})
        Me.nudRotation.Minimum = New Decimal(New Integer() {45, 0, 0, -2147483648})
        Me.nudRotation.Name = "nudRotation"
        Me.nudRotation.Size = New System.Drawing.Size(48, 21)
        Me.nudRotation.TabIndex = 10
        Me.nudRotation.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'nudElev
        '
        Me.nudElev.Enabled = False
        Me.nudElev.Location = New System.Drawing.Point(136, 43)
        Me.nudElev.Maximum = New Decimal(New Integer() {45, 0, 0, 0})
        Me.nudElev.Minimum = New Decimal(New Integer() {45, 0, 0, -2147483648})
        Me.nudElev.Name = "nudElev"
        Me.nudElev.Size = New System.Drawing.Size(48, 21)
        Me.nudElev.TabIndex = 9
        Me.nudElev.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'lblElev
        '
        Me.lblElev.Location = New System.Drawing.Point(58, 43)
        Me.lblElev.Name = "lblElev"
        Me.lblElev.Size = New System.Drawing.Size(78, 17)
        Me.lblElev.TabIndex = 8
        Me.lblElev.Text = "水平视觉："
        Me.lblElev.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chk3D
        '
        Me.chk3D.Location = New System.Drawing.Point(8, 32)
        Me.chk3D.Name = "chk3D"
        Me.chk3D.Size = New System.Drawing.Size(48, 43)
        Me.chk3D.TabIndex = 7
        Me.chk3D.Text = "On"
        '
        'nudDepth
        '
        Me.nudDepth.Enabled = False
        Me.nudDepth.Location = New System.Drawing.Point(136, 17)
        Me.nudDepth.Name = "nudDepth"
        Me.nudDepth.Size = New System.Drawing.Size(48, 21)
        Me.nudDepth.TabIndex = 7
        Me.nudDepth.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'lblDepth
        '
        Me.lblDepth.Location = New System.Drawing.Point(58, 17)
        Me.lblDepth.Name = "lblDepth"
        Me.lblDepth.Size = New System.Drawing.Size(78, 17)
        Me.lblDepth.TabIndex = 7
        Me.lblDepth.Text = "深度："
        Me.lblDepth.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chlCheck
        '
        Me.chlCheck.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chlCheck.CheckOnClick = True
        Me.chlCheck.Location = New System.Drawing.Point(8, 20)
        Me.chlCheck.Name = "chlCheck"
        Me.chlCheck.Size = New System.Drawing.Size(175, 164)
        Me.chlCheck.TabIndex = 12
        '
        'grbChartType
        '
        Me.grbChartType.BackColor = System.Drawing.Color.Transparent
        Me.grbChartType.Controls.Add(Me.rdbPie)
        Me.grbChartType.Controls.Add(Me.rdbBar)
        Me.grbChartType.Controls.Add(Me.rdbPlot)
        Me.grbChartType.Location = New System.Drawing.Point(8, 8)
        Me.grbChartType.Name = "grbChartType"
        Me.grbChartType.Size = New System.Drawing.Size(192, 104)
        Me.grbChartType.TabIndex = 13
        Me.grbChartType.TabStop = False
        Me.grbChartType.Text = "图形选择"
        '
        'rdbPie
        '
        Me.rdbPie.Location = New System.Drawing.Point(16, 72)
        Me.rdbPie.Name = "rdbPie"
        Me.rdbPie.Size = New System.Drawing.Size(104, 24)
        Me.rdbPie.TabIndex = 11
        Me.rdbPie.Text = "饼形图"
        '
        'rdbBar
        '
        Me.rdbBar.Location = New System.Drawing.Point(16, 43)
        Me.rdbBar.Name = "rdbBar"
        Me.rdbBar.Size = New System.Drawing.Size(104, 24)
        Me.rdbBar.TabIndex = 10
        Me.rdbBar.Text = "柱形图"
        '
        'rdbPlot
        '
        Me.rdbPlot.Location = New System.Drawing.Point(16, 16)
        Me.rdbPlot.Name = "rdbPlot"
        Me.rdbPlot.Size = New System.Drawing.Size(104, 24)
        Me.rdbPlot.TabIndex = 9
        Me.rdbPlot.Text = "曲线图"
        '
        'chkGrid
        '
        Me.chkGrid.BackColor = System.Drawing.Color.Transparent
        Me.chkGrid.Location = New System.Drawing.Point(18, 229)
        Me.chkGrid.Name = "chkGrid"
        Me.chkGrid.Size = New System.Drawing.Size(144, 24)
        Me.chkGrid.TabIndex = 12
        Me.chkGrid.Text = "显示网格"
        Me.chkGrid.UseVisualStyleBackColor = False
        '
        'lblSign
        '
        Me.lblSign.BackColor = System.Drawing.Color.Transparent
        Me.lblSign.Location = New System.Drawing.Point(16, 464)
        Me.lblSign.Name = "lblSign"
        Me.lblSign.Size = New System.Drawing.Size(184, 23)
        Me.lblSign.TabIndex = 14
        Me.lblSign.Text = "注：鼠标可以转动三维图形!"
        Me.lblSign.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grbSeleCol
        '
        Me.grbSeleCol.BackColor = System.Drawing.Color.Transparent
        Me.grbSeleCol.Controls.Add(Me.chlCheck)
        Me.grbSeleCol.Location = New System.Drawing.Point(8, 264)
        Me.grbSeleCol.Name = "grbSeleCol"
        Me.grbSeleCol.Size = New System.Drawing.Size(192, 192)
        Me.grbSeleCol.TabIndex = 15
        Me.grbSeleCol.TabStop = False
        Me.grbSeleCol.Text = "选择对比内容"
        '
        'C1Chart1
        '
        Me.C1Chart1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.C1Chart1.BackColor = System.Drawing.Color.Transparent
        Me.C1Chart1.DataSource = Nothing
        Me.C1Chart1.Location = New System.Drawing.Point(216, 16)
        Me.C1Chart1.Name = "C1Chart1"
        Me.C1Chart1.PropBag = resources.GetString("C1Chart1.PropBag")
        Me.C1Chart1.Size = New System.Drawing.Size(488, 464)
        Me.C1Chart1.TabIndex = 16
        '
        'MyChartForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(712, 493)
        Me.Controls.Add(Me.C1Chart1)
        Me.Controls.Add(Me.grbSeleCol)
        Me.Controls.Add(Me.lblSign)
        Me.Controls.Add(Me.grbChartType)
        Me.Controls.Add(Me.grb3D)
        Me.Controls.Add(Me.chkGrid)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "MyChartForm"
        Me.Text = "图形比较"
        Me.grb3D.ResumeLayout(False)
        CType(Me.nudRotation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudElev, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDepth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grbChartType.ResumeLayout(False)
        Me.grbSeleCol.ResumeLayout(False)
        CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
