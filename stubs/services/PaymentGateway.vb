' Stand-in for the payment gateways the purchase pages send the investor to, each answering with a
' self-posting form carrying "msg" to the request's return page:
' - the TechProcess gateway (the integration kit's request fields in the query, answer posted to
'   returnUrl) answers in the kit's name=value form, and keeps each answer under its rqst_token:
'   "?given=<token>" answers it (empty for a token it never gave), as the kit stand-in asks;
' - the BillDesk-style gateway (a posted "msg": merchant|customer ID|...|amount at 3|bank at 4|...|
'   additional information at 14-20|return URL|checksum) answers MerchantID|CustomerID|TxnReferenceNo|
'   BankReferenceNo|TxnAmount|BankID|BankMerchantID|TxnType|CurrencyName|ItemCode|SecurityType|
'   SecurityID|SecurityPassword|TxnDate|AuthStatus|SettlementType|AdditionalInfo1-7|ErrorStatus|
'   ErrorDescription|CheckSum, the checksum an HMAC-SHA256 (hex) of the rest keyed with the merchant's
'   key (App_Data/merchant-keys.txt).
' It answers unpaid (status 0399); "?next=paid" makes only the next answer paid (0300).
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Web

Public Class PaymentGateway
    Implements IHttpHandler

    Private Shared NextPaid As Boolean
    Private Shared ReadOnly Given As New Dictionary(Of String, String)
    Private Shared ReadOnly Lock As New Object

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim q = context.Request
        Dim paid As Boolean
        SyncLock Lock
            If q.QueryString("given") IsNot Nothing Then
                Dim gave As String = Nothing
                Given.TryGetValue(q.QueryString("given"), gave)
                context.Response.Write(gave)
                Return
            End If
            If q.QueryString("next") = "paid" Then
                NextPaid = True
                context.Response.Write("next answer: paid")
                Return
            End If
            paid = NextPaid
            NextPaid = False
        End SyncLock
        Dim txnRef = q.QueryString("merchantTxnRefNo"), amount = q.QueryString("amount"), bank = q.QueryString("bankCode"), returnUrl = q.QueryString("returnUrl")
        If returnUrl Is Nothing Then
            Dim parts = If(q("msg"), "").Split("|"c)
            If parts.Length < 22 Then
                context.Response.StatusCode = 400
                context.Response.Write("no payment request")
                Return
            End If
            Dim stamp = Now.ToString("yyMMddHHmmss")
            Dim fields As New List(Of String) From {parts(0), parts(1), "BD" & stamp, If(paid, "BR" & stamp, "NA"), parts(3), parts(4), If(paid, "BM" & stamp, "NA"),
                "01", parts(7), parts(8), parts(9), parts(10), "NA", Now.ToString("dd-MM-yyyy HH:mm:ss"), If(paid, "0300", "0399"), "NA"}
            fields.AddRange(parts.Skip(14).Take(7))
            fields.AddRange({If(paid, "NA", "ERR"), If(paid, "Transaction successful", "Payment not received")})
            fields.Add(CheckSum(parts(0), String.Join("|", fields)))
            PostBack(context, parts(parts.Length - 2), String.Join("|", fields))
            Return
        End If
        Dim token = Guid.NewGuid().ToString("N")
        Dim answer = String.Join("|", {
            "txn_status=" & If(paid, "0300", "0399"), "txn_msg=" & If(paid, "success", "failure"),
            "txn_err_msg=" & If(paid, "NA", "Payment not received"), "clnt_txn_ref=" & txnRef, "tpsl_bank_cd=" & bank,
            "tpsl_txn_id=" & If(paid, "TP" & Now.ToString("yyyyMMddHHmmss"), "NA"), "txn_amt=" & amount, "clnt_rqst_meta=NA",
            "tpsl_txn_time=" & Now.ToString("dd-MM-yyyy HH:mm:ss"), "tpsl_rfnd_id=NA", "bal_amt=NA", "rqst_token=" & token})
        SyncLock Lock
            Given(token) = answer
        End SyncLock
        PostBack(context, returnUrl, answer)
    End Sub

    ' HMAC-SHA256 (hex) of an answer keyed with the merchant's key (App_Data/merchant-keys.txt).
    Friend Shared Function CheckSum(ByVal merchant As String, ByVal answer As String) As String
        Dim key = File.ReadAllLines(HttpRuntime.AppDomainAppPath & "App_Data/merchant-keys.txt").Select(Function(l) l.Split("|"c)).FirstOrDefault(Function(k) k.Length = 2 AndAlso k(0) = merchant)
        Using hmac As New HMACSHA256(Encoding.UTF8.GetBytes(If(key Is Nothing, "", key(1))))
            Return BitConverter.ToString(hmac.ComputeHash(Encoding.UTF8.GetBytes(answer))).Replace("-", "")
        End Using
    End Function

    Private Shared Sub PostBack(ByVal context As HttpContext, ByVal returnUrl As String, ByVal answer As String)
        context.Response.Write("<html><body><form id=""pg"" method=""post"" action=""" & HttpUtility.HtmlAttributeEncode(returnUrl) & """>" &
                               "<input type=""hidden"" name=""msg"" value=""" & HttpUtility.HtmlAttributeEncode(answer) & """ /></form>" &
                               "<script type=""text/javascript"">document.getElementById('pg').submit();</script></body></html>")
    End Sub
End Class
