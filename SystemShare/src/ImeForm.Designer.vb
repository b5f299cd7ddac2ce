Partial Class ImeForm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IComponent = Nothing

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If (Not (components) Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'ImeForm
        '
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Icon = My.Resources.Resources.icon15
        Me.Name = "ImeForm"
        Me.ResumeLayout(False)

    End Sub
End Class
