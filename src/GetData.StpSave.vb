Imports System.Web.HttpContext
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports System.Net
Imports System.Web
Imports System.ServiceModel.Activation
Imports System.Net.Mail
Imports System.Net.Mime.MediaTypeNames
Imports System.Net.NetworkCredential
Imports System.Configuration
Imports System.Text
Imports System.Security.Cryptography.X509Certificates
Imports Newtonsoft.Json
Imports System.Web.Script.Serialization


Partial Public Class GetData

    ''' <summary>
    ''' Sends a one-time password by email and stores STP records through stored procedures. Each
    ''' method returns a DataSet whose first table is renamed "Dtinformation" and whose second, if
    ''' present, is renamed "DtData". The mail method picks the sender, subject and sign-off from
    ''' the module name and custom fund. For trtype "S" it first asks fnCheckEmail whether mail is
    ''' enabled for the address. The two save methods differ in the procedure they call, in whether
    ''' amount is parsed to a decimal, and in the schedule-date and custom-fund parameters that only
    ''' the web variant adds. Every method catches all exceptions, writes them through WriteLog and
    ''' returns the DataSet from GetErrorcode(100, ...) instead of throwing.
    ''' </summary>
    Public Function fnEmailOTP_byfolio_CustomFund(ByVal email As String, ByVal otp As String, ByVal trtype As String, ByVal transType_OTP As String, ByVal modulename As String, ByVal customfund As String) As DataSet
        Try
            ' Defaults to "Y", so every trtype other than "S" sends the mail without a lookup;
            ' only the "S" path can switch sending off.
            Dim enableauth As String = "Y"
            Dim dt As DataTable
            Dim dr As DataRow
            Dim ds As New DataSet
            Dim enc As New EncodingDecoding
            Dim sresponse As String
            Using _message As New MailMessage()
                sresponse = Nothing
                email = HttpUtility.UrlDecode(email)
                ' The description is only used in the subject and signature of the three branches
                ' that require a non-empty custom fund.
                Dim CustomFundName As String = GetCustomFundDesc(customfund)
                ' The comparison upper-cases trtype, so a lower-case "s" also triggers the lookup.
                If trtype.ToUpper = "S" Then
                    ds = fnCheckEmail(email)
                    ' ds now holds fnCheckEmail's result; if it has no first row or no
                    ' EncryptionFlag column, this line throws and the Catch returns an error
                    ' DataSet.
                    enableauth = ds.Tables(0).Rows(0)("EncryptionFlag")
                End If
                ' When the flag is anything but "Y", no mail is sent and the method returns
                ' fnCheckEmail's DataSet untouched.
                If enableauth = "Y" Then
                    ' Host, credentials and port come from AppSettings. A missing key makes
                    ' ToString throw, and a non-numeric port makes Convert.ToInt32 throw; both end
                    ' in the Catch. SSL is always on.
                    Using smtpClient As New SmtpClient()
                    smtpClient.Host = ConfigurationManager.AppSettings("Server").ToString()
                    smtpClient.Credentials = New System.Net.NetworkCredential(ConfigurationManager.AppSettings("smtpUserName").ToString(), ConfigurationManager.AppSettings("smtpPassword").ToString())
                    smtpClient.Port = Convert.ToInt32(ConfigurationManager.AppSettings("smtpserverport").ToString())
                    smtpClient.EnableSsl = True
                    ' Branches are tried in order. The first three need both their module code
                    ' (compared upper-cased) and a non-empty custom fund, the fourth needs only
                    ' its code, and the last needs modulename to be exactly empty. With modulename
                    ' "trust" and customfund "", none of them match, and From and Subject keep the
                    ' MailMessage defaults.
                    If modulename.ToUpper = "DORVIMEX" And customfund <> "" Then
                        _message.From = New MailAddress(ConfigurationManager.AppSettings("CustomfundEmailId").ToString())
                        _message.Subject = CustomFundName + " OTP"
                    ElseIf modulename.ToUpper = "SRMF" And customfund <> "" Then
                        _message.From = New MailAddress(ConfigurationManager.AppSettings("ElvonexEmailId").ToString())
                        _message.Subject = CustomFundName + " OTP"
                    ElseIf modulename.ToUpper = "TRUST" And customfund <> "" Then
                        _message.From = New MailAddress(ConfigurationManager.AppSettings("TRUSTFrmEmailId").ToString())
                        _message.Subject = CustomFundName + "Trust Mutual Fund OTP"
                    ElseIf modulename.ToUpper = "KARVYMFS" Then
                        _message.From = New MailAddress(ConfigurationManager.AppSettings("frmPrisavoMFSEmailid").ToString())
                        _message.Subject = "NorvaNix MFS OTP"
                    ElseIf modulename = "" Then
                        _message.From = New MailAddress(ConfigurationManager.AppSettings("frmEmailid").ToString())
                        _message.Subject = "NorvaNix JallaTix OTP"
                    End If
                    ' MailMessage rejects a malformed address with a FormatException, which the
                    ' Catch turns into an error DataSet.
                    _message.To.Add(email)
                    Dim builder As New StringBuilder()
                    builder.Append("<table width='85%'><tr><td><span>Dear <b>Investor,</b></span></td></tr><tr><td><br></td></tr>")
                    ' Only this module-with-fund case gets the longer wording asking the investor
                    ' not to share the code; every other case gets the short sentence. The OTP is
                    ' inserted into the HTML exactly as passed.
                    If modulename.ToUpper = "SRMF" And customfund <> "" Then
                        builder.Append("<tr><td><span>One Time Password for your transaction is " + otp + ". Please do not share this with anyone.</b></span></td></tr><tr><td><br></td></tr>")
                    Else
                        builder.Append("<tr><td><span>The One Time Password (OTP) is " + otp + ".</b></span></td></tr><tr><td><br></td></tr>")
                    End If

                    builder.Append("</table>")
                    builder.Append("Regards,<br/>")
                    ' The sign-off repeats the sender conditions so that the signature matches the
                    ' From address chosen above; the three fund branches all sign with the custom
                    ' fund description.
                    If modulename.ToUpper = "DORVIMEX" And customfund <> "" Then
                        builder.Append(CustomFundName + "<br/>")
                    ElseIf modulename.ToUpper = "SRMF" And customfund <> "" Then
                        builder.Append(CustomFundName + "<br/>")
                    ElseIf modulename.ToUpper = "TRUST" And customfund <> "" Then
                        builder.Append(CustomFundName + "<br/>")
                    ElseIf modulename.ToUpper = "KARVYMFS" Then
                        builder.Append("NorvaNix MFS Support<br/>")
                    ElseIf modulename = "" Then
                        builder.Append("JallaTix Support<br/>")
                    End If
                    _message.IsBodyHtml = True
                    _message.Body = builder.ToString
                    ' A custom header also carries the OTP twice inside fixed text, so the code
                    ' travels in the message headers as well as in the body.
                    _message.Headers.Add("X-APIHEADER", "JallaTix_" + otp + "_All_123456_" + otp)
                    smtpClient.Send(_message)
                    End Using
                    ' The delivery-notification setting is never changed here, so it keeps its
                    ' default None, which converts to the string "0". The success table is
                    ' therefore built whenever Send returned without throwing.
                    sresponse = _message.DeliveryNotificationOptions
                    If sresponse = "0" Then
                        dt = New DataTable
                        dt.Columns.Add("Error_Code")
                        dt.Columns.Add("Error_Message")
                        dt.Columns.Add("EncryptionFlag")
                        dr = dt.NewRow()
                        dr("Error_Code") = "0"
                        dr("Error_Message") = "Success"
                        dr("EncryptionFlag") = "Y"
                        dt.Rows.Add(dr)
                        ds.Tables.Add(dt)
                        ' For trtype "S", ds already holds fnCheckEmail's table, so the count is
                        ' 2: that table becomes "Dtinformation" and the new success table becomes
                        ' "DtData". For other trtypes, ds started empty, the count is 1, and the
                        ' success table itself becomes "Dtinformation".
                        If ds.Tables.Count > 1 Then
                            ds.Tables(0).TableName = "Dtinformation"
                            ds.Tables(1).TableName = "DtData"
                        Else
                            ds.Tables(0).TableName = "Dtinformation"
                        End If
                        Return ds
                    End If
                End If
                ' Reached when the lookup flag turned sending off, returning the lookup result as
                ' it came back.
                Return ds
            End Using
        Catch ex As Exception
            ' Failures are logged with a "555" prefix and the decoded address. Unlike the save
            ' methods, this method hands the raw exception text back to the caller in the error
            ' DataSet.
            WriteLog("555" & ex.Message, ex.Source, DateTime.Now.ToString, "", email)
            Return GetErrorcode(100, ex.Message.ToString())
        Finally

        End Try
    End Function

    ' This method is used to add STP
    Public Function SaveStpConfirmationweb(ByVal fund As String,
                                                  ByVal acno As String,
                                                  ByVal scheme As String,
                                                  ByVal i_plan As String,
                                                  ByVal i_option As String,
                                                  ByVal TargetSchPln As String,
                                                  ByVal distributor As String,
                                                  ByVal subbroker As String,
                                                  ByVal euin As String,
                                                  ByVal euinvalid As String,
                                                  ByVal toscheme As String,
                                                  ByVal toplan As String,
                                                  ByVal tooption As String,
                                                  ByVal DividendOption As String,
                                                  ByVal freq As String,
                                                  ByVal trdate As String,
                                                  ByVal stdt As String,
                                                  ByVal enddt As String,
                                                  ByVal NoofTransfer As String,
                                                  ByVal amount As String,
                                                  ByVal branch As String,
                                                  ByVal trtype As String,
                                                  ByVal entby As String,
                                                  ByVal ihno As String,
                                                  ByVal refno As String,
                                                  ByVal batchno As String,
                                                  ByVal remarks As String,
                                                  ByVal barcode As String,
                                                  ByVal errno As String,
                                                  ByVal sipcategory As String,
                                                  ByVal subarncode As String,
                                                  ByVal stpday As String,
                                                  ByVal stpoption As String,
                                                    ByVal InvDistFlag As String,
                                                  ByVal Scheduleddt As String,
                                                 ByVal CustomFund As String) As DataSet
        ' Inserts one STP record through KTRACK_STPDataInsertNew_web and returns whatever result
        ' sets the procedure selects. Compared with SaveStp, it parses amount to a decimal first
        ' and also sends the schedule date and custom fund.
        Try
            ' An empty amount becomes 0, and so does Nothing, since VB compares Nothing equal to
            ' "". Other text must parse with CDec under the current culture: "1500.50" gives
            ' 1500.50, while "abc" throws and goes to the Catch before any database work.
            Dim amnt As Decimal = If(amount = "", 0D, CDec(amount))
            Dim sqlConnection As SqlConnection
            Dim sqlComm As New SqlCommand
            Dim sqlDa As SqlDataAdapter
            Dim ds As DataSet
            Dim enc As New EncodingDecoding
            ds = New DataSet
            ' The connection string is stored encoded under the KBOLT key and is only usable after
            ' TamperProofStringDecode with the "KBCONSTR" argument.
            Dim str As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()
            sqlConnection = New SqlClient.SqlConnection(TamperProofStringDecode(str, "KBCONSTR"))
            ' The adapter's SelectCommand runs the procedure; Fill opens the connection itself and
            ' closes it again afterwards because it was closed beforehand.
            sqlDa = New SqlDataAdapter("KTRACK_STPDataInsertNew_web", sqlConnection)
            sqlDa.SelectCommand.CommandType = CommandType.StoredProcedure
            sqlDa.SelectCommand.Parameters.Add("@i_fund", SqlDbType.VarChar, 150).Value = fund
            sqlDa.SelectCommand.Parameters.Add("@i_acno", SqlDbType.VarChar, 150).Value = acno
            sqlDa.SelectCommand.Parameters.Add("@i_scheme", SqlDbType.VarChar, 150).Value = scheme
            sqlDa.SelectCommand.Parameters.Add("@i_plan", SqlDbType.VarChar, 150).Value = i_plan
            sqlDa.SelectCommand.Parameters.Add("@i_option", SqlDbType.VarChar, 150).Value = i_option
            sqlDa.SelectCommand.Parameters.Add("@i_TargetSchPln", SqlDbType.VarChar, 150).Value = TargetSchPln
            sqlDa.SelectCommand.Parameters.Add("@i_distributor", SqlDbType.VarChar, 150).Value = distributor
            sqlDa.SelectCommand.Parameters.Add("@i_subbroker", SqlDbType.VarChar, 150).Value = subbroker
            sqlDa.SelectCommand.Parameters.Add("@i_euin", SqlDbType.VarChar, 150).Value = euin
            sqlDa.SelectCommand.Parameters.Add("@i_euinvalid", SqlDbType.VarChar, 150).Value = euinvalid
            sqlDa.SelectCommand.Parameters.Add("@i_toscheme", SqlDbType.VarChar, 150).Value = toscheme
            sqlDa.SelectCommand.Parameters.Add("@i_toplan", SqlDbType.VarChar, 150).Value = toplan
            sqlDa.SelectCommand.Parameters.Add("@i_tooption", SqlDbType.VarChar, 150).Value = tooption
            sqlDa.SelectCommand.Parameters.Add("@i_DividendOption", SqlDbType.VarChar, 150).Value = DividendOption
            sqlDa.SelectCommand.Parameters.Add("@i_freq", SqlDbType.VarChar, 150).Value = freq
            sqlDa.SelectCommand.Parameters.Add("@i_trdate", SqlDbType.VarChar, 150).Value = trdate
            sqlDa.SelectCommand.Parameters.Add("@i_stdt", SqlDbType.VarChar, 150).Value = stdt
            sqlDa.SelectCommand.Parameters.Add("@i_enddt", SqlDbType.VarChar, 150).Value = enddt
            sqlDa.SelectCommand.Parameters.Add("@i_NoofTransfer", SqlDbType.VarChar, 150).Value = NoofTransfer
            ' The decimal is sent through a VarChar parameter, so SqlClient converts it to text
            ' for the call.
            sqlDa.SelectCommand.Parameters.Add("@i_amount", SqlDbType.VarChar, 150).Value = amnt
            sqlDa.SelectCommand.Parameters.Add("@i_branch", SqlDbType.VarChar, 150).Value = branch
            sqlDa.SelectCommand.Parameters.Add("@i_trtype", SqlDbType.VarChar, 150).Value = trtype
            sqlDa.SelectCommand.Parameters.Add("@i_entby", SqlDbType.VarChar, 150).Value = entby
            ' The @o_ parameters keep the default Input direction, so the caller's ihno, refno,
            ' batchno and errno are sent in and nothing is read back from them; results reach the
            ' caller only through the returned tables.
            sqlDa.SelectCommand.Parameters.Add("@o_ihno", SqlDbType.VarChar, 150).Value = ihno
            sqlDa.SelectCommand.Parameters.Add("@o_refno", SqlDbType.VarChar, 150).Value = refno
            sqlDa.SelectCommand.Parameters.Add("@o_batchno", SqlDbType.VarChar, 150).Value = batchno
            sqlDa.SelectCommand.Parameters.Add("@i_remarks", SqlDbType.VarChar, 150).Value = remarks
            sqlDa.SelectCommand.Parameters.Add("@i_barcode", SqlDbType.VarChar, 150).Value = barcode
            sqlDa.SelectCommand.Parameters.Add("@o_errno", SqlDbType.VarChar, 150).Value = errno
            sqlDa.SelectCommand.Parameters.Add("@i_sip_Category", SqlDbType.VarChar, 150).Value = sipcategory
            sqlDa.SelectCommand.Parameters.Add("@i_Sub_ARN_code", SqlDbType.VarChar, 150).Value = subarncode
            sqlDa.SelectCommand.Parameters.Add("@i_STP_Day", SqlDbType.VarChar, 150).Value = stpday
            sqlDa.SelectCommand.Parameters.Add("@i_STP_Option", SqlDbType.VarChar, 150).Value = stpoption
            ' The smaller sizes here (2, 100 and 10 characters) limit how much of InvDistFlag,
            ' Scheduleddt and CustomFund is sent, compared with the 150 used above.
            sqlDa.SelectCommand.Parameters.Add("@InvDistFlag", SqlDbType.VarChar, 2).Value = InvDistFlag
            sqlDa.SelectCommand.Parameters.Add("@Schedule_Date", SqlDbType.VarChar, 100).Value = Scheduleddt
            sqlDa.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = CustomFund
            ' CommandTimeout is in seconds, so the procedure may run for up to 1000 seconds before
            ' SqlClient aborts it.
            sqlDa.SelectCommand.CommandTimeout = 1000
            ' Each result set the procedure selects becomes one table, in order.
            sqlDa.Fill(ds)
            ' If the procedure returns no result set, Tables(0) throws here, and the caller gets
            ' the generic error DataSet instead of an empty one.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds

        Catch ex As Exception
            ' The log joins the arguments with commas in parameter order, using the raw amount
            ' text and leaving out Scheduleddt and CustomFund. The caller sees only a generic
            ' message.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "SaveStpConfirmationweb ", fund + "," + acno + "," + scheme + "," + i_plan + "," + i_option + "," + TargetSchPln + "," + distributor + "," + subbroker + "," + euin + "," + euinvalid + "," + toscheme + "," + toplan + "," + tooption + "," + DividendOption + "," + freq + "," + trdate + "," + stdt + "," + enddt + "," + NoofTransfer + "," + amount + "," + branch + "," + trtype + "," + entby + "," + ihno + "," + refno + "," + batchno + "," + remarks + "," + barcode + "," + errno + "," + sipcategory + "," + subarncode + "," + stpday + "," + stpoption + "," + InvDistFlag)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try

    End Function

    ' This method is used to add STP
    Public Function SaveStp(ByVal fund As String,
                                                  ByVal acno As String,
                                                  ByVal scheme As String,
                                                  ByVal i_plan As String,
                                                  ByVal i_option As String,
                                                  ByVal TargetSchPln As String,
                                                  ByVal distributor As String,
                                                  ByVal subbroker As String,
                                                  ByVal euin As String,
                                                  ByVal euinvalid As String,
                                                  ByVal toscheme As String,
                                                  ByVal toplan As String,
                                                  ByVal tooption As String,
                                                  ByVal DividendOption As String,
                                                  ByVal freq As String,
                                                  ByVal trdate As String,
                                                  ByVal stdt As String,
                                                  ByVal enddt As String,
                                                  ByVal NoofTransfer As String,
                                                  ByVal amount As String,
                                                  ByVal branch As String,
                                                  ByVal trtype As String,
                                                  ByVal entby As String,
                                                  ByVal ihno As String,
                                                  ByVal refno As String,
                                                  ByVal batchno As String,
                                                  ByVal remarks As String,
                                                  ByVal barcode As String,
                                                  ByVal errno As String,
                                                  ByVal sipcategory As String,
                                                  ByVal subarncode As String,
                                                  ByVal stpday As String,
                                                  ByVal stpoption As String,
                                                  ByVal InvDistFlag As String) As DataSet
        ' Performs the same insertion as SaveStpConfirmationweb, but through
        ' KTRACK_STPDataInsertNew, without schedule date or custom fund, and with amount passed on
        ' as the caller's string.
        Try
            Dim sqlConnection As SqlConnection
            Dim sqlComm As New SqlCommand
            Dim sqlDa As SqlDataAdapter
            Dim ds As DataSet
            Dim enc As New EncodingDecoding
            ds = New DataSet
            Dim str As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()
            sqlConnection = New SqlClient.SqlConnection(TamperProofStringDecode(str, "KBCONSTR"))
            sqlDa = New SqlDataAdapter("KTRACK_STPDataInsertNew", sqlConnection)
            sqlDa.SelectCommand.CommandType = CommandType.StoredProcedure
            sqlDa.SelectCommand.Parameters.Add("@i_fund", SqlDbType.VarChar, 150).Value = fund
            sqlDa.SelectCommand.Parameters.Add("@i_acno", SqlDbType.VarChar, 150).Value = acno
            sqlDa.SelectCommand.Parameters.Add("@i_scheme", SqlDbType.VarChar, 150).Value = scheme
            sqlDa.SelectCommand.Parameters.Add("@i_plan", SqlDbType.VarChar, 150).Value = i_plan
            sqlDa.SelectCommand.Parameters.Add("@i_option", SqlDbType.VarChar, 150).Value = i_option
            sqlDa.SelectCommand.Parameters.Add("@i_TargetSchPln", SqlDbType.VarChar, 150).Value = TargetSchPln
            sqlDa.SelectCommand.Parameters.Add("@i_distributor", SqlDbType.VarChar, 150).Value = distributor
            sqlDa.SelectCommand.Parameters.Add("@i_subbroker", SqlDbType.VarChar, 150).Value = subbroker
            sqlDa.SelectCommand.Parameters.Add("@i_euin", SqlDbType.VarChar, 150).Value = euin
            sqlDa.SelectCommand.Parameters.Add("@i_euinvalid", SqlDbType.VarChar, 150).Value = euinvalid
            sqlDa.SelectCommand.Parameters.Add("@i_toscheme", SqlDbType.VarChar, 150).Value = toscheme
            sqlDa.SelectCommand.Parameters.Add("@i_toplan", SqlDbType.VarChar, 150).Value = toplan
            sqlDa.SelectCommand.Parameters.Add("@i_tooption", SqlDbType.VarChar, 150).Value = tooption
            sqlDa.SelectCommand.Parameters.Add("@i_DividendOption", SqlDbType.VarChar, 150).Value = DividendOption
            sqlDa.SelectCommand.Parameters.Add("@i_freq", SqlDbType.VarChar, 150).Value = freq
            sqlDa.SelectCommand.Parameters.Add("@i_trdate", SqlDbType.VarChar, 150).Value = trdate
            sqlDa.SelectCommand.Parameters.Add("@i_stdt", SqlDbType.VarChar, 150).Value = stdt
            sqlDa.SelectCommand.Parameters.Add("@i_enddt", SqlDbType.VarChar, 150).Value = enddt
            sqlDa.SelectCommand.Parameters.Add("@i_NoofTransfer", SqlDbType.VarChar, 150).Value = NoofTransfer
            ' Unlike the web variant, amount is not parsed here, so an empty or non-numeric string
            ' reaches the procedure unchanged and any rejection comes from the database.
            sqlDa.SelectCommand.Parameters.Add("@i_amount", SqlDbType.VarChar, 150).Value = amount
            sqlDa.SelectCommand.Parameters.Add("@i_branch", SqlDbType.VarChar, 150).Value = branch
            sqlDa.SelectCommand.Parameters.Add("@i_trtype", SqlDbType.VarChar, 150).Value = trtype
            sqlDa.SelectCommand.Parameters.Add("@i_entby", SqlDbType.VarChar, 150).Value = entby
            sqlDa.SelectCommand.Parameters.Add("@o_ihno", SqlDbType.VarChar, 150).Value = ihno
            sqlDa.SelectCommand.Parameters.Add("@o_refno", SqlDbType.VarChar, 150).Value = refno
            sqlDa.SelectCommand.Parameters.Add("@o_batchno", SqlDbType.VarChar, 150).Value = batchno
            sqlDa.SelectCommand.Parameters.Add("@i_remarks", SqlDbType.VarChar, 150).Value = remarks
            sqlDa.SelectCommand.Parameters.Add("@i_barcode", SqlDbType.VarChar, 150).Value = barcode
            sqlDa.SelectCommand.Parameters.Add("@o_errno", SqlDbType.VarChar, 150).Value = errno
            sqlDa.SelectCommand.Parameters.Add("@i_sip_Category", SqlDbType.VarChar, 150).Value = sipcategory
            sqlDa.SelectCommand.Parameters.Add("@i_Sub_ARN_code", SqlDbType.VarChar, 150).Value = subarncode
            sqlDa.SelectCommand.Parameters.Add("@i_STP_Day", SqlDbType.VarChar, 150).Value = stpday
            sqlDa.SelectCommand.Parameters.Add("@i_STP_Option", SqlDbType.VarChar, 150).Value = stpoption
            sqlDa.SelectCommand.Parameters.Add("@InvDistFlag", SqlDbType.VarChar, 2).Value = InvDistFlag
            sqlDa.SelectCommand.CommandTimeout = 1000
            sqlDa.Fill(ds)
            ' Renaming follows the same rule as above: the first table becomes "Dtinformation" and
            ' the second "DtData", while any further tables keep the names Fill gave them, such as
            ' "Table2".
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds

        Catch ex As Exception
            ' Logged under the "KTrack_AddPurSave " label. The log covers the arguments up to
            ' errno plus InvDistFlag, leaving out sipcategory, subarncode, stpday and stpoption.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "KTrack_AddPurSave ", fund + "," + acno + "," + scheme + "," + i_plan + "," + i_option + "," + TargetSchPln + "," + distributor + "," + subbroker + "," + euin + "," + euinvalid + "," + toscheme + "," + toplan + "," + tooption + "," + DividendOption + "," + freq + "," + trdate + "," + stdt + "," + enddt + "," + NoofTransfer + "," + amount + "," + branch + "," + trtype + "," + entby + "," + ihno + "," + refno + "," + batchno + "," + remarks + "," + barcode + "," + errno + "," + InvDistFlag)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try

    End Function


End Class
