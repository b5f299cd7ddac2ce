<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpdateSet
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UpdateSet))
        Me.lblUpdate = New System.Windows.Forms.Label
        Me.lblModel = New System.Windows.Forms.Label
        Me.rdbMode1 = New System.Windows.Forms.RadioButton
        Me.rdbMode2 = New System.Windows.Forms.RadioButton
        Me.lblText = New System.Windows.Forms.Label
        Me.btnSure = New System.Windows.Forms.Button
        Me.pnlUpdate = New System.Windows.Forms.Panel
        Me.nudUpdate = New System.Windows.Forms.NumericUpDown
        Me.btnCancel = New System.Windows.Forms.Button
        Me.pnlUpdate.SuspendLayout()
        CType(Me.nudUpdate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblUpdate
        '
        Me.lblUpdate.AutoSize = True
        Me.lblUpdate.Location = New System.Drawing.Point(9, 15)
        Me.lblUpdate.Name = "lblUpdate"
        Me.lblUpdate.Size = New System.Drawing.Size(65, 12)
        Me.lblUpdate.TabIndex = 0
        Me.lblUpdate.Text = "升级周期："
        '
        'lblModel
        '
        Me.lblModel.AutoSize = True
        Me.lblModel.Location = New System.Drawing.Point(45, 26)
        Me.lblModel.Name = "lblModel"
        Me.lblModel.Size = New System.Drawing.Size(65, 12)
        Me.lblModel.TabIndex = 3
        Me.lblModel.Text = "升级模式："
        '
        'rdbMode1
        '
        Me.rdbMode1.AutoSize = True
        Me.rdbMode1.Location = New System.Drawing.Point(115, 26)
        Me.rdbMode1.Name = "rdbMode1"
        Me.rdbMode1.Size = New System.Drawing.Size(47, 16)
        Me.rdbMode1.TabIndex = 4
        Me.rdbMode1.Text = "自动"
        Me.rdbMode1.UseVisualStyleBackColor = True
        '
        'rdbMode2
        '
        Me.rdbMode2.AutoSize = True
        Me.rdbMode2.Checked = True
        Me.rdbMode2.Location = New System.Drawing.Point(187, 26)
        Me.rdbMode2.Name = "rdbMode2"
        Me.rdbMode2.Size = New System.Drawing.Size(47, 16)
        Me.rdbMode2.TabIndex = 5
        Me.rdbMode2.TabStop = True
        Me.rdbMode2.Text = "手动"
        Me.rdbMode2.UseVisualStyleBackColor = True
        '
        'lblText
        '
        Me.lblText.AutoSize = True
        Me.lblText.Location = New System.Drawing.Point(133, 15)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(65, 12)
        Me.lblText.TabIndex = 6
        Me.lblText.Text = "天升级一次"
        '
        'btnSure
        '
        Me.btnSure.Location = New System.Drawing.Point(57, 122)
        Me.btnSure.Name = "btnSure"
        Me.btnSure.Size = New System.Drawing.Size(75, 23)
        Me.btnSure.TabIndex = 7
        Me.btnSure.Text = "确认"
        Me.btnSure.UseVisualStyleBackColor = True
        '
        'pnlUpdate
        '
        Me.pnlUpdate.Controls.Add(Me.nudUpdate)
        Me.pnlUpdate.Controls.Add(Me.lblText)
        Me.pnlUpdate.Controls.Add(Me.lblUpdate)
        Me.pnlUpdate.Location = New System.Drawing.Point(36, 60)
        Me.pnlUpdate.Name = "pnlUpdate"
        Me.pnlUpdate.Size = New System.Drawing.Size(244, 36)
        Me.pnlUpdate.TabIndex = 8
        '
        'nudUpdate
        '
        Me.nudUpdate.Location = New System.Drawing.Point(74, 9)
        Me.nudUpdate.Name = "nudUpdate"
        Me.nudUpdate.Size = New System.Drawing.Size(52, 21)
        Me.nudUpdate.TabIndex = 10
        Me.nudUpdate.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(155, 122)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'UpdateSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(301, 178)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.pnlUpdate)
        Me.Controls.Add(Me.btnSure)
        Me.Controls.Add(Me.rdbMode2)
        Me.Controls.Add(Me.rdbMode1)
        Me.Controls.Add(Me.lblModel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UpdateSet"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "自动升级设置"
        Me.pnlUpdate.ResumeLayout(False)
        Me.pnlUpdate.PerformLayout()
        CType(Me.nudUpdate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblUpdate As System.Windows.Forms.Label
    Friend WithEvents lblModel As System.Windows.Forms.Label
    Friend WithEvents rdbMode1 As System.Windows.Forms.RadioButton
    Friend WithEvents rdbMode2 As System.Windows.Forms.RadioButton
    Friend WithEvents lblText As System.Windows.Forms.Label
    Friend WithEvents btnSure As System.Windows.Forms.Button
    Friend WithEvents pnlUpdate As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents nudUpdate As System.Windows.Forms.NumericUpDown
End Class
