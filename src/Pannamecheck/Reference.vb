' Calls one remote SOAP operation, Getdetails, which sends three strings and gets back one string,
' either as a blocking call or as an event-based asynchronous call. The constructor takes the
' endpoint from application settings. The Url and UseDefaultCredentials properties share one flag.
' Default credentials are switched on automatically for a localhost endpoint on port 1024 or
' higher, and are switched off again when the URL moves elsewhere, unless a caller set them
' deliberately. Asynchronous replies pass from InvokeAsync through a cached callback into the
' GetdetailsCompleted event, whose argument object either yields the string or rethrows the
' failure.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pannamecheck

    ''' <summary>
    ''' Each public call serializes its arguments into a SOAP request against the ServiceSoap
    ''' binding, and the inherited protocol class does the HTTP transport and fault handling.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Created on the first asynchronous call and reused after that, so every asynchronous
        ''' Getdetails call completes through the same delegate.
        ''' </summary>
        Private GetdetailsOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' While this is False, the Url setter may turn default credentials off when the endpoint
        ''' leaves localhost; once it is True, credential settings survive URL changes.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        Public Sub New()
            MyBase.New
            ' This goes through the shadowing Url setter, and MyBase.Url is still Nothing at this
            ' point, so the setter's local test on the old URL fails and credentials are left
            ' alone.
            Me.Url = My.MySettings.Default.ValneTia_Pannamecheck_Service
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' This must come after the line above, because the UseDefaultCredentials setter
                ' marks the choice as explicit; resetting the flag records that the choice was
                ' automatic and may be undone by the Url setter.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a remote endpoint the current credential setting counts as deliberate, so
                ' later URL changes never alter it.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' The old URL is tested before it is replaced. For example, moving from localhost
                ' port 8080 to another host turns credentials off, while moving between two
                ' localhost:8080 addresses keeps them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly, so the explicit flag stays False.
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
                ' Any assignment, even one that keeps the current value, pins the setting against
                ' the Url setter.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        Public Event GetdetailsCompleted As GetdetailsCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Getdetails", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Getdetails(ByVal StrFund As String, ByVal aname As String, ByVal PANNumber As String) As String
            ' The argument order must match the operation's parameter order. The wrapped response
            ' carries one element, the returned string. The calling thread blocks until the reply
            ' arrives, and a SOAP fault surfaces as an exception.
            Dim results() As Object = Me.Invoke("Getdetails", New Object() {StrFund, aname, PANNumber})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub GetdetailsAsync(ByVal StrFund As String, ByVal aname As String, ByVal PANNumber As String)
            Me.GetdetailsAsync(StrFund, aname, PANNumber, Nothing)
        End Sub

        Public Overloads Sub GetdetailsAsync(ByVal StrFund As String, ByVal aname As String, ByVal PANNumber As String, ByVal userState As Object)
            If (Me.GetdetailsOperationCompleted Is Nothing) Then
                Me.GetdetailsOperationCompleted = AddressOf Me.OnGetdetailsOperationCompleted
            End If
            ' Returns at once. Completion is reported later through the cached callback, and
            ' userState travels with the call so that replies can be matched to requests.
            Me.InvokeAsync("Getdetails", New Object() {StrFund, aname, PANNumber}, Me.GetdetailsOperationCompleted, userState)
        End Sub

        Private Sub OnGetdetailsOperationCompleted(ByVal arg As Object)
            ' No event argument object is built when nobody has subscribed, so the result of an
            ' unobserved call is dropped.
            If (Not (Me.GetdetailsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetdetailsCompleted(Me, New GetdetailsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Cancels the pending asynchronous call that was started with the same userState object.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub

        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Only a host of localhost, compared ignoring case, on port 1024 or above counts: port
            ' 8080 gives True, and the default port 80 gives False. A relative or malformed URL
            ' makes the Uri constructor throw.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub GetdetailsCompletedEventHandler(ByVal sender As Object, ByVal e As GetdetailsCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetdetailsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Keeps the raw result array untouched until Result is read.
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' Throws when the call failed or was cancelled, so results(0) is only read after a
                ' successful reply.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

End Namespace
