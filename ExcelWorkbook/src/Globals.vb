''' <summary>
''' The workbook's host items, each set when the runtime initializes it (the class VSTO generates for a
''' workbook project).
''' </summary>
Friend NotInheritable Class Globals

    Private Sub New()
    End Sub

    Friend Shared Property ThisWorkbook As ThisWorkbook

    Friend Shared Property Sheet1 As Sheet1

End Class
