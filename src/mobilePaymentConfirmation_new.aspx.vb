Imports System.Data.SqlClient

''' <summary>
''' The return page of the BillDesk-route payment that mobilePurchaseConfirmation_new starts (payment
''' types DCB and DC). The gateway posts its answer "msg": MerchantID|CustomerID|TxnReferenceNo|
''' BankReferenceNo|TxnAmount|BankID|BankMerchantID|TxnType|CurrencyName|ItemCode|SecurityType|
''' SecurityID|SecurityPassword|TxnDate|AuthStatus|SettlementType|AdditionalInfo1-7|ErrorStatus|
''' ErrorDescription|CheckSum, the additional information being the request's (folio, user, agent,
''' fund, category, resident-scheme-option-agent, date). The purchase is the request's CustomerID
''' (scheme, plan and option, then its transaction number) in the fund the answer names: it is
''' confirmed when the gateway authorised the payment (0300) under that fund's checksum key, and is
''' shown paid only when the confirmation succeeds; otherwise the failure is recorded and shown.
''' </summary>
Public Class mobilePaymentConfirmation_new
    Inherits System.Web.UI.Page

    Protected WithEvents divSucess, divFailure As HtmlGenericControl
    Protected WithEvents lblRefno, lblScheme, lblFund, lblTrnxrefNo, lblTrnxErMsg As Label
    Dim objdata As New GetData
    Dim answer As String()

    ' The answer's fields that the purchase procedures take, by their place in the answer.
    Private Shared ReadOnly AnswerFields As New Dictionary(Of String, Integer) From {
        {"@i_MerchantID", 0}, {"@i_CustomerID", 1}, {"@i_Bankrefno", 3}, {"@i_TxnAmount", 4}, {"@i_BankID", 5}, {"@i_TxnType", 7},
        {"@i_CurrencyName", 8}, {"@i_ItemCode", 9}, {"@i_SecurityType", 10}, {"@i_SecurityID", 11}, {"@i_SecurityPassword", 12},
        {"@i_Crdate", 13}, {"@i_SettlementType", 15}, {"@i_Acno", 16}, {"@i_ErrorStatus", 23}, {"@i_ErrorDescription", 24}}

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim msg As String = Convert.ToString(Request("msg"))
        answer = msg.Split("|"c)
        If answer.Length < 26 Then
            lblTrnxErMsg.Text = "The payment gateway's answer is not in its form"
            divFailure.Style.Add("display", "")
            Return
        End If
        Dim fund As String = answer(19)
        Dim merchant As DataSet = RunProcedure("Ktrack_getMerchantDet_V17", False, "@Fund", fund)
        Dim genuine As Boolean = merchant.Tables(0).Rows.Count > 0 AndAlso
            New SHASample().VerifyCheckSum(msg, merchant.Tables(0).Rows(0)("Mchksumid").ToString())
        lblTrnxrefNo.Text = answer(1)
        lblTrnxErMsg.Text = If(genuine, answer(24), "The payment gateway's answer does not bear its checksum")
        Try
            Dim schemeDetails As String() = answer(21).Split("-"c)
            Dim ihno As String = answer(1).Substring((schemeDetails(1) & schemeDetails(3)).Length)
            If genuine AndAlso answer(14) = "0300" Then
                Dim confirmed As DataSet = RunProcedure("KTrack_AddPurConfirm_166", True, "@i_Fundcode", fund, "@i_Appno", ihno, "@i_BankMerchantID", answer(6))
                If confirmed.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                    lblRefno.Text = confirmed.Tables(1).Rows(0)("appno").ToString()
                    lblScheme.Text = confirmed.Tables(1).Rows(0)("scheme").ToString()
                    lblFund.Text = confirmed.Tables(1).Rows(0)("fund").ToString()
                    divSucess.Style.Add("display", "")
                    Return
                End If
                lblTrnxErMsg.Text = confirmed.Tables(0).Rows(0)("Error_Message").ToString()
            End If
            RunProcedure("WB99_KMFS_AddPurFail", True, "@i_Appno", ihno, "@i_Remark", lblTrnxErMsg.Text)
        Catch ex As Exception
            objdata.WriteLog(ex.Message, ex.Source, Now, "mobilePaymentConfirmation_new", msg)
        End Try
        divFailure.Style.Add("display", "")
    End Sub

    ' Runs a procedure of the registrar database with the given parameters and, when asked, the
    ' fields of the gateway's answer that the purchase procedures take.
    Private Function RunProcedure(ByVal procedure As String, ByVal withAnswer As Boolean, ByVal ParamArray namesAndValues() As String) As DataSet
        Dim ds As New DataSet
        Using con As New SqlConnection(objdata.TamperProofStringDecode(ConfigurationManager.AppSettings("KBOLT").ToString(), "KBCONSTR"))
            Using da As New SqlDataAdapter(procedure, con)
                da.SelectCommand.CommandType = CommandType.StoredProcedure
                For i As Integer = 0 To namesAndValues.Length - 2 Step 2
                    da.SelectCommand.Parameters.AddWithValue(namesAndValues(i), namesAndValues(i + 1))
                Next
                If withAnswer Then
                    For Each field As KeyValuePair(Of String, Integer) In AnswerFields
                        da.SelectCommand.Parameters.AddWithValue(field.Key, answer(field.Value))
                    Next
                End If
                da.SelectCommand.CommandTimeout = 1000
                da.Fill(ds)
            End Using
        End Using
        Return ds
    End Function
End Class
