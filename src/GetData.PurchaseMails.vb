' Sends confirmation mails for purchase and redemption requests and starts the OTP link step that
' follows them. The main entry reads the investor profile through a stored procedure and takes
' recipients and reference values from row 0 of table 1 of the transaction DataSet. It then calls
' the confirmation-log save and the investor and distributor mail builders, generates the OTP
' link, and returns the profile tables under fixed names. A second entry skips the lookup and only
' sends the two mails, and a third follows the main flow without the M user-type branch. The last
' method sends a plain investor mail with a confirmation link through late-bound CDO.
Imports System.Data
Imports System.Web
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Security.Cryptography
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json
Imports System.Web.UI.WebControls
Imports System.Net.Mail
Imports System.Text
Imports System.Configuration
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Partial Public Class GetData
    ''' <summary>
    ''' On success, returns the profile DataSet from the stored procedure with its first two tables
    ''' renamed. If anything in the Try throws, it returns the GetErrorcode(100, ...) DataSet
    ''' instead. Both Dstraninfo and the profile result need a table at index 1 with at least one
    ''' row, because row 0 is read without a count check. UserType is compared case-insensitively.
    ''' Values other than A, W, G and M send no mail and skip the OTP step, but still get the
    ''' renamed profile back.
    ''' </summary>
    Public Function SentpurchasemailRed_distributor(Dstraninfo As DataSet, fund As String, acno As String, Url As String, Otp As String, TranType As String, UserType As String, TranNo As String, PAn As String, Entby As String, Customfund As String, Optional Os As String = "") As DataSet
        Try
            Dim cn As SqlConnection
            Dim mySqlDataAdapter As SqlDataAdapter
            Dim dsoutput As New DataSet
            Dim CnnString As String
            Dim ED As New EncodingDecoding
            Dim Folio As String = ""
            Dim custemail As String = ""
            Dim reference As String = ""
            Dim cmd As New SqlCommand
            Dim mobile As String = ""
            Dim KARVYMFS As String = ConfigurationManager.AppSettings("KARVYMFS").ToString
            ' The connection string is an app setting passed through TamperProofStringDecode. The
            ' adapter opens and closes the connection itself during Fill.
            cn = New SqlConnection(TamperProofStringDecode(KARVYMFS, "KBCONSTR"))
            mySqlDataAdapter = New SqlDataAdapter("KTrack_GetProfile_V17", cn)
            mySqlDataAdapter.SelectCommand.CommandType = CommandType.StoredProcedure
            mySqlDataAdapter.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar, 150).Value = fund
            mySqlDataAdapter.SelectCommand.Parameters.Add("@Acno", SqlDbType.VarChar, 150).Value = acno
            mySqlDataAdapter.SelectCommand.Parameters.Add("@PAN", SqlDbType.VarChar, 15).Value = PAn
            ' CommandTimeout is in seconds, so the procedure may run up to 1000 seconds instead of
            ' the 30-second default.
            mySqlDataAdapter.SelectCommand.CommandTimeout = 1000
            mySqlDataAdapter.Fill(dsoutput)
            mobile = ""
            ' A profile table without cm_mobile counts as a not-found result. The raw profile
            ' DataSet is returned at once with its tables unnamed, and no mail, log or OTP step
            ' runs. If table 1 is missing altogether, the index throws and the caller gets the
            ' error DataSet.
            If dsoutput.Tables(1).Columns.Contains("cm_mobile") Then
                mobile = dsoutput.Tables(1).Rows(0)("cm_mobile").ToString
            Else
                Return dsoutput

            End If
            ''''''''''''Mail Subsending To Distributer' Details and Following CC Address''''''''''''''''''
            If (UserType.ToUpper = "A" Or UserType.ToUpper = "W" Or UserType.ToUpper = "G" Or UserType.ToUpper = "M") Then
                ' The M user type writes the confirmation-link log and uses the investor and
                ' distributor builders. A, W and G use only the purchase distributor builder
                ' below.
                If UserType.ToUpper = "M" Then

                    ' The reference starts from refno1. For ISIP transactions, a refno column
                    ' replaces it when present, so TranType "isip" with both columns ends with
                    ' refno's value.
                    If Dstraninfo.Tables(1).Columns.Contains("refno1") Then
                        reference = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("refno1"))

                    End If

                    If TranType.ToUpper = "ISIP" Then
                        If Dstraninfo.Tables(1).Columns.Contains("refno") Then
                            reference = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("refno"))

                        End If
                    End If


                    ' Folio defaults to dd_appno. For S or REDEMPTION in any case, a REFNO column
                    ' overrides it, so a redemption row carrying both ends with REFNO's value.
                    If Dstraninfo.Tables(1).Columns.Contains("dd_appno") Then
                        Folio = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_appno"))

                    End If

                    If TranType.ToUpper = "S" Or TranType.ToUpper = "REDEMPTION" Then
                        If Dstraninfo.Tables(1).Columns.Contains("REFNO") Then
                            Folio = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("REFNO"))

                        End If

                    End If


                    If Dstraninfo.Tables(1).Columns.Contains("email") Then
                        custemail = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("email"))
                    End If

                    ' dd_email wins over email whenever the column exists, even if its value is
                    ' empty. Convert.ToString turns DBNull into an empty string, which then lets
                    ' the profile's cm_email step in below.
                    If Dstraninfo.Tables(1).Columns.Contains("dd_email") Then
                        custemail = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_email"))
                    End If

                    ' The profile address is used only when both transaction columns were absent
                    ' or gave an empty string.
                    If custemail = "" Then
                        If dsoutput.Tables(1).Columns.Contains("cm_email") Then
                            custemail = dsoutput.Tables(1).Rows(0)("cm_email").ToString

                        End If

                    End If


                    ' An empty or Nothing reference is sent to the log as "0".
                    If reference = Nothing Or reference = "" Then
                        reference = "0"
                    End If


                    ' The log save runs before either mail builder. If it throws, no mail is
                    ' attempted and the caller gets the error DataSet.
                    ktrack_DIT_txncnfmlink_log_save_taltevia(fund, reference, UserType, Url, custemail, Entby, Folio, Customfund)

                    ' The investor builder gets the full URL, the OS hint and the OTP, along with
                    ' the profile DataSet and the transaction data.
                    PrepareMail_TalteviaDIT_Inv(Dstraninfo, dsoutput, "", "pk12354", Url, PAn, Os, UserType, Otp)

                    Dim distributername As String = ""
                    Dim ententby As String = ""
                    ' If arncode is present it overrides dd_Distributor; both values are
                    ' upper-cased. dd_entby is copied as read.
                    If Dstraninfo.Tables(1).Columns.Contains("dd_Distributor") Then
                        distributername = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_Distributor")).ToUpper.ToString
                    End If
                    If Dstraninfo.Tables(1).Columns.Contains("arncode") Then
                        distributername = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("arncode")).ToUpper.ToString
                    End If
                    If Dstraninfo.Tables(1).Columns.Contains("dd_entby") Then
                        ententby = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_entby")).ToString
                    End If
                    ' The distributor mail depends on both agentname and agentemail columns
                    ' existing in the transaction table. Only column presence is tested, not
                    ' whether the values are filled.
                    If Dstraninfo.Tables(1).Columns.Contains("agentname") = True And Dstraninfo.Tables(1).Columns.Contains("agentemail") = True Then
                        PrepareMail_TalteviaDIT_Dist(Dstraninfo, dsoutput, "", "pk12354", "", PAn, UserType)
                    End If
                    ' This check applies only when the one above did not send. A PAUS row carrying
                    ' agentname and agentmailid without agentemail goes through this call.
                    If Dstraninfo.Tables(1).Columns.Contains("trtype") Then
                        ' The PAUS match compares the raw trtype text, so it is case-sensitive,
                        ' unlike the upper-cased TRtype read further down.
                        If Dstraninfo.Tables(1).Rows(0)("trtype").ToString = "PAUS" Then
                            If Dstraninfo.Tables(1).Columns.Contains("agentname") = True And Dstraninfo.Tables(1).Columns.Contains("agentmailid") = True And Dstraninfo.Tables(1).Columns.Contains("agentemail") = False Then
                                PrepareMail_TalteviaDIT_Dist(Dstraninfo, dsoutput, "", "pk12354", "", PAn, UserType)
                            End If
                        End If
                    End If


                Else

                    If (UserType.ToUpper = "A" Or UserType.ToUpper = "W" Or UserType.ToUpper = "G") Then
                        ' A, W and G first get a distributor mail carrying the confirmation URL.
                        ' The agent checks below may send a second one through the same builder
                        ' with an empty URL. For example, UserType "w" with agentname and
                        ' agentemail columns makes two calls, the first with Url and the second
                        ' with an empty string.
                        PrepareMail_Purchase_SendToDistributor(Dstraninfo, dsoutput, "", "pk12354", Url, PAn, UserType)
                        Dim distributername As String = ""
                        Dim ententby As String = ""
                        If Dstraninfo.Tables(1).Columns.Contains("dd_Distributor") Then
                            distributername = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_Distributor")).ToUpper.ToString
                        End If
                        If Dstraninfo.Tables(1).Columns.Contains("arncode") Then
                            distributername = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("arncode")).ToUpper.ToString
                        End If

                        If Dstraninfo.Tables(1).Columns.Contains("dd_entby") Then
                            ententby = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_entby")).ToString
                        End If
                        If Dstraninfo.Tables(1).Columns.Contains("agentname") = True And Dstraninfo.Tables(1).Columns.Contains("agentemail") = True Then
                            PrepareMail_Purchase_SendToDistributor(Dstraninfo, dsoutput, "", "pk12354", "", PAn, UserType)
                        End If
                        If Dstraninfo.Tables(1).Columns.Contains("trtype") Then
                            If Dstraninfo.Tables(1).Rows(0)("trtype").ToString = "PAUS" Then
                                ' This PAUS case requires agentemail to be absent, while the check
                                ' above requires it to be present. So at most one extra call
                                ' follows the first.
                                If Dstraninfo.Tables(1).Columns.Contains("agentname") = True And Dstraninfo.Tables(1).Columns.Contains("agentmailid") = True And Dstraninfo.Tables(1).Columns.Contains("agentemail") = False Then
                                    PrepareMail_Purchase_SendToDistributor(Dstraninfo, dsoutput, "", "pk12354", "", PAn, UserType)
                                End If
                            End If
                        End If

                    End If
                End If
            End If
            Dim TRtype As String = ""

            ' trtype is upper-cased before it reaches the OTP step, and stays empty when the
            ' column is absent.
            If Dstraninfo.Tables(1).Columns.Contains("trtype") = True Then
                TRtype = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("trtype")).ToUpper
            End If

            If (UserType.ToUpper = "A" Or UserType.ToUpper = "W" Or UserType.ToUpper = "G" Or UserType.ToUpper = "M") Then
                ' OTP link generation runs only for the four mail-sending user types, after their
                ' mails, and receives the mobile number read from the profile.
                Dim dsotp As DataSet = KTrack_GenerateOTP_URL(fund, acno, Otp, mobile, TranType, TranNo, Url, TRtype, PAn, UserType)
            End If
            If dsoutput.Tables.Count > 1 Then
                ' Callers look the profile tables up by these names.
                dsoutput.Tables(0).TableName = "Dtinformation"
                dsoutput.Tables(1).TableName = "DtData"
            Else
                dsoutput.Tables(0).TableName = "Dtinformation"
            End If
            Return dsoutput
        Catch ex As Exception
            ' Logs under the SentpurchasemailRed label with fund and account number, then returns
            ' the code-100 error DataSet instead of throwing.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "SentpurchasemailRed ", fund & "," & acno)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Sends the investor mail and then the distributor mail on every call. There is no profile
    ''' lookup, user-type test, confirmation-link log or OTP step. Any exception is logged and
    ''' answered with the code-100 error DataSet.
    ''' </summary>
    Public Function SentpurchasemailRed_distributor_onboarding(Dstraninfo As DataSet, fund As String, acno As String, Url As String, Otp As String, TranType As String, UserType As String, TranNo As String, PAn As String, Entby As String, Customfund As String, Optional Os As String = "") As DataSet
        Dim ds As DataSet
        Dim cn As SqlConnection
        Dim mySqlDataAdapter As SqlDataAdapter
        Dim cmd As SqlCommand
        Try
            ''''''''''''Mail Subsending To Distributer' Details and Following CC Address''''''''''''''''''
            PrepareMail_TalteviaDIT_Inv(Dstraninfo, ds, "", "pk12354", Url, PAn, Os, UserType, Otp)
            ' The distributor mail goes out with an empty URL, without the agent-column checks the
            ' main method applies.
            PrepareMail_TalteviaDIT_Dist(Dstraninfo, ds, "", "pk12354", "", PAn, UserType)
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "SentpurchasemailRed ", fund & "," & acno)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Repeats the profile lookup, mail and table-naming steps of SentpurchasemailRed_distributor,
    ''' but has no M branch and no confirmation-link log. Only A, W and G get the purchase
    ''' distributor mails, yet the OTP step runs for every user type, including those that sent no
    ''' mail.
    ''' </summary>
    Public Function SentpurchasemailRed_distributor_16072020(Dstraninfo As DataSet, fund As String, acno As String, Url As String, Otp As String, TranType As String, UserType As String, TranNo As String, PAn As String, Optional Os As String = "") As DataSet
        Try
            Dim cn As SqlConnection
            Dim mySqlDataAdapter As SqlDataAdapter
            Dim dsoutput As New DataSet
            Dim dsTxninfo As DataSet
            Dim CnnString As String
            Dim ED As New EncodingDecoding
            Dim mobileno As String = ""

            Dim cmd As New SqlCommand
            Dim KARVYMFS As String = ConfigurationManager.AppSettings("KARVYMFS").ToString
            cn = New SqlConnection(TamperProofStringDecode(KARVYMFS, "KBCONSTR"))
            mySqlDataAdapter = New SqlDataAdapter("KTrack_GetProfile_V17", cn)
            mySqlDataAdapter.SelectCommand.CommandType = CommandType.StoredProcedure
            mySqlDataAdapter.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar, 150).Value = fund
            mySqlDataAdapter.SelectCommand.Parameters.Add("@Acno", SqlDbType.VarChar, 150).Value = acno
            mySqlDataAdapter.SelectCommand.Parameters.Add("@PAN", SqlDbType.VarChar, 15).Value = PAn
            mySqlDataAdapter.SelectCommand.CommandTimeout = 1000
            mySqlDataAdapter.Fill(dsoutput)

            mobileno = ""

            ' Without cm_mobile in the profile table, the unnamed profile is returned and neither
            ' the mails nor the OTP step run.
            If dsoutput.Tables(1).Columns.Contains("cm_mobile") Then
                mobileno = dsoutput.Tables(1).Rows(0)("cm_mobile").ToString
            Else
                Return dsoutput
            End If
            ''''''''''''Mail Subsending To Distributer' Details and Following CC Address''''''''''''''''''
            If (UserType.ToUpper = "A" Or UserType.ToUpper = "W" Or UserType.ToUpper = "G") Then
                PrepareMail_Purchase_SendToDistributor(Dstraninfo, dsoutput, "", "pk12354", Url, PAn, UserType)
                ' Same agent rules as the main method. A second call with an empty URL follows
                ' when agentname and agentemail exist, or for PAUS rows with agentmailid but no
                ' agentemail.
                If Dstraninfo.Tables(1).Columns.Contains("agentname") = True And Dstraninfo.Tables(1).Columns.Contains("agentemail") = True Then
                    PrepareMail_Purchase_SendToDistributor(Dstraninfo, dsoutput, "", "pk12354", "", PAn, UserType)
                End If
                If Dstraninfo.Tables(1).Columns.Contains("trtype") Then
                    If Dstraninfo.Tables(1).Rows(0)("trtype").ToString = "PAUS" Then
                        If Dstraninfo.Tables(1).Columns.Contains("agentname") = True And Dstraninfo.Tables(1).Columns.Contains("agentmailid") = True And Dstraninfo.Tables(1).Columns.Contains("agentemail") = False Then
                            PrepareMail_Purchase_SendToDistributor(Dstraninfo, dsoutput, "", "pk12354", "", PAn, UserType)
                        End If
                    End If
                End If
            End If

            Dim Trtype As String = ""

            If Dstraninfo.Tables(1).Columns.Contains("trtype") = True Then
                Trtype = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("trtype")).ToUpper
            End If

            ' Runs for any UserType once the mail block has finished.
            dsTxninfo = KTrack_GenerateOTP_URL(fund, acno, Otp, mobileno, TranType, TranNo, Url, Trtype, PAn, UserType)
            If dsoutput.Tables.Count > 1 Then
                dsoutput.Tables(0).TableName = "Dtinformation"
                dsoutput.Tables(1).TableName = "DtData"
            Else
                dsoutput.Tables(0).TableName = "Dtinformation"
            End If

            Return dsoutput
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "SentpurchasemailRed ", fund & "," & acno)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Builds a short HTML body with a confirmation link and sends it through a late-bound
    ''' CDO.Message, so its members are resolved at run time. The recipient is cm_email from row 0
    ''' of table 1 of dsinvdetails. Errors are logged under SendConfMail with the user id and are
    ''' not rethrown.
    ''' </summary>
    Public Function PrepareMail_Purchase(ByVal dsinvdetails As DataSet, ByVal attachment As String, ByVal userid As String, ByVal url As String) As String
        Try
            '''''''''''''''''''Sending mail to investors'''''''''''''''
            Dim Email As String
            Email = "mailer@fundservice.example"
            ' Every SMTP value comes from app settings. A missing key makes ToString throw on
            ' Nothing, which ends in the Catch with no mail sent.
            Dim Server As String = ConfigurationManager.AppSettings("Server").ToString
            Dim Password As String
            Dim smtpUserName As String = ConfigurationManager.AppSettings("smtpUserName").ToString
            Dim smtpPassword As String = ConfigurationManager.AppSettings("smtpPassword").ToString
            Dim smtpserverport As String = ConfigurationManager.AppSettings("smtpserverport").ToString
            Dim sendusing As String = ConfigurationManager.AppSettings("sendusing").ToString
            Dim sendauthenticate As String = ConfigurationManager.AppSettings("smtpauthenticate").ToString
            Dim sb As New StringBuilder()
            sb.Append("<table width='85%'><tr><td><b>Dear Investor,<b></td></tr>")
            sb.Append("<tr><td>&nbsp;</td></tr>")
            sb.Append("<tr><td><br></td></tr>")
            ' The url argument becomes the target of the Click Here anchor.
            sb.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'>Your transaction is Proccesd, Please make the Conformation <a href='" + url + "'>Click Here</a> </td></tr>")
            sb.Append("</table></body></html>")
            Dim objMail As Object
            objMail = CreateObject("CDO.Message")
            ' The configuration fields are committed with Update before the message properties are
            ' filled and Send is called.
            With objMail.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = Server
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = smtpserverport
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendusing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = sendauthenticate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = smtpUserName
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = smtpPassword
                .Update()
            End With
            Dim mailto As String
            With objMail
                ' MailAddress throws on a malformed frmEmailid value, and that exception is caught
                ' and logged like any send failure.
                .From = New MailAddress(ConfigurationManager.AppSettings("frmEmailid").ToString)
                .To = dsinvdetails.Tables(1).Rows(0).Item("cm_email")
                .subject = "NorvaNix MFS Mobile - Investor Confirm Details"
                .htmlBody = sb.ToString
                ' Only a path that is non-blank after trimming is attached.
                If attachment.Trim <> "" Then
                    .AddAttachment(attachment)
                End If
                .Send()
            End With
            objMail = Nothing
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "SendConfMail", userid)
        End Try
    End Function
End Class
