''' <summary>报表打印用的预览对话框（满屏显示）。</summary>
Public Class CoolPrintPreviewDialog
    Inherits PrintPreviewDialog

    Public Sub New()
        MyBase.New()
        WindowState = FormWindowState.Maximized
    End Sub

End Class
