' These three methods support a new purchase flow. The first sends an investor's full purchase
' form to a registration stored procedure. The second records a mobile verification for a
' reference through another procedure. The third emails an email-verification link and builds its
' own success result. Each returns a DataSet whose first table is named Dtinformation and whose
' second table, when present, is named DtData. On any exception, each method writes a log entry
' and returns the DataSet from GetErrorcode(100, ...) instead of throwing.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Security.Cryptography
Imports System.Text
Imports ValneTia.GetData
Imports System.Net.Mail
Imports System.Web.Script.Serialization
Imports System.Web
Imports System.Net

Partial Public Class GetData

    ''' <summary>
    ''' Each form field goes one-to-one into a stored-procedure parameter, and the procedure's
    ''' result sets are returned. o_ErrNo and o_ErrMsg are inputs that appear only in the failure
    ''' log and are never sent to the procedure.
    ''' </summary>
    Public Function savedata_Newpurchase_New11_New(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal i_id As String, ByVal i_tab As String, ByVal i_pan As String, ByVal i_fund As String, ByVal i_name As String, ByVal i_dob As String, ByVal i_gender As String, ByVal i_mobile As String, ByVal i_moh As String, ByVal i_incometype As String, ByVal i_income As String, ByVal i_occupation As String, ByVal i_pep As String, ByVal i_anyinfo As String, ByVal i_taxstatus As String, ByVal i_birthcountry As String, ByVal i_citizenship As String, ByVal i_nri As String, ByVal i_ifsccode As String, ByVal i_micrcode As String, ByVal i_bankname As String, ByVal i_bankacno As String, ByVal i_bankbranchname As String, ByVal i_accounttype As String, ByVal i_assettype As String, ByVal i_Schemetype As String, ByVal i_Scheme As String, ByVal i_plan As String, ByVal i_minamount As String, ByVal i_brokercode As String, ByVal i_subbroker As String, ByVal i_euinno As String, ByVal i_amount As String, ByVal i_paymode As String, ByVal i_entdate As String, ByVal i_entby As String, ByVal i_OTP As String, ByVal o_ErrNo As String, ByVal o_ErrMsg As String, ByVal i_trtype As String, ByVal i_option As String, ByVal i_euindec As String, ByVal i_email As String, ByVal i_Adharid As String, ByVal i_adharrefno As String, ByVal i_gpanno As String, ByVal i_gname As String, ByVal i_invtaxstatus As String) As DataSet
        Try
            Dim con As SqlConnection
            Dim da As SqlDataAdapter
            Dim ds As New DataSet
            Dim code As New EncodingDecoding
            Dim cmd As New SqlCommand
            Dim strconection As String
            ' The connection string is stored encoded under the KBOLT app setting. If the key is
            ' missing, ToString throws, and the Catch turns that into the code-100 error result.
            strconection = ConfigurationManager.AppSettings("KBOLT").ToString()
            ' The connection is not opened here, because Fill opens a closed connection itself and
            ' closes it again when it finishes.
            con = New SqlConnection(TamperProofStringDecode(strconection, "KBCONSTR"))
            da = New SqlDataAdapter("ktrack_new_purchase_registration_V17", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Most parameters are declared as VarChar(150), so a longer value is cut down to the
            ' declared size when the command runs.
            da.SelectCommand.Parameters.Add("@id", SqlDbType.VarChar, 150).Value = i_id
            da.SelectCommand.Parameters.Add("@tab", SqlDbType.VarChar, 150).Value = i_tab
            da.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 150).Value = i_pan
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 150).Value = i_fund
            da.SelectCommand.Parameters.Add("@name", SqlDbType.VarChar, 150).Value = i_name
            ' A string value goes into a DateTime parameter, so i_dob is converted only when Fill
            ' executes. Text that cannot be parsed as a date fails there and comes back as the
            ' error result.
            da.SelectCommand.Parameters.Add("@dob", SqlDbType.DateTime, 150).Value = i_dob
            da.SelectCommand.Parameters.Add("@gender", SqlDbType.VarChar, 150).Value = i_gender
            da.SelectCommand.Parameters.Add("@mobile", SqlDbType.VarChar, 150).Value = i_mobile
            da.SelectCommand.Parameters.Add("@moh", SqlDbType.VarChar, 150).Value = i_moh
            da.SelectCommand.Parameters.Add("@incometype", SqlDbType.VarChar, 150).Value = i_incometype
            da.SelectCommand.Parameters.Add("@income", SqlDbType.VarChar, 150).Value = i_income
            da.SelectCommand.Parameters.Add("@occupation", SqlDbType.VarChar, 150).Value = i_occupation
            da.SelectCommand.Parameters.Add("@pep", SqlDbType.VarChar, 150).Value = i_pep
            da.SelectCommand.Parameters.Add("@anyinfo", SqlDbType.VarChar, 150).Value = i_anyinfo
            da.SelectCommand.Parameters.Add("@taxstatus", SqlDbType.VarChar, 150).Value = i_taxstatus
            da.SelectCommand.Parameters.Add("@birthcountry", SqlDbType.VarChar, 150).Value = i_birthcountry
            da.SelectCommand.Parameters.Add("@citizenship", SqlDbType.VarChar, 150).Value = i_citizenship
            da.SelectCommand.Parameters.Add("@nri", SqlDbType.VarChar, 150).Value = i_nri
            da.SelectCommand.Parameters.Add("@ifsccode", SqlDbType.VarChar, 150).Value = i_ifsccode
            da.SelectCommand.Parameters.Add("@micrcode", SqlDbType.VarChar, 150).Value = i_micrcode
            da.SelectCommand.Parameters.Add("@bankname", SqlDbType.VarChar, 150).Value = i_bankname
            da.SelectCommand.Parameters.Add("@bankacno", SqlDbType.VarChar, 150).Value = i_bankacno
            da.SelectCommand.Parameters.Add("@bankbranchname", SqlDbType.VarChar, 150).Value = i_bankbranchname
            da.SelectCommand.Parameters.Add("@accounttype", SqlDbType.VarChar, 150).Value = i_accounttype
            da.SelectCommand.Parameters.Add("@assettype", SqlDbType.VarChar, 150).Value = i_assettype
            da.SelectCommand.Parameters.Add("@Schemetype", SqlDbType.VarChar, 150).Value = i_Schemetype
            da.SelectCommand.Parameters.Add("@Scheme", SqlDbType.VarChar, 150).Value = i_Scheme
            da.SelectCommand.Parameters.Add("@plan", SqlDbType.VarChar, 150).Value = i_plan
            da.SelectCommand.Parameters.Add("@minamount", SqlDbType.VarChar, 150).Value = i_minamount
            da.SelectCommand.Parameters.Add("@brokercode", SqlDbType.VarChar, 150).Value = i_brokercode
            da.SelectCommand.Parameters.Add("@subbroker", SqlDbType.VarChar, 150).Value = i_subbroker
            da.SelectCommand.Parameters.Add("@euinno", SqlDbType.VarChar, 150).Value = i_euinno
            da.SelectCommand.Parameters.Add("@amount", SqlDbType.VarChar, 150).Value = i_amount
            da.SelectCommand.Parameters.Add("@paymode", SqlDbType.VarChar, 150).Value = i_paymode
            ' The OTP is passed on unchanged, and this method does not check it itself.
            da.SelectCommand.Parameters.Add("@OTP", SqlDbType.VarChar, 150).Value = i_OTP
            da.SelectCommand.Parameters.Add("@entdate", SqlDbType.DateTime, 150).Value = i_entdate
            da.SelectCommand.Parameters.Add("@entby", SqlDbType.VarChar, 150).Value = i_entby
            da.SelectCommand.Parameters.Add("@TranType", SqlDbType.VarChar, 150).Value = i_trtype
            da.SelectCommand.Parameters.Add("@Option", SqlDbType.VarChar, 150).Value = i_option
            da.SelectCommand.Parameters.Add("@euindeclaration", SqlDbType.VarChar, 150).Value = i_euindec
            ' The last six parameters use smaller sizes (80 or 50), so email, Aadhaar, guardian
            ' and tax-status values are limited to those lengths.
            da.SelectCommand.Parameters.Add("@email", SqlDbType.VarChar, 80).Value = i_email
            da.SelectCommand.Parameters.Add("@Aadhar", SqlDbType.VarChar, 50).Value = i_Adharid
            ' Unlike its neighbours, this parameter name keeps the i_ prefix, and it must match
            ' the procedure's declaration exactly.
            da.SelectCommand.Parameters.Add("@i_Adharrefno", SqlDbType.VarChar, 50).Value = i_adharrefno
            da.SelectCommand.Parameters.Add("@guardpan", SqlDbType.VarChar, 80).Value = i_gpanno
            da.SelectCommand.Parameters.Add("@guardname", SqlDbType.VarChar, 50).Value = i_gname
            da.SelectCommand.Parameters.Add("@invtaxstatus", SqlDbType.VarChar, 50).Value = i_invtaxstatus
            ' The 1000-second timeout replaces the 30-second default so a long-running
            ' registration is not cut off.
            da.SelectCommand.CommandTimeout = 1000
            ' Fill adds one DataTable for each result set the procedure returns, in order.
            da.Fill(ds)
            ' Two result sets become Dtinformation and DtData, and one result set becomes
            ' Dtinformation alone. A third set keeps its default name, Table2. If no result set
            ' comes back, Tables(0) throws, and the Catch returns the error result.
            If (ds.Tables.Count > 1) Then
                ds.Tables(0).TableName = ("Dtinformation")
                ds.Tables(1).TableName = ("DtData")
            Else
                ds.Tables(0).TableName = ("Dtinformation")
            End If
            Return ds

        Catch ex As Exception
            ' The log line joins every input with commas so the failing request can be
            ' reconstructed. In VB, concatenating a Nothing argument with + adds nothing rather
            ' than throwing.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "savedata_Newpurchase ", i_id + "," + i_tab + "," + i_pan + "," + i_fund + "," + i_name + "," + i_dob + "," + i_gender + "," + i_mobile + "," + i_moh + "," + i_incometype + "," + i_income + "," + i_occupation + "," + i_pep + "," + i_anyinfo + "," + i_taxstatus + "," + i_birthcountry + "," + i_citizenship + "," + i_nri + "," + i_ifsccode + "," + i_micrcode + "," + i_bankname + "," + i_bankacno + "," + i_entby + "," + i_bankbranchname + "," + i_accounttype + "," + i_assettype + "," + i_Scheme + "," + i_plan + "," + i_minamount + "," + i_brokercode + "," + i_subbroker + "," + i_euinno + "," + i_amount + "," + i_paymode + "," + i_entdate + "," + i_entdate + "," + o_ErrNo + "," + o_ErrMsg)
            ' Callers receive the DataSet built by GetErrorcode for code 100 instead of an
            ' exception.
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' This passes the fund and reference id to the mobile-verification procedure and returns its
    ''' result sets, named the same way as in the registration method.
    ''' </summary>
    Public Function UpdatekMobilevarification(ByVal fund As String, ByVal Refid As String) As DataSet
        Try
            Dim con As SqlConnection
            Dim da As SqlDataAdapter
            Dim ds As New DataSet
            Dim code As New EncodingDecoding
            Dim cmd As New SqlCommand
            Dim strconection As String = ""
            strconection = ConfigurationManager.AppSettings("KBOLT").ToString()
            con = New SqlConnection(TamperProofStringDecode(strconection, "KBCONSTR"))
            da = New SqlDataAdapter("Ktrack_mobilevarification_V17", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 150).Value = fund
            da.SelectCommand.Parameters.Add("@Refid", SqlDbType.VarChar, 150).Value = Refid
            ' The timeout is 600 seconds, shorter than the registration call but well above the
            ' default.
            da.SelectCommand.CommandTimeout = 600
            da.Fill(ds)
            If (ds.Tables.Count > 1) Then
                ds.Tables(0).TableName = ("Dtinformation")
                ds.Tables(1).TableName = ("DtData")
            Else
                ds.Tables(0).TableName = ("Dtinformation")
            End If
            Return ds
        Catch ex As Exception
            ' The fund and Refid are logged so the failing reference can be traced.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "GetCalucateSIPEnddt", "Fund:- " + fund + "Frequency:-" + Refid)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' This sends the verification mail first and only then builds a success DataSet. The mobile
    ''' argument is used only in the failure log.
    ''' </summary>
    Public Function fninvestorVarifiedstatus__rtnKycstatus(ByVal fund As String, ByVal refno As String, ByVal mobile As String, ByVal email As String) As System.Data.DataSet
        Try
            Dim refnno As String = refno
            Dim message As New MailMessage
            Dim smtp As SmtpClient = Nothing
            ' This inner block has no Catch, so a send failure still disposes the message and
            ' client and then reaches the outer Catch. As a result, no success tables are built.
            Try
                smtp = New SmtpClient
                smtp.Host = ConfigurationManager.AppSettings("Server").ToString()
                smtp.Credentials = New NetworkCredential(ConfigurationManager.AppSettings("smtpUserName").ToString(), ConfigurationManager.AppSettings("smtpPassword").ToString())
                ' Convert.ToInt32 throws on a missing or non-numeric port setting, which ends in
                ' the error result.
                smtp.Port = Convert.ToInt32(ConfigurationManager.AppSettings("smtpserverport").ToString())
                smtp.EnableSsl = True
                message.From = New MailAddress(ConfigurationManager.AppSettings("frmEmailid").ToString())
                ' An empty or malformed address makes To.Add throw before anything is sent.
                message.To.Add(email)
                message.Subject = "NorvaNix JallaTix Email Verification"
                Dim bodybulider As New System.Text.StringBuilder
                bodybulider.Append("Dear Investor, <br/>")
                bodybulider.Append("Thank for registering your email ID with us. Please click on the below link for authenticating your email ID <br/><br/>")
                ' refno is URL-escaped before being HTML-attribute-encoded, so characters such as
                ' & or ' cannot break the query string or the single-quoted href. For example, A&B
                ' becomes A%26B.
                bodybulider.Append("<a href='https://www.karvymfs.example/prisavo/InvestorServices/OnlinePurchase/KtrackEmailVarification_Test.aspx?Refno=" & HttpUtility.HtmlAttributeEncode(Uri.EscapeDataString(refno)) & "'>Please Click here to verify Email.</a> <br/><br/>")
                bodybulider.Append("Regards,<br/>")
                ' The signature uses the SMTP user-name setting, so changing the login also
                ' changes the signature text.
                bodybulider.Append(ConfigurationManager.AppSettings("smtpUserName").ToString() & " <br/>")
                message.IsBodyHtml = True
                message.Body = bodybulider.ToString()
                ' This custom header carries the fund and the reference joined by underscores so a
                ' sent mail can be matched back to its request.
                message.Headers.Add("X-APIHEADER", "JallaTix_InvestorVarifiedstatus_" & fund & "_123456_" & refno & "")
                smtp.Send(message)
            Finally
                If (message IsNot Nothing) Then
                    message.Dispose()
                End If
                If (smtp IsNot Nothing) Then
                    smtp.Dispose()
                End If
            End Try
            Dim code As New EncodingDecoding
            Dim ds As New DataSet
            Dim InformationResult As New DataTable
            ' This table copies the status shape the procedures return. The one-character string
            ' "0" is stored in a Char column as the character '0'.
            InformationResult.Columns.Add("Error_code", GetType(Char))
            InformationResult.Columns.Add("Error_Message", GetType(String))
            InformationResult.Columns.Add("EncryptionFlag", GetType(Char))
            InformationResult.Rows.Add("0", "Success", "Y")
            Dim dataresult As New DataTable
            dataresult.Columns.Add("fund", GetType(String))
            dataresult.Columns.Add("mailstatus", GetType(String))
            dataresult.Columns.Add("refno", GetType(String))
            dataresult.Columns.Add("email", GetType(String))
            ' mailstatus is set to Y only because Send has returned without an exception at this
            ' point.
            dataresult.Rows.Add(fund, "Y", refno, email)
            ds.Tables.Add(InformationResult)
            ds.Tables.Add(dataresult)
            ' Exactly two tables were just added, so only the first branch runs here. It is kept
            ' to match the naming used by the other methods.
            If (ds.Tables.Count > 1) Then
                ds.Tables(0).TableName = ("Dtinformation")
                ds.Tables(1).TableName = ("DtData")
            Else
                ds.Tables(0).TableName = ("Dtinformation")
            End If
            Return ds
        Catch ex As Exception
            ' All four inputs are logged, including the mobile number, which this method uses
            ' nowhere else.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "", fund + "," + refno + "," + mobile + "," + email)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function

End Class
