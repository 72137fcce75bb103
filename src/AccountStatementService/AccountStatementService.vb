' Wraps a SOAP web service that returns account statements as byte arrays, with seven operations
' that each come in a blocking form and an event-based asynchronous form. Each blocking method
' packs its arguments into an object array in wire order, calls the base Invoke, and casts the
' first result to Byte(). Each async method creates a SendOrPostCallback the first time it is
' needed and keeps it in a field for that operation, then starts InvokeAsync with it. That
' callback raises the matching Completed event when a handler is attached. The endpoint comes from
' application settings, and Url and UseDefaultCredentials are shadowed so that a flag records
' whether the caller chose the credentials, letting a move away from a localhost endpoint drop
' default credentials only when they were switched on automatically.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace AccountStatementService
    
    ''' <summary>
    ''' The binding name and namespace in these attributes must match the service description,
    ''' because the SOAP actions and wrapped request elements of the operations below are built
    ''' under that same namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AccountStatementServiceSoap", [Namespace]:="http://tempuri.org/AcstWebService/AccountStatementService")>  _
    Public Class AccountStatementService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for the Print_AccountStatement async call. It stays Nothing until
        ''' the first async call and is then reused for every later one on this instance. Each of
        ''' the seven callback fields here follows this pattern for its own operation.
        ''' </summary>
        Private Print_AccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        Private INLAND_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Dormant_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UTISpecialSOAs_PrintOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SpecialSOAs_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PANBAsed_PrintAccountStatementOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The last of the per-operation callback fields. Keeping one field per operation lets each
        ''' completion raise only its own event, even when different kinds of call are pending on
        ''' one proxy at the same time.
        ''' </summary>
        Private RcinformationPrintAccountStatement_taskOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the caller has assigned UseDefaultCredentials, or when the constructor found a
        ''' non-local endpoint. False only while default credentials were switched on automatically
        ''' for a local endpoint. The Url setter reads it to decide whether it may undo that
        ''' automatic choice.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Assigns through the shadowed Url setter rather than MyBase.Url, so the credential
            ' check also runs on this first assignment of the endpoint from settings.
            Me.Url = My.MySettings.Default.ValneTia_AccountStatementService_AccountStatementService
            ' A localhost endpoint on port 1024 or above gets default credentials automatically.
            ' For example, a settings value of localhost:8080 takes this branch, while localhost
            ' with no port (port 80) goes to the Else branch.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' This must come after the assignment above, because the shadowed
                ' UseDefaultCredentials setter has just set the flag to True. Resetting it here
                ' marks the credentials as automatic, so a later Url change may turn them off
                ' again.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any other endpoint the credentials are left at the base default. The flag is
                ' set so that the Url setter never changes them afterwards.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that changing the endpoint can revoke default credentials that
        ''' were granted automatically. Code that holds this object through a SoapHttpClientProtocol
        ''' reference reaches the base property instead and skips this logic.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the old endpoint is local, the credentials were
                ' set automatically, and the new endpoint is not local. For example, moving from
                ' localhost:8080 to a remote host on port 80 turns default credentials off, while
                ' moving between two local ports of 1024 or above keeps them on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes to MyBase directly so the flag stays False. Going through the
                    ' shadowed setter would mark the credentials as explicit and block this rule
                    ' for every later Url change.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The old endpoint is read by the check above before this assignment, so the
                ' comparison is always between the previous value and the new one.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadowed so that any assignment by a caller is recorded as explicit. After that, the Url
        ''' setter leaves the credential setting alone.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Apart from the constructor, nothing in this class sets the flag back to False.
                ' So after any explicit assignment, whether True or False, no Url change alters
                ' the credentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event Print_AccountStatementCompleted As Print_AccountStatementCompletedEventHandler
        
        '''<remarks/>
        Public Event INLAND_PrintAccountStatementCompleted As INLAND_PrintAccountStatementCompletedEventHandler
        
        '''<remarks/>
        Public Event Dormant_PrintAccountStatementCompleted As Dormant_PrintAccountStatementCompletedEventHandler
        
        '''<remarks/>
        Public Event UTISpecialSOAs_PrintCompleted As UTISpecialSOAs_PrintCompletedEventHandler
        
        '''<remarks/>
        Public Event SpecialSOAs_PrintAccountStatementCompleted As SpecialSOAs_PrintAccountStatementCompletedEventHandler
        
        '''<remarks/>
        Public Event PANBAsed_PrintAccountStatementCompleted As PANBAsed_PrintAccountStatementCompletedEventHandler
        
        '''<remarks/>
        Public Event RcinformationPrintAccountStatement_taskCompleted As RcinformationPrintAccountStatement_taskCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Print_AccountStatement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Print_AccountStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal LicTermFlag As Boolean, ByVal LanguageType As Integer, ByVal DetailFlag As Boolean, ByVal pwd As String, ByVal Scheme As String, ByVal Plan As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Blocking call. The fourteen arguments go into the request in this array order, which
            ' must match the server operation's parameter order. Invoke sends the request, waits
            ' for the reply, and returns the response values as an object array, or throws when
            ' the server returns a SOAP fault.
            Dim results() As Object = Me.Invoke("Print_AccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, LicTermFlag, LanguageType, DetailFlag, pwd, Scheme, Plan})
            ' Element 0 holds the operation's return value, decoded from base64 into bytes. If
            ' that value is Nothing, CType yields Nothing, so callers must check for it before
            ' reading the length.
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub Print_AccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal LicTermFlag As Boolean, ByVal LanguageType As Integer, ByVal DetailFlag As Boolean, ByVal pwd As String, ByVal Scheme As String, ByVal Plan As String)
            ' Passes Nothing as userState, so this call cannot be singled out later through
            ' CancelAsync or through the user state of the Completed event.
            Me.Print_AccountStatementAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, LicTermFlag, LanguageType, DetailFlag, pwd, Scheme, Plan, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub Print_AccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal LicTermFlag As Boolean, ByVal LanguageType As Integer, ByVal DetailFlag As Boolean, ByVal pwd As String, ByVal Scheme As String, ByVal Plan As String, ByVal userState As Object)
            ' The delegate is created once, on first use, and kept in the field so that later
            ' calls reuse it instead of allocating a new one each time.
            If (Me.Print_AccountStatementOperationCompleted Is Nothing) Then
                Me.Print_AccountStatementOperationCompleted = AddressOf Me.OnPrint_AccountStatementOperationCompleted
            End If
            ' Returns at once. The same fourteen arguments as the blocking form are sent in the
            ' background, and the cached callback runs when the response, a fault or a
            ' cancellation arrives.
            Me.InvokeAsync("Print_AccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, LicTermFlag, LanguageType, DetailFlag, pwd, Scheme, Plan}, Me.Print_AccountStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnPrint_AccountStatementOperationCompleted(ByVal arg As Object)
            ' Reads the hidden backing field that Visual Basic creates for the event (the event
            ' name plus Event). If no handler is attached, the finished call is dropped, including
            ' any error it carries.
            If (Not (Me.Print_AccountStatementCompletedEvent) Is Nothing) Then
                ' This callback is only passed to InvokeAsync, which hands it an
                ' InvokeCompletedEventArgs, so the cast holds for calls started by the async
                ' methods above.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are forwarded unchanged. Handlers should
                ' check Error and Cancelled before they read the statement bytes from the result.
                RaiseEvent Print_AccountStatementCompleted(Me, New Print_AccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/INLAND_PrintAccountStateme"& _ 
            "nt", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function INLAND_PrintAccountStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal Password As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Takes nine arguments. It has no scheme, plan, language or detail options and names
            ' its last argument Password rather than pwd. As with the other operations, the array
            ' order is the order sent to the server.
            Dim results() As Object = Me.Invoke("INLAND_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, Password})
            ' Unpacks the reply the same way as the other operations, taking the first element and
            ' casting it to Byte().
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub INLAND_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal Password As String)
            ' Forwards to the overload below with a Nothing user state.
            Me.INLAND_PrintAccountStatementAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, Password, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub INLAND_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal Password As String, ByVal userState As Object)
            ' Uses its own callback field, so completions of this operation raise only the INLAND
            ' event, even when other kinds of call are pending on the same instance.
            If (Me.INLAND_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.INLAND_PrintAccountStatementOperationCompleted = AddressOf Me.OnINLAND_PrintAccountStatementOperationCompleted
            End If
            ' Sends the nine arguments in the same order as the blocking
            ' INLAND_PrintAccountStatement.
            Me.InvokeAsync("INLAND_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, Password}, Me.INLAND_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnINLAND_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' Dispatches the same way as the other completion handlers. When there is no
            ' subscriber, the finished call is ignored.
            If (Not (Me.INLAND_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent INLAND_PrintAccountStatementCompleted(Me, New INLAND_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/Dormant_PrintAccountStatem"& _ 
            "ent", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Dormant_PrintAccountStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Takes the same nine arguments in the same order as INLAND_PrintAccountStatement and
            ' differs only in the operation name sent to the server, so both argument lists must
            ' be changed together if the server changes them.
            Dim results() As Object = Me.Invoke("Dormant_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, pwd})
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub Dormant_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal pwd As String)
            ' Forwards to the overload below with a Nothing user state.
            Me.Dormant_PrintAccountStatementAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, pwd, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub Dormant_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal StrBranchConfirm As String, ByVal LogoFlag As Boolean, ByVal pwd As String, ByVal userState As Object)
            ' Creates the Dormant callback on first use and reuses it for every later call on this
            ' instance.
            If (Me.Dormant_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.Dormant_PrintAccountStatementOperationCompleted = AddressOf Me.OnDormant_PrintAccountStatementOperationCompleted
            End If
            ' The arguments must stay in the same order as in the blocking
            ' Dormant_PrintAccountStatement above.
            Me.InvokeAsync("Dormant_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, StrBranchConfirm, LogoFlag, pwd}, Me.Dormant_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnDormant_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' Raises the Dormant completion event only when a handler is attached. Otherwise the
            ' outcome, including any error, is dropped.
            If (Not (Me.Dormant_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Dormant_PrintAccountStatementCompleted(Me, New Dormant_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/UTISpecialSOAs_Print", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UTISpecialSOAs_Print(ByVal Fund As String, ByVal RefNo As Integer, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal StrBranchConfirm As String, ByVal soaname As Integer, ByVal Scheme As String, ByVal Plan As String, ByVal WarDate As String, ByVal Type As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' RefNo is Integer here, not Double as in the other statement calls, so a caller
            ' converting from a Double must keep the value within Int32 range. This operation has
            ' no user name or branch argument and adds a WarDate and a Type string.
            Dim results() As Object = Me.Invoke("UTISpecialSOAs_Print", New Object() {Fund, RefNo, ToDate, StmtFrom, StrBranchConfirm, soaname, Scheme, Plan, WarDate, Type})
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub UTISpecialSOAs_PrintAsync(ByVal Fund As String, ByVal RefNo As Integer, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal StrBranchConfirm As String, ByVal soaname As Integer, ByVal Scheme As String, ByVal Plan As String, ByVal WarDate As String, ByVal Type As String)
            ' Forwards to the overload below with a Nothing user state.
            Me.UTISpecialSOAs_PrintAsync(Fund, RefNo, ToDate, StmtFrom, StrBranchConfirm, soaname, Scheme, Plan, WarDate, Type, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UTISpecialSOAs_PrintAsync(ByVal Fund As String, ByVal RefNo As Integer, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal StrBranchConfirm As String, ByVal soaname As Integer, ByVal Scheme As String, ByVal Plan As String, ByVal WarDate As String, ByVal Type As String, ByVal userState As Object)
            ' Creates the callback on first use and keeps it for later calls.
            If (Me.UTISpecialSOAs_PrintOperationCompleted Is Nothing) Then
                Me.UTISpecialSOAs_PrintOperationCompleted = AddressOf Me.OnUTISpecialSOAs_PrintOperationCompleted
            End If
            ' Sends ten arguments, with RefNo boxed as an Integer, matching the blocking form.
            Me.InvokeAsync("UTISpecialSOAs_Print", New Object() {Fund, RefNo, ToDate, StmtFrom, StrBranchConfirm, soaname, Scheme, Plan, WarDate, Type}, Me.UTISpecialSOAs_PrintOperationCompleted, userState)
        End Sub
        
        Private Sub OnUTISpecialSOAs_PrintOperationCompleted(ByVal arg As Object)
            ' Raises UTISpecialSOAs_PrintCompleted with the unchanged results, error, cancellation
            ' flag and user state when a handler is attached.
            If (Not (Me.UTISpecialSOAs_PrintCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UTISpecialSOAs_PrintCompleted(Me, New UTISpecialSOAs_PrintCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/SpecialSOAs_PrintAccountSta"& _ 
            "tement", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SpecialSOAs_PrintAccountStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal soaname As Integer, ByVal FlagLogo As Boolean, ByVal uploadFlag As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Takes ten arguments in all. soaname is an Integer code, and FlagLogo and uploadFlag
            ' are the two flags; here the logo flag sits after soaname instead of after the branch
            ' confirmation used by the first three operations.
            Dim results() As Object = Me.Invoke("SpecialSOAs_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, soaname, FlagLogo, uploadFlag, pwd})
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub SpecialSOAs_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal soaname As Integer, ByVal FlagLogo As Boolean, ByVal uploadFlag As Boolean, ByVal pwd As String)
            ' Forwards to the overload below with a Nothing user state.
            Me.SpecialSOAs_PrintAccountStatementAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, soaname, FlagLogo, uploadFlag, pwd, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SpecialSOAs_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal soaname As Integer, ByVal FlagLogo As Boolean, ByVal uploadFlag As Boolean, ByVal pwd As String, ByVal userState As Object)
            ' Creates the callback on first use and keeps it for later calls.
            If (Me.SpecialSOAs_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.SpecialSOAs_PrintAccountStatementOperationCompleted = AddressOf Me.OnSpecialSOAs_PrintAccountStatementOperationCompleted
            End If
            ' The argument order must match the blocking SpecialSOAs_PrintAccountStatement above.
            Me.InvokeAsync("SpecialSOAs_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, soaname, FlagLogo, uploadFlag, pwd}, Me.SpecialSOAs_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnSpecialSOAs_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' Dispatches to SpecialSOAs_PrintAccountStatementCompleted only when a handler is
            ' attached.
            If (Not (Me.SpecialSOAs_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SpecialSOAs_PrintAccountStatementCompleted(Me, New SpecialSOAs_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/PANBAsed_PrintAccountStatem"& _ 
            "ent", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PANBAsed_PrintAccountStatement(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal FlagLogo As Boolean, ByVal StmtType As Integer, ByVal uploadFlag As Boolean, ByVal pwd As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Has the same ten-argument shape as SpecialSOAs_PrintAccountStatement, but StmtType
            ' takes the place of soaname and comes after FlagLogo. The two argument orders are
            ' therefore not interchangeable, even though the types line up except for that swap.
            Dim results() As Object = Me.Invoke("PANBAsed_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, FlagLogo, StmtType, uploadFlag, pwd})
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub PANBAsed_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal FlagLogo As Boolean, ByVal StmtType As Integer, ByVal uploadFlag As Boolean, ByVal pwd As String)
            ' Forwards to the overload below with a Nothing user state.
            Me.PANBAsed_PrintAccountStatementAsync(Fund, RefNo, ToDate, StmtFrom, UserName, Branch, FlagLogo, StmtType, uploadFlag, pwd, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub PANBAsed_PrintAccountStatementAsync(ByVal Fund As String, ByVal RefNo As Double, ByVal ToDate As String, ByVal StmtFrom As Integer, ByVal UserName As String, ByVal Branch As String, ByVal FlagLogo As Boolean, ByVal StmtType As Integer, ByVal uploadFlag As Boolean, ByVal pwd As String, ByVal userState As Object)
            ' Creates the callback on first use and keeps it for later calls.
            If (Me.PANBAsed_PrintAccountStatementOperationCompleted Is Nothing) Then
                Me.PANBAsed_PrintAccountStatementOperationCompleted = AddressOf Me.OnPANBAsed_PrintAccountStatementOperationCompleted
            End If
            ' Sends the ten arguments with StmtType after FlagLogo, as in the blocking form.
            Me.InvokeAsync("PANBAsed_PrintAccountStatement", New Object() {Fund, RefNo, ToDate, StmtFrom, UserName, Branch, FlagLogo, StmtType, uploadFlag, pwd}, Me.PANBAsed_PrintAccountStatementOperationCompleted, userState)
        End Sub
        
        Private Sub OnPANBAsed_PrintAccountStatementOperationCompleted(ByVal arg As Object)
            ' Raises PANBAsed_PrintAccountStatementCompleted only when a handler is attached.
            If (Not (Me.PANBAsed_PrintAccountStatementCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PANBAsed_PrintAccountStatementCompleted(Me, New PANBAsed_PrintAccountStatementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AcstWebService/AccountStatementService/RcinformationPrintAccountSta"& _ 
            "tement_task", RequestNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", ResponseNamespace:="http://tempuri.org/AcstWebService/AccountStatementService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RcinformationPrintAccountStatement_task(ByVal Fund As String, ByVal ReminderFlag As String, ByVal frmdate As String, ByVal todate As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The only operation with no reference number, user name or branch. It takes a fund, a
            ' flag string and a date range, all sent as strings without any parsing or checking on
            ' this side.
            Dim results() As Object = Me.Invoke("RcinformationPrintAccountStatement_task", New Object() {Fund, ReminderFlag, frmdate, todate})
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub RcinformationPrintAccountStatement_taskAsync(ByVal Fund As String, ByVal ReminderFlag As String, ByVal frmdate As String, ByVal todate As String)
            ' Forwards to the overload below with a Nothing user state.
            Me.RcinformationPrintAccountStatement_taskAsync(Fund, ReminderFlag, frmdate, todate, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RcinformationPrintAccountStatement_taskAsync(ByVal Fund As String, ByVal ReminderFlag As String, ByVal frmdate As String, ByVal todate As String, ByVal userState As Object)
            ' Creates the callback on first use and keeps it for later calls.
            If (Me.RcinformationPrintAccountStatement_taskOperationCompleted Is Nothing) Then
                Me.RcinformationPrintAccountStatement_taskOperationCompleted = AddressOf Me.OnRcinformationPrintAccountStatement_taskOperationCompleted
            End If
            ' Sends the four strings in the order fund, flag, from date, to date.
            Me.InvokeAsync("RcinformationPrintAccountStatement_task", New Object() {Fund, ReminderFlag, frmdate, todate}, Me.RcinformationPrintAccountStatement_taskOperationCompleted, userState)
        End Sub
        
        Private Sub OnRcinformationPrintAccountStatement_taskOperationCompleted(ByVal arg As Object)
            ' Raises RcinformationPrintAccountStatement_taskCompleted only when a handler is
            ' attached.
            If (Not (Me.RcinformationPrintAccountStatement_taskCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RcinformationPrintAccountStatement_taskCompleted(Me, New RcinformationPrintAccountStatement_taskCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending asynchronous call that was started with this userState. Calls
            ' started through the overloads without a userState were given Nothing, so they cannot
            ' be told apart from each other here.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether the automatic default-credential rule applies. It returns True only for
        ''' an absolute URI whose host is localhost, compared without regard to case, on a port of
        ''' 1024 or above.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A Nothing url returns False before the Uri constructor is reached.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' The Uri constructor needs an absolute URI. A relative or malformed string throws
            ' here, and that exception surfaces from the constructor or from the Url setter that
            ' called this method.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            ' Any other host, or a port below 1024, falls through to False, so default credentials
            ' are left untouched.
            Return false
        End Function
    End Class
    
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
    
End Namespace
