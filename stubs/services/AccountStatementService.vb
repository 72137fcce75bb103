' Stands in for the registrar's statement SOAP service (AccountStatementService), which the proxies
' AcstWebReference, SOAArabicservice, AccountStatementService, accountstatement222, Solderelmfsoa and
' Capitalgain.AccountStatementService call: each operation answers a one-page PDF made from the request.
Imports System.IO
Imports System.Web.Services
Imports iTextSharp.text
Imports iTextSharp.text.pdf

<WebService(Namespace:="http://tempuri.org/AcstWebService/AccountStatementService")>
Public Class AccountStatementService
    Inherits WebService

    <WebMethod()>
    Public Function Print_AccountStatement(Fund As String, RefNo As Double, ToDate As String, StmtFrom As String, UserName As String, Branch As String, StrBranchConfirm As String, LogoFlag As Boolean, LicTermFlag As Boolean, LanguageType As String, DetailFlag As Boolean, pwd As String, Scheme As String, Plan As String) As Byte()
        Return Pdf("Account Statement", Fund, RefNo, "From " & ToDate, "Requested by " & UserName, If(DetailFlag, "Detailed", "Summary"))
    End Function

    <WebMethod()>
    Public Function PrintAccountStatement(Fund As String, sAcno As Double, RefNo As Double, ToDate As String, StmtFrom As Integer, UserName As String, Branch As String, StmtType As Integer, StrBranchConfirm As String, FlagLogo As Boolean) As Byte()
        Return Pdf("Account Statement", Fund, RefNo, "Folio " & sAcno, "From " & ToDate, "Requested by " & UserName)
    End Function

    <WebMethod()>
    Public Function ARABIC_PrintAccountStatement(Fund As String, sAcno As Double, RefNo As Double, ToDate As String, StmtFrom As Integer, UserName As String, Branch As String, StmtType As Integer, StrBranchConfirm As String, FlagLogo As Boolean) As Byte()
        Return Pdf("Account Statement (Arabic)", Fund, RefNo, "Folio " & sAcno, "From " & ToDate, "Requested by " & UserName)
    End Function

    <WebMethod()>
    Public Function Print_CapitalGainStatement_SOAformat(Fund As String, RefNo As Double, StmtType As Integer, FlagLogo As Boolean, SOAtype As String, pwd As String) As Byte()
        Return Pdf("Capital Gains Statement", Fund, RefNo, "Format " & SOAtype)
    End Function

    Private Shared Function Pdf(title As String, fund As String, refNo As Double, ParamArray lines() As String) As Byte()
        Using ms As New MemoryStream()
            Dim doc As New Document()
            PdfWriter.GetInstance(doc, ms)
            doc.Open()
            doc.Add(New Paragraph(title & " - fund " & fund & ", reference " & refNo))
            For Each line In lines
                doc.Add(New Paragraph(line))
            Next
            doc.Close()
            Return ms.ToArray()
        End Using
    End Function
End Class
