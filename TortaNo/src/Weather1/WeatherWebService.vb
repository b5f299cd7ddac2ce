' Client proxy for a remote SOAP weather service. Each remote operation is exposed as a blocking
' method plus a Begin/End pair for asynchronous use. All of them funnel through the inherited
' SoapHttpClientProtocol members Invoke, BeginInvoke and EndInvoke. The base class reads the SOAP
' action and namespaces from the attributed method named in the call, serializes the argument
' array in declared order, posts it to Url and deserializes the reply into a one-element result
' array. A Begin call must be paired with the matching End call on the same instance, using its
' IAsyncResult, to collect the value or any error.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Weather1
    
    ''' <summary>
    ''' The binding attribute fixes the namespace every operation below uses. DesignerCategory
    ''' "code" keeps designers from treating the class as a visual component, and
    ''' DebuggerStepThrough makes the debugger skip over these thin wrapper methods.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="WeatherWebServiceSoap", [Namespace]:="http://WebXml.com.cn/")>  _
    Public Class WeatherWebService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Sub New()
            MyBase.New
            ' Sets the default endpoint. Callers can reassign Url on an instance before making
            ' calls to reach another host.
            Me.Url = "http://www.webxml.com.cn/WebServices/WeatherWebService.asmx"
        End Sub
        
        ''' <summary>
        ''' Wrapped style puts byProvinceName inside a request element named after the operation.
        ''' Literal use means the XML follows the schema directly, without SOAP encoding type
        ''' annotations.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://WebXml.com.cn/getSupportCity", RequestNamespace:="http://WebXml.com.cn/", ResponseNamespace:="http://WebXml.com.cn/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getSupportCity(ByVal byProvinceName As String) As String()
            ' The name string must equal this method's own name, because the base class locates
            ' the SOAP metadata through it. Renaming one without the other breaks the call.
            Dim results() As Object = Me.Invoke("getSupportCity", New Object() {byProvinceName})
            ' Element 0 holds the deserialized return value. A SOAP fault never reaches this line,
            ' because Invoke raises it as a SoapException.
            Return CType(results(0),String())
        End Function
        
        ''' <summary>
        ''' Returns at once without waiting for the reply. The callback runs on completion, and
        ''' asyncState comes back through the IAsyncResult so the caller can tell requests apart.
        ''' </summary>
        Public Function BegingetSupportCity(ByVal byProvinceName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getSupportCity", New Object() {byProvinceName}, callback, asyncState)
        End Function
        
        Public Function EndgetSupportCity(ByVal asyncResult As System.IAsyncResult) As String()
            ' EndInvoke blocks until the reply arrives if it has not already. It also rethrows
            ' here any transport or SOAP error from the asynchronous request.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String())
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://WebXml.com.cn/getSupportProvince", RequestNamespace:="http://WebXml.com.cn/", ResponseNamespace:="http://WebXml.com.cn/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getSupportProvince() As String()
            ' New Object(-1) {} is a zero-length array, matching an operation that takes no
            ' parameters.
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
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://WebXml.com.cn/getSupportDataSet", RequestNamespace:="http://WebXml.com.cn/", ResponseNamespace:="http://WebXml.com.cn/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getSupportDataSet() As System.Data.DataSet
            Dim results() As Object = Me.Invoke("getSupportDataSet", New Object(-1) {})
            ' The XML serializer rebuilds a DataSet from the schema and data in the reply, unlike
            ' the other operations, which yield string arrays.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Function BegingetSupportDataSet(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getSupportDataSet", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndgetSupportDataSet(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://WebXml.com.cn/getWeatherbyCityName", RequestNamespace:="http://WebXml.com.cn/", ResponseNamespace:="http://WebXml.com.cn/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getWeatherbyCityName(ByVal theCityName As String) As String()
            Dim results() As Object = Me.Invoke("getWeatherbyCityName", New Object() {theCityName})
            Return CType(results(0),String())
        End Function
        
        Public Function BegingetWeatherbyCityName(ByVal theCityName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getWeatherbyCityName", New Object() {theCityName}, callback, asyncState)
        End Function
        
        Public Function EndgetWeatherbyCityName(ByVal asyncResult As System.IAsyncResult) As String()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String())
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://WebXml.com.cn/getWeatherbyCityNamePro", RequestNamespace:="http://WebXml.com.cn/", ResponseNamespace:="http://WebXml.com.cn/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getWeatherbyCityNamePro(ByVal theCityName As String, ByVal theUserID As String) As String()
            ' Arguments are serialized in declared order, city first and then user ID. Swapping
            ' them would send each value under the wrong element.
            Dim results() As Object = Me.Invoke("getWeatherbyCityNamePro", New Object() {theCityName, theUserID})
            Return CType(results(0),String())
        End Function
        
        Public Function BegingetWeatherbyCityNamePro(ByVal theCityName As String, ByVal theUserID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getWeatherbyCityNamePro", New Object() {theCityName, theUserID}, callback, asyncState)
        End Function
        
        Public Function EndgetWeatherbyCityNamePro(ByVal asyncResult As System.IAsyncResult) As String()
            ' Same completion rules as the other End methods: this blocks if needed and rethrows
            ' any failure of the asynchronous call.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String())
        End Function
    End Class
    
End Namespace
