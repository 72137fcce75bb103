Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CheckKRA
    
    ''' <summary>
    ''' Client for the registry service. Each operation comes as a blocking call, a pair of
    ''' background overloads, and a private callback that turns the finished call into a typed
    ''' completion event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="CheckKRASoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class CheckKRA
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' One completion delegate per operation. It is created on the first background call and
        ''' reused, so repeated calls share one delegate.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Sent as a SOAP header, but only by the operations marked with
        ''' SoapHeader("UserCredentialValue"): BulkUpload and SinglePanSearch. Set it before calling
        ''' either of them.
        ''' </summary>
        Private userCredentialValueField As UserCredential
        
        ''' <summary>
        ''' Filled only by the four-argument BulkUploadAsync. The three-argument overload reaches it
        ''' by passing Nothing as userState, so both overloads share this one delegate.
        ''' </summary>
        Private BulkUploadOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for SinglePanSearchBO background calls. It stays Nothing until the
        ''' first such call and is then kept for the life of this client.
        ''' </summary>
        Private SinglePanSearchBOOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Kept apart from the SinglePanSearchBO delegate, so results of the header-bearing
        ''' SinglePanSearch raise SinglePanSearchCompleted and never the BO event.
        ''' </summary>
        Private SinglePanSearchOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetPanResponse. Each five-argument operation has its own, so
        ''' their results go to separate events even when calls overlap.
        ''' </summary>
        Private GetPanResponseOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Same lazy pattern for DownloadPanDetails: created on first use by
        ''' DownloadPanDetailsAsync and reused for every later call on this instance.
        ''' </summary>
        Private DownloadPanDetailsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Routes finished ModifyDownloadedKYC calls to OnModifyDownloadedKYCOperationCompleted. It
        ''' stays Nothing if only the blocking method is ever used.
        ''' </summary>
        Private ModifyDownloadedKYCOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetEncryptedPassword background calls, created on first use like
        ''' the others.
        ''' </summary>
        Private GetEncryptedPasswordOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for PanSearchWithAllKrasForWeb. It is separate from the
        ''' PanSearchWithAllKras one even though both operations take the same three strings.
        ''' </summary>
        Private PanSearchWithAllKrasForWebOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Last of the per-operation delegates, for PanSearchWithAllKras. The blocking
        ''' PanSearchWithAllKras method never reads it.
        ''' </summary>
        Private PanSearchWithAllKrasOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while default credentials were switched on automatically for a local URL. The
        ''' Url setter may then switch them off again; any explicit choice is left alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            ' The URL comes from application settings, so changing the endpoint needs no code
            ' change. Assigning Url after construction replaces it per instance.
            MyBase.New
            ' Assigned through the shadowed Url setter, not the base property.
            ' useDefaultCredentialsSetExplicitly still holds its default False here, so the
            ' setter's credential check depends only on whether the base Url before this line and
            ' the settings value count as local. The If below then makes the real choice for the
            ' new URL.
            Me.Url = Global.ValneTia.My.MySettings.Default.ValneTia_CheckKRA_CheckKRA
            ' A localhost endpoint on port 1024 or above gets the current Windows identity by
            ' default.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowed setter, which sets
                ' useDefaultCredentialsSetExplicitly to True. The next line resets it to False, so
                ' the two lines must stay in this order. Otherwise the automatic choice would be
                ' recorded as explicit, and the Url setter would never undo it.
                Me.UseDefaultCredentials = true
                ' Marked as not explicit, so moving Url to a non-local address later undoes this
                ' automatic choice.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a remote endpoint the base default is kept and counted as explicit. Later
                ' Url changes then never touch UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Header value read by the SOAP layer when a header-bearing operation runs. Nothing here
        ''' copies it, so changes made before the call are what gets sent.
        ''' </summary>
        Public Property UserCredentialValue() As UserCredential
            Get
                ' Hands back the stored object itself. There is no default, so it reads Nothing
                ' until a caller assigns a header.
                Return Me.userCredentialValueField
            End Get
            Set
                ' Keeps the reference as given, with no check for Nothing. The header used is
                ' whatever this field refers to when BulkUpload or SinglePanSearch runs, blocking
                ' or in the background.
                Me.userCredentialValueField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Shadows Property Url() As String
            Get
                ' Reading passes straight through to the base. Only the setter adds the credential
                ' rule.
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are dropped only when all three hold: the old URL was local,
                ' they were enabled automatically rather than by the caller, and the new URL is
                ' not local. Example: the constructor picks a localhost:8080 URL, then Url is set
                ' to a remote host, so the credentials are turned off.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Written to the base property on purpose. Going through the shadowed setter
                    ' would mark the choice as explicit.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The base Url is written after the check on purpose, because the check reads the
                ' old URL through MyBase.Url. If the lines were swapped, both sides would test the
                ' new value. "Old is local" and "new is not local" could then never hold together,
                ' so automatic credentials would never be dropped.
                MyBase.Url = value
            End Set
        End Property
        
        '''<remarks/>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' Reading does not touch useDefaultCredentialsSetExplicitly. Only assignment marks
                ' the choice as explicit.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' The base value is written first and the flag second, on every assignment. A
                ' caller who sets True while on a remote URL therefore keeps it through any later
                ' Url change.
                MyBase.UseDefaultCredentials = value
                ' Any assignment, even of the current value, makes the choice explicit, and Url
                ' changes stop overriding it.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        '''<remarks/>
        Public Event BulkUploadCompleted As BulkUploadCompletedEventHandler
        
        '''<remarks/>
        Public Event SinglePanSearchBOCompleted As SinglePanSearchBOCompletedEventHandler
        
        '''<remarks/>
        Public Event SinglePanSearchCompleted As SinglePanSearchCompletedEventHandler
        
        '''<remarks/>
        Public Event GetPanResponseCompleted As GetPanResponseCompletedEventHandler
        
        '''<remarks/>
        Public Event DownloadPanDetailsCompleted As DownloadPanDetailsCompletedEventHandler
        
        '''<remarks/>
        Public Event ModifyDownloadedKYCCompleted As ModifyDownloadedKYCCompletedEventHandler
        
        '''<remarks/>
        Public Event GetEncryptedPasswordCompleted As GetEncryptedPasswordCompletedEventHandler
        
        '''<remarks/>
        Public Event PanSearchWithAllKrasForWebCompleted As PanSearchWithAllKrasForWebCompletedEventHandler
        
        '''<remarks/>
        Public Event PanSearchWithAllKrasCompleted As PanSearchWithAllKrasCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' New Object(-1) {} is a zero-length argument array, for an operation with no
            ' parameters. The name passed to Invoke must match the method name in this class,
            ' because the base class finds the SOAP mapping through it.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            ' The wrapped response holds one return value at index 0. A reply carrying an error
            ' arrives as an exception from Invoke, so this line is not reached.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync()
            ' Passes Nothing as userState, so the completion args report UserState as Nothing and
            ' handlers cannot tell two calls made this way apart.
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' The delegate is checked against Nothing instead of being created each time. All
            ' pending calls of this operation then report through the same handler.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                ' AddressOf binds the callback to this instance, so the completion is raised on
                ' this client's HelloWorldCompleted event and no other.
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' Returns at once. The result arrives through OnHelloWorldOperationCompleted on the
            ' synchronization context captured at this call, such as a UI thread. userState tells
            ' overlapping calls apart and is the key that CancelAsync uses.
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Called by the base class when a HelloWorld background call ends, whether it succeeded,
        ''' failed or was cancelled. arg carries all three outcomes.
        ''' </summary>
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' With no subscribers the result is dropped, and so is any Error. A caller that does
            ' not handle the event never learns that the call failed.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                ' The base class passes InvokeCompletedEventArgs here. The cast only narrows the
                ' Object parameter so its Results, Error, Cancelled and UserState can be read.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is handed over unchecked. When Error is set or Cancelled is True it may
                ' hold nothing usable, which is why the Result property of the args checks those
                ' first.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/BulkUpload", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("UserCredentialValue")>  _
        Public Function BulkUpload(ByVal UserName As String, ByVal POSCode As String, ByVal XMLStream As String) As String
            ' Argument order must match the method's parameter order, because the array is mapped
            ' to SOAP elements by position. The UserCredentialValue header goes with this request.
            Dim results() As Object = Me.Invoke("BulkUpload", New Object() {UserName, POSCode, XMLStream})
            ' The wrapped response holds BulkUpload's single return value at index 0. A Nothing
            ' element converts to a Nothing string without error.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub BulkUploadAsync(ByVal UserName As String, ByVal POSCode As String, ByVal XMLStream As String)
            ' Forwards with Nothing as userState. The header still comes from UserCredentialValue,
            ' because the four-argument overload uses the same BulkUpload mapping as the blocking
            ' call.
            Me.BulkUploadAsync(UserName, POSCode, XMLStream, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub BulkUploadAsync(ByVal UserName As String, ByVal POSCode As String, ByVal XMLStream As String, ByVal userState As Object)
            ' Only the first background BulkUpload on this client creates the delegate. Later
            ' calls skip this and reuse it.
            If (Me.BulkUploadOperationCompleted Is Nothing) Then
                ' Bound to OnBulkUploadOperationCompleted, which turns the finished call into a
                ' BulkUploadCompleted event.
                Me.BulkUploadOperationCompleted = AddressOf Me.OnBulkUploadOperationCompleted
            End If
            ' The argument array must mirror the blocking overload exactly. A different order or
            ' count here would send wrongly named elements only on the background path.
            Me.InvokeAsync("BulkUpload", New Object() {UserName, POSCode, XMLStream}, Me.BulkUploadOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when a BulkUpload started by BulkUploadAsync ends, on the context captured when
        ''' that call was made.
        ''' </summary>
        Private Sub OnBulkUploadOperationCompleted(ByVal arg As Object)
            ' BulkUploadCompletedEvent is the backing field Visual Basic declares for the
            ' BulkUploadCompleted event. It is Nothing while no handler is attached, and then no
            ' event is raised.
            If (Not (Me.BulkUploadCompletedEvent) Is Nothing) Then
                ' Narrows arg so the four completion values can be copied into the typed args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The upload's reply is read later through BulkUploadCompletedEventArgs.Result,
                ' which throws instead of returning when the call failed or was cancelled.
                RaiseEvent BulkUploadCompleted(Me, New BulkUploadCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SinglePanSearchBO", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SinglePanSearchBO(ByVal PanNumber As String, ByVal UserName As String, ByVal POSCode As String) As String
            ' No credential header is attached here, unlike SinglePanSearch, so identity comes
            ' only from UserName and POSCode.
            Dim results() As Object = Me.Invoke("SinglePanSearchBO", New Object() {PanNumber, UserName, POSCode})
            ' Index 0 holds the search result string. Its content is decided by the service, and
            ' nothing here checks it.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SinglePanSearchBOAsync(ByVal PanNumber As String, ByVal UserName As String, ByVal POSCode As String)
            ' Keeps the order PanNumber, UserName, POSCode when forwarding, adding Nothing as
            ' userState.
            Me.SinglePanSearchBOAsync(PanNumber, UserName, POSCode, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SinglePanSearchBOAsync(ByVal PanNumber As String, ByVal UserName As String, ByVal POSCode As String, ByVal userState As Object)
            ' Checked first so later SinglePanSearchBOAsync calls reuse the stored delegate
            ' instead of making a new one.
            If (Me.SinglePanSearchBOOperationCompleted Is Nothing) Then
                ' Points at OnSinglePanSearchBOOperationCompleted, which raises only
                ' SinglePanSearchBOCompleted.
                Me.SinglePanSearchBOOperationCompleted = AddressOf Me.OnSinglePanSearchBOOperationCompleted
            End If
            ' Sends the same three elements in the same order as the blocking SinglePanSearchBO,
            ' and like it carries no credential header.
            Me.InvokeAsync("SinglePanSearchBO", New Object() {PanNumber, UserName, POSCode}, Me.SinglePanSearchBOOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Invoked when a SinglePanSearchBO background call finishes, succeeded or not.
        ''' </summary>
        Private Sub OnSinglePanSearchBOOperationCompleted(ByVal arg As Object)
            ' No event is raised while SinglePanSearchBOCompleted has no handler.
            If (Not (Me.SinglePanSearchBOCompletedEvent) Is Nothing) Then
                ' The completion argument always comes from InvokeAsync, so it has this type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Only SinglePanSearchBOCompleted handlers receive this result.
                ' SinglePanSearchCompleted handlers never see it.
                RaiseEvent SinglePanSearchBOCompleted(Me, New SinglePanSearchBOCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SinglePanSearch", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("UserCredentialValue")>  _
        Public Function SinglePanSearch(ByVal PanNumber As String, ByVal UserName As String, ByVal POSCode As String) As String
            ' Same parameters as SinglePanSearchBO, but this request also carries the
            ' UserCredentialValue header.
            Dim results() As Object = Me.Invoke("SinglePanSearch", New Object() {PanNumber, UserName, POSCode})
            ' First element of the wrapped response, returned as a string like every other
            ' operation here.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SinglePanSearchAsync(ByVal PanNumber As String, ByVal UserName As String, ByVal POSCode As String)
            ' Forwards with Nothing as userState. Both overloads still send the credential header,
            ' since they share the SinglePanSearch mapping.
            Me.SinglePanSearchAsync(PanNumber, UserName, POSCode, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SinglePanSearchAsync(ByVal PanNumber As String, ByVal UserName As String, ByVal POSCode As String, ByVal userState As Object)
            ' The delegate is made on the first background SinglePanSearch and kept afterwards.
            If (Me.SinglePanSearchOperationCompleted Is Nothing) Then
                ' Bound to OnSinglePanSearchOperationCompleted on this instance.
                Me.SinglePanSearchOperationCompleted = AddressOf Me.OnSinglePanSearchOperationCompleted
            End If
            ' The name SinglePanSearch selects the mapping that carries the SoapHeader attribute,
            ' so the background call also sends UserCredentialValue.
            Me.InvokeAsync("SinglePanSearch", New Object() {PanNumber, UserName, POSCode}, Me.SinglePanSearchOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Called when a background SinglePanSearch ends, including when it was cancelled through
        ''' CancelAsync.
        ''' </summary>
        Private Sub OnSinglePanSearchOperationCompleted(ByVal arg As Object)
            ' Without a SinglePanSearchCompleted handler the outcome is dropped here.
            If (Not (Me.SinglePanSearchCompletedEvent) Is Nothing) Then
                ' Narrows the base class's completion argument to read its four values.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState pass through unchanged. The typed args only add a
                ' String Result on top.
                RaiseEvent SinglePanSearchCompleted(Me, New SinglePanSearchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPanResponse", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPanResponse(ByVal stream As String, ByVal UserName As String, ByVal POSCODE As String, ByVal Password As String, ByVal Passkey As String) As String
            ' Password and Passkey travel as ordinary body elements of this request, not in the
            ' header. GetPanResponse, DownloadPanDetails and ModifyDownloadedKYC all share this
            ' five-argument shape.
            Dim results() As Object = Me.Invoke("GetPanResponse", New Object() {stream, UserName, POSCODE, Password, Passkey})
            ' Index 0 holds the single string the service returns for GetPanResponse.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetPanResponseAsync(ByVal stream As String, ByVal UserName As String, ByVal POSCODE As String, ByVal Password As String, ByVal Passkey As String)
            ' Forwards all five strings in order, with Nothing as userState.
            Me.GetPanResponseAsync(stream, UserName, POSCODE, Password, Passkey, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetPanResponseAsync(ByVal stream As String, ByVal UserName As String, ByVal POSCODE As String, ByVal Password As String, ByVal Passkey As String, ByVal userState As Object)
            ' Checked so that repeated GetPanResponseAsync calls share one delegate.
            If (Me.GetPanResponseOperationCompleted Is Nothing) Then
                ' Bound to OnGetPanResponseOperationCompleted, which raises
                ' GetPanResponseCompleted.
                Me.GetPanResponseOperationCompleted = AddressOf Me.OnGetPanResponseOperationCompleted
            End If
            ' Password and Passkey go in the request body in fourth and fifth position, matching
            ' the blocking GetPanResponse.
            Me.InvokeAsync("GetPanResponse", New Object() {stream, UserName, POSCODE, Password, Passkey}, Me.GetPanResponseOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once for each finished GetPanResponse background call.
        ''' </summary>
        Private Sub OnGetPanResponseOperationCompleted(ByVal arg As Object)
            ' No handler means no event, so the result is discarded.
            If (Not (Me.GetPanResponseCompletedEvent) Is Nothing) Then
                ' Cast of the completion argument supplied by the base class.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' userState from GetPanResponseAsync comes back here as UserState, so a handler
                ' can match the result to its request.
                RaiseEvent GetPanResponseCompleted(Me, New GetPanResponseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DownloadPanDetails", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DownloadPanDetails(ByVal stream As String, ByVal UserName As String, ByVal POSCODE As String, ByVal Password As String, ByVal Passkey As String) As String
            ' Same five-element body as GetPanResponse. Only the operation name differs, and that
            ' name picks the SOAP action sent.
            Dim results() As Object = Me.Invoke("DownloadPanDetails", New Object() {stream, UserName, POSCODE, Password, Passkey})
            ' Returns the service's reply string from index 0.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DownloadPanDetailsAsync(ByVal stream As String, ByVal UserName As String, ByVal POSCODE As String, ByVal Password As String, ByVal Passkey As String)
            ' Forwards the five values unchanged, with Nothing as userState.
            Me.DownloadPanDetailsAsync(stream, UserName, POSCODE, Password, Passkey, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DownloadPanDetailsAsync(ByVal stream As String, ByVal UserName As String, ByVal POSCODE As String, ByVal Password As String, ByVal Passkey As String, ByVal userState As Object)
            ' The delegate is created once and then reused by every DownloadPanDetailsAsync call.
            If (Me.DownloadPanDetailsOperationCompleted Is Nothing) Then
                ' Bound to OnDownloadPanDetailsOperationCompleted.
                Me.DownloadPanDetailsOperationCompleted = AddressOf Me.OnDownloadPanDetailsOperationCompleted
            End If
            ' The element order must stay stream, UserName, POSCODE, Password, Passkey, the same
            ' as in the blocking DownloadPanDetails.
            Me.InvokeAsync("DownloadPanDetails", New Object() {stream, UserName, POSCODE, Password, Passkey}, Me.DownloadPanDetailsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Invoked when a background DownloadPanDetails call finishes.
        ''' </summary>
        Private Sub OnDownloadPanDetailsOperationCompleted(ByVal arg As Object)
            ' Skips everything while DownloadPanDetailsCompleted has no handler.
            If (Not (Me.DownloadPanDetailsCompletedEvent) Is Nothing) Then
                ' Reads the four completion values from the base class's argument.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers must check Error and Cancelled before reading Result, which otherwise
                ' throws.
                RaiseEvent DownloadPanDetailsCompleted(Me, New DownloadPanDetailsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ModifyDownloadedKYC", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ModifyDownloadedKYC(ByVal stream As String, ByVal UserName As String, ByVal POSCODE As String, ByVal Password As String, ByVal Passkey As String) As String
            ' Five-element body again. Password and Passkey are both strings, so nothing here
            ' notices them being passed in swapped order.
            Dim results() As Object = Me.Invoke("ModifyDownloadedKYC", New Object() {stream, UserName, POSCODE, Password, Passkey})
            ' Index 0 is the service's reply to the modification.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ModifyDownloadedKYCAsync(ByVal stream As String, ByVal UserName As String, ByVal POSCODE As String, ByVal Password As String, ByVal Passkey As String)
            ' Forwards all five arguments, with Nothing as userState.
            Me.ModifyDownloadedKYCAsync(stream, UserName, POSCODE, Password, Passkey, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ModifyDownloadedKYCAsync(ByVal stream As String, ByVal UserName As String, ByVal POSCODE As String, ByVal Password As String, ByVal Passkey As String, ByVal userState As Object)
            ' Created only on the first ModifyDownloadedKYCAsync call.
            If (Me.ModifyDownloadedKYCOperationCompleted Is Nothing) Then
                ' Bound to OnModifyDownloadedKYCOperationCompleted on this client.
                Me.ModifyDownloadedKYCOperationCompleted = AddressOf Me.OnModifyDownloadedKYCOperationCompleted
            End If
            ' Same element order as the blocking ModifyDownloadedKYC, so both paths send identical
            ' bodies.
            Me.InvokeAsync("ModifyDownloadedKYC", New Object() {stream, UserName, POSCODE, Password, Passkey}, Me.ModifyDownloadedKYCOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when a background ModifyDownloadedKYC ends, however it ended.
        ''' </summary>
        Private Sub OnModifyDownloadedKYCOperationCompleted(ByVal arg As Object)
            ' Nothing happens when ModifyDownloadedKYCCompleted has no handler.
            If (Not (Me.ModifyDownloadedKYCCompletedEvent) Is Nothing) Then
                ' Narrows arg to InvokeCompletedEventArgs.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Copies the four completion values into the typed args for
                ' ModifyDownloadedKYCCompleted.
                RaiseEvent ModifyDownloadedKYCCompleted(Me, New ModifyDownloadedKYCCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetEncryptedPassword", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetEncryptedPassword(ByVal Password As String, ByVal PassKey As String) As String
            ' Both strings are sent to the service, and the service returns the encrypted text.
            Dim results() As Object = Me.Invoke("GetEncryptedPassword", New Object() {Password, PassKey})
            ' Returns what the service computed. No encryption happens in this class.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetEncryptedPasswordAsync(ByVal Password As String, ByVal PassKey As String)
            ' Forwards Password and PassKey with Nothing as userState.
            Me.GetEncryptedPasswordAsync(Password, PassKey, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetEncryptedPasswordAsync(ByVal Password As String, ByVal PassKey As String, ByVal userState As Object)
            ' Only the first background GetEncryptedPassword call creates the delegate.
            If (Me.GetEncryptedPasswordOperationCompleted Is Nothing) Then
                ' Bound to OnGetEncryptedPasswordOperationCompleted.
                Me.GetEncryptedPasswordOperationCompleted = AddressOf Me.OnGetEncryptedPasswordOperationCompleted
            End If
            ' Sends the two strings in the same order as the blocking GetEncryptedPassword.
            Me.InvokeAsync("GetEncryptedPassword", New Object() {Password, PassKey}, Me.GetEncryptedPasswordOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Called when a background GetEncryptedPassword call ends.
        ''' </summary>
        Private Sub OnGetEncryptedPasswordOperationCompleted(ByVal arg As Object)
            ' No GetEncryptedPasswordCompleted handler means the returned text is dropped.
            If (Not (Me.GetEncryptedPasswordCompletedEvent) Is Nothing) Then
                ' Reads the completion values supplied by the base class.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The encrypted text is reached through the Result property of the new args.
                RaiseEvent GetEncryptedPasswordCompleted(Me, New GetEncryptedPasswordCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PanSearchWithAllKrasForWeb", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PanSearchWithAllKrasForWeb(ByVal PanNumber As String, ByVal UserName As String, ByVal POSCode As String) As String
            ' Same three arguments as PanSearchWithAllKras, but a different operation name and so
            ' a different SOAP action.
            Dim results() As Object = Me.Invoke("PanSearchWithAllKrasForWeb", New Object() {PanNumber, UserName, POSCode})
            ' Index 0 holds the reply string for the web variant of the search.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub PanSearchWithAllKrasForWebAsync(ByVal PanNumber As String, ByVal UserName As String, ByVal POSCode As String)
            ' Keeps the argument order and adds Nothing as userState.
            Me.PanSearchWithAllKrasForWebAsync(PanNumber, UserName, POSCode, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub PanSearchWithAllKrasForWebAsync(ByVal PanNumber As String, ByVal UserName As String, ByVal POSCode As String, ByVal userState As Object)
            ' The delegate is created once per client and reused afterwards.
            If (Me.PanSearchWithAllKrasForWebOperationCompleted Is Nothing) Then
                ' Bound to OnPanSearchWithAllKrasForWebOperationCompleted.
                Me.PanSearchWithAllKrasForWebOperationCompleted = AddressOf Me.OnPanSearchWithAllKrasForWebOperationCompleted
            End If
            ' Body elements match the blocking PanSearchWithAllKrasForWeb in order and count.
            Me.InvokeAsync("PanSearchWithAllKrasForWeb", New Object() {PanNumber, UserName, POSCode}, Me.PanSearchWithAllKrasForWebOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when a background PanSearchWithAllKrasForWeb finishes.
        ''' </summary>
        Private Sub OnPanSearchWithAllKrasForWebOperationCompleted(ByVal arg As Object)
            ' Raises nothing while PanSearchWithAllKrasForWebCompleted has no handler.
            If (Not (Me.PanSearchWithAllKrasForWebCompletedEvent) Is Nothing) Then
                ' Narrows the completion argument to read its values.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results from this operation go only to PanSearchWithAllKrasForWebCompleted,
                ' never to the non-web event.
                RaiseEvent PanSearchWithAllKrasForWebCompleted(Me, New PanSearchWithAllKrasForWebCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PanSearchWithAllKras", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PanSearchWithAllKras(ByVal PanNumber As String, ByVal UserName As String, ByVal POSCode As String) As String
            ' The result is a single string. Its format is decided by the service and is not
            ' parsed here.
            Dim results() As Object = Me.Invoke("PanSearchWithAllKras", New Object() {PanNumber, UserName, POSCode})
            ' The reply string is taken from index 0 and passed back unchanged.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub PanSearchWithAllKrasAsync(ByVal PanNumber As String, ByVal UserName As String, ByVal POSCode As String)
            ' Forwards the three strings with Nothing as userState.
            Me.PanSearchWithAllKrasAsync(PanNumber, UserName, POSCode, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub PanSearchWithAllKrasAsync(ByVal PanNumber As String, ByVal UserName As String, ByVal POSCode As String, ByVal userState As Object)
            ' Checked so that every PanSearchWithAllKrasAsync call after the first reuses the
            ' delegate.
            If (Me.PanSearchWithAllKrasOperationCompleted Is Nothing) Then
                ' Bound to OnPanSearchWithAllKrasOperationCompleted.
                Me.PanSearchWithAllKrasOperationCompleted = AddressOf Me.OnPanSearchWithAllKrasOperationCompleted
            End If
            ' Same three elements, in the same order, as the blocking PanSearchWithAllKras.
            Me.InvokeAsync("PanSearchWithAllKras", New Object() {PanNumber, UserName, POSCode}, Me.PanSearchWithAllKrasOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Invoked when a background PanSearchWithAllKras call ends.
        ''' </summary>
        Private Sub OnPanSearchWithAllKrasOperationCompleted(ByVal arg As Object)
            ' No handler attached means no event and no report of the outcome.
            If (Not (Me.PanSearchWithAllKrasCompletedEvent) Is Nothing) Then
                ' The completion argument comes from InvokeAsync and has this type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Copies the outcome into PanSearchWithAllKrasCompletedEventArgs for the handlers.
                RaiseEvent PanSearchWithAllKrasCompleted(Me, New PanSearchWithAllKrasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending call started with this userState. Its completion event then
            ' reports Cancelled.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether default Windows credentials should be used automatically. Only a
        ''' localhost URL on port 1024 or above counts as local.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or the empty-string reference returns false before Uri is built.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' The early exit means no Uri is built, so a Nothing URL never throws here.
                Return false
            End If
            ' A relative or malformed URL makes the Uri constructor throw. That reaches the
            ' constructor and the Url setter, so such a value cannot be assigned.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                ' Reached only for localhost on port 1024 or above.
                Return true
            End If
            ' Any other absolute URL, including every non-localhost host and localhost below port
            ' 1024.
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1064.2"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://tempuri.org/", IsNullable:=false)>  _
    Partial Public Class UserCredential
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Backing field for Username. The serializer reads it through the public property, whose
        ''' name becomes the header's child element.
        ''' </summary>
        Private usernameField As String
        
        ''' <summary>
        ''' Backing field for Password, sent in the same header next to Username when a
        ''' header-bearing operation runs.
        ''' </summary>
        Private passwordField As String
        
        '''<remarks/>
        Public Property Username() As String
            Get
                ' Returns the stored value, which is Nothing until assigned.
                Return Me.usernameField
            End Get
            Set
                ' Stored as given, with no trimming or check.
                Me.usernameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Password() As String
            Get
                ' Returns the stored password, Nothing until assigned.
                Return Me.passwordField
            End Get
            Set
                ' Stored as given. The value is read when the header is written for the next
                ' header-bearing call.
                Me.passwordField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The response array from the finished call. Only index 0 is ever read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly builds these args. The callback passes Results,
        ''' Error, Cancelled and UserState in that order.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Error, Cancelled and UserState go to AsyncCompletedEventArgs, which exposes them and
            ' uses the first two in RaiseExceptionIfNecessary.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array reference as passed.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws before indexing. It raises a TargetInvocationException wrapping Error if
                ' the call failed, or else an InvalidOperationException if Cancelled is True.
                Me.RaiseExceptionIfNecessary
                ' Reached only after a successful call. Index 0 is HelloWorld's single string
                ' result.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub BulkUploadCompletedEventHandler(ByVal sender As Object, ByVal e As BulkUploadCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BulkUploadCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response array of a finished BulkUpload, kept for the Result property.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built only by OnBulkUploadOperationCompleted in this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps Error, Cancelled and UserState for handlers to inspect.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array itself. The Result property reads from it later.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' A failed or cancelled upload makes this line throw, so Result never returns a
                ' value in those cases.
                Me.RaiseExceptionIfNecessary
                ' The upload reply string at index 0.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub SinglePanSearchBOCompletedEventHandler(ByVal sender As Object, ByVal e As SinglePanSearchBOCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SinglePanSearchBOCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the SinglePanSearchBO response values.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Receives the four completion values from OnSinglePanSearchBOOperationCompleted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Passes the outcome fields to AsyncCompletedEventArgs.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the response array for Result.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Error is checked before Cancelled, so a failed call throws the wrapped error
                ' even if it was also cancelled.
                Me.RaiseExceptionIfNecessary
                ' The search reply string at index 0.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub SinglePanSearchCompletedEventHandler(ByVal sender As Object, ByVal e As SinglePanSearchCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SinglePanSearchCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the SinglePanSearch response values.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Only OnSinglePanSearchOperationCompleted creates these args.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The outcome fields go to the base class.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the response array for the Result property.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws for a failed or cancelled search instead of returning a value.
                Me.RaiseExceptionIfNecessary
                ' The search reply at index 0, after the checks above passed.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub GetPanResponseCompletedEventHandler(ByVal sender As Object, ByVal e As GetPanResponseCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetPanResponseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response array for GetPanResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Filled by OnGetPanResponseOperationCompleted from InvokeCompletedEventArgs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Stores the outcome fields in the base class.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the response array.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Stops here with an exception when the call failed or was cancelled.
                Me.RaiseExceptionIfNecessary
                ' The reply string at index 0 on success.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub DownloadPanDetailsCompletedEventHandler(ByVal sender As Object, ByVal e As DownloadPanDetailsCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DownloadPanDetailsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response array for DownloadPanDetails.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built only by OnDownloadPanDetailsOperationCompleted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Hands Error, Cancelled and UserState to the base class.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the response array for Result.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Ensures Result never indexes the array after a failed or cancelled download.
                Me.RaiseExceptionIfNecessary
                ' The downloaded details as the string at index 0.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub ModifyDownloadedKYCCompletedEventHandler(ByVal sender As Object, ByVal e As ModifyDownloadedKYCCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ModifyDownloadedKYCCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response array for ModifyDownloadedKYC.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Created by OnModifyDownloadedKYCOperationCompleted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The outcome fields go to AsyncCompletedEventArgs.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the response array.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws rather than return a reply for a failed or cancelled modification.
                Me.RaiseExceptionIfNecessary
                ' The service's reply string at index 0.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub GetEncryptedPasswordCompletedEventHandler(ByVal sender As Object, ByVal e As GetEncryptedPasswordCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetEncryptedPasswordCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response array for GetEncryptedPassword.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built only by OnGetEncryptedPasswordOperationCompleted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Passes the outcome fields to the base class.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the response array for Result.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' A failed or cancelled call throws here, so no encrypted text is returned then.
                Me.RaiseExceptionIfNecessary
                ' The encrypted text returned by the service at index 0.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub PanSearchWithAllKrasForWebCompletedEventHandler(ByVal sender As Object, ByVal e As PanSearchWithAllKrasForWebCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PanSearchWithAllKrasForWebCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response array for PanSearchWithAllKrasForWeb.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Created by OnPanSearchWithAllKrasForWebOperationCompleted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Hands the outcome fields to the base class.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the response array.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws for failure or cancellation before any indexing.
                Me.RaiseExceptionIfNecessary
                ' The web search reply string at index 0.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub PanSearchWithAllKrasCompletedEventHandler(ByVal sender As Object, ByVal e As PanSearchWithAllKrasCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PanSearchWithAllKrasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response array for PanSearchWithAllKras.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built only by OnPanSearchWithAllKrasOperationCompleted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Stores Error, Cancelled and UserState in the base class.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the response array for Result.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Guards the read below: a failed or cancelled search throws instead of returning.
                Me.RaiseExceptionIfNecessary
                ' The search reply string at index 0, returned unparsed.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
End Namespace
