''' <summary>
''' The workbook's host item. The runtime starts it first (index 0), before Sheet1, so Sheet1's start-up
''' finds the workbook in Globals.ThisWorkbook.
''' </summary>
<Global.Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObjectAttribute(0)> _
Public NotInheritable Class ThisWorkbook
    Inherits Microsoft.Office.Tools.Excel.Workbook
    Implements Microsoft.VisualStudio.Tools.Applications.Runtime.IStartup

    Public Sub Initialize() Implements Microsoft.VisualStudio.Tools.Applications.Runtime.IStartup.Initialize
        Globals.ThisWorkbook = Me
    End Sub

    Public Sub FinishInitialization() Implements Microsoft.VisualStudio.Tools.Applications.Runtime.IStartup.FinishInitialization
        Me.OnStartup()
    End Sub

    Public Sub InitializeDataBindings() Implements Microsoft.VisualStudio.Tools.Applications.Runtime.IStartup.InitializeDataBindings
    End Sub

End Class
