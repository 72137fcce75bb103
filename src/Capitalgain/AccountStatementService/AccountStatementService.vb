Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Capitalgain.AccountStatementService
    
    ''' <summary>
    ''' Client for the statement service. Each operation has a blocking call, two async overloads
    ''' and a private completion callback. Requests are SOAP 1.1, document/literal and wrapped, so
    ''' method names, parameter names, parameter order and parameter types together form the
    ''' contract with the server.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AccountStatementServiceSoap", [Namespace]:="http://tempuri.org/AcstWebService/AccountStatementService")>  _
    Public Class AccountStatementService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each completion delegate is created on the first async call of its operation and reused
        ''' after that. There is one field per operation, so each callback raises only its own
        ''' event.
        ''' </summary>
        Private Print_PrincipalDirectSOAOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Stays Nothing until the first Print_PrisavoAltAsync call on this instance. Both
        ''' overloads reach the longer one, so whichever runs first fills the field and the other
        ''' reuses it.
        ''' </summary>
        Private Print_PrisavoAltOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled the first time PrisavoAltStatement_alottmentAsync runs. From then on it points at
        ''' OnPrisavoAltStatement_alottmentOperationCompleted for every later call on the same
        ''' client.
        ''' </summary>
        Private PrisavoAltStatement_alottmentOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Holds the callback for Print_AccountStatementAsync only. Print_PrisavoAltAsync sends a
        ''' similar argument list but uses its own field, so completions of the two operations never
        ''' cross.
        ''' </summary>
        Private Print_AccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Set once by INLAND_PrintAccountStatementAsync and never reset or cleared, so the
        ''' delegate lives as long as this client object.
        ''' </summary>
        Private INLAND_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Dormant_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UTISpecialSOAs_PrintOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Used only by SpecialSOAs_PrintAccountStatementAsync, the single-argument operation. Its
        ''' callback raises SpecialSOAs_PrintAccountStatementCompleted and no other event.
        ''' </summary>
        Private SpecialSOAs_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PANBAsed_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Print_CapitalGainStatement_SOAformatOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Consolidated_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Consolidated_PrintAccountStatement_PANOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Print_CapitalGainStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Print_STTLetterOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RcinformationPrintAccountStatement_taskOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Holds the last of the completion callbacks, for Print_DividendsummarySOAAsync. A new
        ''' operation added to this class needs its own field of this kind, or its completions would
        ''' be routed to another event.
        ''' </summary>
        Private Print_DividendsummarySOAOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' While this is false the Url setter may switch default credentials off. It becomes true
        ''' once caller code assigns UseDefaultCredentials, or when the address set at construction
        ''' was not local.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Builds the client from the address in application settings, then picks the credential
        ''' policy from that address alone. For example, host localhost with port 8080 turns default
        ''' credentials on and leaves the flag false. Host localhost with no port uses port 80,
        ''' fails the local test, and only marks the choice as made.
        ''' </summary>
        Public Sub New()
            ' Base defaults such as Timeout and UseDefaultCredentials come from this call. Apart
            ' from them, this constructor changes only the address and, for a local address, the
            ' credential setting.
            MyBase.New
            ' This assignment runs through the shadowed Url setter while the base address is still
            ' unset, so that setter changes no credentials. A malformed or relative address in the
            ' setting makes the Uri parse on the next line throw, and the constructor fails.
            Me.Url = My.MySettings.Default.ValneTia_Capitalgain_AccountStatementService_AccountStatementService
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment goes through the shadowed setter, which sets the flag to true.
                ' The next line must come after it to put the flag back to false, or a later
                ' change of Url could never turn these credentials off again.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local address the choice counts as made, so a later Url change leaves
                ' UseDefaultCredentials at whatever the base class starts with.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' This uses Shadows, not Overrides, so the credential reset below runs only when the
        ''' property is reached through this type. Code that holds the object as
        ''' SoapHttpClientProtocol sets the address without the reset.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' Reading the address never touches the credential flag. Only assignments made
                ' through this type run the check in the setter.
                Return MyBase.Url
            End Get
            Set
                ' Credentials are cleared only when three things hold: the old address is a
                ' localhost port of 1024 or more, no caller has set UseDefaultCredentials, and the
                ' new address is not local. The constructor switches default credentials on for
                ' the local case only, and keeping them would send the current Windows identity to
                ' the new host.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes to MyBase directly so the flag stays false. Going through the
                    ' shadowed property would mark the choice as explicit and stop any later
                    ' reset. For example, moving from localhost port 8080 to another host on port
                    ' 443 clears the credentials, while moving to localhost port 9000 keeps them,
                    ' because the new address is still local.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The base address is replaced only after the check, because the check reads the
                ' old address through MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' This is shadowed like Url, so assignments made through a base-typed reference skip the
        ''' flag update below.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' This returns whatever the base holds, including a value assigned through a
                ' base-typed reference that left the flag unchanged.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Assigning the value the client already has still counts. A caller who wants to
                ' keep default credentials across an address change can assign True here before
                ' changing Url, and the setter will then leave them on.
                MyBase.UseDefaultCredentials = value
                ' Any assignment, true or false, counts as an explicit choice. After it the Url
                ' setter never changes the credentials again.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' These events are raised only from the completion callbacks of the Async methods. The
        ''' blocking calls never raise them.
        ''' </summary>
        Public Event Print_PrincipalDirectSOACompleted As Print_PrincipalDirectSOACompletedEventHandler
        
        ''' <summary>
        ''' Handlers run in the order they were added. Every handler receives this client as sender
        ''' and the same event-arguments instance.
        ''' </summary>
        Public Event Print_PrisavoAltCompleted As Print_PrisavoAltCompletedEventHandler
        
        Public Event PrisavoAltStatement_alottmentCompleted As PrisavoAltStatement_alottmentCompletedEventHandler
        
        ''' <summary>
        ''' Handlers should check e.Error and e.Cancelled before reading e.Result, because Result
        ''' throws in both of those cases.
        ''' </summary>
        Public Event Print_AccountStatementCompleted As Print_AccountStatementCompletedEventHandler
        
        Public Event INLAND_PrintAccountStatementCompleted As INLAND_PrintAccountStatementCompletedEventHandler
        
        Public Event Dormant_PrintAccountStatementCompleted As Dormant_PrintAccountStatementCompletedEventHandler
        
        Public Event UTISpecialSOAs_PrintCompleted As UTISpecialSOAs_PrintCompletedEventHandler
        
        ''' <summary>
        ''' Handlers added after a call has completed get nothing from it. The callback looks for
        ''' handlers only at the moment it runs, and the result is not kept.
        ''' </summary>
        Public Event SpecialSOAs_PrintAccountStatementCompleted As SpecialSOAs_PrintAccountStatementCompletedEventHandler
        
        Public Event PANBAsed_PrintAccountStatementCompleted As PANBAsed_PrintAccountStatementCompletedEventHandler
        
        Public Event Print_CapitalGainStatement_SOAformatCompleted As Print_CapitalGainStatement_SOAformatCompletedEventHandler
        
        Public Event Consolidated_PrintAccountStatementCompleted As Consolidated_PrintAccountStatementCompletedEventHandler
        
        Public Event Consolidated_PrintAccountStatement_PANCompleted As Consolidated_PrintAccountStatement_PANCompletedEventHandler
        
        Public Event Print_CapitalGainStatementCompleted As Print_CapitalGainStatementCompletedEventHandler
        
        Public Event Print_STTLetterCompleted As Print_STTLetterCompletedEventHandler
        
        Public Event RcinformationPrintAccountStatement_taskCompleted As RcinformationPrintAccountStatement_taskCompletedEventHandler
        
        ''' <summary>
        ''' Removing every handler while a call is still pending makes its result disappear when it
        ''' completes, because the callback finds the event empty.
        ''' </summary>
        Public Event Print_DividendsummarySOACompleted As Print_DividendsummarySOACompletedEventHandler
        
        ''' <summary>
        ''' The SOAPAction and both namespaces must match the service exactly. In wrapped style each
        ''' parameter name becomes the name of a child element, so renaming fund or UserId changes
        ''' the XML the server receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Print_PrincipalDirectSOA", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Print_PrincipalDirectSOA(ByVal fund As String, ByVal UserId As String, ByVal Folio As String, ByVal FromDt As String, ByVal Todt As String, ByVal Detailedflag As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Invoke looks up this method by the name string and reads its attributes, so the
            ' string must equal the method name. The array order must match the parameter list. No
            ' value is checked on this side, and the dates travel as strings in whatever format
            ' the caller gives.
            Dim results() As Object = Me.Invoke("Print_PrincipalDirectSOA", New Object() {fund, UserId, Folio, FromDt, Todt, Detailedflag})
            ' The first result is the return value, decoded from base64Binary into bytes. CType of
            ' Nothing gives Nothing, so a response without a value reaches the caller as Nothing
            ' rather than as an exception.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' This passes Nothing as userState, so the completion event reports Nothing in UserState.
        ''' </summary>
        Public Overloads Sub Print_PrincipalDirectSOAAsync(ByVal fund As String, ByVal UserId As String, ByVal Folio As String, ByVal FromDt As String, ByVal Todt As String, ByVal Detailedflag As String)
            Me.Print_PrincipalDirectSOAAsync(fund, UserId, Folio, FromDt, Todt, Detailedflag, Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState travels back unchanged in UserState and is also the key CancelAsync uses
        ''' to find this call. Give each concurrent call its own object when the calls must be told
        ''' apart or cancelled one at a time.
        ''' </summary>
        Public Overloads Sub Print_PrincipalDirectSOAAsync(ByVal fund As String, ByVal UserId As String, ByVal Folio As String, ByVal FromDt As String, ByVal Todt As String, ByVal Detailedflag As String, ByVal userState As Object)
            ' The delegate is built once per instance, and later calls reuse it.
            If (Me.Print_PrincipalDirectSOAOperationCompleted Is Nothing) Then
                Me.Print_PrincipalDirectSOAOperationCompleted = AddressOf Me.OnPrint_PrincipalDirectSOAOperationCompleted
            End If
            ' This returns at once. The document, an error or a cancellation comes back only
            ' through the completion event, which is posted through the synchronization context
            ' that was current when this call was made.
            Me.InvokeAsync("Print_PrincipalDirectSOA", New Object() {fund, UserId, Folio, FromDt, Todt, Detailedflag}, Me.Print_PrincipalDirectSOAOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This receives the InvokeCompletedEventArgs that InvokeAsync posts when the request
        ''' finishes.
        ''' </summary>
        Private Sub OnPrint_PrincipalDirectSOAOperationCompleted(ByVal arg As Object)
            ' This reads the hidden backing field of the event. When no handler is attached, the
            ' result is dropped without building event arguments, so the outcome of the call,
            ' including any error, reaches no one.
            If (Not (Me.Print_PrincipalDirectSOACompletedEvent) Is Nothing) Then
                ' InvokeAsync hands this callback an InvokeCompletedEventArgs. Any other argument
                ' type would make this cast throw InvalidCastException on the thread that runs the
                ' callback.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are handed on as received.
                RaiseEvent Print_PrincipalDirectSOACompleted(Me, New Print_PrincipalDirectSOACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The fourteen arguments go out in this fixed order. RefNo is sent as a double and
        ''' StmtFrom, StatementType and LanguageType as ints. pwd is written into the SOAP body as
        ''' an ordinary element, so whether it is encrypted in transit depends only on the scheme of
        ''' Url.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Print_PrisavoAlt", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Print_PrisavoAlt(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal StatementType As Integer, ByVal LanguageType As Integer, ByVal DetailFlag As Boolean, ByVal pwd As String, ByVal Scheme As String, ByVal Plan As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The fourteen values go in signature order. With Option Strict Off, a caller may pass
            ' "5" for StmtFrom, and it becomes 5 before this line runs, while "x" throws
            ' InvalidCastException in the caller before any request is sent. As a Double, RefNo
            ' holds whole numbers exactly only up to 2^53, so 9007199254740993 is sent as
            ' 9007199254740992.
            Dim results() As Object = Me.Invoke("Print_PrisavoAlt", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, StatementType, LanguageType, DetailFlag, pwd, Scheme, Plan})
            ' A SoapException for a server fault, or a WebException for a transport failure,
            ' passes straight out of Invoke. This line therefore runs only after a normal
            ' response.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' This forwards with Nothing as userState. Every call started this way reports Nothing in
        ''' UserState, so handlers cannot tell such calls apart by it.
        ''' </summary>
        Public Overloads Sub Print_PrisavoAltAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal StatementType As Integer, ByVal LanguageType As Integer, ByVal DetailFlag As Boolean, ByVal pwd As String, ByVal Scheme As String, ByVal Plan As String)
            Me.Print_PrisavoAltAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, StatementType, LanguageType, DetailFlag, pwd, Scheme, Plan, Nothing)
        End Sub
        
        ''' <summary>
        ''' This takes the blocking call's fourteen arguments plus userState, and the request body
        ''' it produces is the one the blocking call would send.
        ''' </summary>
        Public Overloads Sub Print_PrisavoAltAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal StatementType As Integer, ByVal LanguageType As Integer, ByVal DetailFlag As Boolean, ByVal pwd As String, ByVal Scheme As String, ByVal Plan As String, ByVal userState As Object)
            ' Only the first Async call on this instance finds the field empty. The delegate is
            ' bound to this instance's callback, so it is never shared with another client object.
            If (Me.Print_PrisavoAltOperationCompleted Is Nothing) Then
                Me.Print_PrisavoAltOperationCompleted = AddressOf Me.OnPrint_PrisavoAltOperationCompleted
            End If
            ' InvokeAsync reads the SOAP attributes from the method named by the string,
            ' Print_PrisavoAlt. This array must therefore list the same values in the same order
            ' as the blocking call, or the request will not fit that signature.
            Me.InvokeAsync("Print_PrisavoAlt", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, StatementType, LanguageType, DetailFlag, pwd, Scheme, Plan}, Me.Print_PrisavoAltOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This runs once for each finished Print_PrisavoAltAsync call, whether the call succeeded,
        ''' failed or was cancelled.
        ''' </summary>
        Private Sub OnPrint_PrisavoAltOperationCompleted(ByVal arg As Object)
            ' With no handler attached, a failed request leaves no trace. Attach the handler
            ' before calling the Async method if errors must be seen.
            If (Not (Me.Print_PrisavoAltCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results go in unread. A server fault or transport error shows up only when a
                ' handler reads Result on the new arguments, or checks Error first.
                RaiseEvent Print_PrisavoAltCompleted(Me, New Print_PrisavoAltCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Every argument here is a String, including Acno, Ihno and TrDate, and none is converted
        ''' or checked before sending.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PrisavoAltStatement_alottment", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PrisavoAltStatement_alottment(ByVal fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As String, ByVal Ihno As String, ByVal TrDate As String, ByVal flag As String, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Every argument is a String. Under Option Strict Off, a number a caller passes, such
            ' as 12345 for Acno, becomes the text "12345" before this line.
            Dim results() As Object = Me.Invoke("PrisavoAltStatement_alottment", New Object() {fund, Scheme, Plan, Acno, Ihno, TrDate, flag, pwd})
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' This overload passes Nothing as userState, so handlers see Nothing in UserState and a
        ''' call started this way cannot be singled out for cancellation by its own key.
        ''' </summary>
        Public Overloads Sub PrisavoAltStatement_alottmentAsync(ByVal fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As String, ByVal Ihno As String, ByVal TrDate As String, ByVal flag As String, ByVal pwd As String)
            Me.PrisavoAltStatement_alottmentAsync(fund, Scheme, Plan, Acno, Ihno, TrDate, flag, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' This sets and uses only this operation's delegate field. The completion therefore raises
        ''' PrisavoAltStatement_alottmentCompleted alone.
        ''' </summary>
        Public Overloads Sub PrisavoAltStatement_alottmentAsync(ByVal fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As String, ByVal Ihno As String, ByVal TrDate As String, ByVal flag As String, ByVal pwd As String, ByVal userState As Object)
            If (Me.PrisavoAltStatement_alottmentOperationCompleted Is Nothing) Then
                Me.PrisavoAltStatement_alottmentOperationCompleted = AddressOf Me.OnPrisavoAltStatement_alottmentOperationCompleted
            End If
            ' The operation name here and in the blocking call both spell
            ' PrisavoAltStatement_alottment exactly. Renaming the method means changing both
            ' strings to match.
            Me.InvokeAsync("PrisavoAltStatement_alottment", New Object() {fund, Scheme, Plan, Acno, Ihno, TrDate, flag, pwd}, Me.PrisavoAltStatement_alottmentOperationCompleted, userState)
        End Sub
        
        Private Sub OnPrisavoAltStatement_alottmentOperationCompleted(ByVal arg As Object)
            ' This reads the event's backing field, which Visual Basic names after the event with
            ' Event appended, so the field exists without being declared.
            If (Not (Me.PrisavoAltStatement_alottmentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The UserState handed on is the same object given to the Async call, so handlers
                ' can compare it by reference.
                RaiseEvent PrisavoAltStatement_alottmentCompleted(Me, New PrisavoAltStatement_alottmentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This takes the same number of arguments as Print_PrisavoAlt, but its ninth is
        ''' LicTermFlag (Boolean) where that call has StatementType (Integer). With Option Strict
        ''' Off an Integer passed here converts silently to Boolean instead of failing to compile.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Print_AccountStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Print_AccountStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal LicTermFlag As Boolean, ByVal LanguageType As Integer, ByVal DetailFlag As Boolean, ByVal pwd As String, ByVal Scheme As String, ByVal Plan As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' LicTermFlag sits ninth in the array, where Print_PrisavoAlt has StatementType. The
            ' other thirteen line up with that call value for value. For example, a caller passing
            ' 2 here sends true, and 0 sends false.
            Dim results() As Object = Me.Invoke("Print_AccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, LicTermFlag, LanguageType, DetailFlag, pwd, Scheme, Plan})
            ' On a normal response this returns the decoded bytes. An empty return element gives a
            ' zero-length array, which is different from the Nothing returned when the element is
            ' absent.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub Print_AccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal LicTermFlag As Boolean, ByVal LanguageType As Integer, ByVal DetailFlag As Boolean, ByVal pwd As String, ByVal Scheme As String, ByVal Plan As String)
            Me.Print_AccountStatementAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, LicTermFlag, LanguageType, DetailFlag, pwd, Scheme, Plan, Nothing)
        End Sub
        
        ''' <summary>
        ''' A caller that wants to cancel this request must pass an object other than Nothing here
        ''' and hand the same object to CancelAsync.
        ''' </summary>
        Public Overloads Sub Print_AccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal LicTermFlag As Boolean, ByVal LanguageType As Integer, ByVal DetailFlag As Boolean, ByVal pwd As String, ByVal Scheme As String, ByVal Plan As String, ByVal userState As Object)
            If (Me.Print_AccountStatementOperationCompleted Is Nothing) Then
                Me.Print_AccountStatementOperationCompleted = AddressOf Me.OnPrint_AccountStatementOperationCompleted
            End If
            ' The fourteen values go in the same order as in the blocking Print_AccountStatement,
            ' with LicTermFlag ninth.
            Me.InvokeAsync("Print_AccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, LicTermFlag, LanguageType, DetailFlag, pwd, Scheme, Plan}, Me.Print_AccountStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnPrint_AccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.Print_AccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers of Print_AccountStatementCompleted receive arguments typed for this
                ' operation, so Result already comes back as Byte().
                RaiseEvent Print_AccountStatementCompleted(Me, New Print_AccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The last argument is named Password here but pwd in Dormant_PrintAccountStatement.
        ''' Because the names become element names, the two requests differ on the wire even though
        ''' their types match.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/INLAND_PrintAccountStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function INLAND_PrintAccountStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal Password As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The first eight values match Print_PrisavoAlt. The ninth is Password, placed right
            ' after LogoFlag, with no statement type, language, scheme or plan sent.
            Dim results() As Object = Me.Invoke("INLAND_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, Password})
            ' Decoding from base64Binary has already happened inside Invoke, so results(0) holds
            ' the raw document bytes ready for saving or display.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub INLAND_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal Password As String)
            Me.INLAND_PrintAccountStatementAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, Password, Nothing)
        End Sub
        
        ''' <summary>
        ''' This version with userState is the one that actually starts the request. The shorter
        ''' overload only adds Nothing and calls it.
        ''' </summary>
        Public Overloads Sub INLAND_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal Password As String, ByVal userState As Object)
            If (Me.INLAND_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.INLAND_PrintAccountStatementOperationCompleted = AddressOf Me.OnINLAND_PrintAccountStatementOperationCompleted
            End If
            ' Password is written under the element name Password. InvokeAsync takes element names
            ' from the same method attributes as the blocking call.
            Me.InvokeAsync("INLAND_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, Password}, Me.INLAND_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnINLAND_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' When at least one handler is attached, all of them get the same arguments object,
            ' built once for this completion.
            If (Not (Me.INLAND_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent INLAND_PrintAccountStatementCompleted(Me, New INLAND_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This has the same nine types and order as INLAND_PrintAccountStatement. Only the action
        ''' and the name of the last element differ.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Dormant_PrintAccountStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Dormant_PrintAccountStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' This sends the same nine values in the same order as INLAND_PrintAccountStatement.
            ' Only the operation name string differs, and that string picks both the SOAPAction
            ' and the element names.
            Dim results() As Object = Me.Invoke("Dormant_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, pwd})
            ' An exception from Invoke leaves this method before the cast, so callers see the
            ' original SoapException or WebException, not an InvalidCastException.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub Dormant_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal pwd As String)
            Me.Dormant_PrintAccountStatementAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, pwd, Nothing)
        End Sub
        
        Public Overloads Sub Dormant_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal pwd As String, ByVal userState As Object)
            ' The field test prevents a new delegate on every call. Without it the behaviour would
            ' be the same, but each call would allocate a new delegate.
            If (Me.Dormant_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.Dormant_PrintAccountStatementOperationCompleted = AddressOf Me.OnDormant_PrintAccountStatementOperationCompleted
            End If
            ' The ninth element in the body is pwd here, matching this method's parameter name
            ' rather than INLAND's Password.
            Me.InvokeAsync("Dormant_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, pwd}, Me.Dormant_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnDormant_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' The check and the raise happen on the thread the completion was posted to, usually
            ' the UI thread when the call was started from one.
            If (Not (Me.Dormant_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Dormant_PrintAccountStatementCompleted(Me, New Dormant_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' RefNo is Integer here and goes out as an int, while the other statements send a Double.
        ''' A reference above Integer.MaxValue cannot be passed to this call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/UTISpecialSOAs_Print", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UTISpecialSOAs_Print(ByVal Fund As String, ByVal RefNo As Integer, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal StrBranchConfirm As String, ByVal soaname As Integer, ByVal Scheme As String, ByVal Plan As String, ByVal WarDate As String, ByVal Type As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' RefNo and soaname are both Integer. A caller holding a Long reference converts it at
            ' the call: 2147483647 passes, but 2147483648 throws OverflowException in the caller
            ' before Invoke runs.
            Dim results() As Object = Me.Invoke("UTISpecialSOAs_Print", New Object() {Fund, RefNo, ToDate, StmtFrom, StrBranchConfirm, soaname, Scheme, Plan, WarDate, Type})
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub UTISpecialSOAs_PrintAsync(ByVal Fund As String, ByVal RefNo As Integer, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal StrBranchConfirm As String, ByVal soaname As Integer, ByVal Scheme As String, ByVal Plan As String, ByVal WarDate As String, ByVal Type As String)
            Me.UTISpecialSOAs_PrintAsync(Fund, RefNo, ToDate, StmtFrom, StrBranchConfirm, soaname, Scheme, Plan, WarDate, Type, Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState given here is matched by CancelAsync and returned in UserState. This
        ''' overload sends nothing else that the shorter overload does not.
        ''' </summary>
        Public Overloads Sub UTISpecialSOAs_PrintAsync(ByVal Fund As String, ByVal RefNo As Integer, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal StrBranchConfirm As String, ByVal soaname As Integer, ByVal Scheme As String, ByVal Plan As String, ByVal WarDate As String, ByVal Type As String, ByVal userState As Object)
            If (Me.UTISpecialSOAs_PrintOperationCompleted Is Nothing) Then
                Me.UTISpecialSOAs_PrintOperationCompleted = AddressOf Me.OnUTISpecialSOAs_PrintOperationCompleted
            End If
            ' WarDate and Type are the ninth and tenth values, both strings passed through
            ' unchanged.
            Me.InvokeAsync("UTISpecialSOAs_Print", New Object() {Fund, RefNo, ToDate, StmtFrom, StrBranchConfirm, soaname, Scheme, Plan, WarDate, Type}, Me.UTISpecialSOAs_PrintOperationCompleted, userState)
        End Sub
        
        Private Sub OnUTISpecialSOAs_PrintOperationCompleted(ByVal arg As Object)
            ' Skipping the raise when no handler is attached also skips building the arguments
            ' object, so nothing is allocated for an unobserved completion.
            If (Not (Me.UTISpecialSOAs_PrintCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UTISpecialSOAs_PrintCompleted(Me, New UTISpecialSOAs_PrintCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Only the fund is sent. The server alone decides the statement content.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/SpecialSOAs_PrintAccountStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SpecialSOAs_PrintAccountStatement(ByVal Fund As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The array always has exactly one element, matching the single Fund parameter that
            ' the request carries.
            Dim results() As Object = Me.Invoke("SpecialSOAs_PrintAccountStatement", New Object() {Fund})
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub SpecialSOAs_PrintAccountStatementAsync(ByVal Fund As String)
            ' This is the only overload pair in the class with a single business argument, so the
            ' forwarding call carries just Fund and Nothing.
            Me.SpecialSOAs_PrintAccountStatementAsync(Fund, Nothing)
        End Sub
        
        Public Overloads Sub SpecialSOAs_PrintAccountStatementAsync(ByVal Fund As String, ByVal userState As Object)
            If (Me.SpecialSOAs_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.SpecialSOAs_PrintAccountStatementOperationCompleted = AddressOf Me.OnSpecialSOAs_PrintAccountStatementOperationCompleted
            End If
            ' Even with one value, the request is wrapped in an element named after the operation,
            ' as with every other call here.
            Me.InvokeAsync("SpecialSOAs_PrintAccountStatement", New Object() {Fund}, Me.SpecialSOAs_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnSpecialSOAs_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' Each of the two overloads ends up here through the shared delegate field, so
            ' handlers cannot tell which overload started the call.
            If (Not (Me.SpecialSOAs_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SpecialSOAs_PrintAccountStatementCompleted(Me, New SpecialSOAs_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' FlagLogo comes before StmtType and uploadFlag here, unlike LogoFlag's position in the
        ''' other statements. Argument order must follow this list.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PANBAsed_PrintAccountStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PANBAsed_PrintAccountStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal FlagLogo As Boolean, ByVal StmtType As Integer, ByVal uploadFlag As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Ten values. StrBranchConfirm is not sent here, so Branch is followed directly by
            ' FlagLogo. For example, passing arguments in Print_PrisavoAlt order would put a
            ' String where FlagLogo expects a Boolean, and "Y" would then throw
            ' InvalidCastException in the caller.
            Dim results() As Object = Me.Invoke("PANBAsed_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, FlagLogo, StmtType, uploadFlag, pwd})
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub PANBAsed_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal FlagLogo As Boolean, ByVal StmtType As Integer, ByVal uploadFlag As Boolean, ByVal pwd As String)
            Me.PANBAsed_PrintAccountStatementAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, FlagLogo, StmtType, uploadFlag, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' Both flags are Booleans here, and uploadFlag sits ninth, just before pwd.
        ''' </summary>
        Public Overloads Sub PANBAsed_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal FlagLogo As Boolean, ByVal StmtType As Integer, ByVal uploadFlag As Boolean, ByVal pwd As String, ByVal userState As Object)
            If (Me.PANBAsed_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.PANBAsed_PrintAccountStatementOperationCompleted = AddressOf Me.OnPANBAsed_PrintAccountStatementOperationCompleted
            End If
            ' The Async body lists FlagLogo, StmtType and uploadFlag in the order the blocking
            ' call uses.
            Me.InvokeAsync("PANBAsed_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, FlagLogo, StmtType, uploadFlag, pwd}, Me.PANBAsed_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnPANBAsed_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' Uses this operation's backing field only, so handlers of other statement events are
            ' never invoked for a PANBAsed completion.
            If (Not (Me.PANBAsed_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PANBAsed_PrintAccountStatementCompleted(Me, New PANBAsed_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This matches Print_CapitalGainStatement except for SOAtype, which is inserted before
        ''' pwd.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Print_CapitalGainStatement_SOAformat", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Print_CapitalGainStatement_SOAformat(ByVal Fund As String, ByVal RefNo As Double, ByVal StmtType As Integer, ByVal FlagLogo As Boolean, ByVal SOAtype As String, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Six values. SOAtype goes fifth, between FlagLogo and pwd, so this array differs from
            ' Print_CapitalGainStatement's by that one inserted element.
            Dim results() As Object = Me.Invoke("Print_CapitalGainStatement_SOAformat", New Object() {Fund, RefNo, StmtType, FlagLogo, SOAtype, pwd})
            ' The returned bytes are the server's document for the chosen SOAtype. This side
            ' neither inspects nor converts them.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub Print_CapitalGainStatement_SOAformatAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal StmtType As Integer, ByVal FlagLogo As Boolean, ByVal SOAtype As String, ByVal pwd As String)
            Me.Print_CapitalGainStatement_SOAformatAsync(Fund, RefNo, StmtType, FlagLogo, SOAtype, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starting this while a Print_CapitalGainStatementAsync call is pending is allowed. Each
        ''' operation completes through its own callback and event.
        ''' </summary>
        Public Overloads Sub Print_CapitalGainStatement_SOAformatAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal StmtType As Integer, ByVal FlagLogo As Boolean, ByVal SOAtype As String, ByVal pwd As String, ByVal userState As Object)
            If (Me.Print_CapitalGainStatement_SOAformatOperationCompleted Is Nothing) Then
                Me.Print_CapitalGainStatement_SOAformatOperationCompleted = AddressOf Me.OnPrint_CapitalGainStatement_SOAformatOperationCompleted
            End If
            ' The name string selects the SOAformat operation. Sending these six values under
            ' Print_CapitalGainStatement would not match that operation's five-element contract.
            Me.InvokeAsync("Print_CapitalGainStatement_SOAformat", New Object() {Fund, RefNo, StmtType, FlagLogo, SOAtype, pwd}, Me.Print_CapitalGainStatement_SOAformatOperationCompleted, userState)
        End Sub
        
        Private Sub OnPrint_CapitalGainStatement_SOAformatOperationCompleted(ByVal arg As Object)
            ' Handlers of Print_CapitalGainStatement_SOAformatCompleted read the document through
            ' the Result of the arguments built below.
            If (Not (Me.Print_CapitalGainStatement_SOAformatCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The cast result keeps Results, Error, Cancelled and UserState together, so a
                ' handler can match the document to its userState.
                RaiseEvent Print_CapitalGainStatement_SOAformatCompleted(Me, New Print_CapitalGainStatement_SOAformatCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action string is split across two lines and joined with &amp;. The joined text must
        ''' still read Consolidated_PrintAccountStatement exactly, or the SOAPAction no longer
        ''' matches.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Consolidated_PrintAccountStatemen"& _ 
            "t", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Consolidated_PrintAccountStatement(ByVal PANno As String, ByVal UserName As String, ByVal Branch As String, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Four strings: the PANno value, user name, branch and pwd. No fund or account
            ' reference is sent.
            Dim results() As Object = Me.Invoke("Consolidated_PrintAccountStatement", New Object() {PANno, UserName, Branch, pwd})
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub Consolidated_PrintAccountStatementAsync(ByVal PANno As String, ByVal UserName As String, ByVal Branch As String, ByVal pwd As String)
            Me.Consolidated_PrintAccountStatementAsync(PANno, UserName, Branch, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' The name string passed below is written in one piece, unlike the split action in the
        ''' attribute. Both must still name the same operation.
        ''' </summary>
        Public Overloads Sub Consolidated_PrintAccountStatementAsync(ByVal PANno As String, ByVal UserName As String, ByVal Branch As String, ByVal pwd As String, ByVal userState As Object)
            If (Me.Consolidated_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.Consolidated_PrintAccountStatementOperationCompleted = AddressOf Me.OnConsolidated_PrintAccountStatementOperationCompleted
            End If
            ' The four values follow the blocking call's order. A caller who swaps UserName and
            ' Branch sends each under the wrong element name, and nothing on this side notices.
            Me.InvokeAsync("Consolidated_PrintAccountStatement", New Object() {PANno, UserName, Branch, pwd}, Me.Consolidated_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsolidated_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' Without this test, RaiseEvent would still do nothing with no handlers, but the
            ' arguments object would be built first.
            If (Not (Me.Consolidated_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Result of the new arguments throws if the request failed, so handlers should
                ' read Error first.
                RaiseEvent Consolidated_PrintAccountStatementCompleted(Me, New Consolidated_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Like the call above, the joined action must read Consolidated_PrintAccountStatement_PAN.
        ''' The arguments match that call one for one, so only the action and element names tell the
        ''' two requests apart.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Consolidated_PrintAccountStatemen"& _ 
            "t_PAN", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Consolidated_PrintAccountStatement_PAN(ByVal PANno As String, ByVal UserName As String, ByVal Branch As String, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' This array is identical to Consolidated_PrintAccountStatement's. Only the name
            ' string routes the request to the _PAN operation.
            Dim results() As Object = Me.Invoke("Consolidated_PrintAccountStatement_PAN", New Object() {PANno, UserName, Branch, pwd})
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub Consolidated_PrintAccountStatement_PANAsync(ByVal PANno As String, ByVal UserName As String, ByVal Branch As String, ByVal pwd As String)
            Me.Consolidated_PrintAccountStatement_PANAsync(PANno, UserName, Branch, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' The two consolidated Async methods use separate fields and events, so running both at
        ''' once keeps their completions apart.
        ''' </summary>
        Public Overloads Sub Consolidated_PrintAccountStatement_PANAsync(ByVal PANno As String, ByVal UserName As String, ByVal Branch As String, ByVal pwd As String, ByVal userState As Object)
            If (Me.Consolidated_PrintAccountStatement_PANOperationCompleted Is Nothing) Then
                Me.Consolidated_PrintAccountStatement_PANOperationCompleted = AddressOf Me.OnConsolidated_PrintAccountStatement_PANOperationCompleted
            End If
            ' Passing "Consolidated_PrintAccountStatement" here by mistake would send the request
            ' through the other operation's attributes, since InvokeAsync looks up the method by
            ' this name.
            Me.InvokeAsync("Consolidated_PrintAccountStatement_PAN", New Object() {PANno, UserName, Branch, pwd}, Me.Consolidated_PrintAccountStatement_PANOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsolidated_PrintAccountStatement_PANOperationCompleted(ByVal arg As Object)
            If (Not (Me.Consolidated_PrintAccountStatement_PANCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event name carries the _PAN suffix, so a handler attached to the plain
                ' consolidated event never sees these completions.
                RaiseEvent Consolidated_PrintAccountStatement_PANCompleted(Me, New Consolidated_PrintAccountStatement_PANCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' These five arguments are a prefix-compatible subset of the SOAformat call but not the
        ''' same contract. The action decides which one the server runs.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Print_CapitalGainStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Print_CapitalGainStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal StmtType As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Five values and no date. StmtType goes out as an int and FlagLogo as a boolean,
            ' written as true or false.
            Dim results() As Object = Me.Invoke("Print_CapitalGainStatement", New Object() {Fund, RefNo, StmtType, FlagLogo, pwd})
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub Print_CapitalGainStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal StmtType As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String)
            Me.Print_CapitalGainStatementAsync(Fund, RefNo, StmtType, FlagLogo, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' This differs from Print_CapitalGainStatement_SOAformatAsync only by the missing SOAtype
        ''' argument before pwd.
        ''' </summary>
        Public Overloads Sub Print_CapitalGainStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal StmtType As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String, ByVal userState As Object)
            If (Me.Print_CapitalGainStatementOperationCompleted Is Nothing) Then
                Me.Print_CapitalGainStatementOperationCompleted = AddressOf Me.OnPrint_CapitalGainStatementOperationCompleted
            End If
            ' The five values are sent in the blocking call's order: Fund, RefNo, StmtType,
            ' FlagLogo, pwd.
            Me.InvokeAsync("Print_CapitalGainStatement", New Object() {Fund, RefNo, StmtType, FlagLogo, pwd}, Me.Print_CapitalGainStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnPrint_CapitalGainStatementOperationCompleted(ByVal arg As Object)
            ' This is the only place Print_CapitalGainStatementCompleted is raised. The blocking
            ' Print_CapitalGainStatement never reaches it.
            If (Not (Me.Print_CapitalGainStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Print_CapitalGainStatementCompleted(Me, New Print_CapitalGainStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Acno is Long here and goes out as a long. The date strings are passed through unchanged.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Print_STTLetter", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Print_STTLetter(ByVal Fund As String, ByVal Acno As Long, ByVal FromDate As String, ByVal TrDate As String, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' As a Long, Acno accepts any Integer a caller passes by widening, so no overflow is
            ' possible for Integer inputs. FromDate and TrDate stay strings in the caller's
            ' format.
            Dim results() As Object = Me.Invoke("Print_STTLetter", New Object() {Fund, Acno, FromDate, TrDate, pwd})
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub Print_STTLetterAsync(ByVal Fund As String, ByVal Acno As Long, ByVal FromDate As String, ByVal TrDate As String, ByVal pwd As String)
            Me.Print_STTLetterAsync(Fund, Acno, FromDate, TrDate, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' As with every Async method here, a call made while another is pending on the same client
        ''' does not wait for the first to finish.
        ''' </summary>
        Public Overloads Sub Print_STTLetterAsync(ByVal Fund As String, ByVal Acno As Long, ByVal FromDate As String, ByVal TrDate As String, ByVal pwd As String, ByVal userState As Object)
            If (Me.Print_STTLetterOperationCompleted Is Nothing) Then
                Me.Print_STTLetterOperationCompleted = AddressOf Me.OnPrint_STTLetterOperationCompleted
            End If
            ' The Long Acno goes out as a long in the body, unlike the String Acno of
            ' PrisavoAltStatement_alottment.
            Me.InvokeAsync("Print_STTLetter", New Object() {Fund, Acno, FromDate, TrDate, pwd}, Me.Print_STTLetterOperationCompleted, userState)
        End Sub
        
        Private Sub OnPrint_STTLetterOperationCompleted(ByVal arg As Object)
            ' A completion arriving after the caller has removed its handlers is dropped here
            ' without any error.
            If (Not (Me.Print_STTLetterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Print_STTLetterCompleted(Me, New Print_STTLetterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action is split across lines here too. This call sends neither a password nor a
        ''' user, only the fund, the reminder flag and the two date strings.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/RcinformationPrintAccountStateme"& _ 
            "nt_task", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RcinformationPrintAccountStatement_task(ByVal Fund As String, ByVal ReminderFlag As String, ByVal frmdate As String, ByVal todate As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Four strings. ReminderFlag sits second, ahead of the two dates frmdate and todate,
            ' and no user or password is included.
            Dim results() As Object = Me.Invoke("RcinformationPrintAccountStatement_task", New Object() {Fund, ReminderFlag, frmdate, todate})
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub RcinformationPrintAccountStatement_taskAsync(ByVal Fund As String, ByVal ReminderFlag As String, ByVal frmdate As String, ByVal todate As String)
            Me.RcinformationPrintAccountStatement_taskAsync(Fund, ReminderFlag, frmdate, todate, Nothing)
        End Sub
        
        ''' <summary>
        ''' This overload is the only path into the task operation's async request. The shorter one
        ''' adds Nothing and forwards.
        ''' </summary>
        Public Overloads Sub RcinformationPrintAccountStatement_taskAsync(ByVal Fund As String, ByVal ReminderFlag As String, ByVal frmdate As String, ByVal todate As String, ByVal userState As Object)
            If (Me.RcinformationPrintAccountStatement_taskOperationCompleted Is Nothing) Then
                Me.RcinformationPrintAccountStatement_taskOperationCompleted = AddressOf Me.OnRcinformationPrintAccountStatement_taskOperationCompleted
            End If
            ' The four values follow the blocking call's order, with the from-date before the
            ' to-date.
            Me.InvokeAsync("RcinformationPrintAccountStatement_task", New Object() {Fund, ReminderFlag, frmdate, todate}, Me.RcinformationPrintAccountStatement_taskOperationCompleted, userState)
        End Sub
        
        Private Sub OnRcinformationPrintAccountStatement_taskOperationCompleted(ByVal arg As Object)
            ' This reads the backing field of RcinformationPrintAccountStatement_taskCompleted,
            ' which is set only while at least one handler is attached.
            If (Not (Me.RcinformationPrintAccountStatement_taskCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RcinformationPrintAccountStatement_taskCompleted(Me, New RcinformationPrintAccountStatement_taskCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' sacno is Long, and StmtFrom is a String here while other calls take it as Integer. MacIP
        ''' and Source are sent as given.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Print_DividendsummarySOA", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Print_DividendsummarySOA(ByVal Fund As String, ByVal PanNo As String, ByVal sacno As Long, ByVal StmtFrom As String, ByVal FromDate As String, ByVal ToDate As String, ByVal pwd As String, ByVal Userid As String, ByVal Source As String, ByVal MacIP As String, ByVal Branch As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Eleven values, of which sacno is the only numeric one. A caller passing a number for
            ' StmtFrom, say 3, has it converted to the text "3" before the call.
            Dim results() As Object = Me.Invoke("Print_DividendsummarySOA", New Object() {Fund, PanNo, sacno, StmtFrom, FromDate, ToDate, pwd, Userid, Source, MacIP, Branch})
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub Print_DividendsummarySOAAsync(ByVal Fund As String, ByVal PanNo As String, ByVal sacno As Long, ByVal StmtFrom As String, ByVal FromDate As String, ByVal ToDate As String, ByVal pwd As String, ByVal Userid As String, ByVal Source As String, ByVal MacIP As String, ByVal Branch As String)
            Me.Print_DividendsummarySOAAsync(Fund, PanNo, sacno, StmtFrom, FromDate, ToDate, pwd, Userid, Source, MacIP, Branch, Nothing)
        End Sub
        
        ''' <summary>
        ''' This Async method sends eleven values plus userState, more than any other operation
        ''' here.
        ''' </summary>
        Public Overloads Sub Print_DividendsummarySOAAsync(ByVal Fund As String, ByVal PanNo As String, ByVal sacno As Long, ByVal StmtFrom As String, ByVal FromDate As String, ByVal ToDate As String, ByVal pwd As String, ByVal Userid As String, ByVal Source As String, ByVal MacIP As String, ByVal Branch As String, ByVal userState As Object)
            If (Me.Print_DividendsummarySOAOperationCompleted Is Nothing) Then
                Me.Print_DividendsummarySOAOperationCompleted = AddressOf Me.OnPrint_DividendsummarySOAOperationCompleted
            End If
            ' MacIP and Source are ninth and tenth in the array, just before Branch. Order
            ' matters, because each value is written under the element of its position.
            Me.InvokeAsync("Print_DividendsummarySOA", New Object() {Fund, PanNo, sacno, StmtFrom, FromDate, ToDate, pwd, Userid, Source, MacIP, Branch}, Me.Print_DividendsummarySOAOperationCompleted, userState)
        End Sub
        
        Private Sub OnPrint_DividendsummarySOAOperationCompleted(ByVal arg As Object)
            ' As in every callback here, Results, Error, Cancelled and UserState pass on
            ' unchanged. No retry or logging happens on this side.
            If (Not (Me.Print_DividendsummarySOACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Print_DividendsummarySOACompleted(Me, New Print_DividendsummarySOACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' CancelAsync is Protected on the base class, and this Shadows makes it public. It cancels
        ''' the pending call that was started with the same userState object.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' A cancelled call still completes through its operation's callback. A handler then
            ' sees Cancelled as True, and reading Result throws instead of returning bytes.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A missing address counts as not local, so New Uri is not reached for the unset base
            ' address during construction.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' Returning false here makes the Url setter treat an unset old address as
                ' non-local, so the very first assignment never clears credentials.
                Return false
            End If
            ' New Uri throws for a relative or malformed address, and that exception passes out of
            ' the Url setter and the constructor.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' When the address names no port, the port is the default for its scheme, so http
            ' gives 80 and https gives 443.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                ' Both conditions must hold. A localhost address on port 1023 or below, such as
                ' 443, is not treated as local.
                Return true
            End If
            ' Any other host, a low port, or both lead here, and the caller then leaves or clears
            ' credentials as its own logic decides.
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub Print_PrincipalDirectSOACompletedEventHandler(ByVal sender As Object, ByVal e As Print_PrincipalDirectSOACompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Print_PrincipalDirectSOACompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the whole array from the invoke completion. Only index 0, the document bytes,
        ''' is ever read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' This is Friend, so only this assembly can build these arguments. The client's callback
        ''' passes invokeArgs.Results straight in.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base stores the exception, the cancelled flag and the userState. Error,
            ' Cancelled and UserState are served from there, not from results.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' This throws TargetInvocationException wrapping Error when the call failed, and
                ' InvalidOperationException when it was cancelled. The array is read only after a
                ' normal completion.
                Me.RaiseExceptionIfNecessary
                ' Each read returns the same array reference. A handler that changes the bytes
                ' changes them for every later handler of the same event.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub Print_PrisavoAltCompletedEventHandler(ByVal sender As Object, ByVal e As Print_PrisavoAltCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Print_PrisavoAltCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The array is kept as received. For Print_PrisavoAlt it holds the single return value in
        ''' slot 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The four constructor values come from the InvokeCompletedEventArgs in
        ''' OnPrint_PrisavoAltOperationCompleted, in the same order.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The array is stored before any handler runs, so Result sees it from the first read.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' A handler catching TargetInvocationException here finds the request's own
                ' exception, such as a SoapException for a server fault, in InnerException.
                Me.RaiseExceptionIfNecessary
                ' A successful call with an absent return element gives Nothing here, not an empty
                ' array.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub PrisavoAltStatement_alottmentCompletedEventHandler(ByVal sender As Object, ByVal e As PrisavoAltStatement_alottmentCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PrisavoAltStatement_alottmentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The PrisavoAltStatement_alottment result lives here until the arguments object is no
        ''' longer referenced.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The same shape serves every operation in this file. Only the class name and the handler
        ''' delegate it belongs to differ.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' Reading Result in a handler without first checking Error turns a failed request
                ' into an exception thrown inside that handler.
                Me.RaiseExceptionIfNecessary
                ' This cast matches the base64Binary return declared on
                ' PrisavoAltStatement_alottment, so a normal response always fits Byte().
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub Print_AccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As Print_AccountStatementCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Print_AccountStatementCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' One field holds all the outputs. Print_AccountStatement has no ByRef parameters, so the
        ''' array carries only the return value.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Callers outside this assembly cannot create these arguments. They receive them only
        ''' through Print_AccountStatementCompleted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' After a CancelAsync that matched this call, this throws
                ' InvalidOperationException, because Cancelled is True.
                Me.RaiseExceptionIfNecessary
                ' The bytes are the same object the serializer produced. No copy is made on the
                ' way to the handler.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub UTISpecialSOAs_PrintCompletedEventHandler(ByVal sender As Object, ByVal e As UTISpecialSOAs_PrintCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UTISpecialSOAs_PrintCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the UTISpecialSOAs_Print outputs. As with the blocking call, slot 0 is the
        ''' only value.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Exception and cancelled go to the base constructor first. The results are kept even when
        ''' the call failed, but they cannot be read through Result then.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' The base checks Error before Cancelled, so a request that both failed and was
                ' cancelled reports the error.
                Me.RaiseExceptionIfNecessary
                ' Handlers should test this value for Nothing before writing it out, as the
                ' blocking call's result may be Nothing too.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub Print_CapitalGainStatement_SOAformatCompletedEventHandler(ByVal sender As Object, ByVal e As Print_CapitalGainStatement_SOAformatCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Print_CapitalGainStatement_SOAformatCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the reply to the six-value SOAformat request.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The userState passed here is the object given to
        ''' Print_CapitalGainStatement_SOAformatAsync, or Nothing from the shorter overload.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' This guard comes before the array read, because the array may hold nothing
                ' usable when the request failed.
                Me.RaiseExceptionIfNecessary
                ' The same cast as the blocking call: a base64Binary reply decoded to bytes.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub Consolidated_PrintAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As Consolidated_PrintAccountStatementCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Consolidated_PrintAccountStatementCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the outputs of the consolidated request made with the PANno value, user,
        ''' branch and pwd.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The constructor arguments are built once for each completion, inside
        ''' OnConsolidated_PrintAccountStatementOperationCompleted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' Every read of Result repeats this check, so a handler that reads it twice after
                ' a failure gets the exception twice.
                Me.RaiseExceptionIfNecessary
                ' The array index is fixed at 0. The operation returns one value and has no output
                ' parameters.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub Consolidated_PrintAccountStatement_PANCompletedEventHandler(ByVal sender As Object, ByVal e As Consolidated_PrintAccountStatement_PANCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Consolidated_PrintAccountStatement_PANCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The _PAN operation's reply is kept in a separate class from the plain consolidated one,
        ''' matching its own handler delegate.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The results array arrives already decoded. Nothing here parses XML.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' Cancellation and failure both stop here, before the bytes are touched.
                Me.RaiseExceptionIfNecessary
                ' The same reference is returned to every handler attached to
                ' Consolidated_PrintAccountStatement_PANCompleted.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub RcinformationPrintAccountStatement_taskCompletedEventHandler(ByVal sender As Object, ByVal e As RcinformationPrintAccountStatement_taskCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RcinformationPrintAccountStatement_taskCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the reply to the four-string task request sent with the fund, ReminderFlag
        ''' and the two dates.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The Friend constructor means the only source of these arguments is
        ''' OnRcinformationPrintAccountStatement_taskOperationCompleted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' Reading Result on a cancelled task call throws InvalidOperationException. Test
                ' Cancelled first to handle that quietly.
                Me.RaiseExceptionIfNecessary
                ' On a normal completion this gives the document bytes, or Nothing when the reply
                ' carried no return element.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub Print_DividendsummarySOACompletedEventHandler(ByVal sender As Object, ByVal e As Print_DividendsummarySOACompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Print_DividendsummarySOACompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the reply to the eleven-value dividend summary request.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The error, cancelled flag and userState given here are what Error, Cancelled and
        ''' UserState report to the Print_DividendsummarySOACompleted handlers.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' This throws for a failed or cancelled request, so handlers that only check
                ' Result should wrap the read in Try.
                Me.RaiseExceptionIfNecessary
                ' The bytes are returned as the serializer decoded them from base64Binary. This
                ' class keeps no other copy.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
End Namespace
