<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChooseGrid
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChooseGrid))
        Me.DataGridView1 = New System.Windows.Forms.DataGridView
        Me.txtJClassCode = New System.Windows.Forms.TextBox
        Me.txtJClassName = New System.Windows.Forms.TextBox
        Me.btnSure = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblJClassCode = New System.Windows.Forms.Label
        Me.lblJClassName = New System.Windows.Forms.Label
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.BackgroundColor = System.Drawing.SystemColors.Window
        Me.DataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(0, 39)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowTemplate.Height = 23
        Me.DataGridView1.Size = New System.Drawing.Size(429, 176)
        Me.DataGridView1.TabIndex = 0
        '
        'txtJClassCode
        '
        Me.txtJClassCode.Location = New System.Drawing.Point(81, 12)
        Me.txtJClassCode.Name = "txtJClassCode"
        Me.txtJClassCode.Size = New System.Drawing.Size(121, 21)
        Me.txtJClassCode.TabIndex = 1
        '
        'txtJClassName
        '
        Me.txtJClassName.Location = New System.Drawing.Point(284, 12)
        Me.txtJClassName.Name = "txtJClassName"
        Me.txtJClassName.Size = New System.Drawing.Size(121, 21)
        Me.txtJClassName.TabIndex = 2
        '
        'btnSure
        '
        Me.btnSure.Location = New System.Drawing.Point(117, 222)
        Me.btnSure.Name = "btnSure"
        Me.btnSure.Size = New System.Drawing.Size(75, 23)
        Me.btnSure.TabIndex = 3
        Me.btnSure.Text = "确定"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(237, 222)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "取消"
        '
        'lblJClassCode
        '
        Me.lblJClassCode.BackColor = System.Drawing.Color.Transparent
        Me.lblJClassCode.Location = New System.Drawing.Point(0, 15)
        Me.lblJClassCode.Name = "lblJClassCode"
        Me.lblJClassCode.Size = New System.Drawing.Size(75, 18)
        Me.lblJClassCode.TabIndex = 5
        Me.lblJClassCode.Text = "编码："
        Me.lblJClassCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblJClassName
        '
        Me.lblJClassName.BackColor = System.Drawing.Color.Transparent
        Me.lblJClassName.Location = New System.Drawing.Point(208, 15)
        Me.lblJClassName.Name = "lblJClassName"
        Me.lblJClassName.Size = New System.Drawing.Size(70, 18)
        Me.lblJClassName.TabIndex = 6
        Me.lblJClassName.Text = "名称："
        Me.lblJClassName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmChooseGrid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(429, 256)
        Me.Controls.Add(Me.lblJClassName)
        Me.Controls.Add(Me.lblJClassCode)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSure)
        Me.Controls.Add(Me.txtJClassName)
        Me.Controls.Add(Me.txtJClassCode)
        Me.Controls.Add(Me.DataGridView1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChooseGrid"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "请选择"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents txtJClassCode As System.Windows.Forms.TextBox
    Friend WithEvents txtJClassName As System.Windows.Forms.TextBox
    Friend WithEvents btnSure As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblJClassCode As System.Windows.Forms.Label
    Friend WithEvents lblJClassName As System.Windows.Forms.Label
End Class
