' Stands in for the KRA's SOAP PAN search (CheckKRA proxy: SinglePanSearch with the UserCredential
' header), namespace http://tempuri.org/. A registered PAN gets its KRA and status as XML, any other
' PAN the service's "not registered" sentence.
Imports System.Web.Services
Imports System.Web.Services.Protocols

''' <summary>The PANs the KRA knows: PAN -> KRA, status code, status text.</summary>
Public Module KraRegister
    Public ReadOnly Registered As New Dictionary(Of String, String()) From {
        {"ABCPK1234F", {"CVL", "07", "KYC REGISTERED"}},
        {"ABCPI5678K", {"NDML", "02", "KYC VALIDATED"}}}
End Module

<Xml.Serialization.XmlRoot("UserCredential", Namespace:="http://tempuri.org/")>
Public Class KraCredential
    Inherits SoapHeader
    Public Username As String
    Public Password As String
End Class

<WebService(Namespace:="http://tempuri.org/")>
Public Class CheckKRA
    Inherits WebService

    Public UserCredentialValue As KraCredential

    <WebMethod, SoapHeader("UserCredentialValue")>
    Public Function SinglePanSearch(ByVal PanNumber As String, ByVal UserName As String, ByVal POSCode As String) As String
        If UserCredentialValue Is Nothing OrElse String.IsNullOrEmpty(UserCredentialValue.Username) Then
            Throw New SoapException("UserCredential header missing", SoapException.ClientFaultCode)
        End If
        Dim kra As String() = Nothing
        If Not KraRegister.Registered.TryGetValue(UCase(Trim(PanNumber)), kra) Then Return "Pan Number Not Registered With Any KRA"
        Return "<KRAData><PAN><PanNo>" & UCase(Trim(PanNumber)) & "</PanNo><KRA>" & kra(0) & "</KRA><Status>" & kra(2) & "</Status></PAN></KRAData>"
    End Function
End Class

