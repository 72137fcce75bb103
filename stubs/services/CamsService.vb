' Stands in for the CAMS portfolio service (CamsService.ServicesPlatform_ASSoap.AccountStatement):
' answers the holdings of the PAN and e-mail asked for, from the data file cams-holdings.xml.
Imports System.Web.Services
Imports System.Xml

<WebService(Namespace:="http://tempuri.org/")>
Public Class CamsService
    Inherits WebService

    <WebMethod()>
    Public Function AccountStatement(ApplicationID As String, Password As String, PANEmailFlag As String, PANno As String, Email As String, AMCCode As String, FromDate As String, ToDate As String, BrokerCode As String) As XmlElement
        Dim data As New XmlDocument()
        data.Load(Server.MapPath("~/cams-holdings.xml"))
        Dim answer As XmlElement = data.CreateElement("Statement")
        For Each h As XmlElement In data.SelectNodes("//Holding")
            If h.GetAttribute("PAN") = PANno AndAlso h.GetAttribute("Email").Equals(Email, StringComparison.OrdinalIgnoreCase) Then answer.AppendChild(h.Clone())
        Next
        Return answer
    End Function
End Class
