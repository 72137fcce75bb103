Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CheckAdharKYC
    
    ''' <summary>
    ''' The binding name and namespace must match the service description, because every operation
    ''' below is sent under them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AadhaarVerificationServicesSoap11Binding", [Namespace]:="http://application.webservice.prisavo.com")>  _
    Public Class AadhaarVerificationServices
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Holds the completion callback for checkBestFinger. Only checkBestFingerAsync writes it,
        ''' so it stays Nothing on a proxy that is used only synchronously.
        ''' </summary>
        Private checkBestFingerOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Each of the eleven operations has its own callback field, so a completion always goes
        ''' back to the handler of the operation that started it.
        ''' </summary>
        Private validatewithUIDandNameOperationCompleted As System.Threading.SendOrPostCallback
        
        Private geteKYCInfowithIRISOperationCompleted As System.Threading.SendOrPostCallback
        
        Private geteKYCInfowithOTPOperationCompleted As System.Threading.SendOrPostCallback
        
        Private validateFPOperationCompleted As System.Threading.SendOrPostCallback
        
        Private validatewithAllOperationCompleted As System.Threading.SendOrPostCallback
        
        Private validateIRISOperationCompleted As System.Threading.SendOrPostCallback
        
        Private validateOTPOperationCompleted As System.Threading.SendOrPostCallback
        
        Private validateUIDOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' geteKYCInfowithFP has its own callback even though it sends the same request element as
        ''' validateFP, so the completions of the two operations are never mixed up.
        ''' </summary>
        Private geteKYCInfowithFPOperationCompleted As System.Threading.SendOrPostCallback
        
        Private generateOTPOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False means credentials still follow the address automatically, and true means they are
        ''' fixed. The constructor and the UseDefaultCredentials setter write this flag, and only
        ''' the Url setter reads it.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The address and the starting credential mode are both settled here, before any call, so
        ''' the proxy is ready to use as soon as it is created.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' The endpoint comes from application settings and is assigned through the shadowed
            ' Url setter. MyBase.Url is still Nothing at this point, so that setter leaves
            ' credentials untouched.
            Me.Url = Global.ValneTia.My.MySettings.Default.ValneTia_CheckAdharKYC_AadhaarVerificationServices
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' This must come after the line above. The shadowed UseDefaultCredentials setter
                ' has just marked the flag as explicit, and resetting it here lets a later move of
                ' Url away from the local host turn these credentials off again.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local address, the flag is set now so that later Url changes never
                ' clear credentials the caller may rely on.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Url is shadowed so that a change of address can update UseDefaultCredentials. Code that
        ''' holds this object as the base protocol type bypasses that logic.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' This returns the base value, so the shadowed and base views of Url always read
                ' the same address.
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes to the base property, not the shadowed one, so the explicit flag
                    ' stays false and the automatic handling keeps working.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new address is stored only after the test, because the test has to read the
                ' old address from MyBase.Url. Storing it first would compare the new address with
                ' itself.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' UseDefaultCredentials is shadowed to record that the caller chose a value. Setting it
        ''' through the base type leaves the flag unchanged.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' This reads the base value, so it also shows the change that the Url setter makes
                ' directly on the base property.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any assignment counts as explicit, even false. After that, changing Url leaves
                ' the credentials as the caller set them.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each event is raised only by its operation's completion callback. Only the Async form of
        ''' an operation fires it, and the synchronous form returns its result without raising
        ''' anything.
        ''' </summary>
        Public Event checkBestFingerCompleted As checkBestFingerCompletedEventHandler
        
        Public Event validatewithUIDandNameCompleted As validatewithUIDandNameCompletedEventHandler
        
        Public Event geteKYCInfowithIRISCompleted As geteKYCInfowithIRISCompletedEventHandler
        
        Public Event geteKYCInfowithOTPCompleted As geteKYCInfowithOTPCompletedEventHandler
        
        Public Event validateFPCompleted As validateFPCompletedEventHandler
        
        Public Event validatewithAllCompleted As validatewithAllCompletedEventHandler
        
        ''' <summary>
        ''' validateIRISCompleted and geteKYCInfowithIRISCompleted use different event-args types,
        ''' in line with their different reply types.
        ''' </summary>
        Public Event validateIRISCompleted As validateIRISCompletedEventHandler
        
        Public Event validateOTPCompleted As validateOTPCompletedEventHandler
        
        Public Event validateUIDCompleted As validateUIDCompletedEventHandler
        
        Public Event geteKYCInfowithFPCompleted As geteKYCInfowithFPCompletedEventHandler
        
        ''' <summary>
        ''' Handlers run in the context captured by the Async call. On a UI thread that is the UI
        ''' thread, and with no context they may run on a pool thread.
        ''' </summary>
        Public Event generateOTPCompleted As generateOTPCompletedEventHandler
        
        ''' <summary>
        ''' The SOAP action, the namespaces and the wrapped literal style must match the service
        ''' binding, or the request is refused or its reply is not read. No element name is given
        ''' for the parameter, so it goes out under the parameter name. Renaming bioBFDRequest
        ''' therefore changes the XML that is sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:checkBestFinger", RequestNamespace:="http://application.webservice.prisavo.com", ResponseNamespace:="http://application.webservice.prisavo.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function checkBestFinger(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal bioBFDRequest As BioBFDRequest) As <System.Xml.Serialization.XmlElementAttribute("return", IsNullable:=true)> ValidateBFDResponse
            ' Invoke looks up this method by the name given, to read its SOAP attributes. The
            ' string must stay equal to the method name. SOAP faults and transport errors come
            ' back as exceptions from this call.
            Dim results() As Object = Me.Invoke("checkBestFinger", New Object() {bioBFDRequest})
            ' The single wrapped "return" element is in slot 0. It is declared nullable, so this
            ' can be Nothing, and callers must check for that before use.
            Return CType(results(0),ValidateBFDResponse)
        End Function
        
        ''' <summary>
        ''' This overload passes Nothing as userState. Concurrent calls made this way cannot be told
        ''' apart in the completed event.
        ''' </summary>
        Public Overloads Sub checkBestFingerAsync(ByVal bioBFDRequest As BioBFDRequest)
            ' This forwards to the two-argument overload, which does all the work. Both overloads
            ' share one callback field.
            Me.checkBestFingerAsync(bioBFDRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' This returns without waiting for the reply. Reusing a non-Nothing userState while an
        ''' earlier call with it is still pending is rejected by the base class.
        ''' </summary>
        Public Overloads Sub checkBestFingerAsync(ByVal bioBFDRequest As BioBFDRequest, ByVal userState As Object)
            ' The callback delegate is created once, on the first asynchronous call, and reused by
            ' every later call of this operation.
            If (Me.checkBestFingerOperationCompleted Is Nothing) Then
                ' The delegate is bound to this proxy instance, so completions are reported
                ' through this object's events.
                Me.checkBestFingerOperationCompleted = AddressOf Me.OncheckBestFingerOperationCompleted
            End If
            ' The result is not returned here. It arrives only through checkBestFingerCompleted,
            ' raised through the SynchronizationContext captured when this call started. Pass a
            ' distinct userState for each pending call, so that CancelAsync and the event handler
            ' can tell the calls apart.
            Me.InvokeAsync("checkBestFinger", New Object() {bioBFDRequest}, Me.checkBestFingerOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The base class passes an Object because SendOrPostCallback takes one. The value is the
        ''' InvokeCompletedEventArgs the base class built for the finished call.
        ''' </summary>
        Private Sub OncheckBestFingerOperationCompleted(ByVal arg As Object)
            ' checkBestFingerCompletedEvent is the event's backing delegate. With no subscriber,
            ' the outcome is dropped, including any error.
            If (Not (Me.checkBestFingerCompletedEvent) Is Nothing) Then
                ' Errors and cancellation come in these arguments rather than as thrown
                ' exceptions. Reading Result on the event arguments when Error is set or Cancelled
                ' is true raises an exception.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The whole Results array is passed on with Error, Cancelled and UserState. The
                ' handler therefore gets back the exact userState object that was given to
                ' checkBestFingerAsync.
                RaiseEvent checkBestFingerCompleted(Me, New checkBestFingerCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This follows the same pattern as checkBestFinger, with its own SOAP action. The request
        ''' element is named demoauthwithuidname after the parameter, and the reply is read as
        ''' ValidateResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:validatewithUIDandName", RequestNamespace:="http://application.webservice.prisavo.com", ResponseNamespace:="http://application.webservice.prisavo.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function validatewithUIDandName(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal demoauthwithuidname As Demoauthwithuidname) As <System.Xml.Serialization.XmlElementAttribute("return", IsNullable:=true)> ValidateResponse
            ' This blocks the calling thread until the reply arrives or the protocol's Timeout
            ' runs out. A timeout surfaces as an exception.
            Dim results() As Object = Me.Invoke("validatewithUIDandName", New Object() {demoauthwithuidname})
            ' CType of Nothing yields Nothing, so a reply whose return element is nil passes
            ' through without error.
            Return CType(results(0),ValidateResponse)
        End Function
        
        Public Overloads Sub validatewithUIDandNameAsync(ByVal demoauthwithuidname As Demoauthwithuidname)
            Me.validatewithUIDandNameAsync(demoauthwithuidname, Nothing)
        End Sub
        
        ''' <summary>
        ''' The one-argument overload only forwards here, so both overloads share
        ''' validatewithUIDandNameOperationCompleted.
        ''' </summary>
        Public Overloads Sub validatewithUIDandNameAsync(ByVal demoauthwithuidname As Demoauthwithuidname, ByVal userState As Object)
            If (Me.validatewithUIDandNameOperationCompleted Is Nothing) Then
                Me.validatewithUIDandNameOperationCompleted = AddressOf Me.OnvalidatewithUIDandNameOperationCompleted
            End If
            ' The name string must equal the synchronous method's name, because the base class
            ' reads that method's SOAP attributes to build the request.
            Me.InvokeAsync("validatewithUIDandName", New Object() {demoauthwithuidname}, Me.validatewithUIDandNameOperationCompleted, userState)
        End Sub
        
        Private Sub OnvalidatewithUIDandNameOperationCompleted(ByVal arg As Object)
            If (Not (Me.validatewithUIDandNameCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Nothing is raised when no handler is attached at completion time, so an error
                ' from this operation is seen only by code that subscribed before the call
                ' finished.
                RaiseEvent validatewithUIDandNameCompleted(Me, New validatewithUIDandNameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The eKYC operations return GeteKYCResponse. The validate operations and generateOTP all
        ''' share ValidateResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:geteKYCInfowithIRIS", RequestNamespace:="http://application.webservice.prisavo.com", ResponseNamespace:="http://application.webservice.prisavo.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function geteKYCInfowithIRIS(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal validateIRIS As ValidateIRIS) As <System.Xml.Serialization.XmlElementAttribute("return", IsNullable:=true)> GeteKYCResponse
            ' The element sent is validateIRIS, taken from the parameter name. The validateIRIS
            ' operation fixes that same name explicitly, so both send a ValidateIRIS body under
            ' one element name.
            Dim results() As Object = Me.Invoke("geteKYCInfowithIRIS", New Object() {validateIRIS})
            ' The eKYC reply type differs from the validate reply type, so this operation and
            ' validateIRIS hand back different objects for the same kind of input.
            Return CType(results(0),GeteKYCResponse)
        End Function
        
        Public Overloads Sub geteKYCInfowithIRISAsync(ByVal validateIRIS As ValidateIRIS)
            Me.geteKYCInfowithIRISAsync(validateIRIS, Nothing)
        End Sub
        
        Public Overloads Sub geteKYCInfowithIRISAsync(ByVal validateIRIS As ValidateIRIS, ByVal userState As Object)
            If (Me.geteKYCInfowithIRISOperationCompleted Is Nothing) Then
                Me.geteKYCInfowithIRISOperationCompleted = AddressOf Me.OngeteKYCInfowithIRISOperationCompleted
            End If
            ' This starts the eKYC call without blocking. Its result reaches only
            ' geteKYCInfowithIRISCompleted handlers.
            Me.InvokeAsync("geteKYCInfowithIRIS", New Object() {validateIRIS}, Me.geteKYCInfowithIRISOperationCompleted, userState)
        End Sub
        
        Private Sub OngeteKYCInfowithIRISOperationCompleted(ByVal arg As Object)
            If (Not (Me.geteKYCInfowithIRISCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent geteKYCInfowithIRISCompleted(Me, New geteKYCInfowithIRISCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:geteKYCInfowithOTP", RequestNamespace:="http://application.webservice.prisavo.com", ResponseNamespace:="http://application.webservice.prisavo.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function geteKYCInfowithOTP(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal validateOTP As ValidateOTP) As <System.Xml.Serialization.XmlElementAttribute("return", IsNullable:=true)> GeteKYCResponse
            ' As with the IRIS pair, the element name validateOTP comes from this parameter's
            ' name. It matches the name that the validateOTP operation sets explicitly.
            Dim results() As Object = Me.Invoke("geteKYCInfowithOTP", New Object() {validateOTP})
            Return CType(results(0),GeteKYCResponse)
        End Function
        
        Public Overloads Sub geteKYCInfowithOTPAsync(ByVal validateOTP As ValidateOTP)
            Me.geteKYCInfowithOTPAsync(validateOTP, Nothing)
        End Sub
        
        Public Overloads Sub geteKYCInfowithOTPAsync(ByVal validateOTP As ValidateOTP, ByVal userState As Object)
            If (Me.geteKYCInfowithOTPOperationCompleted Is Nothing) Then
                Me.geteKYCInfowithOTPOperationCompleted = AddressOf Me.OngeteKYCInfowithOTPOperationCompleted
            End If
            Me.InvokeAsync("geteKYCInfowithOTP", New Object() {validateOTP}, Me.geteKYCInfowithOTPOperationCompleted, userState)
        End Sub
        
        Private Sub OngeteKYCInfowithOTPOperationCompleted(ByVal arg As Object)
            If (Not (Me.geteKYCInfowithOTPCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent geteKYCInfowithOTPCompleted(Me, New geteKYCInfowithOTPCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The element name is fixed as "validateFP", so the parameter name can differ from it
        ''' without changing the XML that is sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:validateFP", RequestNamespace:="http://application.webservice.prisavo.com", ResponseNamespace:="http://application.webservice.prisavo.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function validateFP(<System.Xml.Serialization.XmlElementAttribute("validateFP", IsNullable:=true)> ByVal validateFP1 As ValidateFP) As <System.Xml.Serialization.XmlElementAttribute("return", IsNullable:=true)> ValidateResponse
            ' The SOAP action urn:validateFP and the wrapper element set this call apart from
            ' geteKYCInfowithFP. In Wrapped style the wrapper element defaults to the method name.
            Dim results() As Object = Me.Invoke("validateFP", New Object() {validateFP1})
            ' A SOAP fault never reaches this line, because Invoke throws first. Reaching it means
            ' a reply was read, though its value may still be Nothing.
            Return CType(results(0),ValidateResponse)
        End Function
        
        Public Overloads Sub validateFPAsync(ByVal validateFP1 As ValidateFP)
            Me.validateFPAsync(validateFP1, Nothing)
        End Sub
        
        Public Overloads Sub validateFPAsync(ByVal validateFP1 As ValidateFP, ByVal userState As Object)
            If (Me.validateFPOperationCompleted Is Nothing) Then
                Me.validateFPOperationCompleted = AddressOf Me.OnvalidateFPOperationCompleted
            End If
            ' CancelAsync also matches on userState, so keep a reference to it if the call may
            ' need cancelling.
            Me.InvokeAsync("validateFP", New Object() {validateFP1}, Me.validateFPOperationCompleted, userState)
        End Sub
        
        Private Sub OnvalidateFPOperationCompleted(ByVal arg As Object)
            If (Not (Me.validateFPCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent validateFPCompleted(Me, New validateFPCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:validatewithAll", RequestNamespace:="http://application.webservice.prisavo.com", ResponseNamespace:="http://application.webservice.prisavo.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function validatewithAll(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal demoAuthwithall As DemoAuthwithall) As <System.Xml.Serialization.XmlElementAttribute("return", IsNullable:=true)> ValidateResponse
            ' The element name demoAuthwithall comes from the parameter. XML names are
            ' case-sensitive while VB names are not, so even changing only the capitals of this
            ' parameter changes the request.
            Dim results() As Object = Me.Invoke("validatewithAll", New Object() {demoAuthwithall})
            Return CType(results(0),ValidateResponse)
        End Function
        
        Public Overloads Sub validatewithAllAsync(ByVal demoAuthwithall As DemoAuthwithall)
            Me.validatewithAllAsync(demoAuthwithall, Nothing)
        End Sub
        
        Public Overloads Sub validatewithAllAsync(ByVal demoAuthwithall As DemoAuthwithall, ByVal userState As Object)
            If (Me.validatewithAllOperationCompleted Is Nothing) Then
                Me.validatewithAllOperationCompleted = AddressOf Me.OnvalidatewithAllOperationCompleted
            End If
            Me.InvokeAsync("validatewithAll", New Object() {demoAuthwithall}, Me.validatewithAllOperationCompleted, userState)
        End Sub
        
        Private Sub OnvalidatewithAllOperationCompleted(ByVal arg As Object)
            If (Not (Me.validatewithAllCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Each completion builds a new event-args object, so a handler may keep it after
                ' it returns.
                RaiseEvent validatewithAllCompleted(Me, New validatewithAllCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:validateIRIS", RequestNamespace:="http://application.webservice.prisavo.com", ResponseNamespace:="http://application.webservice.prisavo.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function validateIRIS(<System.Xml.Serialization.XmlElementAttribute("validateIRIS", IsNullable:=true)> ByVal validateIRIS1 As ValidateIRIS) As <System.Xml.Serialization.XmlElementAttribute("return", IsNullable:=true)> ValidateResponse
            ' This has the same shape as validateFP. The element name is fixed as validateIRIS, so
            ' the parameter's suffix never reaches the wire.
            Dim results() As Object = Me.Invoke("validateIRIS", New Object() {validateIRIS1})
            Return CType(results(0),ValidateResponse)
        End Function
        
        Public Overloads Sub validateIRISAsync(ByVal validateIRIS1 As ValidateIRIS)
            Me.validateIRISAsync(validateIRIS1, Nothing)
        End Sub
        
        Public Overloads Sub validateIRISAsync(ByVal validateIRIS1 As ValidateIRIS, ByVal userState As Object)
            If (Me.validateIRISOperationCompleted Is Nothing) Then
                Me.validateIRISOperationCompleted = AddressOf Me.OnvalidateIRISOperationCompleted
            End If
            ' This uses the same name string as Invoke in validateIRIS. A typo here would fail
            ' only when the asynchronous path runs.
            Me.InvokeAsync("validateIRIS", New Object() {validateIRIS1}, Me.validateIRISOperationCompleted, userState)
        End Sub
        
        Private Sub OnvalidateIRISOperationCompleted(ByVal arg As Object)
            If (Not (Me.validateIRISCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent validateIRISCompleted(Me, New validateIRISCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:validateOTP", RequestNamespace:="http://application.webservice.prisavo.com", ResponseNamespace:="http://application.webservice.prisavo.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function validateOTP(<System.Xml.Serialization.XmlElementAttribute("validateOTP", IsNullable:=true)> ByVal validateOTP1 As ValidateOTP) As <System.Xml.Serialization.XmlElementAttribute("return", IsNullable:=true)> ValidateResponse
            ' Both operations that take ValidateOTP send it under the validateOTP element. This
            ' one returns ValidateResponse, and geteKYCInfowithOTP returns GeteKYCResponse.
            Dim results() As Object = Me.Invoke("validateOTP", New Object() {validateOTP1})
            Return CType(results(0),ValidateResponse)
        End Function
        
        Public Overloads Sub validateOTPAsync(ByVal validateOTP1 As ValidateOTP)
            Me.validateOTPAsync(validateOTP1, Nothing)
        End Sub
        
        Public Overloads Sub validateOTPAsync(ByVal validateOTP1 As ValidateOTP, ByVal userState As Object)
            If (Me.validateOTPOperationCompleted Is Nothing) Then
                Me.validateOTPOperationCompleted = AddressOf Me.OnvalidateOTPOperationCompleted
            End If
            Me.InvokeAsync("validateOTP", New Object() {validateOTP1}, Me.validateOTPOperationCompleted, userState)
        End Sub
        
        Private Sub OnvalidateOTPOperationCompleted(ByVal arg As Object)
            If (Not (Me.validateOTPCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent validateOTPCompleted(Me, New validateOTPCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:validateUID", RequestNamespace:="http://application.webservice.prisavo.com", ResponseNamespace:="http://application.webservice.prisavo.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function validateUID(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal aadhaarValidation As AadhaarValidation) As <System.Xml.Serialization.XmlElementAttribute("return", IsNullable:=true)> ValidateResponse
            ' The element aadhaarValidation is named after the parameter, which starts lower case
            ' while its type starts upper case. Only the parameter's spelling affects the request.
            Dim results() As Object = Me.Invoke("validateUID", New Object() {aadhaarValidation})
            Return CType(results(0),ValidateResponse)
        End Function
        
        Public Overloads Sub validateUIDAsync(ByVal aadhaarValidation As AadhaarValidation)
            Me.validateUIDAsync(aadhaarValidation, Nothing)
        End Sub
        
        Public Overloads Sub validateUIDAsync(ByVal aadhaarValidation As AadhaarValidation, ByVal userState As Object)
            If (Me.validateUIDOperationCompleted Is Nothing) Then
                Me.validateUIDOperationCompleted = AddressOf Me.OnvalidateUIDOperationCompleted
            End If
            ' This returns at once. Network and SOAP failures come back through
            ' validateUIDCompleted as Error rather than being thrown here.
            Me.InvokeAsync("validateUID", New Object() {aadhaarValidation}, Me.validateUIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnvalidateUIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.validateUIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent validateUIDCompleted(Me, New validateUIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This sends its request under the same "validateFP" element as validateFP, but it returns
        ''' a GeteKYCResponse rather than a ValidateResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:geteKYCInfowithFP", RequestNamespace:="http://application.webservice.prisavo.com", ResponseNamespace:="http://application.webservice.prisavo.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function geteKYCInfowithFP(<System.Xml.Serialization.XmlElementAttribute("validateFP", IsNullable:=true)> ByVal validateFP1 As ValidateFP) As <System.Xml.Serialization.XmlElementAttribute("return", IsNullable:=true)> GeteKYCResponse
            ' This and validateFP both send a ValidateFP body under the validateFP element. The
            ' server tells them apart by the SOAP action and by the wrapper element named after
            ' each method.
            Dim results() As Object = Me.Invoke("geteKYCInfowithFP", New Object() {validateFP1})
            ' The reply is cast to GeteKYCResponse to match the declared return type. Using
            ' validateFP's ValidateResponse here would throw InvalidCastException on any reply
            ' that is not Nothing.
            Return CType(results(0),GeteKYCResponse)
        End Function
        
        Public Overloads Sub geteKYCInfowithFPAsync(ByVal validateFP1 As ValidateFP)
            Me.geteKYCInfowithFPAsync(validateFP1, Nothing)
        End Sub
        
        Public Overloads Sub geteKYCInfowithFPAsync(ByVal validateFP1 As ValidateFP, ByVal userState As Object)
            If (Me.geteKYCInfowithFPOperationCompleted Is Nothing) Then
                Me.geteKYCInfowithFPOperationCompleted = AddressOf Me.OngeteKYCInfowithFPOperationCompleted
            End If
            Me.InvokeAsync("geteKYCInfowithFP", New Object() {validateFP1}, Me.geteKYCInfowithFPOperationCompleted, userState)
        End Sub
        
        Private Sub OngeteKYCInfowithFPOperationCompleted(ByVal arg As Object)
            If (Not (Me.geteKYCInfowithFPCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent geteKYCInfowithFPCompleted(Me, New geteKYCInfowithFPCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:generateOTP", RequestNamespace:="http://application.webservice.prisavo.com", ResponseNamespace:="http://application.webservice.prisavo.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function generateOTP(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal OTPGeneration As OTPGeneration) As <System.Xml.Serialization.XmlElementAttribute("return", IsNullable:=true)> ValidateResponse
            ' The parameter OTPGeneration has the same name as its type, which VB allows. The
            ' element sent is OTPGeneration, with that exact capitalization.
            Dim results() As Object = Me.Invoke("generateOTP", New Object() {OTPGeneration})
            Return CType(results(0),ValidateResponse)
        End Function
        
        Public Overloads Sub generateOTPAsync(ByVal OTPGeneration As OTPGeneration)
            Me.generateOTPAsync(OTPGeneration, Nothing)
        End Sub
        
        Public Overloads Sub generateOTPAsync(ByVal OTPGeneration As OTPGeneration, ByVal userState As Object)
            If (Me.generateOTPOperationCompleted Is Nothing) Then
                Me.generateOTPOperationCompleted = AddressOf Me.OngenerateOTPOperationCompleted
            End If
            ' This starts the OTP request without blocking. Handlers of generateOTPCompleted
            ' receive the ValidateResponse.
            Me.InvokeAsync("generateOTP", New Object() {OTPGeneration}, Me.generateOTPOperationCompleted, userState)
        End Sub
        
        Private Sub OngenerateOTPOperationCompleted(ByVal arg As Object)
            If (Not (Me.generateOTPCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' As with the other operations, the arguments are wrapped in this operation's own
                ' event-args type before the event is raised.
                RaiseEvent generateOTPCompleted(Me, New generateOTPCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This only forwards to the base class. A cancelled call still raises its completed event,
        ''' with Cancelled set to true.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' The base class matches userState against pending calls, so cancelling needs the same
            ' object that was given to the Async method.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' This decides whether an address points to a local server. It returns true only when the
        ''' host is localhost, in any letter case, and the port is 1024 or higher. The constructor
        ''' and the Url setter both depend on this rule.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A missing or empty URL counts as not local, which avoids building a Uri from it.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' Returning here, before New Uri, means a Nothing address never throws from this
                ' check.
                Return false
            End If
            ' New Uri throws UriFormatException for relative or malformed text. A bad configured
            ' address therefore fails in the constructor, and a bad value fails when assigned to
            ' Url.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            ' Every other absolute address, including localhost on a port below 1024, is treated
            ' as remote.
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub checkBestFingerCompletedEventHandler(ByVal sender As Object, ByVal e As checkBestFingerCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub validatewithUIDandNameCompletedEventHandler(ByVal sender As Object, ByVal e As validatewithUIDandNameCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub geteKYCInfowithIRISCompletedEventHandler(ByVal sender As Object, ByVal e As geteKYCInfowithIRISCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub geteKYCInfowithOTPCompletedEventHandler(ByVal sender As Object, ByVal e As geteKYCInfowithOTPCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub validateFPCompletedEventHandler(ByVal sender As Object, ByVal e As validateFPCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub validatewithAllCompletedEventHandler(ByVal sender As Object, ByVal e As validatewithAllCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub validateIRISCompletedEventHandler(ByVal sender As Object, ByVal e As validateIRISCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub validateOTPCompletedEventHandler(ByVal sender As Object, ByVal e As validateOTPCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub validateUIDCompletedEventHandler(ByVal sender As Object, ByVal e As validateUIDCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub geteKYCInfowithFPCompletedEventHandler(ByVal sender As Object, ByVal e As geteKYCInfowithFPCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
    Public Delegate Sub generateOTPCompletedEventHandler(ByVal sender As Object, ByVal e As generateOTPCompletedEventArgs)
    
End Namespace
