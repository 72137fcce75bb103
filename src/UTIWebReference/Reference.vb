Option Strict Off
Option Explicit On


Namespace UTIWebReference
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AccountStatementServiceSoap", [Namespace]:="http://tempuri.org/AcstWebService/AccountStatementService")>  _
    Public Class AccountStatementService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Sub New()
            ' The base SoapHttpClientProtocol constructor runs first, so the address assigned next
            ' replaces the one the base starts with.
            MyBase.New
            ' Each new instance takes its service address from the settings entry for this
            ' reference; calls go to whatever Url holds, which a caller can still change.
            Me.Url = Global.ValneTia.My.MySettings.Default.ValneTia_UTIWebReference_AccountStatementService
        End Sub
    End Class
End Namespace
