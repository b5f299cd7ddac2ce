' Wraps the SmsServer_wsdl SOAP RPC endpoint so the rest of the program can call each of its
' operations either as a blocking call or through the event-based asynchronous pattern. Each
' operation has a blocking function that passes its arguments to Invoke and casts the first
' returned element to the declared type. Each also has two Async overloads that start the same
' call with InvokeAsync and a completion callback cached in a private delegate field. When an
' asynchronous call ends, that callback wraps the outcome in the operation's own
' CompletedEventArgs subclass and raises the matching public event, whose Result property rethrows
' any failure before returning the value. The endpoint address comes from application settings. A
' flag decides whether default credentials follow the URL when it moves from a localhost server on
' a high port to another host.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' Proxy for one WSDL binding; the binding attribute gives the name and namespace shared by every
''' operation below. Building requests, XML serialization, HTTP transport and the asynchronous
''' machinery all come from SoapHttpClientProtocol. DebuggerStepThrough makes the debugger step over
''' these members instead of into them.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="SmsServer_wsdlBinding", [Namespace]:="urn:SmsServer_wsdl")>  _
Public Class SmsServer_wsdl
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Completion callback for UserLoginInAsync. It is created on the first asynchronous call and
    ''' reused for every later one, so each operation keeps a single delegate; every other
    ''' OperationCompleted field below follows the same lazy pattern.
    ''' </summary>
    Private UserLoginInOperationCompleted As System.Threading.SendOrPostCallback
    
    Private UserLoginOutOperationCompleted As System.Threading.SendOrPostCallback
    
    Private UserLoginCheckOperationCompleted As System.Threading.SendOrPostCallback
    
    Private UserMsgNumOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' Kept apart from the UserMsgNum field because the _v2 operation completes with a different
    ''' EventArgs type and raises a different event.
    ''' </summary>
    Private UserMsgNum_v2OperationCompleted As System.Threading.SendOrPostCallback
    
    Private UserSendMessageOperationCompleted As System.Threading.SendOrPostCallback
    
    Private UserSendMessageMulOperationCompleted As System.Threading.SendOrPostCallback
    
    Private UserSendMessageMul_v2OperationCompleted As System.Threading.SendOrPostCallback
    
    Private UserBookMessageOperationCompleted As System.Threading.SendOrPostCallback
    
    Private UserBookMessage_v2OperationCompleted As System.Threading.SendOrPostCallback
    
    Private UserMsgStateOperationCompleted As System.Threading.SendOrPostCallback
    
    Private chunnelMaxLenOperationCompleted As System.Threading.SendOrPostCallback
    
    Private checkUpdateOperationCompleted As System.Threading.SendOrPostCallback
    
    Private busyTestOperationCompleted As System.Threading.SendOrPostCallback
    
    Private UserUpMessageOperationCompleted As System.Threading.SendOrPostCallback
    
    Private MsgRevFeedOperationCompleted As System.Threading.SendOrPostCallback
    
    Private SendMsgOperationCompleted As System.Threading.SendOrPostCallback
    
    Private SendMessageOperationCompleted As System.Threading.SendOrPostCallback
    
    Private InternalChunnelTestOperationCompleted As System.Threading.SendOrPostCallback
    
    Private SaveBagOperationCompleted As System.Threading.SendOrPostCallback
    
    Private QueryNumOperationCompleted As System.Threading.SendOrPostCallback
    
    Private getErrMsgOperationCompleted As System.Threading.SendOrPostCallback
    
    Private getFilterKeywordOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' Records whether the UseDefaultCredentials setting was chosen deliberately. While it is
    ''' False, the Url setter may switch default credentials off by itself when the endpoint leaves
    ''' a local address. It becomes True when a caller assigns UseDefaultCredentials, or when the
    ''' constructor finds a non-local URL.
    ''' </summary>
    Private useDefaultCredentialsSetExplicitly As Boolean
    
    ''' <summary>
    ''' Sets the endpoint first and then decides whether credentials are attached automatically;
    ''' callers may override both afterwards through the shadowed properties below.
    ''' </summary>
    Public Sub New()
        MyBase.New
        ' The assignment goes through the shadowed Url setter of this class, not straight to the
        ' base property, so the credential check already runs here.
        Me.Url = Global.CyreVia.CyreVia.My.MySettings.Default.CyreVia_WebReference_SmsServer_wsdl
        ' Local means the host is named localhost, in any letter case, and the port is 1024 or
        ' above; for example, localhost on port 8080 counts and gets default credentials
        ' automatically.
        If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
            ' Assigned through the shadowed property, which also sets the explicit flag to True as
            ' a side effect.
            Me.UseDefaultCredentials = true
            ' Must come after the line above. It clears the flag the property setter just raised,
            ' so these credentials count as automatic and a later move to a remote URL can
            ' withdraw them.
            Me.useDefaultCredentialsSetExplicitly = false
        Else
            ' A non-local URL at construction leaves credentials at the base default and marks the
            ' setting as settled, so later Url changes never alter it.
            Me.useDefaultCredentialsSetExplicitly = true
        End If
    End Sub
    
    ''' <summary>
    ''' Shadows the base Url so that each change of endpoint first passes through the credential
    ''' check. Shadows is not an override: code that holds this proxy through a
    ''' SoapHttpClientProtocol reference reaches the base property and skips the check.
    ''' </summary>
    Public Shadows Property Url() As String
        Get
            Return MyBase.Url
        End Get
        Set
            ' All three conditions must hold: the old URL was local, the credentials were applied
            ' automatically, and the new URL is not local. Example: built with localhost on port
            ' 8080, then Url is set to a remote host on port 80, so default credentials are turned
            ' off. Had the caller assigned UseDefaultCredentials, it would stay as set.
            If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                        AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                        AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                ' Writes the base property directly so the explicit flag stays False; going
                ' through Me.UseDefaultCredentials would mark the choice as deliberate. A later
                ' return to a local URL does not switch the credentials back on.
                MyBase.UseDefaultCredentials = false
            End If
            ' Stored only after the check, because the check needs the previous address still held
            ' in MyBase.Url.
            MyBase.Url = value
        End Set
    End Property
    
    ''' <summary>
    ''' Shadows the base property only to record that a choice was made. As with Url, an assignment
    ''' through a base-typed reference skips the recording.
    ''' </summary>
    Public Shadows Property UseDefaultCredentials() As Boolean
        Get
            Return MyBase.UseDefaultCredentials
        End Get
        Set
            MyBase.UseDefaultCredentials = value
            ' Any assignment, even one that repeats the current value, stops the Url setter from
            ' changing this setting later.
            Me.useDefaultCredentialsSetExplicitly = true
        End Set
    End Property
    
    ''' <summary>
    ''' Raised from OnUserLoginInOperationCompleted after a UserLoginInAsync call ends, with the
    ''' synchronization context InvokeAsync captured at the start, so a UI handler can touch
    ''' controls. Read e.Error and e.Cancelled before e.Result.
    ''' </summary>
    Public Event UserLoginInCompleted As UserLoginInCompletedEventHandler
    
    ''' <summary>
    ''' Raised when a UserLoginOutAsync call ends; e.Result is the Integer return.
    ''' </summary>
    Public Event UserLoginOutCompleted As UserLoginOutCompletedEventHandler
    
    ''' <summary>
    ''' Raised when a UserLoginCheckAsync call ends; e.Result is the Integer return.
    ''' </summary>
    Public Event UserLoginCheckCompleted As UserLoginCheckCompletedEventHandler
    
    ''' <summary>
    ''' Raised when a UserMsgNumAsync call ends; e.Result is the Integer return.
    ''' </summary>
    Public Event UserMsgNumCompleted As UserMsgNumCompletedEventHandler
    
    ''' <summary>
    ''' Raised when a UserMsgNum_v2Async call ends; e.Result is a String, not an Integer as in
    ''' UserMsgNumCompleted.
    ''' </summary>
    Public Event UserMsgNum_v2Completed As UserMsgNum_v2CompletedEventHandler
    
    ''' <summary>
    ''' Raised when a UserSendMessageAsync call ends; e.Result is an S_SendMessageResponse.
    ''' </summary>
    Public Event UserSendMessageCompleted As UserSendMessageCompletedEventHandler
    
    ''' <summary>
    ''' Raised when a UserSendMessageMulAsync call ends; same result type as
    ''' UserSendMessageCompleted.
    ''' </summary>
    Public Event UserSendMessageMulCompleted As UserSendMessageMulCompletedEventHandler
    
    ''' <summary>
    ''' Raised when a UserSendMessageMul_v2Async call ends; e.Result is an S_SendMessageResponse.
    ''' </summary>
    Public Event UserSendMessageMul_v2Completed As UserSendMessageMul_v2CompletedEventHandler
    
    ''' <summary>
    ''' Raised when a UserBookMessageAsync call ends; e.Result is an S_SendMessageResponse.
    ''' </summary>
    Public Event UserBookMessageCompleted As UserBookMessageCompletedEventHandler
    
    ''' <summary>
    ''' Raised when a UserBookMessage_v2Async call ends; e.Result is an S_SendMessageResponse.
    ''' </summary>
    Public Event UserBookMessage_v2Completed As UserBookMessage_v2CompletedEventHandler
    
    ''' <summary>
    ''' Raised when a UserMsgStateAsync call ends; e.Result is an S_QueryMessageStateResponse, the
    ''' only event with that type.
    ''' </summary>
    Public Event UserMsgStateCompleted As UserMsgStateCompletedEventHandler
    
    ''' <summary>
    ''' Raised when a chunnelMaxLenAsync call ends; e.Result is an Integer.
    ''' </summary>
    Public Event chunnelMaxLenCompleted As chunnelMaxLenCompletedEventHandler
    
    ''' <summary>
    ''' Raised when a checkUpdateAsync call ends; e.Result is a checkUpdateResponse.
    ''' </summary>
    Public Event checkUpdateCompleted As checkUpdateCompletedEventHandler
    
    ''' <summary>
    ''' Raised when a busyTestAsync call ends; e.Result is an Integer.
    ''' </summary>
    Public Event busyTestCompleted As busyTestCompletedEventHandler
    
    ''' <summary>
    ''' Raised when a UserUpMessageAsync call ends; e.Result is a QueryUpMessageResponse.
    ''' </summary>
    Public Event UserUpMessageCompleted As UserUpMessageCompletedEventHandler
    
    ''' <summary>
    ''' Raised when a MsgRevFeedAsync call ends; e.Result is an Integer.
    ''' </summary>
    Public Event MsgRevFeedCompleted As MsgRevFeedCompletedEventHandler
    
    ''' <summary>
    ''' Raised when a SendMsgAsync call ends; e.Result is an S_SendMessageResponse.
    ''' </summary>
    Public Event SendMsgCompleted As SendMsgCompletedEventHandler
    
    ''' <summary>
    ''' Raised when a SendMessageAsync call ends; kept separate from SendMsgCompleted even though
    ''' the result type is the same.
    ''' </summary>
    Public Event SendMessageCompleted As SendMessageCompletedEventHandler
    
    ''' <summary>
    ''' Raised when an InternalChunnelTestAsync call ends; e.Result is an S_SendMessageResponse.
    ''' </summary>
    Public Event InternalChunnelTestCompleted As InternalChunnelTestCompletedEventHandler
    
    ''' <summary>
    ''' Raised when a SaveBagAsync call ends; e.Result is an S_SendMessageResponse.
    ''' </summary>
    Public Event SaveBagCompleted As SaveBagCompletedEventHandler
    
    ''' <summary>
    ''' Raised when a QueryNumAsync call ends; e.Result is an Integer.
    ''' </summary>
    Public Event QueryNumCompleted As QueryNumCompletedEventHandler
    
    ''' <summary>
    ''' Raised when a getErrMsgAsync call ends; e.Result is a String.
    ''' </summary>
    Public Event getErrMsgCompleted As getErrMsgCompletedEventHandler
    
    ''' <summary>
    ''' Raised when a getFilterKeywordAsync call ends; e.Result is a String.
    ''' </summary>
    Public Event getFilterKeywordCompleted As getFilterKeywordCompletedEventHandler
    
    ''' <summary>
    ''' Blocking UserLoginIn call. The attribute fixes the SOAPAction and the request and response
    ''' namespaces. With RPC encoding the parameter names Username, Password, orgId and NetIp become
    ''' the element names in the request, so renaming a parameter changes what the server receives.
    ''' The Integer is read from the response element named return.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:SmsServer_wsdl#UserLoginIn", RequestNamespace:="urn:SmsServer_wsdl", ResponseNamespace:="urn:SmsServer_wsdl")>  _
    Public Function UserLoginIn(ByVal Username As String, ByVal Password As String, ByVal orgId As Integer, ByVal NetIp As String) As <System.Xml.Serialization.SoapElementAttribute("return")> Integer
        ' The string must equal this method's own name, because Invoke looks up the method by that
        ' name to read its SOAP attributes. The array must list the arguments in parameter order.
        ' A SOAP fault or transport failure is thrown from here, and nothing is returned.
        Dim results() As Object = Me.Invoke("UserLoginIn", New Object() {Username, Password, orgId, NetIp})
        ' results(0) is the decoded return element. The array holds nothing else because no
        ' parameter is ByRef.
        Return CType(results(0),Integer)
    End Function
    
    ''' <summary>
    ''' Convenience overload that passes Nothing as userState, so handlers cannot tell which of
    ''' several concurrent UserLoginIn calls has completed.
    ''' </summary>
    Public Overloads Sub UserLoginInAsync(ByVal Username As String, ByVal Password As String, ByVal orgId As Integer, ByVal NetIp As String)
        Me.UserLoginInAsync(Username, Password, orgId, NetIp, Nothing)
    End Sub
    
    ''' <summary>
    ''' Starts UserLoginIn without blocking. userState comes back unchanged in e.UserState and is
    ''' the token CancelAsync uses to pick this call.
    ''' </summary>
    Public Overloads Sub UserLoginInAsync(ByVal Username As String, ByVal Password As String, ByVal orgId As Integer, ByVal NetIp As String, ByVal userState As Object)
        ' The delegate is built only once; later calls reuse the cached instance instead of
        ' allocating a new one each time.
        If (Me.UserLoginInOperationCompleted Is Nothing) Then
            Me.UserLoginInOperationCompleted = AddressOf Me.OnUserLoginInOperationCompleted
        End If
        ' Returns at once. The callback runs when the response arrives, when the call fails or
        ' when it is cancelled, and it receives an InvokeCompletedEventArgs.
        Me.InvokeAsync("UserLoginIn", New Object() {Username, Password, orgId, NetIp}, Me.UserLoginInOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Callback given to InvokeAsync; it turns the library's untyped completion data into the typed
    ''' UserLoginInCompletedEventArgs.
    ''' </summary>
    Private Sub OnUserLoginInOperationCompleted(ByVal arg As Object)
        ' UserLoginInCompletedEvent is the hidden backing delegate Visual Basic creates for the
        ' event. When no handler is attached, the outcome, including any error, is discarded.
        If (Not (Me.UserLoginInCompletedEvent) Is Nothing) Then
            ' The parameter is typed Object because SendOrPostCallback takes Object; the cast
            ' recovers the library's completion arguments.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Results, Error, Cancelled and UserState pass through unchanged; Results can be read
            ' later only through e.Result.
            RaiseEvent UserLoginInCompleted(Me, New UserLoginInCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Blocking UserLoginOut call with UserId and NetIp; the Integer return element is handed back
    ''' without any interpretation in this class.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:SmsServer_wsdl#UserLoginOut", RequestNamespace:="urn:SmsServer_wsdl", ResponseNamespace:="urn:SmsServer_wsdl")>  _
    Public Function UserLoginOut(ByVal UserId As Integer, ByVal NetIp As String) As <System.Xml.Serialization.SoapElementAttribute("return")> Integer
        ' The array order, UserId then NetIp, must match the parameter list.
        Dim results() As Object = Me.Invoke("UserLoginOut", New Object() {UserId, NetIp})
        Return CType(results(0),Integer)
    End Function
    
    Public Overloads Sub UserLoginOutAsync(ByVal UserId As Integer, ByVal NetIp As String)
        Me.UserLoginOutAsync(UserId, NetIp, Nothing)
    End Sub
    
    ''' <summary>
    ''' Asynchronous form; completion is routed through OnUserLoginOutOperationCompleted to the
    ''' UserLoginOutCompleted event.
    ''' </summary>
    Public Overloads Sub UserLoginOutAsync(ByVal UserId As Integer, ByVal NetIp As String, ByVal userState As Object)
        If (Me.UserLoginOutOperationCompleted Is Nothing) Then
            Me.UserLoginOutOperationCompleted = AddressOf Me.OnUserLoginOutOperationCompleted
        End If
        Me.InvokeAsync("UserLoginOut", New Object() {UserId, NetIp}, Me.UserLoginOutOperationCompleted, userState)
    End Sub
    
    Private Sub OnUserLoginOutOperationCompleted(ByVal arg As Object)
        ' Raises the event only when a handler is attached; otherwise the result and any error are
        ' dropped.
        If (Not (Me.UserLoginOutCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserLoginOutCompleted(Me, New UserLoginOutCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Same shape as UserLoginOut, with UserId and NetIp in and an Integer out, but a distinct
    ''' SOAPAction and method element, which is how the server tells the two apart.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:SmsServer_wsdl#UserLoginCheck", RequestNamespace:="urn:SmsServer_wsdl", ResponseNamespace:="urn:SmsServer_wsdl")>  _
    Public Function UserLoginCheck(ByVal UserId As Integer, ByVal NetIp As String) As <System.Xml.Serialization.SoapElementAttribute("return")> Integer
        Dim results() As Object = Me.Invoke("UserLoginCheck", New Object() {UserId, NetIp})
        Return CType(results(0),Integer)
    End Function
    
    Public Overloads Sub UserLoginCheckAsync(ByVal UserId As Integer, ByVal NetIp As String)
        Me.UserLoginCheckAsync(UserId, NetIp, Nothing)
    End Sub
    
    ''' <summary>
    ''' Asynchronous form with a caller token; completion goes to
    ''' OnUserLoginCheckOperationCompleted.
    ''' </summary>
    Public Overloads Sub UserLoginCheckAsync(ByVal UserId As Integer, ByVal NetIp As String, ByVal userState As Object)
        If (Me.UserLoginCheckOperationCompleted Is Nothing) Then
            Me.UserLoginCheckOperationCompleted = AddressOf Me.OnUserLoginCheckOperationCompleted
        End If
        Me.InvokeAsync("UserLoginCheck", New Object() {UserId, NetIp}, Me.UserLoginCheckOperationCompleted, userState)
    End Sub
    
    Private Sub OnUserLoginCheckOperationCompleted(ByVal arg As Object)
        ' No handler means the UserLoginCheck outcome is discarded.
        If (Not (Me.UserLoginCheckCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserLoginCheckCompleted(Me, New UserLoginCheckCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Sends UserId and the String Action and returns the Integer return element as decoded.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:SmsServer_wsdl#UserMsgNum", RequestNamespace:="urn:SmsServer_wsdl", ResponseNamespace:="urn:SmsServer_wsdl")>  _
    Public Function UserMsgNum(ByVal UserId As Integer, ByVal Action As String) As <System.Xml.Serialization.SoapElementAttribute("return")> Integer
        Dim results() As Object = Me.Invoke("UserMsgNum", New Object() {UserId, Action})
        Return CType(results(0),Integer)
    End Function
    
    Public Overloads Sub UserMsgNumAsync(ByVal UserId As Integer, ByVal Action As String)
        Me.UserMsgNumAsync(UserId, Action, Nothing)
    End Sub
    
    ''' <summary>
    ''' Asynchronous form; the cached delegate is created on the first call only.
    ''' </summary>
    Public Overloads Sub UserMsgNumAsync(ByVal UserId As Integer, ByVal Action As String, ByVal userState As Object)
        If (Me.UserMsgNumOperationCompleted Is Nothing) Then
            Me.UserMsgNumOperationCompleted = AddressOf Me.OnUserMsgNumOperationCompleted
        End If
        Me.InvokeAsync("UserMsgNum", New Object() {UserId, Action}, Me.UserMsgNumOperationCompleted, userState)
    End Sub
    
    Private Sub OnUserMsgNumOperationCompleted(ByVal arg As Object)
        ' Checks for subscribers before building the EventArgs, so nothing is allocated when no
        ' one listens.
        If (Not (Me.UserMsgNumCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserMsgNumCompleted(Me, New UserMsgNumCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Unlike UserMsgNum, this sends only UserId and casts its return element to String.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:SmsServer_wsdl#UserMsgNum_v2", RequestNamespace:="urn:SmsServer_wsdl", ResponseNamespace:="urn:SmsServer_wsdl")>  _
    Public Function UserMsgNum_v2(ByVal UserId As Integer) As <System.Xml.Serialization.SoapElementAttribute("return")> String
        Dim results() As Object = Me.Invoke("UserMsgNum_v2", New Object() {UserId})
        ' CType leaves Nothing unchanged, so a nil return element arrives as Nothing rather than
        ' an empty string.
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub UserMsgNum_v2Async(ByVal UserId As Integer)
        Me.UserMsgNum_v2Async(UserId, Nothing)
    End Sub
    
    ''' <summary>
    ''' Asynchronous form of UserMsgNum_v2; its result comes back as a String in the completed
    ''' event.
    ''' </summary>
    Public Overloads Sub UserMsgNum_v2Async(ByVal UserId As Integer, ByVal userState As Object)
        If (Me.UserMsgNum_v2OperationCompleted Is Nothing) Then
            Me.UserMsgNum_v2OperationCompleted = AddressOf Me.OnUserMsgNum_v2OperationCompleted
        End If
        Me.InvokeAsync("UserMsgNum_v2", New Object() {UserId}, Me.UserMsgNum_v2OperationCompleted, userState)
    End Sub
    
    Private Sub OnUserMsgNum_v2OperationCompleted(ByVal arg As Object)
        ' Raises UserMsgNum_v2Completed only when a handler is attached.
        If (Not (Me.UserMsgNum_v2CompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserMsgNum_v2Completed(Me, New UserMsgNum_v2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Sends UserId, NetIp, Msg, Destnumbers and sendTime in that order. The reply is mapped to
    ''' S_SendMessageResponse through the SOAP type attribute on that class, in namespace
    ''' urn:SmsServer_wsdl.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:SmsServer_wsdl#UserSendMessage", RequestNamespace:="urn:SmsServer_wsdl", ResponseNamespace:="urn:SmsServer_wsdl")>  _
    Public Function UserSendMessage(ByVal UserId As Integer, ByVal NetIp As String, ByVal Msg As String, ByVal Destnumbers As String, ByVal sendTime As Integer) As <System.Xml.Serialization.SoapElementAttribute("return")> S_SendMessageResponse
        ' Five arguments; the array positions must stay in step with the parameter list.
        Dim results() As Object = Me.Invoke("UserSendMessage", New Object() {UserId, NetIp, Msg, Destnumbers, sendTime})
        Return CType(results(0),S_SendMessageResponse)
    End Function
    
    Public Overloads Sub UserSendMessageAsync(ByVal UserId As Integer, ByVal NetIp As String, ByVal Msg As String, ByVal Destnumbers As String, ByVal sendTime As Integer)
        Me.UserSendMessageAsync(UserId, NetIp, Msg, Destnumbers, sendTime, Nothing)
    End Sub
    
    ''' <summary>
    ''' Asynchronous form; the five arguments are packed in the same order as in the blocking call.
    ''' </summary>
    Public Overloads Sub UserSendMessageAsync(ByVal UserId As Integer, ByVal NetIp As String, ByVal Msg As String, ByVal Destnumbers As String, ByVal sendTime As Integer, ByVal userState As Object)
        If (Me.UserSendMessageOperationCompleted Is Nothing) Then
            Me.UserSendMessageOperationCompleted = AddressOf Me.OnUserSendMessageOperationCompleted
        End If
        Me.InvokeAsync("UserSendMessage", New Object() {UserId, NetIp, Msg, Destnumbers, sendTime}, Me.UserSendMessageOperationCompleted, userState)
    End Sub
    
    Private Sub OnUserSendMessageOperationCompleted(ByVal arg As Object)
        ' Outcome discarded when UserSendMessageCompleted has no handler.
        If (Not (Me.UserSendMessageCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserSendMessageCompleted(Me, New UserSendMessageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Extends the UserSendMessage arguments with uniqueName and isXLT, appended after sendTime;
    ''' same response type.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:SmsServer_wsdl#UserSendMessageMul", RequestNamespace:="urn:SmsServer_wsdl", ResponseNamespace:="urn:SmsServer_wsdl")>  _
    Public Function UserSendMessageMul(ByVal UserId As Integer, ByVal NetIp As String, ByVal Msg As String, ByVal Destnumbers As String, ByVal sendTime As Integer, ByVal uniqueName As String, ByVal isXLT As Integer) As <System.Xml.Serialization.SoapElementAttribute("return")> S_SendMessageResponse
        ' Seven arguments, with uniqueName sixth and isXLT seventh.
        Dim results() As Object = Me.Invoke("UserSendMessageMul", New Object() {UserId, NetIp, Msg, Destnumbers, sendTime, uniqueName, isXLT})
        Return CType(results(0),S_SendMessageResponse)
    End Function
    
    Public Overloads Sub UserSendMessageMulAsync(ByVal UserId As Integer, ByVal NetIp As String, ByVal Msg As String, ByVal Destnumbers As String, ByVal sendTime As Integer, ByVal uniqueName As String, ByVal isXLT As Integer)
        Me.UserSendMessageMulAsync(UserId, NetIp, Msg, Destnumbers, sendTime, uniqueName, isXLT, Nothing)
    End Sub
    
    ''' <summary>
    ''' Asynchronous form; completion reaches UserSendMessageMulCompleted.
    ''' </summary>
    Public Overloads Sub UserSendMessageMulAsync(ByVal UserId As Integer, ByVal NetIp As String, ByVal Msg As String, ByVal Destnumbers As String, ByVal sendTime As Integer, ByVal uniqueName As String, ByVal isXLT As Integer, ByVal userState As Object)
        If (Me.UserSendMessageMulOperationCompleted Is Nothing) Then
            Me.UserSendMessageMulOperationCompleted = AddressOf Me.OnUserSendMessageMulOperationCompleted
        End If
        Me.InvokeAsync("UserSendMessageMul", New Object() {UserId, NetIp, Msg, Destnumbers, sendTime, uniqueName, isXLT}, Me.UserSendMessageMulOperationCompleted, userState)
    End Sub
    
    Private Sub OnUserSendMessageMulOperationCompleted(ByVal arg As Object)
        ' No handler means the result is discarded.
        If (Not (Me.UserSendMessageMulCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserSendMessageMulCompleted(Me, New UserSendMessageMulCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Same as UserSendMessageMul with the Integer PhoneNums added as the eighth and last argument.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:SmsServer_wsdl#UserSendMessageMul_v2", RequestNamespace:="urn:SmsServer_wsdl", ResponseNamespace:="urn:SmsServer_wsdl")>  _
    Public Function UserSendMessageMul_v2(ByVal UserId As Integer, ByVal NetIp As String, ByVal Msg As String, ByVal Destnumbers As String, ByVal sendTime As Integer, ByVal uniqueName As String, ByVal isXLT As Integer, ByVal PhoneNums As Integer) As <System.Xml.Serialization.SoapElementAttribute("return")> S_SendMessageResponse
        ' Eight arguments; PhoneNums must stay last in the array.
        Dim results() As Object = Me.Invoke("UserSendMessageMul_v2", New Object() {UserId, NetIp, Msg, Destnumbers, sendTime, uniqueName, isXLT, PhoneNums})
        Return CType(results(0),S_SendMessageResponse)
    End Function
    
    Public Overloads Sub UserSendMessageMul_v2Async(ByVal UserId As Integer, ByVal NetIp As String, ByVal Msg As String, ByVal Destnumbers As String, ByVal sendTime As Integer, ByVal uniqueName As String, ByVal isXLT As Integer, ByVal PhoneNums As Integer)
        Me.UserSendMessageMul_v2Async(UserId, NetIp, Msg, Destnumbers, sendTime, uniqueName, isXLT, PhoneNums, Nothing)
    End Sub
    
    ''' <summary>
    ''' Asynchronous form with a caller token; completion goes to
    ''' OnUserSendMessageMul_v2OperationCompleted.
    ''' </summary>
    Public Overloads Sub UserSendMessageMul_v2Async(ByVal UserId As Integer, ByVal NetIp As String, ByVal Msg As String, ByVal Destnumbers As String, ByVal sendTime As Integer, ByVal uniqueName As String, ByVal isXLT As Integer, ByVal PhoneNums As Integer, ByVal userState As Object)
        If (Me.UserSendMessageMul_v2OperationCompleted Is Nothing) Then
            Me.UserSendMessageMul_v2OperationCompleted = AddressOf Me.OnUserSendMessageMul_v2OperationCompleted
        End If
        Me.InvokeAsync("UserSendMessageMul_v2", New Object() {UserId, NetIp, Msg, Destnumbers, sendTime, uniqueName, isXLT, PhoneNums}, Me.UserSendMessageMul_v2OperationCompleted, userState)
    End Sub
    
    Private Sub OnUserSendMessageMul_v2OperationCompleted(ByVal arg As Object)
        ' Raises UserSendMessageMul_v2Completed only when a handler is attached.
        If (Not (Me.UserSendMessageMul_v2CompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserSendMessageMul_v2Completed(Me, New UserSendMessageMul_v2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Like UserSendMessageMul, but with the String bookTime inserted between sendTime and
    ''' uniqueName. RPC parts are matched by position and name, so that insertion point must stay as
    ''' it is.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:SmsServer_wsdl#UserBookMessage", RequestNamespace:="urn:SmsServer_wsdl", ResponseNamespace:="urn:SmsServer_wsdl")>  _
    Public Function UserBookMessage(ByVal UserId As Integer, ByVal NetIp As String, ByVal Msg As String, ByVal Destnumbers As String, ByVal sendTime As Integer, ByVal bookTime As String, ByVal uniqueName As String, ByVal isXLT As Integer) As <System.Xml.Serialization.SoapElementAttribute("return")> S_SendMessageResponse
        ' Eight arguments: bookTime sits sixth, which moves uniqueName and isXLT to seventh and
        ' eighth.
        Dim results() As Object = Me.Invoke("UserBookMessage", New Object() {UserId, NetIp, Msg, Destnumbers, sendTime, bookTime, uniqueName, isXLT})
        Return CType(results(0),S_SendMessageResponse)
    End Function
    
    Public Overloads Sub UserBookMessageAsync(ByVal UserId As Integer, ByVal NetIp As String, ByVal Msg As String, ByVal Destnumbers As String, ByVal sendTime As Integer, ByVal bookTime As String, ByVal uniqueName As String, ByVal isXLT As Integer)
        Me.UserBookMessageAsync(UserId, NetIp, Msg, Destnumbers, sendTime, bookTime, uniqueName, isXLT, Nothing)
    End Sub
    
    ''' <summary>
    ''' Asynchronous form; the array mirrors the blocking call exactly.
    ''' </summary>
    Public Overloads Sub UserBookMessageAsync(ByVal UserId As Integer, ByVal NetIp As String, ByVal Msg As String, ByVal Destnumbers As String, ByVal sendTime As Integer, ByVal bookTime As String, ByVal uniqueName As String, ByVal isXLT As Integer, ByVal userState As Object)
        If (Me.UserBookMessageOperationCompleted Is Nothing) Then
            Me.UserBookMessageOperationCompleted = AddressOf Me.OnUserBookMessageOperationCompleted
        End If
        Me.InvokeAsync("UserBookMessage", New Object() {UserId, NetIp, Msg, Destnumbers, sendTime, bookTime, uniqueName, isXLT}, Me.UserBookMessageOperationCompleted, userState)
    End Sub
    
    Private Sub OnUserBookMessageOperationCompleted(ByVal arg As Object)
        ' No handler means the UserBookMessage outcome is discarded.
        If (Not (Me.UserBookMessageCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserBookMessageCompleted(Me, New UserBookMessageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' UserBookMessage plus PhoneNums as a ninth, final Integer argument.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:SmsServer_wsdl#UserBookMessage_v2", RequestNamespace:="urn:SmsServer_wsdl", ResponseNamespace:="urn:SmsServer_wsdl")>  _
    Public Function UserBookMessage_v2(ByVal UserId As Integer, ByVal NetIp As String, ByVal Msg As String, ByVal Destnumbers As String, ByVal sendTime As Integer, ByVal bookTime As String, ByVal uniqueName As String, ByVal isXLT As Integer, ByVal PhoneNums As Integer) As <System.Xml.Serialization.SoapElementAttribute("return")> S_SendMessageResponse
        ' Nine arguments, the longest list among the User operations in this class.
        Dim results() As Object = Me.Invoke("UserBookMessage_v2", New Object() {UserId, NetIp, Msg, Destnumbers, sendTime, bookTime, uniqueName, isXLT, PhoneNums})
        Return CType(results(0),S_SendMessageResponse)
    End Function
    
    Public Overloads Sub UserBookMessage_v2Async(ByVal UserId As Integer, ByVal NetIp As String, ByVal Msg As String, ByVal Destnumbers As String, ByVal sendTime As Integer, ByVal bookTime As String, ByVal uniqueName As String, ByVal isXLT As Integer, ByVal PhoneNums As Integer)
        Me.UserBookMessage_v2Async(UserId, NetIp, Msg, Destnumbers, sendTime, bookTime, uniqueName, isXLT, PhoneNums, Nothing)
    End Sub
    
    ''' <summary>
    ''' Asynchronous form; completion reaches UserBookMessage_v2Completed.
    ''' </summary>
    Public Overloads Sub UserBookMessage_v2Async(ByVal UserId As Integer, ByVal NetIp As String, ByVal Msg As String, ByVal Destnumbers As String, ByVal sendTime As Integer, ByVal bookTime As String, ByVal uniqueName As String, ByVal isXLT As Integer, ByVal PhoneNums As Integer, ByVal userState As Object)
        If (Me.UserBookMessage_v2OperationCompleted Is Nothing) Then
            Me.UserBookMessage_v2OperationCompleted = AddressOf Me.OnUserBookMessage_v2OperationCompleted
        End If
        Me.InvokeAsync("UserBookMessage_v2", New Object() {UserId, NetIp, Msg, Destnumbers, sendTime, bookTime, uniqueName, isXLT, PhoneNums}, Me.UserBookMessage_v2OperationCompleted, userState)
    End Sub
    
    Private Sub OnUserBookMessage_v2OperationCompleted(ByVal arg As Object)
        ' Raises the event only when a handler is attached.
        If (Not (Me.UserBookMessage_v2CompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserBookMessage_v2Completed(Me, New UserBookMessage_v2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' The parameter names userId and netIp start in lower case, unlike the other User operations.
    ''' They become element names in the request, so their spelling and case must be kept. Returns
    ''' an S_QueryMessageStateResponse.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:SmsServer_wsdl#UserMsgState", RequestNamespace:="urn:SmsServer_wsdl", ResponseNamespace:="urn:SmsServer_wsdl")>  _
    Public Function UserMsgState(ByVal userId As Integer, ByVal netIp As String, ByVal smsGroupId As Integer) As <System.Xml.Serialization.SoapElementAttribute("return")> S_QueryMessageStateResponse
        ' Three arguments: userId, netIp, then the Integer smsGroupId.
        Dim results() As Object = Me.Invoke("UserMsgState", New Object() {userId, netIp, smsGroupId})
        Return CType(results(0),S_QueryMessageStateResponse)
    End Function
    
    Public Overloads Sub UserMsgStateAsync(ByVal userId As Integer, ByVal netIp As String, ByVal smsGroupId As Integer)
        Me.UserMsgStateAsync(userId, netIp, smsGroupId, Nothing)
    End Sub
    
    ''' <summary>
    ''' Asynchronous form of the state query.
    ''' </summary>
    Public Overloads Sub UserMsgStateAsync(ByVal userId As Integer, ByVal netIp As String, ByVal smsGroupId As Integer, ByVal userState As Object)
        If (Me.UserMsgStateOperationCompleted Is Nothing) Then
            Me.UserMsgStateOperationCompleted = AddressOf Me.OnUserMsgStateOperationCompleted
        End If
        Me.InvokeAsync("UserMsgState", New Object() {userId, netIp, smsGroupId}, Me.UserMsgStateOperationCompleted, userState)
    End Sub
    
    Private Sub OnUserMsgStateOperationCompleted(ByVal arg As Object)
        ' No handler means the state result is discarded.
        If (Not (Me.UserMsgStateCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserMsgStateCompleted(Me, New UserMsgStateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Sends userID, spelled with a capital D, and phoneType; returns the Integer return element.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:SmsServer_wsdl#chunnelMaxLen", RequestNamespace:="urn:SmsServer_wsdl", ResponseNamespace:="urn:SmsServer_wsdl")>  _
    Public Function chunnelMaxLen(ByVal userID As Integer, ByVal phoneType As String) As <System.Xml.Serialization.SoapElementAttribute("return")> Integer
        ' Two arguments in parameter order.
        Dim results() As Object = Me.Invoke("chunnelMaxLen", New Object() {userID, phoneType})
        Return CType(results(0),Integer)
    End Function
    
    Public Overloads Sub chunnelMaxLenAsync(ByVal userID As Integer, ByVal phoneType As String)
        Me.chunnelMaxLenAsync(userID, phoneType, Nothing)
    End Sub
    
    ''' <summary>
    ''' Asynchronous form; completion reaches chunnelMaxLenCompleted.
    ''' </summary>
    Public Overloads Sub chunnelMaxLenAsync(ByVal userID As Integer, ByVal phoneType As String, ByVal userState As Object)
        If (Me.chunnelMaxLenOperationCompleted Is Nothing) Then
            Me.chunnelMaxLenOperationCompleted = AddressOf Me.OnchunnelMaxLenOperationCompleted
        End If
        Me.InvokeAsync("chunnelMaxLen", New Object() {userID, phoneType}, Me.chunnelMaxLenOperationCompleted, userState)
    End Sub
    
    Private Sub OnchunnelMaxLenOperationCompleted(ByVal arg As Object)
        ' Raises the event only when a handler is attached.
        If (Not (Me.chunnelMaxLenCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent chunnelMaxLenCompleted(Me, New chunnelMaxLenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Takes no arguments and returns a checkUpdateResponse.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:SmsServer_wsdl#checkUpdate", RequestNamespace:="urn:SmsServer_wsdl", ResponseNamespace:="urn:SmsServer_wsdl")>  _
    Public Function checkUpdate() As <System.Xml.Serialization.SoapElementAttribute("return")> checkUpdateResponse
        ' New Object(-1) {} has an upper bound of -1 and so holds no elements, which makes the
        ' request carry no parameters; passing Nothing instead of an empty array is not
        ' equivalent.
        Dim results() As Object = Me.Invoke("checkUpdate", New Object(-1) {})
        Return CType(results(0),checkUpdateResponse)
    End Function
    
    Public Overloads Sub checkUpdateAsync()
        Me.checkUpdateAsync(Nothing)
    End Sub
    
    ''' <summary>
    ''' Asynchronous form; only the userState token is supplied.
    ''' </summary>
    Public Overloads Sub checkUpdateAsync(ByVal userState As Object)
        If (Me.checkUpdateOperationCompleted Is Nothing) Then
            Me.checkUpdateOperationCompleted = AddressOf Me.OncheckUpdateOperationCompleted
        End If
        ' The same empty argument array is sent here as in the blocking call.
        Me.InvokeAsync("checkUpdate", New Object(-1) {}, Me.checkUpdateOperationCompleted, userState)
    End Sub
    
    Private Sub OncheckUpdateOperationCompleted(ByVal arg As Object)
        ' No handler means the checkUpdate result is discarded.
        If (Not (Me.checkUpdateCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent checkUpdateCompleted(Me, New checkUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Takes no arguments and returns the Integer return element.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:SmsServer_wsdl#busyTest", RequestNamespace:="urn:SmsServer_wsdl", ResponseNamespace:="urn:SmsServer_wsdl")>  _
    Public Function busyTest() As <System.Xml.Serialization.SoapElementAttribute("return")> Integer
        ' Empty argument array, as with checkUpdate.
        Dim results() As Object = Me.Invoke("busyTest", New Object(-1) {})
        Return CType(results(0),Integer)
    End Function
    
    Public Overloads Sub busyTestAsync()
        Me.busyTestAsync(Nothing)
    End Sub
    
    ''' <summary>
    ''' Asynchronous form; completion reaches busyTestCompleted.
    ''' </summary>
    Public Overloads Sub busyTestAsync(ByVal userState As Object)
        If (Me.busyTestOperationCompleted Is Nothing) Then
            Me.busyTestOperationCompleted = AddressOf Me.OnbusyTestOperationCompleted
        End If
        Me.InvokeAsync("busyTest", New Object(-1) {}, Me.busyTestOperationCompleted, userState)
    End Sub
    
    Private Sub OnbusyTestOperationCompleted(ByVal arg As Object)
        ' Raises the event only when a handler is attached.
        If (Not (Me.busyTestCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent busyTestCompleted(Me, New busyTestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Unlike the earlier User operations that take an Integer UserId, this one sends orgid,
    ''' username and passwd as Strings, then the Integers all and fromId. Returns a
    ''' QueryUpMessageResponse.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:SmsServer_wsdl#UserUpMessage", RequestNamespace:="urn:SmsServer_wsdl", ResponseNamespace:="urn:SmsServer_wsdl")>  _
    Public Function UserUpMessage(ByVal orgid As String, ByVal username As String, ByVal passwd As String, ByVal all As Integer, ByVal fromId As Integer) As <System.Xml.Serialization.SoapElementAttribute("return")> QueryUpMessageResponse
        ' Five arguments; orgid is sent as a String here, while SendMessage and SaveBag take it as
        ' an Integer.
        Dim results() As Object = Me.Invoke("UserUpMessage", New Object() {orgid, username, passwd, all, fromId})
        Return CType(results(0),QueryUpMessageResponse)
    End Function
    
    Public Overloads Sub UserUpMessageAsync(ByVal orgid As String, ByVal username As String, ByVal passwd As String, ByVal all As Integer, ByVal fromId As Integer)
        Me.UserUpMessageAsync(orgid, username, passwd, all, fromId, Nothing)
    End Sub
    
    ''' <summary>
    ''' Asynchronous form of UserUpMessage.
    ''' </summary>
    Public Overloads Sub UserUpMessageAsync(ByVal orgid As String, ByVal username As String, ByVal passwd As String, ByVal all As Integer, ByVal fromId As Integer, ByVal userState As Object)
        If (Me.UserUpMessageOperationCompleted Is Nothing) Then
            Me.UserUpMessageOperationCompleted = AddressOf Me.OnUserUpMessageOperationCompleted
        End If
        Me.InvokeAsync("UserUpMessage", New Object() {orgid, username, passwd, all, fromId}, Me.UserUpMessageOperationCompleted, userState)
    End Sub
    
    Private Sub OnUserUpMessageOperationCompleted(ByVal arg As Object)
        ' No handler means the result is discarded.
        If (Not (Me.UserUpMessageCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserUpMessageCompleted(Me, New UserUpMessageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Sends username, passwd and msgIds, all Strings, and returns the Integer return element.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:SmsServer_wsdl#MsgRevFeed", RequestNamespace:="urn:SmsServer_wsdl", ResponseNamespace:="urn:SmsServer_wsdl")>  _
    Public Function MsgRevFeed(ByVal username As String, ByVal passwd As String, ByVal msgIds As String) As <System.Xml.Serialization.SoapElementAttribute("return")> Integer
        ' Three String arguments in parameter order.
        Dim results() As Object = Me.Invoke("MsgRevFeed", New Object() {username, passwd, msgIds})
        Return CType(results(0),Integer)
    End Function
    
    Public Overloads Sub MsgRevFeedAsync(ByVal username As String, ByVal passwd As String, ByVal msgIds As String)
        Me.MsgRevFeedAsync(username, passwd, msgIds, Nothing)
    End Sub
    
    ''' <summary>
    ''' Asynchronous form; completion reaches MsgRevFeedCompleted.
    ''' </summary>
    Public Overloads Sub MsgRevFeedAsync(ByVal username As String, ByVal passwd As String, ByVal msgIds As String, ByVal userState As Object)
        If (Me.MsgRevFeedOperationCompleted Is Nothing) Then
            Me.MsgRevFeedOperationCompleted = AddressOf Me.OnMsgRevFeedOperationCompleted
        End If
        Me.InvokeAsync("MsgRevFeed", New Object() {username, passwd, msgIds}, Me.MsgRevFeedOperationCompleted, userState)
    End Sub
    
    Private Sub OnMsgRevFeedOperationCompleted(ByVal arg As Object)
        ' Raises the event only when a handler is attached.
        If (Not (Me.MsgRevFeedCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent MsgRevFeedCompleted(Me, New MsgRevFeedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Sends username and passwd with every call instead of UserId and NetIp, then msg,
    ''' destnumbers, sendTime, uniqueName, isXLT and connkey. Returns an S_SendMessageResponse.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:SmsServer_wsdl#SendMsg", RequestNamespace:="urn:SmsServer_wsdl", ResponseNamespace:="urn:SmsServer_wsdl")>  _
    Public Function SendMsg(ByVal username As String, ByVal passwd As String, ByVal msg As String, ByVal destnumbers As String, ByVal sendTime As Integer, ByVal uniqueName As String, ByVal isXLT As Integer, ByVal connkey As String) As <System.Xml.Serialization.SoapElementAttribute("return")> S_SendMessageResponse
        ' Eight arguments, with connkey last.
        Dim results() As Object = Me.Invoke("SendMsg", New Object() {username, passwd, msg, destnumbers, sendTime, uniqueName, isXLT, connkey})
        Return CType(results(0),S_SendMessageResponse)
    End Function
    
    Public Overloads Sub SendMsgAsync(ByVal username As String, ByVal passwd As String, ByVal msg As String, ByVal destnumbers As String, ByVal sendTime As Integer, ByVal uniqueName As String, ByVal isXLT As Integer, ByVal connkey As String)
        Me.SendMsgAsync(username, passwd, msg, destnumbers, sendTime, uniqueName, isXLT, connkey, Nothing)
    End Sub
    
    ''' <summary>
    ''' Asynchronous form of SendMsg.
    ''' </summary>
    Public Overloads Sub SendMsgAsync(ByVal username As String, ByVal passwd As String, ByVal msg As String, ByVal destnumbers As String, ByVal sendTime As Integer, ByVal uniqueName As String, ByVal isXLT As Integer, ByVal connkey As String, ByVal userState As Object)
        If (Me.SendMsgOperationCompleted Is Nothing) Then
            Me.SendMsgOperationCompleted = AddressOf Me.OnSendMsgOperationCompleted
        End If
        Me.InvokeAsync("SendMsg", New Object() {username, passwd, msg, destnumbers, sendTime, uniqueName, isXLT, connkey}, Me.SendMsgOperationCompleted, userState)
    End Sub
    
    Private Sub OnSendMsgOperationCompleted(ByVal arg As Object)
        ' No handler means the SendMsg result is discarded.
        If (Not (Me.SendMsgCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent SendMsgCompleted(Me, New SendMsgCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' SendMsg's argument list with an Integer orgid placed in front, nine arguments in all.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:SmsServer_wsdl#SendMessage", RequestNamespace:="urn:SmsServer_wsdl", ResponseNamespace:="urn:SmsServer_wsdl")>  _
    Public Function SendMessage(ByVal orgid As Integer, ByVal username As String, ByVal passwd As String, ByVal msg As String, ByVal destnumbers As String, ByVal sendTime As Integer, ByVal uniqueName As String, ByVal isXLT As Integer, ByVal connkey As String) As <System.Xml.Serialization.SoapElementAttribute("return")> S_SendMessageResponse
        ' orgid first, connkey ninth.
        Dim results() As Object = Me.Invoke("SendMessage", New Object() {orgid, username, passwd, msg, destnumbers, sendTime, uniqueName, isXLT, connkey})
        Return CType(results(0),S_SendMessageResponse)
    End Function
    
    Public Overloads Sub SendMessageAsync(ByVal orgid As Integer, ByVal username As String, ByVal passwd As String, ByVal msg As String, ByVal destnumbers As String, ByVal sendTime As Integer, ByVal uniqueName As String, ByVal isXLT As Integer, ByVal connkey As String)
        Me.SendMessageAsync(orgid, username, passwd, msg, destnumbers, sendTime, uniqueName, isXLT, connkey, Nothing)
    End Sub
    
    ''' <summary>
    ''' Asynchronous form; completion reaches SendMessageCompleted.
    ''' </summary>
    Public Overloads Sub SendMessageAsync(ByVal orgid As Integer, ByVal username As String, ByVal passwd As String, ByVal msg As String, ByVal destnumbers As String, ByVal sendTime As Integer, ByVal uniqueName As String, ByVal isXLT As Integer, ByVal connkey As String, ByVal userState As Object)
        If (Me.SendMessageOperationCompleted Is Nothing) Then
            Me.SendMessageOperationCompleted = AddressOf Me.OnSendMessageOperationCompleted
        End If
        Me.InvokeAsync("SendMessage", New Object() {orgid, username, passwd, msg, destnumbers, sendTime, uniqueName, isXLT, connkey}, Me.SendMessageOperationCompleted, userState)
    End Sub
    
    Private Sub OnSendMessageOperationCompleted(ByVal arg As Object)
        ' Raises the event only when a handler is attached.
        If (Not (Me.SendMessageCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent SendMessageCompleted(Me, New SendMessageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Sends Orgid, Usr, Pwd, Msg, Destnumbers, uniqueName and the Integer testTime; the
    ''' capitalised names are the element names the request uses.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:SmsServer_wsdl#InternalChunnelTest", RequestNamespace:="urn:SmsServer_wsdl", ResponseNamespace:="urn:SmsServer_wsdl")>  _
    Public Function InternalChunnelTest(ByVal Orgid As Integer, ByVal Usr As String, ByVal Pwd As String, ByVal Msg As String, ByVal Destnumbers As String, ByVal uniqueName As String, ByVal testTime As Integer) As <System.Xml.Serialization.SoapElementAttribute("return")> S_SendMessageResponse
        ' Seven arguments in parameter order.
        Dim results() As Object = Me.Invoke("InternalChunnelTest", New Object() {Orgid, Usr, Pwd, Msg, Destnumbers, uniqueName, testTime})
        Return CType(results(0),S_SendMessageResponse)
    End Function
    
    Public Overloads Sub InternalChunnelTestAsync(ByVal Orgid As Integer, ByVal Usr As String, ByVal Pwd As String, ByVal Msg As String, ByVal Destnumbers As String, ByVal uniqueName As String, ByVal testTime As Integer)
        Me.InternalChunnelTestAsync(Orgid, Usr, Pwd, Msg, Destnumbers, uniqueName, testTime, Nothing)
    End Sub
    
    ''' <summary>
    ''' Asynchronous form of InternalChunnelTest.
    ''' </summary>
    Public Overloads Sub InternalChunnelTestAsync(ByVal Orgid As Integer, ByVal Usr As String, ByVal Pwd As String, ByVal Msg As String, ByVal Destnumbers As String, ByVal uniqueName As String, ByVal testTime As Integer, ByVal userState As Object)
        If (Me.InternalChunnelTestOperationCompleted Is Nothing) Then
            Me.InternalChunnelTestOperationCompleted = AddressOf Me.OnInternalChunnelTestOperationCompleted
        End If
        Me.InvokeAsync("InternalChunnelTest", New Object() {Orgid, Usr, Pwd, Msg, Destnumbers, uniqueName, testTime}, Me.InternalChunnelTestOperationCompleted, userState)
    End Sub
    
    Private Sub OnInternalChunnelTestOperationCompleted(ByVal arg As Object)
        ' No handler means the result is discarded.
        If (Not (Me.InternalChunnelTestCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent InternalChunnelTestCompleted(Me, New InternalChunnelTestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Sends orgid, username, passwd, msg, phones, sendtime, totalnum and connkey. The elements are
    ''' named phones and sendtime, spelled differently from destnumbers and sendTime in SendMessage,
    ''' and must stay that way.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:SmsServer_wsdl#SaveBag", RequestNamespace:="urn:SmsServer_wsdl", ResponseNamespace:="urn:SmsServer_wsdl")>  _
    Public Function SaveBag(ByVal orgid As Integer, ByVal username As String, ByVal passwd As String, ByVal msg As String, ByVal phones As String, ByVal sendtime As Integer, ByVal totalnum As Integer, ByVal connkey As String) As <System.Xml.Serialization.SoapElementAttribute("return")> S_SendMessageResponse
        ' Eight arguments, with totalnum seventh and connkey last.
        Dim results() As Object = Me.Invoke("SaveBag", New Object() {orgid, username, passwd, msg, phones, sendtime, totalnum, connkey})
        Return CType(results(0),S_SendMessageResponse)
    End Function
    
    Public Overloads Sub SaveBagAsync(ByVal orgid As Integer, ByVal username As String, ByVal passwd As String, ByVal msg As String, ByVal phones As String, ByVal sendtime As Integer, ByVal totalnum As Integer, ByVal connkey As String)
        Me.SaveBagAsync(orgid, username, passwd, msg, phones, sendtime, totalnum, connkey, Nothing)
    End Sub
    
    ''' <summary>
    ''' Asynchronous form; completion reaches SaveBagCompleted.
    ''' </summary>
    Public Overloads Sub SaveBagAsync(ByVal orgid As Integer, ByVal username As String, ByVal passwd As String, ByVal msg As String, ByVal phones As String, ByVal sendtime As Integer, ByVal totalnum As Integer, ByVal connkey As String, ByVal userState As Object)
        If (Me.SaveBagOperationCompleted Is Nothing) Then
            Me.SaveBagOperationCompleted = AddressOf Me.OnSaveBagOperationCompleted
        End If
        Me.InvokeAsync("SaveBag", New Object() {orgid, username, passwd, msg, phones, sendtime, totalnum, connkey}, Me.SaveBagOperationCompleted, userState)
    End Sub
    
    Private Sub OnSaveBagOperationCompleted(ByVal arg As Object)
        ' Raises the event only when a handler is attached.
        If (Not (Me.SaveBagCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent SaveBagCompleted(Me, New SaveBagCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Sends orgid, username, passwd and action; returns the Integer return element.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:SmsServer_wsdl#QueryNum", RequestNamespace:="urn:SmsServer_wsdl", ResponseNamespace:="urn:SmsServer_wsdl")>  _
    Public Function QueryNum(ByVal orgid As Integer, ByVal username As String, ByVal passwd As String, ByVal action As String) As <System.Xml.Serialization.SoapElementAttribute("return")> Integer
        ' Four arguments in parameter order.
        Dim results() As Object = Me.Invoke("QueryNum", New Object() {orgid, username, passwd, action})
        Return CType(results(0),Integer)
    End Function
    
    Public Overloads Sub QueryNumAsync(ByVal orgid As Integer, ByVal username As String, ByVal passwd As String, ByVal action As String)
        Me.QueryNumAsync(orgid, username, passwd, action, Nothing)
    End Sub
    
    ''' <summary>
    ''' Asynchronous form of QueryNum.
    ''' </summary>
    Public Overloads Sub QueryNumAsync(ByVal orgid As Integer, ByVal username As String, ByVal passwd As String, ByVal action As String, ByVal userState As Object)
        If (Me.QueryNumOperationCompleted Is Nothing) Then
            Me.QueryNumOperationCompleted = AddressOf Me.OnQueryNumOperationCompleted
        End If
        Me.InvokeAsync("QueryNum", New Object() {orgid, username, passwd, action}, Me.QueryNumOperationCompleted, userState)
    End Sub
    
    Private Sub OnQueryNumOperationCompleted(ByVal arg As Object)
        ' No handler means the QueryNum result is discarded.
        If (Not (Me.QueryNumCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent QueryNumCompleted(Me, New QueryNumCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Sends the Integer errType and returns the String return element.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:SmsServer_wsdl#getErrMsg", RequestNamespace:="urn:SmsServer_wsdl", ResponseNamespace:="urn:SmsServer_wsdl")>  _
    Public Function getErrMsg(ByVal errType As Integer) As <System.Xml.Serialization.SoapElementAttribute("return")> String
        Dim results() As Object = Me.Invoke("getErrMsg", New Object() {errType})
        ' A nil return element comes back as Nothing.
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub getErrMsgAsync(ByVal errType As Integer)
        Me.getErrMsgAsync(errType, Nothing)
    End Sub
    
    ''' <summary>
    ''' Asynchronous form; completion reaches getErrMsgCompleted.
    ''' </summary>
    Public Overloads Sub getErrMsgAsync(ByVal errType As Integer, ByVal userState As Object)
        If (Me.getErrMsgOperationCompleted Is Nothing) Then
            Me.getErrMsgOperationCompleted = AddressOf Me.OngetErrMsgOperationCompleted
        End If
        Me.InvokeAsync("getErrMsg", New Object() {errType}, Me.getErrMsgOperationCompleted, userState)
    End Sub
    
    Private Sub OngetErrMsgOperationCompleted(ByVal arg As Object)
        ' Raises the event only when a handler is attached.
        If (Not (Me.getErrMsgCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent getErrMsgCompleted(Me, New getErrMsgCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Takes no arguments and returns a String.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:SmsServer_wsdl#getFilterKeyword", RequestNamespace:="urn:SmsServer_wsdl", ResponseNamespace:="urn:SmsServer_wsdl")>  _
    Public Function getFilterKeyword() As <System.Xml.Serialization.SoapElementAttribute("return")> String
        ' Empty argument array; the request has no parameters.
        Dim results() As Object = Me.Invoke("getFilterKeyword", New Object(-1) {})
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub getFilterKeywordAsync()
        Me.getFilterKeywordAsync(Nothing)
    End Sub
    
    ''' <summary>
    ''' Asynchronous form of getFilterKeyword.
    ''' </summary>
    Public Overloads Sub getFilterKeywordAsync(ByVal userState As Object)
        If (Me.getFilterKeywordOperationCompleted Is Nothing) Then
            Me.getFilterKeywordOperationCompleted = AddressOf Me.OngetFilterKeywordOperationCompleted
        End If
        Me.InvokeAsync("getFilterKeyword", New Object(-1) {}, Me.getFilterKeywordOperationCompleted, userState)
    End Sub
    
    Private Sub OngetFilterKeywordOperationCompleted(ByVal arg As Object)
        ' No handler means the String result is discarded.
        If (Not (Me.getFilterKeywordCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent getFilterKeywordCompleted(Me, New getFilterKeywordCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Forwards to the base class to cancel the pending asynchronous call that was started with
    ''' this userState. If the completion event is raised for that call, e.Cancelled is True and
    ''' reading e.Result throws.
    ''' </summary>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        MyBase.CancelAsync(userState)
    End Sub
    
    ''' <summary>
    ''' Decides whether a URL points at a server on this machine. It is used by the constructor and
    ''' the Url setter to attach or withdraw default credentials.
    ''' </summary>
    Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
        ' An unset URL counts as not local, so the first assignment in the constructor skips the
        ' credential logic.
        If ((url Is Nothing)  _
                    OrElse (url Is String.Empty)) Then
            Return false
        End If
        ' A relative or malformed address makes the Uri constructor throw, and the exception
        ' reaches whoever built the proxy or set Url.
        Dim wsUri As System.Uri = New System.Uri(url)
        If ((wsUri.Port >= 1024)  _
                    AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
            Return true
        End If
        Return false
    End Function
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub UserLoginInCompletedEventHandler(ByVal sender As Object, ByVal e As UserLoginInCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserLoginInCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Raw results array from InvokeCompletedEventArgs. It stays private so it can be read only
    ''' through Result, after the error check.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Friend, so only code in this assembly, here the proxy's completion callback, can create
    ''' these. The base class stores exception, cancelled and userState.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Integer
        Get
            ' Throws a TargetInvocationException wrapping Error when the call failed, and an
            ' InvalidOperationException when it was cancelled. Handlers should test e.Error and
            ' e.Cancelled before touching Result.
            Me.RaiseExceptionIfNecessary
            ' results(0) is the decoded Integer return element of UserLoginIn.
            Return CType(Me.results(0),Integer)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub UserLoginOutCompletedEventHandler(ByVal sender As Object, ByVal e As UserLoginOutCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserLoginOutCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Integer
        Get
            ' Same guard as every Result getter here: no value is returned after a failure or
            ' cancellation.
            Me.RaiseExceptionIfNecessary
            ' Integer return element of UserLoginOut.
            Return CType(Me.results(0),Integer)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub UserLoginCheckCompletedEventHandler(ByVal sender As Object, ByVal e As UserLoginCheckCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserLoginCheckCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            ' Integer return element of UserLoginCheck.
            Return CType(Me.results(0),Integer)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub UserMsgNumCompletedEventHandler(ByVal sender As Object, ByVal e As UserMsgNumCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserMsgNumCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            ' Integer return element of UserMsgNum.
            Return CType(Me.results(0),Integer)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub UserMsgNum_v2CompletedEventHandler(ByVal sender As Object, ByVal e As UserMsgNum_v2CompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserMsgNum_v2CompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            ' A failed UserMsgNum_v2 call throws here instead of returning Nothing.
            Me.RaiseExceptionIfNecessary
            ' String return element; a nil element yields Nothing.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub UserSendMessageCompletedEventHandler(ByVal sender As Object, ByVal e As UserSendMessageCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserSendMessageCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As S_SendMessageResponse
        Get
            Me.RaiseExceptionIfNecessary
            ' S_SendMessageResponse deserialized from the UserSendMessage reply.
            Return CType(Me.results(0),S_SendMessageResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub UserSendMessageMulCompletedEventHandler(ByVal sender As Object, ByVal e As UserSendMessageMulCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserSendMessageMulCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As S_SendMessageResponse
        Get
            Me.RaiseExceptionIfNecessary
            ' S_SendMessageResponse from the UserSendMessageMul reply.
            Return CType(Me.results(0),S_SendMessageResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub UserSendMessageMul_v2CompletedEventHandler(ByVal sender As Object, ByVal e As UserSendMessageMul_v2CompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserSendMessageMul_v2CompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As S_SendMessageResponse
        Get
            Me.RaiseExceptionIfNecessary
            ' S_SendMessageResponse from the UserSendMessageMul_v2 reply.
            Return CType(Me.results(0),S_SendMessageResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub UserBookMessageCompletedEventHandler(ByVal sender As Object, ByVal e As UserBookMessageCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserBookMessageCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As S_SendMessageResponse
        Get
            Me.RaiseExceptionIfNecessary
            ' S_SendMessageResponse from the UserBookMessage reply.
            Return CType(Me.results(0),S_SendMessageResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub UserBookMessage_v2CompletedEventHandler(ByVal sender As Object, ByVal e As UserBookMessage_v2CompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserBookMessage_v2CompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As S_SendMessageResponse
        Get
            Me.RaiseExceptionIfNecessary
            ' S_SendMessageResponse from the UserBookMessage_v2 reply.
            Return CType(Me.results(0),S_SendMessageResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub UserMsgStateCompletedEventHandler(ByVal sender As Object, ByVal e As UserMsgStateCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserMsgStateCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As S_QueryMessageStateResponse
        Get
            ' Throws for a failed or cancelled UserMsgState call, the same as the other Result
            ' getters.
            Me.RaiseExceptionIfNecessary
            ' S_QueryMessageStateResponse, the only result of that type in this class.
            Return CType(Me.results(0),S_QueryMessageStateResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub chunnelMaxLenCompletedEventHandler(ByVal sender As Object, ByVal e As chunnelMaxLenCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class chunnelMaxLenCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            ' Integer return element of chunnelMaxLen.
            Return CType(Me.results(0),Integer)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub checkUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As checkUpdateCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class checkUpdateCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As checkUpdateResponse
        Get
            Me.RaiseExceptionIfNecessary
            ' checkUpdateResponse deserialized from the parameterless checkUpdate reply.
            Return CType(Me.results(0),checkUpdateResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub busyTestCompletedEventHandler(ByVal sender As Object, ByVal e As busyTestCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class busyTestCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            ' Integer return element of busyTest.
            Return CType(Me.results(0),Integer)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub UserUpMessageCompletedEventHandler(ByVal sender As Object, ByVal e As UserUpMessageCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserUpMessageCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As QueryUpMessageResponse
        Get
            Me.RaiseExceptionIfNecessary
            ' QueryUpMessageResponse from the UserUpMessage reply.
            Return CType(Me.results(0),QueryUpMessageResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub MsgRevFeedCompletedEventHandler(ByVal sender As Object, ByVal e As MsgRevFeedCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class MsgRevFeedCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            ' Integer return element of MsgRevFeed.
            Return CType(Me.results(0),Integer)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub SendMsgCompletedEventHandler(ByVal sender As Object, ByVal e As SendMsgCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class SendMsgCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As S_SendMessageResponse
        Get
            Me.RaiseExceptionIfNecessary
            ' S_SendMessageResponse from the SendMsg reply.
            Return CType(Me.results(0),S_SendMessageResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub SendMessageCompletedEventHandler(ByVal sender As Object, ByVal e As SendMessageCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class SendMessageCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As S_SendMessageResponse
        Get
            Me.RaiseExceptionIfNecessary
            ' S_SendMessageResponse from the SendMessage reply.
            Return CType(Me.results(0),S_SendMessageResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub InternalChunnelTestCompletedEventHandler(ByVal sender As Object, ByVal e As InternalChunnelTestCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class InternalChunnelTestCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As S_SendMessageResponse
        Get
            Me.RaiseExceptionIfNecessary
            ' S_SendMessageResponse from the InternalChunnelTest reply.
            Return CType(Me.results(0),S_SendMessageResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub SaveBagCompletedEventHandler(ByVal sender As Object, ByVal e As SaveBagCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class SaveBagCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As S_SendMessageResponse
        Get
            Me.RaiseExceptionIfNecessary
            ' S_SendMessageResponse from the SaveBag reply.
            Return CType(Me.results(0),S_SendMessageResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub QueryNumCompletedEventHandler(ByVal sender As Object, ByVal e As QueryNumCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class QueryNumCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            ' Integer return element of QueryNum.
            Return CType(Me.results(0),Integer)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub getErrMsgCompletedEventHandler(ByVal sender As Object, ByVal e As getErrMsgCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class getErrMsgCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' String return element of getErrMsg; Nothing for a nil element.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub getFilterKeywordCompletedEventHandler(ByVal sender As Object, ByVal e As getFilterKeywordCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class getFilterKeywordCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            ' Throws for a failed or cancelled getFilterKeyword call before the cast is reached.
            Me.RaiseExceptionIfNecessary
            ' String return element of getFilterKeyword.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:SmsServer_wsdl")>  _
Public Class S_SendMessageResponse
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:SmsServer_wsdl")>  _
Public Class S_QueryMessageStateResponse
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:SmsServer_wsdl")>  _
Public Class checkUpdateResponse
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:SmsServer_wsdl")>  _
Public Class QueryUpMessageResponse
End Class
