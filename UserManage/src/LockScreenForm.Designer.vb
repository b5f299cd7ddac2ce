<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LockScreenForm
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
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblTeleNo As System.Windows.Forms.Label
    Public WithEvents timScreen As System.Windows.Forms.Timer

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.timScreen = New System.Windows.Forms.Timer(Me.components)
        Me.lblTitle = New System.Windows.Forms.Label
        Me.lblTeleNo = New System.Windows.Forms.Label
        Me.pnlSoftWare = New System.Windows.Forms.Panel
        Me.pnlSoftWare.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("华文中宋", 48.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(16, 88)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(550, 72)
        Me.lblTitle.TabIndex = 1
        Me.lblTitle.Text = "欢迎使用示例软件"
        '
        'lblTeleNo
        '
        Me.lblTeleNo.AutoSize = True
        Me.lblTeleNo.Font = New System.Drawing.Font("宋体", 24.0!, System.Drawing.FontStyle.Bold)
        Me.lblTeleNo.Location = New System.Drawing.Point(198, 24)
        Me.lblTeleNo.Name = "lblTeleNo"
        Me.lblTeleNo.Size = New System.Drawing.Size(486, 33)
        Me.lblTeleNo.TabIndex = 2
        Me.lblTeleNo.Text = "示例POS.NET　　000－00000000"
        '
        'pnlSoftWare
        '
        Me.pnlSoftWare.Controls.Add(Me.lblTeleNo)
        Me.pnlSoftWare.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSoftWare.Location = New System.Drawing.Point(0, 349)
        Me.pnlSoftWare.Name = "pnlSoftWare"
        Me.pnlSoftWare.Size = New System.Drawing.Size(872, 72)
        Me.pnlSoftWare.TabIndex = 3
        '
        'LockScreenForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(872, 421)
        Me.Controls.Add(Me.pnlSoftWare)
        Me.Controls.Add(Me.lblTitle)
        Me.DisableTheme = True
        Me.ForeColor = System.Drawing.Color.White
        Me.Name = "LockScreenForm"
        Me.Text = "LockScreen"
        Me.pnlSoftWare.ResumeLayout(False)
        Me.pnlSoftWare.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlSoftWare As System.Windows.Forms.Panel
End Class
