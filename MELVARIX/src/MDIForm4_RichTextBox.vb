' Adds a RichTextBox field to the partial MDIForm4 class, which derives from SystemShare.ImeForm.
Imports ClientDataManage
Imports SystemShare
Imports systemManage
Imports UserManage
Imports BasicEdit
Imports ClientShare
Imports QueryClient
Imports System.Threading
Imports C1.C1FlexGrid
Imports System.Drawing.Printing
Imports System.text

Partial Public Class MDIForm4
    Inherits SystemShare.ImeForm

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' WithEvents lets methods with Handles RichTextBox1 clauses receive its events.
    ''' </summary>
    Public WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
#End Region

End Class
