Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports System.Data

Namespace oTSManage
    ''' <summary>
    ''' Client proxy for a SOAP web service: each public method packs its arguments in declaration
    ''' order and sends them under the named operation through the base class, then casts the first
    ''' returned element to the declared result type.
    ''' </summary>
    <System.Web.Services.WebServiceBinding(Name:="TSManageSoap", [Namespace]:="http://127.0.0.11/TSManage"), _
     DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.ComponentModel.ToolboxItem(False)> _
    Public Class TSManage
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Every new instance targets this endpoint; a caller can assign Url afterwards to point it
        ''' elsewhere.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.Url = "http://tsmanage.example/TSManage.asmx"
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://127.0.0.11/TSManage/PUpdateByCmd", RequestNamespace:="http://127.0.0.11/TSManage", ResponseNamespace:="http://127.0.0.11/TSManage", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function PUpdateByCmd(ByVal sCmdText As String) As Boolean
            ' Invoke blocks until the reply arrives and raises a SoapException when the service
            ' returns a fault.
            Dim results() As Object = Me.Invoke("PUpdateByCmd", New Object() {sCmdText})
            Return CType(results(0), Boolean)
        End Function

        ''' <summary>
        ''' Asynchronous form: the returned IAsyncResult must be passed to EndPUpdateByCmd on this
        ''' same proxy, which waits if needed and yields the Boolean.
        ''' </summary>
        Public Function BeginPUpdateByCmd(ByVal sCmdText As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("PUpdateByCmd", New Object() {sCmdText}, callback, asyncState)
        End Function

        Public Function EndPUpdateByCmd(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), Boolean)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://127.0.0.11/TSManage/PSelectFromDB", RequestNamespace:="http://127.0.0.11/TSManage", ResponseNamespace:="http://127.0.0.11/TSManage", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function PSelectFromDB(ByVal sTableName As String, ByVal sFields As String, ByVal sCondition As String, ByVal sOrderField As String) As DataSet
            ' The four strings go to the service unchanged, and the DataSet is deserialized from
            ' the reply.
            Dim results() As Object = Me.Invoke("PSelectFromDB", New Object() {sTableName, sFields, sCondition, sOrderField})
            Return CType(results(0), DataSet)
        End Function

        Public Function BeginPSelectFromDB(ByVal sTableName As String, ByVal sFields As String, ByVal sCondition As String, ByVal sOrderField As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("PSelectFromDB", New Object() {sTableName, sFields, sCondition, sOrderField}, callback, asyncState)
        End Function

        ''' <summary>
        ''' This pairs with BeginPSelectFromDB, and a fault from the service surfaces here rather
        ''' than at Begin.
        ''' </summary>
        Public Function EndPSelectFromDB(ByVal asyncResult As System.IAsyncResult) As DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), DataSet)
        End Function
    End Class

End Namespace
