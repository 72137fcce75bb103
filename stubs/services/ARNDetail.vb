' Stands in for the ARN look-up SOAP service (EVSAVIK proxy: GetARNDetails, namespace
' http://tempuri.org/). Answers the entries of arn-register.xml that match every criterion given
' (ARN number, PAN, e-mail, mobile; an empty one matches all), or an Error element when none does.
Imports System.Web.Services
Imports System.Xml

<WebService([Namespace]:="http://tempuri.org/")>
Public Class ARNDetail
    Inherits WebService

    <WebMethod()>
    Public Function GetARNDetails(ByVal APP_USER_NAME As String, ByVal APP_PWD As String, ByVal ARN_NUMBER As String, ByVal PAN As String, ByVal EMAIL As String, ByVal MOBILE_NO As String) As XmlNode
        Dim register As New XmlDocument()
        register.Load(Server.MapPath("~/arn-register.xml"))
        Dim answer As New XmlDocument()
        answer.AppendChild(answer.CreateElement("ARNDetails"))
        For Each arn As XmlElement In register.DocumentElement.SelectNodes("ARN")
            If Matches(arn, "ARN_NUMBER", ARN_NUMBER) AndAlso Matches(arn, "PAN", PAN) AndAlso Matches(arn, "EMAIL", EMAIL) AndAlso Matches(arn, "MOBILE_NO", MOBILE_NO) Then
                answer.DocumentElement.AppendChild(answer.ImportNode(arn, True))
            End If
        Next
        If answer.DocumentElement.ChildNodes.Count = 0 Then
            answer.DocumentElement.AppendChild(answer.CreateElement("Error")).InnerText = "No ARN matches"
        End If
        Return answer.DocumentElement
    End Function

    Private Shared Function Matches(ByVal arn As XmlElement, ByVal field As String, ByVal value As String) As Boolean
        Return String.IsNullOrEmpty(value) OrElse String.Equals(arn(field).InnerText, value, StringComparison.OrdinalIgnoreCase)
    End Function
End Class
