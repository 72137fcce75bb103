' Wraps one SOAP endpoint as a client class with three operations, each callable synchronously
' (returning the service's string reply) or asynchronously (raising a completion event). Each
' synchronous method passes the operation name and an ordered argument array to the base
' protocol's Invoke. Each async overload passes the same array to InvokeAsync with a cached
' callback, and that callback turns the base completion arguments into an operation-specific
' event-args object whose Result checks for failure before reading the reply. The shadowed Url and
' UseDefaultCredentials share one flag, so default credentials that the constructor switched on
' for a localhost endpoint are switched off when the URL moves to a non-local host, unless the
' caller set them explicitly.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace checkekycNEW1
    
    ''' <summary>
    ''' The method attributes below fix each SOAP action and the wrapped literal message shape, so
    ''' each argument array must keep the same order as its method's parameters.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ClientsnewSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class Clientsnew
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callbacks, one per operation, are created on the first async call and reused
        ''' afterwards instead of being rebuilt on every call.
        ''' </summary>
        Private RequestTokenOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GenerateDataRequestOperationCompleted As System.Threading.SendOrPostCallback
        
        Private EkycIRResponseOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while the constructor's automatic choice of default credentials is still in
        ''' force; any explicit assignment, or a non-local starting URL, makes it True.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' For example, a settings URL with host localhost and port 8080 turns default credentials
        ''' on and leaves the flag False. Port 80 on localhost, or any other host, leaves
        ''' credentials as the base class set them and sets the flag True.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.ValneTia_checkekycNEW1_Clientsnew
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' This must follow the line above, because the shadowing UseDefaultCredentials
                ' setter just set the flag to True; resetting it marks the choice as automatic and
                ' so revocable.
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
                ' Credentials are cleared only when the current URL is local, the caller never
                ' chose credentials, and the new URL is not local. Moving from localhost:8080 to a
                ' remote host clears them, while moving from localhost:8080 to localhost:9090
                ' keeps them. A value that is not an absolute URI throws here, before the base Url
                ' changes.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes the base property directly so the flag stays False and is not
                    ' mistaken for a caller's choice.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment through this property, True or False, marks the credential choice as the
        ''' caller's, so later Url changes no longer touch it.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each event is raised only for calls started through the matching async method, after the
        ''' base protocol completes the call.
        ''' </summary>
        Public Event RequestTokenCompleted As RequestTokenCompletedEventHandler
        
        Public Event GenerateDataRequestCompleted As GenerateDataRequestCompletedEventHandler
        
        Public Event EkycIRResponseCompleted As EkycIRResponseCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RequestToken", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RequestToken(ByVal TransactionID As String, ByVal PassKey As String) As String
            ' Invoke serializes the arguments in this order into the wrapped request and returns
            ' the reply parts, with element 0 being the string return value. A SOAP fault surfaces
            ' as an exception from Invoke, not as a return value.
            Dim results() As Object = Me.Invoke("RequestToken", New Object() {TransactionID, PassKey})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' With no caller state, the completion event's UserState is Nothing.
        ''' </summary>
        Public Overloads Sub RequestTokenAsync(ByVal TransactionID As String, ByVal PassKey As String)
            Me.RequestTokenAsync(TransactionID, PassKey, Nothing)
        End Sub
        
        Public Overloads Sub RequestTokenAsync(ByVal TransactionID As String, ByVal PassKey As String, ByVal userState As Object)
            ' The delegate is built once and cached in the field, and InvokeAsync calls it with
            ' InvokeCompletedEventArgs whether the call succeeded, failed or was cancelled.
            If (Me.RequestTokenOperationCompleted Is Nothing) Then
                Me.RequestTokenOperationCompleted = AddressOf Me.OnRequestTokenOperationCompleted
            End If
            Me.InvokeAsync("RequestToken", New Object() {TransactionID, PassKey}, Me.RequestTokenOperationCompleted, userState)
        End Sub
        
        Private Sub OnRequestTokenOperationCompleted(ByVal arg As Object)
            ' If no handler is attached, the completion is dropped, including any error, because
            ' the error is only reported through the event args.
            If (Not (Me.RequestTokenCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Result is not read here; the event args keep the raw results array and cast
                ' element 0 only when a handler reads Result.
                RaiseEvent RequestTokenCompleted(Me, New RequestTokenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GenerateDataRequest", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GenerateDataRequest(ByVal UserID As String, ByVal AgencyCode As String, ByVal AgencyTransactionID As String, ByVal Aadhar As String, ByVal Pan As String, ByVal PanName As String, ByVal Mobile As String, ByVal EmailID As String, ByVal AuthType As String, ByVal EmpName As String, ByVal EmpDesig As String, ByVal EmpCode As String, ByVal EmpLoc As String, ByVal Token As String, ByVal packageName As String, ByVal activityName As String, ByVal failureActivity As String) As String
            ' The seventeen values go out in exactly the parameter order, because the serializer
            ' matches array positions to the method's parameters.
            Dim results() As Object = Me.Invoke("GenerateDataRequest", New Object() {UserID, AgencyCode, AgencyTransactionID, Aadhar, Pan, PanName, Mobile, EmailID, AuthType, EmpName, EmpDesig, EmpCode, EmpLoc, Token, packageName, activityName, failureActivity})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GenerateDataRequestAsync(ByVal UserID As String, ByVal AgencyCode As String, ByVal AgencyTransactionID As String, ByVal Aadhar As String, ByVal Pan As String, ByVal PanName As String, ByVal Mobile As String, ByVal EmailID As String, ByVal AuthType As String, ByVal EmpName As String, ByVal EmpDesig As String, ByVal EmpCode As String, ByVal EmpLoc As String, ByVal Token As String, ByVal packageName As String, ByVal activityName As String, ByVal failureActivity As String)
            Me.GenerateDataRequestAsync(UserID, AgencyCode, AgencyTransactionID, Aadhar, Pan, PanName, Mobile, EmailID, AuthType, EmpName, EmpDesig, EmpCode, EmpLoc, Token, packageName, activityName, failureActivity, Nothing)
        End Sub
        
        ''' <summary>
        ''' Follows the same lazy-callback pattern as RequestTokenAsync, so completion reaches only
        ''' GenerateDataRequestCompleted handlers.
        ''' </summary>
        Public Overloads Sub GenerateDataRequestAsync(ByVal UserID As String, ByVal AgencyCode As String, ByVal AgencyTransactionID As String, ByVal Aadhar As String, ByVal Pan As String, ByVal PanName As String, ByVal Mobile As String, ByVal EmailID As String, ByVal AuthType As String, ByVal EmpName As String, ByVal EmpDesig As String, ByVal EmpCode As String, ByVal EmpLoc As String, ByVal Token As String, ByVal packageName As String, ByVal activityName As String, ByVal failureActivity As String, ByVal userState As Object)
            If (Me.GenerateDataRequestOperationCompleted Is Nothing) Then
                Me.GenerateDataRequestOperationCompleted = AddressOf Me.OnGenerateDataRequestOperationCompleted
            End If
            Me.InvokeAsync("GenerateDataRequest", New Object() {UserID, AgencyCode, AgencyTransactionID, Aadhar, Pan, PanName, Mobile, EmailID, AuthType, EmpName, EmpDesig, EmpCode, EmpLoc, Token, packageName, activityName, failureActivity}, Me.GenerateDataRequestOperationCompleted, userState)
        End Sub
        
        Private Sub OnGenerateDataRequestOperationCompleted(ByVal arg As Object)
            ' As with RequestToken, a completion without handlers is discarded along with any
            ' error it carries.
            If (Not (Me.GenerateDataRequestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GenerateDataRequestCompleted(Me, New GenerateDataRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/EkycIRResponse", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function EkycIRResponse(ByVal POScode As String, ByVal TransactionID As String, ByVal Username As String, ByVal EncryptPassKey As String) As String
            ' The four values are sent in parameter order, and element 0 of the reply is the
            ' string result.
            Dim results() As Object = Me.Invoke("EkycIRResponse", New Object() {POScode, TransactionID, Username, EncryptPassKey})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub EkycIRResponseAsync(ByVal POScode As String, ByVal TransactionID As String, ByVal Username As String, ByVal EncryptPassKey As String)
            Me.EkycIRResponseAsync(POScode, TransactionID, Username, EncryptPassKey, Nothing)
        End Sub
        
        ''' <summary>
        ''' Follows the same lazy-callback pattern, with EkycIRResponseOperationCompleted cached on
        ''' first use.
        ''' </summary>
        Public Overloads Sub EkycIRResponseAsync(ByVal POScode As String, ByVal TransactionID As String, ByVal Username As String, ByVal EncryptPassKey As String, ByVal userState As Object)
            If (Me.EkycIRResponseOperationCompleted Is Nothing) Then
                Me.EkycIRResponseOperationCompleted = AddressOf Me.OnEkycIRResponseOperationCompleted
            End If
            Me.InvokeAsync("EkycIRResponse", New Object() {POScode, TransactionID, Username, EncryptPassKey}, Me.EkycIRResponseOperationCompleted, userState)
        End Sub
        
        Private Sub OnEkycIRResponseOperationCompleted(ByVal arg As Object)
            ' Without an EkycIRResponseCompleted handler, the outcome of the async call is not
            ' reported anywhere.
            If (Not (Me.EkycIRResponseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent EkycIRResponseCompleted(Me, New EkycIRResponseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The base class matches the pending call by the userState object given to the async
        ''' method, so only a call started with a non-Nothing state can be singled out here.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Host LOCALHOST with port 5000 gives True. Localhost with no port falls back to the
        ''' scheme default, 80 for http, and gives False. A loopback IP address on port 5000 also
        ''' gives False, because only the host name is compared.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' Nothing is rejected before parsing, since the Uri constructor would throw on it.
                Return false
            End If
            ' A relative or malformed string throws from the Uri constructor rather than returning
            ' False.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub RequestTokenCompletedEventHandler(ByVal sender As Object, ByVal e As RequestTokenCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub GenerateDataRequestCompletedEventHandler(ByVal sender As Object, ByVal e As GenerateDataRequestCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub EkycIRResponseCompletedEventHandler(ByVal sender As Object, ByVal e As EkycIRResponseCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RequestTokenCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Reply parts copied from the base completion arguments, with element 0 holding the string
        ''' the service returned.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only this assembly builds these args, which the completion callback does from
        ''' InvokeCompletedEventArgs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' When the call failed, this throws a TargetInvocationException wrapping Error,
                ' and when it was cancelled, an InvalidOperationException, so results(0) is read
                ' only after a success.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GenerateDataRequestCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' The error, cancellation flag and user state go to the base class, which exposes them as
        ''' Error, Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Reading Result after a failed or cancelled call throws instead of returning
                ' Nothing, so handlers should check Error or Cancelled first.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class EkycIRResponseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Same shape as the other completion args: the base class keeps the status, and this class
        ''' keeps only the reply array.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws for a failed or cancelled call, so the cast below runs only when a reply
                ' exists.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace
