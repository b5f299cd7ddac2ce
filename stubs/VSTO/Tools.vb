' Stand-in for Microsoft.Office.Tools.Excel (the VSTO host items Workbook and Worksheet), which can't be had
' here. A host item wraps Excel's object (InnerObject), which the host sets when it loads the customization.
Imports System.ComponentModel

Namespace Microsoft.Office.Tools.Excel

    Public Class Workbook
        Implements ISupportInitialize
        Public Event Startup As EventHandler
        Public Event Shutdown As EventHandler
        Public Property InnerObject As Global.Microsoft.Office.Interop.Excel.Workbook

        Public ReadOnly Property Application As Global.Microsoft.Office.Interop.Excel.Application
            Get
                Return InnerObject.Application
            End Get
        End Property

        Protected Overridable Sub OnStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        Public Overridable Sub OnShutdown()
            RaiseEvent Shutdown(Me, EventArgs.Empty)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class Worksheet
        Implements ISupportInitialize
        Public Event Startup As EventHandler
        Public Event Shutdown As EventHandler
        ''' <summary>Raised by a right click in the sheet; there is no mouse here, so nothing raises it.</summary>
        Public Event BeforeRightClick As Global.Microsoft.Office.Interop.Excel.DocEvents_BeforeRightClickEventHandler
        Public Property InnerObject As Global.Microsoft.Office.Interop.Excel.Worksheet

        Public ReadOnly Property Application As Global.Microsoft.Office.Interop.Excel.Application
            Get
                Return InnerObject.Application
            End Get
        End Property

        Public ReadOnly Property Rows As Global.Microsoft.Office.Interop.Excel.Range
            Get
                Return InnerObject.Rows
            End Get
        End Property

        Public ReadOnly Property Columns As Global.Microsoft.Office.Interop.Excel.Range
            Get
                Return InnerObject.Columns
            End Get
        End Property

        Public Sub Activate()
            InnerObject.Activate()
        End Sub

        Protected Overridable Sub OnStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        Public Overridable Sub OnShutdown()
            RaiseEvent Shutdown(Me, EventArgs.Empty)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
