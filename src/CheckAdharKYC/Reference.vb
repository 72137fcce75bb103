' Holds the client side of a SOAP web service and the event-argument types that its asynchronous
' calls hand to their handlers. Each operation on the Clients class comes three ways: a blocking
' method, two asynchronous overloads, and a private callback. The callback turns the raw
' InvokeCompletedEventArgs into a typed completed-event argument and raises the matching event.
' Every event-argument class keeps the raw results array and exposes only element 0, cast to a
' typed result, after rethrowing any stored error or cancellation. The shadowed Url and
' UseDefaultCredentials properties share one flag. That flag decides whether default credentials
' are switched off when the endpoint moves from a local high-port host to another host.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CheckAdharKYC
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class geteKYCInfowithOTPCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results array from the SOAP invocation. The Result property reads only element 0, so
        ''' any further elements are ignored.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly builds these. Error, cancellation and user state
        ''' go to the base class, so RaiseExceptionIfNecessary can act on them later.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As GeteKYCResponse
            Get
                ' Throws a TargetInvocationException wrapping Error if the call failed, or an
                ' InvalidOperationException if it was cancelled, so a failed call never reaches
                ' the cast below.
                Me.RaiseExceptionIfNecessary
                ' If element 0 is not a GeteKYCResponse, CType throws InvalidCastException. A
                ' Nothing element comes back as Nothing.
                Return CType(Me.results(0),GeteKYCResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class validateFPCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same layout as the class above. Only element 0 is ever read.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Error and cancellation are stored in the base class and checked again when Result is
            ' read.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ValidateResponse
            Get
                ' A stored error or cancellation is rethrown here rather than at construction
                ' time, so handlers can check Error or Cancelled first without an exception.
                Me.RaiseExceptionIfNecessary
                ' Element 0 is cast to ValidateResponse, and a mismatched type throws
                ' InvalidCastException.
                Return CType(Me.results(0),ValidateResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class validatewithAllCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Results array as received. Its length is never checked, so an empty array makes Result
        ''' throw IndexOutOfRangeException.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ValidateResponse
            Get
                ' Throws before any access to results if the asynchronous call failed or was
                ' cancelled.
                Me.RaiseExceptionIfNecessary
                ' Element 0 is cast to ValidateResponse.
                Return CType(Me.results(0),ValidateResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class validateIRISCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results kept unparsed until Result is read.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ValidateResponse
            Get
                ' Failure or cancellation surfaces here as an exception, not as a Nothing result.
                Me.RaiseExceptionIfNecessary
                ' Element 0 is cast to ValidateResponse.
                Return CType(Me.results(0),ValidateResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class validateOTPCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results kept for the Result property.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ValidateResponse
            Get
                ' Rethrows a stored error or cancellation before reading results.
                Me.RaiseExceptionIfNecessary
                ' Element 0 is cast to ValidateResponse.
                Return CType(Me.results(0),ValidateResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class validateUIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results kept for the Result property.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ValidateResponse
            Get
                ' Rethrows a stored error or cancellation before reading results.
                Me.RaiseExceptionIfNecessary
                ' Element 0 is cast to ValidateResponse.
                Return CType(Me.results(0),ValidateResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class geteKYCInfowithFPCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results kept for the Result property.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As GeteKYCResponse
            Get
                ' Rethrows a stored error or cancellation before reading results.
                Me.RaiseExceptionIfNecessary
                ' Element 0 is cast to GeteKYCResponse, the same result type as the OTP variant
                ' above.
                Return CType(Me.results(0),GeteKYCResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class generateOTPCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results kept for the Result property.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ValidateResponse
            Get
                ' Rethrows a stored error or cancellation before reading results.
                Me.RaiseExceptionIfNecessary
                ' Element 0 is cast to ValidateResponse.
                Return CType(Me.results(0),ValidateResponse)
            End Get
        End Property
    End Class
    
End Namespace

Namespace checkeKYC
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ClientsSoap", [Namespace]:="http://tempuri.org/"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Clients
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion delegate, created on the first asynchronous call and reused for every later
        ''' call of the same operation.
        ''' </summary>
        Private RequestTokenOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GenerateDataRequestOperationCompleted As System.Threading.SendOrPostCallback
        
        Private EkycIRResponseOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once credentials are deemed chosen, either by the caller through the shadowed
        ''' setter or by the constructor for a non-local URL. While it is False, the Url setter may
        ''' turn default credentials off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Assigned through the shadowed Url setter, so the credential rule in that setter
            ' already applies during construction.
            Me.Url = My.MySettings.Default.ValneTia_checkeKYC_Clients
            ' A local host on port 1024 or above gets default credentials. The flag is set to
            ' False afterwards because assigning the shadowed UseDefaultCredentials property sets
            ' it to True.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any other URL, the flag is set so the Url setter never clears credentials
                ' automatically.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Credentials are cleared only when all three conditions hold: the current URL is
                ' local, the caller never set credentials, and the new URL is not local. For
                ' example, moving from localhost on port 8080 to a remote host turns them off.
                ' Moving from one localhost port to another leaves them on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Sets the base property directly, so the flag stays False and later URL
                    ' changes keep following the same rule.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Stored only after the check, because the check must see the old URL in
                ' MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Writes to the base class first, then marks the choice as explicit.
                MyBase.UseDefaultCredentials = value
                ' Any explicit set marks the choice, even one that repeats the current value, so
                ' the Url setter stops overriding it from then on.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event RequestTokenCompleted As RequestTokenCompletedEventHandler
        
        '''<remarks/>
        Public Event GenerateDataRequestCompleted As GenerateDataRequestCompletedEventHandler
        
        '''<remarks/>
        Public Event EkycIRResponseCompleted As EkycIRResponseCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RequestToken", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RequestToken(ByVal TransactionID As String, ByVal PassKey As String) As String
            ' Invoke serializes the arguments in this exact order as the wrapped literal request
            ' described by the attribute above, and blocks until the reply arrives. A SOAP fault
            ' is thrown as an exception. The return value lands at index 0.
            Dim results() As Object = Me.Invoke("RequestToken", New Object() {TransactionID, PassKey})
            ' A Nothing return value passes through as Nothing, and a non-string value throws
            ' InvalidCastException.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RequestTokenAsync(ByVal TransactionID As String, ByVal PassKey As String)
            ' Passes Nothing as user state, so this call cannot be told apart from other calls
            ' made with Nothing and cannot be cancelled on its own.
            Me.RequestTokenAsync(TransactionID, PassKey, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RequestTokenAsync(ByVal TransactionID As String, ByVal PassKey As String, ByVal userState As Object)
            ' Creates the delegate lazily, so every call shares one instance.
            If (Me.RequestTokenOperationCompleted Is Nothing) Then
                Me.RequestTokenOperationCompleted = AddressOf Me.OnRequestTokenOperationCompleted
            End If
            ' Returns at once. The callback runs when the call completes, and userState travels
            ' through to the event arguments and is the key that CancelAsync takes.
            Me.InvokeAsync("RequestToken", New Object() {TransactionID, PassKey}, Me.RequestTokenOperationCompleted, userState)
        End Sub
        
        Private Sub OnRequestTokenOperationCompleted(ByVal arg As Object)
            ' RequestTokenCompletedEvent is the backing field Visual Basic creates for the event.
            ' It is Nothing when no handler is attached, and the completion is then dropped
            ' without notice.
            If (Not (Me.RequestTokenCompletedEvent) Is Nothing) Then
                ' InvokeAsync always hands its callback an InvokeCompletedEventArgs, so this cast
                ' holds.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Errors and cancellation are not thrown here. They travel inside the event
                ' arguments until the handler reads Result.
                RaiseEvent RequestTokenCompleted(Me, New RequestTokenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GenerateDataRequest", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GenerateDataRequest(ByVal UserID As String, ByVal Aadhar As String, ByVal AgencyCode As Integer, ByVal AgencyTransactionID As String, ByVal Pan As String, ByVal PanName As String, ByVal Mobile As String, ByVal EmailID As String, ByVal Token As String) As String
            ' The nine values must keep this order to match the operation's parameter list.
            ' AgencyCode is sent as an integer, and the rest are sent as strings.
            Dim results() As Object = Me.Invoke("GenerateDataRequest", New Object() {UserID, Aadhar, AgencyCode, AgencyTransactionID, Pan, PanName, Mobile, EmailID, Token})
            ' The service's reply comes back as a single string at index 0.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GenerateDataRequestAsync(ByVal UserID As String, ByVal Aadhar As String, ByVal AgencyCode As Integer, ByVal AgencyTransactionID As String, ByVal Pan As String, ByVal PanName As String, ByVal Mobile As String, ByVal EmailID As String, ByVal Token As String)
            ' Forwards with a user state of Nothing.
            Me.GenerateDataRequestAsync(UserID, Aadhar, AgencyCode, AgencyTransactionID, Pan, PanName, Mobile, EmailID, Token, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GenerateDataRequestAsync(ByVal UserID As String, ByVal Aadhar As String, ByVal AgencyCode As Integer, ByVal AgencyTransactionID As String, ByVal Pan As String, ByVal PanName As String, ByVal Mobile As String, ByVal EmailID As String, ByVal Token As String, ByVal userState As Object)
            ' Same lazy delegate set-up as for RequestToken.
            If (Me.GenerateDataRequestOperationCompleted Is Nothing) Then
                Me.GenerateDataRequestOperationCompleted = AddressOf Me.OnGenerateDataRequestOperationCompleted
            End If
            ' The argument array is built the same way as in the blocking call, so both paths send
            ' identical requests.
            Me.InvokeAsync("GenerateDataRequest", New Object() {UserID, Aadhar, AgencyCode, AgencyTransactionID, Pan, PanName, Mobile, EmailID, Token}, Me.GenerateDataRequestOperationCompleted, userState)
        End Sub
        
        Private Sub OnGenerateDataRequestOperationCompleted(ByVal arg As Object)
            ' The event is raised only when a handler is attached.
            If (Not (Me.GenerateDataRequestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The handler receives the reply string through Result.
                RaiseEvent GenerateDataRequestCompleted(Me, New GenerateDataRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/EkycIRResponse", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function EkycIRResponse(ByVal POScode As String, ByVal TransactionID As String, ByVal Username As String, ByVal EncryptPassKey As String) As String
            ' Sends the four values in this order and blocks until the reply string arrives.
            Dim results() As Object = Me.Invoke("EkycIRResponse", New Object() {POScode, TransactionID, Username, EncryptPassKey})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub EkycIRResponseAsync(ByVal POScode As String, ByVal TransactionID As String, ByVal Username As String, ByVal EncryptPassKey As String)
            ' Forwards with a user state of Nothing.
            Me.EkycIRResponseAsync(POScode, TransactionID, Username, EncryptPassKey, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub EkycIRResponseAsync(ByVal POScode As String, ByVal TransactionID As String, ByVal Username As String, ByVal EncryptPassKey As String, ByVal userState As Object)
            ' Same lazy delegate set-up as for the other operations.
            If (Me.EkycIRResponseOperationCompleted Is Nothing) Then
                Me.EkycIRResponseOperationCompleted = AddressOf Me.OnEkycIRResponseOperationCompleted
            End If
            ' Returns at once, and completion is reported through EkycIRResponseCompleted.
            Me.InvokeAsync("EkycIRResponse", New Object() {POScode, TransactionID, Username, EncryptPassKey}, Me.EkycIRResponseOperationCompleted, userState)
        End Sub
        
        Private Sub OnEkycIRResponseOperationCompleted(ByVal arg As Object)
            ' The event is raised only when a handler is attached.
            If (Not (Me.EkycIRResponseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the raw results and status for the handler.
                RaiseEvent EkycIRResponseCompleted(Me, New EkycIRResponseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Forwards to the base class. A cancelled call then completes with Cancelled set, and
            ' reading Result throws.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Used by the constructor and the Url setter to decide the credential rule.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or the String.Empty instance returns False without parsing.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' New Uri throws UriFormatException for relative or malformed strings, so such a URL
            ' makes the constructor or the Url setter throw.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Requires a port of 1024 or above and a host name equal to localhost, ignoring case.
            ' For example, LOCALHOST on port 8080 passes, while localhost on port 80 or a numeric
            ' loopback address fails.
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
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RequestTokenCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results from the RequestToken call. Only element 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built by the client's completion callback from InvokeCompletedEventArgs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Rethrows a stored error or cancellation before reading results.
                Me.RaiseExceptionIfNecessary
                ' The token reply is returned as a string.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GenerateDataRequestCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results from the GenerateDataRequest call.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Error and cancellation are kept for the base class to check later.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Rethrows a stored error or cancellation before reading results.
                Me.RaiseExceptionIfNecessary
                ' The reply string is taken from element 0.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class EkycIRResponseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results from the EkycIRResponse call.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Error and cancellation are kept for the base class to check later.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Rethrows a stored error or cancellation before reading results.
                Me.RaiseExceptionIfNecessary
                ' The reply string is taken from element 0, and a non-string value throws
                ' InvalidCastException.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
End Namespace
