' Stand-in for the payment gateway's integration kit (DotNetIntegrationKit.dll, class RequestURL).
' No payment gateway is reached and nothing is marked paid here:
' - SendRequest answers the address of the stand-in gateway page named by appSettings
'   "PaymentGatewayStandIn", with the request fields in its query string (key and IV left out), or a
'   text starting "ERROR" when that setting is empty, as the kit reports failures;
' - VerifyPGResponse answers the gateway's response as it came (the stand-in does not encrypt), in the
'   pipe-separated "name=value" form the callers split, when the stand-in gateway says it gave that
'   answer (as the real kit's decryption with the merchant's key refuses any other). Any other
'   response becomes a failed answer, so a payment counts as paid only when the gateway said so.
Imports System.Configuration
Imports System.Text

Namespace DotNetIntegrationKit

    Public Class RequestURL

        ' The twelve fields the response pages read, in the order they read them.
        Private Shared ReadOnly ResponseFields As String() = {
            "txn_status", "txn_msg", "txn_err_msg", "clnt_txn_ref", "tpsl_bank_cd", "tpsl_txn_id",
            "txn_amt", "clnt_rqst_meta", "tpsl_txn_time", "tpsl_rfnd_id", "bal_amt", "rqst_token"}

        ' Any status other than the two the callers take as success (0300, 0200).
        Private Const FailedStatus As String = "0399"

        Public Function SendRequest(ByVal requestType As String, ByVal merchantCode As String,
                                    ByVal merchantTxnRefNo As String, ByVal itc As String,
                                    ByVal amount As String, ByVal currencyCode As String,
                                    ByVal referenceNo As String, ByVal returnUrl As String,
                                    ByVal tpslTxnId As String, ByVal echoField As String,
                                    ByVal shoppingCartDetails As String, ByVal txnDate As String,
                                    ByVal email As String, ByVal mobileNo As String,
                                    ByVal bankCode As String, ByVal customerName As String,
                                    ByVal optionalField1 As String, ByVal optionalField2 As String,
                                    ByVal key As String, ByVal iv As String) As String
            Dim gateway As String = ConfigurationManager.AppSettings("PaymentGatewayStandIn")
            If String.IsNullOrWhiteSpace(gateway) Then
                Return "ERROR: no payment gateway here (appSettings PaymentGatewayStandIn is not set)"
            End If

            Dim names As String() = {"requestType", "merchantCode", "merchantTxnRefNo", "itc", "amount",
                "currencyCode", "referenceNo", "returnUrl", "tpslTxnId", "echoField", "shoppingCartDetails",
                "txnDate", "email", "mobileNo", "bankCode", "customerName", "optionalField1", "optionalField2"}
            Dim values As String() = {requestType, merchantCode, merchantTxnRefNo, itc, amount,
                currencyCode, referenceNo, returnUrl, tpslTxnId, echoField, shoppingCartDetails,
                txnDate, email, mobileNo, bankCode, customerName, optionalField1, optionalField2}

            Dim url As New StringBuilder(gateway.Trim())
            Dim sep As Char = If(gateway.Contains("?"), "&"c, "?"c)
            For i As Integer = 0 To names.Length - 1
                url.Append(sep).Append(names(i)).Append("="c).Append(Uri.EscapeDataString(If(values(i), "")))
                sep = "&"c
            Next
            Return url.ToString()
        End Function

        ' Key-file form: the stand-in gateway does not encrypt, so the file is not read.
        Public Function VerifyPGResponse(ByVal response As String, ByVal keyFilePath As String) As String
            Return AsPlainResponse(response, GivenByTheGateway(response))
        End Function

        ' Key and IV form: the stand-in gateway does not encrypt, so key and IV are not used.
        Public Function VerifyPGResponse(ByVal response As String, ByVal key As String, ByVal iv As String) As String
            Return AsPlainResponse(response, GivenByTheGateway(response))
        End Function

        ' Whether the stand-in gateway gave this response (it answers "?given=<rqst_token>" with the
        ' answer it posted under that token).
        Private Shared Function GivenByTheGateway(ByVal response As String) As Boolean
            Dim gateway As String = ConfigurationManager.AppSettings("PaymentGatewayStandIn")
            Dim token As String = Text.RegularExpressions.Regex.Match(If(response, ""), "rqst_token=(\w+)").Groups(1).Value
            If String.IsNullOrWhiteSpace(gateway) OrElse token = "" Then Return False
            Using client As New Net.WebClient()
                Dim given As String = client.DownloadString(gateway.Trim() & If(gateway.Contains("?"), "&", "?") & "given=" & token)
                Return given <> "" AndAlso given = response.Trim()
            End Using
        End Function

        ' The gateway's response itself when it holds the twelve fields in order; otherwise the twelve
        ' fields rebuilt from whatever "name=value" pairs it holds ("NA" for one it lacks), failed when
        ' the gateway did not give it or it gives no status.
        Private Shared Function AsPlainResponse(ByVal response As String, ByVal fromGateway As Boolean) As String
            Dim text As String = If(response, "").Trim()
            Dim parts As String() = text.Split("|"c)
            Dim given As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Dim inOrder As Boolean = parts.Length >= ResponseFields.Length
            For i As Integer = 0 To parts.Length - 1
                Dim eq As Integer = parts(i).IndexOf("="c)
                Dim name As String = If(eq < 0, parts(i), parts(i).Substring(0, eq)).Trim()
                If i < ResponseFields.Length AndAlso
                   (eq < 0 OrElse Not String.Equals(name, ResponseFields(i), StringComparison.OrdinalIgnoreCase)) Then
                    inOrder = False
                End If
                If eq > 0 AndAlso Not given.ContainsKey(name) Then given(name) = parts(i).Substring(eq + 1)
            Next
            If inOrder AndAlso fromGateway Then Return text

            Dim failed As Boolean = Not fromGateway OrElse Not given.ContainsKey("txn_status") OrElse given("txn_status").Trim() = ""
            Dim fields As New List(Of String)
            For Each name As String In ResponseFields
                Dim value As String = Nothing
                If Not given.TryGetValue(name, value) OrElse value = "" Then value = If(name = "txn_amt", "0", "NA")
                If failed Then
                    Select Case name
                        Case "txn_status" : value = FailedStatus
                        Case "txn_msg" : value = "failure"
                        Case "txn_err_msg" : value = If(fromGateway, "response not in the expected form", "not an answer of the gateway")
                    End Select
                End If
                fields.Add(name & "=" & value)
            Next
            Return String.Join("|", fields)
        End Function

    End Class

End Namespace
