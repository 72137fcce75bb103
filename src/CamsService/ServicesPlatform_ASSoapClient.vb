Option Strict On
Option Explicit On

Imports System
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


Namespace CamsService
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ServicesPlatform_ASSoapClient
        Inherits System.ServiceModel.ClientBase(Of ValneTia.CamsService.ServicesPlatform_ASSoap)
        Implements ValneTia.CamsService.ServicesPlatform_ASSoap
        
        ''' <summary>
        ''' With no arguments, ClientBase takes the binding and address from the configuration
        ''' endpoint whose contract matches the ConfigurationName
        ''' "CamsService.ServicesPlatform_ASSoap" declared on the interface below.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' The endpoint's binding and settings still come from configuration, but the remoteAddress
        ''' string replaces the address configured there.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Binding and address are both supplied in code, so no configuration endpoint is needed
        ''' for this constructor.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Passes all nine strings to the channel unchanged and returns the reply body as a raw
        ''' XmlNode, so callers must read the XML themselves. Credentials travel as ordinary
        ''' parameters of each call.
        ''' </summary>
        Public Function AccountStatement(ByVal ApplicationID As String, ByVal Password As String, ByVal PANEmailFlag As String, ByVal PANno As String, ByVal Email As String, ByVal AMCCode As String, ByVal FromDate As String, ByVal ToDate As String, ByVal BrokerCode As String) As System.Xml.XmlNode Implements ValneTia.CamsService.ServicesPlatform_ASSoap.AccountStatement
            Return MyBase.Channel.AccountStatement(ApplicationID, Password, PANEmailFlag, PANno, Email, AMCCode, FromDate, ToDate, BrokerCode)
        End Function
    End Class
    
    ''' <summary>
    ''' The tempuri namespace sets the SOAP namespace for the operation's messages.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://tempuri.org/", ConfigurationName:="CamsService.ServicesPlatform_ASSoap")>  _
    Public Interface ServicesPlatform_ASSoap
        
        ''' <summary>
        ''' ReplyAction "*" accepts a reply with any action header. XmlSerializerFormat makes the
        ''' messages use XmlSerializer rather than the data contract serializer.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/AccountStatement", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function AccountStatement(ByVal ApplicationID As String, ByVal Password As String, ByVal PANEmailFlag As String, ByVal PANno As String, ByVal Email As String, ByVal AMCCode As String, ByVal FromDate As String, ByVal ToDate As String, ByVal BrokerCode As String) As System.Xml.XmlNode
    End Interface
End Namespace
