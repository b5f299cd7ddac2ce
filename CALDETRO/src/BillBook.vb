' Clicking lblInput shows cmInput anchored to the label.
Imports System.Windows.Forms

Public Class BillBook
  
    Private Sub lblInput_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblInput.Click
        ' The point is relative to lblInput: 72 pixels down from its top-left corner.
        cmInput.Show(lblInput, New Point(0, 72))
    End Sub
End Class
