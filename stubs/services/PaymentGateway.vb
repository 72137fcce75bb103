' Stand-in for the payment gateways the purchase pages send the investor to: the TechProcess gateway
' (the integration kit's request fields in the query, answer posted to returnUrl) and the BillDesk-style
' gateway (a posted "msg": merchant|customer ref|...|amount at 3|bank at 4|...|return URL|checksum).
' Either answers with a self-posting form carrying "msg" in the kit's name=value form. It answers
' unpaid (status 0399); "?next=paid" makes only the next answer paid (0300). It keeps each answer under
' its rqst_token: "?given=<token>" answers it (empty for a token it never gave), as the kit stand-in asks.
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
            If parts.Length < 6 Then
                context.Response.StatusCode = 400
                context.Response.Write("no payment request")
                Return
            End If
            txnRef = parts(1) : amount = parts(3) : bank = parts(4) : returnUrl = parts(parts.Length - 2)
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
        context.Response.Write("<html><body><form id=""pg"" method=""post"" action=""" & HttpUtility.HtmlAttributeEncode(returnUrl) & """>" &
                               "<input type=""hidden"" name=""msg"" value=""" & HttpUtility.HtmlAttributeEncode(answer) & """ /></form>" &
                               "<script type=""text/javascript"">document.getElementById('pg').submit();</script></body></html>")
    End Sub
End Class
