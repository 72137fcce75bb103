' Stands in for the registrar's statement SOAP service (AccountStatementService), which the proxies
' AcstWebReference, SOAArabicservice, AccountStatementService, accountstatement222, Solderelmfsoa and
' Capitalgain.AccountStatementService call: each operation prints, as a PDF, the statement request that
' the caller recorded under RefNo in the fund's registrar database (the SQL Server stand-in, appSettings
' "RegistrarDatabase"): the folio and its investor, the period, and per scheme asked for the processed
' transactions in the period with the closing units and value, or (capital gains) the redemptions in
' the period with their gain over the average purchase cost.
Imports System.Configuration
Imports System.Data
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.IO
Imports System.Web.Services
Imports iTextSharp.text
Imports iTextSharp.text.pdf

<WebService(Namespace:="http://tempuri.org/AcstWebService/AccountStatementService")>
Public Class AccountStatementService
    Inherits WebService

    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private Const Flows As String = "('Purchase', 'SIP', 'Switch In', 'Redemption', 'Switch Out')"

    <WebMethod()>
    Public Function Print_AccountStatement(Fund As String, RefNo As Double, ToDate As String, StmtFrom As String, UserName As String, Branch As String, StrBranchConfirm As String, LogoFlag As Boolean, LicTermFlag As Boolean, LanguageType As String, DetailFlag As Boolean, pwd As String, Scheme As String, Plan As String) As Byte()
        Return Statement("Account Statement", Fund, RefNo, False)
    End Function

    <WebMethod()>
    Public Function PrintAccountStatement(Fund As String, sAcno As Double, RefNo As Double, ToDate As String, StmtFrom As Integer, UserName As String, Branch As String, StmtType As Integer, StrBranchConfirm As String, FlagLogo As Boolean) As Byte()
        Return Statement("Account Statement", Fund, RefNo, False)
    End Function

    <WebMethod()>
    Public Function ARABIC_PrintAccountStatement(Fund As String, sAcno As Double, RefNo As Double, ToDate As String, StmtFrom As Integer, UserName As String, Branch As String, StmtType As Integer, StrBranchConfirm As String, FlagLogo As Boolean) As Byte()
        Return Statement("Account Statement (Arabic)", Fund, RefNo, False)
    End Function

    <WebMethod()>
    Public Function Print_CapitalGainStatement_SOAformat(Fund As String, RefNo As Double, StmtType As Integer, FlagLogo As Boolean, SOAtype As String, pwd As String) As Byte()
        Return Statement("Capital Gains Statement", Fund, RefNo, True)
    End Function

    Private Shared Function Statement(title As String, fund As String, refNo As Double, gains As Boolean) As Byte()
        Using con As New SqlConnection(ConfigurationManager.AppSettings("RegistrarDatabase"))
            Dim request As DataTable = Query(con, "SELECT r.Folio, r.Scheme, r.FromDate, r.ToDate, f.InvName, f.PAN FROM statement_requests r JOIN folios f ON f.Fund = r.Fund AND f.Acno = r.Folio " &
                                                  "WHERE CAST(r.RefNo AS REAL) = @ref AND r.Fund = @fund ORDER BY r.ReqNo", "@ref", refNo, "@fund", fund)
            If request.Rows.Count = 0 Then Throw New ArgumentException("No statement request " & refNo.ToString(Inv) & " of fund " & fund)
            Dim first As DataRow = request.Rows(0)
            Dim fromDate As Date = Date.Parse(CStr(first("FromDate")), Inv), toDate As Date = Date.Parse(CStr(first("ToDate")), Inv)
            Dim lines As New List(Of String) From {
                title & " - fund " & fund & ", reference " & refNo.ToString(Inv),
                "Folio " & CStr(first("Folio")) & " - " & CStr(first("InvName")) & " (PAN " & CStr(first("PAN")) & ")",
                "Period " & fromDate.ToString("dd-MMM-yyyy", Inv) & " to " & toDate.ToString("dd-MMM-yyyy", Inv)}
            For Each asked As DataRow In request.Rows
                Dim args As Object() = {"@fund", fund, "@folio", CStr(first("Folio")), "@scheme", CStr(asked("Scheme")), "@from", fromDate.ToString("yyyy-MM-dd", Inv), "@to", toDate.ToString("yyyy-MM-dd", Inv)}
                Dim scheme As DataRow = Query(con, "SELECT s.SchemeName, COALESCE((SELECT n.NAV FROM nav_history n WHERE n.Fund = s.Fund AND n.Scheme = s.Scheme AND n.Plan = s.Plan AND n.Opt = s.Opt AND n.NAVDate <= @to ORDER BY n.NAVDate DESC LIMIT 1), s.NAV) AS NAV, " &
                                                  "(SELECT IFNULL(SUM(CASE WHEN t.TrType IN ('Redemption', 'Switch Out') THEN -t.Units ELSE t.Units END), 0) FROM transactions t " &
                                                  " WHERE t.Fund = s.Fund AND t.Acno = @folio AND t.Scheme = s.Scheme AND t.Status = 'Processed' AND t.TrDate <= @to AND t.TrType IN " & Flows & ") AS Units " &
                                                  "FROM schemes s WHERE s.Fund = @fund AND s.Scheme = @scheme LIMIT 1", args).Rows(0)
                lines.Add(CStr(scheme("SchemeName")))
                Dim gain As Double = 0
                For Each t As DataRow In Query(con, "SELECT t.TrDate, t.TrType, t.Amount, t.Units, t.NAV, (SELECT SUM(p.Amount) / SUM(p.Units) FROM transactions p WHERE p.Fund = t.Fund AND p.Acno = t.Acno AND p.Scheme = t.Scheme " &
                                                    " AND p.Status = 'Processed' AND p.TrType IN ('Purchase', 'SIP', 'Switch In') AND p.TrDate <= t.TrDate) AS CostPerUnit FROM transactions t " &
                                                    "WHERE t.Fund = @fund AND t.Acno = @folio AND t.Scheme = @scheme AND t.Status = 'Processed' AND t.TrDate BETWEEN @from AND @to AND t.TrType IN " & Flows & " ORDER BY t.TrDate, t.Ihno", args).Rows
                    Dim line As String = CStr(t("TrDate")) & " " & CStr(t("TrType")) & ": "
                    If Not gains Then
                        lines.Add(line & CDbl(t("Amount")).ToString("0.00", Inv) & " at NAV " & CDbl(t("NAV")).ToString("0.0000", Inv) & ", " & CDbl(t("Units")).ToString("0.0000", Inv) & " units")
                    ElseIf CStr(t("TrType")) = "Redemption" OrElse CStr(t("TrType")) = "Switch Out" Then
                        Dim cost As Double = Math.Round(CDbl(t("Units")) * CDbl(t("CostPerUnit")), 2)
                        gain += CDbl(t("Amount")) - cost
                        lines.Add(line & CDbl(t("Units")).ToString("0.0000", Inv) & " units for " & CDbl(t("Amount")).ToString("0.00", Inv) & ", cost " & cost.ToString("0.00", Inv) & ", gain " & (CDbl(t("Amount")) - cost).ToString("0.00", Inv))
                    End If
                Next
                If gains Then
                    lines.Add("Capital gain in the period: " & gain.ToString("0.00", Inv))
                Else
                    lines.Add("Closing balance " & CDbl(scheme("Units")).ToString("0.0000", Inv) & " units, value " & (CDbl(scheme("Units")) * CDbl(scheme("NAV"))).ToString("0.00", Inv) & " at NAV " & CDbl(scheme("NAV")).ToString("0.0000", Inv))
                End If
            Next
            Return Pdf(lines)
        End Using
    End Function

    Private Shared Function Query(con As SqlConnection, sql As String, ParamArray namesAndValues() As Object) As DataTable
        Dim table As New DataTable
        Using da As New SqlDataAdapter(sql, con)
            For i As Integer = 0 To namesAndValues.Length - 2 Step 2
                da.SelectCommand.Parameters.AddWithValue(CStr(namesAndValues(i)), namesAndValues(i + 1))
            Next
            da.Fill(table)
        End Using
        Return table
    End Function

    Private Shared Function Pdf(lines As List(Of String)) As Byte()
        Using ms As New MemoryStream()
            Dim doc As New Document()
            PdfWriter.GetInstance(doc, ms)
            doc.Open()
            For Each line In lines
                doc.Add(New Paragraph(line))
            Next
            doc.Close()
            Return ms.ToArray()
        End Using
    End Function
End Class
