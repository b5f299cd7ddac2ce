<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormulaExplainForm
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

    Friend WithEvents grbFormulaExplain As System.Windows.Forms.GroupBox
    Friend WithEvents lstFormulaName As System.Windows.Forms.ListBox
    Friend WithEvents txtFormulaExplain As System.Windows.Forms.TextBox
    Friend WithEvents lblFunction As System.Windows.Forms.Label
    Friend WithEvents lblExplain As System.Windows.Forms.Label
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormulaExplainForm))
        Me.grbFormulaExplain = New System.Windows.Forms.GroupBox
        Me.lblExplain = New System.Windows.Forms.Label
        Me.lblFunction = New System.Windows.Forms.Label
        Me.txtFormulaExplain = New System.Windows.Forms.TextBox
        Me.lstFormulaName = New System.Windows.Forms.ListBox
        Me.grbFormulaExplain.SuspendLayout()
        Me.SuspendLayout()
        '
        'grbFormulaExplain
        '
        Me.grbFormulaExplain.BackColor = System.Drawing.Color.Transparent
        Me.grbFormulaExplain.Controls.Add(Me.lblExplain)
        Me.grbFormulaExplain.Controls.Add(Me.lblFunction)
        Me.grbFormulaExplain.Controls.Add(Me.txtFormulaExplain)
        Me.grbFormulaExplain.Controls.Add(Me.lstFormulaName)
        Me.grbFormulaExplain.Location = New System.Drawing.Point(6, 6)
        Me.grbFormulaExplain.Name = "grbFormulaExplain"
        Me.grbFormulaExplain.Size = New System.Drawing.Size(676, 360)
        Me.grbFormulaExplain.TabIndex = 0
        Me.grbFormulaExplain.TabStop = False
        '
        'lblExplain
        '
        Me.lblExplain.AutoSize = True
        Me.lblExplain.Location = New System.Drawing.Point(195, 30)
        Me.lblExplain.Name = "lblExplain"
        Me.lblExplain.Size = New System.Drawing.Size(53, 12)
        Me.lblExplain.TabIndex = 4
        Me.lblExplain.Text = "函数描述"
        '
        'lblFunction
        '
        Me.lblFunction.AutoSize = True
        Me.lblFunction.Location = New System.Drawing.Point(16, 30)
        Me.lblFunction.Name = "lblFunction"
        Me.lblFunction.Size = New System.Drawing.Size(53, 12)
        Me.lblFunction.TabIndex = 3
        Me.lblFunction.Text = "函数功能"
        '
        'txtFormulaExplain
        '
        Me.txtFormulaExplain.BackColor = System.Drawing.SystemColors.Window
        Me.txtFormulaExplain.Location = New System.Drawing.Point(197, 56)
        Me.txtFormulaExplain.Multiline = True
        Me.txtFormulaExplain.Name = "txtFormulaExplain"
        Me.txtFormulaExplain.ReadOnly = True
        Me.txtFormulaExplain.Size = New System.Drawing.Size(473, 280)
        Me.txtFormulaExplain.TabIndex = 2
        '
        'lstFormulaName
        '
        Me.lstFormulaName.ItemHeight = 12
        Me.lstFormulaName.Items.AddRange(New Object() {"年初余额", "期初余额", "期末余额", "年累计发生额", "发生额", "区域合计", "单元格合计", "数量年初余额", "数量期初余额", "数量期末余额", "数量年累计发生额", "数量发生额", "下属科目借方余额合计", "下属科目货方余额合计", "下属科目数量借方余额合计", "下属科目数量货方余额合计"})
        Me.lstFormulaName.Location = New System.Drawing.Point(16, 56)
        Me.lstFormulaName.Name = "lstFormulaName"
        Me.lstFormulaName.Size = New System.Drawing.Size(151, 280)
        Me.lstFormulaName.TabIndex = 0
        '
        'FormulaExplainForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(694, 393)
        Me.Controls.Add(Me.grbFormulaExplain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormulaExplainForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "公式说明"
        Me.grbFormulaExplain.ResumeLayout(False)
        Me.grbFormulaExplain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
