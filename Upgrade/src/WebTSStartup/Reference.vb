' Client proxy for a SOAP web service with seven operations: PChkServerID, PSetServerIP, PClearIP,
' PChkClientID, PPutQuestion, PChkUpdate and PUpdateDownLoad. Each operation can be called in
' three ways: a blocking call through Invoke, a Begin/End pair built on IAsyncResult, or an
' event-based XxxAsync call that raises a matching XxxCompleted event. Every path returns an
' object array from the base protocol class, in which index 0 is the return value and, for
' PUpdateDownLoad only, index 1 is the updated chkCode. The Url and UseDefaultCredentials
' properties share a flag that decides whether a change of endpoint may switch default credentials
' off. Each Begin call must be matched by its End call with the same IAsyncResult, and an
' XxxCompleted event only fires if a handler is attached when the call finishes.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WebTSStartup
    
    ''' <summary>
    ''' The binding name and namespace here must match the service description, because every
    ''' operation below serializes its SOAP envelope under that namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="TSStartUpSoap", [Namespace]:="http://tsstartup.example/TSStartUp")>  _
    Public Class TSStartUp
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for PChkServerIDAsync. It stays Nothing until the first async call
        ''' creates it, and later calls reuse the same delegate. The other OperationCompleted fields
        ''' below follow the same pattern for their own operations.
        ''' </summary>
        Private PChkServerIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PSetServerIPOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PClearIPOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PChkClientIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PPutQuestionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PChkUpdateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PUpdateDownLoadOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once UseDefaultCredentials has been set through this class, or when the starting
        ''' Url is not a local port-1024-or-above address. While it is False, the Url setter may
        ''' turn default credentials off again.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Sets the default endpoint, then decides whether default credentials are turned on
        ''' automatically. They are only turned on when the endpoint is on the local machine.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' This assignment goes through the shadowing Url property below. MyBase.Url is still
            ' unset at this point, so the setter's credential rule cannot fire and the value is
            ' stored as given.
            Me.Url = "http://ralrarix.example/TSStarUp/TSStartUp.asmx"
            ' For a localhost endpoint on port 1024 or above, the proxy sends the current user's
            ' credentials. The flag is left False so that a later move to a remote Url can undo
            ' this.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any other endpoint, credentials are left at the base default. The flag is
                ' set True so the Url setter never changes them.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that changing the endpoint through this type also runs the
        ''' credential rule. Code that sets the base class's Url directly skips that rule.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold. For example, if the current Url is localhost on
                ' port 8080, default credentials were never set by the caller, and the new value
                ' names a remote host, then default credentials are switched off before the new
                ' Url is stored.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes to MyBase so that the flag stays False. Going through
                    ' Me.UseDefaultCredentials would mark the setting as explicit.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property so that any assignment made through this type is recorded as
        ''' an explicit choice.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Once this is True, later Url changes never alter UseDefaultCredentials. This
                ' holds even if the value set here was False.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised by OnPChkServerIDOperationCompleted when a PChkServerIDAsync call finishes,
        ''' whether it succeeded, failed or was cancelled. The handler must check e.Error and
        ''' e.Cancelled, or read e.Result and let it throw. The other Completed events below work
        ''' the same way for their own operations.
        ''' </summary>
        Public Event PChkServerIDCompleted As PChkServerIDCompletedEventHandler
        
        Public Event PSetServerIPCompleted As PSetServerIPCompletedEventHandler
        
        Public Event PClearIPCompleted As PClearIPCompletedEventHandler
        
        Public Event PChkClientIDCompleted As PChkClientIDCompletedEventHandler
        
        Public Event PPutQuestionCompleted As PPutQuestionCompletedEventHandler
        
        Public Event PChkUpdateCompleted As PChkUpdateCompletedEventHandler
        
        Public Event PUpdateDownLoadCompleted As PUpdateDownLoadCompletedEventHandler
        
        ''' <summary>
        ''' With Literal use and Wrapped parameter style, the arguments travel as child elements of
        ''' one element named after the operation. The element names come from the parameter names,
        ''' so renaming iUnitID or iMachinID changes the request the server receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tsstartup.example/TSStartUp/PChkServerID", RequestNamespace:="http://tsstartup.example/TSStartUp", ResponseNamespace:="http://tsstartup.example/TSStartUp", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PChkServerID(ByVal iUnitID As Integer, ByVal iMachinID As Integer) As System.Data.DataSet
            ' Invoke finds the SOAP metadata by this method name, so the string must match the
            ' name of this attributed method. The arguments must also be listed in the same order
            ' as the method's parameters.
            Dim results() As Object = Me.Invoke("PChkServerID", New Object() {iUnitID, iMachinID})
            ' If the server returns no dataset, the cast yields Nothing. Callers must check for
            ' Nothing before using the tables.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Starts the call without blocking. The returned IAsyncResult must later be passed to
        ''' EndPChkServerID to get the dataset or the exception raised by the call.
        ''' </summary>
        Public Function BeginPChkServerID(ByVal iUnitID As Integer, ByVal iMachinID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("PChkServerID", New Object() {iUnitID, iMachinID}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Blocks until the call started by BeginPChkServerID completes. Any SOAP or transport
        ''' failure is thrown here, not in the Begin call.
        ''' </summary>
        Public Function EndPChkServerID(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Convenience overload that passes Nothing as userState. The completion event then cannot
        ''' tell this call apart from other calls made with Nothing.
        ''' </summary>
        Public Overloads Sub PChkServerIDAsync(ByVal iUnitID As Integer, ByVal iMachinID As Integer)
            Me.PChkServerIDAsync(iUnitID, iMachinID, Nothing)
        End Sub
        
        Public Overloads Sub PChkServerIDAsync(ByVal iUnitID As Integer, ByVal iMachinID As Integer, ByVal userState As Object)
            ' The delegate is created once per proxy instance and cached, so repeated async calls
            ' do not create a new callback each time.
            If (Me.PChkServerIDOperationCompleted Is Nothing) Then
                Me.PChkServerIDOperationCompleted = AddressOf Me.OnPChkServerIDOperationCompleted
            End If
            ' The base class runs the request and posts the cached callback when it finishes,
            ' passing an InvokeCompletedEventArgs. userState is handed back through the event and
            ' is also the key used by CancelAsync.
            Me.InvokeAsync("PChkServerID", New Object() {iUnitID, iMachinID}, Me.PChkServerIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnPChkServerIDOperationCompleted(ByVal arg As Object)
            ' PChkServerIDCompletedEvent is the hidden backing field of the event. When no handler
            ' is attached, the result is discarded without being read, and any error is silently
            ' dropped.
            If (Not (Me.PChkServerIDCompletedEvent) Is Nothing) Then
                ' The cast holds because this method is only registered as the callback for
                ' InvokeAsync, which always supplies InvokeCompletedEventArgs.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied into the typed args class. On
                ' failure Results may be empty, so Result must not be read without the check that
                ' the args class performs.
                RaiseEvent PChkServerIDCompleted(Me, New PChkServerIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same Literal, Wrapped binding as PChkServerID, with a single iUnitID element in the
        ''' request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tsstartup.example/TSStartUp/PSetServerIP", RequestNamespace:="http://tsstartup.example/TSStartUp", ResponseNamespace:="http://tsstartup.example/TSStartUp", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PSetServerIP(ByVal iUnitID As Integer) As Boolean
            Dim results() As Object = Me.Invoke("PSetServerIP", New Object() {iUnitID})
            ' A missing result converts to False under Option Strict Off. False from the server
            ' and an empty reply therefore look the same to the caller.
            Return CType(results(0),Boolean)
        End Function
        
        Public Function BeginPSetServerIP(ByVal iUnitID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Must be matched by EndPSetServerIP with the same IAsyncResult.
            Return Me.BeginInvoke("PSetServerIP", New Object() {iUnitID}, callback, asyncState)
        End Function
        
        Public Function EndPSetServerIP(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub PSetServerIPAsync(ByVal iUnitID As Integer)
            Me.PSetServerIPAsync(iUnitID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Follows the same lazy-callback pattern as PChkServerIDAsync. The result arrives through
        ''' PSetServerIPCompleted.
        ''' </summary>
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
        
        ''' <summary>
        ''' Same binding as PSetServerIP. Only the SOAP action and the operation name differ.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tsstartup.example/TSStartUp/PClearIP", RequestNamespace:="http://tsstartup.example/TSStartUp", ResponseNamespace:="http://tsstartup.example/TSStartUp", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PClearIP(ByVal iUnitID As Integer) As Boolean
            Dim results() As Object = Me.Invoke("PClearIP", New Object() {iUnitID})
            ' As in PSetServerIP, a missing result comes back as False.
            Return CType(results(0),Boolean)
        End Function
        
        Public Function BeginPClearIP(ByVal iUnitID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("PClearIP", New Object() {iUnitID}, callback, asyncState)
        End Function
        
        Public Function EndPClearIP(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub PClearIPAsync(ByVal iUnitID As Integer)
            Me.PClearIPAsync(iUnitID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Completion is reported through PClearIPCompleted. A handler attached after the call
        ''' finishes never sees that call.
        ''' </summary>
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
        
        ''' <summary>
        ''' Takes only iUnitID, unlike PChkServerID, which also sends iMachinID.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tsstartup.example/TSStartUp/PChkClientID", RequestNamespace:="http://tsstartup.example/TSStartUp", ResponseNamespace:="http://tsstartup.example/TSStartUp", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PChkClientID(ByVal iUnitID As Integer) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("PChkClientID", New Object() {iUnitID})
            ' Nothing when the server returns no dataset.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Function BeginPChkClientID(ByVal iUnitID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("PChkClientID", New Object() {iUnitID}, callback, asyncState)
        End Function
        
        Public Function EndPChkClientID(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub PChkClientIDAsync(ByVal iUnitID As Integer)
            Me.PChkClientIDAsync(iUnitID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches OnPChkClientIDOperationCompleted on first use, then posts through InvokeAsync.
        ''' </summary>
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
        
        ''' <summary>
        ''' Three wrapped elements are sent in the order sMsg, iUnitID, iMachinID. That order must
        ''' match the object array passed to Invoke, BeginInvoke and InvokeAsync.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tsstartup.example/TSStartUp/PPutQuestion", RequestNamespace:="http://tsstartup.example/TSStartUp", ResponseNamespace:="http://tsstartup.example/TSStartUp", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PPutQuestion(ByVal sMsg As String, ByVal iUnitID As Integer, ByVal iMachinID As Integer) As Boolean
            ' A Nothing sMsg is still placed in the array. How it is serialized is left to the
            ' base class's XML serializer.
            Dim results() As Object = Me.Invoke("PPutQuestion", New Object() {sMsg, iUnitID, iMachinID})
            Return CType(results(0),Boolean)
        End Function
        
        Public Function BeginPPutQuestion(ByVal sMsg As String, ByVal iUnitID As Integer, ByVal iMachinID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("PPutQuestion", New Object() {sMsg, iUnitID, iMachinID}, callback, asyncState)
        End Function
        
        Public Function EndPPutQuestion(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub PPutQuestionAsync(ByVal sMsg As String, ByVal iUnitID As Integer, ByVal iMachinID As Integer)
            Me.PPutQuestionAsync(sMsg, iUnitID, iMachinID, Nothing)
        End Sub
        
        ''' <summary>
        ''' The same three values are passed, with userState last. That object comes back unchanged
        ''' on the PPutQuestionCompleted args.
        ''' </summary>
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
        
        ''' <summary>
        ''' Sends iVer and Lang. The Boolean reply is read from index 0, exactly as for the other
        ''' Boolean operations.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tsstartup.example/TSStartUp/PChkUpdate", RequestNamespace:="http://tsstartup.example/TSStartUp", ResponseNamespace:="http://tsstartup.example/TSStartUp", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PChkUpdate(ByVal iVer As Integer, ByVal Lang As String) As Boolean
            Dim results() As Object = Me.Invoke("PChkUpdate", New Object() {iVer, Lang})
            Return CType(results(0),Boolean)
        End Function
        
        Public Function BeginPChkUpdate(ByVal iVer As Integer, ByVal Lang As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("PChkUpdate", New Object() {iVer, Lang}, callback, asyncState)
        End Function
        
        Public Function EndPChkUpdate(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub PChkUpdateAsync(ByVal iVer As Integer, ByVal Lang As String)
            Me.PChkUpdateAsync(iVer, Lang, Nothing)
        End Sub
        
        ''' <summary>
        ''' Result is delivered through PChkUpdateCompleted, where reading e.Result rethrows any
        ''' error that the call raised.
        ''' </summary>
        Public Overloads Sub PChkUpdateAsync(ByVal iVer As Integer, ByVal Lang As String, ByVal userState As Object)
            If (Me.PChkUpdateOperationCompleted Is Nothing) Then
                Me.PChkUpdateOperationCompleted = AddressOf Me.OnPChkUpdateOperationCompleted
            End If
            Me.InvokeAsync("PChkUpdate", New Object() {iVer, Lang}, Me.PChkUpdateOperationCompleted, userState)
        End Sub
        
        Private Sub OnPChkUpdateOperationCompleted(ByVal arg As Object)
            If (Not (Me.PChkUpdateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PChkUpdateCompleted(Me, New PChkUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The only operation with a ByRef parameter. The byte array return value is serialized as
        ''' base64Binary, so the server's base64 text is decoded into raw bytes before the caller
        ''' sees it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tsstartup.example/TSStartUp/PUpdateDownLoad", RequestNamespace:="http://tsstartup.example/TSStartUp", ResponseNamespace:="http://tsstartup.example/TSStartUp", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PUpdateDownLoad(ByVal sVer As String, ByVal Lang As String, ByVal sFileName As String, ByRef chkCode As Long) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' chkCode is sent with its current value, and the reply carries it back as a second
            ' result. For example, if the caller passes 0 and the server replies with 12345,
            ' results(1) is 12345 and results(0) holds the file bytes.
            Dim results() As Object = Me.Invoke("PUpdateDownLoad", New Object() {sVer, Lang, sFileName, chkCode})
            ' The ByRef argument is written before the return value is read. If the reply lacks
            ' index 1, the exception is thrown here and chkCode keeps its old value.
            chkCode = CType(results(1),Long)
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' chkCode is passed ByVal here because the updated value can only be known once the call
        ''' has finished. Read it from the ByRef parameter of EndPUpdateDownLoad.
        ''' </summary>
        Public Function BeginPUpdateDownLoad(ByVal sVer As String, ByVal Lang As String, ByVal sFileName As String, ByVal chkCode As Long, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("PUpdateDownLoad", New Object() {sVer, Lang, sFileName, chkCode}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the bytes and writes the server's chkCode into the caller's variable. Both
        ''' values come from the same results array.
        ''' </summary>
        Public Function EndPUpdateDownLoad(ByVal asyncResult As System.IAsyncResult, ByRef chkCode As Long) As Byte()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            chkCode = CType(results(1),Long)
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' chkCode is ByVal in the event-based form as well. The updated value is exposed as
        ''' e.chkCode on PUpdateDownLoadCompletedEventArgs.
        ''' </summary>
        Public Overloads Sub PUpdateDownLoadAsync(ByVal sVer As String, ByVal Lang As String, ByVal sFileName As String, ByVal chkCode As Long)
            Me.PUpdateDownLoadAsync(sVer, Lang, sFileName, chkCode, Nothing)
        End Sub
        
        ''' <summary>
        ''' Uses the same cached-callback pattern as the other operations. Result and chkCode both
        ''' travel in the args' results array.
        ''' </summary>
        Public Overloads Sub PUpdateDownLoadAsync(ByVal sVer As String, ByVal Lang As String, ByVal sFileName As String, ByVal chkCode As Long, ByVal userState As Object)
            If (Me.PUpdateDownLoadOperationCompleted Is Nothing) Then
                Me.PUpdateDownLoadOperationCompleted = AddressOf Me.OnPUpdateDownLoadOperationCompleted
            End If
            Me.InvokeAsync("PUpdateDownLoad", New Object() {sVer, Lang, sFileName, chkCode}, Me.PUpdateDownLoadOperationCompleted, userState)
        End Sub
        
        Private Sub OnPUpdateDownLoadOperationCompleted(ByVal arg As Object)
            If (Not (Me.PUpdateDownLoadCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PUpdateDownLoadCompleted(Me, New PUpdateDownLoadCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending XxxAsync call started with this same userState object. The matching
        ''' Completed event then reports Cancelled, and reading its Result throws.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Treats an address as local only when the host is localhost, compared without regard to
        ''' case, and the port is 1024 or higher. A localhost address on port 8080 returns True. A
        ''' localhost address on the default HTTP port, 80, returns False, and so does any other
        ''' host.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A Nothing argument returns False before any parsing. The second test compares
            ' references, not string contents.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed string makes the Uri constructor throw. Because the
            ' constructor calls this method, that exception would escape from the constructor or
            ' from the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Typed result for PChkServerIDCompleted. It holds the raw results array, and the base class
    ''' carries Error, Cancelled and UserState.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PChkServerIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The raw array from InvokeCompletedEventArgs. Index 0 is the dataset when the call
        ''' succeeded.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly creates these args. In practice that is the
        ''' proxy's completion handler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' If Cancelled is set, this throws InvalidOperationException. If Error is set, it
                ' throws TargetInvocationException with the original error inside. So Result is
                ' only reached for a successful call.
                Me.RaiseExceptionIfNecessary
                ' The cast yields Nothing when the server returned no dataset.
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Typed result for PSetServerIPCompleted. It exposes index 0 of the reply as a Boolean.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PSetServerIPCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                ' Rethrows a failure or cancellation first, so a failed call cannot be read as
                ' False.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Typed result for PClearIPCompleted. It follows the same layout as
    ''' PSetServerIPCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PClearIPCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                ' The error or cancellation check must stay before the cast, because Results may
                ' hold nothing usable after a failure.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Typed result for PChkClientIDCompleted. Result is a DataSet, or Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PChkClientIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' The guard throws on error or cancellation before the array is read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Typed result for PPutQuestionCompleted, with a Boolean taken from index 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PPutQuestionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                ' A cancelled call throws here rather than returning False.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
End Namespace

Namespace WebTSStartup
    
    ''' <summary>
    ''' Typed result for PUpdateDownLoadCompleted. It is the only args class with two values: the
    ''' bytes at index 0 and chkCode at index 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PUpdateDownLoadCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Keeps the whole array so that both properties can read from it.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The decoded file bytes, after the error and cancellation check.
        ''' </summary>
        Public ReadOnly Property Result() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Byte())
            End Get
        End Property
        
        ''' <summary>
        ''' The chkCode value the server sent back, taken from index 1. Both properties throw the
        ''' same exception for a failed call.
        ''' </summary>
        Public ReadOnly Property chkCode() As Long
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),Long)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PChkUpdateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The raw array for PChkUpdate. Index 0 holds the Boolean reply.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws for a failed or cancelled call before the Boolean is read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")>  _
    Public Delegate Sub PChkServerIDCompletedEventHandler(ByVal sender As Object, ByVal e As PChkServerIDCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")>  _
    Public Delegate Sub PSetServerIPCompletedEventHandler(ByVal sender As Object, ByVal e As PSetServerIPCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")>  _
    Public Delegate Sub PClearIPCompletedEventHandler(ByVal sender As Object, ByVal e As PClearIPCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")>  _
    Public Delegate Sub PChkClientIDCompletedEventHandler(ByVal sender As Object, ByVal e As PChkClientIDCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")>  _
    Public Delegate Sub PPutQuestionCompletedEventHandler(ByVal sender As Object, ByVal e As PPutQuestionCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")>  _
    Public Delegate Sub PChkUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As PChkUpdateCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")>  _
    Public Delegate Sub PUpdateDownLoadCompletedEventHandler(ByVal sender As Object, ByVal e As PUpdateDownLoadCompletedEventArgs)
    
End Namespace
