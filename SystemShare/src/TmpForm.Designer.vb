<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TmpForm
    Inherits ImeForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Friend WithEvents ptbJPhoto As System.Windows.Forms.PictureBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TmpForm))
        Me.ptbJPhoto = New System.Windows.Forms.PictureBox()
        CType(Me.ptbJPhoto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ptbJPhoto
        '
        Me.ptbJPhoto.BackColor = System.Drawing.Color.Transparent
        Me.ptbJPhoto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ptbJPhoto.Cursor = System.Windows.Forms.Cursors.Default
        Me.ptbJPhoto.Location = New System.Drawing.Point(34, 8)
        Me.ptbJPhoto.Name = "ptbJPhoto"
        Me.ptbJPhoto.Size = New System.Drawing.Size(640, 480)
        Me.ptbJPhoto.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ptbJPhoto.TabIndex = 50
        Me.ptbJPhoto.TabStop = False
        '
        'TmpForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(716, 497)
        Me.Controls.Add(Me.ptbJPhoto)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TmpForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "图片"
        CType(Me.ptbJPhoto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
