' Stands in for the Aadhaar verification SOAP service (CheckAdharKYC proxy: validateUID, action
' urn:validateUID, with its namespaces). A 12-digit number whose Verhoeff check digit holds answers
' responseCode "000"; any other number an error code.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.Services.Description
Imports System.Xml.Serialization

<XmlType([Namespace]:="http://aadhaarvalidation.webservice.prisavo.com/xsd")>
Public Class AadhaarValidation
    Public agencyCode As String
    Public transactionId As String
    Public uid As String
End Class

<XmlType([Namespace]:="http://auaresponse.common.webservice.prisavo.com/xsd")>
Public Class AadhaarResponse
    Public responseCode As String
    Public responseDesc As String
    Public transactionId As String
End Class

<WebService(Namespace:="http://application.webservice.prisavo.com")>
Public Class AadhaarVerificationServices
    Inherits WebService

    Private Shared ReadOnly D As Integer(,) = {{0, 1, 2, 3, 4, 5, 6, 7, 8, 9}, {1, 2, 3, 4, 0, 6, 7, 8, 9, 5}, {2, 3, 4, 0, 1, 7, 8, 9, 5, 6}, {3, 4, 0, 1, 2, 8, 9, 5, 6, 7}, {4, 0, 1, 2, 3, 9, 5, 6, 7, 8}, {5, 9, 8, 7, 6, 0, 4, 3, 2, 1}, {6, 5, 9, 8, 7, 1, 0, 4, 3, 2}, {7, 6, 5, 9, 8, 2, 1, 0, 4, 3}, {8, 7, 6, 5, 9, 3, 2, 1, 0, 4}, {9, 8, 7, 6, 5, 4, 3, 2, 1, 0}}
    Private Shared ReadOnly P As Integer(,) = {{0, 1, 2, 3, 4, 5, 6, 7, 8, 9}, {1, 5, 7, 6, 2, 8, 3, 0, 9, 4}, {5, 8, 0, 3, 7, 9, 6, 1, 4, 2}, {8, 9, 1, 6, 0, 4, 3, 5, 2, 7}, {9, 4, 5, 3, 1, 2, 6, 8, 7, 0}, {4, 2, 8, 6, 5, 7, 3, 9, 0, 1}, {2, 7, 9, 3, 8, 0, 6, 4, 1, 5}, {7, 0, 4, 6, 9, 1, 3, 2, 5, 8}}

    <WebMethod, SoapDocumentMethod("urn:validateUID", RequestNamespace:="http://application.webservice.prisavo.com", ResponseNamespace:="http://application.webservice.prisavo.com", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function validateUID(ByVal aadhaarValidation As AadhaarValidation) As <XmlElement("return")> AadhaarResponse
        Dim uid As String = If(aadhaarValidation.uid, "")
        Dim answer As New AadhaarResponse With {.transactionId = aadhaarValidation.transactionId, .responseCode = "000", .responseDesc = "Success"}
        If Not Text.RegularExpressions.Regex.IsMatch(uid, "^[2-9][0-9]{11}$") Then
            answer.responseCode = "997"
            answer.responseDesc = "Invalid Aadhaar number format"
        Else
            Dim c As Integer = 0
            For i As Integer = 0 To 11
                c = D(c, P(i Mod 8, AscW(uid(11 - i)) - 48))
            Next
            If c <> 0 Then
                answer.responseCode = "998"
                answer.responseDesc = "Invalid Aadhaar number (check digit)"
            End If
        End If
        Return answer
    End Function
End Class

