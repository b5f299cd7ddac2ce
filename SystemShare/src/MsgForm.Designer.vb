Partial Class MsgForm
    Inherits ImeForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblExplain As System.Windows.Forms.Label
    Friend WithEvents txtJDisp As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MsgForm))
        Me.lblExplain = New System.Windows.Forms.Label
        Me.txtJDisp = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'lblExplain
        '
        Me.lblExplain.BackColor = System.Drawing.Color.Transparent
        Me.lblExplain.Location = New System.Drawing.Point(24, 11)
        Me.lblExplain.Name = "lblExplain"
        Me.lblExplain.Size = New System.Drawing.Size(368, 46)
        Me.lblExplain.TabIndex = 0
        '
        'txtJDisp
        '
        Me.txtJDisp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtJDisp.BackColor = System.Drawing.SystemColors.Window
        Me.txtJDisp.Location = New System.Drawing.Point(16, 60)
        Me.txtJDisp.Multiline = True
        Me.txtJDisp.Name = "txtJDisp"
        Me.txtJDisp.ReadOnly = True
        Me.txtJDisp.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtJDisp.Size = New System.Drawing.Size(384, 186)
        Me.txtJDisp.TabIndex = 1
        Me.txtJDisp.TabStop = False
        '
        'MsgForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(416, 259)
        Me.Controls.Add(Me.txtJDisp)
        Me.Controls.Add(Me.lblExplain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MsgForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "提示"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
