' Wraps the TSStartUp SOAP service in a client class, giving each of its seven remote operations
' four calling styles: a blocking call, a Begin/End pair, and an event-based Async method whose
' completion is raised as an event. Every style packs the arguments into an Object array in the
' declared parameter order and passes it to the Invoke, BeginInvoke or InvokeAsync method
' inherited from SoapHttpClientProtocol. Element 0 of the returned array is the return value, and
' element 1 holds the ByRef chkCode of PUpdateDownLoad. The client keeps two kinds of state: one
' lazily cached completion callback per operation, and a flag recording whether
' UseDefaultCredentials was set explicitly, which the Url setter checks. Each operation also has a
' completed-event-args class that stores the raw result array and rethrows any error or
' cancellation when a result is read.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WebTSStartup2
    
    ''' <summary>
    ''' The binding attribute ties this client to the TSStartUpSoap binding, and each method's
    ''' SoapDocumentMethod attribute supplies the SOAP action and namespaces that the request is
    ''' built from. Because of DebuggerStepThrough, the debugger steps over this class's code.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="TSStartUpSoap", [Namespace]:="http://tallazo.example/TSStartUp")>  _
    Public Class TSStartUp
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Callback that InvokeAsync invokes when a PChkServerID call finishes. It is created on
        ''' the first Async call and then reused, so repeated calls do not allocate a new delegate.
        ''' </summary>
        Private PChkServerIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PSetServerIPOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PClearIPOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PChkClientIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PPutQuestionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PChkUpdateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PUpdateDownLoadOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Becomes True once credentials have been chosen by anything other than the local-address
        ''' rule. While it is False, the Url setter may turn default credentials back off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Goes through the shadowed Url property. The base Url is still Nothing here, so
            ' IsLocalFileSystemWebService(Nothing) returns False and the setter simply stores the
            ' value.
            Me.Url = "http://ralrarix.example/TSStarUp/TSStartUp.asmx"
            ' Default credentials are switched on automatically only for a localhost address on
            ' port 1024 or above. The flag stays False so that a later Url change can undo that
            ' automatic choice.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local starting address counts as an explicit credentials choice, so later
                ' Url changes never alter UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows hides the base property, so the credential rule below applies only when Url is
        ''' assigned through a TSStartUp reference. An assignment through a base-class reference
        ''' goes straight to the base property.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes to the base property directly so the explicit flag stays False; the
                    ' shadowed setter would set it to True.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadowed so that every assignment through this class is recorded as an explicit choice.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' From this point on, the Url setter never resets credentials, whatever addresses
                ' follow.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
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
        Public Event PChkUpdateCompleted As PChkUpdateCompletedEventHandler
        
        '''<remarks/>
        Public Event PUpdateDownLoadCompleted As PUpdateDownLoadCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tallazo.example/TSStartUp/PChkServerID", RequestNamespace:="http://tallazo.example/TSStartUp", ResponseNamespace:="http://tallazo.example/TSStartUp", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PChkServerID(ByVal iUnitID As Integer, ByVal iMachinID As Integer) As System.Data.DataSet
            ' Invoke blocks until the response arrives. The method name must match this attributed
            ' method, and the array order must match the parameter order. A SOAP fault from the
            ' server is thrown as an exception here instead of being returned.
            Dim results() As Object = Me.Invoke("PChkServerID", New Object() {iUnitID, iMachinID})
            ' The response holds one value, the returned DataSet, at index 0.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginPChkServerID(ByVal iUnitID As Integer, ByVal iMachinID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The returned IAsyncResult must later be passed to EndPChkServerID to get the
            ' DataSet.
            Return Me.BeginInvoke("PChkServerID", New Object() {iUnitID, iMachinID}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndPChkServerID(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            ' EndInvoke waits if the call has not finished yet, and it throws if the call failed.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub PChkServerIDAsync(ByVal iUnitID As Integer, ByVal iMachinID As Integer)
            ' With a Nothing user state, the caller cannot tell this call apart from others or
            ' cancel it through CancelAsync.
            Me.PChkServerIDAsync(iUnitID, iMachinID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub PChkServerIDAsync(ByVal iUnitID As Integer, ByVal iMachinID As Integer, ByVal userState As Object)
            ' Created lazily, once per client instance; later calls reuse the cached delegate.
            If (Me.PChkServerIDOperationCompleted Is Nothing) Then
                Me.PChkServerIDOperationCompleted = AddressOf Me.OnPChkServerIDOperationCompleted
            End If
            ' Returns at once. When the call finishes, the cached callback is invoked on the
            ' synchronization context captured when the call started, and the userState is handed
            ' back in the completion arguments.
            Me.InvokeAsync("PChkServerID", New Object() {iUnitID, iMachinID}, Me.PChkServerIDOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the base class's completion arguments into the typed
        ''' PChkServerIDCompletedEventArgs and raises the public event.
        ''' </summary>
        Private Sub OnPChkServerIDOperationCompleted(ByVal arg As Object)
            ' Checks the implicit backing field of the event. When no handler is attached, the
            ' result is discarded without any notice.
            If (Not (Me.PChkServerIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the raw results array on unchanged; it is only cast to a DataSet when a
                ' handler reads Result.
                RaiseEvent PChkServerIDCompleted(Me, New PChkServerIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tallazo.example/TSStartUp/PSetServerIP", RequestNamespace:="http://tallazo.example/TSStartUp", ResponseNamespace:="http://tallazo.example/TSStartUp", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PSetServerIP(ByVal iUnitID As Integer) As Boolean
            ' Sends a single unit ID; the server's answer comes back as a Boolean at index 0.
            Dim results() As Object = Me.Invoke("PSetServerIP", New Object() {iUnitID})
            ' CType converts the boxed Boolean; if the server returned a different type, this
            ' conversion throws.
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
            ' Uses the same pattern as PChkServerIDAsync, with its own cached callback, so
            ' completions of different operations never cross events.
            Me.InvokeAsync("PSetServerIP", New Object() {iUnitID}, Me.PSetServerIPOperationCompleted, userState)
        End Sub
        
        Private Sub OnPSetServerIPOperationCompleted(ByVal arg As Object)
            ' As with the other operations, the completion is dropped when no
            ' PSetServerIPCompleted handler is attached.
            If (Not (Me.PSetServerIPCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PSetServerIPCompleted(Me, New PSetServerIPCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tallazo.example/TSStartUp/PClearIP", RequestNamespace:="http://tallazo.example/TSStartUp", ResponseNamespace:="http://tallazo.example/TSStartUp", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PClearIP(ByVal iUnitID As Integer) As Boolean
            ' PClearIP takes the same single argument as PSetServerIP and also returns a Boolean
            ' at index 0.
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
            ' A call started here reports only through the PClearIPCompleted event, never through
            ' the events of other operations.
            Me.InvokeAsync("PClearIP", New Object() {iUnitID}, Me.PClearIPOperationCompleted, userState)
        End Sub
        
        Private Sub OnPClearIPOperationCompleted(ByVal arg As Object)
            If (Not (Me.PClearIPCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PClearIPCompleted(Me, New PClearIPCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tallazo.example/TSStartUp/PChkClientID", RequestNamespace:="http://tallazo.example/TSStartUp", ResponseNamespace:="http://tallazo.example/TSStartUp", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PChkClientID(ByVal iUnitID As Integer) As System.Data.DataSet
            ' Same request shape as PClearIP, but the reply at index 0 is a DataSet instead of a
            ' Boolean.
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
            ' To tell several outstanding PChkClientID calls apart, pass a distinct userState to
            ' each one.
            Me.InvokeAsync("PChkClientID", New Object() {iUnitID}, Me.PChkClientIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnPChkClientIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.PChkClientIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PChkClientIDCompleted(Me, New PChkClientIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tallazo.example/TSStartUp/PPutQuestion", RequestNamespace:="http://tallazo.example/TSStartUp", ResponseNamespace:="http://tallazo.example/TSStartUp", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PPutQuestion(ByVal sMsg As String, ByVal iUnitID As Integer, ByVal iMachinID As Integer) As Boolean
            ' The argument order, with the message first and then the unit and machine IDs, must
            ' match the service's parameter order, because the array is serialized by position.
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
            ' sMsg goes into the array as given, including when it is Nothing.
            Me.InvokeAsync("PPutQuestion", New Object() {sMsg, iUnitID, iMachinID}, Me.PPutQuestionOperationCompleted, userState)
        End Sub
        
        Private Sub OnPPutQuestionOperationCompleted(ByVal arg As Object)
            If (Not (Me.PPutQuestionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PPutQuestionCompleted(Me, New PPutQuestionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tallazo.example/TSStartUp/PChkUpdate", RequestNamespace:="http://tallazo.example/TSStartUp", ResponseNamespace:="http://tallazo.example/TSStartUp", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PChkUpdate(ByVal iVer As Integer, ByVal Lang As String) As Boolean
            ' Sends the integer version and the language string; the answer at index 0 is a
            ' Boolean.
            Dim results() As Object = Me.Invoke("PChkUpdate", New Object() {iVer, Lang})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginPChkUpdate(ByVal iVer As Integer, ByVal Lang As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("PChkUpdate", New Object() {iVer, Lang}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndPChkUpdate(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub PChkUpdateAsync(ByVal iVer As Integer, ByVal Lang As String)
            Me.PChkUpdateAsync(iVer, Lang, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub PChkUpdateAsync(ByVal iVer As Integer, ByVal Lang As String, ByVal userState As Object)
            If (Me.PChkUpdateOperationCompleted Is Nothing) Then
                Me.PChkUpdateOperationCompleted = AddressOf Me.OnPChkUpdateOperationCompleted
            End If
            ' The result reaches handlers as PChkUpdateCompletedEventArgs.Result once the call
            ' completes.
            Me.InvokeAsync("PChkUpdate", New Object() {iVer, Lang}, Me.PChkUpdateOperationCompleted, userState)
        End Sub
        
        Private Sub OnPChkUpdateOperationCompleted(ByVal arg As Object)
            If (Not (Me.PChkUpdateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PChkUpdateCompleted(Me, New PChkUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tallazo.example/TSStartUp/PUpdateDownLoad", RequestNamespace:="http://tallazo.example/TSStartUp", ResponseNamespace:="http://tallazo.example/TSStartUp", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PUpdateDownLoad(ByVal sVer As String, ByVal Lang As String, ByVal sFileName As String, ByRef chkCode As Long) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            Dim results() As Object = Me.Invoke("PUpdateDownLoad", New Object() {sVer, Lang, sFileName, chkCode})
            ' Index 1 holds the returned chkCode, and index 0 holds the file bytes. The ByRef
            ' argument is updated before the bytes are returned, so if the cast below throws, the
            ' caller already has the new code.
            chkCode = CType(results(1),Long)
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Function BeginPUpdateDownLoad(ByVal sVer As String, ByVal Lang As String, ByVal sFileName As String, ByVal chkCode As Long, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' chkCode is passed ByVal here; the updated value is only available from
            ' EndPUpdateDownLoad's ByRef argument.
            Return Me.BeginInvoke("PUpdateDownLoad", New Object() {sVer, Lang, sFileName, chkCode}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndPUpdateDownLoad(ByVal asyncResult As System.IAsyncResult, ByRef chkCode As Long) As Byte()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Uses the same index layout as the blocking call: element 1 is the code and element 0
            ' is the bytes.
            chkCode = CType(results(1),Long)
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub PUpdateDownLoadAsync(ByVal sVer As String, ByVal Lang As String, ByVal sFileName As String, ByVal chkCode As Long)
            Me.PUpdateDownLoadAsync(sVer, Lang, sFileName, chkCode, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub PUpdateDownLoadAsync(ByVal sVer As String, ByVal Lang As String, ByVal sFileName As String, ByVal chkCode As Long, ByVal userState As Object)
            If (Me.PUpdateDownLoadOperationCompleted Is Nothing) Then
                Me.PUpdateDownLoadOperationCompleted = AddressOf Me.OnPUpdateDownLoadOperationCompleted
            End If
            ' The returned code is not written back to any variable. Handlers read it from the
            ' chkCode property of the event arguments.
            Me.InvokeAsync("PUpdateDownLoad", New Object() {sVer, Lang, sFileName, chkCode}, Me.PUpdateDownLoadOperationCompleted, userState)
        End Sub
        
        Private Sub OnPUpdateDownLoadOperationCompleted(ByVal arg As Object)
            If (Not (Me.PUpdateDownLoadCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PUpdateDownLoadCompleted(Me, New PUpdateDownLoadCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the outstanding Async call started with this userState. That call's
            ' completion is then reported with Cancelled set to True, so reading Result from it
            ' throws.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns True only for an absolute URL whose host is localhost, compared without regard
        ''' to case, on a port of 1024 or higher.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing and the empty string return False without parsing, which is the case for the
            ' base Url before the constructor sets it.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' The Uri constructor throws for a string that is not an absolute URI, so such a Url
            ' assignment fails here before the base value changes.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PChkServerIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results array from the SOAP call; element 0 is the DataSet.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only this assembly can create these arguments, as the completion handler in
        ''' TSStartUp does.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Throws a TargetInvocationException that wraps Error if the call failed, or an
                ' InvalidOperationException if it was cancelled. This keeps the array from being
                ' indexed when it may hold no result.
                Me.RaiseExceptionIfNecessary
                ' The cast happens on each read, so every read of Result repeats the error check
                ' and the conversion.
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PSetServerIPCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the boxed Boolean reply at index 0.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' A failed or cancelled call throws here instead of returning False.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PClearIPCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same layout as the PSetServerIP arguments: a single Boolean at index 0.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Check the Error and Cancelled properties first to avoid this exception.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PChkClientIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 holds the DataSet returned by PChkClientID.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' The same guard as the other Result properties applies before the DataSet is
                ' cast.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PPutQuestionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 holds the Boolean reply of PPutQuestion.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws on error or cancellation before the Boolean is unboxed.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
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
        ''' Element 0 holds the Boolean reply of PChkUpdate.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' A cancelled PChkUpdate call throws here instead of reporting a Boolean.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PUpdateDownLoadCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds two values: the file bytes at index 0 and the returned chkCode at index 1.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' Guards both properties, so neither the bytes nor the code can be read from a
                ' failed or cancelled call.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Byte())
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property chkCode() As Long
            Get
                Me.RaiseExceptionIfNecessary
                ' Index 1 matches the position where the blocking and End methods read chkCode.
                Return CType(Me.results(1),Long)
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
