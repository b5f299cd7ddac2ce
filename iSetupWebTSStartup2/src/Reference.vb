Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="TSStartUpSoap", [Namespace]:="http://startup.alnenex.example")>  _
Public Class TSStartUp
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    Private PUpdateByCmdOperationCompleted As System.Threading.SendOrPostCallback
    
    Private PChkServerIDOperationCompleted As System.Threading.SendOrPostCallback
    
    Private PSetServerIPOperationCompleted As System.Threading.SendOrPostCallback
    
    Private PClearIPOperationCompleted As System.Threading.SendOrPostCallback
    
    Private PChkClientIDOperationCompleted As System.Threading.SendOrPostCallback
    
    Private PPutQuestionOperationCompleted As System.Threading.SendOrPostCallback
    
    Private PSelectFromDBOperationCompleted As System.Threading.SendOrPostCallback
    
    Private PUpdateByDS1OperationCompleted As System.Threading.SendOrPostCallback
    
    Private useDefaultCredentialsSetExplicitly As Boolean
    
    '''<remarks/>
    Public Sub New()
        MyBase.New
        Me.Url = "http://startup.alnenex.example/TSStartup.asmx"
        If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
            Me.UseDefaultCredentials = true
            Me.useDefaultCredentialsSetExplicitly = false
        Else
            Me.useDefaultCredentialsSetExplicitly = true
        End If
    End Sub
    
    Public Shadows Property Url() As String
        Get
            Return MyBase.Url
        End Get
        Set
            If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                        AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                        AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                MyBase.UseDefaultCredentials = false
            End If
            MyBase.Url = value
        End Set
    End Property
    
    Public Shadows Property UseDefaultCredentials() As Boolean
        Get
            Return MyBase.UseDefaultCredentials
        End Get
        Set
            MyBase.UseDefaultCredentials = value
            Me.useDefaultCredentialsSetExplicitly = true
        End Set
    End Property
    
    '''<remarks/>
    Public Event PUpdateByCmdCompleted As PUpdateByCmdCompletedEventHandler
    
    '''<remarks/>
    Public Event PChkServerIDCompleted As PChkServerIDCompletedEventHandler
    
    '''<remarks/>
    Public Event PSetServerIPCompleted As PSetServerIPCompletedEventHandler
    
    '''<remarks/>
    Public Event PClearIPCompleted As PClearIPCompletedEventHandler
    
    '''<remarks/>
    Public Event PChkClientIDCompleted As PChkClientIDCompletedEventHandler
    
    '''<remarks/>
    Public Event PPutQuestionCompleted As PPutQuestionCompletedEventHandler
    
    '''<remarks/>
    Public Event PSelectFromDBCompleted As PSelectFromDBCompletedEventHandler
    
    '''<remarks/>
    Public Event PUpdateByDS1Completed As PUpdateByDS1CompletedEventHandler
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://startup.alnenex.example/PUpdateByCmd", RequestNamespace:="http://startup.alnenex.example", ResponseNamespace:="http://startup.alnenex.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function PUpdateByCmd(ByVal sCmdText As String) As Boolean
        Dim results() As Object = Me.Invoke("PUpdateByCmd", New Object() {sCmdText})
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Function BeginPUpdateByCmd(ByVal sCmdText As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("PUpdateByCmd", New Object() {sCmdText}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndPUpdateByCmd(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Overloads Sub PUpdateByCmdAsync(ByVal sCmdText As String)
        Me.PUpdateByCmdAsync(sCmdText, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub PUpdateByCmdAsync(ByVal sCmdText As String, ByVal userState As Object)
        If (Me.PUpdateByCmdOperationCompleted Is Nothing) Then
            Me.PUpdateByCmdOperationCompleted = AddressOf Me.OnPUpdateByCmdOperationCompleted
        End If
        Me.InvokeAsync("PUpdateByCmd", New Object() {sCmdText}, Me.PUpdateByCmdOperationCompleted, userState)
    End Sub
    
    Private Sub OnPUpdateByCmdOperationCompleted(ByVal arg As Object)
        If (Not (Me.PUpdateByCmdCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent PUpdateByCmdCompleted(Me, New PUpdateByCmdCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://startup.alnenex.example/PChkServerID", RequestNamespace:="http://startup.alnenex.example", ResponseNamespace:="http://startup.alnenex.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function PChkServerID(ByVal iUnitID As Integer, ByVal iMachinID As Integer) As System.Data.DataSet
        Dim results() As Object = Me.Invoke("PChkServerID", New Object() {iUnitID, iMachinID})
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    '''<remarks/>
    Public Function BeginPChkServerID(ByVal iUnitID As Integer, ByVal iMachinID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("PChkServerID", New Object() {iUnitID, iMachinID}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndPChkServerID(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    '''<remarks/>
    Public Overloads Sub PChkServerIDAsync(ByVal iUnitID As Integer, ByVal iMachinID As Integer)
        Me.PChkServerIDAsync(iUnitID, iMachinID, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub PChkServerIDAsync(ByVal iUnitID As Integer, ByVal iMachinID As Integer, ByVal userState As Object)
        If (Me.PChkServerIDOperationCompleted Is Nothing) Then
            Me.PChkServerIDOperationCompleted = AddressOf Me.OnPChkServerIDOperationCompleted
        End If
        Me.InvokeAsync("PChkServerID", New Object() {iUnitID, iMachinID}, Me.PChkServerIDOperationCompleted, userState)
    End Sub
    
    Private Sub OnPChkServerIDOperationCompleted(ByVal arg As Object)
        If (Not (Me.PChkServerIDCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent PChkServerIDCompleted(Me, New PChkServerIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://startup.alnenex.example/PSetServerIP", RequestNamespace:="http://startup.alnenex.example", ResponseNamespace:="http://startup.alnenex.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function PSetServerIP(ByVal iUnitID As Integer) As Boolean
        Dim results() As Object = Me.Invoke("PSetServerIP", New Object() {iUnitID})
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Function BeginPSetServerIP(ByVal iUnitID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("PSetServerIP", New Object() {iUnitID}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndPSetServerIP(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Overloads Sub PSetServerIPAsync(ByVal iUnitID As Integer)
        Me.PSetServerIPAsync(iUnitID, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub PSetServerIPAsync(ByVal iUnitID As Integer, ByVal userState As Object)
        If (Me.PSetServerIPOperationCompleted Is Nothing) Then
            Me.PSetServerIPOperationCompleted = AddressOf Me.OnPSetServerIPOperationCompleted
        End If
        Me.InvokeAsync("PSetServerIP", New Object() {iUnitID}, Me.PSetServerIPOperationCompleted, userState)
    End Sub
    
    Private Sub OnPSetServerIPOperationCompleted(ByVal arg As Object)
        If (Not (Me.PSetServerIPCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent PSetServerIPCompleted(Me, New PSetServerIPCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://startup.alnenex.example/PClearIP", RequestNamespace:="http://startup.alnenex.example", ResponseNamespace:="http://startup.alnenex.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function PClearIP(ByVal iUnitID As Integer) As Boolean
        Dim results() As Object = Me.Invoke("PClearIP", New Object() {iUnitID})
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Function BeginPClearIP(ByVal iUnitID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("PClearIP", New Object() {iUnitID}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndPClearIP(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Overloads Sub PClearIPAsync(ByVal iUnitID As Integer)
        Me.PClearIPAsync(iUnitID, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub PClearIPAsync(ByVal iUnitID As Integer, ByVal userState As Object)
        If (Me.PClearIPOperationCompleted Is Nothing) Then
            Me.PClearIPOperationCompleted = AddressOf Me.OnPClearIPOperationCompleted
        End If
        Me.InvokeAsync("PClearIP", New Object() {iUnitID}, Me.PClearIPOperationCompleted, userState)
    End Sub
    
    Private Sub OnPClearIPOperationCompleted(ByVal arg As Object)
        If (Not (Me.PClearIPCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent PClearIPCompleted(Me, New PClearIPCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://startup.alnenex.example/PChkClientID", RequestNamespace:="http://startup.alnenex.example", ResponseNamespace:="http://startup.alnenex.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function PChkClientID(ByVal iUnitID As Integer) As System.Data.DataSet
        Dim results() As Object = Me.Invoke("PChkClientID", New Object() {iUnitID})
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    '''<remarks/>
    Public Function BeginPChkClientID(ByVal iUnitID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("PChkClientID", New Object() {iUnitID}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndPChkClientID(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    '''<remarks/>
    Public Overloads Sub PChkClientIDAsync(ByVal iUnitID As Integer)
        Me.PChkClientIDAsync(iUnitID, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub PChkClientIDAsync(ByVal iUnitID As Integer, ByVal userState As Object)
        If (Me.PChkClientIDOperationCompleted Is Nothing) Then
            Me.PChkClientIDOperationCompleted = AddressOf Me.OnPChkClientIDOperationCompleted
        End If
        Me.InvokeAsync("PChkClientID", New Object() {iUnitID}, Me.PChkClientIDOperationCompleted, userState)
    End Sub
    
    Private Sub OnPChkClientIDOperationCompleted(ByVal arg As Object)
        If (Not (Me.PChkClientIDCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent PChkClientIDCompleted(Me, New PChkClientIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://startup.alnenex.example/PPutQuestion", RequestNamespace:="http://startup.alnenex.example", ResponseNamespace:="http://startup.alnenex.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function PPutQuestion(ByVal sMsg As String, ByVal iUnitID As Integer, ByVal iMachinID As Integer) As Boolean
        Dim results() As Object = Me.Invoke("PPutQuestion", New Object() {sMsg, iUnitID, iMachinID})
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Function BeginPPutQuestion(ByVal sMsg As String, ByVal iUnitID As Integer, ByVal iMachinID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("PPutQuestion", New Object() {sMsg, iUnitID, iMachinID}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndPPutQuestion(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Overloads Sub PPutQuestionAsync(ByVal sMsg As String, ByVal iUnitID As Integer, ByVal iMachinID As Integer)
        Me.PPutQuestionAsync(sMsg, iUnitID, iMachinID, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub PPutQuestionAsync(ByVal sMsg As String, ByVal iUnitID As Integer, ByVal iMachinID As Integer, ByVal userState As Object)
        If (Me.PPutQuestionOperationCompleted Is Nothing) Then
            Me.PPutQuestionOperationCompleted = AddressOf Me.OnPPutQuestionOperationCompleted
        End If
        Me.InvokeAsync("PPutQuestion", New Object() {sMsg, iUnitID, iMachinID}, Me.PPutQuestionOperationCompleted, userState)
    End Sub
    
    Private Sub OnPPutQuestionOperationCompleted(ByVal arg As Object)
        If (Not (Me.PPutQuestionCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent PPutQuestionCompleted(Me, New PPutQuestionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://startup.alnenex.example/PSelectFromDB", RequestNamespace:="http://startup.alnenex.example", ResponseNamespace:="http://startup.alnenex.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function PSelectFromDB(ByVal sTableName As String, ByVal sFields As String, ByVal sCondition As String, ByVal sOrderField As String) As System.Data.DataSet
        Dim results() As Object = Me.Invoke("PSelectFromDB", New Object() {sTableName, sFields, sCondition, sOrderField})
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    '''<remarks/>
    Public Function BeginPSelectFromDB(ByVal sTableName As String, ByVal sFields As String, ByVal sCondition As String, ByVal sOrderField As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("PSelectFromDB", New Object() {sTableName, sFields, sCondition, sOrderField}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndPSelectFromDB(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    '''<remarks/>
    Public Overloads Sub PSelectFromDBAsync(ByVal sTableName As String, ByVal sFields As String, ByVal sCondition As String, ByVal sOrderField As String)
        Me.PSelectFromDBAsync(sTableName, sFields, sCondition, sOrderField, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub PSelectFromDBAsync(ByVal sTableName As String, ByVal sFields As String, ByVal sCondition As String, ByVal sOrderField As String, ByVal userState As Object)
        If (Me.PSelectFromDBOperationCompleted Is Nothing) Then
            Me.PSelectFromDBOperationCompleted = AddressOf Me.OnPSelectFromDBOperationCompleted
        End If
        Me.InvokeAsync("PSelectFromDB", New Object() {sTableName, sFields, sCondition, sOrderField}, Me.PSelectFromDBOperationCompleted, userState)
    End Sub
    
    Private Sub OnPSelectFromDBOperationCompleted(ByVal arg As Object)
        If (Not (Me.PSelectFromDBCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent PSelectFromDBCompleted(Me, New PSelectFromDBCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://startup.alnenex.example/PUpdateByDS1", RequestNamespace:="http://startup.alnenex.example", ResponseNamespace:="http://startup.alnenex.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function PUpdateByDS1(ByVal oDataSet As System.Data.DataSet, ByVal sDtTable As String) As Boolean
        Dim results() As Object = Me.Invoke("PUpdateByDS1", New Object() {oDataSet, sDtTable})
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Function BeginPUpdateByDS1(ByVal oDataSet As System.Data.DataSet, ByVal sDtTable As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("PUpdateByDS1", New Object() {oDataSet, sDtTable}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndPUpdateByDS1(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Overloads Sub PUpdateByDS1Async(ByVal oDataSet As System.Data.DataSet, ByVal sDtTable As String)
        Me.PUpdateByDS1Async(oDataSet, sDtTable, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub PUpdateByDS1Async(ByVal oDataSet As System.Data.DataSet, ByVal sDtTable As String, ByVal userState As Object)
        If (Me.PUpdateByDS1OperationCompleted Is Nothing) Then
            Me.PUpdateByDS1OperationCompleted = AddressOf Me.OnPUpdateByDS1OperationCompleted
        End If
        Me.InvokeAsync("PUpdateByDS1", New Object() {oDataSet, sDtTable}, Me.PUpdateByDS1OperationCompleted, userState)
    End Sub
    
    Private Sub OnPUpdateByDS1OperationCompleted(ByVal arg As Object)
        If (Not (Me.PUpdateByDS1CompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent PUpdateByDS1Completed(Me, New PUpdateByDS1CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        MyBase.CancelAsync(userState)
    End Sub
    
    Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
        If ((url Is Nothing)  _
                    OrElse (url Is String.Empty)) Then
            Return false
        End If
        Dim wsUri As System.Uri = New System.Uri(url)
        If ((wsUri.Port >= 1024)  _
                    AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
            Return true
        End If
        Return false
    End Function
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class PUpdateByCmdCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub PUpdateByCmdCompletedEventHandler(ByVal sender As Object, ByVal e As PUpdateByCmdCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub PChkServerIDCompletedEventHandler(ByVal sender As Object, ByVal e As PChkServerIDCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class PChkServerIDCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As System.Data.DataSet
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),System.Data.DataSet)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub PSetServerIPCompletedEventHandler(ByVal sender As Object, ByVal e As PSetServerIPCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class PSetServerIPCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub PClearIPCompletedEventHandler(ByVal sender As Object, ByVal e As PClearIPCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class PClearIPCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub PChkClientIDCompletedEventHandler(ByVal sender As Object, ByVal e As PChkClientIDCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class PChkClientIDCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As System.Data.DataSet
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),System.Data.DataSet)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub PPutQuestionCompletedEventHandler(ByVal sender As Object, ByVal e As PPutQuestionCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class PPutQuestionCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub PSelectFromDBCompletedEventHandler(ByVal sender As Object, ByVal e As PSelectFromDBCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class PSelectFromDBCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As System.Data.DataSet
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),System.Data.DataSet)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub PUpdateByDS1CompletedEventHandler(ByVal sender As Object, ByVal e As PUpdateByDS1CompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class PUpdateByDS1CompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class
