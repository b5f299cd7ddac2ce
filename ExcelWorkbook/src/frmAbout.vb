''' <summary>
''' Dialog that closes on its OK button, paints its background with a diagonal gradient, and passes
''' the link label's text to the system to open when the link is clicked.
''' </summary>
Public Class frmAbout
    Private Sub btnPOK_Click(ByVal sender As System.Object, _
ByVal e As System.EventArgs) Handles btnPOK.Click
        Me.Close()
    End Sub

    Protected Overrides Sub OnPaintBackground( _
         ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)

        ' Fill the client area with a gradient brush.
        If Me.ClientRectangle <> Nothing And _
            Me.ClientSize.Width > 0 And _
            Me.ClientSize.Height > 0 Then
            ' The gradient runs at 45 degrees from near-white to the system control colour; the
            ' guard above skips painting when the client area has no width or height.
            Using brush As New Drawing2D.LinearGradientBrush( _
                Me.ClientRectangle, _
                Color.FromArgb(252, 252, 254), _
                SystemColors.Control, _
                45)
                e.Graphics.FillRectangle(brush, Me.ClientRectangle)
            End Using
        End If
    End Sub

    Private Sub libNetAddress_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles libNetAddress.LinkClicked
        ' The link is marked visited before the launch, so it shows as visited even if opening
        ' fails.
        libNetAddress.LinkVisited = True
        Try
            ' Any failure to start the target is silently ignored.
            System.Diagnostics.Process.Start(libNetAddress.Text)
        Catch ex As Exception
        End Try
    End Sub

End Class
