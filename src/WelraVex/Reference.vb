' Calls two remote SOAP operations that return a statement as bytes: one sends eleven values, and
' the other sends the same eleven followed by a password. Each operation can be called blocking or
' through an Async method whose reply arrives later as an event. The constructor reads the
' endpoint from application settings. The Url and UseDefaultCredentials properties share a flag,
' so default credentials that were turned on automatically for a localhost endpoint on port 1024
' or higher are turned off when the URL moves away. Credentials that a caller set explicitly are
' kept. Each operation keeps its own lazily created callback delegate, event and result-argument
' class, and the response bytes are decoded from base64 by the XML serializer.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WelraVex

    ''' <summary>
    ''' Each public operation packs its arguments in parameter order, and the inherited SOAP client
    ''' protocol sends them to the endpoint held in Url.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Created lazily by the first PrintAccountStatementAsync call, then shared by every later
        ''' call of that operation.
        ''' </summary>
        Private PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' The same lazily created callback, for the password variant, kept apart so that each
        ''' operation raises its own event.
        ''' </summary>
        Private PrintAccountStatementwithpasswordOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' False only when the constructor turned on default credentials for a local endpoint. Any
        ''' explicit assignment through UseDefaultCredentials sets it to True permanently.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        Public Sub New()
            MyBase.New
            ' Passes through the shadowing Url setter while MyBase.Url is still Nothing, so the
            ' credential rule in the setter cannot fire yet.
            Me.Url = My.MySettings.Default.ValneTia_WelraVex_Service
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This setter marks the choice as explicit, which is why the next line must come
                ' after it to restore False.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A remote endpoint leaves credentials at their current value and treats that
                ' value as deliberate.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' The test reads the outgoing URL before MyBase.Url is overwritten. For example,
                ' switching from localhost:8080 to a remote host with the flag still False turns
                ' default credentials off.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Bypasses the shadowed setter, so the flag stays False and a later return to
                    ' localhost is not marked explicit.
                    MyBase.UseDefaultCredentials = false
                End If
                ' This assignment happens in every case, whether or not credentials changed.
                MyBase.Url = value
            End Set
        End Property

        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' From this point on, Url changes leave credentials as the caller set them.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        ''' <summary>
        ''' Raised once for each completed PrintAccountStatementAsync call, but only when a handler
        ''' is attached at completion time.
        ''' </summary>
        Public Event PrintAccountStatementCompleted As PrintAccountStatementCompletedEventHandler

        ''' <summary>
        ''' The matching event for the password variant, with its own argument type.
        ''' </summary>
        Public Event PrintAccountStatementwithpasswordCompleted As PrintAccountStatementwithpasswordCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PrintAccountStatement", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PrintAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal Langauge As Integer) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The eleven values are sent in this exact order, including sAcno and RefNo as Double,
            ' StmtFrom, StmtType and Langauge as Integer, and FlagLogo as Boolean. The single
            ' wrapped return element is decoded from base64 into bytes. This call blocks until the
            ' reply arrives, and a SOAP fault is thrown.
            Dim results() As Object = Me.Invoke("PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Langauge})
            Return CType(results(0),Byte())
        End Function

        Public Overloads Sub PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal Langauge As Integer)
            ' Passes Nothing as userState, so completions of calls made this way all carry the
            ' same state.
            Me.PrintAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Langauge, Nothing)
        End Sub

        Public Overloads Sub PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal Langauge As Integer, ByVal userState As Object)
            If (Me.PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.PrintAccountStatementOperationCompleted = AddressOf Me.OnPrintAccountStatementOperationCompleted
            End If
            ' Returns without waiting. The caller's userState travels with the request and comes
            ' back in the event arguments, and CancelAsync matches calls by the same object.
            Me.InvokeAsync("PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Langauge}, Me.PrintAccountStatementOperationCompleted, userState)
        End Sub

        Private Sub OnPrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' With no subscriber the completion is ignored, and no argument object is built.
            If (Not (Me.PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, error, cancellation and userState are passed on unchanged; any
                ' exception from the call is only thrown when the handler reads Result.
                RaiseEvent PrintAccountStatementCompleted(Me, New PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PrintAccountStatementwithpassword", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PrintAccountStatementwithpassword(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal Langauge As Integer, ByVal Password As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The same parameters as PrintAccountStatement, with Password appended as the twelfth
            ' element, and the order must match the service's parameter list. The response is
            ' decoded into bytes in the same way.
            Dim results() As Object = Me.Invoke("PrintAccountStatementwithpassword", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Langauge, Password})
            Return CType(results(0),Byte())
        End Function

        Public Overloads Sub PrintAccountStatementwithpasswordAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal Langauge As Integer, ByVal Password As String)
            ' The state-free overload, which supplies Nothing for userState.
            Me.PrintAccountStatementwithpasswordAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Langauge, Password, Nothing)
        End Sub

        Public Overloads Sub PrintAccountStatementwithpasswordAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal Langauge As Integer, ByVal Password As String, ByVal userState As Object)
            If (Me.PrintAccountStatementwithpasswordOperationCompleted Is Nothing) Then
                Me.PrintAccountStatementwithpasswordOperationCompleted = AddressOf Me.OnPrintAccountStatementwithpasswordOperationCompleted
            End If
            ' The request starts on the base class's asynchronous path, and its completion runs
            ' through the callback cached above.
            Me.InvokeAsync("PrintAccountStatementwithpassword", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Langauge, Password}, Me.PrintAccountStatementwithpasswordOperationCompleted, userState)
        End Sub

        Private Sub OnPrintAccountStatementwithpasswordOperationCompleted(ByVal arg As Object)
            ' Only raises the password variant's event when at least one handler is attached.
            If (Not (Me.PrintAccountStatementwithpasswordCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PrintAccountStatementwithpasswordCompleted(Me, New PrintAccountStatementwithpasswordCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels whichever pending call of either operation was started with this userState
            ' object.
            MyBase.CancelAsync(userState)
        End Sub

        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            ' True only for localhost, matched ignoring case, on port 1024 or above:
            ' localhost:8080 gives True, and localhost on default port 80 gives False. A URL that
            ' Uri cannot parse throws here.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub PrintAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As PrintAccountStatementCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub PrintAccountStatementwithpasswordCompletedEventHandler(ByVal sender As Object, ByVal e As PrintAccountStatementwithpasswordCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PrintAccountStatementCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' The raw result array from the completed call; element 0 holds the decoded statement
        ''' bytes.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                ' Reached only after the base class has confirmed there was no error and no
                ' cancellation, because otherwise RaiseExceptionIfNecessary throws first.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PrintAccountStatementwithpasswordCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' The result array from the password variant; like the other class, it is read only
        ''' through Result.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                ' Rethrows a failure or cancellation before casting, so a failed call never yields
                ' a partial byte array here.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class

End Namespace
