Imports System.Reflection

''' <summary>
''' 单据窗体的基类。报表中双击单据行时，按单据类型打开该单据：单据窗体在 BasicEdit 中，
''' ClientShare 不能引用它，故按类名在已装入（或同目录下）的 BasicEdit 程序集里创建 UseBillEditClass（PNewObject）。
''' </summary>
Public Class UIBasicForm
    Inherits UISupportForm

    ''' <summary>iJBillType 为 TBillInfo.JID，iJID 为单据的 JID；只读打开。</summary>
    Public Sub PUseBillFormFromReport(ByVal iJBillType As Integer, ByVal iJID As Integer)
        Dim oBillEdit As Object = PNewObject("BasicEdit.UseBillEditClass")
        If oBillEdit Is Nothing Then Exit Sub
        oBillEdit.PUseBillFormFromReport(iJBillType, iJID, 1, 0, False)
    End Sub

    ''' <summary>
    ''' 按全名（如 "BasicEdit.BankIOBillForm"）创建业务窗体：先找已装入的程序集，再装入与命名空间同名的程序集；没有时为 Nothing。
    ''' </summary>
    Public Shared Function PNewObject(ByVal sTypeName As String) As Object
        Dim oType As Type = Nothing
        For Each oAssembly As Assembly In AppDomain.CurrentDomain.GetAssemblies()
            oType = oAssembly.GetType(sTypeName)
            If oType IsNot Nothing Then Exit For
        Next
        If oType Is Nothing Then
            Try
                oType = Assembly.Load(sTypeName.Substring(0, sTypeName.IndexOf("."))).GetType(sTypeName)
            Catch ex As System.IO.FileNotFoundException
            End Try
        End If
        If oType Is Nothing Then Return Nothing
        Return Activator.CreateInstance(oType)
    End Function

End Class
