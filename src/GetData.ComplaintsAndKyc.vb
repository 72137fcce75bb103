' Wraps several stored procedures and one external verification service behind methods that return
' a DataSet whose first table is named Dtinformation and whose second, when present, is named
' DtData. Each database method reads an encoded connection string from app settings and decodes it
' with TamperProofStringDecode and the KEY128 key. It then fills the DataSet through a
' stored-procedure adapter, and on any exception it writes a log entry and returns
' GetErrorcode(100, ...). SendMail builds an HTML message from the same complaint fields that
' GetComplaint sends to the database and dispatches it through a late-bound CDO.Message, using
' SMTP settings from app settings. GetkraStatus also hands the block status it reads to
' KRAstatusSave, and Ktrack_validateadhar builds both of its tables itself from the service reply.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Configuration
Imports System.Web
Imports System.Net.Mail
Imports DotNetIntegrationKit
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports System.Text
Partial Public Class GetData


    ''' <summary>
    ''' Passes all twelve complaint fields to one stored procedure and returns its result sets under
    ''' the shared table names, with an EncryptionFlag of "N" added when a data table comes back.
    ''' </summary>
    Public Function GetComplaint(ByVal iFund As String, ByVal iAcNo As String, ByVal iAppNo As String, ByVal iChqNo As String, ByVal iInvName As String, ByVal iEmailID As String, ByVal iQrySub As String, ByVal iTrnDate As String, ByVal iComments As String, ByVal iSelqry As String, ByVal iAgent As String, ByVal i_ReqBy As String) As DataSet

        Try
            Dim objEncode As New EncodingDecoding
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            ' The mfdweb setting holds an encoded connection string, so it must be decoded before
            ' SqlConnection can use it.
            Dim encodedConnection As String = ConfigurationManager.AppSettings("mfdweb").ToString()
            Dim con As New SqlConnection(TamperProofStringDecode(encodedConnection, objEncode.KEY128))
            ' The connection is never opened here because SqlDataAdapter.Fill opens a closed
            ' connection itself and closes it again when the fill completes.
            Dim Da As New SqlDataAdapter("ValneTia_QryComplaintsV13", con)
            Da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Every parameter is sent as VarChar with size 150, so a longer input value, typically
            ' a long comment, is truncated to 150 characters before it reaches the procedure.
            Da.SelectCommand.Parameters.Add("@i_fund", SqlDbType.VarChar, 150).Value = iFund
            Da.SelectCommand.Parameters.Add("@i_acno", SqlDbType.VarChar, 150).Value = iAcNo
            Da.SelectCommand.Parameters.Add("@i_applno", SqlDbType.VarChar, 150).Value = iAppNo
            Da.SelectCommand.Parameters.Add("@i_chqno", SqlDbType.VarChar, 150).Value = iChqNo
            Da.SelectCommand.Parameters.Add("@i_invname", SqlDbType.VarChar, 150).Value = iInvName
            Da.SelectCommand.Parameters.Add("@i_mailid", SqlDbType.VarChar, 150).Value = iEmailID
            Da.SelectCommand.Parameters.Add("@i_query", SqlDbType.VarChar, 150).Value = iQrySub
            Da.SelectCommand.Parameters.Add("@i_trdate", SqlDbType.VarChar, 150).Value = iTrnDate
            Da.SelectCommand.Parameters.Add("@i_commnets", SqlDbType.VarChar, 150).Value = iComments
            Da.SelectCommand.Parameters.Add("@i_distUid", SqlDbType.VarChar, 150).Value = iAgent
            Da.SelectCommand.Parameters.Add("@i_reqby", SqlDbType.VarChar, 150).Value = i_ReqBy
            Da.SelectCommand.Parameters.Add("@i_Selqry", SqlDbType.VarChar, 150).Value = iSelqry
            ' A 600-second timeout lets a slow complaint query finish instead of failing at the
            ' 30-second default.
            Da.SelectCommand.CommandTimeout = 600

            Da.Fill(ds)
            ' With two or more result sets, table 0 is taken as status information and table 1 as
            ' data; the flag column tells callers the payload is not encrypted.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(0).Columns.Add("EncryptionFlag", GetType(String))
                ' This writes to row 0, so table 0 must hold at least one row; an empty first
                ' table throws here and the call ends in the Catch block.
                ds.Tables(0).Rows(0)("EncryptionFlag") = "N"
                ds.Tables(1).TableName = "DtData"
            Else
                ' A single result set is only renamed and gets no EncryptionFlag column; with zero
                ' result sets, Tables(0) throws and control passes to the Catch block.
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            ' The inputs are joined with no separator, so the logged string cannot be split back
            ' into fields; for example "101", "55" and "9" are logged as "101559".
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "GetComplaint", iFund + iAcNo + iAppNo + iChqNo + iInvName + iEmailID + iQrySub + iTrnDate + iComments + iSelqry + iAgent + i_ReqBy)

            ' Callers get the value built by GetErrorcode in place of query results, so they must
            ' check for the error shape rather than assume Dtinformation and DtData.
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally


        End Try
    End Function
    ''' <summary>
    ''' Chooses between two message layouts on i_ReqBy. "I" sends a short request summary, and any
    ''' other value sends a full complaint table to an address picked by fund code; on success
    ''' control reaches End Function and the Integer result is 0.
    ''' </summary>
    Public Function SendMail(ByVal iFund As String, ByVal iAcNo As String, ByVal iAppNo As String, ByVal iChqNo As String, ByVal iInvName As String, ByVal iEmailID As String, ByVal iQrySub As String, ByVal iTrnDate As String, ByVal iComments As String, ByVal iSelqry As String, ByVal iAgent As String, ByVal i_ReqBy As String) As Integer
        Dim flag As Boolean = False
        Dim SmtpServer As String
        Dim Smtppwd As String
        Dim Smtpuser As String
        Dim Smtpsndusing As String
        Dim Smtpsrvpt As String
        Dim Smtpauth As String
        ' These settings are read outside the Try block, so a missing key makes ToString throw a
        ' NullReferenceException that escapes to the caller unlogged.
        SmtpServer = ConfigurationManager.AppSettings("Server").ToString()
        Smtpuser = ConfigurationManager.AppSettings("smtpUserName").ToString()
        Smtppwd = ConfigurationManager.AppSettings("smtpPassword").ToString()
        Smtpsrvpt = ConfigurationManager.AppSettings("smtpserverport").ToString()
        Smtpsndusing = ConfigurationManager.AppSettings("sendusing").ToString()
        Smtpauth = ConfigurationManager.AppSettings("smtpauthenticate").ToString()
        Dim mailid As String = String.Empty
        Try
            ' The comparison is an exact string match, so only the single value "I" selects this
            ' branch and everything else, including an empty string, goes to the Else branch.
            If i_ReqBy = "I" Then
                Dim i_Bodymsg As String = ""
                Dim iMsg As Object
                Dim fsc As Object

                ''''Sending male code
                Dim arn As String
                Dim flds As Object
                arn = iAgent

                i_Bodymsg = i_Bodymsg & "<font face='" & "verdana" & "' size='" & "2" & "'>"
                i_Bodymsg = i_Bodymsg & "Dear Investor,<br><br>"
                i_Bodymsg = i_Bodymsg & "The following Request has been submitted now.<br><br>"
                ' Each caller-supplied value is HTML-encoded before insertion so that characters
                ' such as "<" show as text instead of altering the message markup.
                i_Bodymsg = i_Bodymsg + " My ARN code:" + HttpUtility.HtmlEncode(arn)
                i_Bodymsg = i_Bodymsg + " <br>Request menu=<font color='green'>" + HttpUtility.HtmlEncode(iSelqry)
                i_Bodymsg = i_Bodymsg & "<br/>"
                i_Bodymsg = i_Bodymsg & "</font>"
                i_Bodymsg = i_Bodymsg + " Request = <font color='green'>" + HttpUtility.HtmlEncode(iComments)
                i_Bodymsg = i_Bodymsg + "<br/></font>"
                i_Bodymsg = i_Bodymsg + " Mailid = <font color='green'>" + HttpUtility.HtmlEncode(iEmailID)
                i_Bodymsg = i_Bodymsg + "<br/></font>"
                i_Bodymsg = i_Bodymsg + "The Ref-No=    <font color='green'>" + HttpUtility.HtmlEncode(iAppNo)
                i_Bodymsg = i_Bodymsg + "</font>"
                i_Bodymsg = i_Bodymsg & "<br/><br/>"
                i_Bodymsg = i_Bodymsg & "Thank You."
                i_Bodymsg = i_Bodymsg & "</font>"

                ' CDO.Message is created late-bound by ProgID, so its members are resolved at run
                ' time and a missing or unregistered component fails here and is caught below.
                iMsg = CreateObject("CDO.Message")
                fsc = iMsg.Configuration.Fields
                fsc.Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = SmtpServer
                fsc.Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = Smtpsrvpt
                fsc.Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = Smtpsndusing
                fsc.Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = Smtpauth  'Number Zero or One here
                fsc.Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = Smtpuser
                fsc.Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = Smtppwd
                ' Update commits the configuration fields to the message; the SMTP server, port
                ' and credentials take effect only after this call, so it must run before Send.
                fsc.Update()

                flds = iMsg.Fields
                ' The custom header carries a fixed prefix followed by fund, account and
                ' application numbers joined by underscores; for example "101", "55" and "9" end
                ' in "_101_55_9". These values are not encoded.
                flds.Item("urn:schemas:mailheader:X-APIHEADER") = "JallaTix_SendMail_" + iFund + "_" + iAcNo + "_" + iAppNo
                flds.Update()
                ' In this branch only From, Subject and the HTML body are assigned, and the
                ' subject is the raw selected-query text.
                With iMsg
                    .From = iEmailID
                    .Subject = iSelqry
                    .htmlBody = i_Bodymsg
                    .Send()
                End With

                '' -----------------------------------------End------------------------------------------------------

            Else
                ' Builds a two-column HTML table of the complaint fields; "RefNo" on the reference
                ' line is literal text, not a substituted value.
                Dim i_legends As New StringBuilder
                i_legends.Append("<table><tr><td colspan=2>Dear Investor,</td></tr>")
                i_legends.Append("<tr><td colspan=2>&nbsp;</td></tr>")
                i_legends.Append("<tr><td>Query  - </td><td>Investor Services</td></tr>")
                i_legends.Append("<tr><td colspan=2>&nbsp;</td></tr>")
                i_legends.Append("<tr><td width='20%'>Reference Number</td><td>: RefNo</td></tr>")
                i_legends.Append("<tr><td>Select Fund </td><td>: " + HttpUtility.HtmlEncode(iFund) + "</td></tr>")
                i_legends.Append("<tr><td>Account Number </td><td>: " + HttpUtility.HtmlEncode(iAcNo) + "</td></tr>")
                i_legends.Append("<tr><td width='20%'>Application Number </td><td>: " + HttpUtility.HtmlEncode(iAppNo) + "</td></tr>")
                i_legends.Append("<tr><td>Cheque Number </td><td>: " + HttpUtility.HtmlEncode(iChqNo) + " </td></tr>")
                i_legends.Append("<tr><td>Investor Name </td><td>: " + HttpUtility.HtmlEncode(iInvName) + "</td></tr>")
                i_legends.Append("<tr><td>Emailid </td><td>: " + HttpUtility.HtmlEncode(iEmailID) + "</td></tr>")
                i_legends.Append("<tr><td>Query </td><td>: " + HttpUtility.HtmlEncode(iQrySub) + "</td></tr>")
                i_legends.Append("<tr><td>Transaction Date </td><td>: " + HttpUtility.HtmlEncode(iTrnDate) + " </td></tr>")
                i_legends.Append("<tr><td>Comments </td><td>: " + HttpUtility.HtmlEncode(iComments) + " </td></tr>")
                i_legends.Append("<tr><td colspan=2>&nbsp;</td></tr>")
                i_legends.Append("<tr><td colspan=2>Regards,</td></tr>")
                i_legends.Append("<tr><td  colspan=2>" + HttpUtility.HtmlEncode(iInvName) + "</td></tr>")
                i_legends.Append("</table>")

                Dim iMsg1 As Object
                Dim fsc1 As Object
                Dim flds1 As Object
                ' The second message is configured the same way as the first, because each
                ' CDO.Message carries its own configuration fields that must be set and committed
                ' before sending.
                iMsg1 = CreateObject("CDO.Message")
                fsc1 = iMsg1.Configuration.Fields
                fsc1.Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = SmtpServer
                fsc1.Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = Smtpsrvpt
                fsc1.Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = Smtpsndusing
                fsc1.Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = Smtpauth
                fsc1.Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = Smtpuser
                fsc1.Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = Smtppwd
                fsc1.Update()

                flds1 = iMsg1.Fields
                flds1.Item("urn:schemas:mailheader:X-APIHEADER") = "JallaTix_SendMail_" + iFund + "_" + iAcNo + "_" + iAppNo
                flds1.Update()

                ' The Ifs below are independent and not chained, so every test runs; only an exact
                ' match of iFund to one of the listed codes sets a recipient, and any other code
                ' leaves mailid empty.
                mailid = ""
                If iFund = "115" Then
                    mailid = "care01@fundsupport.example"
                End If
                If iFund = "130" Then
                    mailid = "care02@fundsupport.example"
                End If
                If iFund = "103" Then
                    mailid = "care03@fundsupport.example"
                End If
                If iFund = "128" Then
                    mailid = "care04@fundsupport.example"
                End If
                If iFund = "113" Then
                    mailid = "care05@fundsupport.example"
                End If
                If iFund = "107" Then
                    mailid = "care06@fundsupport.example"
                End If
                If iFund = "BMF" Then
                    mailid = "care07@fundsupport.example"
                End If
                If iFund = "101" Then
                    mailid = "care08@fundsupport.example"
                End If
                If iFund = "116" Then
                    mailid = "care09@fundsupport.example"
                End If
                If iFund = "108" Then
                    mailid = "care10@fundsupport.example"
                End If
                If iFund = "104" Then
                    mailid = "care11@fundsupport.example"
                End If
                If iFund = "120" Then
                    mailid = "care12@fundsupport.example"
                End If
                If iFund = "RMF" Then
                    mailid = "care13@fundsupport.example"
                End If
                If iFund = "123" Then
                    mailid = "care14@fundsupport.example"
                End If
                If iFund = "118" Then
                    mailid = "care15@fundsupport.example"
                End If
                If iFund = "114" Then
                    mailid = "care16@fundsupport.example"
                End If
                If iFund = "105" Then
                    mailid = "care17@fundsupport.example"
                End If
                If iFund = "LIC" Then
                    mailid = "care18@fundsupport.example"
                End If
                If iFund = "117" Then
                    mailid = "care19@fundsupport.example"
                End If
                If iFund = "127" Then
                    mailid = "care20@fundsupport.example"
                End If

                ' The sender is the investor's own address, and the recipient is the fund-specific
                ' address chosen above.
                With iMsg1
                    .To = mailid
                    .From = iEmailID
                    .Subject = "NorvaNix MFS : Investor Query/Complaint details."
                    .htmlBody = i_legends.ToString


                    .Send()

                End With
            End If
        Catch ex As Exception
            ' Any failure while building or sending either message lands here and is logged with
            ' all inputs concatenated.
            flag = True
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "SendMail", iFund + iAcNo + iAppNo + iChqNo + iInvName + iEmailID + iQrySub + iTrnDate + iComments + iSelqry + iAgent + i_ReqBy)


            Return GetErrorcode(100, "Error occured while generating the Mail")

        Finally
        End Try
    End Function
    ''' <summary>
    ''' Looks up KYC data for one fund code on the connection from the KBOLT setting and names the
    ''' result tables the same way as the other methods, without adding an EncryptionFlag column.
    ''' </summary>
    Public Function fnGetkycFundCode(ByVal fund As String) As DataSet
        Try

            Dim objEncode As New EncodingDecoding
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim encodedConnection As String = ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim con As New SqlConnection(TamperProofStringDecode(encodedConnection, objEncode.KEY128))
            Dim Da As New SqlDataAdapter("ktrack_kyc_fundcode_V17", con)


            Da.SelectCommand.CommandType = CommandType.StoredProcedure
            Da.SelectCommand.Parameters.Add("@fundcode", SqlDbType.VarChar, 150).Value = fund
            ' This lookup allows up to 1000 seconds, longer than the 600 seconds used by the other
            ' procedures.
            Da.SelectCommand.CommandTimeout = 1000
            Da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ' When the procedure returns no result set, Tables(0) throws and the Catch block
                ' returns the error DataSet.
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds

        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "fnGetkycFundCode ", fund)
            Return GetErrorcode(100, "Error occured while processing the Request")


        Finally


        End Try
    End Function
    ''' <summary>
    ''' With no As clause the function's return type is Object, but it returns either the filled
    ''' DataSet or the GetErrorcode value. PAN is not sent to the procedure and is used only by
    ''' KRAstatusSave.
    ''' </summary>
    Public Function GetkraStatus(ByVal Krastatus As String, ByVal Fund As String, ByVal PAN As String)
        Try
            Dim objEncode As New EncodingDecoding
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim k_kraFund As String = ""
            Dim encodedConnection As String = ""
            encodedConnection = ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim con As New SqlConnection(TamperProofStringDecode(encodedConnection, objEncode.KEY128))
            Dim Da As New SqlDataAdapter("KTRACK_getkrastatus_V17", con)
            Da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Only the status and fund are passed to the procedure, each truncated to 150
            ' characters if longer.
            Da.SelectCommand.Parameters.Add("@Status", SqlDbType.VarChar, 150).Value = Krastatus
            Da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 150).Value = Fund
            Da.SelectCommand.CommandTimeout = 600
            Da.Fill(ds)
            If ds.Tables.Count > 1 Then
                Dim blockStat As String = ""
                ' The column check avoids an exception when the procedure omits KYCBlock, in which
                ' case an empty block status is saved; a data table with the column but no rows
                ' still throws on Rows(0).
                If ds.Tables(1).Columns.Contains("KYCBlock") Then
                    blockStat = ds.Tables(1).Rows(0)("KYCBlock").ToString()
                End If
                ' KRAstatusSave runs before the tables are renamed and only when a second result
                ' set exists, so a single-table reply records nothing.
                KRAstatusSave(Fund, blockStat, PAN)
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds

        Catch ex As Exception
            ' Failures here are logged under the label "GetBankdetByIFSC" with status and fund
            ' separated by a comma, so log searches must use that label.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "GetBankdetByIFSC", Krastatus + "," + Fund)
            Return GetErrorcode(100, "Error occured while processing the Request")


        Finally


        End Try
    End Function
    ''' <summary>
    ''' Sends an identity number to the external verification service and turns its reply into the
    ''' usual two-table DataSet. There is no Try block, so a service or network failure propagates
    ''' to the caller instead of returning GetErrorcode.
    ''' </summary>
    Public Function Ktrack_validateadhar(ByVal fund As String, ByVal agentcode As String, ByVal tranid As String, ByVal uid As String) As DataSet


        Dim xAadhaarVerificationServices As New CheckAdharKYC.AadhaarVerificationServices()
        Dim xAadhaarValidation As New CheckAdharKYC.AadhaarValidation()
        ' The agent code passed in becomes the service's agency code; the caller's transaction id
        ' is not used.
        xAadhaarValidation.agencyCode = agentcode
        ' The incoming tranid is ignored and replaced by a 14-digit stamp in year, day, month,
        ' 24-hour hour, minute, second order. Calls within the same second produce the same id.
        tranid = Format(Now(), "yyyyddMMHHmmss").ToString()
        xAadhaarValidation.transactionId = tranid
        xAadhaarValidation.uid = uid

        Dim xvalidateResponse As CheckAdharKYC.ValidateResponse
        xvalidateResponse = xAadhaarVerificationServices.validateUID(xAadhaarValidation)

        Dim ds As New DataSet
        Dim dtresult As New DataTable
        dtresult.Columns.Add("Error_code", GetType(Integer))
        dtresult.Columns.Add("Error_Message", GetType(String))
        dtresult.Columns.Add("EncryptionFlag", GetType(String))
        ' Only a response code of exactly "000" counts as success; Error_code is 0 in both
        ' outcomes, so callers must read EncryptionFlag or Error_Message to tell success from
        ' failure.
        If xvalidateResponse.responseCode.ToString() <> "" And xvalidateResponse.responseCode.ToString() = "000" Then
            dtresult.Rows.Add("0", "Success", "Y")
        Else
            ' On failure the service's own description becomes the error message and
            ' EncryptionFlag is "N"; a null responseDesc would throw here.
            dtresult.Rows.Add("0", xvalidateResponse.responseDesc.ToString(), "N")
        End If
        Dim dtresult1 As New DataTable
        dtresult1.Columns.Add("responseCode", GetType(String))
        dtresult1.Columns.Add("responseDesc", GetType(String))
        ' The raw code and description are kept unchanged in the second table so that callers can
        ' see exactly what the service returned.
        dtresult1.Rows.Add(xvalidateResponse.responseCode, xvalidateResponse.responseDesc)
        ds.Tables.Add(dtresult)
        ds.Tables.Add(dtresult1)
        ' Both tables have just been added, so they receive the shared Dtinformation and DtData
        ' names that callers of the other methods also expect.
        If ds.Tables.Count > 1 Then
            ds.Tables(0).TableName = "Dtinformation"
            ds.Tables(1).TableName = "DtData"
        Else
            ds.Tables(0).TableName = "Dtinformation"
        End If
        Return ds
    End Function

End Class
