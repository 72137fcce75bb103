' A SOAP client for a remote service with two operations, GetARNDetails and GetARNDetailsNew, each
' sending the same six strings and returning one XmlNode. Synchronous calls go straight through
' Invoke. Asynchronous calls go through InvokeAsync with a cached callback, which raises a
' completed event carrying an event-args object that wraps the results array. The shadowed Url and
' UseDefaultCredentials properties share the useDefaultCredentialsSetExplicitly flag. The flag
' decides whether moving away from a localhost endpoint should switch default credentials back
' off.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace EVSAVIK

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Web.Services.WebServiceBindingAttribute(Name:="ARNDetailSoap", [Namespace]:="http://tempuri.org/")> _
    Public Class ARNDetail
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Built on first use by the seven-argument async overload and reused after that, so every
        ''' GetARNDetails async call shares one callback instance.
        ''' </summary>
        Private GetARNDetailsOperationCompleted As System.Threading.SendOrPostCallback

        Private GetARNDetailsNewOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' True once the caller has chosen a credentials setting, or when the endpoint was not
        ''' local at construction; while true, the Url setter leaves credentials alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        Public Sub New()
            MyBase.New
            ' This assignment goes through the shadowed Url setter below, not straight to the base
            ' property.
            Me.Url = My.MySettings.Default.ValneTia_EVSAVIK_ARNDetail
            If (Me.IsLocalFileSystemWebService(Me.Url) = True) Then
                ' The shadowed setter used here also sets the flag to True, so the next line must
                ' run after it to mark this as an automatic choice rather than an explicit one.
                Me.UseDefaultCredentials = True
                Me.useDefaultCredentialsSetExplicitly = False
            Else
                ' With a non-local endpoint no credentials were switched on automatically, so
                ' there is nothing for the Url setter to undo later.
                Me.useDefaultCredentialsSetExplicitly = True
            End If
        End Sub

        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set(value As String)
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = True) _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = False)) _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = False)) Then
                    MyBase.UseDefaultCredentials = False
                End If
                MyBase.Url = value
            End Set
        End Property

        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set(value As Boolean)
                MyBase.UseDefaultCredentials = value
                ' Marking the choice as explicit stops later Url changes from overriding it.
                Me.useDefaultCredentialsSetExplicitly = True
            End Set
        End Property

        Public Event GetARNDetailsCompleted As GetARNDetailsCompletedEventHandler

        Public Event GetARNDetailsNewCompleted As GetARNDetailsNewCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetARNDetails", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetARNDetails(ByVal APP_USER_NAME As String, ByVal APP_PWD As String, ByVal ARN_NUMBER As String, ByVal PAN As String, ByVal EMAIL As String, ByVal MOBILE_NO As String) As System.Xml.XmlNode
            ' The array order must match the method's parameter order, because Invoke serializes
            ' the values positionally into the wrapped request. Element 0 holds the service's
            ' return value.
            Dim results() As Object = Me.Invoke("GetARNDetails", New Object() {APP_USER_NAME, APP_PWD, ARN_NUMBER, PAN, EMAIL, MOBILE_NO})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        Public Overloads Sub GetARNDetailsAsync(ByVal APP_USER_NAME As String, ByVal APP_PWD As String, ByVal ARN_NUMBER As String, ByVal PAN As String, ByVal EMAIL As String, ByVal MOBILE_NO As String)
            Me.GetARNDetailsAsync(APP_USER_NAME, APP_PWD, ARN_NUMBER, PAN, EMAIL, MOBILE_NO, Nothing)
        End Sub

        Public Overloads Sub GetARNDetailsAsync(ByVal APP_USER_NAME As String, ByVal APP_PWD As String, ByVal ARN_NUMBER As String, ByVal PAN As String, ByVal EMAIL As String, ByVal MOBILE_NO As String, ByVal userState As Object)
            If (Me.GetARNDetailsOperationCompleted Is Nothing) Then
                Me.GetARNDetailsOperationCompleted = AddressOf Me.OnGetARNDetailsOperationCompleted
            End If
            ' Returns without waiting; the outcome arrives through
            ' OnGetARNDetailsOperationCompleted, and userState is passed back in the event args so
            ' the caller can tell overlapping calls apart.
            Me.InvokeAsync("GetARNDetails", New Object() {APP_USER_NAME, APP_PWD, ARN_NUMBER, PAN, EMAIL, MOBILE_NO}, Me.GetARNDetailsOperationCompleted, userState)
        End Sub

        Private Sub OnGetARNDetailsOperationCompleted(ByVal arg As Object)
            ' GetARNDetailsCompletedEvent is the event's implicit backing field; when nobody has
            ' subscribed, the result is dropped without building an args object.
            If (Not (Me.GetARNDetailsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetARNDetailsCompleted(Me, New GetARNDetailsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetARNDetailsNew", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetARNDetailsNew(ByVal APP_USER_NAME As String, ByVal APP_PWD As String, ByVal ARN_NUMBER As String, ByVal PAN As String, ByVal EMAIL As String, ByVal MOBILE_NO As String) As System.Xml.XmlNode
            ' Same shape as GetARNDetails except for the operation name and SOAP action, so both
            ' calls change together if the parameter list changes.
            Dim results() As Object = Me.Invoke("GetARNDetailsNew", New Object() {APP_USER_NAME, APP_PWD, ARN_NUMBER, PAN, EMAIL, MOBILE_NO})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        Public Overloads Sub GetARNDetailsNewAsync(ByVal APP_USER_NAME As String, ByVal APP_PWD As String, ByVal ARN_NUMBER As String, ByVal PAN As String, ByVal EMAIL As String, ByVal MOBILE_NO As String)
            Me.GetARNDetailsNewAsync(APP_USER_NAME, APP_PWD, ARN_NUMBER, PAN, EMAIL, MOBILE_NO, Nothing)
        End Sub

        Public Overloads Sub GetARNDetailsNewAsync(ByVal APP_USER_NAME As String, ByVal APP_PWD As String, ByVal ARN_NUMBER As String, ByVal PAN As String, ByVal EMAIL As String, ByVal MOBILE_NO As String, ByVal userState As Object)
            If (Me.GetARNDetailsNewOperationCompleted Is Nothing) Then
                Me.GetARNDetailsNewOperationCompleted = AddressOf Me.OnGetARNDetailsNewOperationCompleted
            End If
            Me.InvokeAsync("GetARNDetailsNew", New Object() {APP_USER_NAME, APP_PWD, ARN_NUMBER, PAN, EMAIL, MOBILE_NO}, Me.GetARNDetailsNewOperationCompleted, userState)
        End Sub

        Private Sub OnGetARNDetailsNewOperationCompleted(ByVal arg As Object)
            ' The same no-subscriber check as the first operation, applied to the
            ' GetARNDetailsNewCompleted event.
            If (Not (Me.GetARNDetailsNewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetARNDetailsNewCompleted(Me, New GetARNDetailsNewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Passing the userState given to an async call cancels that pending call, which then
        ''' completes with Cancelled set.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub

        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing) _
                        OrElse (url Is String.Empty)) Then
                Return False
            End If
            ' A relative or malformed URL makes the Uri constructor throw, so callers of the Url
            ' setter can see that exception.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024) _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return True
            End If
            Return False
        End Function
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub GetARNDetailsCompletedEventHandler(ByVal sender As Object, ByVal e As GetARNDetailsCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub GetARNDetailsNewCompletedEventHandler(ByVal sender As Object, ByVal e As GetARNDetailsNewCompletedEventArgs)

    ''' <summary>
    ''' Passed to GetARNDetailsCompleted handlers; it carries the raw results array plus the error,
    ''' cancellation flag and user state from the async call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetARNDetailsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' The array that InvokeAsync produced; only element 0 is read, as the XmlNode reply.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                ' Throws when the call failed or was cancelled, so handlers should check Error and
                ' Cancelled before reading Result.
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), System.Xml.XmlNode)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The args type for GetARNDetailsNewCompleted, with the same layout and Result rules as
    ''' GetARNDetailsCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetARNDetailsNewCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                ' As with the other args type, reading Result after a failed or cancelled call
                ' throws instead of returning a node.
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), System.Xml.XmlNode)
            End Get
        End Property
    End Class

End Namespace
