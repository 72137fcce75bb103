' Stands in for the KYC portal's WCF service (PrisavoKycService client, basicHttpBinding, contract
' IPrisavoKYCService): Encrypt answers the value Base64-encoded for a known application id.
Imports System.Web.Services
Imports System.Web.Services.Protocols

<WebService(Namespace:="http://tempuri.org/")>
Public Class PrisavoKYCService
    Inherits WebService

    <WebMethod, SoapDocumentMethod("http://tempuri.org/IPrisavoKYCService/Encrypt")>
    Public Function Encrypt(ByVal value As String, ByVal Appid As String, ByVal Apppwd As String, ByVal AppIden As String) As String
        If Appid <> "RMF" Then Throw New SoapException("Unknown application", SoapException.ClientFaultCode)
        Return Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(If(value, "")))
    End Function
End Class

