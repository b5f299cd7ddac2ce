Imports Xunit

' 002's template designer in its host (stubs/VSTO's ExcelHost, run here in-process), the user's lines read as they come.
Public Class ExcelWorkbookTests

    ' The user's lines; when "save" comes, the folder the template was opened from is gone, so its copy can't be written.
    Private Class UserLines
        Inherits IO.StringReader
        Private ReadOnly sFolder As String
        Sub New(ByVal sLines As String, ByVal sDir As String)
            MyBase.New(sLines) : sFolder = sDir
        End Sub
        Public Overrides Function ReadLine() As String
            Dim s = MyBase.ReadLine()
            If s = "save" AndAlso IO.Directory.Exists(sFolder) Then IO.Directory.Delete(sFolder, True)
            Return s
        End Function
    End Class

    ' Save, then close answering Yes to "是否保存该样式的更改?": each failed copy is reported (a message of its own), and
    ' neither says 保存成功 (captioned 提示).
    <Fact>
    Public Sub TemplateThatCannotBeWrittenIsNotSaidSaved()
        Dim sDir = IO.Path.Combine(IO.Path.GetTempPath(), "ExcelWorkbookTests"), aCaptions As New List(Of String)
        IO.Directory.CreateDirectory(sDir)
        Dim oTimer As New Timer With {.Interval = 500}
        AddHandler oTimer.Tick, Sub()
                                    For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToArray : aCaptions.Add(f.Text) : f.DialogResult = DialogResult.Yes : Next
                                End Sub
        Dim oIn = Console.In
        Console.SetIn(New UserLines("type A1 摘要" & vbLf & "save" & vbLf & "close" & vbLf, sDir))
        oTimer.Start()
        Try
            Dim oHost = GetType(Microsoft.VisualStudio.Tools.Applications.Runtime.IStartup).Assembly.GetType("ExcelHost")
            Assert.Equal(0, oHost.GetMethod("Main").Invoke(Nothing, {New String() {IO.Path.Combine(sDir, "T.xls"), GetType(ExcelWorkbook.Sheet1).Assembly.Location}}))
        Finally
            oTimer.Stop() : Console.SetIn(oIn)
        End Try
        Assert.Equal({"", "", ""}, aCaptions)
    End Sub

End Class
