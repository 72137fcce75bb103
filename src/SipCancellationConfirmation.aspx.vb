Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Data.Common
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Math
Imports System.Security.Cryptography
Imports System.ServiceModel.Web
Imports Newtonsoft.Json

''' <summary>
''' Code-behind for a page that reads encoded query-string values, shows the details of one
''' registration for confirmation, checks an OTP on submit, and then calls the cancellation
''' procedure. Each request, including the postback from the submit button, creates a new instance,
''' so the fields below hold only what Page_Load set during that same request.
''' </summary>
Public Class SipCancellationConfirmation
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Page_Load fills this field and the next few decoded values. The submit path reads them again
    ''' from the fields, so btnSubmit_Click depends on Page_Load having run first in the same
    ''' postback.
    ''' </summary>
    Dim tranRefno As String
    Dim tranInitiateddt As String
    Dim agentname As String
    Dim arncode As String
    Dim invname As String
    Dim folioNumber As String
    Dim trtype As String
    Dim schplnopt As String
    Dim sipamt As String
    Dim sipsrtdt As String
    Dim sipentdt As String
    Dim urn As String
    Dim invcontact As String
    Dim otpValue As String
    Dim invDistFlag As String
    Dim fund As String
    Dim pan As String
    Dim agent As String
    Dim uid As String
    Dim obj1 As New EncodingDecoding
    Dim obj As New GetData

    ''' <summary>
    ''' Runs on every request, including the submit postback, because nothing checks IsPostBack. The
    ''' values it decodes are therefore available to btnSubmit_Click, and the labels are refilled
    ''' from the database each time.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try


            ' Each key must be present in the query string. A missing key makes ToString fail on
            ' Nothing, which reaches the Catch below and is rethrown to the page.
            trtype = obj1.Decode(Request.QueryString("Mob").ToString())
            tranRefno = obj1.Decode(Request.QueryString("qparam").ToString())
            invDistFlag = obj1.Decode(Request.QueryString("InvDistFlag").ToString())
            fund = obj1.Decode(Request.QueryString("Fund").ToString())
            agent = obj1.Decode(Request.QueryString("Agent").ToString())
            pan = obj1.Decode(Request.QueryString("Pan").ToString())
            uid = obj1.Decode(Request.QueryString("Uid").ToString())
            folioNumber = obj1.Decode(Request.QueryString("Folio").ToString())
            Dim Ds As New DataSet
            ' The trtype passed here is the decoded value as it arrived; getSipValues changes its
            ' own copy from "SIP" to "SIN" without touching this field.
            Ds = getSipValues(trtype, tranRefno, invDistFlag, fund, pan, uid, folioNumber)
            ' Only the first table and its first row are read. If the Error_code column is
            ' present, a value of "0" fills the labels, and any other value falls through to the
            ' error-message branch.
            If Ds.Tables.Count > 0 Then
                If Ds.Tables(0).Columns.Contains("Error_code") Then
                    If Ds.Tables(0).Rows(0)("Error_code").ToString() = "0" Then
                        lblRefno.Text = Ds.Tables(0).Rows(0)("Refno")
                        lblTransactiondate.Text = Ds.Tables(0).Rows(0)("Transactiondate")
                        lblAgentname.Text = Ds.Tables(0).Rows(0)("Agentname")
                        lblArn.Text = Ds.Tables(0).Rows(0)("Agentcode")
                        lblInvname.Text = Ds.Tables(0).Rows(0)("Invname")
                        lblFolio.Text = Ds.Tables(0).Rows(0)("Acno")
                        lblTrtype.Text = Ds.Tables(0).Rows(0)("Trtype")
                        ' Shows the three columns as one label, for example values A, B and C
                        ' become "A/B/C".
                        lblSchplnopt.Text = Ds.Tables(0).Rows(0)("Scheme") + "/" + Ds.Tables(0).Rows(0)("Plan") + "/" + Ds.Tables(0).Rows(0)("Option")
                        lblSipamt.Text = Ds.Tables(0).Rows(0)("Sipamount")
                        lblSipsrtdt.Text = Ds.Tables(0).Rows(0)("Sipstartdate")
                        lblSipentdt.Text = Ds.Tables(0).Rows(0)("Sipenddate")
                        lblUrn.Text = Ds.Tables(0).Rows(0)("Urn")
                        lblInvcontact.Text = Ds.Tables(0).Rows(0)("Email")
                    ElseIf Ds.Tables(0).Columns.Contains("Error_Message") Then
                        lblErrorMsg.Text = Ds.Tables(0).Rows(0)("Error_Message").ToString()
                    Else
                        lblErrorMsg.Text = "Something went wrong. Error occured."
                    End If
                Else
                    ' This branch is taken when the result has no Error_code column, such as a
                    ' shape returned by GetErrorcode. In that case Error_Message is shown if the
                    ' result has it.
                    If Ds.Tables(0).Columns.Contains("Error_Message") Then
                        lblErrorMsg.Text = Ds.Tables(0).Rows(0)("Error_Message").ToString()
                    Else
                        lblErrorMsg.Text = "Something went wrong. Error occured."
                    End If
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' ValidateOtp returns Nothing in four cases: the OTP is rejected, the lookup returns no rows,
    ''' no tables come back, or SubmitSipCancellation exits after its success redirect. Any other
    ''' returned object, such as an error code or a DataSet, triggers the generic alert below.
    ''' </summary>
    Protected Sub btnSubmit_Click(sender As Object, e As EventArgs) Handles btnSubmit.Click
        Try
            Dim Otp = txtOtp.Text
            Dim result As Object = ValidateOtp(Otp, trtype, tranRefno)
            If result IsNot Nothing Then
                ScriptManager.RegisterStartupScript(Page, Me.GetType(), "Submit Error", "alert('Error occured while processing the Request')", True)
            End If
        Catch ex As Exception
            ScriptManager.RegisterStartupScript(Page, Me.GetType(), "Submit Error", "alert('Error occured while processing the Request')", True)
        End Try
    End Sub

    ''' <summary>
    ''' Calls Ktrack_Validateotp with the entered OTP, the transaction type and the reference
    ''' number. A first cell of "0" in the result rejects the OTP, and any other value goes straight
    ''' on to the cancellation call.
    ''' </summary>
    Public Function ValidateOtp(Otp As String, trtype As String, refno As String)
        Dim obj As New GetData
        Try
            Dim SqlCon As SqlConnection
            Dim SqlDA As SqlDataAdapter
            Dim ds As New DataSet
            Dim objEnc As New EncodingDecoding
            Dim cmd As New SqlCommand
            ' The connection string is stored in encoded form under the appSettings key "Kbolt"
            ' and is decoded with the fixed key before use. Fill opens and closes the connection
            ' itself, so no explicit Open or Close is needed.
            Dim mStrConString As String = ConfigurationManager.AppSettings("Kbolt").ToString()
            SqlCon = New SqlConnection(obj.TamperProofStringDecode(mStrConString, "KBCONSTR"))
            SqlDA = New SqlDataAdapter("Ktrack_Validateotp", SqlCon)
            SqlDA.SelectCommand.CommandType = CommandType.StoredProcedure
            SqlDA.SelectCommand.Parameters.Add("@i_otp", SqlDbType.VarChar, 150).Value = Otp
            SqlDA.SelectCommand.Parameters.Add("@i_trtype", SqlDbType.VarChar, 150).Value = trtype
            SqlDA.SelectCommand.Parameters.Add("i_refno", SqlDbType.VarChar, 150).Value = refno
            SqlDA.SelectCommand.CommandTimeout = 1000
            SqlDA.Fill(ds)

            If ds.Tables().Count <> 0 Then

                If ds.Tables(0).Rows.Count > 0 Then

                    ' Convert.ToString turns a DBNull first cell into an empty string, which is
                    ' not "0" and so continues to submission.
                    If Convert.ToString(ds.Tables(0).Rows(0).Item(0)) = "0" Then

                        ScriptManager.RegisterStartupScript(Page, Me.GetType(), "OTP Validation", "alert('PLease Enter Valid OTP')", True)
                        Exit Function
                    Else

                        ' The cancellation uses the page fields invDistFlag, tranRefno and fund
                        ' that Page_Load decoded, together with the trtype parameter.
                        Return SubmitSipCancellation(invDistFlag, trtype, tranRefno, fund)

                    End If

                End If

            End If
        Catch ex As Exception
            obj.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "ValidateOtp ", Otp)
            ' On any failure, the exception is logged and the object from GetErrorcode is returned
            ' in place of a DataSet.
            Return obj.GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Loads the details of one registration through ktrack_Sip_cancellation. The first result
    ''' table is renamed "Dtinformation", and a second table, if present, is renamed "DtData".
    ''' </summary>
    Public Function getSipValues(trtype As String, refno As String, InvDistFlg As String, FundVal As String, PanVal As String, UserId As String, FolioNo As String)
        Dim obj As New GetData
        Try
            Dim SqlCon As SqlConnection
            Dim SqlDA As SqlDataAdapter
            Dim ds As New DataSet
            Dim objEnc As New EncodingDecoding
            Dim cmd As New SqlCommand
            Dim mStrConString As String = ConfigurationManager.AppSettings("Kbolt").ToString()
            SqlCon = New SqlConnection(obj.TamperProofStringDecode(mStrConString, "KBCONSTR"))
            SqlDA = New SqlDataAdapter("ktrack_Sip_cancellation", SqlCon)
            SqlDA.SelectCommand.CommandType = CommandType.StoredProcedure

            ' The procedure expects "SIN" where the page receives "SIP". For example, trtype "SIP"
            ' is sent as "SIN", while any other value, including "sip" in lower case, is passed
            ' unchanged.
            If trtype = "SIP" Then
                trtype = "SIN"
            End If

            ' Each parameter has a fixed VarChar size. SqlParameter cuts off longer values to that
            ' size, so a reference longer than 20 characters is sent truncated.
            SqlDA.SelectCommand.Parameters.Add("@Trtype", SqlDbType.VarChar, 10).Value = trtype
            SqlDA.SelectCommand.Parameters.Add("@Refno", SqlDbType.VarChar, 20).Value = refno
            SqlDA.SelectCommand.Parameters.Add("@InvDistFlg", SqlDbType.VarChar, 2).Value = InvDistFlg
            SqlDA.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar, 10).Value = FundVal
            SqlDA.SelectCommand.Parameters.Add("@Pan", SqlDbType.VarChar, 15).Value = PanVal
            SqlDA.SelectCommand.Parameters.Add("@Uid", SqlDbType.VarChar, 100).Value = UserId
            SqlDA.SelectCommand.Parameters.Add("@Folio", SqlDbType.VarChar, 25).Value = FolioNo
            SqlDA.SelectCommand.CommandTimeout = 1000
            SqlDA.Fill(ds)

            ' If Fill returns no tables, Tables(0) throws. The Catch then returns the GetErrorcode
            ' object, which Page_Load checks by its columns.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If

            ' Assigning to the function name sets the return value. Execution continues through
            ' Finally and returns the DataSet.
            getSipValues = ds
        Catch ex As Exception
            obj.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "ValidateOtp ", otpValue)
            Return obj.GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Runs the cancellation procedure with the four values from the caller. Every other parameter
    ''' is sent the fixed value written below.
    ''' </summary>
    Public Function SubmitSipCancellation(invDistFlag As String, trtype As String, refno As String, fund As String)
        Dim obj As New GetData
        Try
            Dim SqlCon As SqlConnection
            Dim SqlDA As SqlDataAdapter
            Dim ds As New DataSet
            Dim objEnc As New EncodingDecoding
            Dim cmd As New SqlCommand
            Dim mStrConString As String = ConfigurationManager.AppSettings("Kbolt").ToString()
            SqlCon = New SqlConnection(obj.TamperProofStringDecode(mStrConString, "KBCONSTR"))
            ' The procedure name and the parameter names must match the stored procedure exactly.
            ' A renamed or missing parameter fails at Fill and is logged by the Catch.
            SqlDA = New SqlDataAdapter("KTRACK_SysCancellation_NET_Dist", SqlCon)
            SqlDA.SelectCommand.CommandType = CommandType.StoredProcedure
            SqlDA.SelectCommand.Parameters.Add("@InvDistFlag", SqlDbType.VarChar, 2).Value = invDistFlag
            SqlDA.SelectCommand.Parameters.Add("@i_trtype", SqlDbType.VarChar, 150).Value = trtype
            SqlDA.SelectCommand.Parameters.Add("@o_refno", SqlDbType.VarChar, 15).Value = refno
            SqlDA.SelectCommand.Parameters.Add("@i_fund", SqlDbType.VarChar, 10).Value = fund
            SqlDA.SelectCommand.Parameters.Add("@i_scheme", SqlDbType.VarChar, 4).Value = ""
            SqlDA.SelectCommand.Parameters.Add("@i_Toscheme", SqlDbType.VarChar, 4).Value = ""
            SqlDA.SelectCommand.Parameters.Add("@i_plan", SqlDbType.VarChar, 4).Value = ""
            SqlDA.SelectCommand.Parameters.Add("@i_option", SqlDbType.VarChar, 1).Value = ""
            SqlDA.SelectCommand.Parameters.Add("@i_acno", SqlDbType.VarChar, 15).Value = "0"
            SqlDA.SelectCommand.Parameters.Add("@i_trdate", SqlDbType.VarChar, 25).Value = "10/17/2019"
            SqlDA.SelectCommand.Parameters.Add("@i_branch", SqlDbType.VarChar, 8).Value = ""
            SqlDA.SelectCommand.Parameters.Add("@i_lname", SqlDbType.VarChar, 80).Value = ""
            SqlDA.SelectCommand.Parameters.Add("@i_entby", SqlDbType.VarChar, 40).Value = ""
            SqlDA.SelectCommand.Parameters.Add("@o_ihno", SqlDbType.VarChar, 15).Value = "0"
            SqlDA.SelectCommand.Parameters.Add("@o_batchno", SqlDbType.VarChar, 15).Value = "0"
            SqlDA.SelectCommand.Parameters.Add("@i_rcpno", SqlDbType.VarChar, 20).Value = ""
            SqlDA.SelectCommand.Parameters.Add("@i_appldt", SqlDbType.VarChar, 20).Value = ""
            SqlDA.SelectCommand.Parameters.Add("@i_termdt", SqlDbType.VarChar, 25).Value = "01/01/1970"
            SqlDA.SelectCommand.Parameters.Add("@i_cycledtpart", SqlDbType.VarChar, 2).Value = ""
            SqlDA.SelectCommand.Parameters.Add("@i_cycleihno", SqlDbType.VarChar, 15).Value = "0"
            SqlDA.SelectCommand.Parameters.Add("@i_amt", SqlDbType.VarChar, 15).Value = "0"
            SqlDA.SelectCommand.Parameters.Add("@i_remarks", SqlDbType.VarChar, 200).Value = ""
            SqlDA.SelectCommand.Parameters.Add("@i_mobile", SqlDbType.VarChar, 30).Value = ""
            SqlDA.SelectCommand.Parameters.Add("@i_chqtype", SqlDbType.VarChar, 4).Value = ""
            SqlDA.SelectCommand.Parameters.Add("@o_errno", SqlDbType.Int).Value = "0"


            SqlDA.SelectCommand.CommandTimeout = 1000
            SqlDA.Fill(ds)

            ' Success is checked only when more than one table comes back. A single table is
            ' renamed and returned to the caller instead.
            If ds.Tables.Count > 1 Then
                ' A first cell of "0" counts as success. The alert is registered before the
                ' redirect check, so it is queued even when Error_Message is not "Success".
                If Convert.ToString(ds.Tables(0).Rows(0).Item(0)) = "0" Then
                    ScriptManager.RegisterStartupScript(Page, Me.GetType(), "Success", "alert('SIP cancellation done successfully.')", True)
                    If ds.Tables(0).Rows(0)("Error_Message").ToString = "Success" Then
                        If trtype.ToUpper() = "SIP" Then
                            ' Passing False stops Redirect from ending the thread. CompleteRequest
                            ' then skips the remaining pipeline events, so this method still
                            ' reaches Exit Function normally.
                            Response.Redirect("Success.html?refno=" & refno & "&trtype=" & trtype, False)
                            Context.ApplicationInstance.CompleteRequest()
                        Else

                            Response.Redirect("Success.html?refno=" & refno & "&trtype=" & trtype, False)
                            Context.ApplicationInstance.CompleteRequest()

                        End If

                    End If


                    ' Returns Nothing, which ValidateOtp passes on to btnSubmit_Click. There,
                    ' Nothing means no error alert is raised.
                    Exit Function
                End If
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            ' Returned when the success code is absent or only one table came back. ValidateOtp
            ' hands this object to btnSubmit_Click.
            Return ds

        Catch ex As Exception
            obj.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "ValidateOtp ", otpValue)
            ' Any failure, including Tables(0) or Rows(0) missing from an empty result, is logged
            ' and turned into the GetErrorcode object.
            Return obj.GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function

End Class
