' Stand-in for Excel opening a workbook that carries a VSTO document customization, and for its user.
'   mono VSTO.exe <workbook.xls> <customization.dll> [the customization's switches, e.g. /iVstoType:1]
' Opens the workbook (a new one when the file is missing), makes each host item of the customization
' (the classes marked StartupObject), binds it to the workbook or the sheet of its name (else the first),
' runs the runtime's start-up calls, then reads the user's actions from standard input, one a line:
'   select B5 | type B5 =P_DMEMO() | press <button caption> | save | close
' At the end of the input the host items are shut down.
Imports System.IO
Imports System.Reflection
Imports Microsoft.VisualStudio.Tools.Applications.Runtime

Module ExcelHost

    Private Class Services
        Implements IRuntimeServiceProvider
        Public Function GetService(ByVal serviceType As Type) As Object Implements IRuntimeServiceProvider.GetService
            Return Nothing
        End Function
    End Class

    Function Main(ByVal args() As String) As Integer
        Dim app As New Excel.ApplicationClass
        If Not File.Exists(args(0)) Then app.Workbooks.Add().SaveCopyAs(args(0))
        Dim book As Excel.Workbook = app.Workbooks.Open(args(0))
        Dim sheet As Excel.Worksheet = book.Worksheets(1)
        Dim items As New List(Of Object)
        For Each t As Type In Assembly.LoadFrom(args(1)).GetTypes().Where(Function(x) x.IsDefined(GetType(StartupObjectAttribute), False)) _
                                      .OrderBy(Function(x) x.GetCustomAttribute(Of StartupObjectAttribute)().Index)
            Dim o As Object = Activator.CreateInstance(t, True)
            If TypeOf o Is Microsoft.Office.Tools.Excel.Workbook Then o.InnerObject = book
            If TypeOf o Is Microsoft.Office.Tools.Excel.Worksheet Then o.InnerObject = If(book.Worksheets(t.Name), sheet)
            t.GetField("RuntimeCallback", BindingFlags.NonPublic Or BindingFlags.Instance)?.SetValue(o, New Services)
            items.Add(o)
        Next
        items.ForEach(Sub(o) CType(o, IStartup).Initialize())
        items.ForEach(Sub(o) CType(o, IStartup).InitializeDataBindings())
        items.ForEach(Sub(o) CType(o, IStartup).FinishInitialization())

        Dim sLine As String = Console.ReadLine()
        While sLine IsNot Nothing
            Dim sPart() As String = sLine.Trim.Split(New Char() {" "c}, 3)
            Select Case sPart(0)
                Case "select" : sheet.Range(sPart(1)).Select()
                Case "type" : sheet.Range(sPart(1)).Formula = If(sPart.Length > 2, sPart(2), "")
                Case "press"
                    Dim sCaption As String = sLine.Trim.Substring(6)
                    Dim oButton = app.CommandBars.Cast(Of Microsoft.Office.Core.CommandBar).SelectMany(Function(bar) bar.Controls.Cast(Of Microsoft.Office.Core.CommandBarControl)) _
                                                 .FirstOrDefault(Function(ctl) ctl.Caption = sCaption)
                    If oButton Is Nothing Then
                        Console.Error.WriteLine("no button " & sCaption)
                        Return 1
                    End If
                    oButton.Execute()
                Case "save" : book.Save()
                Case "close" : book.Close()
            End Select
            sLine = Console.ReadLine()
        End While
        items.ForEach(Sub(o) o.OnShutdown())
        Return 0
    End Function

End Module
