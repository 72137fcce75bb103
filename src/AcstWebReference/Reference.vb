Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace AcstWebReference
    
    ''' <summary>
    ''' Client for the account statement service. Each operation appears three times: as a blocking
    ''' function that returns the decoded response, and as two Async subs that report through a
    ''' matching Completed event. The wire format depends on details written here: method names,
    ''' parameter names, parameter case, parameter order and the namespaces in the attributes.
    ''' Changing any of them changes the SOAP message the service receives. DebuggerStepThrough
    ''' makes the debugger step over these members, and DesignerCategory("code") makes the file open
    ''' in the code editor rather than a designer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AccountStatementServiceSoap", [Namespace]:="http://tempuri.org/AcstWebService/AccountStatementService")>  _
    Public Class AccountStatementService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' One SendOrPostCallback per operation. Each is created the first time its Async method
        ''' runs and is then reused for every later call of that operation. Calls in flight are told
        ''' apart only by the userState given to InvokeAsync.
        ''' </summary>
        Private PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Stays Nothing until the first e-mail request is started through
        ''' EMailAccountStatementAsync. After that it always points at
        ''' OnEMailAccountStatementOperationCompleted, whichever overload started the call.
        ''' </summary>
        Private EMailAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' It is created on the first fax request made through FaxAccountStatementAsync. It is
        ''' never cleared afterwards, so every later fax call of this client shares the one
        ''' delegate.
        ''' </summary>
        Private FaxAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is the completion delegate for the operation that takes RefNo as a String. It is
        ''' filled in the same lazy way as the other slots.
        ''' </summary>
        Private AXA_PrintInlandAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This slot is used only by the password variant of the base print operation. The blocking
        ''' call for that operation never reads it.
        ''' </summary>
        Private PrintAccountStatementwithPasswordOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' It is filled on the first asynchronous call of an operation whose argument list matches
        ''' the password variant exactly. A delegate stored here routes only to that operation's own
        ''' handler.
        ''' </summary>
        Private UTIML_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' It is created on the first asynchronous call of the first of the two operations that
        ''' share the ten-argument list.
        ''' </summary>
        Private INLAND_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This slot is separate from the one above, so completions of the two same-shaped
        ''' operations never reach each other's event.
        ''' </summary>
        Private INLAND_PrintAccountStatement_invescoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' It holds the delegate for the twelve-argument operation that carries Detail. It stays
        ''' Nothing if that operation is only ever called in blocking form.
        ''' </summary>
        Private AXISMF_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is the completion slot for the operation whose String uploadFlag follows StmtType.
        ''' </summary>
        Private JMMF_PANbasedPrintPortfolioStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' It is filled on the first asynchronous call of another operation with the base
        ''' ten-argument list.
        ''' </summary>
        Private ARABIC_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is the callback slot for an eleven-argument operation ending in pwd.
        ''' </summary>
        Private RelianceNewSOa_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is the completion slot for the operation whose uploadFlag comes after FlagLogo.
        ''' </summary>
        Private JMMF_PANPortfolioAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This slot serves the letter operation that takes six Strings and no account number.
        ''' </summary>
        Private UTIUNPAID_PrintLetterOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is the callback for the operation that takes the base argument list and returns
        ''' bytes in a format this client does not check.
        ''' </summary>
        Private PrintAccountStatementINExcelOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' It is filled on the first asynchronous call of the flexible statement operation without
        ''' a password.
        ''' </summary>
        Private FlexibleAssetStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This slot serves the flexible statement operation whose last element is named password.
        ''' </summary>
        Private FlexibleAssetStatementwithpasswordOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This slot serves the operation that sends a whole DataSet.
        ''' </summary>
        Private RcinformationPrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is the completion slot for another operation with the base ten-argument list.
        ''' </summary>
        Private PrintUtiPortfolioStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This slot serves the four-String operation with frmdate and todate.
        ''' </summary>
        Private RcinformationPrintAccountStatement_testOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is the callback slot for one more eleven-argument operation ending in pwd.
        ''' </summary>
        Private Dormant_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This slot serves the eight-argument operation keyed by the Integer soaname.
        ''' </summary>
        Private SpecialSOAs_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This slot serves the nine-argument operation without sAcno. Its _New twin has a separate
        ''' slot further down.
        ''' </summary>
        Private PANBAsed_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is the completion slot for the two-argument operation whose refno is an Integer.
        ''' </summary>
        Private UTI_WarrentletterOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This slot serves the eleven-argument operation whose account numbers are Strings.
        ''' </summary>
        Private Print_UtiDividendsummarySOAOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This slot serves the operation that sends the password under the element name upwd.
        ''' </summary>
        Private UTI_PrintRCletterOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This slot serves the only operation whose result is declared Object.
        ''' </summary>
        Private PrintAgentwiseSOAOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This slot serves the operation that takes RefNo as a Long.
        ''' </summary>
        Private Print_CapitalGainStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This slot serves the five-argument operation that takes Acno as a Long.
        ''' </summary>
        Private Print_STTLetterOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is the completion slot for the allotment operation with an Integer Ihno.
        ''' </summary>
        Private RMF_AllotmentAndRedemptionOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is the completion slot for the allotment operation with a Long Ihno.
        ''' </summary>
        Private Print_AllotmentAndRedemptionOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This slot serves the four-argument operation ending in userpassword.
        ''' </summary>
        Private print_axiseditablesoastatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This slot serves the five-argument operation that sends Ihno as a String.
        ''' </summary>
        Private print_editablesoastatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This slot serves the six-argument operation that carries scheme and Plan.
        ''' </summary>
        Private print_editablepdfstatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is kept apart from the PANBAsed_PrintAccountStatement slot, so the two same-shaped
        ''' operations raise different events.
        ''' </summary>
        Private PANBAsed_PrintAccountStatement_NewOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This slot serves the only operation that returns a Short.
        ''' </summary>
        Private TestrcintimationOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This slot serves the only operation that returns a String.
        ''' </summary>
        Private generatepdfOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This slot serves the operation that sends both Ihno and acno as Doubles.
        ''' </summary>
        Private print_NctLetterOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This slot serves the operation that inserts type between StrBranchConfirm and FlagLogo.
        ''' </summary>
        Private INLAND_BulkDividendPrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True means a caller chose UseDefaultCredentials, or the starting address was not local.
        ''' False means the value was chosen automatically for a local address. Only the False state
        ''' lets the Url setter switch default credentials off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            ' The base constructor runs first. The inherited Url, credential and timeout
            ' properties therefore already hold their defaults when the shadowed Url setter on the
            ' next statement compares the old address with the new one.
            MyBase.New
            ' This assignment goes through the shadowed Url setter while
            ' useDefaultCredentialsSetExplicitly still has its initial False value. The setter's
            ' reset branch can run only if the base address was already local before this line.
            ' Timeout is not set anywhere here, so every blocking call is limited by the inherited
            ' 100,000 ms default. A large statement that takes longer than that fails with a
            ' WebException.
            Me.Url = My.MySettings.Default.ValneTia_AcstWebReference_AccountStatementService
            ' Me.Url reads back, through the shadowed getter, the configured address just stored.
            ' If the old base address was not local, the setter's AndAlso chain stopped before it
            ' parsed the new value. So a configured value that is not an absolute URI throws
            ' UriFormatException here, from IsLocalFileSystemWebService, and the client is never
            ' built.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment goes through the shadowed UseDefaultCredentials setter, which
                ' also sets useDefaultCredentialsSetExplicitly to True. The next line must come
                ' after it to put the flag back to False. If the two lines were swapped, or the
                ' next one removed, the setting would count as a caller's choice, and a later move
                ' to a remote Url would keep sending the current user's default credentials.
                Me.UseDefaultCredentials = true
                ' False marks the credential choice as automatic. This is the only state in which
                ' the Url setter will undo it when the address changes.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local address the flag is set True even though no caller assigned
                ' anything. UseDefaultCredentials keeps its inherited value, and no later Url
                ' change will touch it, even a change to a local address.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' This property uses Shadows, not Overrides. Code that holds this object through a
        ''' SoapHttpClientProtocol or WebClientProtocol reference sets the base Url directly and
        ''' skips the credential reset in this setter.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' The getter reads MyBase rather than Me, because Me.Url here would call this
                ' getter again without end. The value returned is whatever was stored last,
                ' through this property or through a base-typed reference.
                Return MyBase.Url
            End Get
            Set
                ' MyBase.Url is read before the new value is stored, so the test compares the old
                ' address with the new one. Default credentials are switched off only when all
                ' three conditions hold: the old address is local, the new one is not, and no
                ' caller has assigned UseDefaultCredentials since construction. Example: a client
                ' built against localhost on port 8080 starts with default credentials on. Setting
                ' Url to a remote host then turns them off. If a caller had set
                ' UseDefaultCredentials to True before that, it stays True.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' MyBase is used rather than Me so that useDefaultCredentialsSetExplicitly
                    ' stays False. Going through the shadowed property would mark the setting as
                    ' explicit and block every later automatic reset.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The base address is replaced only after the comparison above, because the
                ' comparison needs the old value.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' This property is shadowed for the same reason as Url and has the same limit: an
        ''' assignment made through a base-class reference does not mark the setting as explicit.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' As with Url, reading MyBase keeps the getter from calling itself. The value
                ' reflects assignments made through this property and through the base property
                ' alike.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' The value is stored through MyBase because Me.UseDefaultCredentials would
                ' re-enter this same setter and overflow the stack. Only the flag on the next line
                ' is kept in this class.
                MyBase.UseDefaultCredentials = value
                ' After construction, no shown code clears this flag. So after the first
                ' assignment through this property, no later Url change alters credentials again.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each event fires only for calls started through the matching Async method. Blocking
        ''' calls never raise it, and handlers on one operation's event do not see completions of
        ''' any other operation.
        ''' </summary>
        Public Event PrintAccountStatementCompleted As PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' A failed e-mail call still raises this event. The service's Boolean answer is therefore
        ''' meaningful only after a handler has checked Error and Cancelled.
        ''' </summary>
        Public Event EMailAccountStatementCompleted As EMailAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' A fax completion raises this event whether or not the request succeeded. The outcome
        ''' must be read from the args, not assumed from the event firing.
        ''' </summary>
        Public Event FaxAccountStatementCompleted As FaxAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' This event is raised only by the handler for the operation keyed by a String RefNo.
        ''' Completions of the Double-keyed statement operations never arrive here.
        ''' </summary>
        Public Event AXA_PrintInlandAccountStatementCompleted As AXA_PrintInlandAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' This event is raised for the password variant only. Handlers on
        ''' PrintAccountStatementCompleted do not hear it, even though the arguments overlap.
        ''' </summary>
        Public Event PrintAccountStatementwithPasswordCompleted As PrintAccountStatementwithPasswordCompletedEventHandler
        
        ''' <summary>
        ''' This event has its own handler list, separate from the password variant's event,
        ''' although the two operations take identical arguments.
        ''' </summary>
        Public Event UTIML_PrintAccountStatementCompleted As UTIML_PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' This is one of two events for operations with the ten-argument list. Attaching a handler
        ''' to the wrong one leaves completions unseen.
        ''' </summary>
        Public Event INLAND_PrintAccountStatementCompleted As INLAND_PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' The args class for this event exposes Result as Byte() and throws from it when the call
        ''' failed or was cancelled.
        ''' </summary>
        Public Event INLAND_PrintAccountStatement_invescoCompleted As INLAND_PrintAccountStatement_invescoCompletedEventHandler
        
        ''' <summary>
        ''' This event is raised when the twelve-argument operation with Detail completes
        ''' asynchronously.
        ''' </summary>
        Public Event AXISMF_PrintAccountStatementCompleted As AXISMF_PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' Handlers receive args whose Result is a Byte() array. Reading Result after a failed call
        ''' throws instead of returning Nothing.
        ''' </summary>
        Public Event JMMF_PANbasedPrintPortfolioStatementCompleted As JMMF_PANbasedPrintPortfolioStatementCompletedEventHandler
        
        ''' <summary>
        ''' This event fires for the operation of this name only, never for the other operations
        ''' that share its argument list.
        ''' </summary>
        Public Event ARABIC_PrintAccountStatementCompleted As ARABIC_PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' This is the completion event of another operation ending in pwd. It is raised once per
        ''' finished asynchronous call.
        ''' </summary>
        Public Event RelianceNewSOa_PrintAccountStatementCompleted As RelianceNewSOa_PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' The args class for this event returns Byte() from Result, and from the same getter it
        ''' rethrows a stored error.
        ''' </summary>
        Public Event JMMF_PANPortfolioAccountStatementCompleted As JMMF_PANPortfolioAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' This event is raised when the six-String letter request finishes.
        ''' </summary>
        Public Event UTIUNPAID_PrintLetterCompleted As UTIUNPAID_PrintLetterCompletedEventHandler
        
        ''' <summary>
        ''' The bytes this event delivers are whatever the service produced. The handler must know
        ''' their format.
        ''' </summary>
        Public Event PrintAccountStatementINExcelCompleted As PrintAccountStatementINExcelCompletedEventHandler
        
        ''' <summary>
        ''' This is the completion event of the flexible statement without a password.
        ''' </summary>
        Public Event FlexibleAssetStatementCompleted As FlexibleAssetStatementCompletedEventHandler
        
        ''' <summary>
        ''' The args class for this event exposes Result as Byte() behind RaiseExceptionIfNecessary.
        ''' </summary>
        Public Event FlexibleAssetStatementwithpasswordCompleted As FlexibleAssetStatementwithpasswordCompletedEventHandler
        
        ''' <summary>
        ''' This event is raised when the DataSet request finishes. For a large DataSet that can be
        ''' well after the call started, since the whole request is built before sending.
        ''' </summary>
        Public Event RcinformationPrintAccountStatementCompleted As RcinformationPrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' This is the completion event of another base-list operation. Its handler list is kept
        ''' apart from the others.
        ''' </summary>
        Public Event PrintUtiPortfolioStatementCompleted As PrintUtiPortfolioStatementCompletedEventHandler
        
        ''' <summary>
        ''' This event is raised when the four-String request finishes.
        ''' </summary>
        Public Event RcinformationPrintAccountStatement_testCompleted As RcinformationPrintAccountStatement_testCompletedEventHandler
        
        ''' <summary>
        ''' This is the completion event of another operation ending in pwd.
        ''' </summary>
        Public Event Dormant_PrintAccountStatementCompleted As Dormant_PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' This event fires when the soaname-keyed request finishes.
        ''' </summary>
        Public Event SpecialSOAs_PrintAccountStatementCompleted As SpecialSOAs_PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' This is the completion event of the nine-argument operation without sAcno, kept apart
        ''' from its _New twin.
        ''' </summary>
        Public Event PANBAsed_PrintAccountStatementCompleted As PANBAsed_PrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' This event fires when the two-argument refno request finishes.
        ''' </summary>
        Public Event UTI_WarrentletterCompleted As UTI_WarrentletterCompletedEventHandler
        
        ''' <summary>
        ''' This event fires when the eleven-argument dividend summary request finishes.
        ''' </summary>
        Public Event Print_UtiDividendsummarySOACompleted As Print_UtiDividendsummarySOACompletedEventHandler
        
        ''' <summary>
        ''' This event fires when the upwd request finishes.
        ''' </summary>
        Public Event UTI_PrintRCletterCompleted As UTI_PrintRCletterCompletedEventHandler
        
        ''' <summary>
        ''' The result inside these args comes from a response declared Object. Handlers must test
        ''' its runtime type.
        ''' </summary>
        Public Event PrintAgentwiseSOACompleted As PrintAgentwiseSOACompletedEventHandler
        
        ''' <summary>
        ''' This event fires when the Long-keyed RefNo request finishes.
        ''' </summary>
        Public Event Print_CapitalGainStatementCompleted As Print_CapitalGainStatementCompletedEventHandler
        
        ''' <summary>
        ''' This event fires when the Long Acno request finishes.
        ''' </summary>
        Public Event Print_STTLetterCompleted As Print_STTLetterCompletedEventHandler
        
        ''' <summary>
        ''' This is the completion event of the allotment operation whose Ihno is an Integer.
        ''' </summary>
        Public Event RMF_AllotmentAndRedemptionCompleted As RMF_AllotmentAndRedemptionCompletedEventHandler
        
        ''' <summary>
        ''' This is the completion event of the allotment operation whose Ihno is a Long.
        ''' </summary>
        Public Event Print_AllotmentAndRedemptionCompleted As Print_AllotmentAndRedemptionCompletedEventHandler
        
        ''' <summary>
        ''' This event fires when the four-argument userpassword request finishes.
        ''' </summary>
        Public Event print_axiseditablesoastatementCompleted As print_axiseditablesoastatementCompletedEventHandler
        
        ''' <summary>
        ''' The args class for this event returns Byte() from Result once the error and cancel
        ''' checks have passed.
        ''' </summary>
        Public Event print_editablesoastatementCompleted As print_editablesoastatementCompletedEventHandler
        
        ''' <summary>
        ''' The args class for this event works like the one above: Result returns Byte() or
        ''' rethrows the stored failure.
        ''' </summary>
        Public Event print_editablepdfstatementCompleted As print_editablepdfstatementCompletedEventHandler
        
        ''' <summary>
        ''' This event fires for the _New operation only. Handlers on
        ''' PANBAsed_PrintAccountStatementCompleted do not see these completions.
        ''' </summary>
        Public Event PANBAsed_PrintAccountStatement_NewCompleted As PANBAsed_PrintAccountStatement_NewCompletedEventHandler
        
        ''' <summary>
        ''' This event fires when the Short-returning request finishes.
        ''' </summary>
        Public Event TestrcintimationCompleted As TestrcintimationCompletedEventHandler
        
        ''' <summary>
        ''' This event fires when the String-returning request finishes.
        ''' </summary>
        Public Event generatepdfCompleted As generatepdfCompletedEventHandler
        
        ''' <summary>
        ''' This event fires when the two-Double letter request finishes.
        ''' </summary>
        Public Event print_NctLetterCompleted As print_NctLetterCompletedEventHandler
        
        ''' <summary>
        ''' This event fires when the operation with type before FlagLogo finishes.
        ''' </summary>
        Public Event INLAND_BulkDividendPrintAccountStatementCompleted As INLAND_BulkDividendPrintAccountStatementCompletedEventHandler
        
        ''' <summary>
        ''' With Literal use and Wrapped parameters, the request element is named after the
        ''' operation, and each argument becomes a child element named exactly like the VB
        ''' parameter, in declaration order. Renaming a parameter, changing its letter case or
        ''' reordering parameters changes the message, and the service no longer finds the value
        ''' under the name it reads. sAcno and RefNo are Double, so whole numbers are exact only up
        ''' to 2^53 = 9,007,199,254,740,992. A 16-digit value such as 9,999,999,999,999,999 is sent
        ''' as 10,000,000,000,000,000. The return is declared base64Binary, so the bytes travel as
        ''' base64 text about a third larger: a 300,000 byte document becomes 400,000 characters.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PrintAccountStatement",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PrintAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Invoke finds this operation's SOAP metadata by the name string, so the string must
            ' equal the function name, and the array must list the arguments in the declared
            ' parameter order. A SOAP fault is thrown to the caller as a SoapException, and a
            ' transport failure as a WebException. Results(0) holds the return value.
            Dim results() As Object = Me.Invoke("PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo})
            ' A Nothing result passes through this cast unchanged. Callers then get Nothing, not
            ' an empty array, and must test for it before reading bytes.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' This overload passes Nothing as userState. Such calls cannot be cancelled one by one
        ''' through CancelAsync, and a Completed handler cannot tell overlapping calls apart by
        ''' their state.
        ''' </summary>
        Public Overloads Sub PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean)
            ' No separate setup is done here, so both overloads share one delegate and one event.
            Me.PrintAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState should be an object not used by any other pending call of this client, so that
        ''' CancelAsync and the Completed handler can identify this call.
        ''' </summary>
        Public Overloads Sub PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal userState As Object)
            ' The delegate is created on first use only. Every later call of this operation reuses
            ' the same instance.
            If (Me.PrintAccountStatementOperationCompleted Is Nothing) Then
                ' AddressOf binds to this instance. The delegate therefore keeps the client alive
                ' for as long as a call in flight holds it.
                Me.PrintAccountStatementOperationCompleted = AddressOf Me.OnPrintAccountStatementOperationCompleted
            End If
            ' InvokeAsync returns at once. The outcome, including any exception, arrives through
            ' the callback instead of being thrown here. The callback is posted to the
            ' SynchronizationContext that was current when this line ran, so a call started on a
            ' UI thread raises its Completed event on that thread. The operation metadata comes
            ' from the blocking function with the same name, so that function's parameter list
            ' must stay in step with this array.
            Me.InvokeAsync("PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo}, Me.PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' If no handler is attached to PrintAccountStatementCompleted when the call finishes, the
        ''' result and any error are dropped without trace.
        ''' </summary>
        Private Sub OnPrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' PrintAccountStatementCompletedEvent is the backing delegate that VB declares for the
            ' event, and Nothing means no handler is attached. The test runs when the call
            ' finishes, so a handler attached after the call started still receives it.
            If (Not (Me.PrintAccountStatementCompletedEvent) Is Nothing) Then
                ' arg is the InvokeCompletedEventArgs that InvokeAsync hands to its callback. The
                ' cast fails for anything else, and this method is reached only through the
                ' delegate set up in the Async overload.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed on exactly as received. A
                ' failed call still raises the event, so a handler must check Error before using
                ' the result.
                RaiseEvent PrintAccountStatementCompleted(Me, New PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike the print operations, StmtFrom and StmtType here are typed StatementFrom and
        ''' StatementType rather than Integer. The service returns a Boolean, not document bytes.
        ''' ToIds and CcIds are each sent as a single string, with no splitting or checking in this
        ''' client.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/EMailAccountStatement",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function EMailAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As StatementFrom, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As StatementType, ByVal ToIds As String, ByVal CcIds As String) As Boolean
            ' StmtFrom and StmtType are enums here, and the serializer writes an enum by member
            ' name. Renaming a member of StatementFrom or StatementType changes the text the
            ' service receives even when its number stays the same.
            Dim results() As Object = Me.Invoke("EMailAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, ToIds, CcIds})
            ' In VB, CType of Nothing to Boolean gives False, so a missing result reads the same
            ' as a reported failure.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' This overload forwards Nothing as userState. Two overlapping e-mail calls started this
        ''' way reach the handler with identical UserState values.
        ''' </summary>
        Public Overloads Sub EMailAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As StatementFrom, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As StatementType, ByVal ToIds As String, ByVal CcIds As String)
            Me.EMailAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, ToIds, CcIds, Nothing)
        End Sub
        
        Public Overloads Sub EMailAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As StatementFrom, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As StatementType, ByVal ToIds As String, ByVal CcIds As String, ByVal userState As Object)
            ' The test and the assignment are not under a lock. Two threads starting their first
            ' e-mail call at the same moment may each create a delegate, and both route to the
            ' same handler.
            If (Me.EMailAccountStatementOperationCompleted Is Nothing) Then
                Me.EMailAccountStatementOperationCompleted = AddressOf Me.OnEMailAccountStatementOperationCompleted
            End If
            ' This array must match the one in EMailAccountStatement element for element. Both
            ' carry ten values, with ToIds and CcIds last.
            Me.InvokeAsync("EMailAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, ToIds, CcIds}, Me.EMailAccountStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnEMailAccountStatementOperationCompleted(ByVal arg As Object)
            ' The backing delegate is checked when the call completes. If every handler was
            ' removed while the call was in flight, the outcome is discarded here.
            If (Not (Me.EMailAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' e.Error carries the fault or transport failure that the blocking form would have
                ' thrown on the caller's thread.
                RaiseEvent EMailAccountStatementCompleted(Me, New EMailAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Like EMailAccountStatement, this returns only a Boolean. FaxNo is sent as given, with no
        ''' format check on this side.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/FaxAccountStatement",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FaxAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As StatementFrom, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As StatementType, ByVal FaxNo As String) As Boolean
            ' Nine values go out. Compared with EMailAccountStatement, the two address strings are
            ' replaced by the single FaxNo, so argument arrays cannot be copied between the two
            ' operations.
            Dim results() As Object = Me.Invoke("FaxAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FaxNo})
            ' As in EMailAccountStatement, a Nothing result converts to False.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub FaxAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As StatementFrom, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As StatementType, ByVal FaxNo As String)
            ' Passing Nothing means CancelAsync cannot pick this fax call out from others started
            ' the same way.
            Me.FaxAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FaxNo, Nothing)
        End Sub
        
        Public Overloads Sub FaxAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As StatementFrom, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As StatementType, ByVal FaxNo As String, ByVal userState As Object)
            If (Me.FaxAccountStatementOperationCompleted Is Nothing) Then
                Me.FaxAccountStatementOperationCompleted = AddressOf Me.OnFaxAccountStatementOperationCompleted
            End If
            ' FaxNo must remain the last of nine elements to stay in step with the metadata taken
            ' from FaxAccountStatement.
            Me.InvokeAsync("FaxAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FaxNo}, Me.FaxAccountStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnFaxAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.FaxAccountStatementCompletedEvent) Is Nothing) Then
                ' The cast relies on InvokeAsync handing back its completion args. If this handler
                ' were called with any other object, it would throw InvalidCastException.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent FaxAccountStatementCompleted(Me, New FaxAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' RefNo is a String here, while most statement operations take it as a Double. There is no
        ''' sAcno argument, so Fund and RefNo alone select the input. A reference number kept as a
        ''' String keeps its leading zeros, for example 000123.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/AXA_PrintInlandAccountStatement",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AXA_PrintInlandAccountStatement(ByVal Fund As String, ByVal RefNo As String, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' RefNo goes out as an XML string exactly as given. So 000123 and 123 are two
            ' different requests here, while for a Double RefNo they would be the same number.
            Dim results() As Object = Me.Invoke("AXA_PrintInlandAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo})
            ' A Nothing result comes back unchanged. A caller that writes the bytes to a file must
            ' check for Nothing first.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub AXA_PrintInlandAccountStatementAsync(ByVal Fund As String, ByVal RefNo As String, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean)
            ' The shorter overload only adds Nothing as userState. It sets up nothing of its own.
            Me.AXA_PrintInlandAccountStatementAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Nothing)
        End Sub
        
        Public Overloads Sub AXA_PrintInlandAccountStatementAsync(ByVal Fund As String, ByVal RefNo As String, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal userState As Object)
            If (Me.AXA_PrintInlandAccountStatementOperationCompleted Is Nothing) Then
                Me.AXA_PrintInlandAccountStatementOperationCompleted = AddressOf Me.OnAXA_PrintInlandAccountStatementOperationCompleted
            End If
            ' Nine elements, with RefNo as the String in second place. The array has no sAcno
            ' slot, unlike the Double-keyed operations.
            Me.InvokeAsync("AXA_PrintInlandAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo}, Me.AXA_PrintInlandAccountStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnAXA_PrintInlandAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.AXA_PrintInlandAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The new args object is handed to every attached handler in turn, on the thread
                ' the completion was posted to.
                RaiseEvent AXA_PrintInlandAccountStatementCompleted(Me, New AXA_PrintInlandAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This takes the same arguments as PrintAccountStatement plus pwd. pwd is sent in the
        ''' request body as an ordinary string element, and whether it is encrypted on the wire
        ''' depends only on the scheme of Url.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PrintAccountStatementwithPassword",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PrintAccountStatementwithPassword(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Eleven elements: the base ten followed by pwd. The password string becomes one more
            ' child element of the request, in the clear inside the XML.
            Dim results() As Object = Me.Invoke("PrintAccountStatementwithPassword", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd})
            ' The result is base64-decoded before this cast. A 1,000-byte document arrives as
            ' 1,336 characters of text, computed as 4 × ceil(1000 / 3), and is returned here as
            ' 1,000 bytes.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub PrintAccountStatementwithPasswordAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String)
            ' userState is Nothing for this path, so the completion handler cannot tell which of
            ' several password-protected calls finished.
            Me.PrintAccountStatementwithPasswordAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd, Nothing)
        End Sub
        
        Public Overloads Sub PrintAccountStatementwithPasswordAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String, ByVal userState As Object)
            If (Me.PrintAccountStatementwithPasswordOperationCompleted Is Nothing) Then
                Me.PrintAccountStatementwithPasswordOperationCompleted = AddressOf Me.OnPrintAccountStatementwithPasswordOperationCompleted
            End If
            ' The array order matches the blocking function's parameter order. If pwd were moved
            ' earlier, its value would be read as a different element.
            Me.InvokeAsync("PrintAccountStatementwithPassword", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd}, Me.PrintAccountStatementwithPasswordOperationCompleted, userState)
        End Sub
        
        Private Sub OnPrintAccountStatementwithPasswordOperationCompleted(ByVal arg As Object)
            If (Not (Me.PrintAccountStatementwithPasswordCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState are passed through exactly as they arrived, so a
                ' handler sees the same exception object InvokeAsync recorded.
                RaiseEvent PrintAccountStatementwithPasswordCompleted(Me, New PrintAccountStatementwithPasswordCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This has the same parameter list as PrintAccountStatementwithPassword. Only the
        ''' operation name in the action and in the request element differs, so the compiler cannot
        ''' catch a call made to the wrong one of the two.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/UTIML_PrintAccountStatement",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UTIML_PrintAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The action and the request element both carry this operation's name. The same eleven
            ' values sent to the password variant reach a different service method.
            Dim results() As Object = Me.Invoke("UTIML_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd})
            ' Casting Nothing gives Nothing, and a value that is not a byte array throws
            ' InvalidCastException here, on the caller's thread.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub UTIML_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String)
            ' The shorter overload forwards Nothing, so this call cannot be cancelled on its own.
            Me.UTIML_PrintAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd, Nothing)
        End Sub
        
        Public Overloads Sub UTIML_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String, ByVal userState As Object)
            If (Me.UTIML_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.UTIML_PrintAccountStatementOperationCompleted = AddressOf Me.OnUTIML_PrintAccountStatementOperationCompleted
            End If
            ' The operation name string must equal the blocking function's name. A typo here would
            ' not be caught at compile time and would fail only when the call runs.
            Me.InvokeAsync("UTIML_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd}, Me.UTIML_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnUTIML_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.UTIML_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The completion arrives on the context captured when the call began. A handler
                ' that updates a form therefore runs on that form's thread.
                RaiseEvent UTIML_PrintAccountStatementCompleted(Me, New UTIML_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This has the same parameter list as PrintAccountStatement. Only the operation name sent
        ''' to the service differs.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/INLAND_PrintAccountStatement",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function INLAND_PrintAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The ten values go out in declared order. Reusing the array from
            ' PrintAccountStatement is valid only because both operations declare the same
            ' parameters in the same order.
            Dim results() As Object = Me.Invoke("INLAND_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo})
            ' A missing result gives Nothing, and an empty statement gives an array of length 0. A
            ' caller that needs to tell these apart must test for both.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub INLAND_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean)
            ' Forwarding with Nothing means UserState in the completion args is Nothing as well.
            Me.INLAND_PrintAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Nothing)
        End Sub
        
        Public Overloads Sub INLAND_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal userState As Object)
            If (Me.INLAND_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.INLAND_PrintAccountStatementOperationCompleted = AddressOf Me.OnINLAND_PrintAccountStatementOperationCompleted
            End If
            ' This array must be kept in step with INLAND_PrintAccountStatement. If a parameter is
            ' added there and not here, the two forms send different messages.
            Me.InvokeAsync("INLAND_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo}, Me.INLAND_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnINLAND_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.INLAND_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' One args object is created per completion and shared by every attached handler.
                RaiseEvent INLAND_PrintAccountStatementCompleted(Me, New INLAND_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This has the same parameter list as INLAND_PrintAccountStatement. Only the operation
        ''' name sent differs.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/INLAND_PrintAccountStatement_invesco",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function INLAND_PrintAccountStatement_invesco(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The only difference from the previous operation's call is the name string. That
            ' string alone selects both the SOAP action and the request element.
            Dim results() As Object = Me.Invoke("INLAND_PrintAccountStatement_invesco", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo})
            ' Nothing stays Nothing through this cast. The event args for this operation apply the
            ' same cast inside Result.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub INLAND_PrintAccountStatement_invescoAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean)
            ' This overload supplies Nothing as userState and otherwise defers to the full
            ' overload.
            Me.INLAND_PrintAccountStatement_invescoAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Nothing)
        End Sub
        
        Public Overloads Sub INLAND_PrintAccountStatement_invescoAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal userState As Object)
            If (Me.INLAND_PrintAccountStatement_invescoOperationCompleted Is Nothing) Then
                Me.INLAND_PrintAccountStatement_invescoOperationCompleted = AddressOf Me.OnINLAND_PrintAccountStatement_invescoOperationCompleted
            End If
            ' The name string and the array both match the blocking function above. The shared
            ' metadata depends on that.
            Me.InvokeAsync("INLAND_PrintAccountStatement_invesco", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo}, Me.INLAND_PrintAccountStatement_invescoOperationCompleted, userState)
        End Sub
        
        Private Sub OnINLAND_PrintAccountStatement_invescoOperationCompleted(ByVal arg As Object)
            If (Not (Me.INLAND_PrintAccountStatement_invescoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args built here expose Result as Byte(), and reading it on a failed or
                ' cancelled call throws.
                RaiseEvent INLAND_PrintAccountStatement_invescoCompleted(Me, New INLAND_PrintAccountStatement_invescoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Detail sits between FlagLogo and pwd. Because parameter order and names define the
        ''' message, a new argument has to go in the position the service declares, not simply at
        ''' the end.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/AXISMF_PrintAccountStatement",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AXISMF_PrintAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal Detail As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Twelve elements. Detail is a Boolean sent as true or false in eleventh place, before
            ' pwd, so a call passing pwd eleventh would not compile, because the types differ.
            Dim results() As Object = Me.Invoke("AXISMF_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Detail, pwd})
            ' Detail does not affect how the result is decoded here. Either way the response is
            ' taken as base64 bytes.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub AXISMF_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal Detail As Boolean, ByVal pwd As String)
            ' The shorter overload adds only Nothing as userState.
            Me.AXISMF_PrintAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Detail, pwd, Nothing)
        End Sub
        
        Public Overloads Sub AXISMF_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal Detail As Boolean, ByVal pwd As String, ByVal userState As Object)
            If (Me.AXISMF_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.AXISMF_PrintAccountStatementOperationCompleted = AddressOf Me.OnAXISMF_PrintAccountStatementOperationCompleted
            End If
            ' Detail and pwd keep their order here as well. Swapping them would be a type error,
            ' since one is Boolean and the other String.
            Me.InvokeAsync("AXISMF_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Detail, pwd}, Me.AXISMF_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnAXISMF_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.AXISMF_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' As for every operation, the event fires once per asynchronous call, including
                ' calls that failed.
                RaiseEvent AXISMF_PrintAccountStatementCompleted(Me, New AXISMF_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' There is no StrBranchConfirm or FlagLogo here. uploadFlag is a String, not a Boolean,
        ''' and is sent exactly as written.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/JMMF_PANbasedPrintPortfolioStatement",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function JMMF_PANbasedPrintPortfolioStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal uploadFlag As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Nine elements. The array ends with uploadFlag where the base list has
            ' StrBranchConfirm, and neither FlagLogo nor StrBranchConfirm is sent.
            Dim results() As Object = Me.Invoke("JMMF_PANbasedPrintPortfolioStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, uploadFlag})
            ' The decoded bytes are returned as is. This client does not inspect them further.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub JMMF_PANbasedPrintPortfolioStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal uploadFlag As String)
            ' The call starts without userState. Its completion carries Nothing in e.UserState.
            Me.JMMF_PANbasedPrintPortfolioStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, uploadFlag, Nothing)
        End Sub
        
        Public Overloads Sub JMMF_PANbasedPrintPortfolioStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal uploadFlag As String, ByVal userState As Object)
            If (Me.JMMF_PANbasedPrintPortfolioStatementOperationCompleted Is Nothing) Then
                Me.JMMF_PANbasedPrintPortfolioStatementOperationCompleted = AddressOf Me.OnJMMF_PANbasedPrintPortfolioStatementOperationCompleted
            End If
            ' This is the same nine-element array as the blocking call. uploadFlag is sent as
            ' text, so "Y", "y" and "1" reach the service as three different values.
            Me.InvokeAsync("JMMF_PANbasedPrintPortfolioStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, uploadFlag}, Me.JMMF_PANbasedPrintPortfolioStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnJMMF_PANbasedPrintPortfolioStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.JMMF_PANbasedPrintPortfolioStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args class for this event stores the results array and decodes Result only
                ' when it is read.
                RaiseEvent JMMF_PANbasedPrintPortfolioStatementCompleted(Me, New JMMF_PANbasedPrintPortfolioStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This has the same parameter list as PrintAccountStatement. Only the operation name sent
        ''' differs.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/ARABIC_PrintAccountStatement",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ARABIC_PrintAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' These are the same ten values as PrintAccountStatement. Only the name string decides
            ' which service method handles them.
            Dim results() As Object = Me.Invoke("ARABIC_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo})
            ' A wrongly typed response element surfaces here as InvalidCastException, not inside
            ' Invoke.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub ARABIC_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean)
            ' This overload supplies Nothing as userState, so CancelAsync cannot target the call
            ' by itself.
            Me.ARABIC_PrintAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Nothing)
        End Sub
        
        Public Overloads Sub ARABIC_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal userState As Object)
            If (Me.ARABIC_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.ARABIC_PrintAccountStatementOperationCompleted = AddressOf Me.OnARABIC_PrintAccountStatementOperationCompleted
            End If
            ' This array must stay identical to the blocking function's. Both are built from the
            ' same ten parameters.
            Me.InvokeAsync("ARABIC_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo}, Me.ARABIC_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnARABIC_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.ARABIC_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The outcome is handed to handlers unchanged. Nothing is logged or retried here.
                RaiseEvent ARABIC_PrintAccountStatementCompleted(Me, New ARABIC_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This has the same parameter list as PrintAccountStatementwithPassword, with pwd last.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/RelianceNewSOa_PrintAccountStatement",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RelianceNewSOa_PrintAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Eleven values, pwd last. A RefNo of 9,007,199,254,740,993 is stored by the Double as
            ' 9,007,199,254,740,992 before this array is built, because values above 2^53 round to
            ' the nearest even integer.
            Dim results() As Object = Me.Invoke("RelianceNewSOa_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd})
            ' The cast neither copies nor checks the bytes. A Nothing result passes straight to
            ' the caller.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub RelianceNewSOa_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String)
            ' This path starts the call without userState.
            Me.RelianceNewSOa_PrintAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd, Nothing)
        End Sub
        
        Public Overloads Sub RelianceNewSOa_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String, ByVal userState As Object)
            If (Me.RelianceNewSOa_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.RelianceNewSOa_PrintAccountStatementOperationCompleted = AddressOf Me.OnRelianceNewSOa_PrintAccountStatementOperationCompleted
            End If
            ' The element order here fixes the order of child elements in the request, so pwd must
            ' remain last.
            Me.InvokeAsync("RelianceNewSOa_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd}, Me.RelianceNewSOa_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnRelianceNewSOa_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.RelianceNewSOa_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A handler that reads the result without first checking Error works on data from
                ' a failed call.
                RaiseEvent RelianceNewSOa_PrintAccountStatementCompleted(Me, New RelianceNewSOa_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This adds uploadFlag as a String after FlagLogo. In JMMF_PANbasedPrintPortfolioStatement
        ''' the same flag follows StmtType directly.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/JMMF_PANPortfolioAccountStatement",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function JMMF_PANPortfolioAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal uploadFlag As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Eleven elements, with uploadFlag last. JMMF_PANbasedPrintPortfolioStatement puts the
            ' same flag ninth, so the two arrays cannot be exchanged.
            Dim results() As Object = Me.Invoke("JMMF_PANPortfolioAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, uploadFlag})
            ' Nothing passes through this cast unchanged. The args class for this event applies
            ' the same rule in Result.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub JMMF_PANPortfolioAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal uploadFlag As String)
            ' This overload forwards Nothing as userState.
            Me.JMMF_PANPortfolioAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, uploadFlag, Nothing)
        End Sub
        
        Public Overloads Sub JMMF_PANPortfolioAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal uploadFlag As String, ByVal userState As Object)
            If (Me.JMMF_PANPortfolioAccountStatementOperationCompleted Is Nothing) Then
                Me.JMMF_PANPortfolioAccountStatementOperationCompleted = AddressOf Me.OnJMMF_PANPortfolioAccountStatementOperationCompleted
            End If
            ' The order matches the blocking call, with StrBranchConfirm and FlagLogo before
            ' uploadFlag.
            Me.InvokeAsync("JMMF_PANPortfolioAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, uploadFlag}, Me.JMMF_PANPortfolioAccountStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnJMMF_PANPortfolioAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.JMMF_PANPortfolioAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args object for this event holds the raw results array until Result is read.
                RaiseEvent JMMF_PANPortfolioAccountStatementCompleted(Me, New JMMF_PANPortfolioAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The letter is selected by Fund, Scheme, Plan and WarDate, not by an account number. All
        ''' six arguments are Strings, so no type check catches a date in an unexpected format or
        ''' two arguments swapped with each other.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/UTIUNPAID_PrintLetter",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UTIUNPAID_PrintLetter(ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal WarDate As String, ByVal Type As String, ByVal User As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Six Strings in the order Fund, Scheme, Plan, WarDate, Type, User. Since all share
            ' one type, swapping Scheme and Plan still compiles and sends each value under the
            ' other element's name.
            Dim results() As Object = Me.Invoke("UTIUNPAID_PrintLetter", New Object() {Fund, Scheme, Plan, WarDate, Type, User})
            ' A missing result becomes Nothing. Callers must test for it before reading the letter
            ' bytes.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub UTIUNPAID_PrintLetterAsync(ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal WarDate As String, ByVal Type As String, ByVal User As String)
            ' This overload supplies Nothing as userState.
            Me.UTIUNPAID_PrintLetterAsync(Fund, Scheme, Plan, WarDate, Type, User, Nothing)
        End Sub
        
        Public Overloads Sub UTIUNPAID_PrintLetterAsync(ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal WarDate As String, ByVal Type As String, ByVal User As String, ByVal userState As Object)
            If (Me.UTIUNPAID_PrintLetterOperationCompleted Is Nothing) Then
                Me.UTIUNPAID_PrintLetterOperationCompleted = AddressOf Me.OnUTIUNPAID_PrintLetterOperationCompleted
            End If
            ' The six-element array mirrors the blocking function. WarDate is sent exactly as the
            ' caller formatted it.
            Me.InvokeAsync("UTIUNPAID_PrintLetter", New Object() {Fund, Scheme, Plan, WarDate, Type, User}, Me.UTIUNPAID_PrintLetterOperationCompleted, userState)
        End Sub
        
        Private Sub OnUTIUNPAID_PrintLetterOperationCompleted(ByVal arg As Object)
            If (Not (Me.UTIUNPAID_PrintLetterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event carries the same four completion values as every other operation's
                ' event.
                RaiseEvent UTIUNPAID_PrintLetterCompleted(Me, New UTIUNPAID_PrintLetterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This takes the same arguments as PrintAccountStatement. The bytes returned are whatever
        ''' the service produced for this operation, and this client does not check their format.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PrintAccountStatementINExcel",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PrintAccountStatementINExcel(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' These are the same ten values as the base print operation. The response is still
            ' declared base64Binary, so it arrives as raw bytes, not as text.
            Dim results() As Object = Me.Invoke("PrintAccountStatementINExcel", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo})
            ' The bytes are returned without checking a signature or header. A caller that opens
            ' them as a workbook must handle a failure at that point.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub PrintAccountStatementINExcelAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean)
            ' This overload supplies Nothing as userState.
            Me.PrintAccountStatementINExcelAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Nothing)
        End Sub
        
        Public Overloads Sub PrintAccountStatementINExcelAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal userState As Object)
            If (Me.PrintAccountStatementINExcelOperationCompleted Is Nothing) Then
                Me.PrintAccountStatementINExcelOperationCompleted = AddressOf Me.OnPrintAccountStatementINExcelOperationCompleted
            End If
            ' This array must match the blocking call, ten elements in the base order.
            Me.InvokeAsync("PrintAccountStatementINExcel", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo}, Me.PrintAccountStatementINExcelOperationCompleted, userState)
        End Sub
        
        Private Sub OnPrintAccountStatementINExcelOperationCompleted(ByVal arg As Object)
            If (Not (Me.PrintAccountStatementINExcelCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers receive the bytes only after the whole base64 payload has been decoded.
                RaiseEvent PrintAccountStatementINExcelCompleted(Me, New PrintAccountStatementINExcelCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This has the same parameter list as PrintAccountStatement. Only the operation name sent
        ''' differs.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/FlexibleAssetStatement",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FlexibleAssetStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' These are the same ten values as the base print operation, sent under this
            ' operation's name.
            Dim results() As Object = Me.Invoke("FlexibleAssetStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo})
            ' Nothing passes through. A non-byte result throws InvalidCastException here.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub FlexibleAssetStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean)
            ' This path starts the call without userState.
            Me.FlexibleAssetStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Nothing)
        End Sub
        
        Public Overloads Sub FlexibleAssetStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal userState As Object)
            If (Me.FlexibleAssetStatementOperationCompleted Is Nothing) Then
                Me.FlexibleAssetStatementOperationCompleted = AddressOf Me.OnFlexibleAssetStatementOperationCompleted
            End If
            ' This array must match the blocking function's ten parameters in order.
            Me.InvokeAsync("FlexibleAssetStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo}, Me.FlexibleAssetStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnFlexibleAssetStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.FlexibleAssetStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args are created and raised on the posted completion, not on the thread that
                ' started the call.
                RaiseEvent FlexibleAssetStatementCompleted(Me, New FlexibleAssetStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The extra argument is named password here, not pwd, and that name is the element sent.
        ''' The two spellings cannot be exchanged between operations.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/FlexibleAssetStatementwithpassword",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FlexibleAssetStatementwithpassword(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal password As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Eleven elements, the last under the element name password. Sending the same value
            ' through an operation that expects pwd would put it under the wrong element.
            Dim results() As Object = Me.Invoke("FlexibleAssetStatementwithpassword", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, password})
            ' The cast leaves a Nothing result as Nothing.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub FlexibleAssetStatementwithpasswordAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal password As String)
            ' This overload supplies Nothing as userState.
            Me.FlexibleAssetStatementwithpasswordAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, password, Nothing)
        End Sub
        
        Public Overloads Sub FlexibleAssetStatementwithpasswordAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal password As String, ByVal userState As Object)
            If (Me.FlexibleAssetStatementwithpasswordOperationCompleted Is Nothing) Then
                Me.FlexibleAssetStatementwithpasswordOperationCompleted = AddressOf Me.OnFlexibleAssetStatementwithpasswordOperationCompleted
            End If
            ' password is the eleventh element, in step with the blocking function's parameter
            ' list.
            Me.InvokeAsync("FlexibleAssetStatementwithpassword", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, password}, Me.FlexibleAssetStatementwithpasswordOperationCompleted, userState)
        End Sub
        
        Private Sub OnFlexibleAssetStatementwithpasswordOperationCompleted(ByVal arg As Object)
            If (Not (Me.FlexibleAssetStatementwithpasswordCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args class for this event returns Byte() from Result after checking for a
                ' stored error or cancellation.
                RaiseEvent FlexibleAssetStatementwithpasswordCompleted(Me, New FlexibleAssetStatementwithpasswordCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' details is a DataSet and is written into the request with its schema and rows, so the
        ''' request grows with every table and row it holds. The whole request is built in memory
        ''' before anything is sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/RcinformationPrintAccountStatement",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RcinformationPrintAccountStatement(ByVal Fund As String, ByVal ReminderFlag As String, ByVal details As System.Data.DataSet) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Three elements. The DataSet object itself is placed in the array and is serialized
            ' only while Invoke builds the request, so changing its rows before this line changes
            ' what is sent.
            Dim results() As Object = Me.Invoke("RcinformationPrintAccountStatement", New Object() {Fund, ReminderFlag, details})
            ' A Nothing result passes through. A wrongly typed one throws InvalidCastException.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub RcinformationPrintAccountStatementAsync(ByVal Fund As String, ByVal ReminderFlag As String, ByVal details As System.Data.DataSet)
            ' This overload supplies Nothing as userState.
            Me.RcinformationPrintAccountStatementAsync(Fund, ReminderFlag, details, Nothing)
        End Sub
        
        Public Overloads Sub RcinformationPrintAccountStatementAsync(ByVal Fund As String, ByVal ReminderFlag As String, ByVal details As System.Data.DataSet, ByVal userState As Object)
            If (Me.RcinformationPrintAccountStatementOperationCompleted Is Nothing) Then
                Me.RcinformationPrintAccountStatementOperationCompleted = AddressOf Me.OnRcinformationPrintAccountStatementOperationCompleted
            End If
            ' The DataSet is serialized after this call returns, while the request is being
            ' written. Changing it before the completion arrives may therefore change what is
            ' sent.
            Me.InvokeAsync("RcinformationPrintAccountStatement", New Object() {Fund, ReminderFlag, details}, Me.RcinformationPrintAccountStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnRcinformationPrintAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.RcinformationPrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event is raised only if a handler is attached at the moment of completion.
                RaiseEvent RcinformationPrintAccountStatementCompleted(Me, New RcinformationPrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This has the same parameter list as PrintAccountStatement. Only the operation name sent
        ''' differs.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PrintUtiPortfolioStatement",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PrintUtiPortfolioStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The ten base values are sent under this operation's name.
            Dim results() As Object = Me.Invoke("PrintUtiPortfolioStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo})
            ' Nothing stays Nothing through this cast.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub PrintUtiPortfolioStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean)
            ' This path starts the call without userState.
            Me.PrintUtiPortfolioStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, Nothing)
        End Sub
        
        Public Overloads Sub PrintUtiPortfolioStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal userState As Object)
            If (Me.PrintUtiPortfolioStatementOperationCompleted Is Nothing) Then
                Me.PrintUtiPortfolioStatementOperationCompleted = AddressOf Me.OnPrintUtiPortfolioStatementOperationCompleted
            End If
            ' This array must mirror the blocking call's ten elements.
            Me.InvokeAsync("PrintUtiPortfolioStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo}, Me.PrintUtiPortfolioStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnPrintUtiPortfolioStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.PrintUtiPortfolioStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Completion data reaches handlers exactly as InvokeAsync reported it.
                RaiseEvent PrintUtiPortfolioStatementCompleted(Me, New PrintUtiPortfolioStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' frmdate and todate are lower-case element names here, unlike ToDate in the other
        ''' operations. Element names are case-sensitive, so they must stay exactly as written.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/RcinformationPrintAccountStatement_test",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RcinformationPrintAccountStatement_test(ByVal Fund As String, ByVal ReminderFlag As String, ByVal frmdate As String, ByVal todate As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Four Strings. frmdate and todate are sent as the caller wrote them, so a range
            ' written as 01/02 is interpreted entirely by the service.
            Dim results() As Object = Me.Invoke("RcinformationPrintAccountStatement_test", New Object() {Fund, ReminderFlag, frmdate, todate})
            ' A missing result is returned as Nothing.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub RcinformationPrintAccountStatement_testAsync(ByVal Fund As String, ByVal ReminderFlag As String, ByVal frmdate As String, ByVal todate As String)
            ' This overload supplies Nothing as userState.
            Me.RcinformationPrintAccountStatement_testAsync(Fund, ReminderFlag, frmdate, todate, Nothing)
        End Sub
        
        Public Overloads Sub RcinformationPrintAccountStatement_testAsync(ByVal Fund As String, ByVal ReminderFlag As String, ByVal frmdate As String, ByVal todate As String, ByVal userState As Object)
            If (Me.RcinformationPrintAccountStatement_testOperationCompleted Is Nothing) Then
                Me.RcinformationPrintAccountStatement_testOperationCompleted = AddressOf Me.OnRcinformationPrintAccountStatement_testOperationCompleted
            End If
            ' The lower-case element names come from the blocking function's parameter names,
            ' which this array must follow.
            Me.InvokeAsync("RcinformationPrintAccountStatement_test", New Object() {Fund, ReminderFlag, frmdate, todate}, Me.RcinformationPrintAccountStatement_testOperationCompleted, userState)
        End Sub
        
        Private Sub OnRcinformationPrintAccountStatement_testOperationCompleted(ByVal arg As Object)
            If (Not (Me.RcinformationPrintAccountStatement_testCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers must check Error before using the result.
                RaiseEvent RcinformationPrintAccountStatement_testCompleted(Me, New RcinformationPrintAccountStatement_testCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This has the same parameter list as PrintAccountStatementwithPassword.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Dormant_PrintAccountStatement",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Dormant_PrintAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' These are the same eleven values as the password variant, with pwd last, sent under
            ' this operation's name.
            Dim results() As Object = Me.Invoke("Dormant_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd})
            ' A Nothing result passes through unchanged.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub Dormant_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String)
            ' This overload supplies Nothing as userState.
            Me.Dormant_PrintAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd, Nothing)
        End Sub
        
        Public Overloads Sub Dormant_PrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal FlagLogo As Boolean, ByVal pwd As String, ByVal userState As Object)
            If (Me.Dormant_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.Dormant_PrintAccountStatementOperationCompleted = AddressOf Me.OnDormant_PrintAccountStatementOperationCompleted
            End If
            ' This array must match the blocking function exactly, since both rely on the same
            ' metadata.
            Me.InvokeAsync("Dormant_PrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, FlagLogo, pwd}, Me.Dormant_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnDormant_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.Dormant_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event fires once for each completed asynchronous call of this operation.
                RaiseEvent Dormant_PrintAccountStatementCompleted(Me, New Dormant_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' soaname is an Integer. There is no sAcno, StmtFrom, StmtType or StrBranchConfirm, and
        ''' UserName follows ToDate directly. Copying an argument list from another statement
        ''' operation would put values under the wrong elements.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/SpecialSOAs_PrintAccountStatement",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SpecialSOAs_PrintAccountStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal UserName As String, ByVal Branch As String, ByVal soaname As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Eight elements. soaname is an Integer, so it can carry values from -2,147,483,648 to
            ' 2,147,483,647, and it is sent as decimal text.
            Dim results() As Object = Me.Invoke("SpecialSOAs_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, UserName, Branch, soaname, FlagLogo, pwd})
            ' Nothing passes through this cast. A non-byte result throws InvalidCastException.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub SpecialSOAs_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal UserName As String, ByVal Branch As String, ByVal soaname As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String)
            ' This overload supplies Nothing as userState.
            Me.SpecialSOAs_PrintAccountStatementAsync(Fund, RefNo, ToDate, UserName, Branch, soaname, FlagLogo, pwd, Nothing)
        End Sub
        
        Public Overloads Sub SpecialSOAs_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal UserName As String, ByVal Branch As String, ByVal soaname As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String, ByVal userState As Object)
            If (Me.SpecialSOAs_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.SpecialSOAs_PrintAccountStatementOperationCompleted = AddressOf Me.OnSpecialSOAs_PrintAccountStatementOperationCompleted
            End If
            ' The order Fund, RefNo, ToDate, UserName, Branch, soaname, FlagLogo, pwd must match
            ' the blocking call.
            Me.InvokeAsync("SpecialSOAs_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, UserName, Branch, soaname, FlagLogo, pwd}, Me.SpecialSOAs_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnSpecialSOAs_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.SpecialSOAs_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The same four completion values are passed on as for the other operations.
                RaiseEvent SpecialSOAs_PrintAccountStatementCompleted(Me, New SpecialSOAs_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' There is no sAcno or StrBranchConfirm here. Fund and RefNo select the input, and RefNo
        ''' carries the same Double range limit as elsewhere.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PANBAsed_PrintAccountStatement",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PANBAsed_PrintAccountStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Nine elements, starting Fund and RefNo. The same array shape is used by
            ' PANBAsed_PrintAccountStatement_New, so only the name string routes the request.
            Dim results() As Object = Me.Invoke("PANBAsed_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FlagLogo, pwd})
            ' A missing result is returned as Nothing.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub PANBAsed_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String)
            ' This overload supplies Nothing as userState.
            Me.PANBAsed_PrintAccountStatementAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FlagLogo, pwd, Nothing)
        End Sub
        
        Public Overloads Sub PANBAsed_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String, ByVal userState As Object)
            If (Me.PANBAsed_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.PANBAsed_PrintAccountStatementOperationCompleted = AddressOf Me.OnPANBAsed_PrintAccountStatementOperationCompleted
            End If
            ' This array must stay identical to the blocking call's.
            Me.InvokeAsync("PANBAsed_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FlagLogo, pwd}, Me.PANBAsed_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnPANBAsed_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.PANBAsed_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' This raises the event of this operation, not the event of its _New twin.
                RaiseEvent PANBAsed_PrintAccountStatementCompleted(Me, New PANBAsed_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' refno comes before Fund and is an Integer, so it tops out at 2,147,483,647. A ten-digit
        ''' reference such as 3,000,000,000 cannot be passed to this operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/UTI_Warrentletter",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UTI_Warrentletter(ByVal refno As Integer, ByVal Fund As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Two elements, with refno first. The conversion to Integer happens in the caller's
            ' code, so 3,000,000,000 fails there, before this line runs.
            Dim results() As Object = Me.Invoke("UTI_Warrentletter", New Object() {refno, Fund})
            ' A missing result is returned as Nothing.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub UTI_WarrentletterAsync(ByVal refno As Integer, ByVal Fund As String)
            ' This overload supplies Nothing as userState.
            Me.UTI_WarrentletterAsync(refno, Fund, Nothing)
        End Sub
        
        Public Overloads Sub UTI_WarrentletterAsync(ByVal refno As Integer, ByVal Fund As String, ByVal userState As Object)
            If (Me.UTI_WarrentletterOperationCompleted Is Nothing) Then
                Me.UTI_WarrentletterOperationCompleted = AddressOf Me.OnUTI_WarrentletterOperationCompleted
            End If
            ' The order is refno then Fund, the reverse of most operations here.
            Me.InvokeAsync("UTI_Warrentletter", New Object() {refno, Fund}, Me.UTI_WarrentletterOperationCompleted, userState)
        End Sub
        
        Private Sub OnUTI_WarrentletterOperationCompleted(ByVal arg As Object)
            If (Not (Me.UTI_WarrentletterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers must check Error before using the result.
                RaiseEvent UTI_WarrentletterCompleted(Me, New UTI_WarrentletterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' PanNo and sacno are Strings here, so leading zeros survive. In the operations that take
        ''' the account number as a Double, 000123 reaches the service as 123. Source, MacIP and
        ''' Userid are sent as given, with no check on this side.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Print_UtiDividendsummarySOA",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Print_UtiDividendsummarySOA(ByVal Fund As String, ByVal PanNo As String, ByVal sacno As String, ByVal StmtFrom As Integer, ByVal FromDate As String, ByVal ToDate As String, ByVal pwd As String, ByVal Userid As String, ByVal Source As String, ByVal MacIP As String, ByVal Branch As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Eleven elements. PanNo and sacno are Strings, while StmtFrom stays an Integer.
            ' FromDate and ToDate are both text and are sent as given.
            Dim results() As Object = Me.Invoke("Print_UtiDividendsummarySOA", New Object() {Fund, PanNo, sacno, StmtFrom, FromDate, ToDate, pwd, Userid, Source, MacIP, Branch})
            ' A Nothing result passes through unchanged.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub Print_UtiDividendsummarySOAAsync(ByVal Fund As String, ByVal PanNo As String, ByVal sacno As String, ByVal StmtFrom As Integer, ByVal FromDate As String, ByVal ToDate As String, ByVal pwd As String, ByVal Userid As String, ByVal Source As String, ByVal MacIP As String, ByVal Branch As String)
            ' This overload supplies Nothing as userState.
            Me.Print_UtiDividendsummarySOAAsync(Fund, PanNo, sacno, StmtFrom, FromDate, ToDate, pwd, Userid, Source, MacIP, Branch, Nothing)
        End Sub
        
        Public Overloads Sub Print_UtiDividendsummarySOAAsync(ByVal Fund As String, ByVal PanNo As String, ByVal sacno As String, ByVal StmtFrom As Integer, ByVal FromDate As String, ByVal ToDate As String, ByVal pwd As String, ByVal Userid As String, ByVal Source As String, ByVal MacIP As String, ByVal Branch As String, ByVal userState As Object)
            If (Me.Print_UtiDividendsummarySOAOperationCompleted Is Nothing) Then
                Me.Print_UtiDividendsummarySOAOperationCompleted = AddressOf Me.OnPrint_UtiDividendsummarySOAOperationCompleted
            End If
            ' This array must match the blocking call's eleven parameters in order, with Branch
            ' last.
            Me.InvokeAsync("Print_UtiDividendsummarySOA", New Object() {Fund, PanNo, sacno, StmtFrom, FromDate, ToDate, pwd, Userid, Source, MacIP, Branch}, Me.Print_UtiDividendsummarySOAOperationCompleted, userState)
        End Sub
        
        Private Sub OnPrint_UtiDividendsummarySOAOperationCompleted(ByVal arg As Object)
            If (Not (Me.Print_UtiDividendsummarySOACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event carries the completion values unchanged.
                RaiseEvent Print_UtiDividendsummarySOACompleted(Me, New Print_UtiDividendsummarySOACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sacno is a Double, as in the statement operations. The password element for this
        ''' operation is named upwd.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/UTI_PrintRCletter",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UTI_PrintRCletter(ByVal Fund As String, ByVal Fromdt As String, ByVal Todate As String, ByVal Sacno As Double, ByVal Stmtfrom As Integer, ByVal Reminderflag As String, ByVal upwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Seven elements. Sacno is a Double, so 000123 is sent as 123, and a whole number
            ' above 2^53 loses its last digits before sending.
            Dim results() As Object = Me.Invoke("UTI_PrintRCletter", New Object() {Fund, Fromdt, Todate, Sacno, Stmtfrom, Reminderflag, upwd})
            ' A Nothing result passes through unchanged.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub UTI_PrintRCletterAsync(ByVal Fund As String, ByVal Fromdt As String, ByVal Todate As String, ByVal Sacno As Double, ByVal Stmtfrom As Integer, ByVal Reminderflag As String, ByVal upwd As String)
            ' This overload supplies Nothing as userState.
            Me.UTI_PrintRCletterAsync(Fund, Fromdt, Todate, Sacno, Stmtfrom, Reminderflag, upwd, Nothing)
        End Sub
        
        Public Overloads Sub UTI_PrintRCletterAsync(ByVal Fund As String, ByVal Fromdt As String, ByVal Todate As String, ByVal Sacno As Double, ByVal Stmtfrom As Integer, ByVal Reminderflag As String, ByVal upwd As String, ByVal userState As Object)
            If (Me.UTI_PrintRCletterOperationCompleted Is Nothing) Then
                Me.UTI_PrintRCletterOperationCompleted = AddressOf Me.OnUTI_PrintRCletterOperationCompleted
            End If
            ' Fund, Fromdt, Todate, Sacno, Stmtfrom, Reminderflag, upwd: this order must match the
            ' blocking function.
            Me.InvokeAsync("UTI_PrintRCletter", New Object() {Fund, Fromdt, Todate, Sacno, Stmtfrom, Reminderflag, upwd}, Me.UTI_PrintRCletterOperationCompleted, userState)
        End Sub
        
        Private Sub OnUTI_PrintRCletterOperationCompleted(ByVal arg As Object)
            If (Not (Me.UTI_PrintRCletterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers must check Error before reading the result.
                RaiseEvent UTI_PrintRCletterCompleted(Me, New UTI_PrintRCletterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The return is declared Object, so no base64Binary mapping applies, and the caller gets
        ''' whatever the serializer built from the response element. Check its runtime type before
        ''' casting.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PrintAgentwiseSOA",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PrintAgentwiseSOA(ByVal acno As Double, ByVal fund As String, ByVal scheme As String, ByVal agent As String, ByVal agentname As String, ByVal Fromdate As String, ByVal Todate As String) As Object
            ' Seven elements, with acno a Double sent first.
            Dim results() As Object = Me.Invoke("PrintAgentwiseSOA", New Object() {acno, fund, scheme, agent, agentname, Fromdate, Todate})
            ' This is returned without a cast. A missing result arrives as Nothing, and no
            ' conversion error can occur here.
            Return results(0)
        End Function
        
        Public Overloads Sub PrintAgentwiseSOAAsync(ByVal acno As Double, ByVal fund As String, ByVal scheme As String, ByVal agent As String, ByVal agentname As String, ByVal Fromdate As String, ByVal Todate As String)
            ' This overload supplies Nothing as userState.
            Me.PrintAgentwiseSOAAsync(acno, fund, scheme, agent, agentname, Fromdate, Todate, Nothing)
        End Sub
        
        Public Overloads Sub PrintAgentwiseSOAAsync(ByVal acno As Double, ByVal fund As String, ByVal scheme As String, ByVal agent As String, ByVal agentname As String, ByVal Fromdate As String, ByVal Todate As String, ByVal userState As Object)
            If (Me.PrintAgentwiseSOAOperationCompleted Is Nothing) Then
                Me.PrintAgentwiseSOAOperationCompleted = AddressOf Me.OnPrintAgentwiseSOAOperationCompleted
            End If
            ' This array must match the blocking call's seven elements.
            Me.InvokeAsync("PrintAgentwiseSOA", New Object() {acno, fund, scheme, agent, agentname, Fromdate, Todate}, Me.PrintAgentwiseSOAOperationCompleted, userState)
        End Sub
        
        Private Sub OnPrintAgentwiseSOAOperationCompleted(ByVal arg As Object)
            If (Not (Me.PrintAgentwiseSOACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The result inside these args is the same loosely typed value the blocking form
                ' returns.
                RaiseEvent PrintAgentwiseSOACompleted(Me, New PrintAgentwiseSOACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' RefNo is a Long here, exact up to 9,223,372,036,854,775,807, unlike the Double RefNo
        ''' elsewhere. The logo switch is named LogoFlag for this operation, not FlagLogo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Print_CapitalGainStatement",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Print_CapitalGainStatement(ByVal Fund As String, ByVal RefNo As Long, ByVal LogoFlag As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Four elements. RefNo is a Long, so 9,007,199,254,740,993 is sent exactly, where a
            ' Double would have turned it into 9,007,199,254,740,992.
            Dim results() As Object = Me.Invoke("Print_CapitalGainStatement", New Object() {Fund, RefNo, LogoFlag, pwd})
            ' A Nothing result passes through unchanged.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub Print_CapitalGainStatementAsync(ByVal Fund As String, ByVal RefNo As Long, ByVal LogoFlag As Boolean, ByVal pwd As String)
            ' This overload supplies Nothing as userState.
            Me.Print_CapitalGainStatementAsync(Fund, RefNo, LogoFlag, pwd, Nothing)
        End Sub
        
        Public Overloads Sub Print_CapitalGainStatementAsync(ByVal Fund As String, ByVal RefNo As Long, ByVal LogoFlag As Boolean, ByVal pwd As String, ByVal userState As Object)
            If (Me.Print_CapitalGainStatementOperationCompleted Is Nothing) Then
                Me.Print_CapitalGainStatementOperationCompleted = AddressOf Me.OnPrint_CapitalGainStatementOperationCompleted
            End If
            ' The order is Fund, RefNo, LogoFlag, pwd, as in the blocking function.
            Me.InvokeAsync("Print_CapitalGainStatement", New Object() {Fund, RefNo, LogoFlag, pwd}, Me.Print_CapitalGainStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnPrint_CapitalGainStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.Print_CapitalGainStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event carries the completion values unchanged.
                RaiseEvent Print_CapitalGainStatementCompleted(Me, New Print_CapitalGainStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Acno is a Long here. FromDate and TrDate are Strings sent as given.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Print_STTLetter",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Print_STTLetter(ByVal Fund As String, ByVal Acno As Long, ByVal FromDate As String, ByVal TrDate As String, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Five elements. Acno as a Long keeps every whole number up to
            ' 9,223,372,036,854,775,807 exact.
            Dim results() As Object = Me.Invoke("Print_STTLetter", New Object() {Fund, Acno, FromDate, TrDate, pwd})
            ' A Nothing result passes through unchanged.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub Print_STTLetterAsync(ByVal Fund As String, ByVal Acno As Long, ByVal FromDate As String, ByVal TrDate As String, ByVal pwd As String)
            ' This overload supplies Nothing as userState.
            Me.Print_STTLetterAsync(Fund, Acno, FromDate, TrDate, pwd, Nothing)
        End Sub
        
        Public Overloads Sub Print_STTLetterAsync(ByVal Fund As String, ByVal Acno As Long, ByVal FromDate As String, ByVal TrDate As String, ByVal pwd As String, ByVal userState As Object)
            If (Me.Print_STTLetterOperationCompleted Is Nothing) Then
                Me.Print_STTLetterOperationCompleted = AddressOf Me.OnPrint_STTLetterOperationCompleted
            End If
            ' This array must match the blocking call's five parameters.
            Me.InvokeAsync("Print_STTLetter", New Object() {Fund, Acno, FromDate, TrDate, pwd}, Me.Print_STTLetterOperationCompleted, userState)
        End Sub
        
        Private Sub OnPrint_STTLetterOperationCompleted(ByVal arg As Object)
            If (Not (Me.Print_STTLetterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers must check Error before using the result.
                RaiseEvent Print_STTLetterCompleted(Me, New Print_STTLetterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Ihno is an Integer here but a Long in Print_AllotmentAndRedemption. A value above
        ''' 2,147,483,647 fits only the latter.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/RMF_AllotmentAndRedemption",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RMF_AllotmentAndRedemption(ByVal fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As Double, ByVal Ihno As Integer, ByVal TrDate As String, ByVal flag As String, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Eight elements. Acno is a Double and Ihno an Integer, so an Ihno of 2,147,483,648
            ' cannot be given to this operation at all.
            Dim results() As Object = Me.Invoke("RMF_AllotmentAndRedemption", New Object() {fund, Scheme, Plan, Acno, Ihno, TrDate, flag, pwd})
            ' A Nothing result passes through unchanged.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub RMF_AllotmentAndRedemptionAsync(ByVal fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As Double, ByVal Ihno As Integer, ByVal TrDate As String, ByVal flag As String, ByVal pwd As String)
            ' This overload supplies Nothing as userState.
            Me.RMF_AllotmentAndRedemptionAsync(fund, Scheme, Plan, Acno, Ihno, TrDate, flag, pwd, Nothing)
        End Sub
        
        Public Overloads Sub RMF_AllotmentAndRedemptionAsync(ByVal fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As Double, ByVal Ihno As Integer, ByVal TrDate As String, ByVal flag As String, ByVal pwd As String, ByVal userState As Object)
            If (Me.RMF_AllotmentAndRedemptionOperationCompleted Is Nothing) Then
                Me.RMF_AllotmentAndRedemptionOperationCompleted = AddressOf Me.OnRMF_AllotmentAndRedemptionOperationCompleted
            End If
            ' This array must match the blocking call, with fund spelled in lower case as its
            ' element name.
            Me.InvokeAsync("RMF_AllotmentAndRedemption", New Object() {fund, Scheme, Plan, Acno, Ihno, TrDate, flag, pwd}, Me.RMF_AllotmentAndRedemptionOperationCompleted, userState)
        End Sub
        
        Private Sub OnRMF_AllotmentAndRedemptionOperationCompleted(ByVal arg As Object)
            If (Not (Me.RMF_AllotmentAndRedemptionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event carries the completion values unchanged.
                RaiseEvent RMF_AllotmentAndRedemptionCompleted(Me, New RMF_AllotmentAndRedemptionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This has the same parameter list as RMF_AllotmentAndRedemption, except that Ihno is a
        ''' Long.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Print_AllotmentAndRedemption",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Print_AllotmentAndRedemption(ByVal fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As Double, ByVal Ihno As Long, ByVal TrDate As String, ByVal flag As String, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' These are the same eight elements as the operation above, but Ihno is a Long, so
            ' 2,147,483,648 is accepted and sent exactly.
            Dim results() As Object = Me.Invoke("Print_AllotmentAndRedemption", New Object() {fund, Scheme, Plan, Acno, Ihno, TrDate, flag, pwd})
            ' A Nothing result passes through unchanged.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub Print_AllotmentAndRedemptionAsync(ByVal fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As Double, ByVal Ihno As Long, ByVal TrDate As String, ByVal flag As String, ByVal pwd As String)
            ' This overload supplies Nothing as userState.
            Me.Print_AllotmentAndRedemptionAsync(fund, Scheme, Plan, Acno, Ihno, TrDate, flag, pwd, Nothing)
        End Sub
        
        Public Overloads Sub Print_AllotmentAndRedemptionAsync(ByVal fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As Double, ByVal Ihno As Long, ByVal TrDate As String, ByVal flag As String, ByVal pwd As String, ByVal userState As Object)
            If (Me.Print_AllotmentAndRedemptionOperationCompleted Is Nothing) Then
                Me.Print_AllotmentAndRedemptionOperationCompleted = AddressOf Me.OnPrint_AllotmentAndRedemptionOperationCompleted
            End If
            ' This array must match the blocking call's eight parameters.
            Me.InvokeAsync("Print_AllotmentAndRedemption", New Object() {fund, Scheme, Plan, Acno, Ihno, TrDate, flag, pwd}, Me.Print_AllotmentAndRedemptionOperationCompleted, userState)
        End Sub
        
        Private Sub OnPrint_AllotmentAndRedemptionOperationCompleted(ByVal arg As Object)
            If (Not (Me.Print_AllotmentAndRedemptionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers must check Error before using the result.
                RaiseEvent Print_AllotmentAndRedemptionCompleted(Me, New Print_AllotmentAndRedemptionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' acno is a String, and the password element is named userpassword.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/print_axiseditablesoastatement",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function print_axiseditablesoastatement(ByVal Fund As String, ByVal acno As String, ByVal Stmtfrom As Integer, ByVal userpassword As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Four elements, with acno sent as text, so leading zeros are kept.
            Dim results() As Object = Me.Invoke("print_axiseditablesoastatement", New Object() {Fund, acno, Stmtfrom, userpassword})
            ' A Nothing result passes through unchanged.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub print_axiseditablesoastatementAsync(ByVal Fund As String, ByVal acno As String, ByVal Stmtfrom As Integer, ByVal userpassword As String)
            ' This overload supplies Nothing as userState.
            Me.print_axiseditablesoastatementAsync(Fund, acno, Stmtfrom, userpassword, Nothing)
        End Sub
        
        Public Overloads Sub print_axiseditablesoastatementAsync(ByVal Fund As String, ByVal acno As String, ByVal Stmtfrom As Integer, ByVal userpassword As String, ByVal userState As Object)
            If (Me.print_axiseditablesoastatementOperationCompleted Is Nothing) Then
                Me.print_axiseditablesoastatementOperationCompleted = AddressOf Me.Onprint_axiseditablesoastatementOperationCompleted
            End If
            ' The order Fund, acno, Stmtfrom, userpassword must match the blocking function.
            Me.InvokeAsync("print_axiseditablesoastatement", New Object() {Fund, acno, Stmtfrom, userpassword}, Me.print_axiseditablesoastatementOperationCompleted, userState)
        End Sub
        
        Private Sub Onprint_axiseditablesoastatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.print_axiseditablesoastatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args class for this event is built from the same four completion values.
                RaiseEvent print_axiseditablesoastatementCompleted(Me, New print_axiseditablesoastatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Ihno is a String here, while other operations take it as an Integer, Long or Double.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/print_editablesoastatement",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function print_editablesoastatement(ByVal Fund As String, ByVal acno As String, ByVal Ihno As String, ByVal Stmtfrom As Integer, ByVal userpassword As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Five elements. acno and Ihno are both Strings, so swapping the two still compiles
            ' and sends each value under the other's name.
            Dim results() As Object = Me.Invoke("print_editablesoastatement", New Object() {Fund, acno, Ihno, Stmtfrom, userpassword})
            ' A Nothing result passes through unchanged.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub print_editablesoastatementAsync(ByVal Fund As String, ByVal acno As String, ByVal Ihno As String, ByVal Stmtfrom As Integer, ByVal userpassword As String)
            ' This overload supplies Nothing as userState.
            Me.print_editablesoastatementAsync(Fund, acno, Ihno, Stmtfrom, userpassword, Nothing)
        End Sub
        
        Public Overloads Sub print_editablesoastatementAsync(ByVal Fund As String, ByVal acno As String, ByVal Ihno As String, ByVal Stmtfrom As Integer, ByVal userpassword As String, ByVal userState As Object)
            If (Me.print_editablesoastatementOperationCompleted Is Nothing) Then
                Me.print_editablesoastatementOperationCompleted = AddressOf Me.Onprint_editablesoastatementOperationCompleted
            End If
            ' This array must match the blocking call's five parameters.
            Me.InvokeAsync("print_editablesoastatement", New Object() {Fund, acno, Ihno, Stmtfrom, userpassword}, Me.print_editablesoastatementOperationCompleted, userState)
        End Sub
        
        Private Sub Onprint_editablesoastatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.print_editablesoastatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args class for this event returns Byte() from Result after checking for
                ' errors.
                RaiseEvent print_editablesoastatementCompleted(Me, New print_editablesoastatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Besides acno as a String, this takes scheme and Plan. Their differing letter case is
        ''' part of the element names.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/print_editablepdfstatement",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function print_editablepdfstatement(ByVal Fund As String, ByVal acno As String, ByVal scheme As String, ByVal Plan As String, ByVal Stmtfrom As Integer, ByVal userpassword As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Six elements, with acno, scheme and Plan all sent as text.
            Dim results() As Object = Me.Invoke("print_editablepdfstatement", New Object() {Fund, acno, scheme, Plan, Stmtfrom, userpassword})
            ' A Nothing result passes through unchanged.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub print_editablepdfstatementAsync(ByVal Fund As String, ByVal acno As String, ByVal scheme As String, ByVal Plan As String, ByVal Stmtfrom As Integer, ByVal userpassword As String)
            ' This overload supplies Nothing as userState.
            Me.print_editablepdfstatementAsync(Fund, acno, scheme, Plan, Stmtfrom, userpassword, Nothing)
        End Sub
        
        Public Overloads Sub print_editablepdfstatementAsync(ByVal Fund As String, ByVal acno As String, ByVal scheme As String, ByVal Plan As String, ByVal Stmtfrom As Integer, ByVal userpassword As String, ByVal userState As Object)
            If (Me.print_editablepdfstatementOperationCompleted Is Nothing) Then
                Me.print_editablepdfstatementOperationCompleted = AddressOf Me.Onprint_editablepdfstatementOperationCompleted
            End If
            ' This array must match the blocking call's six parameters in order.
            Me.InvokeAsync("print_editablepdfstatement", New Object() {Fund, acno, scheme, Plan, Stmtfrom, userpassword}, Me.print_editablepdfstatementOperationCompleted, userState)
        End Sub
        
        Private Sub Onprint_editablepdfstatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.print_editablepdfstatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args class for this event returns Byte() from Result after checking for
                ' errors.
                RaiseEvent print_editablepdfstatementCompleted(Me, New print_editablepdfstatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This has the same parameter list as PANBAsed_PrintAccountStatement. Only the operation
        ''' name sent differs.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PANBAsed_PrintAccountStatement_New",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PANBAsed_PrintAccountStatement_New(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' These are the same nine values as PANBAsed_PrintAccountStatement, sent under the
            ' _New name.
            Dim results() As Object = Me.Invoke("PANBAsed_PrintAccountStatement_New", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FlagLogo, pwd})
            ' A Nothing result passes through unchanged.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub PANBAsed_PrintAccountStatement_NewAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String)
            ' This overload supplies Nothing as userState.
            Me.PANBAsed_PrintAccountStatement_NewAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FlagLogo, pwd, Nothing)
        End Sub
        
        Public Overloads Sub PANBAsed_PrintAccountStatement_NewAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal FlagLogo As Boolean, ByVal pwd As String, ByVal userState As Object)
            If (Me.PANBAsed_PrintAccountStatement_NewOperationCompleted Is Nothing) Then
                Me.PANBAsed_PrintAccountStatement_NewOperationCompleted = AddressOf Me.OnPANBAsed_PrintAccountStatement_NewOperationCompleted
            End If
            ' This array must match the blocking call's nine parameters.
            Me.InvokeAsync("PANBAsed_PrintAccountStatement_New", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, FlagLogo, pwd}, Me.PANBAsed_PrintAccountStatement_NewOperationCompleted, userState)
        End Sub
        
        Private Sub OnPANBAsed_PrintAccountStatement_NewOperationCompleted(ByVal arg As Object)
            If (Not (Me.PANBAsed_PrintAccountStatement_NewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' This raises the _New event only.
                RaiseEvent PANBAsed_PrintAccountStatement_NewCompleted(Me, New PANBAsed_PrintAccountStatement_NewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The only operation returning a Short.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Testrcintimation",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Testrcintimation(ByVal fund As String) As Short
            ' One element, fund. The response is read as a Short, from -32,768 to 32,767.
            Dim results() As Object = Me.Invoke("Testrcintimation", New Object() {fund})
            ' CType of Nothing to Short gives 0, so a missing result cannot be told apart from a
            ' returned zero.
            Return CType(results(0),Short)
        End Function
        
        Public Overloads Sub TestrcintimationAsync(ByVal fund As String)
            ' This overload supplies Nothing as userState.
            Me.TestrcintimationAsync(fund, Nothing)
        End Sub
        
        Public Overloads Sub TestrcintimationAsync(ByVal fund As String, ByVal userState As Object)
            If (Me.TestrcintimationOperationCompleted Is Nothing) Then
                Me.TestrcintimationOperationCompleted = AddressOf Me.OnTestrcintimationOperationCompleted
            End If
            ' The single-element array must match the blocking call.
            Me.InvokeAsync("Testrcintimation", New Object() {fund}, Me.TestrcintimationOperationCompleted, userState)
        End Sub
        
        Private Sub OnTestrcintimationOperationCompleted(ByVal arg As Object)
            If (Not (Me.TestrcintimationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers must check Error before reading the value, since a failed call also
                ' fires this event.
                RaiseEvent TestrcintimationCompleted(Me, New TestrcintimationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This returns a String, not bytes, and vari is its only argument.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/generatepdf",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function generatepdf(ByVal vari As Integer) As String
            ' One Integer element, vari, sent as decimal text.
            Dim results() As Object = Me.Invoke("generatepdf", New Object() {vari})
            ' A Nothing result stays Nothing after this cast.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub generatepdfAsync(ByVal vari As Integer)
            ' This overload supplies Nothing as userState.
            Me.generatepdfAsync(vari, Nothing)
        End Sub
        
        Public Overloads Sub generatepdfAsync(ByVal vari As Integer, ByVal userState As Object)
            If (Me.generatepdfOperationCompleted Is Nothing) Then
                Me.generatepdfOperationCompleted = AddressOf Me.OngeneratepdfOperationCompleted
            End If
            ' The single-element array must match the blocking call.
            Me.InvokeAsync("generatepdf", New Object() {vari}, Me.generatepdfOperationCompleted, userState)
        End Sub
        
        Private Sub OngeneratepdfOperationCompleted(ByVal arg As Object)
            If (Not (Me.generatepdfCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers must check Error before using the string.
                RaiseEvent generatepdfCompleted(Me, New generatepdfCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Ihno and acno are both Doubles here, with the same 2^53 limit on exact whole numbers.
        ''' barcode and password are sent as given.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/print_NctLetter",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function print_NctLetter(ByVal Fund As String, ByVal Ihno As Double, ByVal acno As Double, ByVal barcode As String, ByVal password As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Five elements. Ihno and acno go out as Doubles, so 000123 is sent as 123.
            Dim results() As Object = Me.Invoke("print_NctLetter", New Object() {Fund, Ihno, acno, barcode, password})
            ' A Nothing result passes through unchanged.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub print_NctLetterAsync(ByVal Fund As String, ByVal Ihno As Double, ByVal acno As Double, ByVal barcode As String, ByVal password As String)
            ' This overload supplies Nothing as userState.
            Me.print_NctLetterAsync(Fund, Ihno, acno, barcode, password, Nothing)
        End Sub
        
        Public Overloads Sub print_NctLetterAsync(ByVal Fund As String, ByVal Ihno As Double, ByVal acno As Double, ByVal barcode As String, ByVal password As String, ByVal userState As Object)
            If (Me.print_NctLetterOperationCompleted Is Nothing) Then
                Me.print_NctLetterOperationCompleted = AddressOf Me.Onprint_NctLetterOperationCompleted
            End If
            ' The order Fund, Ihno, acno, barcode, password must match the blocking function.
            Me.InvokeAsync("print_NctLetter", New Object() {Fund, Ihno, acno, barcode, password}, Me.print_NctLetterOperationCompleted, userState)
        End Sub
        
        Private Sub Onprint_NctLetterOperationCompleted(ByVal arg As Object)
            If (Not (Me.print_NctLetterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event carries the completion values unchanged.
                RaiseEvent print_NctLetterCompleted(Me, New print_NctLetterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' type sits between StrBranchConfirm and FlagLogo. In the other INLAND operations FlagLogo
        ''' follows StrBranchConfirm directly, so argument lists copied from them must be reordered.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/INLAND_BulkDividendPrintAccountStatement",  _
         RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function INLAND_BulkDividendPrintAccountStatement(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal type As String, ByVal FlagLogo As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Eleven elements, with type tenth and FlagLogo last. A copied INLAND array would put
            ' FlagLogo where type belongs, and the Boolean to String mismatch would not compile.
            Dim results() As Object = Me.Invoke("INLAND_BulkDividendPrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, type, FlagLogo})
            ' A Nothing result passes through unchanged.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub INLAND_BulkDividendPrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal type As String, ByVal FlagLogo As Boolean)
            ' This overload supplies Nothing as userState.
            Me.INLAND_BulkDividendPrintAccountStatementAsync(Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, type, FlagLogo, Nothing)
        End Sub
        
        Public Overloads Sub INLAND_BulkDividendPrintAccountStatementAsync(ByVal Fund As String, ByVal sAcno As Double, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StmtType As Integer, ByVal StrBranchConfirm As String, ByVal type As String, ByVal FlagLogo As Boolean, ByVal userState As Object)
            If (Me.INLAND_BulkDividendPrintAccountStatementOperationCompleted Is Nothing) Then
                Me.INLAND_BulkDividendPrintAccountStatementOperationCompleted = AddressOf Me.OnINLAND_BulkDividendPrintAccountStatementOperationCompleted
            End If
            ' This array must match the blocking call, including type before FlagLogo.
            Me.InvokeAsync("INLAND_BulkDividendPrintAccountStatement", New Object() {Fund, sAcno, RefNo, ToDate, StmtFrom, UserName, Branch, StmtType, StrBranchConfirm, type, FlagLogo}, Me.INLAND_BulkDividendPrintAccountStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnINLAND_BulkDividendPrintAccountStatementOperationCompleted(ByVal arg As Object)
            If (Not (Me.INLAND_BulkDividendPrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers must check Error before using the result.
                RaiseEvent INLAND_BulkDividendPrintAccountStatementCompleted(Me, New INLAND_BulkDividendPrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' HttpWebClientProtocol declares CancelAsync as Protected, and this public Shadows sub
        ''' makes it callable from outside. It cancels the pending call that was started with the
        ''' same userState object. Calls started through the overloads without userState pass
        ''' Nothing and cannot be singled out this way.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' One cancellation path serves every operation, so a userState identifies a call
            ' whichever operation it belongs to. Reusing one state object for two pending calls
            ' makes them ambiguous.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether an address counts as a local service for the default-credential rule
        ''' used by the constructor and the Url setter.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing and String.Empty count as not local and return before any Uri is built. Any
            ' other string must be an absolute URI, or the Uri constructor throws
            ' UriFormatException, and that exception then surfaces from the constructor or the Url
            ' setter.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' Returning here keeps the constructor and the Url setter from building a Uri from
                ' an unset address, which would throw.
                Return false
            End If
            ' The string is parsed as given, with no base address, so a relative value such as
            ' service.asmx throws UriFormatException. A file path such as C:\svc.asmx parses as a
            ' file URI whose Port is -1 and so counts as not local below.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Both conditions must hold. Port is the effective port, so a localhost address
            ' written without a port gets the scheme default (80 for http, 443 for https) and is
            ' not local, while localhost on port 8080 is. The host must be the name localhost in
            ' any letter case. A loopback IP address or the machine's own name does not match.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub INLAND_PrintAccountStatement_invescoCompletedEventHandler(ByVal sender As Object, ByVal e As INLAND_PrintAccountStatement_invescoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class INLAND_PrintAccountStatement_invescoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This field keeps the array exactly as the completion handler received it. Element 0 is
        ''' the decoded return value, and it is reached only through Result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The completion handler in AccountStatementService builds these from the four
        ''' InvokeCompletedEventArgs values. Friend keeps outside assemblies from constructing one.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' AsyncCompletedEventArgs stores the error, the cancel flag and the user state. Error,
            ' Cancelled and UserState expose them, and RaiseExceptionIfNecessary checks them.
            MyBase.New(exception, cancelled, userState)
            ' results may be Nothing after a failure or cancellation. Result never indexes it in
            ' that case, because the check in its getter throws first.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' This throws before the array is touched: a TargetInvocationException wrapping
                ' Error when the call failed, or an InvalidOperationException when it was
                ' cancelled. A handler that checks Error and Cancelled first avoids both.
                Me.RaiseExceptionIfNecessary
                ' This is the same cast as in the blocking function: Nothing passes through, and a
                ' value that is not a byte array throws InvalidCastException.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub JMMF_PANbasedPrintPortfolioStatementCompletedEventHandler(ByVal sender As Object, ByVal e As JMMF_PANbasedPrintPortfolioStatementCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class JMMF_PANbasedPrintPortfolioStatementCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The results array is kept as the handler received it, and element 0 is the return value.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' This has the same construction pattern as the other completed-args classes. The base
        ''' class receives the error, cancel flag and state.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Storing the array alone does no decoding. The cast waits until Result is read.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' On a failed call, this line throws the wrapped error instead of letting Result
                ' return Nothing.
                Me.RaiseExceptionIfNecessary
                ' Each read of Result repeats this cast and returns the same array object.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub JMMF_PANPortfolioAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As JMMF_PANPortfolioAccountStatementCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class JMMF_PANPortfolioAccountStatementCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This field holds the completion results untouched until Result is read.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' This stores the array reference. Element 0 is the value read by Result.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' On a cancelled call, this throws InvalidOperationException even when results
                ' holds data.
                Me.RaiseExceptionIfNecessary
                ' A Nothing return from the service comes back here as Nothing, not as an empty
                ' array.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub FlexibleAssetStatementwithpasswordCompletedEventHandler(ByVal sender As Object, ByVal e As FlexibleAssetStatementwithpasswordCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class FlexibleAssetStatementwithpasswordCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This field holds the completion results for the operation whose last element is named
        ''' password.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Only the array is stored here. Error, Cancelled and UserState were passed to the
            ' base class on the line above.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' Result cannot be read quietly after a failure: this rethrows the stored error
                ' wrapped in TargetInvocationException.
                Me.RaiseExceptionIfNecessary
                ' The cast gives Nothing for a missing result, and it throws InvalidCastException
                ' for a value that is not a byte array.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub print_editablesoastatementCompletedEventHandler(ByVal sender As Object, ByVal e As print_editablesoastatementCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class print_editablesoastatementCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This field holds the completion results for the operation that sends Ihno as a String.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' This stores the array reference for later decoding by Result.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' This checks for a failure or cancellation before any element is read.
                Me.RaiseExceptionIfNecessary
                ' Element 0 is cast to Byte(). Nothing stays Nothing.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub print_editablepdfstatementCompletedEventHandler(ByVal sender As Object, ByVal e As print_editablepdfstatementCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class print_editablepdfstatementCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This field holds the completion results for the operation that carries scheme and Plan.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' This stores the array as received, with no check of its length.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' After a failed call this throws, so an unguarded read of Result in a handler
                ' surfaces the failure.
                Me.RaiseExceptionIfNecessary
                ' Element 0 is cast to Byte(), and each read of Result returns the same array.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
End Namespace
