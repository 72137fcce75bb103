' Calls a remote SOAP service over HTTP to get account statements, each returned as a byte array
' decoded from base64 in the response. Each operation comes as a blocking call and as a pair of
' Async overloads. The Async overloads hand a cached callback to the base InvokeAsync, and that
' callback raises the matching Completed event. The constructor, the shadowed Url and
' UseDefaultCredentials properties and IsLocalFileSystemWebService share one flag. Together they
' decide whether a localhost endpoint gets the process's default credentials, and they withdraw
' those credentials when the proxy is later pointed somewhere else.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Solderelmfsoa
    
    ''' <summary>
    ''' The binding name and namespace given here, together with each method's SOAP action, must
    ''' match the service's description, or the server will not recognise the requests. Behaviour
    ''' common to all operations, such as timeouts, proxy settings and cookies, comes from the
    ''' SoapHttpClientProtocol base class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AccountStatementServiceSoap", [Namespace]:="http://tempuri.org/AcstWebService/AccountStatementService")>  _
    Public Class AccountStatementService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Holds the completion callback for the Print_AccountStatement Async calls. It is created
        ''' on the first Async call and reused by later ones, so each call avoids a new delegate.
        ''' The other OperationCompleted fields below work the same way for their own operations.
        ''' </summary>
        Private Print_AccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        Private INLAND_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Dormant_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UTISpecialSOAs_PrintOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SpecialSOAs_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PANBAsed_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RcinformationPrintAccountStatement_taskOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Print_AccountStatementStreamOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once credentials were chosen on purpose, either through the shadowed
        ''' UseDefaultCredentials setter or because the first URL was not local. While it is False,
        ''' moving the Url from a local endpoint to a remote one turns default credentials off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Reads the endpoint from the application's settings and assigns it through the shadowed
        ''' Url setter. At that moment the flag is still False, so the setter clears credentials
        ''' only if the base Url was already a local address.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.ValneTia_Solderelmfsoa_AccountStatementService
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Going through the shadowed setter also sets the flag to True, so the next line
                ' must come after this one. Otherwise the local default would look like an
                ' explicit choice and would never be undone.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local starting URL, later Url changes never touch
                ' UseDefaultCredentials; only the caller decides.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows, not Overrides, so this logic runs only when the proxy is used through this
        ''' class's type. Code holding it as a SoapHttpClientProtocol sets the base Url directly and
        ''' skips the credential reset.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes through MyBase so that the flag stays False. A later return to a
                    ' local URL and a move away again is then still handled the same way.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Assigned only after the test, because the test reads the old value from
                ' MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any write through this property, True or False, marks the choice as explicit. From then
        ''' on the Url setter no longer changes credentials.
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
        ''' Raised on completion of Print_AccountStatementAsync, with the result, error,
        ''' cancellation state and userState of that call. The other Completed events below follow
        ''' the same pattern for their own operations.
        ''' </summary>
        Public Event Print_AccountStatementCompleted As Print_AccountStatementCompletedEventHandler
        
        Public Event INLAND_PrintAccountStatementCompleted As INLAND_PrintAccountStatementCompletedEventHandler
        
        Public Event Dormant_PrintAccountStatementCompleted As Dormant_PrintAccountStatementCompletedEventHandler
        
        Public Event UTISpecialSOAs_PrintCompleted As UTISpecialSOAs_PrintCompletedEventHandler
        
        Public Event SpecialSOAs_PrintAccountStatementCompleted As SpecialSOAs_PrintAccountStatementCompletedEventHandler
        
        Public Event PANBAsed_PrintAccountStatementCompleted As PANBAsed_PrintAccountStatementCompletedEventHandler
        
        Public Event RcinformationPrintAccountStatement_taskCompleted As RcinformationPrintAccountStatement_taskCompletedEventHandler
        
        Public Event Print_AccountStatementStreamCompleted As Print_AccountStatementStreamCompletedEventHandler
        
        ''' <summary>
        ''' Sends 14 values in the order listed, which must match the order of elements the service
        ''' expects in the wrapped request. StmtFrom and LanguageType are enum types, so they go out
        ''' as member names, not numbers. ToDate is passed as a plain string; no date formatting
        ''' happens here, so the caller must supply the form the service expects.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Print_AccountStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Print_AccountStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As StatementFrom, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal LicTermFlag As Boolean, ByVal LanguageType As LangType, ByVal DetailFlag As Boolean, ByVal pwd As String, ByVal Scheme As String, ByVal Plan As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Blocks until the response arrives. A SOAP fault from the server surfaces as an
            ' exception thrown by Invoke rather than as a return value.
            Dim results() As Object = Me.Invoke("Print_AccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, LicTermFlag, LanguageType, DetailFlag, pwd, Scheme, Plan})
            ' With the wrapped parameter style the response holds one return element, so the
            ' decoded bytes are at index 0.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState. A call started this way cannot be told apart from others in
        ''' the Completed event, or targeted by CancelAsync.
        ''' </summary>
        Public Overloads Sub Print_AccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As StatementFrom, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal LicTermFlag As Boolean, ByVal LanguageType As LangType, ByVal DetailFlag As Boolean, ByVal pwd As String, ByVal Scheme As String, ByVal Plan As String)
            Me.Print_AccountStatementAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, LicTermFlag, LanguageType, DetailFlag, pwd, Scheme, Plan, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once. The result arrives later through Print_AccountStatementCompleted,
        ''' raised via the callback passed to InvokeAsync. userState is handed back in the event
        ''' arguments and is also the key CancelAsync uses to find this call.
        ''' </summary>
        Public Overloads Sub Print_AccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As StatementFrom, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal LicTermFlag As Boolean, ByVal LanguageType As LangType, ByVal DetailFlag As Boolean, ByVal pwd As String, ByVal Scheme As String, ByVal Plan As String, ByVal userState As Object)
            ' The callback is created lazily. This is a plain check with no lock, so two threads
            ' starting the first call together may each create one; either delegate works the
            ' same.
            If (Me.Print_AccountStatementOperationCompleted Is Nothing) Then
                Me.Print_AccountStatementOperationCompleted = AddressOf Me.OnPrint_AccountStatementOperationCompleted
            End If
            ' The parameter array here must stay identical to the one in the blocking
            ' Print_AccountStatement method, or the two ways of calling would send different
            ' requests.
            Me.InvokeAsync("Print_AccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, LicTermFlag, LanguageType, DetailFlag, pwd, Scheme, Plan}, Me.Print_AccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Invoked through the SendOrPostCallback when the call finishes, on the synchronization
        ''' context captured when InvokeAsync started, for example a UI thread. arg is always the
        ''' base class's InvokeCompletedEventArgs.
        ''' </summary>
        Private Sub OnPrint_AccountStatementOperationCompleted(ByVal arg As Object)
            ' Tests the event's hidden backing delegate. RaiseEvent already does nothing with no
            ' handlers, so this test only skips the cast and allocation; with no handler attached
            ' the result is dropped.
            If (Not (Me.Print_AccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied unchanged into the
                ' operation's own event arguments.
                RaiseEvent Print_AccountStatementCompleted(Me, New Print_AccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes 8 values. Unlike Print_AccountStatement, StmtFrom is a plain Integer, and there is
        ''' no language, detail, password, scheme or plan parameter.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/INLAND_PrintAccountStatemen"& _ 
            "t", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function INLAND_PrintAccountStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Index 0 of the result array again holds the base64-decoded statement bytes.
            Dim results() As Object = Me.Invoke("INLAND_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag})
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Same as the overload below, with Nothing as userState.
        ''' </summary>
        Public Overloads Sub INLAND_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean)
            Me.INLAND_PrintAccountStatementAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, Nothing)
        End Sub
        
        ''' <summary>
        ''' The delegate is cached in INLAND_PrintAccountStatementOperationCompleted; completion is
        ''' reported through INLAND_PrintAccountStatementCompleted.
        ''' </summary>
        Public Overloads Sub INLAND_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal userState As Object)
            If (Me.INLAND_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.INLAND_PrintAccountStatementOperationCompleted = AddressOf Me.OnINLAND_PrintAccountStatementOperationCompleted
            End If
            Me.InvokeAsync("INLAND_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag}, Me.INLAND_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the untyped completion data into this operation's event arguments, only when a
        ''' handler is attached.
        ''' </summary>
        Private Sub OnINLAND_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.INLAND_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent INLAND_PrintAccountStatementCompleted(Me, New INLAND_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same 8 values as INLAND_PrintAccountStatement plus pwd, sent last and as
        ''' given; no transformation happens here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Dormant_PrintAccountStateme"& _ 
            "nt", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Dormant_PrintAccountStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Argument order must match the parameter order above, since the base class writes
            ' each value positionally under the method's parameter names.
            Dim results() As Object = Me.Invoke("Dormant_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, pwd})
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState, as the other short Async overloads do.
        ''' </summary>
        Public Overloads Sub Dormant_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal pwd As String)
            Me.Dormant_PrintAccountStatementAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' Shares the lazy callback pattern; the cached delegate lives in
        ''' Dormant_PrintAccountStatementOperationCompleted.
        ''' </summary>
        Public Overloads Sub Dormant_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal pwd As String, ByVal userState As Object)
            If (Me.Dormant_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.Dormant_PrintAccountStatementOperationCompleted = AddressOf Me.OnDormant_PrintAccountStatementOperationCompleted
            End If
            Me.InvokeAsync("Dormant_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, pwd}, Me.Dormant_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises Dormant_PrintAccountStatementCompleted with the outcome of the call.
        ''' </summary>
        Private Sub OnDormant_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.Dormant_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Dormant_PrintAccountStatementCompleted(Me, New Dormant_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes 10 values. RefNo is an Integer here, not a Double as in the other operations, so a
        ''' reference number outside the Int32 range cannot be passed to this call. There are no
        ''' UserName or Branch parameters. WarDate and Type are plain strings passed through
        ''' unchanged.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/UTISpecialSOAs_Print", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UTISpecialSOAs_Print(ByVal Fund As String, ByVal RefNo As Integer, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal StrBranchConfirm As String, ByVal soaname As Integer, ByVal Scheme As String, ByVal Plan As String, ByVal WarDate As String, ByVal Type As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The array carries exactly the 10 parameters in declaration order.
            Dim results() As Object = Me.Invoke("UTISpecialSOAs_Print", New Object() {Fund, RefNo, ToDate, StmtFrom, StrBranchConfirm, soaname, Scheme, Plan, WarDate, Type})
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub UTISpecialSOAs_PrintAsync(ByVal Fund As String, ByVal RefNo As Integer, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal StrBranchConfirm As String, ByVal soaname As Integer, ByVal Scheme As String, ByVal Plan As String, ByVal WarDate As String, ByVal Type As String)
            Me.UTISpecialSOAs_PrintAsync(Fund, RefNo, ToDate, StmtFrom, StrBranchConfirm, soaname, Scheme, Plan, WarDate, Type, Nothing)
        End Sub
        
        ''' <summary>
        ''' The cached delegate lives in UTISpecialSOAs_PrintOperationCompleted, and the event
        ''' raised is UTISpecialSOAs_PrintCompleted.
        ''' </summary>
        Public Overloads Sub UTISpecialSOAs_PrintAsync(ByVal Fund As String, ByVal RefNo As Integer, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal StrBranchConfirm As String, ByVal soaname As Integer, ByVal Scheme As String, ByVal Plan As String, ByVal WarDate As String, ByVal Type As String, ByVal userState As Object)
            If (Me.UTISpecialSOAs_PrintOperationCompleted Is Nothing) Then
                Me.UTISpecialSOAs_PrintOperationCompleted = AddressOf Me.OnUTISpecialSOAs_PrintOperationCompleted
            End If
            Me.InvokeAsync("UTISpecialSOAs_Print", New Object() {Fund, RefNo, ToDate, StmtFrom, StrBranchConfirm, soaname, Scheme, Plan, WarDate, Type}, Me.UTISpecialSOAs_PrintOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Fires UTISpecialSOAs_PrintCompleted only if a handler is attached.
        ''' </summary>
        Private Sub OnUTISpecialSOAs_PrintOperationCompleted(ByVal arg As Object)
            If (Not (Me.UTISpecialSOAs_PrintCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UTISpecialSOAs_PrintCompleted(Me, New UTISpecialSOAs_PrintCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes 10 values, including soaname as an Integer and two flags, FlagLogo and uploadFlag.
        ''' Its parameter names differ from the LogoFlag used by other operations, and the name sent
        ''' is the one declared here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/SpecialSOAs_PrintAccountSta"& _ 
            "tement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SpecialSOAs_PrintAccountStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal soaname As Integer, ByVal FlagLogo As Boolean, ByVal uploadFlag As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Order must match the declared parameters; reordering would send values under the
            ' wrong element names.
            Dim results() As Object = Me.Invoke("SpecialSOAs_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, soaname, FlagLogo, uploadFlag, pwd})
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub SpecialSOAs_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal soaname As Integer, ByVal FlagLogo As Boolean, ByVal uploadFlag As Boolean, ByVal pwd As String)
            Me.SpecialSOAs_PrintAccountStatementAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, soaname, FlagLogo, uploadFlag, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' The cached delegate lives in SpecialSOAs_PrintAccountStatementOperationCompleted.
        ''' </summary>
        Public Overloads Sub SpecialSOAs_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal soaname As Integer, ByVal FlagLogo As Boolean, ByVal uploadFlag As Boolean, ByVal pwd As String, ByVal userState As Object)
            If (Me.SpecialSOAs_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.SpecialSOAs_PrintAccountStatementOperationCompleted = AddressOf Me.OnSpecialSOAs_PrintAccountStatementOperationCompleted
            End If
            Me.InvokeAsync("SpecialSOAs_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, soaname, FlagLogo, uploadFlag, pwd}, Me.SpecialSOAs_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises SpecialSOAs_PrintAccountStatementCompleted with the completion data.
        ''' </summary>
        Private Sub OnSpecialSOAs_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.SpecialSOAs_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SpecialSOAs_PrintAccountStatementCompleted(Me, New SpecialSOAs_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes 10 values; StmtType is an Integer that sits between FlagLogo and uploadFlag in the
        ''' request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PANBAsed_PrintAccountStateme"& _ 
            "nt", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PANBAsed_PrintAccountStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal FlagLogo As Boolean, ByVal StmtType As Integer, ByVal uploadFlag As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Positions in this array follow the declared parameter order exactly.
            Dim results() As Object = Me.Invoke("PANBAsed_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, FlagLogo, StmtType, uploadFlag, pwd})
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub PANBAsed_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal FlagLogo As Boolean, ByVal StmtType As Integer, ByVal uploadFlag As Boolean, ByVal pwd As String)
            Me.PANBAsed_PrintAccountStatementAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, FlagLogo, StmtType, uploadFlag, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' The cached delegate lives in PANBAsed_PrintAccountStatementOperationCompleted.
        ''' </summary>
        Public Overloads Sub PANBAsed_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal FlagLogo As Boolean, ByVal StmtType As Integer, ByVal uploadFlag As Boolean, ByVal pwd As String, ByVal userState As Object)
            If (Me.PANBAsed_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.PANBAsed_PrintAccountStatementOperationCompleted = AddressOf Me.OnPANBAsed_PrintAccountStatementOperationCompleted
            End If
            Me.InvokeAsync("PANBAsed_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, FlagLogo, StmtType, uploadFlag, pwd}, Me.PANBAsed_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises PANBAsed_PrintAccountStatementCompleted only if a handler is attached.
        ''' </summary>
        Private Sub OnPANBAsed_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.PANBAsed_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PANBAsed_PrintAccountStatementCompleted(Me, New PANBAsed_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The only operation without a reference number, user or branch. It sends four strings,
        ''' Fund, ReminderFlag, frmdate and todate, and both dates are passed through unformatted.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/RcinformationPrintAccountSta"& _ 
            "tement_task", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RcinformationPrintAccountStatement_task(ByVal Fund As String, ByVal ReminderFlag As String, ByVal frmdate As String, ByVal todate As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The lower-case todate here is a different parameter name from the ToDate used
            ' elsewhere, and the name sent is the one declared here.
            Dim results() As Object = Me.Invoke("RcinformationPrintAccountStatement_task", New Object() {Fund, ReminderFlag, frmdate, todate})
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub RcinformationPrintAccountStatement_taskAsync(ByVal Fund As String, ByVal ReminderFlag As String, ByVal frmdate As String, ByVal todate As String)
            Me.RcinformationPrintAccountStatement_taskAsync(Fund, ReminderFlag, frmdate, todate, Nothing)
        End Sub
        
        ''' <summary>
        ''' The cached delegate lives in RcinformationPrintAccountStatement_taskOperationCompleted.
        ''' </summary>
        Public Overloads Sub RcinformationPrintAccountStatement_taskAsync(ByVal Fund As String, ByVal ReminderFlag As String, ByVal frmdate As String, ByVal todate As String, ByVal userState As Object)
            If (Me.RcinformationPrintAccountStatement_taskOperationCompleted Is Nothing) Then
                Me.RcinformationPrintAccountStatement_taskOperationCompleted = AddressOf Me.OnRcinformationPrintAccountStatement_taskOperationCompleted
            End If
            Me.InvokeAsync("RcinformationPrintAccountStatement_task", New Object() {Fund, ReminderFlag, frmdate, todate}, Me.RcinformationPrintAccountStatement_taskOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises RcinformationPrintAccountStatement_taskCompleted with the completion data.
        ''' </summary>
        Private Sub OnRcinformationPrintAccountStatement_taskOperationCompleted(ByVal arg As Object)
            If (Not (Me.RcinformationPrintAccountStatement_taskCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RcinformationPrintAccountStatement_taskCompleted(Me, New RcinformationPrintAccountStatement_taskCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the same 14 parameters in the same order as Print_AccountStatement. StmtFrom and
        ''' LanguageType are Integers here, so they go out as numbers instead of enum member names.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Print_AccountStatementStrea"& _ 
            "m", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Print_AccountStatementStream(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal LicTermFlag As Boolean, ByVal LanguageType As Integer, ByVal DetailFlag As Boolean, ByVal pwd As String, ByVal Scheme As String, ByVal Plan As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Despite the operation's name, the whole response is read and decoded into one Byte
            ' array before the method returns.
            Dim results() As Object = Me.Invoke("Print_AccountStatementStream", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, LicTermFlag, LanguageType, DetailFlag, pwd, Scheme, Plan})
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub Print_AccountStatementStreamAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal LicTermFlag As Boolean, ByVal LanguageType As Integer, ByVal DetailFlag As Boolean, ByVal pwd As String, ByVal Scheme As String, ByVal Plan As String)
            Me.Print_AccountStatementStreamAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, LicTermFlag, LanguageType, DetailFlag, pwd, Scheme, Plan, Nothing)
        End Sub
        
        ''' <summary>
        ''' The cached delegate lives in Print_AccountStatementStreamOperationCompleted.
        ''' </summary>
        Public Overloads Sub Print_AccountStatementStreamAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal LicTermFlag As Boolean, ByVal LanguageType As Integer, ByVal DetailFlag As Boolean, ByVal pwd As String, ByVal Scheme As String, ByVal Plan As String, ByVal userState As Object)
            If (Me.Print_AccountStatementStreamOperationCompleted Is Nothing) Then
                Me.Print_AccountStatementStreamOperationCompleted = AddressOf Me.OnPrint_AccountStatementStreamOperationCompleted
            End If
            Me.InvokeAsync("Print_AccountStatementStream", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, LicTermFlag, LanguageType, DetailFlag, pwd, Scheme, Plan}, Me.Print_AccountStatementStreamOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises Print_AccountStatementStreamCompleted only if a handler is attached.
        ''' </summary>
        Private Sub OnPrint_AccountStatementStreamOperationCompleted(ByVal arg As Object)
            If (Not (Me.Print_AccountStatementStreamCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Print_AccountStatementStreamCompleted(Me, New Print_AccountStatementStreamCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base class, which looks up the pending Async call started with this same
        ''' userState object. The matching Completed event then reports it as cancelled.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether an endpoint counts as a local test service. Nothing or an empty string
        ''' returns False before any parsing.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' System.Uri throws on a relative or malformed string, so a bad URL fails here, in the
            ' constructor or in the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ' The service description is not at hand, so only member names in use or suggested here are
    ' declared. XmlSerializer sends the member name, so a name must match the service's enum.
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1064.2"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/AcstWebService/AccountStatementService")>  _
    Public Enum StatementFrom
        
        '''<remarks/>
        KBOLT
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1064.2"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/AcstWebService/AccountStatementService")>  _
    Public Enum LangType
        
        '''<remarks/>
        English
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub Print_AccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As Print_AccountStatementCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub INLAND_PrintAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As INLAND_PrintAccountStatementCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub Dormant_PrintAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As Dormant_PrintAccountStatementCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub UTISpecialSOAs_PrintCompletedEventHandler(ByVal sender As Object, ByVal e As UTISpecialSOAs_PrintCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub SpecialSOAs_PrintAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As SpecialSOAs_PrintAccountStatementCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub PANBAsed_PrintAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As PANBAsed_PrintAccountStatementCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub RcinformationPrintAccountStatement_taskCompletedEventHandler(ByVal sender As Object, ByVal e As RcinformationPrintAccountStatement_taskCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub Print_AccountStatementStreamCompletedEventHandler(ByVal sender As Object, ByVal e As Print_AccountStatementStreamCompletedEventArgs)
    
End Namespace
