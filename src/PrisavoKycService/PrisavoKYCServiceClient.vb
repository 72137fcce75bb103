Option Strict On
Option Explicit On


Namespace PrisavoKycService
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class PrisavoKYCServiceClient
        Inherits System.ServiceModel.ClientBase(Of ValneTia.PrisavoKycService.IPrisavoKYCService)
        Implements ValneTia.PrisavoKycService.IPrisavoKYCService
        
        ''' <summary>
        ''' ClientBase finds the binding and address in the configuration endpoint matched to the
        ''' "PrisavoKycService.IPrisavoKYCService" ConfigurationName.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' The named endpoint supplies the binding, and this string overrides its configured
        ''' address.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' The binding and address are given directly, so no configuration entry is read.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Takes no data and returns none, but because the contract declares a ReplyAction the call
        ''' still waits for the service's reply before returning.
        ''' </summary>
        Public Sub DoWork() Implements ValneTia.PrisavoKycService.IPrisavoKYCService.DoWork
            MyBase.Channel.DoWork
        End Sub
        
        ''' <summary>
        ''' Sends the PAN together with the same three application values that Encrypt takes. The
        ''' string result is returned unparsed, so its format is fixed by the service, not by this
        ''' client.
        ''' </summary>
        Public Function ValidatePAN(ByVal pan As String, ByVal Appid As String, ByVal Apppwd As String, ByVal AppIden As String) As String Implements ValneTia.PrisavoKycService.IPrisavoKYCService.ValidatePAN
            Return MyBase.Channel.ValidatePAN(pan, Appid, Apppwd, AppIden)
        End Function
        
        ''' <summary>
        ''' The value is encrypted by the remote service, not locally, so each call needs a working
        ''' endpoint and the same three application values that ValidatePAN takes.
        ''' </summary>
        Public Function Encrypt(ByVal value As String, ByVal Appid As String, ByVal Apppwd As String, ByVal AppIden As String) As String Implements ValneTia.PrisavoKycService.IPrisavoKYCService.Encrypt
            Return MyBase.Channel.Encrypt(value, Appid, Apppwd, AppIden)
        End Function
    End Class
    
    ''' <summary>
    ''' Unlike the CAMS contract, this interface has no XmlSerializerFormat, so its messages use
    ''' WCF's default data contract serializer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://tempuri.org/", ConfigurationName:="PrisavoKycService.IPrisavoKYCService")>  _
    Public Interface IPrisavoKYCService
        
        ''' <summary>
        ''' Every Action and ReplyAction here is built from the namespace, the contract name and the
        ''' operation name, with "Response" added for the reply.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IPrisavoKYCService/DoWork", ReplyAction:="http://tempuri.org/IPrisavoKYCService/DoWorkResponse")>  _
        Sub DoWork()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IPrisavoKYCService/ValidatePAN", ReplyAction:="http://tempuri.org/IPrisavoKYCService/ValidatePANResponse")>  _
        Function ValidatePAN(ByVal pan As String, ByVal Appid As String, ByVal Apppwd As String, ByVal AppIden As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IPrisavoKYCService/Encrypt", ReplyAction:="http://tempuri.org/IPrisavoKYCService/EncryptResponse")>  _
        Function Encrypt(ByVal value As String, ByVal Appid As String, ByVal Apppwd As String, ByVal AppIden As String) As String
    End Interface
End Namespace
