' Stands in for the eKYC partner SOAP service (checkekycNEW1 proxy: RequestToken, GenerateDataRequest),
' namespace http://tempuri.org/. The token is derived from the transaction id; a data request with
' that token, a 12-digit Aadhaar number and a PAN gets a request id, anything else "".
Imports System.Web.Services

<WebService(Namespace:="http://tempuri.org/")>
Public Class Clientsnew
    Inherits WebService

    <WebMethod>
    Public Function RequestToken(ByVal TransactionID As String, ByVal PassKey As String) As String
        If String.IsNullOrEmpty(TransactionID) OrElse String.IsNullOrEmpty(PassKey) Then Return ""
        Return "TK" & BitConverter.ToString(Security.Cryptography.MD5.Create().ComputeHash(Text.Encoding.UTF8.GetBytes(TransactionID)), 0, 4).Replace("-", "")
    End Function

    <WebMethod>
    Public Function GenerateDataRequest(ByVal UserID As String, ByVal AgencyCode As String, ByVal AgencyTransactionID As String, ByVal Aadhar As String, ByVal Pan As String, ByVal PanName As String, ByVal Mobile As String, ByVal EmailID As String, ByVal AuthType As String, ByVal EmpName As String, ByVal EmpDesig As String, ByVal EmpCode As String, ByVal EmpLoc As String, ByVal Token As String, ByVal packageName As String, ByVal activityName As String, ByVal failureActivity As String) As String
        If Token <> RequestToken(AgencyTransactionID, "x") OrElse Not Text.RegularExpressions.Regex.IsMatch(Aadhar & " " & UCase(Pan), "^[0-9]{12} [A-Z]{5}[0-9]{4}[A-Z]$") Then Return ""
        Return AgencyCode & UserID & AgencyTransactionID
    End Function
End Class

