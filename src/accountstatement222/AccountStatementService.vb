Namespace accountstatement222

    ''' <summary>
    ''' Client proxy for the account statement SOAP service. Every operation returns a base64Binary
    ''' element that the XML serializer decodes into a Byte array. Each operation comes in a
    ''' blocking form and an Async form whose result arrives through a matching Completed event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Web.Services.WebServiceBindingAttribute(Name:="AccountStatementServiceSoap", [Namespace]:="http://tempuri.org/AcstWebService/AccountStatementService")>
    Public Class AccountStatementService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Completion callbacks are created on the first Async call of each operation and reused
        ''' afterwards. There is one per operation because each builds its own event args type.
        ''' </summary>
        Private Print_AccountStatementOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Filled in by the INLAND_PrintAccountStatementAsync overload that takes userState, the
        ''' first time that overload runs. It is bound to
        ''' OnINLAND_PrintAccountStatementOperationCompleted and kept for the lifetime of the
        ''' client.
        ''' </summary>
        Private INLAND_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Same lazy pattern as above. The first Dormant_PrintAccountStatementAsync call with a
        ''' userState binds this to OnDormant_PrintAccountStatementOperationCompleted, and every
        ''' later call reuses it.
        ''' </summary>
        Private Dormant_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Holds the callback for UTISpecialSOAs_PrintAsync. It stays Nothing until that operation
        ''' is first started asynchronously, so blocking calls never allocate it.
        ''' </summary>
        Private UTISpecialSOAs_PrintOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Callback for SpecialSOAs_PrintAccountStatementAsync. It is created on first use and
        ''' targets OnSpecialSOAs_PrintAccountStatementOperationCompleted.
        ''' </summary>
        Private SpecialSOAs_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Callback for PANBAsed_PrintAccountStatementAsync. It is created on first use and targets
        ''' OnPANBAsed_PrintAccountStatementOperationCompleted.
        ''' </summary>
        Private PANBAsed_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Callback for RcinformationPrintAccountStatement_taskAsync. Like the other six fields, it
        ''' is read and written only by its own Async overload.
        ''' </summary>
        Private RcinformationPrintAccountStatement_taskOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' This stays False only while default credentials were switched on automatically for a
        ''' local endpoint. Once it is True, credentials follow only what callers set.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        ''' <summary>
        ''' Sets the endpoint from settings and then decides, from that address alone, whether
        ''' default Windows credentials start out switched on. A later change goes through the Url
        ''' or UseDefaultCredentials setters below.
        ''' </summary>
        Public Sub New()
            ' The base constructor runs first, so everything the base protocol sets up is already
            ' in place when the shadowed Url setter is used next.
            MyBase.New
            ' The assignment goes through the shadowed Url setter, not the base property directly.
            ' The endpoint comes from application settings, so it can be changed without
            ' rebuilding.
            Me.Url = Global.ValneTia.My.MySettings.Default.ValneTia_accountstatement222_AccountStatementService
            ' This is a worked case of the local test. For an absolute http address with host
            ' localhost and port 8080, the port is at least 1024 and the host matches, so it is
            ' True and credentials go on. The same host on the default port 80 gives False, so the
            ' flag becomes True and credentials stay at the base default.
            If (Me.IsLocalFileSystemWebService(Me.Url) = True) Then
                ' This assignment goes through the shadowed setter, which forces
                ' useDefaultCredentialsSetExplicitly to True. That is why the constructor has to
                ' reset the flag on the next line.
                Me.UseDefaultCredentials = True
                ' This must come after the line above. The shadowed UseDefaultCredentials setter
                ' marks the flag True, and resetting it to False here lets a later move to a
                ' remote Url switch the credentials off again.
                Me.useDefaultCredentialsSetExplicitly = False
            Else
                ' For a remote starting address the flag is treated as explicit. Later Url changes
                ' then never touch UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = True
            End If
        End Sub

        ''' <summary>
        ''' Because this is Shadows and not Overrides, the credential logic runs only when the
        ''' client is reached through a variable typed as AccountStatementService. Code that sets
        ''' Url through a SoapHttpClientProtocol reference uses the base property and skips the
        ''' automatic switch-off.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' The getter adds nothing to the base value. The shadowing exists only for the
                ' side effect in the setter.
                Return MyBase.Url
            End Get
            Set
                ' This compares the old address with the new one. It has to run before MyBase.Url
                ' is replaced below, or the old address would be lost.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = True) _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = False)) _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = False)) Then
                    ' The base property is written directly so the explicit flag stays False. The
                    ' automatic switch-off stays in place if the Url is later changed again.
                    MyBase.UseDefaultCredentials = False
                End If
                ' The new address takes effect for the next call. A call already in progress keeps
                ' the address it started with.
                MyBase.Url = value
            End Set
        End Property

        ''' <summary>
        ''' Any assignment by a caller counts as explicit. From then on the Url setter leaves the
        ''' credentials setting alone.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' Reads the base value, so the getter reports the real setting whether it came
                ' from the constructor, from the Url setter or from a caller.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' The base value is written before the flag, so the two are never out of step once
                ' the setter returns. As with Url, callers that hold a base-typed reference bypass
                ' this property and leave the flag unchanged.
                MyBase.UseDefaultCredentials = value
                ' Setting this here stops a later Url change from overriding the caller's choice.
                Me.useDefaultCredentialsSetExplicitly = True
            End Set
        End Property

        ''' <summary>
        ''' Handlers receive the result, the error, the cancelled flag and the userState of the
        ''' Async call that finished.
        ''' </summary>
        Public Event Print_AccountStatementCompleted As Print_AccountStatementCompletedEventHandler

        ''' <summary>
        ''' Raised only from OnINLAND_PrintAccountStatementOperationCompleted, and only when at
        ''' least one handler is attached at the moment the call finishes.
        ''' </summary>
        Public Event INLAND_PrintAccountStatementCompleted As INLAND_PrintAccountStatementCompletedEventHandler

        ''' <summary>
        ''' Raised only from OnDormant_PrintAccountStatementOperationCompleted. Handlers attached
        ''' after the call finishes do not receive that call's result.
        ''' </summary>
        Public Event Dormant_PrintAccountStatementCompleted As Dormant_PrintAccountStatementCompletedEventHandler

        ''' <summary>
        ''' Raised only from OnUTISpecialSOAs_PrintOperationCompleted. It carries a
        ''' UTISpecialSOAs_PrintCompletedEventArgs whose Result is the decoded byte array.
        ''' </summary>
        Public Event UTISpecialSOAs_PrintCompleted As UTISpecialSOAs_PrintCompletedEventHandler

        ''' <summary>
        ''' Raised only from OnSpecialSOAs_PrintAccountStatementOperationCompleted, once per
        ''' SpecialSOAs_PrintAccountStatementAsync call that reaches completion or cancellation.
        ''' </summary>
        Public Event SpecialSOAs_PrintAccountStatementCompleted As SpecialSOAs_PrintAccountStatementCompletedEventHandler

        ''' <summary>
        ''' Raised only from OnPANBAsed_PrintAccountStatementOperationCompleted. Every Async start
        ''' of that operation ends in at most one raise of this event.
        ''' </summary>
        Public Event PANBAsed_PrintAccountStatementCompleted As PANBAsed_PrintAccountStatementCompletedEventHandler

        ''' <summary>
        ''' Raised only from OnRcinformationPrintAccountStatement_taskOperationCompleted. Handlers
        ''' get the same byte result the blocking method would return.
        ''' </summary>
        Public Event RcinformationPrintAccountStatement_taskCompleted As RcinformationPrintAccountStatement_taskCompletedEventHandler

        ''' <summary>
        ''' The first argument is the SOAPAction header sent with the request. With Literal use and
        ''' Wrapped style, the arguments travel as child elements of one element named after the
        ''' operation, in the request namespace. Renaming a parameter therefore changes the element
        ''' name on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Print_AccountStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
        Public Function Print_AccountStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal LicTermFlag As Boolean, ByVal LanguageType As Integer, ByVal DetailFlag As Boolean, ByVal pwd As String, ByVal Scheme As String, ByVal Plan As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The method name string must match the name of this method, because Invoke looks up
            ' the method's SOAP attributes by that name. The array must also list the arguments in
            ' the same order as the parameter list.
            Dim results() As Object = Me.Invoke("Print_AccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, LicTermFlag, LanguageType, DetailFlag, pwd, Scheme, Plan})
            ' The first element of results holds the return value. Service faults surface as
            ' exceptions from Invoke, so they never reach this line.
            Return CType(results(0), Byte())
        End Function

        ''' <summary>
        ''' Passes Nothing as userState. Handlers then see Nothing in e.UserState and cannot tell
        ''' apart several pending calls of this overload by that value.
        ''' </summary>
        Public Overloads Sub Print_AccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal LicTermFlag As Boolean, ByVal LanguageType As Integer, ByVal DetailFlag As Boolean, ByVal pwd As String, ByVal Scheme As String, ByVal Plan As String)
            Me.Print_AccountStatementAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, LicTermFlag, LanguageType, DetailFlag, pwd, Scheme, Plan, Nothing)
        End Sub

        ''' <summary>
        ''' userState is handed back in the Completed event. It is also the key that CancelAsync
        ''' uses to cancel this particular call.
        ''' </summary>
        Public Overloads Sub Print_AccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal LicTermFlag As Boolean, ByVal LanguageType As Integer, ByVal DetailFlag As Boolean, ByVal pwd As String, ByVal Scheme As String, ByVal Plan As String, ByVal userState As Object)
            ' The delegate is built lazily, so the bound method is allocated only once per client
            ' instance.
            If (Me.Print_AccountStatementOperationCompleted Is Nothing) Then
                ' AddressOf binds the callback to this client instance, so completion always
                ' reaches the handler on the same object that started the call.
                Me.Print_AccountStatementOperationCompleted = AddressOf Me.OnPrint_AccountStatementOperationCompleted
            End If
            ' This returns at once. The outcome, including any error or cancellation, is delivered
            ' only through the callback.
            Me.InvokeAsync("Print_AccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, LicTermFlag, LanguageType, DetailFlag, pwd, Scheme, Plan}, Me.Print_AccountStatementOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs when the asynchronous call finishes. It unpacks InvokeCompletedEventArgs into the
        ''' operation's own event args so handlers receive a typed result.
        ''' </summary>
        Private Sub OnPrint_AccountStatementOperationCompleted(ByVal arg As Object)
            ' If no handler is attached, nothing is raised and the result of the call is dropped
            ' without notice.
            If (Not (Me.Print_AccountStatementCompletedEvent) Is Nothing) Then
                ' InvokeAsync hands its callback an InvokeCompletedEventArgs, so this cast holds
                ' for every call started by the overload above.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is passed on even when Error is set or Cancelled is True. Reading the
                ' typed Result property in those cases throws, so handlers should check Error and
                ' Cancelled first.
                RaiseEvent Print_AccountStatementCompleted(Me, New Print_AccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Same binding settings as Print_AccountStatement. Only the SOAPAction and the operation
        ''' name differ, so the server tells the operations apart by those two values.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/INLAND_PrintAccountStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
        Public Function INLAND_PrintAccountStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal Password As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Nine arguments in parameter order. The last one goes out as an element named
            ' Password, not pwd as in the other operations, because in Wrapped style the parameter
            ' name becomes the element name.
            Dim results() As Object = Me.Invoke("INLAND_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, Password})
            ' An empty or missing element reaches here as whatever the serializer produced for
            ' results(0). The cast passes a Nothing through unchanged.
            Return CType(results(0), Byte())
        End Function

        ''' <summary>
        ''' Convenience overload that passes Nothing as userState and hands off to the overload
        ''' below.
        ''' </summary>
        Public Overloads Sub INLAND_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal Password As String)
            Me.INLAND_PrintAccountStatementAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, Password, Nothing)
        End Sub

        ''' <summary>
        ''' The callback field is checked and filled before InvokeAsync. If this order were
        ''' reversed, the first call would be started with a Nothing callback.
        ''' </summary>
        Public Overloads Sub INLAND_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal Password As String, ByVal userState As Object)
            If (Me.INLAND_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.INLAND_PrintAccountStatementOperationCompleted = AddressOf Me.OnINLAND_PrintAccountStatementOperationCompleted
            End If
            ' The argument array must match the blocking method's array element for element. Both
            ' are described by the same SOAP attributes on INLAND_PrintAccountStatement.
            Me.InvokeAsync("INLAND_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, Password}, Me.INLAND_PrintAccountStatementOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' It follows the same unpacking pattern as OnPrint_AccountStatementOperationCompleted, but
        ''' builds INLAND_PrintAccountStatementCompletedEventArgs.
        ''' </summary>
        Private Sub OnINLAND_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' The compiler-made backing field of the event is Nothing when no handler is attached.
            ' In that case the completed call is discarded.
            If (Not (Me.INLAND_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent INLAND_PrintAccountStatementCompleted(Me, New INLAND_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' SOAPAction and operation name for the Dormant operation. Its parameter list matches
        ''' INLAND_PrintAccountStatement except that the last one is named pwd.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Dormant_PrintAccountStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
        Public Function Dormant_PrintAccountStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The order is Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm,
            ' LogoFlag, pwd, matching the parameters exactly.
            Dim results() As Object = Me.Invoke("Dormant_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, pwd})
            ' results(0) is the only entry used. It holds the decoded base64Binary element.
            Return CType(results(0), Byte())
        End Function

        ''' <summary>
        ''' Passes Nothing as userState. Use the next overload to tell concurrent Dormant calls
        ''' apart in the Completed handler.
        ''' </summary>
        Public Overloads Sub Dormant_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal pwd As String)
            Me.Dormant_PrintAccountStatementAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, pwd, Nothing)
        End Sub

        ''' <summary>
        ''' A blocking call and an Async call can both be made on the same client. Only the Async
        ''' path touches the callback field.
        ''' </summary>
        Public Overloads Sub Dormant_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal pwd As String, ByVal userState As Object)
            If (Me.Dormant_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.Dormant_PrintAccountStatementOperationCompleted = AddressOf Me.OnDormant_PrintAccountStatementOperationCompleted
            End If
            ' The request body is built from the same attributes as the blocking
            ' Dormant_PrintAccountStatement, found by the name passed here.
            Me.InvokeAsync("Dormant_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, pwd}, Me.Dormant_PrintAccountStatementOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Unpacks the completion for the Dormant operation and raises its typed event.
        ''' </summary>
        Private Sub OnDormant_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' The handler check and the raise below read the event at different moments. Handlers
            ' removed in between are simply not called.
            If (Not (Me.Dormant_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState are copied as they are. The Result property of
                ' the new args decides whether the bytes can be read.
                RaiseEvent Dormant_PrintAccountStatementCompleted(Me, New Dormant_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Here RefNo is an Integer, while the other operations take a Double. The value is sent
        ''' with the type declared in this signature.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/UTISpecialSOAs_Print", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
        Public Function UTISpecialSOAs_Print(ByVal Fund As String, ByVal RefNo As Integer, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal StrBranchConfirm As String, ByVal soaname As Integer, ByVal Scheme As String, ByVal Plan As String, ByVal WarDate As String, ByVal Type As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Ten arguments. soaname is an Integer and sits sixth, after StrBranchConfirm. There
            ' is no UserName or Branch here, unlike the Double-RefNo operations.
            Dim results() As Object = Me.Invoke("UTISpecialSOAs_Print", New Object() {Fund, RefNo, ToDate, StmtFrom, StrBranchConfirm, soaname, Scheme, Plan, WarDate, Type})
            ' The result is handled the same way as in every other operation: the single decoded
            ' byte array in results(0).
            Return CType(results(0), Byte())
        End Function

        ''' <summary>
        ''' Passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub UTISpecialSOAs_PrintAsync(ByVal Fund As String, ByVal RefNo As Integer, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal StrBranchConfirm As String, ByVal soaname As Integer, ByVal Scheme As String, ByVal Plan As String, ByVal WarDate As String, ByVal Type As String)
            Me.UTISpecialSOAs_PrintAsync(Fund, RefNo, ToDate, StmtFrom, StrBranchConfirm, soaname, Scheme, Plan, WarDate, Type, Nothing)
        End Sub

        ''' <summary>
        ''' Same lazy callback setup as the other operations. RefNo stays an Integer on this path
        ''' too.
        ''' </summary>
        Public Overloads Sub UTISpecialSOAs_PrintAsync(ByVal Fund As String, ByVal RefNo As Integer, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal StrBranchConfirm As String, ByVal soaname As Integer, ByVal Scheme As String, ByVal Plan As String, ByVal WarDate As String, ByVal Type As String, ByVal userState As Object)
            If (Me.UTISpecialSOAs_PrintOperationCompleted Is Nothing) Then
                Me.UTISpecialSOAs_PrintOperationCompleted = AddressOf Me.OnUTISpecialSOAs_PrintOperationCompleted
            End If
            ' The array order here must stay identical to that in UTISpecialSOAs_Print. A swap
            ' between two String parameters, such as Scheme and Plan, would still compile but send
            ' the values under the wrong elements.
            Me.InvokeAsync("UTISpecialSOAs_Print", New Object() {Fund, RefNo, ToDate, StmtFrom, StrBranchConfirm, soaname, Scheme, Plan, WarDate, Type}, Me.UTISpecialSOAs_PrintOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Builds UTISpecialSOAs_PrintCompletedEventArgs from the untyped completion data.
        ''' </summary>
        Private Sub OnUTISpecialSOAs_PrintOperationCompleted(ByVal arg As Object)
            ' Returns without doing anything when no handler is attached.
            If (Not (Me.UTISpecialSOAs_PrintCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Result of these args reads results(0) as a Byte array, the same as the
                ' blocking method.
                RaiseEvent UTISpecialSOAs_PrintCompleted(Me, New UTISpecialSOAs_PrintCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' SOAPAction and operation name for SpecialSOAs_PrintAccountStatement. It shares the
        ''' Double RefNo with most operations but carries its own soaname and uploadFlag.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/SpecialSOAs_PrintAccountStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
        Public Function SpecialSOAs_PrintAccountStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal soaname As Integer, ByVal FlagLogo As Boolean, ByVal uploadFlag As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Ten arguments. soaname is seventh, between Branch and FlagLogo, and uploadFlag
            ' follows FlagLogo. The order comes from the parameter list, not from the server.
            Dim results() As Object = Me.Invoke("SpecialSOAs_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, soaname, FlagLogo, uploadFlag, pwd})
            ' Returns the decoded bytes from results(0).
            Return CType(results(0), Byte())
        End Function

        ''' <summary>
        ''' Passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub SpecialSOAs_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal soaname As Integer, ByVal FlagLogo As Boolean, ByVal uploadFlag As Boolean, ByVal pwd As String)
            Me.SpecialSOAs_PrintAccountStatementAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, soaname, FlagLogo, uploadFlag, pwd, Nothing)
        End Sub

        ''' <summary>
        ''' Fills the callback field on first use, then starts the call without blocking.
        ''' </summary>
        Public Overloads Sub SpecialSOAs_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal soaname As Integer, ByVal FlagLogo As Boolean, ByVal uploadFlag As Boolean, ByVal pwd As String, ByVal userState As Object)
            If (Me.SpecialSOAs_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.SpecialSOAs_PrintAccountStatementOperationCompleted = AddressOf Me.OnSpecialSOAs_PrintAccountStatementOperationCompleted
            End If
            ' Arguments in the same order as the blocking SpecialSOAs_PrintAccountStatement.
            Me.InvokeAsync("SpecialSOAs_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, soaname, FlagLogo, uploadFlag, pwd}, Me.SpecialSOAs_PrintAccountStatementOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Turns the completion into SpecialSOAs_PrintAccountStatementCompletedEventArgs for
        ''' attached handlers.
        ''' </summary>
        Private Sub OnSpecialSOAs_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' Nothing is raised when no handler is attached.
            If (Not (Me.SpecialSOAs_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState go across unchanged. The args class adds
                ' only the typed accessor.
                RaiseEvent SpecialSOAs_PrintAccountStatementCompleted(Me, New SpecialSOAs_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' SOAPAction and operation name for PANBAsed_PrintAccountStatement.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PANBAsed_PrintAccountStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
        Public Function PANBAsed_PrintAccountStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal FlagLogo As Boolean, ByVal StmtType As Integer, ByVal uploadFlag As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Ten arguments. Here FlagLogo comes before the Integer StmtType, the reverse of where
            ' soaname sits in SpecialSOAs_PrintAccountStatement, so the two arrays cannot be
            ' copied into each other.
            Dim results() As Object = Me.Invoke("PANBAsed_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, FlagLogo, StmtType, uploadFlag, pwd})
            ' Returns the decoded bytes from results(0).
            Return CType(results(0), Byte())
        End Function

        ''' <summary>
        ''' Passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub PANBAsed_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal FlagLogo As Boolean, ByVal StmtType As Integer, ByVal uploadFlag As Boolean, ByVal pwd As String)
            Me.PANBAsed_PrintAccountStatementAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, FlagLogo, StmtType, uploadFlag, pwd, Nothing)
        End Sub

        ''' <summary>
        ''' Creates the callback lazily and starts the PANBAsed call asynchronously.
        ''' </summary>
        Public Overloads Sub PANBAsed_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal FlagLogo As Boolean, ByVal StmtType As Integer, ByVal uploadFlag As Boolean, ByVal pwd As String, ByVal userState As Object)
            If (Me.PANBAsed_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.PANBAsed_PrintAccountStatementOperationCompleted = AddressOf Me.OnPANBAsed_PrintAccountStatementOperationCompleted
            End If
            ' The same ten values in the same order as the blocking method's array.
            Me.InvokeAsync("PANBAsed_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, FlagLogo, StmtType, uploadFlag, pwd}, Me.PANBAsed_PrintAccountStatementOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises PANBAsed_PrintAccountStatementCompleted with a typed args object.
        ''' </summary>
        Private Sub OnPANBAsed_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' Nothing is raised when no handler is attached.
            If (Not (Me.PANBAsed_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args keep the Results array, and their Result property reads index 0 only
                ' after the error and cancel checks.
                RaiseEvent PANBAsed_PrintAccountStatementCompleted(Me, New PANBAsed_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Takes a date range instead of an account reference. Both dates are passed as strings
        ''' exactly as the caller supplies them.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/RcinformationPrintAccountStatement_task", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
        Public Function RcinformationPrintAccountStatement_task(ByVal Fund As String, ByVal ReminderFlag As String, ByVal frmdate As String, ByVal todate As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Four String arguments, Fund, ReminderFlag, frmdate and todate. The lowercase todate
            ' becomes the element name, unlike ToDate in the other operations.
            Dim results() As Object = Me.Invoke("RcinformationPrintAccountStatement_task", New Object() {Fund, ReminderFlag, frmdate, todate})
            ' Returns the decoded bytes from results(0).
            Return CType(results(0), Byte())
        End Function

        ''' <summary>
        ''' Passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub RcinformationPrintAccountStatement_taskAsync(ByVal Fund As String, ByVal ReminderFlag As String, ByVal frmdate As String, ByVal todate As String)
            Me.RcinformationPrintAccountStatement_taskAsync(Fund, ReminderFlag, frmdate, todate, Nothing)
        End Sub

        ''' <summary>
        ''' Creates the callback lazily and starts the call without blocking.
        ''' </summary>
        Public Overloads Sub RcinformationPrintAccountStatement_taskAsync(ByVal Fund As String, ByVal ReminderFlag As String, ByVal frmdate As String, ByVal todate As String, ByVal userState As Object)
            If (Me.RcinformationPrintAccountStatement_taskOperationCompleted Is Nothing) Then
                Me.RcinformationPrintAccountStatement_taskOperationCompleted = AddressOf Me.OnRcinformationPrintAccountStatement_taskOperationCompleted
            End If
            ' The argument order must match the blocking RcinformationPrintAccountStatement_task.
            Me.InvokeAsync("RcinformationPrintAccountStatement_task", New Object() {Fund, ReminderFlag, frmdate, todate}, Me.RcinformationPrintAccountStatement_taskOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises the typed Completed event for this operation.
        ''' </summary>
        Private Sub OnRcinformationPrintAccountStatement_taskOperationCompleted(ByVal arg As Object)
            ' Nothing is raised when no handler is attached.
            If (Not (Me.RcinformationPrintAccountStatement_taskCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results go in unchanged, and reading Result applies the error and cancel checks.
                RaiseEvent RcinformationPrintAccountStatement_taskCompleted(Me, New RcinformationPrintAccountStatement_taskCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Cancels only the pending Async call started with this same userState. The cancellation
        ''' is then reported through that call's Completed event.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Only forwards to the base class. It adds no bookkeeping of its own, so the matching
            ' of userState to a pending call happens in the base protocol.
            MyBase.CancelAsync(userState)
        End Sub

        ''' <summary>
        ''' Used by the constructor and the Url setter to decide whether default credentials may be
        ''' switched on or off automatically. Nothing else in this class calls it.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A missing or empty Url is treated as not local, so default credentials are not
            ' switched on.
            If ((url Is Nothing) _
                        OrElse (url Is String.Empty)) Then
                ' No Uri is built for this input, so a missing Url can never throw here.
                Return False
            End If
            ' A URL that is not absolute makes the Uri constructor throw UriFormatException. That
            ' exception escapes from the constructor and from the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' The host match ignores case, so "LOCALHOST" also matches. Only the literal host name
            ' counts, never a loopback address.
            If ((wsUri.Port >= 1024) _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                ' Both conditions must hold. The host localhost on port 1023 returns False, and
                ' the same host on port 1024 returns True.
                Return True
            End If
            ' Any other absolute address ends here, including remote hosts and localhost on a port
            ' below 1024.
            Return False
        End Function
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>
    Public Delegate Sub Print_AccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As Print_AccountStatementCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code")>
    Public Class Print_AccountStatementCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' The untyped Results array from the finished call. Only index 0 is ever read.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Friend, so only code in this assembly, in practice
        ''' OnPrint_AccountStatementOperationCompleted, can create these args.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps the error, the cancelled flag and the userState and exposes
            ' them as Error, Cancelled and UserState.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array reference as received.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' If Error is set, this throws a TargetInvocationException that wraps it. If the
                ' call was cancelled, it throws InvalidOperationException. Either way the cast
                ' below is never reached.
                Me.RaiseExceptionIfNecessary
                ' For a successful call this is the same value the blocking Print_AccountStatement
                ' would have returned.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>
    Public Delegate Sub INLAND_PrintAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As INLAND_PrintAccountStatementCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code")>
    Public Class INLAND_PrintAccountStatementCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Results array of a finished INLAND call. Only its first element is used.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Created only inside this assembly, by the INLAND completion handler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Error, Cancelled and UserState are stored by AsyncCompletedEventArgs.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array reference as received.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' Throws for a failed or cancelled call, so handlers that read Result without
                ' checking Error will see an exception.
                Me.RaiseExceptionIfNecessary
                ' The decoded byte array of a successful INLAND call.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>
    Public Delegate Sub Dormant_PrintAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As Dormant_PrintAccountStatementCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code")>
    Public Class Dormant_PrintAccountStatementCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Results array of a finished Dormant call. Only index 0 is used.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Created only inside this assembly, by the Dormant completion handler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class holds the error, the cancelled flag and the userState.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array reference as received.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' Throws a wrapped Error, or InvalidOperationException after cancellation, before
                ' any result is read.
                Me.RaiseExceptionIfNecessary
                ' The decoded byte array of a successful Dormant call.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>
    Public Delegate Sub UTISpecialSOAs_PrintCompletedEventHandler(ByVal sender As Object, ByVal e As UTISpecialSOAs_PrintCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code")>
    Public Class UTISpecialSOAs_PrintCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Results array of a finished UTISpecialSOAs_Print call.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Created only inside this assembly, by the UTISpecialSOAs_Print completion handler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Error, Cancelled and UserState go to the base class.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array reference as received.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' Guards Result against failed and cancelled calls by throwing.
                Me.RaiseExceptionIfNecessary
                ' The decoded byte array of a successful UTISpecialSOAs_Print call.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>
    Public Delegate Sub SpecialSOAs_PrintAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As SpecialSOAs_PrintAccountStatementCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code")>
    Public Class SpecialSOAs_PrintAccountStatementCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Results array of a finished SpecialSOAs_PrintAccountStatement call.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Created only inside this assembly, by the SpecialSOAs completion handler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Error, Cancelled and UserState go to the base class.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array reference as received.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' Throws before reading if the call failed or was cancelled.
                Me.RaiseExceptionIfNecessary
                ' The decoded byte array of a successful SpecialSOAs call.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>
    Public Delegate Sub PANBAsed_PrintAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As PANBAsed_PrintAccountStatementCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code")>
    Public Class PANBAsed_PrintAccountStatementCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Results array of a finished PANBAsed_PrintAccountStatement call.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Created only inside this assembly, by the PANBAsed completion handler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Error, Cancelled and UserState go to the base class.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array reference as received.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' Throws before reading if the call failed or was cancelled.
                Me.RaiseExceptionIfNecessary
                ' The decoded byte array of a successful PANBAsed call.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>
    Public Delegate Sub RcinformationPrintAccountStatement_taskCompletedEventHandler(ByVal sender As Object, ByVal e As RcinformationPrintAccountStatement_taskCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code")>
    Public Class RcinformationPrintAccountStatement_taskCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Results array of a finished RcinformationPrintAccountStatement_task call.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Created only inside this assembly, by that operation's completion handler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Error, Cancelled and UserState go to the base class.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array reference as received.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' Throws before reading if the call failed or was cancelled.
                Me.RaiseExceptionIfNecessary
                ' The decoded byte array of a successful call, the same value the blocking
                ' RcinformationPrintAccountStatement_task returns.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class

End Namespace
