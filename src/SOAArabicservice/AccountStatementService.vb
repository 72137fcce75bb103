Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace SOAArabicservice
    
    ''' <summary>
    ''' Client for the statement service. Every operation has four members: a blocking function, an
    ''' Async overload without userState that forwards Nothing, an Async overload that takes
    ''' userState, and a private handler that turns the base completion into that operation's own
    ''' event. Every operation's request and response elements use the namespace named in the
    ''' binding attribute, so the binding attribute and the per-method attributes must change
    ''' together.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AccountStatementServiceSoap", [Namespace]:="http://tempuri.org/AcstWebService/AccountStatementService")>  _
    Public Class AccountStatementService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion delegates, one per operation. Each starts as Nothing, is created on the first
        ''' Async call of its operation, and is then reused for every later Async call of that
        ''' operation on this instance.
        ''' </summary>
        Private PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled on the first call of either EMailAccountStatementAsync overload, because the
        ''' overload without userState forwards to the one that assigns this field.
        ''' </summary>
        Private EMailAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Passed to InvokeAsync as the completion callback for FaxAccountStatement. The blocking
        ''' FaxAccountStatement never reads it.
        ''' </summary>
        Private FaxAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Once set, it points at OnAXA_PrintInlandAccountStatementOperationCompleted. Putting a
        ''' different delegate here would send completions somewhere else and the operation's event
        ''' would not be raised.
        ''' </summary>
        Private AXA_PrintInlandAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Shared by every PrintAccountStatementwithPasswordAsync call on this instance, so several
        ''' overlapping calls all complete through this one delegate.
        ''' </summary>
        Private PrintAccountStatementwithPasswordOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Reused for each UTIML_PrintAccountStatementAsync call. When several of these calls
        ''' overlap, only userState tells one completion from another.
        ''' </summary>
        Private UTIML_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Stays Nothing on an instance that only ever calls the blocking
        ''' INLAND_PrintAccountStatement.
        ''' </summary>
        Private INLAND_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Created on first use for AXISMF_PrintAccountStatementAsync, the twelve-value operation
        ''' that carries both FlagLogo and Detail.
        ''' </summary>
        Private AXISMF_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Holds the callback for WELNEREX_PANbasedPrintPortfolioStatementAsync. It leads only to
        ''' WELNEREX_PANbasedPrintPortfolioStatementCompleted, not to the similarly named portfolio
        ''' event.
        ''' </summary>
        Private WELNEREX_PANbasedPrintPortfolioStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Holds the completion route for ARABIC_PrintAccountStatementAsync. Reading it before the
        ''' first Async call gives Nothing.
        ''' </summary>
        Private ARABIC_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Used only when RelianceNewSOa_PrintAccountStatementAsync runs. The handler it points to
        ''' copies the base completion into typed event arguments.
        ''' </summary>
        Private RelianceNewSOa_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Kept separate from WELNEREX_PANbasedPrintPortfolioStatementOperationCompleted despite
        ''' the similar name, because each operation raises only its own completed event.
        ''' </summary>
        Private WELNEREX_PANPortfolioAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion route for UTIUNPAID_PrintLetterAsync, the operation whose six values are all
        ''' strings.
        ''' </summary>
        Private UTIUNPAID_PrintLetterOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Assigned once per instance for PrintAccountStatementINExcelAsync and left in place from
        ''' then on.
        ''' </summary>
        Private PrintAccountStatementINExcelOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion route for FlexibleAssetStatementAsync. It is never cleared, so the proxy
        ''' keeps a reference to its own handler for as long as the proxy lives.
        ''' </summary>
        Private FlexibleAssetStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion route for RcinformationPrintAccountStatementAsync, the operation that sends a
        ''' DataSet.
        ''' </summary>
        Private RcinformationPrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Set the first time PrintUtiPortfolioStatement runs asynchronously, and reused after
        ''' that.
        ''' </summary>
        Private PrintUtiPortfolioStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Separate from the RcinformationPrintAccountStatement field: the _test operation has its
        ''' own handler and its own event.
        ''' </summary>
        Private RcinformationPrintAccountStatement_testOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion route for Dormant_PrintAccountStatementAsync, created on first use.
        ''' </summary>
        Private Dormant_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for SpecialSOAs_PrintAccountStatementAsync, the eight-value operation that
        ''' takes RefNo and soaname but no sAcno.
        ''' </summary>
        Private SpecialSOAs_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for PANBAsed_PrintAccountStatementAsync. The _New variant keeps a field of its
        ''' own, so the two operations never share completions.
        ''' </summary>
        Private PANBAsed_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion route for UTI_WarrentletterAsync, whose request puts refno before Fund.
        ''' </summary>
        Private UTI_WarrentletterOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion route for Print_UtiDividendsummarySOAAsync, the eleven-value operation that
        ''' sends the account number as text.
        ''' </summary>
        Private Print_UtiDividendsummarySOAOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for UTI_PrintRCletterAsync, assigned on its first Async call.
        ''' </summary>
        Private UTI_PrintRCletterOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion route for PrintAgentwiseSOAAsync, the operation whose blocking form returns
        ''' Object.
        ''' </summary>
        Private PrintAgentwiseSOAOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion route for Print_CapitalGainStatementAsync, which sends RefNo as a Long.
        ''' </summary>
        Private Print_CapitalGainStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for Print_STTLetterAsync, created the first time that operation runs
        ''' asynchronously.
        ''' </summary>
        Private Print_STTLetterOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion route for RMF_AllotmentAndRedemptionAsync. Print_AllotmentAndRedemption has a
        ''' field of its own even though the two parameter lists match.
        ''' </summary>
        Private RMF_AllotmentAndRedemptionOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for Print_AllotmentAndRedemptionAsync, independent of the RMF field above.
        ''' </summary>
        Private Print_AllotmentAndRedemptionOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion route for print_axiseditablesoastatementAsync. Its handler is named
        ''' Onprint_axiseditablesoastatementOperationCompleted, with the lowercase operation name
        ''' kept as it is.
        ''' </summary>
        Private print_axiseditablesoastatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for PANBAsed_PrintAccountStatement_NewAsync, assigned on first use.
        ''' </summary>
        Private PANBAsed_PrintAccountStatement_NewOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion route for TestrcintimationAsync, whose reply is a Short.
        ''' </summary>
        Private TestrcintimationOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion route for generatepdfAsync, whose reply is a String.
        ''' </summary>
        Private generatepdfOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for print_NctLetterAsync, created on its first Async call.
        ''' </summary>
        Private print_NctLetterOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion route for INLAND_BulkDividendPrintAccountStatementAsync, the last operation
        ''' this class declares.
        ''' </summary>
        Private INLAND_BulkDividendPrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while UseDefaultCredentials still holds the value the constructor picked for
        ''' a local address. Any assignment through the UseDefaultCredentials property sets it to
        ''' True for the rest of the instance's life, and after that the Url setter leaves
        ''' credentials alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Reads the address from settings and picks default credentials only for a local address,
        ''' recording that choice as implicit so that a later move to a remote address can undo it.
        ''' </summary>
        Public Sub New()
            ' The base constructor must finish before the shadowing Url and UseDefaultCredentials
            ' setters below run, because both of them read and write state that the base class
            ' owns.
            MyBase.New
            ' This assignment goes through the shadowing Url setter below. The setting must hold
            ' an absolute URI. IsLocalFileSystemWebService builds a System.Uri from it, and a
            ' relative or malformed string makes that constructor throw, so the proxy cannot be
            ' created.
            Me.Url = My.MySettings.Default.ValneTia_SOAArabicservice_AccountStatementService
            ' The test reads the address back through the shadowing getter, so it checks exactly
            ' what was stored. For example, host localhost on port 8080 gives True, while the same
            ' host over plain http with no port gives port 80 and so False.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' A local address sends the current Windows credentials by default. This
                ' assignment goes through the shadowing property, which sets the flag to True as a
                ' side effect.
                Me.UseDefaultCredentials = true
                ' Must come after the line above. It puts the flag back to False so that the
                ' choice counts as implicit. In the reverse order the flag would end up True and
                ' the Url setter would never reset credentials.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local address the base class's credential setting is left untouched.
                ' The flag is set so that later Url changes never alter credentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows, not Overrides. The credential reset runs only when Url is assigned through a
        ''' reference typed as AccountStatementService. Code that holds the object as its base type
        ''' sets the base Url directly and skips the check.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' The getter adds nothing. The shadowing exists only so that the setter can run
                ' its credential logic.
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold. Example: the old address is localhost port 8080,
                ' the flag is still False, and the new address is on another host, so credentials
                ' reset to False. If the new address were localhost port 9000, the third test
                ' would fail and credentials would stay True. AndAlso stops early, so the new
                ' value is parsed here only when the first two conditions hold.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Written to MyBase so the flag stays False. Going through the shadowing
                    ' property would mark this reset as an explicit choice and stop any later
                    ' reset logic from running.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Must come after the check above, because the check reads the old address from
                ' MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment counts as an explicit choice, even one that repeats the value already in
        ''' effect. From then on, Url changes keep whatever value was set here.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' Reports the base value, whichever path set it last: this setter, the
                ' constructor, or the reset inside the Url setter.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' The base class holds the only copy of this setting. Requests read credentials
                ' from there, not from this class.
                MyBase.UseDefaultCredentials = value
                ' Set after the base assignment. The constructor relies on this side effect and
                ' then clears the flag again.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Completion events fire only for Async calls; blocking calls return their result
        ''' directly. Under the event-based pattern the base class uses, a handler runs on the
        ''' synchronization context that was current when the Async call was made, for example the
        ''' UI thread in a forms application.
        ''' </summary>
        Public Event PrintAccountStatementCompleted As PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Raised by OnEMailAccountStatementOperationCompleted. Its arguments carry the reply
        ''' together with Error, Cancelled and UserState, so a failed send is reported here instead
        ''' of being thrown.
        ''' </summary>
        Public Event EMailAccountStatementCompleted As EMailAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' A handler attached here receives every FaxAccountStatementAsync completion on this
        ''' proxy. UserState tells overlapping calls apart.
        ''' </summary>
        Public Event FaxAccountStatementCompleted As FaxAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Fires once for each finished AXA_PrintInlandAccountStatementAsync call, as long as a
        ''' handler is attached when that call completes.
        ''' </summary>
        Public Event AXA_PrintInlandAccountStatementCompleted As AXA_PrintInlandAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Only the reply, the error, the cancel flag and the caller's userState come back here.
        ''' The pwd value sent with the request is not among them.
        ''' </summary>
        Public Event PrintAccountStatementwithPasswordCompleted As PrintAccountStatementwithPasswordCompletedEventHandler
        
        ''' <summary>
        ''' Raised with sender set to this proxy and with the typed arguments built in
        ''' OnUTIML_PrintAccountStatementOperationCompleted.
        ''' </summary>
        Public Event UTIML_PrintAccountStatementCompleted As UTIML_PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Each completion gets a new INLAND_PrintAccountStatementCompletedEventArgs. Two
        ''' completions share nothing except the sender.
        ''' </summary>
        Public Event INLAND_PrintAccountStatementCompleted As INLAND_PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Carries the outcome of AXISMF_PrintAccountStatementAsync. Handlers cannot see which
        ''' Detail value was sent unless the caller puts it into userState.
        ''' </summary>
        Public Event AXISMF_PrintAccountStatementCompleted As AXISMF_PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' The event for the nine-value portfolio operation. Keep it distinct from
        ''' WELNEREX_PANPortfolioAccountStatementCompleted, which reports the eleven-value one.
        ''' </summary>
        Public Event WELNEREX_PANbasedPrintPortfolioStatementCompleted As WELNEREX_PANbasedPrintPortfolioStatementCompletedEventHandler
        
        ''' <summary>
        ''' Reports ARABIC_PrintAccountStatementAsync. A handler detached before completion receives
        ''' nothing for calls still pending.
        ''' </summary>
        Public Event ARABIC_PrintAccountStatementCompleted As ARABIC_PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Raised for RelianceNewSOa_PrintAccountStatementAsync completions, one event per finished
        ''' call.
        ''' </summary>
        Public Event RelianceNewSOa_PrintAccountStatementCompleted As RelianceNewSOa_PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Reports the eleven-value WELNEREX_PANPortfolioAccountStatementAsync, which also carries
        ''' StrBranchConfirm and FlagLogo.
        ''' </summary>
        Public Event WELNEREX_PANPortfolioAccountStatementCompleted As WELNEREX_PANPortfolioAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Reports UTIUNPAID_PrintLetterAsync. Since all six request values are strings, userState
        ''' is the simplest way to tag which letter a completion belongs to.
        ''' </summary>
        Public Event UTIUNPAID_PrintLetterCompleted As UTIUNPAID_PrintLetterCompletedEventHandler
        
        ''' <summary>
        ''' Raised for PrintAccountStatementINExcelAsync, with the same argument pattern as the
        ''' plain statement event.
        ''' </summary>
        Public Event PrintAccountStatementINExcelCompleted As PrintAccountStatementINExcelCompletedEventHandler
        
        ''' <summary>
        ''' Raised for FlexibleAssetStatementAsync completions on this proxy.
        ''' </summary>
        Public Event FlexibleAssetStatementCompleted As FlexibleAssetStatementCompletedEventHandler
        
        ''' <summary>
        ''' Reports RcinformationPrintAccountStatementAsync. The DataSet that was sent is not handed
        ''' back, so a handler that needs it must receive it through userState.
        ''' </summary>
        Public Event RcinformationPrintAccountStatementCompleted As RcinformationPrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Raised when PrintUtiPortfolioStatementAsync finishes, if a handler is attached at that
        ''' moment.
        ''' </summary>
        Public Event PrintUtiPortfolioStatementCompleted As PrintUtiPortfolioStatementCompletedEventHandler
        
        ''' <summary>
        ''' Separate from RcinformationPrintAccountStatementCompleted. A handler on one never sees
        ''' completions of the other.
        ''' </summary>
        Public Event RcinformationPrintAccountStatement_testCompleted As RcinformationPrintAccountStatement_testCompletedEventHandler
        
        ''' <summary>
        ''' Raised for Dormant_PrintAccountStatementAsync completions.
        ''' </summary>
        Public Event Dormant_PrintAccountStatementCompleted As Dormant_PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Reports SpecialSOAs_PrintAccountStatementAsync. The soaname sent is not echoed back in
        ''' the arguments.
        ''' </summary>
        Public Event SpecialSOAs_PrintAccountStatementCompleted As SpecialSOAs_PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Reports PANBAsed_PrintAccountStatementAsync only, not the _New variant, which has its
        ''' own event.
        ''' </summary>
        Public Event PANBAsed_PrintAccountStatementCompleted As PANBAsed_PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Raised when UTI_WarrentletterAsync finishes, carrying that operation's reply and status.
        ''' </summary>
        Public Event UTI_WarrentletterCompleted As UTI_WarrentletterCompletedEventHandler
        
        ''' <summary>
        ''' Reports Print_UtiDividendsummarySOAAsync, the eleven-string-and-Integer operation.
        ''' </summary>
        Public Event Print_UtiDividendsummarySOACompleted As Print_UtiDividendsummarySOACompletedEventHandler
        
        ''' <summary>
        ''' Raised when UTI_PrintRCletterAsync finishes.
        ''' </summary>
        Public Event UTI_PrintRCletterCompleted As UTI_PrintRCletterCompletedEventHandler
        
        ''' <summary>
        ''' Reports PrintAgentwiseSOAAsync. As with the blocking call, the reply's runtime type has
        ''' to be checked before use.
        ''' </summary>
        Public Event PrintAgentwiseSOACompleted As PrintAgentwiseSOACompletedEventHandler
        
        ''' <summary>
        ''' Raised when Print_CapitalGainStatementAsync finishes.
        ''' </summary>
        Public Event Print_CapitalGainStatementCompleted As Print_CapitalGainStatementCompletedEventHandler
        
        ''' <summary>
        ''' Reports Print_STTLetterAsync completions on this proxy.
        ''' </summary>
        Public Event Print_STTLetterCompleted As Print_STTLetterCompletedEventHandler
        
        ''' <summary>
        ''' Raised for RMF_AllotmentAndRedemptionAsync, never for Print_AllotmentAndRedemptionAsync,
        ''' even though the parameters match.
        ''' </summary>
        Public Event RMF_AllotmentAndRedemptionCompleted As RMF_AllotmentAndRedemptionCompletedEventHandler
        
        ''' <summary>
        ''' Raised for Print_AllotmentAndRedemptionAsync completions only.
        ''' </summary>
        Public Event Print_AllotmentAndRedemptionCompleted As Print_AllotmentAndRedemptionCompletedEventHandler
        
        ''' <summary>
        ''' Reports print_axiseditablesoastatementAsync. The lowercase event name follows the
        ''' operation name exactly.
        ''' </summary>
        Public Event print_axiseditablesoastatementCompleted As print_axiseditablesoastatementCompletedEventHandler
        
        ''' <summary>
        ''' Raised for PANBAsed_PrintAccountStatement_NewAsync, separately from the older PANBAsed
        ''' event.
        ''' </summary>
        Public Event PANBAsed_PrintAccountStatement_NewCompleted As PANBAsed_PrintAccountStatement_NewCompletedEventHandler
        
        ''' <summary>
        ''' Reports TestrcintimationAsync, whose single reply value is a Short.
        ''' </summary>
        Public Event TestrcintimationCompleted As TestrcintimationCompletedEventHandler
        
        ''' <summary>
        ''' Reports generatepdfAsync, whose reply is a String that may be Nothing.
        ''' </summary>
        Public Event generatepdfCompleted As generatepdfCompletedEventHandler
        
        ''' <summary>
        ''' Raised when print_NctLetterAsync finishes.
        ''' </summary>
        Public Event print_NctLetterCompleted As print_NctLetterCompletedEventHandler
        
        ''' <summary>
        ''' Reports INLAND_BulkDividendPrintAccountStatementAsync, whose request puts type before
        ''' FlagLogo.
        ''' </summary>
        Public Event INLAND_BulkDividendPrintAccountStatementCompleted As INLAND_BulkDividendPrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Document/literal, wrapped. The request is one element named after the operation, with
        ''' one child element per parameter, named exactly as the parameter is named here. Renaming
        ''' a parameter changes the element that is sent, and the service no longer receives that
        ''' value. The first string is the SOAPAction header, which selects the operation on the
        ''' server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PrintAccountStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PrintAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Invoke finds the operation by the name passed as a string, so that string must equal
            ' this function's name. The argument array must list the values in declared parameter
            ' order, because they are serialized by position. sAcno and RefNo are Double, and not
            ' every whole number above 2^53 (9,007,199,254,740,992) can be stored exactly. For
            ' example, 9,007,199,254,740,993 is sent as 9,007,199,254,740,992.
            Dim results() As Object = Me.Invoke("PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo})
            ' Transport failures and SOAP faults are thrown from Invoke, so reaching this line
            ' means a response arrived. The base64 element is already decoded to bytes here. If
            ' results(0) is Nothing, the function returns Nothing rather than throwing, so callers
            ' should check before writing the document out.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Forwards Nothing as userState, so the completed event carries Nothing as its UserState
        ''' and cannot tell this call apart from others started the same way.
        ''' </summary>
        Public Overloads Sub PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean)
            ' The trailing Nothing makes overload resolution pick the eleven-parameter version,
            ' and the ten request values pass through unchanged and in order.
            Me.PrintAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same arguments as the blocking call. userState travels untouched to the completed event
        ''' and is the object CancelAsync matches against.
        ''' </summary>
        Public Overloads Sub PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal userState As Object)
            ' Created once, on the first Async call of this operation, and kept for later calls.
            If (Me.PrintAccountStatementOperationCompleted Is Nothing) Then
                ' The delegate is bound to this instance, so the completion raises the event on
                ' the same proxy that started the call.
                Me.PrintAccountStatementOperationCompleted = AddressOf Me.OnPrintAccountStatementOperationCompleted
            End If
            ' Returns at once; the result arrives only through PrintAccountStatementCompleted. The
            ' argument array must be kept in the same order as in the blocking function above.
            Me.InvokeAsync("PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo}, Me.PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the background request finishes. Errors and cancellation arrive inside arg
        ''' instead of being thrown.
        ''' </summary>
        Private Sub OnPrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' PrintAccountStatementCompletedEvent is the delegate field Visual Basic declares
            ' behind the event. When it is Nothing no event is raised, and the outcome of the
            ' call, including any error, is dropped.
            If (Not (Me.PrintAccountStatementCompletedEvent) Is Nothing) Then
                ' The base class always passes an InvokeCompletedEventArgs to completion
                ' callbacks, so this cast matches what arrives.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied into the typed arguments
                ' unchanged. Every handler below follows this same pattern for its own operation.
                RaiseEvent PrintAccountStatementCompleted(Me, New PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Here StmtFrom and StmtType are typed StatementFrom and StatementType, not Integer as in
        ''' the print operations, so values must be converted before they can be passed from one
        ''' kind of operation to the other. ToIds and CcIds are each sent as one string element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/EMailAccountStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function EMailAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As StatementFrom, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As StatementType, ByVal ToIds As String, ByVal CcIds As String) As Boolean
            ' Ten arguments, in declared order. The two address strings come last, where the print
            ' operations have StrBranchConfirm and FlagLogo.
            Dim results() As Object = Me.Invoke("EMailAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, ToIds, CcIds})
            ' If results(0) is Nothing, CType gives False, so a missing result reads the same as a
            ' False reply.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Forwards Nothing as userState, so the completed event cannot tell this call apart from
        ''' other calls made without a state object.
        ''' </summary>
        Public Overloads Sub EMailAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As StatementFrom, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As StatementType, ByVal ToIds As String, ByVal CcIds As String)
            ' The trailing Nothing selects the userState overload below. The ten request values
            ' pass through in declared order.
            Me.EMailAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, ToIds, CcIds, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is not put into the request array. It stays on the client and is handed back
        ''' in the completed event.
        ''' </summary>
        Public Overloads Sub EMailAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As StatementFrom, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As StatementType, ByVal ToIds As String, ByVal CcIds As String, ByVal userState As Object)
            ' The test and the assignment are not locked. If two threads race here, both create
            ' delegates to the same handler, so either one serves.
            If (Me.EMailAccountStatementOperationCompleted Is Nothing) Then
                ' Bound to OnEMailAccountStatementOperationCompleted, which raises
                ' EMailAccountStatementCompleted.
                Me.EMailAccountStatementOperationCompleted = AddressOf Me.OnEMailAccountStatementOperationCompleted
            End If
            ' A new array is built for each call, and value-type arguments such as sAcno are boxed
            ' into it now. Later changes to the caller's variables therefore do not reach this
            ' request.
            Me.InvokeAsync("EMailAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, ToIds, CcIds}, Me.EMailAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The Object parameter matches the SendOrPostCallback signature, which is why arg is cast
        ''' before use.
        ''' </summary>
        Private Sub OnEMailAccountStatementOperationCompleted(ByVal arg As Object)
            ' The event field is read when the call completes, not when it starts, so a handler
            ' attached after EMailAccountStatementAsync returns still receives this result if it
            ' is attached before completion.
            If (Not (Me.EMailAccountStatementCompletedEvent) Is Nothing) Then
                ' invokeArgs.Results is the same kind of array the blocking function reads, with
                ' the reply at index 0.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' sender is this proxy, so one handler shared by several proxies can tell which
                ' one finished.
                RaiseEvent EMailAccountStatementCompleted(Me, New EMailAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same leading parameters as EMailAccountStatement, through StmtType, with the same enum
        ''' types. A single FaxNo string replaces the two address strings.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/FaxAccountStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FaxAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As StatementFrom, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As StatementType, ByVal FaxNo As String) As Boolean
            ' Nine arguments. FaxNo is last.
            Dim results() As Object = Me.Invoke("FaxAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FaxNo})
            ' As with e-mail, a Nothing result becomes False.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Passes no userState, so this call cannot be singled out by CancelAsync or told apart in
        ''' the completed event.
        ''' </summary>
        Public Overloads Sub FaxAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As StatementFrom, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As StatementType, ByVal FaxNo As String)
            ' FaxNo is followed by Nothing. The nine request values keep their declared order.
            Me.FaxAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FaxNo, Nothing)
        End Sub
        
        ''' <summary>
        ''' StmtFrom and StmtType keep their enum types on the Async path as well, so callers
        ''' holding Integer values must convert them here too.
        ''' </summary>
        Public Overloads Sub FaxAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As StatementFrom, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As StatementType, ByVal FaxNo As String, ByVal userState As Object)
            ' Assigned only on the first FaxAccountStatementAsync call, and reused by every later
            ' one.
            If (Me.FaxAccountStatementOperationCompleted Is Nothing) Then
                ' Points at OnFaxAccountStatementOperationCompleted, the only place
                ' FaxAccountStatementCompleted is raised.
                Me.FaxAccountStatementOperationCompleted = AddressOf Me.OnFaxAccountStatementOperationCompleted
            End If
            ' Returns before the fax request is sent. Any failure reaches the caller only through
            ' the completed event.
            Me.InvokeAsync("FaxAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FaxNo}, Me.FaxAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished FaxAccountStatementAsync call, receiving the base class's
        ''' completion object as arg.
        ''' </summary>
        Private Sub OnFaxAccountStatementOperationCompleted(ByVal arg As Object)
            ' When no handler is attached, the Boolean reply and any error are both discarded.
            If (Not (Me.FaxAccountStatementCompletedEvent) Is Nothing) Then
                ' The cast gives typed access to Results, Error, Cancelled and UserState.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A new argument object is built per completion, so handlers never see values left
                ' over from an earlier fax call.
                RaiseEvent FaxAccountStatementCompleted(Me, New FaxAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action string is split across two lines with &amp;. The joined value must read
        ''' exactly as the operation name after the namespace path, or the server will not match the
        ''' operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/AXA_PrintInlandAccountStatemen"& _ 
            "t", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AXA_PrintInlandAccountStatement(ByVal Fund As String, ByVal RefNo As String, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Unlike most statement operations there is no sAcno, and RefNo is a String. The
            ' reference number is therefore sent as text, exactly as given, without the Double
            ' precision limit.
            Dim results() As Object = Me.Invoke("AXA_PrintInlandAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo})
            ' Index 0 is the return element. With no ByRef parameters, results holds only that one
            ' entry.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Parameter list matches the blocking function, so the string RefNo applies here as well.
        ''' </summary>
        Public Overloads Sub AXA_PrintInlandAccountStatementAsync(ByVal Fund As String, ByVal RefNo As String, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean)
            ' The string RefNo and the trailing Nothing pass through. The argument list has no
            ' sAcno, unlike most statement operations.
            Me.AXA_PrintInlandAccountStatementAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState goes only to InvokeAsync's last argument, never into the request body.
        ''' </summary>
        Public Overloads Sub AXA_PrintInlandAccountStatementAsync(ByVal Fund As String, ByVal RefNo As String, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal userState As Object)
            ' The delegate is created on the first call and reused afterwards, so repeated calls
            ' do not allocate new callbacks.
            If (Me.AXA_PrintInlandAccountStatementOperationCompleted Is Nothing) Then
                ' Bound to this instance's handler. A completion always reports on the proxy that
                ' made the call.
                Me.AXA_PrintInlandAccountStatementOperationCompleted = AddressOf Me.OnAXA_PrintInlandAccountStatementOperationCompleted
            End If
            ' The array order must match the blocking function: Fund, RefNo, ToDate, and so on
            ' through FlagLogo, nine values in all.
            Me.InvokeAsync("AXA_PrintInlandAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo}, Me.AXA_PrintInlandAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the base completion object and turns it into
        ''' AXA_PrintInlandAccountStatementCompletedEventArgs.
        ''' </summary>
        Private Sub OnAXA_PrintInlandAccountStatementOperationCompleted(ByVal arg As Object)
            ' The delegate field is checked at completion time. With no handler the result is
            ' dropped.
            If (Not (Me.AXA_PrintInlandAccountStatementCompletedEvent) Is Nothing) Then
                ' Typed access to the four values that are forwarded unchanged to the event.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised with sender set to Me, so handlers can reach this proxy, for example to
                ' start a follow-up call.
                RaiseEvent AXA_PrintInlandAccountStatementCompleted(Me, New AXA_PrintInlandAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Split action string: the two pieces join to the full operation name
        ''' PrintAccountStatementwithPassword.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PrintAccountStatementwithPas"& _ 
            "sword", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PrintAccountStatementwithPassword(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The same ten arguments as PrintAccountStatement, in the same order, with pwd
            ' appended last.
            Dim results() As Object = Me.Invoke("PrintAccountStatementwithPassword", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd})
            ' CType to Byte() succeeds only for a byte array or Nothing. Any other runtime type
            ' would throw InvalidCastException.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Eleven values including pwd, followed by Nothing for userState.
        ''' </summary>
        Public Overloads Sub PrintAccountStatementwithPasswordAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String)
            ' Forwards in declared order. pwd stays in last place.
            Me.PrintAccountStatementwithPasswordAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the twelfth parameter and is not sent to the service.
        ''' </summary>
        Public Overloads Sub PrintAccountStatementwithPasswordAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String, ByVal userState As Object)
            ' The field is checked before each call. It is Nothing only before the first Async
            ' call of this operation.
            If (Me.PrintAccountStatementwithPasswordOperationCompleted Is Nothing) Then
                ' Binds the completion to OnPrintAccountStatementwithPasswordOperationCompleted on
                ' this instance.
                Me.PrintAccountStatementwithPasswordOperationCompleted = AddressOf Me.OnPrintAccountStatementwithPasswordOperationCompleted
            End If
            ' Eleven values, the last being pwd. A mismatch with the blocking function's order
            ' would send the values under the wrong element names.
            Me.InvokeAsync("PrintAccountStatementwithPassword", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd}, Me.PrintAccountStatementwithPasswordOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once for each finished PrintAccountStatementwithPasswordAsync call.
        ''' </summary>
        Private Sub OnPrintAccountStatementwithPasswordOperationCompleted(ByVal arg As Object)
            ' Reads the event's backing field. A Nothing here means no subscriber, and the
            ' completion is ignored.
            If (Not (Me.PrintAccountStatementwithPasswordCompletedEvent) Is Nothing) Then
                ' The same conversion used by every handler in this class.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Error from the base completion reaches the handler unchanged, so transport
                ' and SOAP failures appear here.
                RaiseEvent PrintAccountStatementwithPasswordCompleted(Me, New PrintAccountStatementwithPasswordCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same parameter list as PrintAccountStatementwithPassword; only the operation name and
        ''' action differ.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/UTIML_PrintAccountStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UTIML_PrintAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Argument order matches PrintAccountStatementwithPassword, ending with pwd.
            Dim results() As Object = Me.Invoke("UTIML_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd})
            ' A missing element gives Nothing. A present but empty element gives a zero-length
            ' array.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Same eleven values as PrintAccountStatementwithPasswordAsync. Only the operation name
        ''' sent differs.
        ''' </summary>
        Public Overloads Sub UTIML_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String)
            ' Appends Nothing as userState and forwards.
            Me.UTIML_PrintAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is kept on the client side only and returned in
        ''' UTIML_PrintAccountStatementCompleted.
        ''' </summary>
        Public Overloads Sub UTIML_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String, ByVal userState As Object)
            ' The lazy check runs before every call but assigns only the first time.
            If (Me.UTIML_PrintAccountStatementOperationCompleted Is Nothing) Then
                ' Bound to OnUTIML_PrintAccountStatementOperationCompleted.
                Me.UTIML_PrintAccountStatementOperationCompleted = AddressOf Me.OnUTIML_PrintAccountStatementOperationCompleted
            End If
            ' The operation name string must equal the method name, or the base class cannot find
            ' the matching method metadata.
            Me.InvokeAsync("UTIML_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd}, Me.UTIML_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry point for UTIML_PrintAccountStatementAsync.
        ''' </summary>
        Private Sub OnUTIML_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' No subscriber means no event, and the reply is lost.
            If (Not (Me.UTIML_PrintAccountStatementCompletedEvent) Is Nothing) Then
                ' Casts the completion object to read its four forwarded values.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Builds UTIML_PrintAccountStatementCompletedEventArgs from those values without
                ' changing them.
                RaiseEvent UTIML_PrintAccountStatementCompleted(Me, New UTIML_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same parameter list as PrintAccountStatement, including FlagLogo as the last value.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/INLAND_PrintAccountStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function INLAND_PrintAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Ten arguments; the Double precision limit on sAcno and RefNo applies here as well.
            Dim results() As Object = Me.Invoke("INLAND_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo})
            ' Returns the decoded bytes as they came from the response element.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Ten values, then Nothing for userState.
        ''' </summary>
        Public Overloads Sub INLAND_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean)
            ' The forwarding keeps FlagLogo in last place among the request values.
            Me.INLAND_PrintAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState travels alongside the request but is never serialized.
        ''' </summary>
        Public Overloads Sub INLAND_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal userState As Object)
            ' Assigned once. Later calls skip this block.
            If (Me.INLAND_PrintAccountStatementOperationCompleted Is Nothing) Then
                ' Points at OnINLAND_PrintAccountStatementOperationCompleted on this instance.
                Me.INLAND_PrintAccountStatementOperationCompleted = AddressOf Me.OnINLAND_PrintAccountStatementOperationCompleted
            End If
            ' Ten values in PrintAccountStatement order. sAcno and RefNo are boxed as Double at
            ' this point.
            Me.InvokeAsync("INLAND_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo}, Me.INLAND_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Called by the base class when INLAND_PrintAccountStatementAsync finishes.
        ''' </summary>
        Private Sub OnINLAND_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' The check happens at completion, so a handler attached after the Async call but
            ' before it ends still counts.
            If (Not (Me.INLAND_PrintAccountStatementCompletedEvent) Is Nothing) Then
                ' Typed view of the completion data.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises INLAND_PrintAccountStatementCompleted with Results, Error, Cancelled and
                ' UserState unchanged.
                RaiseEvent INLAND_PrintAccountStatementCompleted(Me, New INLAND_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Split action string: the two pieces join to the full operation name
        ''' AXISMF_PrintAccountStatement.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/AXISMF_PrintAccountStatemen"& _ 
            "t", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AXISMF_PrintAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal Detail As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Detail sits between FlagLogo and pwd. FlagLogo and Detail are both Boolean and
            ' adjacent, so swapping them compiles without complaint and silently changes the
            ' request.
            Dim results() As Object = Me.Invoke("AXISMF_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Detail, pwd})
            ' Index 0 holds the base64 element, already decoded into bytes.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Twelve request values. Detail comes after FlagLogo and before pwd.
        ''' </summary>
        Public Overloads Sub AXISMF_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal Detail As Boolean, ByVal pwd As String)
            ' Passes all twelve in order, then Nothing for userState.
            Me.AXISMF_PrintAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Detail, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' The thirteenth parameter, userState, is not part of the request.
        ''' </summary>
        Public Overloads Sub AXISMF_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal Detail As Boolean, ByVal pwd As String, ByVal userState As Object)
            ' The delegate is made once and shared by later calls.
            If (Me.AXISMF_PrintAccountStatementOperationCompleted Is Nothing) Then
                ' Binds to OnAXISMF_PrintAccountStatementOperationCompleted.
                Me.AXISMF_PrintAccountStatementOperationCompleted = AddressOf Me.OnAXISMF_PrintAccountStatementOperationCompleted
            End If
            ' Twelve values. Swapping FlagLogo and Detail here would still compile, just as in the
            ' blocking function.
            Me.InvokeAsync("AXISMF_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Detail, pwd}, Me.AXISMF_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for AXISMF_PrintAccountStatementAsync.
        ''' </summary>
        Private Sub OnAXISMF_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the completion is dropped.
            If (Not (Me.AXISMF_PrintAccountStatementCompletedEvent) Is Nothing) Then
                ' Exposes the four values the base class reports for this call.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises the operation's own event. No other operation's event fires for this
                ' call.
                RaiseEvent AXISMF_PrintAccountStatementCompleted(Me, New AXISMF_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' No StrBranchConfirm and no FlagLogo. uploadFlag, a String, follows StmtType directly.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/WELNEREX_PANbasedPrintPortfolioS"& _ 
            "tatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function WELNEREX_PANbasedPrintPortfolioStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal uploadFlag As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Nine arguments. uploadFlag is last.
            Dim results() As Object = Me.Invoke("WELNEREX_PANbasedPrintPortfolioStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, uploadFlag})
            ' With nine values and no FlagLogo, the reply is still a byte array decoded from
            ' base64.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Nine values ending with uploadFlag, then Nothing.
        ''' </summary>
        Public Overloads Sub WELNEREX_PANbasedPrintPortfolioStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal uploadFlag As String)
            ' Forwards in declared order, with uploadFlag last among the request values.
            Me.WELNEREX_PANbasedPrintPortfolioStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, uploadFlag, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the tenth parameter, returned in the event and never sent.
        ''' </summary>
        Public Overloads Sub WELNEREX_PANbasedPrintPortfolioStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal uploadFlag As String, ByVal userState As Object)
            ' The delegate is created only when the field is still Nothing.
            If (Me.WELNEREX_PANbasedPrintPortfolioStatementOperationCompleted Is Nothing) Then
                ' Bound to OnWELNEREX_PANbasedPrintPortfolioStatementOperationCompleted.
                Me.WELNEREX_PANbasedPrintPortfolioStatementOperationCompleted = AddressOf Me.OnWELNEREX_PANbasedPrintPortfolioStatementOperationCompleted
            End If
            ' Nine values: Fund through StmtType, then uploadFlag. StrBranchConfirm and FlagLogo
            ' are not sent for this operation.
            Me.InvokeAsync("WELNEREX_PANbasedPrintPortfolioStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, uploadFlag}, Me.WELNEREX_PANbasedPrintPortfolioStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for the nine-value portfolio operation.
        ''' </summary>
        Private Sub OnWELNEREX_PANbasedPrintPortfolioStatementOperationCompleted(ByVal arg As Object)
            ' Tests the backing field of WELNEREX_PANbasedPrintPortfolioStatementCompleted.
            If (Not (Me.WELNEREX_PANbasedPrintPortfolioStatementCompletedEvent) Is Nothing) Then
                ' Typed view of the base completion.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the four values into this operation's event arguments.
                RaiseEvent WELNEREX_PANbasedPrintPortfolioStatementCompleted(Me, New WELNEREX_PANbasedPrintPortfolioStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same parameter list as PrintAccountStatement.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/ARABIC_PrintAccountStatemen"& _ 
            "t", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ARABIC_PrintAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Ten arguments, in the same order as PrintAccountStatement.
            Dim results() As Object = Me.Invoke("ARABIC_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo})
            ' A byte array or Nothing. Callers should test for Nothing before saving the result.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Ten values plus Nothing for userState.
        ''' </summary>
        Public Overloads Sub ARABIC_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean)
            ' Keeps the PrintAccountStatement order when forwarding.
            Me.ARABIC_PrintAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState comes back in ARABIC_PrintAccountStatementCompleted and is not sent.
        ''' </summary>
        Public Overloads Sub ARABIC_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal userState As Object)
            ' Lazy, one-time creation of the completion delegate.
            If (Me.ARABIC_PrintAccountStatementOperationCompleted Is Nothing) Then
                ' Bound to OnARABIC_PrintAccountStatementOperationCompleted.
                Me.ARABIC_PrintAccountStatementOperationCompleted = AddressOf Me.OnARABIC_PrintAccountStatementOperationCompleted
            End If
            ' Ten values in PrintAccountStatement order under the ARABIC_PrintAccountStatement
            ' operation name.
            Me.InvokeAsync("ARABIC_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo}, Me.ARABIC_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when ARABIC_PrintAccountStatementAsync completes.
        ''' </summary>
        Private Sub OnARABIC_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' Skips everything when no handler is attached.
            If (Not (Me.ARABIC_PrintAccountStatementCompletedEvent) Is Nothing) Then
                ' Casts arg to read the completion data.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises the event with sender Me and the forwarded values.
                RaiseEvent ARABIC_PrintAccountStatementCompleted(Me, New ARABIC_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same parameter list as PrintAccountStatementwithPassword, with pwd last.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/RelianceNewSOa_PrintAccountSt"& _ 
            "atement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RelianceNewSOa_PrintAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Eleven arguments, ending with pwd.
            Dim results() As Object = Me.Invoke("RelianceNewSOa_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd})
            ' The reply element is decoded from base64 before this cast.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Eleven values ending with pwd, then Nothing.
        ''' </summary>
        Public Overloads Sub RelianceNewSOa_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String)
            ' Forwards unchanged, so pwd stays in last place.
            Me.RelianceNewSOa_PrintAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is handed back in the completed event and not sent to the service.
        ''' </summary>
        Public Overloads Sub RelianceNewSOa_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String, ByVal userState As Object)
            ' The delegate is created on the first Async call only.
            If (Me.RelianceNewSOa_PrintAccountStatementOperationCompleted Is Nothing) Then
                ' Bound to OnRelianceNewSOa_PrintAccountStatementOperationCompleted.
                Me.RelianceNewSOa_PrintAccountStatementOperationCompleted = AddressOf Me.OnRelianceNewSOa_PrintAccountStatementOperationCompleted
            End If
            ' Eleven values. The order must match the blocking function's array exactly.
            Me.InvokeAsync("RelianceNewSOa_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd}, Me.RelianceNewSOa_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for RelianceNewSOa_PrintAccountStatementAsync.
        ''' </summary>
        Private Sub OnRelianceNewSOa_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' No subscriber means the reply and any error are discarded.
            If (Not (Me.RelianceNewSOa_PrintAccountStatementCompletedEvent) Is Nothing) Then
                ' Typed access to the four forwarded values.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises RelianceNewSOa_PrintAccountStatementCompleted for this call.
                RaiseEvent RelianceNewSOa_PrintAccountStatementCompleted(Me, New RelianceNewSOa_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The PrintAccountStatement parameter list plus a trailing uploadFlag. Compare the sibling
        ''' operation above, which leaves out StrBranchConfirm and FlagLogo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/WELNEREX_PANPortfolioAccountStat"& _ 
            "ement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function WELNEREX_PANPortfolioAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal uploadFlag As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Eleven arguments; uploadFlag follows FlagLogo.
            Dim results() As Object = Me.Invoke("WELNEREX_PANPortfolioAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, uploadFlag})
            ' Returns the decoded reply, or Nothing when the element was absent.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Eleven values with uploadFlag last, then Nothing.
        ''' </summary>
        Public Overloads Sub WELNEREX_PANPortfolioAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal uploadFlag As String)
            ' Forwards with uploadFlag after FlagLogo, in declared order.
            Me.WELNEREX_PANPortfolioAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, uploadFlag, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the twelfth parameter and stays on the client.
        ''' </summary>
        Public Overloads Sub WELNEREX_PANPortfolioAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal uploadFlag As String, ByVal userState As Object)
            ' Assigned only the first time this operation is called asynchronously.
            If (Me.WELNEREX_PANPortfolioAccountStatementOperationCompleted Is Nothing) Then
                ' Bound to OnWELNEREX_PANPortfolioAccountStatementOperationCompleted.
                Me.WELNEREX_PANPortfolioAccountStatementOperationCompleted = AddressOf Me.OnWELNEREX_PANPortfolioAccountStatementOperationCompleted
            End If
            ' Eleven values. Unlike the nine-value sibling, StrBranchConfirm and FlagLogo are
            ' included before uploadFlag.
            Me.InvokeAsync("WELNEREX_PANPortfolioAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, uploadFlag}, Me.WELNEREX_PANPortfolioAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for the eleven-value portfolio operation.
        ''' </summary>
        Private Sub OnWELNEREX_PANPortfolioAccountStatementOperationCompleted(ByVal arg As Object)
            ' Checks for a subscriber at completion time.
            If (Not (Me.WELNEREX_PANPortfolioAccountStatementCompletedEvent) Is Nothing) Then
                ' Typed view of the completion.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the four values unchanged into this operation's event.
                RaiseEvent WELNEREX_PANPortfolioAccountStatementCompleted(Me, New WELNEREX_PANPortfolioAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' No account or reference number. The letter is selected by Fund, Scheme, Plan and
        ''' WarDate.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/UTIUNPAID_PrintLetter", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UTIUNPAID_PrintLetter(ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal WarDate As String, ByVal Type As String, ByVal User As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' All six parameters are String, so a wrong order still compiles. The values would
            ' then be sent in the wrong elements.
            Dim results() As Object = Me.Invoke("UTIUNPAID_PrintLetter", New Object() {Fund, Scheme, Plan, WarDate, Type, User})
            ' The letter comes back as bytes, with no account number involved in the request.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Six strings, then Nothing for userState.
        ''' </summary>
        Public Overloads Sub UTIUNPAID_PrintLetterAsync(ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal WarDate As String, ByVal Type As String, ByVal User As String)
            ' All six are strings, so the order here is the only thing keeping each value in its
            ' own element.
            Me.UTIUNPAID_PrintLetterAsync(Fund, Scheme, Plan, WarDate, Type, User, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is not among the six request values.
        ''' </summary>
        Public Overloads Sub UTIUNPAID_PrintLetterAsync(ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal WarDate As String, ByVal Type As String, ByVal User As String, ByVal userState As Object)
            ' The delegate is made once per instance.
            If (Me.UTIUNPAID_PrintLetterOperationCompleted Is Nothing) Then
                ' Bound to OnUTIUNPAID_PrintLetterOperationCompleted.
                Me.UTIUNPAID_PrintLetterOperationCompleted = AddressOf Me.OnUTIUNPAID_PrintLetterOperationCompleted
            End If
            ' Six strings in the order Fund, Scheme, Plan, WarDate, Type, User.
            Me.InvokeAsync("UTIUNPAID_PrintLetter", New Object() {Fund, Scheme, Plan, WarDate, Type, User}, Me.UTIUNPAID_PrintLetterOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for UTIUNPAID_PrintLetterAsync.
        ''' </summary>
        Private Sub OnUTIUNPAID_PrintLetterOperationCompleted(ByVal arg As Object)
            ' With no handler, the completion is ignored.
            If (Not (Me.UTIUNPAID_PrintLetterCompletedEvent) Is Nothing) Then
                ' Casts arg for typed access.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises UTIUNPAID_PrintLetterCompleted with the forwarded values.
                RaiseEvent UTIUNPAID_PrintLetterCompleted(Me, New UTIUNPAID_PrintLetterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Split action string: the pieces join to the full operation name
        ''' PrintAccountStatementINExcel.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PrintAccountStatementINExcel"& _ 
            "", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PrintAccountStatementINExcel(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Same arguments as PrintAccountStatement. The result is returned as the same kind of
            ' byte array.
            Dim results() As Object = Me.Invoke("PrintAccountStatementINExcel", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo})
            ' The cast is the same as in PrintAccountStatement. Nothing here distinguishes the
            ' Excel output from other byte replies.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Ten values, then Nothing.
        ''' </summary>
        Public Overloads Sub PrintAccountStatementINExcelAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean)
            ' Forwards in PrintAccountStatement order.
            Me.PrintAccountStatementINExcelAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is returned in the event and is not sent.
        ''' </summary>
        Public Overloads Sub PrintAccountStatementINExcelAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal userState As Object)
            ' Lazy one-time assignment.
            If (Me.PrintAccountStatementINExcelOperationCompleted Is Nothing) Then
                ' Bound to OnPrintAccountStatementINExcelOperationCompleted.
                Me.PrintAccountStatementINExcelOperationCompleted = AddressOf Me.OnPrintAccountStatementINExcelOperationCompleted
            End If
            ' Ten values under the PrintAccountStatementINExcel operation name.
            Me.InvokeAsync("PrintAccountStatementINExcel", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo}, Me.PrintAccountStatementINExcelOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for PrintAccountStatementINExcelAsync.
        ''' </summary>
        Private Sub OnPrintAccountStatementINExcelOperationCompleted(ByVal arg As Object)
            ' No handler means no event.
            If (Not (Me.PrintAccountStatementINExcelCompletedEvent) Is Nothing) Then
                ' Typed view of the completion data.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises this operation's event with sender Me.
                RaiseEvent PrintAccountStatementINExcelCompleted(Me, New PrintAccountStatementINExcelCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same parameter list as PrintAccountStatement.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/FlexibleAssetStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FlexibleAssetStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Ten arguments, in PrintAccountStatement order.
            Dim results() As Object = Me.Invoke("FlexibleAssetStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo})
            ' Index 0 is the single return element of this wrapped response.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Ten values plus Nothing.
        ''' </summary>
        Public Overloads Sub FlexibleAssetStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean)
            ' Forwards unchanged.
            Me.FlexibleAssetStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState stays on the client.
        ''' </summary>
        Public Overloads Sub FlexibleAssetStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal userState As Object)
            ' The delegate is created on first use only.
            If (Me.FlexibleAssetStatementOperationCompleted Is Nothing) Then
                ' Bound to OnFlexibleAssetStatementOperationCompleted.
                Me.FlexibleAssetStatementOperationCompleted = AddressOf Me.OnFlexibleAssetStatementOperationCompleted
            End If
            ' Ten values in PrintAccountStatement order.
            Me.InvokeAsync("FlexibleAssetStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo}, Me.FlexibleAssetStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for FlexibleAssetStatementAsync.
        ''' </summary>
        Private Sub OnFlexibleAssetStatementOperationCompleted(ByVal arg As Object)
            ' Checks the event's backing field.
            If (Not (Me.FlexibleAssetStatementCompletedEvent) Is Nothing) Then
                ' Casts arg to the base completion type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises FlexibleAssetStatementCompleted.
                RaiseEvent FlexibleAssetStatementCompleted(Me, New FlexibleAssetStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Split action string: the two pieces join to the full operation name
        ''' RcinformationPrintAccountStatement.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/RcinformationPrintAccountStat"& _ 
            "ement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RcinformationPrintAccountStatement(ByVal Fund As String, ByVal ReminderFlag As String, ByVal details As System.Data.DataSet) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' details is a whole DataSet. When serialized it writes its schema along with its
            ' rows, so the request grows with both the table layout and the row count.
            Dim results() As Object = Me.Invoke("RcinformationPrintAccountStatement", New Object() {Fund, ReminderFlag, details})
            ' Only the reply bytes come back. The DataSet sent in the request is not returned.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Three values, with the DataSet last, then Nothing for userState.
        ''' </summary>
        Public Overloads Sub RcinformationPrintAccountStatementAsync(ByVal Fund As String, ByVal ReminderFlag As String, ByVal details As System.Data.DataSet)
            ' Forwards Fund, ReminderFlag and details in that order.
            Me.RcinformationPrintAccountStatementAsync(Fund, ReminderFlag, details, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the fourth parameter and is not serialized.
        ''' </summary>
        Public Overloads Sub RcinformationPrintAccountStatementAsync(ByVal Fund As String, ByVal ReminderFlag As String, ByVal details As System.Data.DataSet, ByVal userState As Object)
            ' The delegate is created once.
            If (Me.RcinformationPrintAccountStatementOperationCompleted Is Nothing) Then
                ' Bound to OnRcinformationPrintAccountStatementOperationCompleted.
                Me.RcinformationPrintAccountStatementOperationCompleted = AddressOf Me.OnRcinformationPrintAccountStatementOperationCompleted
            End If
            ' The DataSet is passed by reference in the array. Its contents are serialized when
            ' the request is written, not when this array is built.
            Me.InvokeAsync("RcinformationPrintAccountStatement", New Object() {Fund, ReminderFlag, details}, Me.RcinformationPrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for RcinformationPrintAccountStatementAsync.
        ''' </summary>
        Private Sub OnRcinformationPrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the reply is dropped.
            If (Not (Me.RcinformationPrintAccountStatementCompletedEvent) Is Nothing) Then
                ' Typed access to the completion.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises the operation's event with the four forwarded values.
                RaiseEvent RcinformationPrintAccountStatementCompleted(Me, New RcinformationPrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same parameter list as PrintAccountStatement.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PrintUtiPortfolioStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PrintUtiPortfolioStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Ten arguments, in PrintAccountStatement order.
            Dim results() As Object = Me.Invoke("PrintUtiPortfolioStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo})
            ' Returns the decoded byte array, or Nothing.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Ten values, then Nothing.
        ''' </summary>
        Public Overloads Sub PrintUtiPortfolioStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean)
            ' Keeps the declared order.
            Me.PrintUtiPortfolioStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState comes back in PrintUtiPortfolioStatementCompleted.
        ''' </summary>
        Public Overloads Sub PrintUtiPortfolioStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal userState As Object)
            ' Assigned on the first Async call only.
            If (Me.PrintUtiPortfolioStatementOperationCompleted Is Nothing) Then
                ' Bound to OnPrintUtiPortfolioStatementOperationCompleted.
                Me.PrintUtiPortfolioStatementOperationCompleted = AddressOf Me.OnPrintUtiPortfolioStatementOperationCompleted
            End If
            ' Ten values in PrintAccountStatement order.
            Me.InvokeAsync("PrintUtiPortfolioStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo}, Me.PrintUtiPortfolioStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for PrintUtiPortfolioStatementAsync.
        ''' </summary>
        Private Sub OnPrintUtiPortfolioStatementOperationCompleted(ByVal arg As Object)
            ' Skips when there is no subscriber.
            If (Not (Me.PrintUtiPortfolioStatementCompletedEvent) Is Nothing) Then
                ' Casts arg for typed access.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises PrintUtiPortfolioStatementCompleted.
                RaiseEvent PrintUtiPortfolioStatementCompleted(Me, New PrintUtiPortfolioStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Split action string: the pieces join to the full operation name
        ''' RcinformationPrintAccountStatement_test.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/RcinformationPrintAccountStat"& _ 
            "ement_test", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RcinformationPrintAccountStatement_test(ByVal Fund As String, ByVal ReminderFlag As String, ByVal frmdate As String, ByVal todate As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Takes the dates as two strings, frmdate and todate, in place of the DataSet used by
            ' the operation above. ReminderFlag comes before the dates.
            Dim results() As Object = Me.Invoke("RcinformationPrintAccountStatement_test", New Object() {Fund, ReminderFlag, frmdate, todate})
            ' Index 0 is the reply, decoded from base64.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Four strings, then Nothing.
        ''' </summary>
        Public Overloads Sub RcinformationPrintAccountStatement_testAsync(ByVal Fund As String, ByVal ReminderFlag As String, ByVal frmdate As String, ByVal todate As String)
            ' Forwards Fund, ReminderFlag, frmdate and todate in order.
            Me.RcinformationPrintAccountStatement_testAsync(Fund, ReminderFlag, frmdate, todate, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is not sent with the four strings.
        ''' </summary>
        Public Overloads Sub RcinformationPrintAccountStatement_testAsync(ByVal Fund As String, ByVal ReminderFlag As String, ByVal frmdate As String, ByVal todate As String, ByVal userState As Object)
            ' Lazy one-time delegate creation.
            If (Me.RcinformationPrintAccountStatement_testOperationCompleted Is Nothing) Then
                ' Bound to OnRcinformationPrintAccountStatement_testOperationCompleted.
                Me.RcinformationPrintAccountStatement_testOperationCompleted = AddressOf Me.OnRcinformationPrintAccountStatement_testOperationCompleted
            End If
            ' Four strings. Swapping frmdate and todate would compile and send the dates under the
            ' wrong elements.
            Me.InvokeAsync("RcinformationPrintAccountStatement_test", New Object() {Fund, ReminderFlag, frmdate, todate}, Me.RcinformationPrintAccountStatement_testOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for the _test operation.
        ''' </summary>
        Private Sub OnRcinformationPrintAccountStatement_testOperationCompleted(ByVal arg As Object)
            ' No handler means no event.
            If (Not (Me.RcinformationPrintAccountStatement_testCompletedEvent) Is Nothing) Then
                ' Typed view of the completion.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises RcinformationPrintAccountStatement_testCompleted.
                RaiseEvent RcinformationPrintAccountStatement_testCompleted(Me, New RcinformationPrintAccountStatement_testCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same parameter list as PrintAccountStatementwithPassword.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Dormant_PrintAccountStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Dormant_PrintAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Eleven arguments, ending with pwd.
            Dim results() As Object = Me.Invoke("Dormant_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd})
            ' The same cast as in the other byte-returning operations.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Eleven values ending with pwd, then Nothing.
        ''' </summary>
        Public Overloads Sub Dormant_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String)
            ' Forwards unchanged.
            Me.Dormant_PrintAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState stays on the client side.
        ''' </summary>
        Public Overloads Sub Dormant_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String, ByVal userState As Object)
            ' The delegate is created once.
            If (Me.Dormant_PrintAccountStatementOperationCompleted Is Nothing) Then
                ' Bound to OnDormant_PrintAccountStatementOperationCompleted.
                Me.Dormant_PrintAccountStatementOperationCompleted = AddressOf Me.OnDormant_PrintAccountStatementOperationCompleted
            End If
            ' Eleven values in PrintAccountStatementwithPassword order.
            Me.InvokeAsync("Dormant_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd}, Me.Dormant_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for Dormant_PrintAccountStatementAsync.
        ''' </summary>
        Private Sub OnDormant_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' Checks for a subscriber when the call completes.
            If (Not (Me.Dormant_PrintAccountStatementCompletedEvent) Is Nothing) Then
                ' Casts arg to the base completion type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises Dormant_PrintAccountStatementCompleted.
                RaiseEvent Dormant_PrintAccountStatementCompleted(Me, New Dormant_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' No sAcno, StmtFrom, StmtType or StrBranchConfirm. The Integer soaname sits between
        ''' Branch and FlagLogo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/SpecialSOAs_PrintAccountStat"& _ 
            "ement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SpecialSOAs_PrintAccountStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal UserName As String, ByVal Branch As String, ByVal soaname As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Eight arguments. RefNo is a Double, so the 2^53 precision limit applies.
            Dim results() As Object = Me.Invoke("SpecialSOAs_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, UserName, Branch, soaname, FlagLogo, pwd})
            ' Returns the decoded bytes. A missing element gives Nothing.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Eight values, then Nothing.
        ''' </summary>
        Public Overloads Sub SpecialSOAs_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal UserName As String, ByVal Branch As String, ByVal soaname As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String)
            ' soaname stays between Branch and FlagLogo when forwarding.
            Me.SpecialSOAs_PrintAccountStatementAsync(Fund, RefNo, ToDate, UserName, Branch, soaname, FlagLogo, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the ninth parameter and is never sent.
        ''' </summary>
        Public Overloads Sub SpecialSOAs_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal UserName As String, ByVal Branch As String, ByVal soaname As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String, ByVal userState As Object)
            ' Lazy one-time assignment.
            If (Me.SpecialSOAs_PrintAccountStatementOperationCompleted Is Nothing) Then
                ' Bound to OnSpecialSOAs_PrintAccountStatementOperationCompleted.
                Me.SpecialSOAs_PrintAccountStatementOperationCompleted = AddressOf Me.OnSpecialSOAs_PrintAccountStatementOperationCompleted
            End If
            ' Eight values. soaname is boxed as Integer, so it ranges from -2,147,483,648 to
            ' 2,147,483,647.
            Me.InvokeAsync("SpecialSOAs_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, UserName, Branch, soaname, FlagLogo, pwd}, Me.SpecialSOAs_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for SpecialSOAs_PrintAccountStatementAsync.
        ''' </summary>
        Private Sub OnSpecialSOAs_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' No handler means the completion is dropped.
            If (Not (Me.SpecialSOAs_PrintAccountStatementCompletedEvent) Is Nothing) Then
                ' Typed access to the completion data.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises SpecialSOAs_PrintAccountStatementCompleted.
                RaiseEvent SpecialSOAs_PrintAccountStatementCompleted(Me, New SpecialSOAs_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' No sAcno and no StrBranchConfirm. FlagLogo follows StmtType directly, with pwd last.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PANBAsed_PrintAccountStatemen"& _ 
            "t", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PANBAsed_PrintAccountStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Nine arguments. RefNo is the only number identifying the request.
            Dim results() As Object = Me.Invoke("PANBAsed_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FlagLogo, pwd})
            ' Index 0 holds the reply, already decoded into bytes.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Nine values, then Nothing.
        ''' </summary>
        Public Overloads Sub PANBAsed_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String)
            ' Forwards with FlagLogo directly after StmtType.
            Me.PANBAsed_PrintAccountStatementAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FlagLogo, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState returns in PANBAsed_PrintAccountStatementCompleted only.
        ''' </summary>
        Public Overloads Sub PANBAsed_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String, ByVal userState As Object)
            ' The delegate is created on first use.
            If (Me.PANBAsed_PrintAccountStatementOperationCompleted Is Nothing) Then
                ' Bound to OnPANBAsed_PrintAccountStatementOperationCompleted, not the _New
                ' handler.
                Me.PANBAsed_PrintAccountStatementOperationCompleted = AddressOf Me.OnPANBAsed_PrintAccountStatementOperationCompleted
            End If
            ' Nine values. RefNo is a Double, so above 2^53 neighbouring whole numbers merge:
            ' 9,007,199,254,740,995 is sent as 9,007,199,254,740,996.
            Me.InvokeAsync("PANBAsed_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FlagLogo, pwd}, Me.PANBAsed_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for PANBAsed_PrintAccountStatementAsync.
        ''' </summary>
        Private Sub OnPANBAsed_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' Checks the event's backing field.
            If (Not (Me.PANBAsed_PrintAccountStatementCompletedEvent) Is Nothing) Then
                ' Casts arg for typed access.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises the operation's event with sender Me.
                RaiseEvent PANBAsed_PrintAccountStatementCompleted(Me, New PANBAsed_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' refno comes first and Fund second, the reverse of every other operation. refno is an
        ''' Integer, so values above 2,147,483,647 cannot be passed.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/UTI_Warrentletter", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UTI_Warrentletter(ByVal refno As Integer, ByVal Fund As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Two arguments, in the reversed order the signature declares.
            Dim results() As Object = Me.Invoke("UTI_Warrentletter", New Object() {refno, Fund})
            ' Returns the letter bytes for the given refno and Fund.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Same reversed order as the blocking call.
        ''' </summary>
        Public Overloads Sub UTI_WarrentletterAsync(ByVal refno As Integer, ByVal Fund As String)
            ' Forwards refno first and Fund second, then Nothing.
            Me.UTI_WarrentletterAsync(refno, Fund, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is not part of the two-value request.
        ''' </summary>
        Public Overloads Sub UTI_WarrentletterAsync(ByVal refno As Integer, ByVal Fund As String, ByVal userState As Object)
            ' The delegate is created once per instance.
            If (Me.UTI_WarrentletterOperationCompleted Is Nothing) Then
                ' Bound to OnUTI_WarrentletterOperationCompleted.
                Me.UTI_WarrentletterOperationCompleted = AddressOf Me.OnUTI_WarrentletterOperationCompleted
            End If
            ' Two values. A caller holding a Long must narrow it first, and CInt of 3,000,000,000
            ' throws OverflowException before this line runs.
            Me.InvokeAsync("UTI_Warrentletter", New Object() {refno, Fund}, Me.UTI_WarrentletterOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for UTI_WarrentletterAsync.
        ''' </summary>
        Private Sub OnUTI_WarrentletterOperationCompleted(ByVal arg As Object)
            ' No subscriber means no event.
            If (Not (Me.UTI_WarrentletterCompletedEvent) Is Nothing) Then
                ' Typed view of the completion.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises UTI_WarrentletterCompleted.
                RaiseEvent UTI_WarrentletterCompleted(Me, New UTI_WarrentletterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' sacno is a String here, while most statement operations send the account number as a
        ''' Double. StmtFrom is the only parameter that is not a String, so mistakes in the order of
        ''' the others compile silently.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Print_UtiDividendsummarySOA", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Print_UtiDividendsummarySOA(ByVal Fund As String, ByVal PanNo As String, ByVal sacno As String, ByVal StmtFrom As Integer, ByVal FromDate As String, ByVal ToDate As String, ByVal pwd As String, ByVal Userid As String, ByVal Source As String, ByVal MacIP As String, ByVal Branch As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Eleven arguments. Branch is last, after MacIP.
            Dim results() As Object = Me.Invoke("Print_UtiDividendsummarySOA", New Object() {Fund, PanNo, sacno, StmtFrom, FromDate, ToDate, pwd, Userid, Source, MacIP, Branch})
            ' The same Byte() cast as the other statement operations.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Eleven values ending with Branch, then Nothing.
        ''' </summary>
        Public Overloads Sub Print_UtiDividendsummarySOAAsync(ByVal Fund As String, ByVal PanNo As String, ByVal sacno As String, ByVal StmtFrom As Integer, ByVal FromDate As String, ByVal ToDate As String, ByVal pwd As String, ByVal Userid As String, ByVal Source As String, ByVal MacIP As String, ByVal Branch As String)
            ' Forwards with Branch after MacIP, as declared.
            Me.Print_UtiDividendsummarySOAAsync(Fund, PanNo, sacno, StmtFrom, FromDate, ToDate, pwd, Userid, Source, MacIP, Branch, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the twelfth parameter and stays on the client.
        ''' </summary>
        Public Overloads Sub Print_UtiDividendsummarySOAAsync(ByVal Fund As String, ByVal PanNo As String, ByVal sacno As String, ByVal StmtFrom As Integer, ByVal FromDate As String, ByVal ToDate As String, ByVal pwd As String, ByVal Userid As String, ByVal Source As String, ByVal MacIP As String, ByVal Branch As String, ByVal userState As Object)
            ' Lazy one-time assignment.
            If (Me.Print_UtiDividendsummarySOAOperationCompleted Is Nothing) Then
                ' Bound to OnPrint_UtiDividendsummarySOAOperationCompleted.
                Me.Print_UtiDividendsummarySOAOperationCompleted = AddressOf Me.OnPrint_UtiDividendsummarySOAOperationCompleted
            End If
            ' Eleven values. sacno is sent as text, so leading zeros and long digit strings reach
            ' the service as given.
            Me.InvokeAsync("Print_UtiDividendsummarySOA", New Object() {Fund, PanNo, sacno, StmtFrom, FromDate, ToDate, pwd, Userid, Source, MacIP, Branch}, Me.Print_UtiDividendsummarySOAOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for Print_UtiDividendsummarySOAAsync.
        ''' </summary>
        Private Sub OnPrint_UtiDividendsummarySOAOperationCompleted(ByVal arg As Object)
            ' Skips when no handler is attached.
            If (Not (Me.Print_UtiDividendsummarySOACompletedEvent) Is Nothing) Then
                ' Casts arg to the base completion type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises Print_UtiDividendsummarySOACompleted.
                RaiseEvent Print_UtiDividendsummarySOACompleted(Me, New Print_UtiDividendsummarySOACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The two date strings come before the account number. Sacno is a Double and upwd is last.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/UTI_PrintRCletter", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UTI_PrintRCletter(ByVal Fund As String, ByVal Fromdt As String, ByVal Todate As String, ByVal Sacno As Double, ByVal Stmtfrom As Integer, ByVal Reminderflag As String, ByVal upwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Seven arguments, in the order the signature declares.
            Dim results() As Object = Me.Invoke("UTI_PrintRCletter", New Object() {Fund, Fromdt, Todate, Sacno, Stmtfrom, Reminderflag, upwd})
            ' Index 0 is the reply element, decoded from base64.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Seven values, then Nothing.
        ''' </summary>
        Public Overloads Sub UTI_PrintRCletterAsync(ByVal Fund As String, ByVal Fromdt As String, ByVal Todate As String, ByVal Sacno As Double, ByVal Stmtfrom As Integer, ByVal Reminderflag As String, ByVal upwd As String)
            ' Forwards with the dates before Sacno, as declared.
            Me.UTI_PrintRCletterAsync(Fund, Fromdt, Todate, Sacno, Stmtfrom, Reminderflag, upwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is returned in the event and not sent.
        ''' </summary>
        Public Overloads Sub UTI_PrintRCletterAsync(ByVal Fund As String, ByVal Fromdt As String, ByVal Todate As String, ByVal Sacno As Double, ByVal Stmtfrom As Integer, ByVal Reminderflag As String, ByVal upwd As String, ByVal userState As Object)
            ' The delegate is created once.
            If (Me.UTI_PrintRCletterOperationCompleted Is Nothing) Then
                ' Bound to OnUTI_PrintRCletterOperationCompleted.
                Me.UTI_PrintRCletterOperationCompleted = AddressOf Me.OnUTI_PrintRCletterOperationCompleted
            End If
            ' Seven values. Fromdt and Todate are adjacent strings, so swapping them compiles
            ' without complaint.
            Me.InvokeAsync("UTI_PrintRCletter", New Object() {Fund, Fromdt, Todate, Sacno, Stmtfrom, Reminderflag, upwd}, Me.UTI_PrintRCletterOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for UTI_PrintRCletterAsync.
        ''' </summary>
        Private Sub OnUTI_PrintRCletterOperationCompleted(ByVal arg As Object)
            ' No handler means the reply is discarded.
            If (Not (Me.UTI_PrintRCletterCompletedEvent) Is Nothing) Then
                ' Typed access to the completion.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises UTI_PrintRCletterCompleted.
                RaiseEvent UTI_PrintRCletterCompleted(Me, New UTI_PrintRCletterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The return type is Object rather than a byte array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PrintAgentwiseSOA", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PrintAgentwiseSOA(ByVal acno As Double, ByVal fund As String, ByVal scheme As String, ByVal agent As String, ByVal agentname As String) As Object
            ' The parameter order differs from the statement operations: acno comes first and fund
            ' second, followed by three strings.
            Dim results() As Object = Me.Invoke("PrintAgentwiseSOA", New Object() {acno, fund, scheme, agent, agentname})
            ' The cast to Object changes nothing. Callers get whatever type the serializer
            ' produced for the response element and must check its runtime type before using it.
            Return CType(results(0),Object)
        End Function
        
        ''' <summary>
        ''' Five values, acno first, then Nothing.
        ''' </summary>
        Public Overloads Sub PrintAgentwiseSOAAsync(ByVal acno As Double, ByVal fund As String, ByVal scheme As String, ByVal agent As String, ByVal agentname As String)
            ' Forwards in declared order.
            Me.PrintAgentwiseSOAAsync(acno, fund, scheme, agent, agentname, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the sixth parameter and is not serialized.
        ''' </summary>
        Public Overloads Sub PrintAgentwiseSOAAsync(ByVal acno As Double, ByVal fund As String, ByVal scheme As String, ByVal agent As String, ByVal agentname As String, ByVal userState As Object)
            ' Lazy one-time delegate creation.
            If (Me.PrintAgentwiseSOAOperationCompleted Is Nothing) Then
                ' Bound to OnPrintAgentwiseSOAOperationCompleted.
                Me.PrintAgentwiseSOAOperationCompleted = AddressOf Me.OnPrintAgentwiseSOAOperationCompleted
            End If
            ' Five values. acno is a Double, so the same 2^53 limit on exact whole numbers
            ' applies.
            Me.InvokeAsync("PrintAgentwiseSOA", New Object() {acno, fund, scheme, agent, agentname}, Me.PrintAgentwiseSOAOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for PrintAgentwiseSOAAsync.
        ''' </summary>
        Private Sub OnPrintAgentwiseSOAOperationCompleted(ByVal arg As Object)
            ' Checks for a subscriber at completion.
            If (Not (Me.PrintAgentwiseSOACompletedEvent) Is Nothing) Then
                ' Casts arg for typed access.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises PrintAgentwiseSOACompleted. The Object reply inside needs the same
                ' runtime type check as in the blocking call.
                RaiseEvent PrintAgentwiseSOACompleted(Me, New PrintAgentwiseSOACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' RefNo is a Long here, so it carries the full 64-bit integer range without the Double
        ''' precision limit.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Print_CapitalGainStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Print_CapitalGainStatement(ByVal Fund As String, ByVal RefNo As Long, ByVal LogoFlag As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Four arguments. The logo flag is named LogoFlag here, not FlagLogo, and that element
            ' name is what gets sent.
            Dim results() As Object = Me.Invoke("Print_CapitalGainStatement", New Object() {Fund, RefNo, LogoFlag, pwd})
            ' Returns the decoded statement bytes.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Four values, then Nothing.
        ''' </summary>
        Public Overloads Sub Print_CapitalGainStatementAsync(ByVal Fund As String, ByVal RefNo As Long, ByVal LogoFlag As Boolean, ByVal pwd As String)
            ' Forwards with LogoFlag third, as declared.
            Me.Print_CapitalGainStatementAsync(Fund, RefNo, LogoFlag, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState stays on the client.
        ''' </summary>
        Public Overloads Sub Print_CapitalGainStatementAsync(ByVal Fund As String, ByVal RefNo As Long, ByVal LogoFlag As Boolean, ByVal pwd As String, ByVal userState As Object)
            ' The delegate is created on first use.
            If (Me.Print_CapitalGainStatementOperationCompleted Is Nothing) Then
                ' Bound to OnPrint_CapitalGainStatementOperationCompleted.
                Me.Print_CapitalGainStatementOperationCompleted = AddressOf Me.OnPrint_CapitalGainStatementOperationCompleted
            End If
            ' RefNo is boxed as a Long, up to 9,223,372,036,854,775,807, with no precision loss.
            Me.InvokeAsync("Print_CapitalGainStatement", New Object() {Fund, RefNo, LogoFlag, pwd}, Me.Print_CapitalGainStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for Print_CapitalGainStatementAsync.
        ''' </summary>
        Private Sub OnPrint_CapitalGainStatementOperationCompleted(ByVal arg As Object)
            ' No handler means no event.
            If (Not (Me.Print_CapitalGainStatementCompletedEvent) Is Nothing) Then
                ' Typed view of the completion.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises Print_CapitalGainStatementCompleted.
                RaiseEvent Print_CapitalGainStatementCompleted(Me, New Print_CapitalGainStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Acno is a Long. FromDate and TrDate are strings, sent as given.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Print_STTLetter", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Print_STTLetter(ByVal Fund As String, ByVal Acno As Long, ByVal FromDate As String, ByVal TrDate As String, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Five arguments, ending with pwd.
            Dim results() As Object = Me.Invoke("Print_STTLetter", New Object() {Fund, Acno, FromDate, TrDate, pwd})
            ' Index 0 is the letter, decoded from base64.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Five values, then Nothing.
        ''' </summary>
        Public Overloads Sub Print_STTLetterAsync(ByVal Fund As String, ByVal Acno As Long, ByVal FromDate As String, ByVal TrDate As String, ByVal pwd As String)
            ' Forwards in declared order.
            Me.Print_STTLetterAsync(Fund, Acno, FromDate, TrDate, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is not among the five request values.
        ''' </summary>
        Public Overloads Sub Print_STTLetterAsync(ByVal Fund As String, ByVal Acno As Long, ByVal FromDate As String, ByVal TrDate As String, ByVal pwd As String, ByVal userState As Object)
            ' Lazy one-time assignment.
            If (Me.Print_STTLetterOperationCompleted Is Nothing) Then
                ' Bound to OnPrint_STTLetterOperationCompleted.
                Me.Print_STTLetterOperationCompleted = AddressOf Me.OnPrint_STTLetterOperationCompleted
            End If
            ' Five values. Acno is a Long, so it is carried exactly.
            Me.InvokeAsync("Print_STTLetter", New Object() {Fund, Acno, FromDate, TrDate, pwd}, Me.Print_STTLetterOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for Print_STTLetterAsync.
        ''' </summary>
        Private Sub OnPrint_STTLetterOperationCompleted(ByVal arg As Object)
            ' Skips when no handler is attached.
            If (Not (Me.Print_STTLetterCompletedEvent) Is Nothing) Then
                ' Casts arg to the base completion type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises Print_STTLetterCompleted.
                RaiseEvent Print_STTLetterCompleted(Me, New Print_STTLetterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same parameter list as Print_AllotmentAndRedemption. Only the operation name and action
        ''' decide which one the server runs.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/RMF_AllotmentAndRedemption", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RMF_AllotmentAndRedemption(ByVal fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As Double, ByVal Ihno As Integer, ByVal TrDate As String, ByVal flag As String, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Acno is a Double and Ihno an Integer. TrDate, flag and pwd are adjacent strings, so
            ' their order is not checked by the compiler.
            Dim results() As Object = Me.Invoke("RMF_AllotmentAndRedemption", New Object() {fund, Scheme, Plan, Acno, Ihno, TrDate, flag, pwd})
            ' Returns the decoded reply bytes.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Eight values, then Nothing.
        ''' </summary>
        Public Overloads Sub RMF_AllotmentAndRedemptionAsync(ByVal fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As Double, ByVal Ihno As Integer, ByVal TrDate As String, ByVal flag As String, ByVal pwd As String)
            ' Forwards in declared order.
            Me.RMF_AllotmentAndRedemptionAsync(fund, Scheme, Plan, Acno, Ihno, TrDate, flag, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the ninth parameter and is not sent.
        ''' </summary>
        Public Overloads Sub RMF_AllotmentAndRedemptionAsync(ByVal fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As Double, ByVal Ihno As Integer, ByVal TrDate As String, ByVal flag As String, ByVal pwd As String, ByVal userState As Object)
            ' The delegate is created once.
            If (Me.RMF_AllotmentAndRedemptionOperationCompleted Is Nothing) Then
                ' Bound to OnRMF_AllotmentAndRedemptionOperationCompleted.
                Me.RMF_AllotmentAndRedemptionOperationCompleted = AddressOf Me.OnRMF_AllotmentAndRedemptionOperationCompleted
            End If
            ' Eight values. Ihno is an Integer, so at most 2,147,483,647.
            Me.InvokeAsync("RMF_AllotmentAndRedemption", New Object() {fund, Scheme, Plan, Acno, Ihno, TrDate, flag, pwd}, Me.RMF_AllotmentAndRedemptionOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for RMF_AllotmentAndRedemptionAsync.
        ''' </summary>
        Private Sub OnRMF_AllotmentAndRedemptionOperationCompleted(ByVal arg As Object)
            ' No subscriber means the reply is dropped.
            If (Not (Me.RMF_AllotmentAndRedemptionCompletedEvent) Is Nothing) Then
                ' Typed access to the completion.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises RMF_AllotmentAndRedemptionCompleted.
                RaiseEvent RMF_AllotmentAndRedemptionCompleted(Me, New RMF_AllotmentAndRedemptionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Identical in shape to RMF_AllotmentAndRedemption above.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Print_AllotmentAndRedemption", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Print_AllotmentAndRedemption(ByVal fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As Double, ByVal Ihno As Integer, ByVal TrDate As String, ByVal flag As String, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Eight arguments, in the same order as RMF_AllotmentAndRedemption.
            Dim results() As Object = Me.Invoke("Print_AllotmentAndRedemption", New Object() {fund, Scheme, Plan, Acno, Ihno, TrDate, flag, pwd})
            ' The same cast as the RMF sibling.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Eight values, then Nothing.
        ''' </summary>
        Public Overloads Sub Print_AllotmentAndRedemptionAsync(ByVal fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As Double, ByVal Ihno As Integer, ByVal TrDate As String, ByVal flag As String, ByVal pwd As String)
            ' Forwards unchanged.
            Me.Print_AllotmentAndRedemptionAsync(fund, Scheme, Plan, Acno, Ihno, TrDate, flag, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState returns only in Print_AllotmentAndRedemptionCompleted.
        ''' </summary>
        Public Overloads Sub Print_AllotmentAndRedemptionAsync(ByVal fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As Double, ByVal Ihno As Integer, ByVal TrDate As String, ByVal flag As String, ByVal pwd As String, ByVal userState As Object)
            ' Lazy one-time creation.
            If (Me.Print_AllotmentAndRedemptionOperationCompleted Is Nothing) Then
                ' Bound to OnPrint_AllotmentAndRedemptionOperationCompleted.
                Me.Print_AllotmentAndRedemptionOperationCompleted = AddressOf Me.OnPrint_AllotmentAndRedemptionOperationCompleted
            End If
            ' Eight values, sent under the Print_AllotmentAndRedemption operation name.
            Me.InvokeAsync("Print_AllotmentAndRedemption", New Object() {fund, Scheme, Plan, Acno, Ihno, TrDate, flag, pwd}, Me.Print_AllotmentAndRedemptionOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for Print_AllotmentAndRedemptionAsync.
        ''' </summary>
        Private Sub OnPrint_AllotmentAndRedemptionOperationCompleted(ByVal arg As Object)
            ' Checks the event's backing field.
            If (Not (Me.Print_AllotmentAndRedemptionCompletedEvent) Is Nothing) Then
                ' Typed view of the completion.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises Print_AllotmentAndRedemptionCompleted.
                RaiseEvent Print_AllotmentAndRedemptionCompleted(Me, New Print_AllotmentAndRedemptionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Split action string: the pieces join to the full operation name
        ''' print_axiseditablesoastatement.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/print_axiseditablesoastatement"& _ 
            "", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function print_axiseditablesoastatement(ByVal Fund As String, ByVal acno As String, ByVal Stmtfrom As Integer, ByVal userpassword As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' acno is a String here. userpassword is last.
            Dim results() As Object = Me.Invoke("print_axiseditablesoastatement", New Object() {Fund, acno, Stmtfrom, userpassword})
            ' Index 0 is the decoded statement.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Four values, then Nothing.
        ''' </summary>
        Public Overloads Sub print_axiseditablesoastatementAsync(ByVal Fund As String, ByVal acno As String, ByVal Stmtfrom As Integer, ByVal userpassword As String)
            ' Forwards with userpassword last.
            Me.print_axiseditablesoastatementAsync(Fund, acno, Stmtfrom, userpassword, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState stays on the client.
        ''' </summary>
        Public Overloads Sub print_axiseditablesoastatementAsync(ByVal Fund As String, ByVal acno As String, ByVal Stmtfrom As Integer, ByVal userpassword As String, ByVal userState As Object)
            ' The delegate is created on first use.
            If (Me.print_axiseditablesoastatementOperationCompleted Is Nothing) Then
                ' Bound to Onprint_axiseditablesoastatementOperationCompleted.
                Me.print_axiseditablesoastatementOperationCompleted = AddressOf Me.Onprint_axiseditablesoastatementOperationCompleted
            End If
            ' Four values. acno goes as a string, so it is sent as text, exactly as given.
            Me.InvokeAsync("print_axiseditablesoastatement", New Object() {Fund, acno, Stmtfrom, userpassword}, Me.print_axiseditablesoastatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for print_axiseditablesoastatementAsync.
        ''' </summary>
        Private Sub Onprint_axiseditablesoastatementOperationCompleted(ByVal arg As Object)
            ' No handler means no event.
            If (Not (Me.print_axiseditablesoastatementCompletedEvent) Is Nothing) Then
                ' Casts arg for typed access.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises print_axiseditablesoastatementCompleted.
                RaiseEvent print_axiseditablesoastatementCompleted(Me, New print_axiseditablesoastatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same parameter list as PANBAsed_PrintAccountStatement. Switching a caller between the
        ''' two changes only which server operation runs.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PANBAsed_PrintAccountStatemen"& _ 
            "t_New", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PANBAsed_PrintAccountStatement_New(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Nine arguments, in PANBAsed_PrintAccountStatement order.
            Dim results() As Object = Me.Invoke("PANBAsed_PrintAccountStatement_New", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FlagLogo, pwd})
            ' Returns the decoded bytes, or Nothing.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Nine values, then Nothing.
        ''' </summary>
        Public Overloads Sub PANBAsed_PrintAccountStatement_NewAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String)
            ' Forwards in PANBAsed_PrintAccountStatement order.
            Me.PANBAsed_PrintAccountStatement_NewAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FlagLogo, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the tenth parameter and is not sent.
        ''' </summary>
        Public Overloads Sub PANBAsed_PrintAccountStatement_NewAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String, ByVal userState As Object)
            ' Lazy one-time assignment.
            If (Me.PANBAsed_PrintAccountStatement_NewOperationCompleted Is Nothing) Then
                ' Bound to OnPANBAsed_PrintAccountStatement_NewOperationCompleted.
                Me.PANBAsed_PrintAccountStatement_NewOperationCompleted = AddressOf Me.OnPANBAsed_PrintAccountStatement_NewOperationCompleted
            End If
            ' Nine values under the _New operation name. The values match the older operation
            ' exactly.
            Me.InvokeAsync("PANBAsed_PrintAccountStatement_New", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FlagLogo, pwd}, Me.PANBAsed_PrintAccountStatement_NewOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for PANBAsed_PrintAccountStatement_NewAsync.
        ''' </summary>
        Private Sub OnPANBAsed_PrintAccountStatement_NewOperationCompleted(ByVal arg As Object)
            ' Skips when no subscriber is attached.
            If (Not (Me.PANBAsed_PrintAccountStatement_NewCompletedEvent) Is Nothing) Then
                ' Typed view of the completion.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises PANBAsed_PrintAccountStatement_NewCompleted.
                RaiseEvent PANBAsed_PrintAccountStatement_NewCompleted(Me, New PANBAsed_PrintAccountStatement_NewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes only the fund and returns a Short.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Testrcintimation", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Testrcintimation(ByVal fund As String) As Short
            ' A single-value request containing only fund.
            Dim results() As Object = Me.Invoke("Testrcintimation", New Object() {fund})
            ' If results(0) is Nothing, CType gives 0, so a missing result reads the same as a
            ' zero reply.
            Return CType(results(0),Short)
        End Function
        
        ''' <summary>
        ''' One value, then Nothing.
        ''' </summary>
        Public Overloads Sub TestrcintimationAsync(ByVal fund As String)
            ' Forwards fund with no userState.
            Me.TestrcintimationAsync(fund, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is returned in the event and is not sent.
        ''' </summary>
        Public Overloads Sub TestrcintimationAsync(ByVal fund As String, ByVal userState As Object)
            ' The delegate is created once.
            If (Me.TestrcintimationOperationCompleted Is Nothing) Then
                ' Bound to OnTestrcintimationOperationCompleted.
                Me.TestrcintimationOperationCompleted = AddressOf Me.OnTestrcintimationOperationCompleted
            End If
            ' A one-element array holding fund.
            Me.InvokeAsync("Testrcintimation", New Object() {fund}, Me.TestrcintimationOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for TestrcintimationAsync.
        ''' </summary>
        Private Sub OnTestrcintimationOperationCompleted(ByVal arg As Object)
            ' No handler means the Short reply is discarded.
            If (Not (Me.TestrcintimationCompletedEvent) Is Nothing) Then
                ' Casts arg for typed access.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises TestrcintimationCompleted.
                RaiseEvent TestrcintimationCompleted(Me, New TestrcintimationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes one Integer and returns a String.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/generatepdf", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function generatepdf(ByVal vari As Integer) As String
            ' A single Integer is sent under the element name vari.
            Dim results() As Object = Me.Invoke("generatepdf", New Object() {vari})
            ' A Nothing result stays Nothing rather than becoming an empty string.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' One value, then Nothing.
        ''' </summary>
        Public Overloads Sub generatepdfAsync(ByVal vari As Integer)
            ' Forwards vari with no userState.
            Me.generatepdfAsync(vari, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState stays on the client.
        ''' </summary>
        Public Overloads Sub generatepdfAsync(ByVal vari As Integer, ByVal userState As Object)
            ' Lazy one-time assignment.
            If (Me.generatepdfOperationCompleted Is Nothing) Then
                ' Bound to OngeneratepdfOperationCompleted.
                Me.generatepdfOperationCompleted = AddressOf Me.OngeneratepdfOperationCompleted
            End If
            ' A one-element array with vari boxed as an Integer.
            Me.InvokeAsync("generatepdf", New Object() {vari}, Me.generatepdfOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for generatepdfAsync.
        ''' </summary>
        Private Sub OngeneratepdfOperationCompleted(ByVal arg As Object)
            ' Checks for a subscriber when the call completes.
            If (Not (Me.generatepdfCompletedEvent) Is Nothing) Then
                ' Typed view of the completion.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises generatepdfCompleted, whose String reply may be Nothing.
                RaiseEvent generatepdfCompleted(Me, New generatepdfCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Ihno and acno are both Double and adjacent, as are barcode and password, both String.
        ''' Swapping either pair compiles without complaint.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/print_NctLetter", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function print_NctLetter(ByVal Fund As String, ByVal Ihno As Double, ByVal acno As Double, ByVal barcode As String, ByVal password As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Five arguments, in declared order.
            Dim results() As Object = Me.Invoke("print_NctLetter", New Object() {Fund, Ihno, acno, barcode, password})
            ' Returns the letter bytes decoded from base64.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Five values, then Nothing.
        ''' </summary>
        Public Overloads Sub print_NctLetterAsync(ByVal Fund As String, ByVal Ihno As Double, ByVal acno As Double, ByVal barcode As String, ByVal password As String)
            ' Forwards Ihno before acno, as declared.
            Me.print_NctLetterAsync(Fund, Ihno, acno, barcode, password, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the sixth parameter and is not sent.
        ''' </summary>
        Public Overloads Sub print_NctLetterAsync(ByVal Fund As String, ByVal Ihno As Double, ByVal acno As Double, ByVal barcode As String, ByVal password As String, ByVal userState As Object)
            ' The delegate is created on first use.
            If (Me.print_NctLetterOperationCompleted Is Nothing) Then
                ' Bound to Onprint_NctLetterOperationCompleted.
                Me.print_NctLetterOperationCompleted = AddressOf Me.Onprint_NctLetterOperationCompleted
            End If
            ' Five values. Ihno and acno are both Doubles, so whole numbers above 2^53 may be
            ' rounded, as in the statement operations.
            Me.InvokeAsync("print_NctLetter", New Object() {Fund, Ihno, acno, barcode, password}, Me.print_NctLetterOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for print_NctLetterAsync.
        ''' </summary>
        Private Sub Onprint_NctLetterOperationCompleted(ByVal arg As Object)
            ' No handler means no event.
            If (Not (Me.print_NctLetterCompletedEvent) Is Nothing) Then
                ' Casts arg for typed access.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises print_NctLetterCompleted.
                RaiseEvent print_NctLetterCompleted(Me, New print_NctLetterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Split action string: the pieces join to the full operation name
        ''' INLAND_BulkDividendPrintAccountStatement.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/INLAND_BulkDividendPrintAcco"& _ 
            "untStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function INLAND_BulkDividendPrintAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal type As String, ByVal FlagLogo As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' type comes before FlagLogo, unlike the other statement operations, where FlagLogo
            ' follows StrBranchConfirm directly. The array mirrors that order.
            Dim results() As Object = Me.Invoke("INLAND_BulkDividendPrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, type, FlagLogo})
            ' Index 0 is the single return element.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Eleven values with type before FlagLogo, then Nothing.
        ''' </summary>
        Public Overloads Sub INLAND_BulkDividendPrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal type As String, ByVal FlagLogo As Boolean)
            ' Forwards in declared order, so type stays in tenth place.
            Me.INLAND_BulkDividendPrintAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, type, FlagLogo, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the twelfth parameter and is never sent.
        ''' </summary>
        Public Overloads Sub INLAND_BulkDividendPrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal type As String, ByVal FlagLogo As Boolean, ByVal userState As Object)
            ' Lazy one-time assignment.
            If (Me.INLAND_BulkDividendPrintAccountStatementOperationCompleted Is Nothing) Then
                ' Bound to OnINLAND_BulkDividendPrintAccountStatementOperationCompleted.
                Me.INLAND_BulkDividendPrintAccountStatementOperationCompleted = AddressOf Me.OnINLAND_BulkDividendPrintAccountStatementOperationCompleted
            End If
            ' Eleven values. Putting FlagLogo before type would not compile, since a Boolean and a
            ' String cannot trade places silently.
            Me.InvokeAsync("INLAND_BulkDividendPrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, type, FlagLogo}, Me.INLAND_BulkDividendPrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion entry for INLAND_BulkDividendPrintAccountStatementAsync.
        ''' </summary>
        Private Sub OnINLAND_BulkDividendPrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' Skips when no handler is attached.
            If (Not (Me.INLAND_BulkDividendPrintAccountStatementCompletedEvent) Is Nothing) Then
                ' Typed view of the completion.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises INLAND_BulkDividendPrintAccountStatementCompleted.
                RaiseEvent INLAND_BulkDividendPrintAccountStatementCompleted(Me, New INLAND_BulkDividendPrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending Async call started with this same userState object. Pass the exact
        ''' object given to the Async overload.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Calls started through an overload without userState all share Nothing as their
            ' state, so none of them can be picked out individually here.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' An address counts as local only when its host is "localhost" and its port is 1024 or
        ''' higher. Both the constructor and the Url setter depend on this test.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing returns False before any URI parsing.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' A missing address never counts as local, so the constructor takes the non-local
                ' branch and marks credentials as explicitly chosen.
                Return false
            End If
            ' A relative or malformed string makes the Uri constructor throw. Neither caller
            ' catches that exception.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Port is the explicit port if one is given, otherwise the scheme default: 80 for http
            ' and 443 for https, both below 1024. The host comparison ignores case.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            ' Reached for any other host and for ports below 1024, including addresses that use
            ' the default port.
            Return false
        End Function
    End Class
    
    
End Namespace
