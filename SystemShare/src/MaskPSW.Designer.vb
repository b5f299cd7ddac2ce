<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MaskPSW
    Inherits ImeForm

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
    '可以使用 Windows 窗体设计器修改它。  不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblPSW = New System.Windows.Forms.Label
        Me.txtPSW = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btncancel = New System.Windows.Forms.Button
        Me.pnlFirstPwd = New System.Windows.Forms.Panel
        Me.pnlOK = New System.Windows.Forms.Panel
        Me.pnlSecondPwd = New System.Windows.Forms.Panel
        Me.lblSecondPwd = New System.Windows.Forms.Label
        Me.txtSecondPwd = New System.Windows.Forms.TextBox
        Me.pnlFirstPwd.SuspendLayout()
        Me.pnlOK.SuspendLayout()
        Me.pnlSecondPwd.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblPSW
        '
        Me.lblPSW.AutoSize = True
        Me.lblPSW.Location = New System.Drawing.Point(3, 5)
        Me.lblPSW.Name = "lblPSW"
        Me.lblPSW.Size = New System.Drawing.Size(95, 12)
        Me.lblPSW.TabIndex = 0
        Me.lblPSW.Text = "请输入会员密码:"
        '
        'txtPSW
        '
        Me.txtPSW.AcceptsTab = True
        Me.txtPSW.Location = New System.Drawing.Point(5, 28)
        Me.txtPSW.MaxLength = 100
        Me.txtPSW.Name = "txtPSW"
        Me.txtPSW.ShortcutsEnabled = False
        Me.txtPSW.Size = New System.Drawing.Size(190, 21)
        Me.txtPSW.TabIndex = 1
        Me.txtPSW.UseSystemPasswordChar = True
        Me.txtPSW.WordWrap = False
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(10, 0)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "确定"
        '
        'btncancel
        '
        Me.btncancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btncancel.Location = New System.Drawing.Point(116, 0)
        Me.btncancel.Name = "btncancel"
        Me.btncancel.Size = New System.Drawing.Size(75, 23)
        Me.btncancel.TabIndex = 3
        Me.btncancel.Text = "取消"
        '
        'pnlFirstPwd
        '
        Me.pnlFirstPwd.BackColor = System.Drawing.Color.Transparent
        Me.pnlFirstPwd.Controls.Add(Me.lblPSW)
        Me.pnlFirstPwd.Controls.Add(Me.txtPSW)
        Me.pnlFirstPwd.Location = New System.Drawing.Point(47, 3)
        Me.pnlFirstPwd.Name = "pnlFirstPwd"
        Me.pnlFirstPwd.Size = New System.Drawing.Size(200, 62)
        Me.pnlFirstPwd.TabIndex = 0
        '
        'pnlOK
        '
        Me.pnlOK.BackColor = System.Drawing.Color.Transparent
        Me.pnlOK.Controls.Add(Me.btnOK)
        Me.pnlOK.Controls.Add(Me.btncancel)
        Me.pnlOK.Location = New System.Drawing.Point(46, 134)
        Me.pnlOK.Name = "pnlOK"
        Me.pnlOK.Size = New System.Drawing.Size(200, 26)
        Me.pnlOK.TabIndex = 5
        '
        'pnlSecondPwd
        '
        Me.pnlSecondPwd.BackColor = System.Drawing.Color.Transparent
        Me.pnlSecondPwd.Controls.Add(Me.lblSecondPwd)
        Me.pnlSecondPwd.Controls.Add(Me.txtSecondPwd)
        Me.pnlSecondPwd.Location = New System.Drawing.Point(47, 65)
        Me.pnlSecondPwd.Name = "pnlSecondPwd"
        Me.pnlSecondPwd.Size = New System.Drawing.Size(200, 62)
        Me.pnlSecondPwd.TabIndex = 2
        '
        'lblSecondPwd
        '
        Me.lblSecondPwd.AutoSize = True
        Me.lblSecondPwd.Location = New System.Drawing.Point(3, 5)
        Me.lblSecondPwd.Name = "lblSecondPwd"
        Me.lblSecondPwd.Size = New System.Drawing.Size(95, 12)
        Me.lblSecondPwd.TabIndex = 0
        Me.lblSecondPwd.Text = "请重复输入密码:"
        '
        'txtSecondPwd
        '
        Me.txtSecondPwd.AcceptsTab = True
        Me.txtSecondPwd.Location = New System.Drawing.Point(5, 28)
        Me.txtSecondPwd.MaxLength = 100
        Me.txtSecondPwd.Name = "txtSecondPwd"
        Me.txtSecondPwd.ShortcutsEnabled = False
        Me.txtSecondPwd.Size = New System.Drawing.Size(190, 21)
        Me.txtSecondPwd.TabIndex = 1
        Me.txtSecondPwd.UseSystemPasswordChar = True
        Me.txtSecondPwd.WordWrap = False
        '
        'MaskPSW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 171)
        Me.Controls.Add(Me.pnlSecondPwd)
        Me.Controls.Add(Me.pnlOK)
        Me.Controls.Add(Me.pnlFirstPwd)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MaskPSW"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "提示"
        Me.pnlFirstPwd.ResumeLayout(False)
        Me.pnlFirstPwd.PerformLayout()
        Me.pnlOK.ResumeLayout(False)
        Me.pnlSecondPwd.ResumeLayout(False)
        Me.pnlSecondPwd.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblPSW As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btncancel As System.Windows.Forms.Button
    Friend WithEvents pnlFirstPwd As System.Windows.Forms.Panel
    Friend WithEvents pnlOK As System.Windows.Forms.Panel
    Friend WithEvents pnlSecondPwd As System.Windows.Forms.Panel
    Friend WithEvents lblSecondPwd As System.Windows.Forms.Label
    Friend WithEvents txtSecondPwd As System.Windows.Forms.TextBox
    Public WithEvents txtPSW As System.Windows.Forms.TextBox
End Class
