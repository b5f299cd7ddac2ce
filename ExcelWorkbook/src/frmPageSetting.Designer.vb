<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPageSetting
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblPrintCount As System.Windows.Forms.Label
    Friend WithEvents nudPrintCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkPrintNull As System.Windows.Forms.CheckBox
    Friend WithEvents chkDraft As System.Windows.Forms.CheckBox
    Friend WithEvents lblFormat As System.Windows.Forms.Label
    Friend WithEvents nudFormat As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkMultiUnit As System.Windows.Forms.CheckBox
    Friend WithEvents chkProduct As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblPrintCount = New System.Windows.Forms.Label
        Me.nudPrintCount = New System.Windows.Forms.NumericUpDown
        Me.chkPrintNull = New System.Windows.Forms.CheckBox
        Me.chkDraft = New System.Windows.Forms.CheckBox
        Me.lblFormat = New System.Windows.Forms.Label
        Me.nudFormat = New System.Windows.Forms.NumericUpDown
        Me.chkMultiUnit = New System.Windows.Forms.CheckBox
        Me.chkProduct = New System.Windows.Forms.CheckBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.lblPrintCount.AutoSize = True
        Me.lblPrintCount.Location = New System.Drawing.Point(16, 18)
        Me.lblPrintCount.Text = "打印行数"
        Me.nudPrintCount.Location = New System.Drawing.Point(120, 14)
        Me.nudPrintCount.Maximum = New Decimal(9999)
        Me.nudPrintCount.Size = New System.Drawing.Size(80, 21)
        Me.chkPrintNull.AutoSize = True
        Me.chkPrintNull.Location = New System.Drawing.Point(16, 46)
        Me.chkPrintNull.Text = "打印空行"
        Me.chkDraft.AutoSize = True
        Me.chkDraft.Location = New System.Drawing.Point(120, 46)
        Me.chkDraft.Text = "套打"
        Me.lblFormat.AutoSize = True
        Me.lblFormat.Location = New System.Drawing.Point(16, 78)
        Me.lblFormat.Text = "打印格式"
        Me.nudFormat.Location = New System.Drawing.Point(120, 74)
        Me.nudFormat.Maximum = New Decimal(9999)
        Me.nudFormat.Size = New System.Drawing.Size(80, 21)
        Me.chkMultiUnit.AutoSize = True
        Me.chkMultiUnit.Location = New System.Drawing.Point(16, 104)
        Me.chkMultiUnit.Text = "打印大单位数量"
        Me.chkProduct.AutoSize = True
        Me.chkProduct.Location = New System.Drawing.Point(16, 130)
        Me.chkProduct.Text = "打印序列号"
        Me.btnOK.Location = New System.Drawing.Point(40, 164)
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.Text = "确定"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(140, 164)
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.Text = "取消"
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(256, 204)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblPrintCount, Me.nudPrintCount, Me.chkPrintNull, Me.chkDraft, Me.lblFormat, Me.nudFormat, Me.chkMultiUnit, Me.chkProduct, Me.btnOK, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "打印设置"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
