' Shows a non-modal status window with a title chosen by iLanguage and the given message, and
' paints its client area with a diagonal gradient.
Imports System.Drawing.Drawing2D

Public Class StatusForm
    Inherits Form
    Public iLanguage As Integer

    Public Overloads Sub Show(ByVal Message As String)
        Select Case iLanguage
            Case 0
                Me.Text = "示例工具"
            Case 1
                Me.Text = StrConv("示例工具", VbStrConv.TraditionalChinese, 2052)
            Case 2
                Me.Text = "Fabrikam Tools"
        End Select

        lblStatus.Text = Message
        MyBase.Show()
        ' Processes pending messages so the window and its text paint before the caller continues.
        Application.DoEvents()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim rectEmpty As New Rectangle(0, 0, 0, 0)
        ' A zero-size client area is skipped, because LinearGradientBrush throws for an empty
        ' rectangle.
        If Not Me.ClientRectangle = rectEmpty Then
            Using brush As New LinearGradientBrush(Me.ClientRectangle, Color.FromArgb(252, 252, 254), Color.FromArgb(236, 233, 216), 45)
                e.Graphics.FillRectangle(brush, Me.ClientRectangle)
            End Using
        End If
    End Sub
End Class
