' Client proxy for a second SOAP weather service, built the same way as the other proxy. Each
' operation has a blocking method and a Begin/End asynchronous pair, all routed through the
' inherited Invoke, BeginInvoke and EndInvoke. These serialize the argument array, post it to Url
' and return the reply as a one-element array. The weather lookup here also takes a theDayFlagEnum
' value choosing which day to report. That enum is declared alongside the class so the serializer
' maps it into the service's namespace.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Weather2
    
    ''' <summary>
    ''' The binding attribute fixes the namespace used for every request and response element below,
    ''' and the service must expect that same namespace.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Sub New()
            MyBase.New
            ' Sets the default endpoint. Reassign Url on an instance before calling to target
            ' another host.
            Me.Url = "http://www.ayandy.com/Service.asmx"
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/getWeatherbyCityName", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getWeatherbyCityName(ByVal theCityName As String, ByVal theDayFlag As theDayFlagEnum) As String()
            ' theDayFlag is serialized by the XML serializer as the enum member name. For example,
            ' Tomorrow goes on the wire as the text Tomorrow rather than 1.
            Dim results() As Object = Me.Invoke("getWeatherbyCityName", New Object() {theCityName, theDayFlag})
            Return CType(results(0),String())
        End Function
        
        ''' <summary>
        ''' Uses the same argument order as the blocking call. Collect the result with
        ''' EndgetWeatherbyCityName on this same instance.
        ''' </summary>
        Public Function BegingetWeatherbyCityName(ByVal theCityName As String, ByVal theDayFlag As theDayFlagEnum, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getWeatherbyCityName", New Object() {theCityName, theDayFlag}, callback, asyncState)
        End Function
        
        Public Function EndgetWeatherbyCityName(ByVal asyncResult As System.IAsyncResult) As String()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String())
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/getSupportProvince", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getSupportProvince() As String()
            ' Zero-length argument array, because the operation takes no parameters.
            Dim results() As Object = Me.Invoke("getSupportProvince", New Object(-1) {})
            Return CType(results(0),String())
        End Function
        
        Public Function BegingetSupportProvince(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getSupportProvince", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndgetSupportProvince(ByVal asyncResult As System.IAsyncResult) As String()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String())
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/getSupportCity", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getSupportCity(ByVal byProvinceName As String) As String()
            ' The method-name string must match this method so the base class can find its SOAP
            ' attribute.
            Dim results() As Object = Me.Invoke("getSupportCity", New Object() {byProvinceName})
            Return CType(results(0),String())
        End Function
        
        Public Function BegingetSupportCity(ByVal byProvinceName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getSupportCity", New Object() {byProvinceName}, callback, asyncState)
        End Function
        
        Public Function EndgetSupportCity(ByVal asyncResult As System.IAsyncResult) As String()
            ' Blocks until completion if needed, and rethrows any transport or SOAP failure from
            ' the asynchronous request.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String())
        End Function
    End Class
    
    ''' <summary>
    ''' XmlType places the enum in the service namespace. Each member travels as its name, so
    ''' renaming a member changes the value sent even though its integer stays the same.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Enum theDayFlagEnum As Integer
        
        Today = 0
        
        Tomorrow = 1
        
        theDayafterTomorrow = 2
    End Enum
    
End Namespace
