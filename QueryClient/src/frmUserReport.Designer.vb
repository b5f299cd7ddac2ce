<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserReport
    Inherits QueryClient.frmBasicReport

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents flgUserReport As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnQuery As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUserReport))
        Me.flgUserReport = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.btnQuery = New System.Windows.Forms.Button
        Me.pnlQuery = New System.Windows.Forms.Panel
        Me.lblQuery = New System.Windows.Forms.Label
        Me.cmbDeptName = New System.Windows.Forms.ComboBox
        Me.lblTo = New System.Windows.Forms.Label
        Me.lblMonth2 = New System.Windows.Forms.Label
        Me.nudMonth2 = New System.Windows.Forms.NumericUpDown
        Me.nudYear2 = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblMonth1 = New System.Windows.Forms.Label
        Me.nudMonth1 = New System.Windows.Forms.NumericUpDown
        Me.nudYear1 = New System.Windows.Forms.NumericUpDown
        Me.lblYear1 = New System.Windows.Forms.Label
        Me.pnlReport = New System.Windows.Forms.Panel
        Me.lblReport = New System.Windows.Forms.Label
        Me.pnlFont.SuspendLayout()
        Me.pnlTools1.SuspendLayout()
        CType(Me.flgReport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.flgUserReport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlQuery.SuspendLayout()
        CType(Me.nudMonth2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudYear2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMonth1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudYear1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlReport.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlbBorder
        '
        Me.tlbBorder.Size = New System.Drawing.Size(270, 27)
        '
        'tlbFont
        '
        Me.tlbFont.Size = New System.Drawing.Size(150, 40)
        '
        'tlbRowCol
        '
        Me.tlbRowCol.Size = New System.Drawing.Size(230, 28)
        '
        'pnlFont
        '
        Me.pnlFont.Location = New System.Drawing.Point(464, 24)
        '
        'flgReport
        '
        Me.flgReport.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
        Me.flgReport.ForeColor = System.Drawing.SystemColors.WindowText
        '
        'flgUserReport
        '
        Me.flgUserReport.AllowDelete = True
        Me.flgUserReport.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.flgUserReport.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.flgUserReport.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.flgUserReport.BackColor = System.Drawing.SystemColors.Window
        Me.flgUserReport.ColumnInfo = resources.GetString("flgUserReport.ColumnInfo")
        Me.flgUserReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flgUserReport.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.flgUserReport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.flgUserReport.Location = New System.Drawing.Point(0, 0)
        Me.flgUserReport.Name = "flgUserReport"
        Me.flgUserReport.Rows.Count = 51
        Me.flgUserReport.Size = New System.Drawing.Size(744, 388)
        Me.flgUserReport.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("")
        Me.flgUserReport.TabIndex = 4
        '
        'btnQuery
        '
        Me.btnQuery.Location = New System.Drawing.Point(512, 4)
        Me.btnQuery.Name = "btnQuery"
        Me.btnQuery.Size = New System.Drawing.Size(50, 22)
        Me.btnQuery.TabIndex = 6
        Me.btnQuery.Text = "查询"
        '
        'pnlQuery
        '
        Me.pnlQuery.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlQuery.BackColor = System.Drawing.Color.Transparent
        Me.pnlQuery.Controls.Add(Me.lblQuery)
        Me.pnlQuery.Controls.Add(Me.cmbDeptName)
        Me.pnlQuery.Controls.Add(Me.lblTo)
        Me.pnlQuery.Controls.Add(Me.lblMonth2)
        Me.pnlQuery.Controls.Add(Me.nudMonth2)
        Me.pnlQuery.Controls.Add(Me.nudYear2)
        Me.pnlQuery.Controls.Add(Me.Label2)
        Me.pnlQuery.Controls.Add(Me.lblMonth1)
        Me.pnlQuery.Controls.Add(Me.nudMonth1)
        Me.pnlQuery.Controls.Add(Me.nudYear1)
        Me.pnlQuery.Controls.Add(Me.lblYear1)
        Me.pnlQuery.Controls.Add(Me.btnQuery)
        Me.pnlQuery.Location = New System.Drawing.Point(0, 58)
        Me.pnlQuery.Name = "pnlQuery"
        Me.pnlQuery.Size = New System.Drawing.Size(744, 30)
        Me.pnlQuery.TabIndex = 12
        '
        'lblQuery
        '
        Me.lblQuery.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblQuery.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblQuery.Location = New System.Drawing.Point(0, 0)
        Me.lblQuery.Name = "lblQuery"
        Me.lblQuery.Size = New System.Drawing.Size(750, 2)
        Me.lblQuery.TabIndex = 21
        '
        'cmbDeptName
        '
        Me.cmbDeptName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDeptName.Location = New System.Drawing.Point(384, 4)
        Me.cmbDeptName.Name = "cmbDeptName"
        Me.cmbDeptName.Size = New System.Drawing.Size(121, 20)
        Me.cmbDeptName.TabIndex = 20
        '
        'lblTo
        '
        Me.lblTo.AutoSize = True
        Me.lblTo.Location = New System.Drawing.Point(175, 8)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(17, 12)
        Me.lblTo.TabIndex = 19
        Me.lblTo.Text = "至"
        '
        'lblMonth2
        '
        Me.lblMonth2.AutoSize = True
        Me.lblMonth2.Location = New System.Drawing.Point(340, 8)
        Me.lblMonth2.Name = "lblMonth2"
        Me.lblMonth2.Size = New System.Drawing.Size(17, 12)
        Me.lblMonth2.TabIndex = 18
        Me.lblMonth2.Text = "月"
        '
        'nudMonth2
        '
        Me.nudMonth2.Location = New System.Drawing.Point(290, 4)
        Me.nudMonth2.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.nudMonth2.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMonth2.Name = "nudMonth2"
        Me.nudMonth2.Size = New System.Drawing.Size(40, 21)
        Me.nudMonth2.TabIndex = 17
        Me.nudMonth2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudMonth2.Value = New Decimal(New Integer() {12, 0, 0, 0})
        '
        'nudYear2
        '
        Me.nudYear2.Location = New System.Drawing.Point(200, 4)
        Me.nudYear2.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudYear2.Minimum = New Decimal(New Integer() {1900, 0, 0, 0})
        Me.nudYear2.Name = "nudYear2"
        Me.nudYear2.Size = New System.Drawing.Size(50, 21)
        Me.nudYear2.TabIndex = 16
        Me.nudYear2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudYear2.Value = New Decimal(New Integer() {1900, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(258, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(17, 12)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "年"
        '
        'lblMonth1
        '
        Me.lblMonth1.AutoSize = True
        Me.lblMonth1.Location = New System.Drawing.Point(148, 8)
        Me.lblMonth1.Name = "lblMonth1"
        Me.lblMonth1.Size = New System.Drawing.Size(17, 12)
        Me.lblMonth1.TabIndex = 14
        Me.lblMonth1.Text = "月"
        '
        'nudMonth1
        '
        Me.nudMonth1.Location = New System.Drawing.Point(100, 4)
        Me.nudMonth1.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.nudMonth1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMonth1.Name = "nudMonth1"
        Me.nudMonth1.Size = New System.Drawing.Size(40, 21)
        Me.nudMonth1.TabIndex = 13
        Me.nudMonth1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudMonth1.Value = New Decimal(New Integer() {12, 0, 0, 0})
        '
        'nudYear1
        '
        Me.nudYear1.Location = New System.Drawing.Point(10, 4)
        Me.nudYear1.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudYear1.Minimum = New Decimal(New Integer() {1900, 0, 0, 0})
        Me.nudYear1.Name = "nudYear1"
        Me.nudYear1.Size = New System.Drawing.Size(50, 21)
        Me.nudYear1.TabIndex = 12
        Me.nudYear1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudYear1.Value = New Decimal(New Integer() {1900, 0, 0, 0})
        '
        'lblYear1
        '
        Me.lblYear1.AutoSize = True
        Me.lblYear1.Location = New System.Drawing.Point(65, 8)
        Me.lblYear1.Name = "lblYear1"
        Me.lblYear1.Size = New System.Drawing.Size(17, 12)
        Me.lblYear1.TabIndex = 0
        Me.lblYear1.Text = "年"
        '
        'pnlReport
        '
        Me.pnlReport.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlReport.Controls.Add(Me.lblReport)
        Me.pnlReport.Controls.Add(Me.flgUserReport)
        Me.pnlReport.Location = New System.Drawing.Point(0, 85)
        Me.pnlReport.Name = "pnlReport"
        Me.pnlReport.Size = New System.Drawing.Size(744, 388)
        Me.pnlReport.TabIndex = 13
        '
        'lblReport
        '
        Me.lblReport.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblReport.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblReport.Location = New System.Drawing.Point(0, 0)
        Me.lblReport.Name = "lblReport"
        Me.lblReport.Size = New System.Drawing.Size(744, 3)
        Me.lblReport.TabIndex = 5
        '
        'frmUserReport
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(742, 473)
        Me.Controls.Add(Me.pnlReport)
        Me.Controls.Add(Me.pnlQuery)
        Me.Name = "frmUserReport"
        Me.Controls.SetChildIndex(Me.pnlTools2, 0)
        Me.Controls.SetChildIndex(Me.pnlTools1, 0)
        Me.Controls.SetChildIndex(Me.pnlQuery, 0)
        Me.Controls.SetChildIndex(Me.pnlReport, 0)
        Me.pnlFont.ResumeLayout(False)
        Me.pnlFont.PerformLayout()
        Me.pnlTools1.ResumeLayout(False)
        Me.pnlTools1.PerformLayout()
        CType(Me.flgReport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.flgUserReport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlQuery.ResumeLayout(False)
        Me.pnlQuery.PerformLayout()
        CType(Me.nudMonth2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudYear2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMonth1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudYear1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlReport.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlQuery As System.Windows.Forms.Panel
    Friend WithEvents lblYear1 As System.Windows.Forms.Label
    Friend WithEvents nudYear1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudMonth1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMonth1 As System.Windows.Forms.Label
    Friend WithEvents lblMonth2 As System.Windows.Forms.Label
    Friend WithEvents nudMonth2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudYear2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents cmbDeptName As System.Windows.Forms.ComboBox
    Friend WithEvents pnlReport As System.Windows.Forms.Panel
    Friend WithEvents lblReport As System.Windows.Forms.Label
    Friend WithEvents lblQuery As System.Windows.Forms.Label
End Class
