' Reads pending NFO link rows for the ITI flow from a stored procedure, builds three encoded
' purchase URLs per row (growth, payout, reinvest), emails the agent an HTML message through CDO,
' and then runs a second stored procedure keyed by the row's slno. SendNFOLink_ITI drives the
' flow: for each row it calls Generate_NFOLink_ITI, which calls fnSendNFOlinkMail_ITI, and then it
' calls UpdateNFOLink_ITI. Connection strings and mail settings come from appSettings, and
' connection strings pass through TamperProofStringDecode before use. Failures are logged through
' WriteLog or WriteLog_WithRef and returned as fixed error strings rather than thrown.
' getKtrack_WB99_GetNextRefno_Cons is a separate lookup that returns its stored procedure's
' DataSet with the tables renamed.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Runtime.Caching
Imports System
Imports System.Text
Imports System.Web.HttpServerUtility
Imports System.Web.Script.Serialization
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Security.Cryptography
Imports System.Xml.XPath
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.EnterpriseServices
Imports System.Net.Mail
Imports System.Threading.Thread
Imports System.Math
Imports System.ServiceModel
Imports ValneTia.GetData

Partial Public Class GetData

    ''' <summary>
    ''' Entry point of the link run. ReqNo is used only for error logging and is passed on to
    ''' UpdateNFOLink_ITI; the stored procedure itself takes no parameters. The returned value is
    ''' SPRes from the last row that was processed, so earlier rows' mail results are overwritten.
    ''' It is an empty string when no rows come back.
    ''' </summary>
    Public Function SendNFOLink_ITI(ByVal ReqNo As String) As String
        Try
            Dim SPRes As String = ""
            ' The same encoder instance produces every query-string value for every row.
            Dim objENCR As New EncodingDecoding
            Dim dsOpResults As New DataSet
            Dim SPCmd As New SqlCommand
            
            ' The setting holds an encoded connection string that is decoded with the "KBCONSTR"
            ' key before SqlConnection sees it. The same pattern is repeated in each database
            ' method below.
            Dim encodedConnection As String = ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim connection As SqlConnection = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim sdaOLTDetails As New SqlDataAdapter("ktrack_iti_link_get", connection)
            sdaOLTDetails.SelectCommand.CommandType = CommandType.StoredProcedure
            ' CommandTimeout is in seconds, so the stored procedure may run for up to ten minutes
            ' before Fill throws into the catch block.
            sdaOLTDetails.SelectCommand.CommandTimeout = 600
            ' Fill opens and closes the closed connection itself, so no explicit Open or Close is
            ' needed here.
            sdaOLTDetails.Fill(dsOpResults)

            Dim errstr As String = ""
            Dim agentemail As String
            Dim agentname As String
            Dim mobile As String
            If dsOpResults.Tables.Count > 0 Then
                ' Only the first result set is used, and it is renamed so later code and any
                ' serialized output see a fixed table name.
                dsOpResults.Tables(0).TableName = "Dtinformation"
                If dsOpResults.Tables(0).Rows.Count > "0" Then
                    For i = 0 To dsOpResults.Tables(0).Rows.Count - 1
                        ' ToString on a DBNull cell gives an empty string, so a null growth,
                        ' payout or reinvest value still produces a URL whose qparam encodes an
                        ' empty value.
                        Dim slno As String = dsOpResults.Tables(0).Rows(i)("slno").ToString()
                        Dim growth As String = dsOpResults.Tables(0).Rows(i)("growth").ToString()
                        Dim payout As String = dsOpResults.Tables(0).Rows(i)("payout").ToString()
                        Dim reinvest As String = dsOpResults.Tables(0).Rows(i)("reinvest").ToString()

                        ' Each URL is the ITINFOlink setting followed by four encoded query
                        ' values. For example, with growth "X" the query is "Mob=" + Encode("NFO")
                        ' + "&qparam=" + Encode("X") + "&InvDistflag=" + Encode("W") + "&nfoiti="
                        ' + Encode("Y"). The three URLs differ only in qparam.
                        Dim encgrowth As String = ConfigurationManager.AppSettings("ITINFOlink").ToString() + "Mob=" + objENCR.Encode("NFO") + "&qparam=" + objENCR.Encode(growth) + "&InvDistflag=" + objENCR.Encode("W") + "&nfoiti=" + objENCR.Encode("Y")
                        Dim encpayout As String = ConfigurationManager.AppSettings("ITINFOlink").ToString() + "Mob=" + objENCR.Encode("NFO") + "&qparam=" + objENCR.Encode(payout) + "&InvDistflag=" + objENCR.Encode("W") + "&nfoiti=" + objENCR.Encode("Y")
                        Dim encreinvest As String = ConfigurationManager.AppSettings("ITINFOlink").ToString() + "Mob=" + objENCR.Encode("NFO") + "&qparam=" + objENCR.Encode(reinvest) + "&InvDistflag=" + objENCR.Encode("W") + "&nfoiti=" + objENCR.Encode("Y")

                        If encgrowth <> "" And encpayout <> "" And encreinvest <> "" Then
                            Dim dsData As New DataSet
                            ' agentname, agentemail and mobile are declared outside the loop. When
                            ' a column is missing, each keeps the previous row's value, or Nothing
                            ' on the first row. Columns.Contains keeps an absent column from
                            ' throwing.
                            If dsOpResults.Tables(0).Columns.Contains("agentname") Then
                                agentname = dsOpResults.Tables(0).Rows(i)("agentname").ToString()
                            End If
                            If dsOpResults.Tables(0).Columns.Contains("email") Then
                                agentemail = dsOpResults.Tables(0).Rows(i)("email").ToString()
                            End If
                            If dsOpResults.Tables(0).Columns.Contains("mobile") Then
                                mobile = dsOpResults.Tables(0).Rows(i)("mobile").ToString()
                            End If

                            ' Mail is attempted before the update procedure runs. The update runs
                            ' even when the mail did not report success, and its return value is
                            ' not inspected.
                            SPRes = Generate_NFOLink_ITI(mobile, agentname, agentemail, "W", encgrowth, encpayout, encreinvest)
                            UpdateNFOLink_ITI(ReqNo, slno, encgrowth, encpayout, encreinvest)

                        End If

                    Next
                End If
            End If

            Return SPRes

        Catch ex As Exception
            Dim errstr As String = ""
            ' Any exception stops the loop, so rows after the failing one are not mailed in this
            ' call. The caller gets a fixed message, and the detail appears only in the log under
            ' "KTrack_NFOLink".
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, Date.Now.ToString(), "KTrack_NFOLink", errstr)
            Return "Something went wrong"
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Passes only slno to KTrack_get_NFOLink_iti; the three URL parameters are received but not
    ''' sent to the procedure. It returns "" after Fill succeeds and a GetErrorcode result on
    ''' failure. Any rows the procedure returns stay in a local DataSet.
    ''' </summary>
    Public Function UpdateNFOLink_ITI(ByVal ReqNo As String, ByVal slno As String, ByVal growthurl As String, ByVal payouturl As String, ByVal reinvesturl As String) As String
        Try
            Dim objENCR As New EncodingDecoding
            Dim dsOpResults As New DataSet
            Dim SPCmd As New SqlCommand

            Dim encodedConnection As String = ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim connection As SqlConnection = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim sdaOLTDetails As New SqlDataAdapter("KTrack_get_NFOLink_iti", connection)
            ' slno is sent as VarChar(30), so a longer value would be truncated or rejected by SQL
            ' Server when the procedure is called.
            sdaOLTDetails.SelectCommand.Parameters.Add("@slno", SqlDbType.VarChar, 30).Value = slno
            sdaOLTDetails.SelectCommand.CommandType = CommandType.StoredProcedure
            sdaOLTDetails.SelectCommand.CommandTimeout = 600
            sdaOLTDetails.Fill(dsOpResults)

            Return ""

        Catch ex As Exception
            ' The log carries slno so the failing row can be found again.
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, Date.Now.ToString(), "KTrack_get_NFOLink_iti", "slno=" + slno)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Sends the email when an address is present and returns "Success" only when
    ''' fnSendNFOlinkMail_ITI reports success, compared case-insensitively. Otherwise the function
    ''' reaches its end without a Return and yields Nothing, the String default. On an exception it
    ''' returns a GetErrorcode result.
    ''' </summary>
    Public Function Generate_NFOLink_ITI(ByVal mobile As String, ByVal agentname As String, ByVal agentemail As String, ByVal invdistflag As String, ByVal growthurl As String, ByVal payouturl As String, ByVal reinvesturl As String) As String

        Try
            Dim resmail As String = ""
            Dim errstr As String = ""
            ' In Visual Basic, Nothing compares equal to "", so an email left as Nothing from the
            ' caller's carry-over also skips sending.
            If agentemail <> "" Then
                resmail = fnSendNFOlinkMail_ITI("ITI", agentname, agentemail, invdistflag, growthurl, payouturl, reinvesturl)
            End If

            If mobile <> "" Then

            End If
            ' resmail starts as "", so when no email was sent this test fails and no value is
            ' returned.
            If resmail.ToUpper = "SUCCESS" Then
                Return "Success"
            End If

        Catch ex As Exception
            ' All link inputs are written to the log as one comma-joined string to help diagnose
            ' the failure.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString(), "Generate_NFOLink_ITI", mobile + "," + agentemail + "," + growthurl + "," + payouturl + "," + reinvesturl)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Builds a fixed HTML body, sends it through a late-bound CDO.Message COM object configured
    ''' from appSettings, and returns "Success" or "Something went wrong". The sender address is the
    ''' ITINFOMailId setting, and NFOMailBCC receives a blind copy of every message.
    ''' </summary>
    Public Function fnSendNFOlinkMail_ITI(ByVal fund As String, ByVal agentname As String, ByVal agentemail As String, ByVal invdistflag As String, ByVal growthurl As String, ByVal payouturl As String, ByVal reinvesturl As String) As String
        Try
            Dim deliveryOption As String
            Dim strMailTo As String = ""

            ' Every setting read here uses ToString on the AppSettings value, so a missing key
            ' causes a NullReferenceException and returns through the catch path.
            Dim servername As String = ConfigurationManager.AppSettings("Server").ToString()
            Dim smtpUserName As String = ConfigurationManager.AppSettings("smtpUserName").ToString()
            Dim smtppassword As String = ConfigurationManager.AppSettings("smtpPassword").ToString()
            Dim serverport As String = ConfigurationManager.AppSettings("smtpserverport").ToString()
            Dim sendusing As String = ConfigurationManager.AppSettings("sendusing").ToString()
            Dim smtpauthenticate As String = ConfigurationManager.AppSettings("smtpauthenticate").ToString()
            Dim NFOMailBCC As String = ConfigurationManager.AppSettings("NFOMailBCC").ToString()
            strMailTo = ConfigurationManager.AppSettings("ITINFOMailId").ToString()
            Dim strBody As New StringBuilder
            
            strBody.Append("<html><body><table class='w_100' align='center' width='800' border='0' cellspacing='0' cellpadding='0' style='border: 1px solid #cccccc;'>")
            strBody.Append("<tr><td><img class='w_100' style='display: block; border: 0px;' src='http://img.imgnch2.com/ml/81720/20201204/2/images/Emailer_01.png' width='800' height='589' /></td></tr>")
            strBody.Append("<tr><td bgcolor='#de3b21' align='left' style='font-size: 16px; line-height: 24px; color: #ffffff; font-family: Arial, Helvetica, sans-serif; margin:0; padding-left:30px; padding-right:30px; padding-bottom:20px; padding-top:20px;'>Dear Partner,</td></tr>")
            strBody.Append("<tr><td bgcolor='#de3b21' align='left' style='font-size: 16px; line-height: 24px; color: #ffffff; font-family: Arial, Helvetica, sans-serif; margin:0; padding-left:30px; padding-right:30px; padding-bottom:20px;'>We sincerely hope that you and your family is safe and healthy. Hope you are taking all precautions to keep yourself safe.</td></tr>")
            strBody.Append("<tr><td bgcolor='#de3b21' align='left' style='font-size: 16px; line-height: 24px; color: #ffffff; font-family: Arial, Helvetica, sans-serif; margin:0; padding-left:30px; padding-right:30px; padding-bottom:20px;'>One of the things we've learned from the pandemic is that large companies have significant advantages compared to others. Big companies sail through turbulent times quite easily.</td></tr>")
            strBody.Append("<tr><td bgcolor='#de3b21' align='left' style='font-size: 16px; line-height: 24px; color: #ffffff; font-family: Arial, Helvetica, sans-serif; margin:0; padding-left:30px; padding-right:30px; padding-bottom:20px;'>Your customers must be eager to know where they can invest in these uncertain times with relative stability and generate wealth in the long run.</td></tr>")
            strBody.Append("<tr><td bgcolor='#de3b21' align='left' style='font-size: 16px; line-height: 24px; color: #ffffff; font-family: Arial, Helvetica, sans-serif; margin:0; padding-left:30px; padding-right:30px; padding-bottom:20px;'>As a solution, we would like to introduce the Northwind Bluechip Scheme. This fund seeks to invest in the top 100 large cap stocks by market capitalisation as per AMFI classification. The fund aims to invest in large companies that are leaders in their respective fields and have a good track record.</td></tr>")
            strBody.Append("<tr><td bgcolor='#de3b21' align='left' style='font-size: 16px; line-height: 24px; color: #ffffff; font-family: Arial, Helvetica, sans-serif; margin:0; padding-left:30px; padding-right:30px; padding-bottom:20px;'>Remember the <strong>Bigs Sail Through</strong></td></tr>")
            strBody.Append("<tr><td><img class='w_100' style='display: block; border: 0px;' src='http://img.imgnch2.com/ml/81720/20201204/2/images/Emailer_03.png' width='800' height='1083' /></td></tr>")
            strBody.Append("<tr><td><a href='https://www.fundhouse.example/products/equity-funds/bluechip-scheme' target='_blank'><img class='w_100' style='display: block; border: 0px;' src='http://img.imgnch2.com/ml/81720/20201204/2/images/Emailer_04.png' width='800' height='204' /></a></td></tr>")
            strBody.Append("<tr><td><img class='w_100' style='display: block; border: 0px;' src='http://img.imgnch2.com/ml/81720/20201204/2/images/Emailer_05.png' width='800' height='68' /></td></tr>")
            strBody.Append("<tr><td><table class='w_100' width='100%' border='0' cellspacing='0' cellpadding='0'>")
            ' Both anchors in this row take their href from growthurl, so clicking either opens
            ' the agent-specific growth link.
            strBody.Append("<tr><td><a class='w_100' style='display: block; border: 1px; width: 185px; height: 60px; margin-left: 80px; background: #de3b21; padding:10px; text-align: center; border-radius: 5px; color: white; text-decoration: none !important;' href='" + growthurl + "'>Copy your ARN hard coded INVESTMENT LINK and share with your investors:</a></td>")
            strBody.Append("<td><a class='w_100' style='display: block; border: 2px solid #de3b21; width: 400px; height: 60px; background: white; padding:10px;padding-top:10px; text-align: left; border-radius: 5px; color: #0E286D; text-decoration: none !important;' href='" + growthurl + "'> https://mfs.registrar.example/mfs/investorservices/onlinepurchase/mobilepurchaseconfirmation1.aspx?Mob=TkZP&qparam=MjQxNwAA&InvDistflag=VwAA&nfoiti=WQ==</a></td></tr></table></td></tr>")
            strBody.Append("<tr><td><img class='w_100' style='display: block; border: 0px;' src='http://img.imgnch2.com/ml/81720/20201204/2/images/Emailer_07.png' width='800' height='301' /></td></tr>")
            strBody.Append("<tr><td><table class='w_100' width='100%' border='0' cellspacing='0' cellpadding='0'>")
            strBody.Append("<tr><td><img class='w_100' style='display:block; border:0px;'  src='http://img.imgnch2.com/ml/81720/20201203/1/images/emailer-large-cap-Colleagues_14.jpg' width='215' height='23' /></td>")
            strBody.Append("<td><a href='tel:1800555010' target='_blank'><img class='w_100' style='display:block; border:0px;'  src='http://img.imgnch2.com/ml/81720/20201203/1/images/emailer-large-cap-Colleagues_15.jpg' width='105' height='23' /></a></td>")
            strBody.Append("<td><a href='mailto:partners@fundhouse.example' target='_blank'><img class='w_100' style='display:block; border:0px;'  src='http://img.imgnch2.com/ml/81720/20201203/1/images/emailer-large-cap-Colleagues_16.jpg' width='160' height='23' /></a></td>")
            strBody.Append("<td><a href='https://www.fundhouse.example/' target='_blank'><img class='w_100' style='display:block; border:0px;'  src='http://img.imgnch2.com/ml/81720/20201203/1/images/emailer-large-cap-Colleagues_17.jpg' width='116' height='23' /></a></td>")
            strBody.Append("<td><img class='w_100' style='display:block; border:0px;'  src='http://img.imgnch2.com/ml/81720/20201203/1/images/emailer-large-cap-Colleagues_18.jpg' width='204' height='23' /></td></tr></table></td></tr>")
            strBody.Append("<tr><td><table class='w_100' width='100%' border='0' cellspacing='0' cellpadding='0'>")
            strBody.Append("<tr><td><img class='w_100' style='display:block; border:0px;'  src='http://img.imgnch2.com/ml/81720/20201203/1/images/emailer-large-cap-Colleagues_19.jpg' width='373' height='34' /></td>")
            strBody.Append("<td><a href='https://m.facebook.com/FundHouseExample/' target='_blank'><img class='w_100' style='display:block; border:0px;'  src='http://img.imgnch2.com/ml/81720/20201203/1/images/emailer-large-cap-Colleagues_20.jpg' width='39' height='34' /></a></td>")
            strBody.Append("<td><a href='https://twitter.com/fundhouseexample?ref_src=twsrc^google|twcamp^serp|twgr^author'><img class='w_100' style='display:block; border:0px;'  src='http://img.imgnch2.com/ml/81720/20201203/1/images/emailer-large-cap-Colleagues_21.jpg' width='34' height='34' /></a></td>")
            strBody.Append("<td><a href='https://www.instagram.com/fundhouseexample/' target='_blank'><img class='w_100' style='display:block; border:0px;'  src='http://img.imgnch2.com/ml/81720/20201203/1/images/emailer-large-cap-Colleagues_22.jpg' width='34' height='34' /></a></td>")
            strBody.Append("<td><a href='https://www.youtube.com/channel/UC0000000000000000000000' target='_blank'><img class='w_100' style='display:block; border:0px;'  src='http://img.imgnch2.com/ml/81720/20201203/1/images/emailer-large-cap-Colleagues_23.jpg' width='33' height='34' /></a></td>")
            strBody.Append("<td><a href='https://www.linkedin.com/company/fundhouse-example/?originalSubdomain=in' target='_blank'><img class='w_100' style='display:block; border:0px;'  src='http://img.imgnch2.com/ml/81720/20201203/1/images/emailer-large-cap-Colleagues_24.jpg' width='43' height='34' /></a></td>")
            strBody.Append("<td><img class='w_100' style='display:block; border:0px;'  src='http://img.imgnch2.com/ml/81720/20201203/1/images/emailer-large-cap-Colleagues_25.jpg' width='244' height='34' />;</td></tr></table></td></tr>")
            strBody.Append("<tr><td><img class='w_100' style='display:block; border:0px;'  src='http://img.imgnch2.com/ml/81720/20201203/1/images/emailer-large-cap-Colleagues_26.jpg' width='800' height='25' /></td>")
            strBody.Append("</tr></table></body></html>")

            Dim objCDOMail As Object

            ' CreateObject needs the CDO COM component registered on the server. Calls on
            ' objCDOMail are resolved at run time, so misspelled members only fail when the code
            ' executes.
            objCDOMail = Microsoft.VisualBasic.Interaction.CreateObject("CDO.Message")

            ' CDO configuration fields are keyed by schema URIs and do not take effect until
            ' Update is called.
            With objCDOMail.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = servername
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = serverport
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendusing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = smtpauthenticate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = smtpUserName
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = smtppassword
                .Update()
            End With

            With objCDOMail.Fields
                ' A custom header tags each message with the agent name and email, so individual
                ' sends can be traced.
                .Item("urn:schemas:mailheader:X-APIHEADER") = "NFOITI_" + agentname + "_" + agentemail
                .Update()
            End With
            With objCDOMail
                .From = strMailTo
                .To = agentemail
                .bcc = NFOMailBCC
                .subject = "A Big Opportunity After a Decade! Remember Bigs Sail Through"
                .htmlBody = Convert.ToString(strBody)
                ' Send is synchronous. An SMTP or authentication error throws here and is handled
                ' by the catch block.
                .Send()
            End With

            objCDOMail = Nothing
            deliveryOption = Nothing
            Dim message As New MailMessage()

            ' The success test reads a newly created MailMessage, not the CDO message. Its
            ' DeliveryNotificationOptions defaults to None (numeric 0), and assigning it to the
            ' String gives "0", so the comparison below holds.
            deliveryOption = message.DeliveryNotificationOptions
            If deliveryOption = "0" Then
                Return "Success"
            Else
                Return "Something went wrong"
            End If

        Catch ex As Exception
            ' Only the address and the growth URL are logged, enough to tell which agent's send
            ' failed.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString(), "fnSendNFOlinkMail_ITI", agentemail + "," + growthurl)
            Return "Something went wrong"
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Calls Ktrack_WB99_GetNextRefno_Cons on the database from the MFDWEB setting with three
    ''' VarChar parameters and returns the DataSet with its tables renamed. On failure it logs the
    ''' parameters and returns the GetErrorcode result.
    ''' </summary>
    Public Function getKtrack_WB99_GetNextRefno_Cons(ByVal ReqNo As String, ByVal Ref_type As String, ByVal trno As String, ByVal OutPutFlag As String) As DataSet
        Try
            Dim objENCR As New EncodingDecoding
            Dim dsOpResults As New DataSet
            Dim SPCmd As New SqlCommand

            Dim encodedConnection As String = ConfigurationManager.AppSettings("MFDWEB").ToString()
            Dim connection As SqlConnection = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim sdaOLTDetails As New SqlDataAdapter("Ktrack_WB99_GetNextRefno_Cons", connection)
            sdaOLTDetails.SelectCommand.CommandType = CommandType.StoredProcedure
            sdaOLTDetails.SelectCommand.Parameters.Add("@Ref_type", SqlDbType.VarChar, 50).Value = Ref_type
            sdaOLTDetails.SelectCommand.Parameters.Add("@trno", SqlDbType.VarChar, 50).Value = trno
            sdaOLTDetails.SelectCommand.Parameters.Add("@OutPutFlag", SqlDbType.VarChar, 10).Value = OutPutFlag
            ' This lookup allows 1000 seconds, longer than the ten-minute timeout used in the link
            ' methods.
            sdaOLTDetails.SelectCommand.CommandTimeout = 1000
            sdaOLTDetails.Fill(dsOpResults)


            ' With two or more result sets, the first two are renamed and any extra tables keep
            ' their default names. With none, Tables(0) throws and the catch path runs.
            If dsOpResults.Tables.Count > 1 Then
                dsOpResults.Tables(0).TableName = "Dtinformation"
                dsOpResults.Tables(1).TableName = "DtData"
            Else
                dsOpResults.Tables(0).TableName = "Dtinformation"

            End If

            Return dsOpResults

        Catch ex As Exception
            ' The parameter values are joined in the same "@name=value" form as the procedure's
            ' arguments, so the call can be replayed from the log.
            Dim ErrorPar As String = "@Ref_type=" + Ref_type + ",@trno=" + trno + ",@OutPutFlag=" + OutPutFlag
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, Date.Now.ToString(), "Ktrack_WB99_GetNextRefno_Cons", ErrorPar)
            Return GetErrorcode(100, String.Concat(ReqNo, "Error occured while processing the Request"))
        Finally

        End Try
    End Function
End Class
