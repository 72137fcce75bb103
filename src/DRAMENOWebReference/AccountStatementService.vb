Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


Namespace DRAMENOWebReference
    
    ''' <summary>
    ''' SOAP client for the account statement service. Each operation has a blocking call, two Async
    ''' overloads, a private completion handler and a public Completed event. The operation name
    ''' passed to Invoke, the SOAP action in the attribute and the parameter names must all match
    ''' the service contract. In Wrapped Literal style each parameter name becomes an XML element
    ''' name, so renaming a parameter changes what goes on the wire.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AccountStatementServiceSoap", [Namespace]:="http://tempuri.org/AcstWebService/AccountStatementService")>  _
    Public Class AccountStatementService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each completion delegate stays Nothing until the first async call of its operation. It
        ''' is then created once and reused for every later call on this instance.
        ''' </summary>
        Private PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for EMailAccountStatementAsync, pointing at
        ''' OnEMailAccountStatementOperationCompleted. The blocking form of this operation answers
        ''' with a Boolean, not document bytes.
        ''' </summary>
        Private EMailAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for FaxAccountStatementAsync. As with the e-mail field above, the
        ''' blocking form of its operation returns a Boolean.
        ''' </summary>
        Private FaxAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for IXNEZO_PrintInlandAccountStatementAsync, the print call whose RefNo
        ''' is a String.
        ''' </summary>
        Private IXNEZO_PrintInlandAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for PrintAccountStatementwithPasswordAsync. It is a separate field from
        ''' the plain print call's, so the two operations never share a handler.
        ''' </summary>
        Private PrintAccountStatementwithPasswordOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for the eleven-argument UTIML print operation. Its Async method fills it
        ''' on first use, and nothing clears it afterwards.
        ''' </summary>
        Private UTIML_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for INLAND_PrintAccountStatementAsync. The bulk dividend variant keeps
        ''' its own field further down.
        ''' </summary>
        Private INLAND_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for RENTENOR_PrintAccountStatementAsync, the twelve-argument call with
        ''' the Detail flag.
        ''' </summary>
        Private RENTENOR_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for WELNEREX_PANbasedPrintPortfolioStatementAsync. The similarly named
        ''' PANPortfolio operation uses a different field.
        ''' </summary>
        Private WELNEREX_PANbasedPrintPortfolioStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for ARABIC_PrintAccountStatementAsync. It is created on the first
        ''' asynchronous call and kept for the life of this instance.
        ''' </summary>
        Private ARABIC_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for the mixed-case eleven-argument print operation declared further
        ''' down. It points only at that operation's handler.
        ''' </summary>
        Private RelianceNewSOa_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for WELNEREX_PANPortfolioAccountStatementAsync, whose argument list ends
        ''' with uploadFlag after FlagLogo.
        ''' </summary>
        Private WELNEREX_PANPortfolioAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for the letter operation that takes six strings and no account number.
        ''' </summary>
        Private UTIUNPAID_PrintLetterOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for PrintAccountStatementINExcelAsync. It is set once and then reused
        ''' for every later asynchronous call of that operation.
        ''' </summary>
        Private PrintAccountStatementINExcelOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for FlexibleAssetStatementAsync, used only by the eleven-parameter
        ''' overload that takes userState.
        ''' </summary>
        Private FlexibleAssetStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for RcinformationPrintAccountStatementAsync, the call that sends a
        ''' DataSet.
        ''' </summary>
        Private RcinformationPrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for PrintDramenoPortfolioStatementAsync. Its handler builds the
        ''' PrintDramenoPortfolioStatementCompletedEventArgs declared in this file.
        ''' </summary>
        Private PrintDramenoPortfolioStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for RcinformationPrintAccountStatement_testAsync. It is independent of
        ''' the field above even though the two operation names share a prefix.
        ''' </summary>
        Private RcinformationPrintAccountStatement_testOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for Dormant_PrintAccountStatementAsync.
        ''' </summary>
        Private Dormant_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for SpecialSOAs_PrintAccountStatementAsync, the eight-argument call that
        ''' takes soaname.
        ''' </summary>
        Private SpecialSOAs_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for PANBAsed_PrintAccountStatementAsync. The _New variant of that
        ''' operation has its own field.
        ''' </summary>
        Private PANBAsed_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for DRAMENO_WarrentletterAsync, the two-argument call that takes refno
        ''' first.
        ''' </summary>
        Private DRAMENO_WarrentletterOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for Print_DramenoDividendsummarySOAAsync, the eleven-argument call that
        ''' carries both FromDate and ToDate.
        ''' </summary>
        Private Print_DramenoDividendsummarySOAOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for DRAMENO_PrintRCletterAsync. Its handler builds the
        ''' DRAMENO_PrintRCletterCompletedEventArgs declared in this file.
        ''' </summary>
        Private DRAMENO_PrintRCletterOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for PrintAgentwiseSOAAsync, whose blocking form returns Object.
        ''' </summary>
        Private PrintAgentwiseSOAOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for Print_CapitalGainStatementAsync, the call whose RefNo is a Long.
        ''' </summary>
        Private Print_CapitalGainStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for Print_STTLetterAsync.
        ''' </summary>
        Private Print_STTLetterOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for RMF_AllotmentAndRedemptionAsync. Print_AllotmentAndRedemptionAsync
        ''' takes its arguments in the same order but uses the next field.
        ''' </summary>
        Private RMF_AllotmentAndRedemptionOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for Print_AllotmentAndRedemptionAsync.
        ''' </summary>
        Private Print_AllotmentAndRedemptionOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for the four-argument editable statement operation declared below with
        ''' an all lower-case name.
        ''' </summary>
        Private print_axiseditablesoastatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for PANBAsed_PrintAccountStatement_NewAsync.
        ''' </summary>
        Private PANBAsed_PrintAccountStatement_NewOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for TestrcintimationAsync, whose blocking form returns a Short.
        ''' </summary>
        Private TestrcintimationOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for generatepdfAsync, whose blocking form returns a String.
        ''' </summary>
        Private generatepdfOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for print_NctLetterAsync.
        ''' </summary>
        Private print_NctLetterOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for INLAND_BulkDividendPrintAccountStatementAsync, the last operation in
        ''' the class.
        ''' </summary>
        Private INLAND_BulkDividendPrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This flag is False only while UseDefaultCredentials holds the value the constructor
        ''' derived from a localhost URL. A non-local starting URL sets it True, and so does any
        ''' assignment through the shadowed property.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The endpoint comes from application settings, so the service address can change per
        ''' deployment without rebuilding. Process credentials are sent automatically only when that
        ''' address names localhost on port 1024 or above.
        ''' </summary>
        Public Sub New()
            ' The base constructor runs first, and every field of this class starts at its
            ' default, so useDefaultCredentialsSetExplicitly is still False when the Url setter
            ' below reads it.
            MyBase.New
            ' This assignment goes through the shadowed Url setter, but it cannot clear
            ' credentials here. The old MyBase.Url is still Nothing, IsLocalFileSystemWebService
            ' returns False for Nothing, and so the reset branch in the setter is skipped.
            Me.Url = My.MySettings.Default.ValneTia_DRAMENOWebReference_AccountStatementService
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Setting the shadowed property also sets useDefaultCredentialsSetExplicitly to
                ' True. The next line must run after this one so the flag records the value as
                ' implied by a localhost URL rather than chosen by a caller. If the two lines were
                ' swapped, the flag would stay True and the Url setter could never undo this
                ' default.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local starting endpoint counts as explicitly configured. From here on,
                ' changing Url never touches UseDefaultCredentials for this instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that moving away from a localhost endpoint can drop credentials
        ''' that were switched on only because of localhost.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' This property is Shadows, not an override. Code that holds this client as
                ' SoapHttpClientProtocol or WebClientProtocol reads and writes the base Url
                ' directly and skips the credential reset below.
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes the base property directly so the explicit flag stays False.
                    ' Writing through Me.UseDefaultCredentials would mark the value as chosen by a
                    ' caller.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Every later URL change is judged against this stored value, so the check above
                ' always compares the previous endpoint with the new one.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property only to record that a caller, not the localhost rule, chose
        ''' the value.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' A value set through a base-typed reference bypasses this shadow and does not set
                ' the flag. A later Url change through this class can then still clear that value
                ' when the old URL was local.
                MyBase.UseDefaultCredentials = value
                ' Outside the constructor nothing sets this flag back to False, so once a caller
                ' chooses a value it survives every later Url change.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Visual Basic stores each event in a hidden field named with an Event suffix. The
        ''' completion handlers test that field for Nothing before raising the event.
        ''' </summary>
        Public Event PrintAccountStatementCompleted As PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Raised only by OnEMailAccountStatementOperationCompleted. Subscribers are checked when
        ''' the call finishes, not when it starts, so a handler added while a call is pending still
        ''' receives its outcome.
        ''' </summary>
        Public Event EMailAccountStatementCompleted As EMailAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Raised once for each FaxAccountStatementAsync call that finishes, whether it succeeds or
        ''' not, provided a handler is attached at that moment.
        ''' </summary>
        Public Event FaxAccountStatementCompleted As FaxAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Raised with an IXNEZO_PrintInlandAccountStatementCompletedEventArgs, whose Result getter
        ''' is declared in this file.
        ''' </summary>
        Public Event IXNEZO_PrintInlandAccountStatementCompleted As IXNEZO_PrintInlandAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Raised for PrintAccountStatementwithPasswordAsync calls only. Plain
        ''' PrintAccountStatementAsync calls raise PrintAccountStatementCompleted instead.
        ''' </summary>
        Public Event PrintAccountStatementwithPasswordCompleted As PrintAccountStatementwithPasswordCompletedEventHandler
        
        ''' <summary>
        ''' Raised for the asynchronous form of the UTIML print operation. If every handler is
        ''' removed before completion, the outcome of that call goes unreported.
        ''' </summary>
        Public Event UTIML_PrintAccountStatementCompleted As UTIML_PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Raised for INLAND_PrintAccountStatementAsync only. Bulk dividend calls raise
        ''' INLAND_BulkDividendPrintAccountStatementCompleted.
        ''' </summary>
        Public Event INLAND_PrintAccountStatementCompleted As INLAND_PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Raised with a RENTENOR_PrintAccountStatementCompletedEventArgs. Reading its Result
        ''' rethrows any error the call ended with.
        ''' </summary>
        Public Event RENTENOR_PrintAccountStatementCompleted As RENTENOR_PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Raised after WELNEREX_PANbasedPrintPortfolioStatementAsync finishes. The sender is the
        ''' client instance that made the call.
        ''' </summary>
        Public Event WELNEREX_PANbasedPrintPortfolioStatementCompleted As WELNEREX_PANbasedPrintPortfolioStatementCompletedEventHandler
        
        ''' <summary>
        ''' Raised after ARABIC_PrintAccountStatementAsync finishes, with the caller's userState
        ''' handed back in the args.
        ''' </summary>
        Public Event ARABIC_PrintAccountStatementCompleted As ARABIC_PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Raised for the mixed-case eleven-argument print operation declared further down, and for
        ''' no other call.
        ''' </summary>
        Public Event RelianceNewSOa_PrintAccountStatementCompleted As RelianceNewSOa_PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Raised after WELNEREX_PANPortfolioAccountStatementAsync finishes. It is separate from
        ''' the PANbased portfolio event above.
        ''' </summary>
        Public Event WELNEREX_PANPortfolioAccountStatementCompleted As WELNEREX_PANPortfolioAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Raised for the six-string letter operation. Handlers run one after another in the order
        ''' they were attached.
        ''' </summary>
        Public Event UTIUNPAID_PrintLetterCompleted As UTIUNPAID_PrintLetterCompletedEventHandler
        
        ''' <summary>
        ''' Raised after PrintAccountStatementINExcelAsync finishes.
        ''' </summary>
        Public Event PrintAccountStatementINExcelCompleted As PrintAccountStatementINExcelCompletedEventHandler
        
        ''' <summary>
        ''' Raised after FlexibleAssetStatementAsync finishes.
        ''' </summary>
        Public Event FlexibleAssetStatementCompleted As FlexibleAssetStatementCompletedEventHandler
        
        ''' <summary>
        ''' Raised after RcinformationPrintAccountStatementAsync finishes. The _test variant raises
        ''' its own event below.
        ''' </summary>
        Public Event RcinformationPrintAccountStatementCompleted As RcinformationPrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Raised with a PrintDramenoPortfolioStatementCompletedEventArgs, which is declared in
        ''' this file.
        ''' </summary>
        Public Event PrintDramenoPortfolioStatementCompleted As PrintDramenoPortfolioStatementCompletedEventHandler
        
        ''' <summary>
        ''' Raised for RcinformationPrintAccountStatement_testAsync only.
        ''' </summary>
        Public Event RcinformationPrintAccountStatement_testCompleted As RcinformationPrintAccountStatement_testCompletedEventHandler
        
        ''' <summary>
        ''' Raised after Dormant_PrintAccountStatementAsync finishes.
        ''' </summary>
        Public Event Dormant_PrintAccountStatementCompleted As Dormant_PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Raised after SpecialSOAs_PrintAccountStatementAsync finishes.
        ''' </summary>
        Public Event SpecialSOAs_PrintAccountStatementCompleted As SpecialSOAs_PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Raised for PANBAsed_PrintAccountStatementAsync. The _New variant has its own event
        ''' below.
        ''' </summary>
        Public Event PANBAsed_PrintAccountStatementCompleted As PANBAsed_PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Raised with a DRAMENO_WarrentletterCompletedEventArgs, which is declared in this file.
        ''' </summary>
        Public Event DRAMENO_WarrentletterCompleted As DRAMENO_WarrentletterCompletedEventHandler
        
        ''' <summary>
        ''' Raised with a Print_DramenoDividendsummarySOACompletedEventArgs, which is declared in
        ''' this file.
        ''' </summary>
        Public Event Print_DramenoDividendsummarySOACompleted As Print_DramenoDividendsummarySOACompletedEventHandler
        
        ''' <summary>
        ''' Raised with a DRAMENO_PrintRCletterCompletedEventArgs, which is declared in this file.
        ''' </summary>
        Public Event DRAMENO_PrintRCletterCompleted As DRAMENO_PrintRCletterCompletedEventHandler
        
        ''' <summary>
        ''' Raised after PrintAgentwiseSOAAsync finishes. The blocking form of that operation
        ''' returns Object, so its value needs a type test before use.
        ''' </summary>
        Public Event PrintAgentwiseSOACompleted As PrintAgentwiseSOACompletedEventHandler
        
        ''' <summary>
        ''' Raised after Print_CapitalGainStatementAsync finishes.
        ''' </summary>
        Public Event Print_CapitalGainStatementCompleted As Print_CapitalGainStatementCompletedEventHandler
        
        ''' <summary>
        ''' Raised after Print_STTLetterAsync finishes.
        ''' </summary>
        Public Event Print_STTLetterCompleted As Print_STTLetterCompletedEventHandler
        
        ''' <summary>
        ''' Raised for RMF_AllotmentAndRedemptionAsync only, never for the Print_ variant with the
        ''' same argument order.
        ''' </summary>
        Public Event RMF_AllotmentAndRedemptionCompleted As RMF_AllotmentAndRedemptionCompletedEventHandler
        
        ''' <summary>
        ''' Raised for Print_AllotmentAndRedemptionAsync only.
        ''' </summary>
        Public Event Print_AllotmentAndRedemptionCompleted As Print_AllotmentAndRedemptionCompletedEventHandler
        
        ''' <summary>
        ''' Raised for the editable statement operation with the lower-case name.
        ''' </summary>
        Public Event print_axiseditablesoastatementCompleted As print_axiseditablesoastatementCompletedEventHandler
        
        ''' <summary>
        ''' Raised for PANBAsed_PrintAccountStatement_NewAsync only.
        ''' </summary>
        Public Event PANBAsed_PrintAccountStatement_NewCompleted As PANBAsed_PrintAccountStatement_NewCompletedEventHandler
        
        ''' <summary>
        ''' Raised after TestrcintimationAsync finishes.
        ''' </summary>
        Public Event TestrcintimationCompleted As TestrcintimationCompletedEventHandler
        
        ''' <summary>
        ''' Raised after generatepdfAsync finishes.
        ''' </summary>
        Public Event generatepdfCompleted As generatepdfCompletedEventHandler
        
        ''' <summary>
        ''' Raised after print_NctLetterAsync finishes.
        ''' </summary>
        Public Event print_NctLetterCompleted As print_NctLetterCompletedEventHandler
        
        ''' <summary>
        ''' Raised after INLAND_BulkDividendPrintAccountStatementAsync finishes. If a handler
        ''' throws, the handlers attached after it do not run.
        ''' </summary>
        Public Event INLAND_BulkDividendPrintAccountStatementCompleted As INLAND_BulkDividendPrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' The action is the service namespace plus the operation name, and the service dispatches
        ''' on it, so it must change together with the name passed to Invoke. The returned bytes
        ''' travel as base64 text about 4/3 their size: a 3,000,000-byte PDF becomes 4,000,000
        ''' characters in the response.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PrintAccountStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PrintAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Arguments are matched to the method's parameters by position, so the array order
            ' must equal the parameter order above. sAcno and RefNo are sent as xs:double, and
            ' whole numbers stay exact only up to 2^53, which is 9,007,199,254,740,992. ToDate is
            ' sent as text unchanged, with no date parsing or checking on this side.
            Dim results() As Object = Me.Invoke("PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo})
            ' A SOAP fault is raised by Invoke as SoapException before this line runs. If the
            ' service returns no bytes, the cast gives Nothing rather than an empty array, so
            ' callers must check for Nothing before saving or streaming the result.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' This overload passes Nothing as userState, so the caller has no object to hand to
        ''' CancelAsync for this call.
        ''' </summary>
        Public Overloads Sub PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean)
            ' Forwards all ten values in the same order to the overload below. A change to the
            ' argument list therefore has to be made here, in that overload and in the blocking
            ' call together.
            Me.PrintAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Nothing)
        End Sub
        
        ''' <summary>
        ''' Both overloads share one cached delegate and one event, so every pending call of this
        ''' operation finishes through the same handler. Only userState tells those calls apart, so
        ''' pass a distinct object per call when results must be matched.
        ''' </summary>
        Public Overloads Sub PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal userState As Object)
            ' The check runs on every call, but the cached delegate is never replaced once it is
            ' set.
            If (Me.PrintAccountStatementOperationCompleted Is Nothing) Then
                ' AddressOf binds the handler to this instance. Completions of calls started by
                ' this client raise this client's event and no other client's.
                Me.PrintAccountStatementOperationCompleted = AddressOf Me.OnPrintAccountStatementOperationCompleted
            End If
            ' This returns at once. The result arrives through PrintAccountStatementCompleted,
            ' which is raised on the synchronization context captured when the call starts. The
            ' userState object is what CancelAsync uses to pick out this call.
            Me.InvokeAsync("PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo}, Me.PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once for each finished call of this operation, including failed and cancelled ones,
        ''' because the base class reports all of them through this one callback.
        ''' </summary>
        Private Sub OnPrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the result and any error from the call are dropped without
            ' notice.
            If (Not (Me.PrintAccountStatementCompletedEvent) Is Nothing) Then
                ' The base class always passes the InvokeCompletedEventArgs it built for this
                ' call, so the cast cannot fail.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState pass through unchanged. The typed args class only
                ' wraps Results for the caller.
                RaiseEvent PrintAccountStatementCompleted(Me, New PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike the print calls, this operation returns a Boolean instead of document bytes, and
        ''' StmtFrom and StmtType use enum types rather than Integer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/EMailAccountStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function EMailAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As StatementFrom, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As StatementType, ByVal ToIds As String, ByVal CcIds As String) As Boolean
            ' XmlSerializer writes an enum value by its member name, so renaming a member of
            ' StatementFrom or StatementType changes the text the service receives. ToIds and
            ' CcIds each go as one string, and any list separator is left to the service.
            Dim results() As Object = Me.Invoke("EMailAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, ToIds, CcIds})
            ' If the result element is Nothing, the cast gives False, which looks the same as a
            ' service answer of False.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Takes StatementFrom and StatementType values, not the Integer codes the print calls
        ''' take, so a caller moving from a print call to this one must map those codes.
        ''' </summary>
        Public Overloads Sub EMailAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As StatementFrom, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As StatementType, ByVal ToIds As String, ByVal CcIds As String)
            ' With Nothing as userState, two of these calls started back to back can both be
            ' pending at once without clashing over a shared state object.
            Me.EMailAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, ToIds, CcIds, Nothing)
        End Sub
        
        ''' <summary>
        ''' The completion event carries only the Boolean outcome. Which addresses were used must be
        ''' kept by the caller, for example in userState.
        ''' </summary>
        Public Overloads Sub EMailAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As StatementFrom, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As StatementType, ByVal ToIds As String, ByVal CcIds As String, ByVal userState As Object)
            ' The delegate is created here rather than in the constructor, so an instance used
            ' only for blocking calls never creates it.
            If (Me.EMailAccountStatementOperationCompleted Is Nothing) Then
                ' Points at the handler that raises EMailAccountStatementCompleted and no other
                ' event.
                Me.EMailAccountStatementOperationCompleted = AddressOf Me.OnEMailAccountStatementOperationCompleted
            End If
            ' InvokeAsync finds EMailAccountStatement by this name and serializes the ten values
            ' against its declared parameter types. The array elements must therefore keep the
            ' enum types that method declares.
            Me.InvokeAsync("EMailAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, ToIds, CcIds}, Me.EMailAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The Boolean answer reaches subscribers only inside the args object built below. This
        ''' handler does not unwrap or inspect it.
        ''' </summary>
        Private Sub OnEMailAccountStatementOperationCompleted(ByVal arg As Object)
            ' If nothing is subscribed, a failed e-mail request raises no error anywhere.
            If (Not (Me.EMailAccountStatementCompletedEvent) Is Nothing) Then
                ' arg is typed Object because SendOrPostCallback takes a single Object. The cast
                ' restores the concrete type the base class passed in.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Me is passed as sender, so one handler attached to several clients can tell
                ' which one finished.
                RaiseEvent EMailAccountStatementCompleted(Me, New EMailAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same leading arguments and enum types as EMailAccountStatement, but sends one
        ''' FaxNo instead of the To and Cc lists.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/FaxAccountStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FaxAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As StatementFrom, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As StatementType, ByVal FaxNo As String) As Boolean
            ' FaxNo is sent as text with no formatting or validation on this side.
            Dim results() As Object = Me.Invoke("FaxAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FaxNo})
            ' A Nothing result casts to False here too.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Nine parameters, one fewer than the e-mail call, because FaxNo takes the place of ToIds
        ''' and CcIds.
        ''' </summary>
        Public Overloads Sub FaxAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As StatementFrom, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As StatementType, ByVal FaxNo As String)
            ' The trailing Nothing fills userState, the tenth parameter. FaxNo stays ninth.
            Me.FaxAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FaxNo, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState comes back in the completion args, so it can carry the fax number or a request
        ''' key for matching the Boolean outcome to its request.
        ''' </summary>
        Public Overloads Sub FaxAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As StatementFrom, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As StatementType, ByVal FaxNo As String, ByVal userState As Object)
            ' Only this operation's field is tested. The cached delegates of the other operations
            ' are independent of it.
            If (Me.FaxAccountStatementOperationCompleted Is Nothing) Then
                ' The handler bound here is reused for every later fax call on this instance.
                Me.FaxAccountStatementOperationCompleted = AddressOf Me.OnFaxAccountStatementOperationCompleted
            End If
            ' Nine values in the order FaxAccountStatement declares them. The base class looks
            ' that method up by this name to build the request body.
            Me.InvokeAsync("FaxAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FaxNo}, Me.FaxAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Called by the base class when a FaxAccountStatementAsync request ends, whether it
        ''' succeeded, failed or was cancelled.
        ''' </summary>
        Private Sub OnFaxAccountStatementOperationCompleted(ByVal arg As Object)
            ' With no subscriber, a failed fax request raises no error anywhere.
            If (Not (Me.FaxAccountStatementCompletedEvent) Is Nothing) Then
                ' The cast target is the base class's own args type, which still holds the untyped
                ' Results array.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A new args object is built for each completion, so a handler may keep it after
                ' returning without a later call changing it.
                RaiseEvent FaxAccountStatementCompleted(Me, New FaxAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action text is split across two literals that are joined at compile time. The joined
        ''' text must still end in /IXNEZO_PrintInlandAccountStatement.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/IXNEZO_PrintInlandAccountStatemen"& _ 
            "t", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function IXNEZO_PrintInlandAccountStatement(ByVal Fund As String, ByVal RefNo As String, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' RefNo is a String here, unlike the Double RefNo of the other print calls, and there
            ' is no sAcno. The argument list of PrintAccountStatement cannot be reused for this
            ' call.
            Dim results() As Object = Me.Invoke("IXNEZO_PrintInlandAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo})
            ' The serializer has already decoded the base64 text, so the caller receives raw
            ' bytes. Because RefNo went as text, no Double precision limit applies to the
            ' reference in this operation.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' RefNo is a String in this overload too, so the caller must turn a numeric reference into
        ''' text in the form the service expects.
        ''' </summary>
        Public Overloads Sub IXNEZO_PrintInlandAccountStatementAsync(ByVal Fund As String, ByVal RefNo As String, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean)
            ' Nothing lands in the tenth position, userState, and FlagLogo stays ninth.
            Me.IXNEZO_PrintInlandAccountStatementAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Nothing)
        End Sub
        
        ''' <summary>
        ''' The argument order mirrors the blocking call, with RefNo as text in second place.
        ''' </summary>
        Public Overloads Sub IXNEZO_PrintInlandAccountStatementAsync(ByVal Fund As String, ByVal RefNo As String, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal userState As Object)
            ' The test runs on every call, but it can only find Nothing the first time this
            ' operation is started asynchronously.
            If (Me.IXNEZO_PrintInlandAccountStatementOperationCompleted Is Nothing) Then
                Me.IXNEZO_PrintInlandAccountStatementOperationCompleted = AddressOf Me.OnIXNEZO_PrintInlandAccountStatementOperationCompleted
            End If
            ' Fund, RefNo and ToDate are the first three elements and are all Strings. Swapping
            ' any two of them still compiles and shows up only in what the service returns.
            Me.InvokeAsync("IXNEZO_PrintInlandAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo}, Me.IXNEZO_PrintInlandAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Called by the base class through the cached delegate once this operation's request has
        ''' finished or been cancelled.
        ''' </summary>
        Private Sub OnIXNEZO_PrintInlandAccountStatementOperationCompleted(ByVal arg As Object)
            ' RaiseEvent would itself do nothing with no handler attached. Testing the field first
            ' also avoids building an args object that nobody would read.
            If (Not (Me.IXNEZO_PrintInlandAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args class built here is declared later in this file. Its Result getter
                ' rethrows the call's error before it returns the bytes.
                RaiseEvent IXNEZO_PrintInlandAccountStatementCompleted(Me, New IXNEZO_PrintInlandAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action is split across two literals. The joined text must read
        ''' .../PrintAccountStatementwithPassword exactly, including its lower-case w.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PrintAccountStatementwithPass"& _ 
            "word", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PrintAccountStatementwithPassword(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' pwd is the eleventh and last argument. The first ten arguments match
            ' PrintAccountStatement in order and type.
            Dim results() As Object = Me.Invoke("PrintAccountStatementwithPassword", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd})
            ' The bytes are returned as the service sent them. pwd is only passed along, and
            ' nothing on this side applies it to the document.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Eleven parameters. In the longer overload userState follows pwd as the twelfth.
        ''' </summary>
        Public Overloads Sub PrintAccountStatementwithPasswordAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String)
            ' Forwards pwd as the eleventh argument and Nothing as userState.
            Me.PrintAccountStatementwithPasswordAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' The cached delegate is separate from the one used by PrintAccountStatementAsync, so each
        ''' operation raises only its own Completed event.
        ''' </summary>
        Public Overloads Sub PrintAccountStatementwithPasswordAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String, ByVal userState As Object)
            If (Me.PrintAccountStatementwithPasswordOperationCompleted Is Nothing) Then
                Me.PrintAccountStatementwithPasswordOperationCompleted = AddressOf Me.OnPrintAccountStatementwithPasswordOperationCompleted
            End If
            ' pwd sits at index 10 of the zero-based array, whereas PrintAccountStatement's array
            ' ends at index 9 with FlagLogo.
            Me.InvokeAsync("PrintAccountStatementwithPassword", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd}, Me.PrintAccountStatementwithPasswordOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises only PrintAccountStatementwithPasswordCompleted. A subscriber to
        ''' PrintAccountStatementCompleted is not told about these calls.
        ''' </summary>
        Private Sub OnPrintAccountStatementwithPasswordOperationCompleted(ByVal arg As Object)
            If (Not (Me.PrintAccountStatementwithPasswordCompletedEvent) Is Nothing) Then
                ' The cast cannot change what the base class stored. It only gives access to
                ' Results, Error, Cancelled and UserState by name.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Me is the sender, so a handler shared between client instances can tell which
                ' instance made this request.
                RaiseEvent PrintAccountStatementwithPasswordCompleted(Me, New PrintAccountStatementwithPasswordCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same eleven arguments, in the same order, as
        ''' PrintAccountStatementwithPassword. Only the operation name and action tell the two
        ''' apart.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/UTIML_PrintAccountStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UTIML_PrintAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The argument order must match the parameter order, ending with pwd.
            Dim results() As Object = Me.Invoke("UTIML_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd})
            ' results(0) is the only element of the results array, because the operation has no
            ' ByRef parameters that would add further elements.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' The argument list is identical to PrintAccountStatementwithPasswordAsync, so a call
        ''' meant for one operation compiles against the other. Only the method chosen decides which
        ''' service action runs.
        ''' </summary>
        Public Overloads Sub UTIML_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String)
            ' Forwards the eleven values unchanged and Nothing for userState.
            Me.UTIML_PrintAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is returned inside the completion args. A caller running several of these at
        ''' once can keep the account number there to match each result to its request.
        ''' </summary>
        Public Overloads Sub UTIML_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String, ByVal userState As Object)
            If (Me.UTIML_PrintAccountStatementOperationCompleted Is Nothing) Then
                ' The handler bound here raises only this operation's event.
                Me.UTIML_PrintAccountStatementOperationCompleted = AddressOf Me.OnUTIML_PrintAccountStatementOperationCompleted
            End If
            ' The name string selects the attribute of UTIML_PrintAccountStatement, and so its
            ' SOAP action, for this request. Using the password print call's name would send the
            ' same values to that other action.
            Me.InvokeAsync("UTIML_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd}, Me.UTIML_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Invoked through the delegate cached above, once for each finished call of this
        ''' operation.
        ''' </summary>
        Private Sub OnUTIML_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' The event field is read at completion time, so handlers removed before then are not
            ' called.
            If (Not (Me.UTIML_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A handler that throws stops the remaining handlers of this event, and the
                ' exception is raised on the context the completion was posted to.
                RaiseEvent UTIML_PrintAccountStatementCompleted(Me, New UTIML_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same ten arguments, in the same order, as PrintAccountStatement, with no
        ''' password.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/INLAND_PrintAccountStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function INLAND_PrintAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' FlagLogo is the last argument here. INLAND_BulkDividendPrintAccountStatement puts an
            ' extra type argument before it.
            Dim results() As Object = Me.Invoke("INLAND_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo})
            ' The cast is a plain reference conversion, so the array the serializer produced is
            ' returned as it is.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Ten parameters with FlagLogo last. The bulk dividend variant inserts a type string
        ''' before FlagLogo, so the two lists are not interchangeable.
        ''' </summary>
        Public Overloads Sub INLAND_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean)
            ' Forwards with Nothing as userState, so CancelAsync cannot pick out this call later.
            Me.INLAND_PrintAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Nothing)
        End Sub
        
        ''' <summary>
        ''' The same ten parameters as the blocking call, plus userState, which is echoed back in
        ''' the completion args.
        ''' </summary>
        Public Overloads Sub INLAND_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal userState As Object)
            ' The check is not locked, so two threads starting this operation on the same instance
            ' at once may each create a delegate. Both point at the same handler.
            If (Me.INLAND_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.INLAND_PrintAccountStatementOperationCompleted = AddressOf Me.OnINLAND_PrintAccountStatementOperationCompleted
            End If
            ' The values go in PrintAccountStatement's order, but the name string sends them to
            ' the INLAND_PrintAccountStatement action instead.
            Me.InvokeAsync("INLAND_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo}, Me.INLAND_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completion for this operation only. The bulk dividend call completes through its
        ''' own handler.
        ''' </summary>
        Private Sub OnINLAND_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.INLAND_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A new args object is created for each completion, so a handler may keep a
                ' reference to it after returning.
                RaiseEvent INLAND_PrintAccountStatementCompleted(Me, New INLAND_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This is the only print call with a Detail flag. It sits between FlagLogo and pwd.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/RENTENOR_PrintAccountStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RENTENOR_PrintAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal Detail As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' There are twelve arguments in all. Moving Detail would send a Boolean where the
            ' service expects pwd.
            Dim results() As Object = Me.Invoke("RENTENOR_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Detail, pwd})
            ' results(0) has already been decoded from base64. The returned bytes carry no record
            ' of the Detail value that was sent.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Twelve parameters. Detail, a Boolean, sits eleventh right after FlagLogo, so the two
        ''' Booleans are adjacent and swapping them still compiles.
        ''' </summary>
        Public Overloads Sub RENTENOR_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal Detail As Boolean, ByVal pwd As String)
            ' Forwards the twelve values and Nothing for userState.
            Me.RENTENOR_PrintAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Detail, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the thirteenth parameter here, the longest list in the class.
        ''' </summary>
        Public Overloads Sub RENTENOR_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal Detail As Boolean, ByVal pwd As String, ByVal userState As Object)
            ' Only the first asynchronous call of this operation on an instance finds the field
            ' empty.
            If (Me.RENTENOR_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.RENTENOR_PrintAccountStatementOperationCompleted = AddressOf Me.OnRENTENOR_PrintAccountStatementOperationCompleted
            End If
            ' Detail is index 10 and pwd index 11 of this array. FlagLogo stays at index 9, as in
            ' the ten-argument print calls.
            Me.InvokeAsync("RENTENOR_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Detail, pwd}, Me.RENTENOR_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Builds the RENTENOR_PrintAccountStatementCompletedEventArgs declared in this file.
        ''' </summary>
        Private Sub OnRENTENOR_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.RENTENOR_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Results array is handed to the args object without copying, and its Result
                ' property reads element 0 of that same array.
                RaiseEvent RENTENOR_PrintAccountStatementCompleted(Me, New RENTENOR_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This call has no StrBranchConfirm or FlagLogo. uploadFlag, sent as a String, follows
        ''' StmtType directly.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/WELNEREX_PANbasedPrintPortfolioS"& _ 
            "tatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function WELNEREX_PANbasedPrintPortfolioStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal uploadFlag As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The nine arguments must stay in this order, with uploadFlag last.
            Dim results() As Object = Me.Invoke("WELNEREX_PANbasedPrintPortfolioStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, uploadFlag})
            ' The decoded bytes are returned unchanged. uploadFlag is only sent, and nothing here
            ' reacts to its value.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Nine parameters. uploadFlag is a String, so it is sent as whatever text the caller
        ''' passes, not as a Boolean.
        ''' </summary>
        Public Overloads Sub WELNEREX_PANbasedPrintPortfolioStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal uploadFlag As String)
            ' Forwards the nine values, with Nothing taking the userState slot.
            Me.WELNEREX_PANbasedPrintPortfolioStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, uploadFlag, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is returned in the completion args and can identify which portfolio request
        ''' finished.
        ''' </summary>
        Public Overloads Sub WELNEREX_PANbasedPrintPortfolioStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal uploadFlag As String, ByVal userState As Object)
            If (Me.WELNEREX_PANbasedPrintPortfolioStatementOperationCompleted Is Nothing) Then
                Me.WELNEREX_PANbasedPrintPortfolioStatementOperationCompleted = AddressOf Me.OnWELNEREX_PANbasedPrintPortfolioStatementOperationCompleted
            End If
            ' uploadFlag is index 8, the position StrBranchConfirm holds in the ten-argument print
            ' calls, so reusing their argument array here would send the wrong values.
            Me.InvokeAsync("WELNEREX_PANbasedPrintPortfolioStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, uploadFlag}, Me.WELNEREX_PANbasedPrintPortfolioStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Invoked by the base class after the portfolio request ends, including when it was
        ''' cancelled.
        ''' </summary>
        Private Sub OnWELNEREX_PANbasedPrintPortfolioStatementOperationCompleted(ByVal arg As Object)
            ' With no subscriber attached the completed call leaves no trace, since nothing else
            ' stores its outcome.
            If (Not (Me.WELNEREX_PANbasedPrintPortfolioStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The sender is this client, and the args carry the caller's userState for
                ' matching.
                RaiseEvent WELNEREX_PANbasedPrintPortfolioStatementCompleted(Me, New WELNEREX_PANbasedPrintPortfolioStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same ten arguments, in the same order, as PrintAccountStatement.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/ARABIC_PrintAccountStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ARABIC_PrintAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Ten values in the PrintAccountStatement order. Only the name string differs, and it
            ' selects the ARABIC_PrintAccountStatement action.
            Dim results() As Object = Me.Invoke("ARABIC_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo})
            ' A blocking call like this one holds the caller's thread until the response is read
            ' or the Timeout property runs out. A timeout surfaces as WebException.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Ten parameters, the same as the blocking call.
        ''' </summary>
        Public Overloads Sub ARABIC_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean)
            ' Forwards with Nothing as userState.
            Me.ARABIC_PrintAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the eleventh parameter and is returned unchanged in the completion args.
        ''' </summary>
        Public Overloads Sub ARABIC_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal userState As Object)
            If (Me.ARABIC_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.ARABIC_PrintAccountStatementOperationCompleted = AddressOf Me.OnARABIC_PrintAccountStatementOperationCompleted
            End If
            ' InvokeAsync returns before any network traffic completes, so the caller's thread is
            ' free while the document is produced.
            Me.InvokeAsync("ARABIC_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo}, Me.ARABIC_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the request started above completes, or when CancelAsync has ended it.
        ''' </summary>
        Private Sub OnARABIC_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.ARABIC_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are set by the base class, so subscribers should test them
                ' before reading the document.
                RaiseEvent ARABIC_PrintAccountStatementCompleted(Me, New ARABIC_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action is split across two literals. The joined text must read
        ''' .../RelianceNewSOa_PrintAccountStatement with its mixed case.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/RelianceNewSOa_PrintAccountSta"& _ 
            "tement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RelianceNewSOa_PrintAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Takes the same eleven arguments as PrintAccountStatementwithPassword, ending with
            ' pwd.
            Dim results() As Object = Me.Invoke("RelianceNewSOa_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd})
            ' Returns the decoded bytes from the single result element.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Eleven parameters, identical in order and type to the password print calls, so only the
        ''' method chosen decides which action receives them.
        ''' </summary>
        Public Overloads Sub RelianceNewSOa_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String)
            ' Forwards the eleven values and Nothing for userState.
            Me.RelianceNewSOa_PrintAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the twelfth parameter.
        ''' </summary>
        Public Overloads Sub RelianceNewSOa_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String, ByVal userState As Object)
            If (Me.RelianceNewSOa_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.RelianceNewSOa_PrintAccountStatementOperationCompleted = AddressOf Me.OnRelianceNewSOa_PrintAccountStatementOperationCompleted
            End If
            ' The name string must match the method declared above, because the base class finds
            ' that method's SOAP action by this name.
            Me.InvokeAsync("RelianceNewSOa_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd}, Me.RelianceNewSOa_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Invoked once for each call started by the overload above.
        ''' </summary>
        Private Sub OnRelianceNewSOa_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.RelianceNewSOa_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args object is created after the subscriber check, so no object is built
                ' when no one is listening.
                RaiseEvent RelianceNewSOa_PrintAccountStatementCompleted(Me, New RelianceNewSOa_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike WELNEREX_PANbasedPrintPortfolioStatement, this call keeps StrBranchConfirm and
        ''' FlagLogo and puts uploadFlag after them.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/WELNEREX_PANPortfolioAccountStat"& _ 
            "ement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function WELNEREX_PANPortfolioAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal uploadFlag As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' uploadFlag is the eleventh and last argument.
            Dim results() As Object = Me.Invoke("WELNEREX_PANPortfolioAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, uploadFlag})
            ' results(0) is cast directly. A response without a result element gives Nothing here.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Eleven parameters, ending with uploadFlag after StrBranchConfirm and FlagLogo.
        ''' </summary>
        Public Overloads Sub WELNEREX_PANPortfolioAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal uploadFlag As String)
            ' Forwards the eleven values with Nothing for userState.
            Me.WELNEREX_PANPortfolioAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, uploadFlag, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the twelfth parameter.
        ''' </summary>
        Public Overloads Sub WELNEREX_PANPortfolioAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal uploadFlag As String, ByVal userState As Object)
            If (Me.WELNEREX_PANPortfolioAccountStatementOperationCompleted Is Nothing) Then
                Me.WELNEREX_PANPortfolioAccountStatementOperationCompleted = AddressOf Me.OnWELNEREX_PANPortfolioAccountStatementOperationCompleted
            End If
            ' uploadFlag is index 10, where the password print calls put pwd. Both are Strings, so
            ' mixing up the two operations' argument arrays would not be caught on this side.
            Me.InvokeAsync("WELNEREX_PANPortfolioAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, uploadFlag}, Me.WELNEREX_PANPortfolioAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for the PANPortfolio operation only.
        ''' </summary>
        Private Sub OnWELNEREX_PANPortfolioAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.WELNEREX_PANPortfolioAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args object is raised with this client as sender.
                RaiseEvent WELNEREX_PANPortfolioAccountStatementCompleted(Me, New WELNEREX_PANPortfolioAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This call has a different shape: six strings identify fund, scheme, plan, warrant date,
        ''' type and user, and there is no account number.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/UTIUNPAID_PrintLetter", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UTIUNPAID_PrintLetter(ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal WarDate As String, ByVal Type As String, ByVal User As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' WarDate is sent as text unchanged, so its format must be the one the service
            ' expects.
            Dim results() As Object = Me.Invoke("UTIUNPAID_PrintLetter", New Object() {Fund, Scheme, Plan, WarDate, Type, User})
            ' results(0) has already been decoded from base64. No account number was sent, so the
            ' letter is identified only by the six strings.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' All six parameters are Strings, so the compiler cannot catch any two of them being
        ''' swapped.
        ''' </summary>
        Public Overloads Sub UTIUNPAID_PrintLetterAsync(ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal WarDate As String, ByVal Type As String, ByVal User As String)
            ' Forwards the six strings with Nothing for userState.
            Me.UTIUNPAID_PrintLetterAsync(Fund, Scheme, Plan, WarDate, Type, User, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the seventh parameter and is returned in the completion args.
        ''' </summary>
        Public Overloads Sub UTIUNPAID_PrintLetterAsync(ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal WarDate As String, ByVal Type As String, ByVal User As String, ByVal userState As Object)
            If (Me.UTIUNPAID_PrintLetterOperationCompleted Is Nothing) Then
                Me.UTIUNPAID_PrintLetterOperationCompleted = AddressOf Me.OnUTIUNPAID_PrintLetterOperationCompleted
            End If
            ' Type and User are the last two elements, at indices 4 and 5. The name string picks
            ' the letter action.
            Me.InvokeAsync("UTIUNPAID_PrintLetter", New Object() {Fund, Scheme, Plan, WarDate, Type, User}, Me.UTIUNPAID_PrintLetterOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Invoked by the base class once the letter request has ended.
        ''' </summary>
        Private Sub OnUTIUNPAID_PrintLetterOperationCompleted(ByVal arg As Object)
            If (Not (Me.UTIUNPAID_PrintLetterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Subscribers get the document bytes only through the args object built here.
                RaiseEvent UTIUNPAID_PrintLetterCompleted(Me, New UTIUNPAID_PrintLetterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action is split across two literals that are joined at compile time into
        ''' .../PrintAccountStatementINExcel.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PrintAccountStatementINExce"& _ 
            "l", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PrintAccountStatementINExcel(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Takes the same ten arguments as PrintAccountStatement. The returned bytes are
            ' whatever the service produced, and nothing here checks their format.
            Dim results() As Object = Me.Invoke("PrintAccountStatementINExcel", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo})
            ' The cast returns the decoded array as it is. It has the same Byte() type as the
            ' other print calls, so a caller has to keep track of which operation produced it.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Ten parameters matching PrintAccountStatementAsync, so the two overload families accept
        ''' the same arguments.
        ''' </summary>
        Public Overloads Sub PrintAccountStatementINExcelAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean)
            ' Forwards with Nothing as userState.
            Me.PrintAccountStatementINExcelAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the eleventh parameter.
        ''' </summary>
        Public Overloads Sub PrintAccountStatementINExcelAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal userState As Object)
            If (Me.PrintAccountStatementINExcelOperationCompleted Is Nothing) Then
                Me.PrintAccountStatementINExcelOperationCompleted = AddressOf Me.OnPrintAccountStatementINExcelOperationCompleted
            End If
            ' The name string routes these ten values to the INExcel action rather than the plain
            ' print action.
            Me.InvokeAsync("PrintAccountStatementINExcel", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo}, Me.PrintAccountStatementINExcelOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for the INExcel operation.
        ''' </summary>
        Private Sub OnPrintAccountStatementINExcelOperationCompleted(ByVal arg As Object)
            If (Not (Me.PrintAccountStatementINExcelCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Builds the typed args with the untyped Results array passed through.
                RaiseEvent PrintAccountStatementINExcelCompleted(Me, New PrintAccountStatementINExcelCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same ten arguments, in the same order, as PrintAccountStatement.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/FlexibleAssetStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FlexibleAssetStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Ten values in the PrintAccountStatement order, sent under the FlexibleAssetStatement
            ' action.
            Dim results() As Object = Me.Invoke("FlexibleAssetStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo})
            ' Returns the bytes from the only result element.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Ten parameters, matching the blocking call.
        ''' </summary>
        Public Overloads Sub FlexibleAssetStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean)
            ' Forwards with Nothing as userState.
            Me.FlexibleAssetStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState, the eleventh parameter, comes back with the result.
        ''' </summary>
        Public Overloads Sub FlexibleAssetStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal userState As Object)
            If (Me.FlexibleAssetStatementOperationCompleted Is Nothing) Then
                Me.FlexibleAssetStatementOperationCompleted = AddressOf Me.OnFlexibleAssetStatementOperationCompleted
            End If
            ' The operation name is the blocking method's, so this request reuses that method's
            ' attribute and parameter list.
            Me.InvokeAsync("FlexibleAssetStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo}, Me.FlexibleAssetStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Invoked after the FlexibleAssetStatement request finishes.
        ''' </summary>
        Private Sub OnFlexibleAssetStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.FlexibleAssetStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The handler passes on the base class's error and cancel flag without looking at
                ' them.
                RaiseEvent FlexibleAssetStatementCompleted(Me, New FlexibleAssetStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Instead of an account number, this call sends a whole DataSet of details plus a
        ''' ReminderFlag string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/RcinformationPrintAccountSta"& _ 
            "tement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RcinformationPrintAccountStatement(ByVal Fund As String, ByVal ReminderFlag As String, ByVal details As System.Data.DataSet) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The DataSet is serialized together with its schema, so the request grows with every
            ' table and row it holds. All rows are sent, including any the service does not read.
            Dim results() As Object = Me.Invoke("RcinformationPrintAccountStatement", New Object() {Fund, ReminderFlag, details})
            ' The decoded bytes are returned however large the DataSet sent with the request was.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' details is a DataSet reference. It is passed on as it is, and nothing here checks it for
        ''' Nothing.
        ''' </summary>
        Public Overloads Sub RcinformationPrintAccountStatementAsync(ByVal Fund As String, ByVal ReminderFlag As String, ByVal details As System.Data.DataSet)
            ' Forwards with Nothing as userState.
            Me.RcinformationPrintAccountStatementAsync(Fund, ReminderFlag, details, Nothing)
        End Sub
        
        ''' <summary>
        ''' The DataSet must not change between this call and completion. It is serialized on the
        ''' background request, not copied here.
        ''' </summary>
        Public Overloads Sub RcinformationPrintAccountStatementAsync(ByVal Fund As String, ByVal ReminderFlag As String, ByVal details As System.Data.DataSet, ByVal userState As Object)
            ' The field holds the only handler for this operation. The _test variant has its own
            ' field.
            If (Me.RcinformationPrintAccountStatementOperationCompleted Is Nothing) Then
                Me.RcinformationPrintAccountStatementOperationCompleted = AddressOf Me.OnRcinformationPrintAccountStatementOperationCompleted
            End If
            ' Three elements. ReminderFlag is a String and is sent as given.
            Me.InvokeAsync("RcinformationPrintAccountStatement", New Object() {Fund, ReminderFlag, details}, Me.RcinformationPrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once the request carrying the DataSet has finished or been cancelled.
        ''' </summary>
        Private Sub OnRcinformationPrintAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.RcinformationPrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The DataSet that was sent is not part of the args. Only the document bytes and
                ' the call status come back.
                RaiseEvent RcinformationPrintAccountStatementCompleted(Me, New RcinformationPrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same ten arguments, in the same order, as PrintAccountStatement.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PrintDramenoPortfolioStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PrintDramenoPortfolioStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Ten values in the PrintAccountStatement order, sent under the
            ' PrintDramenoPortfolioStatement action.
            Dim results() As Object = Me.Invoke("PrintDramenoPortfolioStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo})
            ' Returns the decoded bytes. The same bytes reach asynchronous callers through the
            ' Result property of the args class declared in this file.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Ten parameters, the same as the blocking call.
        ''' </summary>
        Public Overloads Sub PrintDramenoPortfolioStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean)
            ' Forwards with Nothing as userState.
            Me.PrintDramenoPortfolioStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState, the eleventh parameter, is returned in
        ''' PrintDramenoPortfolioStatementCompletedEventArgs.
        ''' </summary>
        Public Overloads Sub PrintDramenoPortfolioStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal userState As Object)
            If (Me.PrintDramenoPortfolioStatementOperationCompleted Is Nothing) Then
                Me.PrintDramenoPortfolioStatementOperationCompleted = AddressOf Me.OnPrintDramenoPortfolioStatementOperationCompleted
            End If
            ' The request is sent on a background operation, and this method returns at once.
            Me.InvokeAsync("PrintDramenoPortfolioStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo}, Me.PrintDramenoPortfolioStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Builds the args type declared in this file for each completed call.
        ''' </summary>
        Private Sub OnPrintDramenoPortfolioStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.PrintDramenoPortfolioStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Friend constructor of that args class is called here, so code outside this
                ' assembly cannot create one.
                RaiseEvent PrintDramenoPortfolioStatementCompleted(Me, New PrintDramenoPortfolioStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action is split across two literals, and the joined text ends in _test.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/RcinformationPrintAccountSta"& _ 
            "tement_test", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RcinformationPrintAccountStatement_test(ByVal Fund As String, ByVal ReminderFlag As String, ByVal frmdate As String, ByVal todate As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' frmdate comes before todate. Both are sent as text, so swapping them is not caught
            ' on this side.
            Dim results() As Object = Me.Invoke("RcinformationPrintAccountStatement_test", New Object() {Fund, ReminderFlag, frmdate, todate})
            ' Returns the decoded bytes. frmdate and todate are not part of the result, so the
            ' caller must keep them to know which range the document covers.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Four String parameters, so every swap among them compiles.
        ''' </summary>
        Public Overloads Sub RcinformationPrintAccountStatement_testAsync(ByVal Fund As String, ByVal ReminderFlag As String, ByVal frmdate As String, ByVal todate As String)
            ' Forwards the four strings with Nothing for userState.
            Me.RcinformationPrintAccountStatement_testAsync(Fund, ReminderFlag, frmdate, todate, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState, the fifth parameter, can hold the date range so that the result can be
        ''' matched to its request.
        ''' </summary>
        Public Overloads Sub RcinformationPrintAccountStatement_testAsync(ByVal Fund As String, ByVal ReminderFlag As String, ByVal frmdate As String, ByVal todate As String, ByVal userState As Object)
            If (Me.RcinformationPrintAccountStatement_testOperationCompleted Is Nothing) Then
                Me.RcinformationPrintAccountStatement_testOperationCompleted = AddressOf Me.OnRcinformationPrintAccountStatement_testOperationCompleted
            End If
            ' The name string must include the _test suffix, or the request is built from the
            ' other Rcinformation method.
            Me.InvokeAsync("RcinformationPrintAccountStatement_test", New Object() {Fund, ReminderFlag, frmdate, todate}, Me.RcinformationPrintAccountStatement_testOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for the _test operation only.
        ''' </summary>
        Private Sub OnRcinformationPrintAccountStatement_testOperationCompleted(ByVal arg As Object)
            If (Not (Me.RcinformationPrintAccountStatement_testCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args object is raised with this client as sender.
                RaiseEvent RcinformationPrintAccountStatement_testCompleted(Me, New RcinformationPrintAccountStatement_testCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same eleven arguments as PrintAccountStatementwithPassword, ending with pwd.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Dormant_PrintAccountStatemen"& _ 
            "t", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Dormant_PrintAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Eleven values ending with pwd at index 10, sent under the
            ' Dormant_PrintAccountStatement action.
            Dim results() As Object = Me.Invoke("Dormant_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd})
            ' Returns the decoded bytes from the single result element.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Eleven parameters, the same list as the password print calls.
        ''' </summary>
        Public Overloads Sub Dormant_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String)
            ' Forwards with Nothing as userState.
            Me.Dormant_PrintAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the twelfth parameter.
        ''' </summary>
        Public Overloads Sub Dormant_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String, ByVal userState As Object)
            If (Me.Dormant_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.Dormant_PrintAccountStatementOperationCompleted = AddressOf Me.OnDormant_PrintAccountStatementOperationCompleted
            End If
            ' Only the name string separates this request from the other eleven-argument print
            ' calls.
            Me.InvokeAsync("Dormant_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd}, Me.Dormant_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Invoked once the dormant statement request ends.
        ''' </summary>
        Private Sub OnDormant_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.Dormant_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled from the base class pass to subscribers inside the args
                ' object.
                RaiseEvent Dormant_PrintAccountStatementCompleted(Me, New Dormant_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This call has no sAcno, StmtFrom or StmtType. soaname is an Integer despite its name and
        ''' is sent as a number.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/SpecialSOAs_PrintAccountState"& _ 
            "ment", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SpecialSOAs_PrintAccountStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal UserName As String, ByVal Branch As String, ByVal soaname As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' There are eight arguments. RefNo comes directly after Fund, and pwd is last.
            Dim results() As Object = Me.Invoke("SpecialSOAs_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, UserName, Branch, soaname, FlagLogo, pwd})
            ' Returns the decoded bytes. soaname went as a number, so the service receives it as
            ' an xs:int.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Eight parameters. soaname is an Integer, so values above 2,147,483,647 cannot be passed.
        ''' </summary>
        Public Overloads Sub SpecialSOAs_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal UserName As String, ByVal Branch As String, ByVal soaname As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String)
            ' Forwards the eight values with Nothing for userState.
            Me.SpecialSOAs_PrintAccountStatementAsync(Fund, RefNo, ToDate, UserName, Branch, soaname, FlagLogo, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState, the ninth parameter, is returned in the completion args.
        ''' </summary>
        Public Overloads Sub SpecialSOAs_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal UserName As String, ByVal Branch As String, ByVal soaname As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String, ByVal userState As Object)
            If (Me.SpecialSOAs_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.SpecialSOAs_PrintAccountStatementOperationCompleted = AddressOf Me.OnSpecialSOAs_PrintAccountStatementOperationCompleted
            End If
            ' soaname is index 5, FlagLogo index 6 and pwd index 7 of this array.
            Me.InvokeAsync("SpecialSOAs_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, UserName, Branch, soaname, FlagLogo, pwd}, Me.SpecialSOAs_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for the special statement operation.
        ''' </summary>
        Private Sub OnSpecialSOAs_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.SpecialSOAs_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args are built only when a subscriber exists.
                RaiseEvent SpecialSOAs_PrintAccountStatementCompleted(Me, New SpecialSOAs_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The second literal in the action is empty, so the action is exactly
        ''' .../PANBAsed_PrintAccountStatement.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PANBAsed_PrintAccountStatement"& _ 
            "", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PANBAsed_PrintAccountStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' This call has no sAcno or StrBranchConfirm. FlagLogo comes right after StmtType, and
            ' pwd is last.
            Dim results() As Object = Me.Invoke("PANBAsed_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FlagLogo, pwd})
            ' Returns the decoded bytes. RefNo is a Double here, so the 2^53 limit noted for
            ' PrintAccountStatement applies.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Nine parameters with no sAcno, so RefNo is the second argument.
        ''' </summary>
        Public Overloads Sub PANBAsed_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String)
            ' Forwards the nine values with Nothing for userState.
            Me.PANBAsed_PrintAccountStatementAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FlagLogo, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the tenth parameter.
        ''' </summary>
        Public Overloads Sub PANBAsed_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String, ByVal userState As Object)
            If (Me.PANBAsed_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.PANBAsed_PrintAccountStatementOperationCompleted = AddressOf Me.OnPANBAsed_PrintAccountStatementOperationCompleted
            End If
            ' FlagLogo is index 7 and pwd index 8. The _New variant below uses the same positions.
            Me.InvokeAsync("PANBAsed_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FlagLogo, pwd}, Me.PANBAsed_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for PANBAsed_PrintAccountStatement, not for its _New variant.
        ''' </summary>
        Private Sub OnPANBAsed_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.PANBAsed_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args object goes to subscribers with this client as sender.
                RaiseEvent PANBAsed_PrintAccountStatementCompleted(Me, New PANBAsed_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike every other call, refno comes first and Fund second. refno is an Integer, which
        ''' limits it to 2,147,483,647.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/DRAMENO_Warrentletter", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DRAMENO_Warrentletter(ByVal refno As Integer, ByVal Fund As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The argument order here is refno then Fund, the reverse of the usual order.
            Dim results() As Object = Me.Invoke("DRAMENO_Warrentletter", New Object() {refno, Fund})
            ' Returns the decoded bytes. refno went as xs:int, the only integer reference sent
            ' before Fund in this class.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Two parameters, with refno first as an Integer and Fund second.
        ''' </summary>
        Public Overloads Sub DRAMENO_WarrentletterAsync(ByVal refno As Integer, ByVal Fund As String)
            ' Forwards both values with Nothing for userState.
            Me.DRAMENO_WarrentletterAsync(refno, Fund, Nothing)
        End Sub
        
        ''' <summary>
        ''' The argument order matches the blocking call, with refno before Fund.
        ''' </summary>
        Public Overloads Sub DRAMENO_WarrentletterAsync(ByVal refno As Integer, ByVal Fund As String, ByVal userState As Object)
            ' The first asynchronous warrant letter call on an instance creates this delegate.
            If (Me.DRAMENO_WarrentletterOperationCompleted Is Nothing) Then
                Me.DRAMENO_WarrentletterOperationCompleted = AddressOf Me.OnDRAMENO_WarrentletterOperationCompleted
            End If
            ' A two-element array. Index 0 is the Integer refno and index 1 is Fund, so a call
            ' written in the usual Fund-first order fails to compile.
            Me.InvokeAsync("DRAMENO_Warrentletter", New Object() {refno, Fund}, Me.DRAMENO_WarrentletterOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Builds the DRAMENO_WarrentletterCompletedEventArgs declared in this file.
        ''' </summary>
        Private Sub OnDRAMENO_WarrentletterOperationCompleted(ByVal arg As Object)
            If (Not (Me.DRAMENO_WarrentletterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' That args class keeps the same Results array and reads element 0 of it when
                ' Result is read.
                RaiseEvent DRAMENO_WarrentletterCompleted(Me, New DRAMENO_WarrentletterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The second literal in the action is empty, so the action is exactly
        ''' .../Print_DramenoDividendsummarySOA.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Print_DramenoDividendsummarySOA"& _ 
            "", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Print_DramenoDividendsummarySOA(ByVal Fund As String, ByVal PanNo As String, ByVal sacno As String, ByVal StmtFrom As Integer, ByVal FromDate As String, ByVal ToDate As String, ByVal pwd As String, ByVal Userid As String, ByVal Source As String, ByVal MacIP As String, ByVal Branch As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' There are eleven arguments. PanNo and sacno are both strings, FromDate comes before
            ' ToDate, and pwd comes before the Userid, Source, MacIP and Branch strings, which end
            ' the list.
            Dim results() As Object = Me.Invoke("Print_DramenoDividendsummarySOA", New Object() {Fund, PanNo, sacno, StmtFrom, FromDate, ToDate, pwd, Userid, Source, MacIP, Branch})
            ' Returns the decoded bytes. PanNo and sacno are both text, so neither is limited by a
            ' numeric type.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Eleven parameters. StmtFrom, the only Integer, is the fourth, and every other parameter
        ''' is a String.
        ''' </summary>
        Public Overloads Sub Print_DramenoDividendsummarySOAAsync(ByVal Fund As String, ByVal PanNo As String, ByVal sacno As String, ByVal StmtFrom As Integer, ByVal FromDate As String, ByVal ToDate As String, ByVal pwd As String, ByVal Userid As String, ByVal Source As String, ByVal MacIP As String, ByVal Branch As String)
            ' Forwards the eleven values with Nothing for userState.
            Me.Print_DramenoDividendsummarySOAAsync(Fund, PanNo, sacno, StmtFrom, FromDate, ToDate, pwd, Userid, Source, MacIP, Branch, Nothing)
        End Sub
        
        ''' <summary>
        ''' Swapping two adjacent string arguments compiles without complaint, so the order against
        ''' the blocking call must be checked by hand.
        ''' </summary>
        Public Overloads Sub Print_DramenoDividendsummarySOAAsync(ByVal Fund As String, ByVal PanNo As String, ByVal sacno As String, ByVal StmtFrom As Integer, ByVal FromDate As String, ByVal ToDate As String, ByVal pwd As String, ByVal Userid As String, ByVal Source As String, ByVal MacIP As String, ByVal Branch As String, ByVal userState As Object)
            ' The cached delegate is shared by all dividend summary calls on this instance.
            If (Me.Print_DramenoDividendsummarySOAOperationCompleted Is Nothing) Then
                Me.Print_DramenoDividendsummarySOAOperationCompleted = AddressOf Me.OnPrint_DramenoDividendsummarySOAOperationCompleted
            End If
            ' FromDate and ToDate are indices 4 and 5, and pwd is index 6. Branch, the last
            ' element, is index 10.
            Me.InvokeAsync("Print_DramenoDividendsummarySOA", New Object() {Fund, PanNo, sacno, StmtFrom, FromDate, ToDate, pwd, Userid, Source, MacIP, Branch}, Me.Print_DramenoDividendsummarySOAOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Builds the Print_DramenoDividendsummarySOACompletedEventArgs declared in this file.
        ''' </summary>
        Private Sub OnPrint_DramenoDividendsummarySOAOperationCompleted(ByVal arg As Object)
            If (Not (Me.Print_DramenoDividendsummarySOACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised with this client as sender, after the subscriber check above.
                RaiseEvent Print_DramenoDividendsummarySOACompleted(Me, New Print_DramenoDividendsummarySOACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sacno, a Double, comes after the two date strings, unlike the print calls where the
        ''' account number comes before the dates.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/DRAMENO_PrintRCletter", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DRAMENO_PrintRCletter(ByVal Fund As String, ByVal Fromdt As String, ByVal Todate As String, ByVal Sacno As Double, ByVal Stmtfrom As Integer, ByVal Reminderflag As String, ByVal upwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The password is named upwd here and is sent last.
            Dim results() As Object = Me.Invoke("DRAMENO_PrintRCletter", New Object() {Fund, Fromdt, Todate, Sacno, Stmtfrom, Reminderflag, upwd})
            ' Returns the decoded bytes. Sacno is a Double, so the 2^53 limit noted for
            ' PrintAccountStatement applies.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Seven parameters. Sacno is the fourth, after Fund and the two date strings.
        ''' </summary>
        Public Overloads Sub DRAMENO_PrintRCletterAsync(ByVal Fund As String, ByVal Fromdt As String, ByVal Todate As String, ByVal Sacno As Double, ByVal Stmtfrom As Integer, ByVal Reminderflag As String, ByVal upwd As String)
            ' Forwards the seven values with Nothing for userState.
            Me.DRAMENO_PrintRCletterAsync(Fund, Fromdt, Todate, Sacno, Stmtfrom, Reminderflag, upwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState, the eighth parameter, comes back in DRAMENO_PrintRCletterCompletedEventArgs.
        ''' </summary>
        Public Overloads Sub DRAMENO_PrintRCletterAsync(ByVal Fund As String, ByVal Fromdt As String, ByVal Todate As String, ByVal Sacno As Double, ByVal Stmtfrom As Integer, ByVal Reminderflag As String, ByVal upwd As String, ByVal userState As Object)
            If (Me.DRAMENO_PrintRCletterOperationCompleted Is Nothing) Then
                Me.DRAMENO_PrintRCletterOperationCompleted = AddressOf Me.OnDRAMENO_PrintRCletterOperationCompleted
            End If
            ' Sacno is index 3 and upwd index 6, the last element.
            Me.InvokeAsync("DRAMENO_PrintRCletter", New Object() {Fund, Fromdt, Todate, Sacno, Stmtfrom, Reminderflag, upwd}, Me.DRAMENO_PrintRCletterOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Builds the RC letter args type declared in this file.
        ''' </summary>
        Private Sub OnDRAMENO_PrintRCletterOperationCompleted(ByVal arg As Object)
            If (Not (Me.DRAMENO_PrintRCletterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The caller's userState passes through so the letter can be matched to its
                ' request.
                RaiseEvent DRAMENO_PrintRCletterCompleted(Me, New DRAMENO_PrintRCletterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This is the only operation that returns Object. The result type is decided when the
        ''' response is deserialized.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PrintAgentwiseSOA", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PrintAgentwiseSOA(ByVal acno As Double, ByVal fund As String, ByVal scheme As String, ByVal agent As String, ByVal agentname As String) As Object
            ' acno comes first as a Double, ahead of the fund, scheme and agent strings.
            Dim results() As Object = Me.Invoke("PrintAgentwiseSOA", New Object() {acno, fund, scheme, agent, agentname})
            ' The result is returned without a cast, so callers must test its type before using
            ' it.
            Return results(0)
        End Function
        
        ''' <summary>
        ''' Five parameters with acno first as a Double. The completion event carries whatever the
        ''' response deserialized to.
        ''' </summary>
        Public Overloads Sub PrintAgentwiseSOAAsync(ByVal acno As Double, ByVal fund As String, ByVal scheme As String, ByVal agent As String, ByVal agentname As String)
            ' Forwards the five values with Nothing for userState.
            Me.PrintAgentwiseSOAAsync(acno, fund, scheme, agent, agentname, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState, the sixth parameter, is returned with the result.
        ''' </summary>
        Public Overloads Sub PrintAgentwiseSOAAsync(ByVal acno As Double, ByVal fund As String, ByVal scheme As String, ByVal agent As String, ByVal agentname As String, ByVal userState As Object)
            If (Me.PrintAgentwiseSOAOperationCompleted Is Nothing) Then
                Me.PrintAgentwiseSOAOperationCompleted = AddressOf Me.OnPrintAgentwiseSOAOperationCompleted
            End If
            ' acno is index 0 here, unlike the print calls where Fund comes first.
            Me.InvokeAsync("PrintAgentwiseSOA", New Object() {acno, fund, scheme, agent, agentname}, Me.PrintAgentwiseSOAOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for the agent-wise operation.
        ''' </summary>
        Private Sub OnPrintAgentwiseSOAOperationCompleted(ByVal arg As Object)
            If (Not (Me.PrintAgentwiseSOACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The untyped Results array is handed on, so the result's runtime type is what the
                ' response produced.
                RaiseEvent PrintAgentwiseSOACompleted(Me, New PrintAgentwiseSOACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' RefNo is a Long here, sent as xs:long, and stays exact over its whole range, unlike the
        ''' Double RefNo of the print calls.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Print_CapitalGainStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Print_CapitalGainStatement(ByVal Fund As String, ByVal RefNo As Long, ByVal LogoFlag As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' LogoFlag comes before pwd. Other calls name the same kind of flag FlagLogo.
            Dim results() As Object = Me.Invoke("Print_CapitalGainStatement", New Object() {Fund, RefNo, LogoFlag, pwd})
            ' Returns the decoded bytes. RefNo went as xs:long, so references up to
            ' 9,223,372,036,854,775,807 arrive exactly.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Four parameters. RefNo is a Long, so a Double reference from the print calls must be
        ''' converted first.
        ''' </summary>
        Public Overloads Sub Print_CapitalGainStatementAsync(ByVal Fund As String, ByVal RefNo As Long, ByVal LogoFlag As Boolean, ByVal pwd As String)
            ' Forwards the four values with Nothing for userState.
            Me.Print_CapitalGainStatementAsync(Fund, RefNo, LogoFlag, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState, the fifth parameter, comes back in the completion args.
        ''' </summary>
        Public Overloads Sub Print_CapitalGainStatementAsync(ByVal Fund As String, ByVal RefNo As Long, ByVal LogoFlag As Boolean, ByVal pwd As String, ByVal userState As Object)
            If (Me.Print_CapitalGainStatementOperationCompleted Is Nothing) Then
                Me.Print_CapitalGainStatementOperationCompleted = AddressOf Me.OnPrint_CapitalGainStatementOperationCompleted
            End If
            ' LogoFlag is index 2 and pwd index 3 of this array.
            Me.InvokeAsync("Print_CapitalGainStatement", New Object() {Fund, RefNo, LogoFlag, pwd}, Me.Print_CapitalGainStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for the capital gain operation.
        ''' </summary>
        Private Sub OnPrint_CapitalGainStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.Print_CapitalGainStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args object is raised with this client as sender.
                RaiseEvent Print_CapitalGainStatementCompleted(Me, New Print_CapitalGainStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Acno is a Long. FromDate and TrDate are sent as text in that order, followed by pwd.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Print_STTLetter", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Print_STTLetter(ByVal Fund As String, ByVal Acno As Long, ByVal FromDate As String, ByVal TrDate As String, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Five arguments, with pwd last.
            Dim results() As Object = Me.Invoke("Print_STTLetter", New Object() {Fund, Acno, FromDate, TrDate, pwd})
            ' Returns the decoded bytes. Acno went as xs:long.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Five parameters. Acno is a Long, unlike the Double account numbers of the print calls.
        ''' </summary>
        Public Overloads Sub Print_STTLetterAsync(ByVal Fund As String, ByVal Acno As Long, ByVal FromDate As String, ByVal TrDate As String, ByVal pwd As String)
            ' Forwards the five values with Nothing for userState.
            Me.Print_STTLetterAsync(Fund, Acno, FromDate, TrDate, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the sixth parameter.
        ''' </summary>
        Public Overloads Sub Print_STTLetterAsync(ByVal Fund As String, ByVal Acno As Long, ByVal FromDate As String, ByVal TrDate As String, ByVal pwd As String, ByVal userState As Object)
            If (Me.Print_STTLetterOperationCompleted Is Nothing) Then
                Me.Print_STTLetterOperationCompleted = AddressOf Me.OnPrint_STTLetterOperationCompleted
            End If
            ' FromDate is index 2 and TrDate index 3. Both are text, so their order is not checked
            ' on this side.
            Me.InvokeAsync("Print_STTLetter", New Object() {Fund, Acno, FromDate, TrDate, pwd}, Me.Print_STTLetterOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for the letter operation declared above.
        ''' </summary>
        Private Sub OnPrint_STTLetterOperationCompleted(ByVal arg As Object)
            If (Not (Me.Print_STTLetterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised only after the subscriber check, with the base class's status copied into
                ' the args.
                RaiseEvent Print_STTLetterCompleted(Me, New Print_STTLetterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Ihno is an Integer here, but a Long in Print_AllotmentAndRedemption, although the
        ''' argument order is the same.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/RMF_AllotmentAndRedemption", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RMF_AllotmentAndRedemption(ByVal fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As Double, ByVal Ihno As Integer, ByVal TrDate As String, ByVal flag As String, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The account number is a Double, and flag and pwd are the last two strings.
            Dim results() As Object = Me.Invoke("RMF_AllotmentAndRedemption", New Object() {fund, Scheme, Plan, Acno, Ihno, TrDate, flag, pwd})
            ' Returns the decoded bytes. Ihno went as xs:int, so it cannot exceed 2,147,483,647.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Eight parameters. Ihno is an Integer here, so an Ihno value that fits the Long of the
        ''' Print_ variant may not fit this one.
        ''' </summary>
        Public Overloads Sub RMF_AllotmentAndRedemptionAsync(ByVal fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As Double, ByVal Ihno As Integer, ByVal TrDate As String, ByVal flag As String, ByVal pwd As String)
            ' Forwards the eight values with Nothing for userState.
            Me.RMF_AllotmentAndRedemptionAsync(fund, Scheme, Plan, Acno, Ihno, TrDate, flag, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState, the ninth parameter, is returned with the result.
        ''' </summary>
        Public Overloads Sub RMF_AllotmentAndRedemptionAsync(ByVal fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As Double, ByVal Ihno As Integer, ByVal TrDate As String, ByVal flag As String, ByVal pwd As String, ByVal userState As Object)
            If (Me.RMF_AllotmentAndRedemptionOperationCompleted Is Nothing) Then
                Me.RMF_AllotmentAndRedemptionOperationCompleted = AddressOf Me.OnRMF_AllotmentAndRedemptionOperationCompleted
            End If
            ' Acno is index 3 and Ihno index 4. flag and pwd close the array at indices 6 and 7.
            Me.InvokeAsync("RMF_AllotmentAndRedemption", New Object() {fund, Scheme, Plan, Acno, Ihno, TrDate, flag, pwd}, Me.RMF_AllotmentAndRedemptionOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for the RMF operation only.
        ''' </summary>
        Private Sub OnRMF_AllotmentAndRedemptionOperationCompleted(ByVal arg As Object)
            If (Not (Me.RMF_AllotmentAndRedemptionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args object is raised with this client as sender.
                RaiseEvent RMF_AllotmentAndRedemptionCompleted(Me, New RMF_AllotmentAndRedemptionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same argument list as RMF_AllotmentAndRedemption except that Ihno is a Long.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Print_AllotmentAndRedemption", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Print_AllotmentAndRedemption(ByVal fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As Double, ByVal Ihno As Long, ByVal TrDate As String, ByVal flag As String, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Eight arguments, in the same order as the RMF variant.
            Dim results() As Object = Me.Invoke("Print_AllotmentAndRedemption", New Object() {fund, Scheme, Plan, Acno, Ihno, TrDate, flag, pwd})
            ' Returns the decoded bytes. Ihno went as xs:long here.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Eight parameters. Ihno is a Long, which allows values up to 9,223,372,036,854,775,807.
        ''' </summary>
        Public Overloads Sub Print_AllotmentAndRedemptionAsync(ByVal fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As Double, ByVal Ihno As Long, ByVal TrDate As String, ByVal flag As String, ByVal pwd As String)
            ' Forwards the eight values with Nothing for userState.
            Me.Print_AllotmentAndRedemptionAsync(fund, Scheme, Plan, Acno, Ihno, TrDate, flag, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the ninth parameter.
        ''' </summary>
        Public Overloads Sub Print_AllotmentAndRedemptionAsync(ByVal fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As Double, ByVal Ihno As Long, ByVal TrDate As String, ByVal flag As String, ByVal pwd As String, ByVal userState As Object)
            If (Me.Print_AllotmentAndRedemptionOperationCompleted Is Nothing) Then
                Me.Print_AllotmentAndRedemptionOperationCompleted = AddressOf Me.OnPrint_AllotmentAndRedemptionOperationCompleted
            End If
            ' The name string sends this array to the Print_ action. Its element order is the same
            ' as the RMF call's.
            Me.InvokeAsync("Print_AllotmentAndRedemption", New Object() {fund, Scheme, Plan, Acno, Ihno, TrDate, flag, pwd}, Me.Print_AllotmentAndRedemptionOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for the Print_ variant only.
        ''' </summary>
        Private Sub OnPrint_AllotmentAndRedemptionOperationCompleted(ByVal arg As Object)
            If (Not (Me.Print_AllotmentAndRedemptionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Subscribers receive Error and Cancelled from the base class inside these args.
                RaiseEvent Print_AllotmentAndRedemptionCompleted(Me, New Print_AllotmentAndRedemptionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action is split across two literals and ends in lower-case statement.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/print_axiseditablesoastatemen"& _ 
            "t", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function print_axiseditablesoastatement(ByVal Fund As String, ByVal acno As String, ByVal Stmtfrom As Integer, ByVal userpassword As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' acno is a String here, and the password argument is named userpassword.
            Dim results() As Object = Me.Invoke("print_axiseditablesoastatement", New Object() {Fund, acno, Stmtfrom, userpassword})
            ' Returns the decoded bytes. acno went as text, so no numeric limit applies to it
            ' here.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Four parameters. acno is a String here, so a Double account number from the print calls
        ''' must be formatted first.
        ''' </summary>
        Public Overloads Sub print_axiseditablesoastatementAsync(ByVal Fund As String, ByVal acno As String, ByVal Stmtfrom As Integer, ByVal userpassword As String)
            ' Forwards the four values with Nothing for userState.
            Me.print_axiseditablesoastatementAsync(Fund, acno, Stmtfrom, userpassword, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the fifth parameter.
        ''' </summary>
        Public Overloads Sub print_axiseditablesoastatementAsync(ByVal Fund As String, ByVal acno As String, ByVal Stmtfrom As Integer, ByVal userpassword As String, ByVal userState As Object)
            If (Me.print_axiseditablesoastatementOperationCompleted Is Nothing) Then
                Me.print_axiseditablesoastatementOperationCompleted = AddressOf Me.Onprint_axiseditablesoastatementOperationCompleted
            End If
            ' The name string is all lower case and must match the method above so that the base
            ' class finds its attribute.
            Me.InvokeAsync("print_axiseditablesoastatement", New Object() {Fund, acno, Stmtfrom, userpassword}, Me.print_axiseditablesoastatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for the editable statement operation.
        ''' </summary>
        Private Sub Onprint_axiseditablesoastatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.print_axiseditablesoastatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args object is raised with this client as sender.
                RaiseEvent print_axiseditablesoastatementCompleted(Me, New print_axiseditablesoastatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action is split across two literals and ends in _New.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PANBAsed_PrintAccountStatement"& _ 
            "_New", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PANBAsed_PrintAccountStatement_New(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Takes the same nine arguments, in the same order, as PANBAsed_PrintAccountStatement.
            Dim results() As Object = Me.Invoke("PANBAsed_PrintAccountStatement_New", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FlagLogo, pwd})
            ' Returns the decoded bytes. The request differs from PANBAsed_PrintAccountStatement
            ' only in its action.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Nine parameters, the same as PANBAsed_PrintAccountStatementAsync.
        ''' </summary>
        Public Overloads Sub PANBAsed_PrintAccountStatement_NewAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String)
            ' Forwards the nine values with Nothing for userState.
            Me.PANBAsed_PrintAccountStatement_NewAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FlagLogo, pwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the tenth parameter.
        ''' </summary>
        Public Overloads Sub PANBAsed_PrintAccountStatement_NewAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String, ByVal userState As Object)
            If (Me.PANBAsed_PrintAccountStatement_NewOperationCompleted Is Nothing) Then
                Me.PANBAsed_PrintAccountStatement_NewOperationCompleted = AddressOf Me.OnPANBAsed_PrintAccountStatement_NewOperationCompleted
            End If
            ' The _New suffix in the name string is what routes this request to the newer action.
            Me.InvokeAsync("PANBAsed_PrintAccountStatement_New", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FlagLogo, pwd}, Me.PANBAsed_PrintAccountStatement_NewOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for the _New variant only.
        ''' </summary>
        Private Sub OnPANBAsed_PrintAccountStatement_NewOperationCompleted(ByVal arg As Object)
            If (Not (Me.PANBAsed_PrintAccountStatement_NewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised after the subscriber check, with the Results array passed on.
                RaiseEvent PANBAsed_PrintAccountStatement_NewCompleted(Me, New PANBAsed_PrintAccountStatement_NewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns a Short rather than document bytes.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Testrcintimation", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Testrcintimation(ByVal fund As String) As Short
            ' One String argument. The Short answer comes back as results(0), within the range
            ' −32,768 to 32,767.
            Dim results() As Object = Me.Invoke("Testrcintimation", New Object() {fund})
            ' A Nothing result casts to 0.
            Return CType(results(0),Short)
        End Function
        
        ''' <summary>
        ''' Takes only fund, and forwards it with Nothing for userState.
        ''' </summary>
        Public Overloads Sub TestrcintimationAsync(ByVal fund As String)
            ' Nothing fills the userState slot.
            Me.TestrcintimationAsync(fund, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState, the second parameter, is returned in the completion args.
        ''' </summary>
        Public Overloads Sub TestrcintimationAsync(ByVal fund As String, ByVal userState As Object)
            If (Me.TestrcintimationOperationCompleted Is Nothing) Then
                Me.TestrcintimationOperationCompleted = AddressOf Me.OnTestrcintimationOperationCompleted
            End If
            ' A one-element array holding fund.
            Me.InvokeAsync("Testrcintimation", New Object() {fund}, Me.TestrcintimationOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for Testrcintimation.
        ''' </summary>
        Private Sub OnTestrcintimationOperationCompleted(ByVal arg As Object)
            If (Not (Me.TestrcintimationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Short result stays inside Results until a subscriber reads it.
                RaiseEvent TestrcintimationCompleted(Me, New TestrcintimationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes one Integer and returns a String, not bytes.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/generatepdf", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function generatepdf(ByVal vari As Integer) As String
            ' vari is sent as xs:int. The answer is a String, not document bytes.
            Dim results() As Object = Me.Invoke("generatepdf", New Object() {vari})
            ' A Nothing result stays Nothing after the cast.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Takes one Integer and forwards it with Nothing for userState.
        ''' </summary>
        Public Overloads Sub generatepdfAsync(ByVal vari As Integer)
            ' Nothing fills the userState slot.
            Me.generatepdfAsync(vari, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState, the second parameter, comes back with the String result.
        ''' </summary>
        Public Overloads Sub generatepdfAsync(ByVal vari As Integer, ByVal userState As Object)
            If (Me.generatepdfOperationCompleted Is Nothing) Then
                Me.generatepdfOperationCompleted = AddressOf Me.OngeneratepdfOperationCompleted
            End If
            ' A one-element array holding vari.
            Me.InvokeAsync("generatepdf", New Object() {vari}, Me.generatepdfOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for generatepdf.
        ''' </summary>
        Private Sub OngeneratepdfOperationCompleted(ByVal arg As Object)
            If (Not (Me.generatepdfCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args object is raised with this client as sender.
                RaiseEvent generatepdfCompleted(Me, New generatepdfCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Ihno and acno are both Double. The barcode and password strings are sent unchanged.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/print_NctLetter", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function print_NctLetter(ByVal Fund As String, ByVal Ihno As Double, ByVal acno As Double, ByVal barcode As String, ByVal password As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Five arguments, with Ihno before acno.
            Dim results() As Object = Me.Invoke("print_NctLetter", New Object() {Fund, Ihno, acno, barcode, password})
            ' Returns the decoded bytes. Ihno and acno went as xs:double.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Five parameters. Ihno and acno are both Doubles and sit side by side, so swapping them
        ''' compiles.
        ''' </summary>
        Public Overloads Sub print_NctLetterAsync(ByVal Fund As String, ByVal Ihno As Double, ByVal acno As Double, ByVal barcode As String, ByVal password As String)
            ' Forwards the five values with Nothing for userState.
            Me.print_NctLetterAsync(Fund, Ihno, acno, barcode, password, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the sixth parameter.
        ''' </summary>
        Public Overloads Sub print_NctLetterAsync(ByVal Fund As String, ByVal Ihno As Double, ByVal acno As Double, ByVal barcode As String, ByVal password As String, ByVal userState As Object)
            If (Me.print_NctLetterOperationCompleted Is Nothing) Then
                Me.print_NctLetterOperationCompleted = AddressOf Me.Onprint_NctLetterOperationCompleted
            End If
            ' Ihno is index 1 and acno index 2. barcode and password are the last two elements.
            Me.InvokeAsync("print_NctLetter", New Object() {Fund, Ihno, acno, barcode, password}, Me.print_NctLetterOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for print_NctLetter.
        ''' </summary>
        Private Sub Onprint_NctLetterOperationCompleted(ByVal arg As Object)
            If (Not (Me.print_NctLetterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised with this client as sender once a subscriber is present.
                RaiseEvent print_NctLetterCompleted(Me, New print_NctLetterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action is split across two literals that are joined at compile time into
        ''' .../INLAND_BulkDividendPrintAccountStatement.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/INLAND_BulkDividendPrintAcco"& _ 
            "untStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function INLAND_BulkDividendPrintAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal type As String, ByVal FlagLogo As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The type string comes before FlagLogo. In INLAND_PrintAccountStatement, FlagLogo
            ' ends the list.
            Dim results() As Object = Me.Invoke("INLAND_BulkDividendPrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, type, FlagLogo})
            ' Returns the decoded bytes from the single result element.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Eleven parameters. type, a String, is tenth and FlagLogo, a Boolean, is eleventh.
        ''' </summary>
        Public Overloads Sub INLAND_BulkDividendPrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal type As String, ByVal FlagLogo As Boolean)
            ' Forwards the eleven values with Nothing for userState.
            Me.INLAND_BulkDividendPrintAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, type, FlagLogo, Nothing)
        End Sub
        
        ''' <summary>
        ''' The argument order must match the blocking call, with type as the tenth argument and
        ''' FlagLogo as the eleventh.
        ''' </summary>
        Public Overloads Sub INLAND_BulkDividendPrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal type As String, ByVal FlagLogo As Boolean, ByVal userState As Object)
            ' This field is separate from the one used by INLAND_PrintAccountStatementAsync.
            If (Me.INLAND_BulkDividendPrintAccountStatementOperationCompleted Is Nothing) Then
                Me.INLAND_BulkDividendPrintAccountStatementOperationCompleted = AddressOf Me.OnINLAND_BulkDividendPrintAccountStatementOperationCompleted
            End If
            ' type is index 9 and FlagLogo index 10. In the INLAND print call, FlagLogo is index
            ' 9.
            Me.InvokeAsync("INLAND_BulkDividendPrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, type, FlagLogo}, Me.INLAND_BulkDividendPrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for the bulk dividend operation.
        ''' </summary>
        Private Sub OnINLAND_BulkDividendPrintAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.INLAND_BulkDividendPrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args object carries the caller's userState back for matching.
                RaiseEvent INLAND_BulkDividendPrintAccountStatementCompleted(Me, New INLAND_BulkDividendPrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending call that was started with this exact userState object. Calls
        ''' started through the overloads that pass Nothing cannot be singled out here. The base
        ''' class then completes the cancelled call with Cancelled set.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' The wrapper only calls the base method, so calling CancelAsync through a base-typed
            ' reference has the same effect.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Parses the text on every call, and the result is not cached. The same address is parsed
        ''' again each time the Url setter reaches this check.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A URL that is Nothing returns False before any parsing, so an unset endpoint never
            ' switches on default credentials.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL makes this constructor throw UriFormatException. The
            ' exception leaves through the class constructor or the Url setter, whichever called
            ' this function.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            ' Any other host ends here, including a machine name for this computer, because no
            ' name lookup is done.
            Return false
        End Function
    End Class
    
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub IXNEZO_PrintInlandAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As IXNEZO_PrintInlandAccountStatementCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class IXNEZO_PrintInlandAccountStatementCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the array handed in by the client's completion handler. The field keeps that same
        ''' array object, not a copy of it.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly, such as the client's completion handler, can
        ''' create these args.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class stores the error, the cancel flag and the user state that
            ' RaiseExceptionIfNecessary and UserState read later.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' Throws TargetInvocationException wrapping Error when the call failed, or
                ' InvalidOperationException when it was cancelled. Reading Result without first
                ' checking Error and Cancelled can therefore throw.
                Me.RaiseExceptionIfNecessary
                ' Index 0 is the return value of the IXNEZO inline print call, already decoded
                ' from base64.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub RENTENOR_PrintAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As RENTENOR_PrintAccountStatementCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RENTENOR_PrintAccountStatementCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Keeps the Results array from the RENTENOR completion. The Detail and pwd values that
        ''' were sent are not stored here.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so these args are created only by the client in this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Error, Cancelled and UserState are held by the base class for the checks in Result.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' A failed or cancelled call throws here before results(0) is read.
                Me.RaiseExceptionIfNecessary
                ' Returns the decoded bytes of the RENTENOR document. A response without a result
                ' element gives Nothing.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub PrintDramenoPortfolioStatementCompletedEventHandler(ByVal sender As Object, ByVal e As PrintDramenoPortfolioStatementCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PrintDramenoPortfolioStatementCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the Results array of a finished PrintDramenoPortfolioStatement call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Only code in this assembly can build these args.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps the status values that the Result getter checks.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' Throws for a failed or cancelled call, so subscribers should test Error and
                ' Cancelled first.
                Me.RaiseExceptionIfNecessary
                ' Returns the same array object the serializer produced, not a copy.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub DRAMENO_WarrentletterCompletedEventHandler(ByVal sender As Object, ByVal e As DRAMENO_WarrentletterCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DRAMENO_WarrentletterCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the Results array of a finished warrant letter call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor, called only by the warrant letter completion handler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps the error, cancel flag and userState passed in.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' A failed call rethrows here, with its exception as the inner exception.
                Me.RaiseExceptionIfNecessary
                ' Element 0 holds the letter bytes. The refno that was sent is not part of these
                ' args.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub Print_DramenoDividendsummarySOACompletedEventHandler(ByVal sender As Object, ByVal e As Print_DramenoDividendsummarySOACompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Print_DramenoDividendsummarySOACompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the Results array of a finished dividend summary call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so code outside this assembly cannot create these args.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Status values go to the base class, which exposes them as Error, Cancelled and
            ' UserState.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' Cancelled calls throw here as well as failed ones, so a cancelled request never
                ' yields bytes.
                Me.RaiseExceptionIfNecessary
                ' Returns element 0, the decoded dividend summary document.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub DRAMENO_PrintRCletterCompletedEventHandler(ByVal sender As Object, ByVal e As DRAMENO_PrintRCletterCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DRAMENO_PrintRCletterCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the Results array of a finished RC letter call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor, called only by the RC letter completion handler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class holds the error, cancel flag and userState that the checks below use.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' The check runs every time Result is read, not once, so each read of a failed
                ' call throws again.
                Me.RaiseExceptionIfNecessary
                ' Returns element 0, the decoded RC letter bytes.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
End Namespace
