''' <summary>
''' Shows a status message while work runs: Show sets the label text and displays the form, Load
''' measures that text once into fSize, and OnPaint draws the text centered using that stored size.
''' </summary>
Public Class StatusForm

    Private fSize As System.Drawing.Size
    Public Overloads Sub Show(ByVal Message As String, Optional ByVal parent As Form = Nothing)
        Me.lblStatus.Text = Message
        If parent IsNot Nothing Then
            Me.Show(parent)
        Else
            Me.Show()
        End If
        ' Lets pending messages run so the form paints before the caller's work takes over the
        ' thread.
        Application.DoEvents()
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics

        g.DrawString(Me.lblStatus.Text, Me.lblStatus.Font, Brushes.Black, (Me.ClientSize.Width - Me.fSize.Width) / 2 + 24, (Me.ClientSize.Height - Me.fSize.Height) / 2)
    End Sub

    Private Sub StatusForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        fSize = TextRenderer.MeasureText(lblStatus.Text, Me.lblStatus.Font)
        picLoading.Location = New Point((Me.ClientSize.Width - Me.fSize.Width) / 2 - 16, Me.ClientSize.Height / 2 - 12)
    End Sub
End Class
