' Registers an ARN-based distributor empanelment and validates ARN codes through two SQL Server
' stored procedures, returning their result sets as DataSets, and sends a confirmation email when
' registration succeeds. Both database methods decode the same encoded connection string from app
' setting "117", fill a DataSet through a SqlDataAdapter, and rename the first one or two tables
' to Dtinformation and DtData so callers can find them by name. The registration method reads the
' procedure's first table and, only when its Return_Code is "0", passes the ARN, PAN, email,
' nominee and bank details to the confirmation-mail method. Each of the three methods catches and
' logs its own exceptions, so failures reach callers as an error DataSet or, for mail, not at all.
Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports System.Web
Imports System.Web.HttpContext
Imports DotNetIntegrationKit
Imports System.Configuration
Imports System.Web.Extensions
Imports System.Data
Imports System.Data.SqlClient
Partial Public Class GetData
    ''' <summary>
    ''' Within Empanelment_AgentRegistration the parameter named Category hides this field, so that
    ''' method never reads or writes it.
    ''' </summary>
    Dim Category As String

    ''' <summary>
    ''' Sends the registration form to the checker procedure and returns its result sets. With
    ''' CommandType.StoredProcedure, SqlClient binds parameters by name, so reordering the Add calls
    ''' is harmless but renaming one breaks its match with the procedure. A Return_Code of "0" is
    ''' the only path that sends the confirmation mail; other codes and a missing column return the
    ''' DataSet without mail.
    ''' </summary>
    Public Function Empanelment_AgentRegistration(ByVal Reqno As String, ByVal fund As String, ByVal arncode As String, ByVal name As String, ByVal add1 As String, ByVal add2 As String, ByVal add3 As String, ByVal add4 As String, ByVal pincode As String, ByVal state As String, ByVal country As String, ByVal contactperson As String, ByVal email As String, ByVal mobile As String, ByVal pan As String, ByVal Validitydate As String, ByVal DOB As String, ByVal Status As String, ByVal Category As String, ByVal bnk_name As String, ByVal branch As String, ByVal bnk_city As String, ByVal bnk_accno As String,
                                                ByVal bnk_ifsc As String, ByVal bnk_acctype As String, ByVal AGENT_REGDT As String, ByVal AGENT_BRANCH As String _
                                                , ByVal Checker_date As String, ByVal Paymode As String, ByVal CheckerIp As String, ByVal Hostname As String, ByVal Euin As String, ByVal errorno As String, ByVal errormsg As String, ByVal Ihno As String _
                                                , ByVal AMC_Branch As String, ByVal rmname As String, ByVal Customfund As String, ByVal CDSL As String, ByVal NSDL As String) As System.Data.DataSet
        Try
            Dim ds As New DataSet()
            Dim cmd As New SqlClient.SqlCommand
            Dim Nom As String = ""
            ' App setting "117" holds the connection string in encoded form, decoded by
            ' TamperProofStringDecode with the "KBCONSTR" key before SqlConnection sees it. If the
            ' key is missing, ToString throws NullReferenceException and the Catch returns an
            ' error DataSet.
            Dim encodedConnection As String = ConfigurationManager.AppSettings("117").ToString
            Dim con As New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            ' The adapter's SelectCommand runs the procedure; Fill opens the closed connection
            ' itself and closes it again afterwards, so no explicit Open is needed.
            Dim da As New SqlDataAdapter("WB99_117_ARNbased_Empanelment_Registration_checker", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 100).Value = fund
            da.SelectCommand.Parameters.Add("@ARN_Code", SqlDbType.VarChar).Value = arncode
            da.SelectCommand.Parameters.Add("@i_Name", SqlDbType.VarChar).Value = name
            da.SelectCommand.Parameters.Add("@i_add1", SqlDbType.VarChar, 500).Value = add1
            da.SelectCommand.Parameters.Add("@i_add2", SqlDbType.VarChar, 250).Value = add2
            da.SelectCommand.Parameters.Add("@i_add3", SqlDbType.VarChar, 500).Value = add3
            da.SelectCommand.Parameters.Add("@i_add4", SqlDbType.VarChar, 250).Value = add4
            da.SelectCommand.Parameters.Add("@i_Pincode", SqlDbType.VarChar, 250).Value = pincode
            da.SelectCommand.Parameters.Add("@i_state", SqlDbType.VarChar, 100).Value = state
            da.SelectCommand.Parameters.Add("@i_country", SqlDbType.VarChar, 100).Value = country
            da.SelectCommand.Parameters.Add("@i_Contactperson", SqlDbType.VarChar, 20).Value = contactperson
            ' A sized parameter cuts longer input to its Size before sending.
            ' Unsized ones such as @ARN_Code and @i_email take their length
            ' from the value.
            da.SelectCommand.Parameters.Add("@i_email", SqlDbType.VarChar).Value = email
            da.SelectCommand.Parameters.Add("@i_mobilephone", SqlDbType.VarChar, 20).Value = mobile
            da.SelectCommand.Parameters.Add("@i_pan", SqlDbType.VarChar, 25).Value = pan
            da.SelectCommand.Parameters.Add("@i_validitydate", SqlDbType.VarChar, 20).Value = Validitydate
            da.SelectCommand.Parameters.Add("@i_dob", SqlDbType.VarChar, 20).Value = DOB
            ' Status and category are both sent as the fixed text "IFA".
            da.SelectCommand.Parameters.Add("@i_status", SqlDbType.VarChar, 50).Value = "IFA"
            da.SelectCommand.Parameters.Add("@i_category", SqlDbType.VarChar, 40).Value = "IFA"
            da.SelectCommand.Parameters.Add("@BankName", SqlDbType.VarChar, 40).Value = bnk_name
            da.SelectCommand.Parameters.Add("@BankBranch", SqlDbType.VarChar, 250).Value = branch
            da.SelectCommand.Parameters.Add("@BankCity", SqlDbType.VarChar, 100).Value = bnk_city
            da.SelectCommand.Parameters.Add("@BNKAccType", SqlDbType.VarChar, 25).Value = bnk_acctype
            da.SelectCommand.Parameters.Add("@BNKAccNo", SqlDbType.VarChar, 50).Value = bnk_accno
            da.SelectCommand.Parameters.Add("@IFSCCode", SqlDbType.VarChar, 25).Value = bnk_ifsc
            da.SelectCommand.Parameters.Add("@AGENT_REGDT", SqlDbType.VarChar, 25).Value = AGENT_REGDT
            da.SelectCommand.Parameters.Add("@AGENT_BRANCH", SqlDbType.VarChar, 25).Value = AGENT_BRANCH
            da.SelectCommand.Parameters.Add("@Checker_date", SqlDbType.VarChar, 25).Value = Checker_date
            da.SelectCommand.Parameters.Add("@PAYMENT_MODE", SqlDbType.VarChar, 25).Value = Paymode
            da.SelectCommand.Parameters.Add("@Checkerip_address", SqlDbType.VarChar, 25).Value = CheckerIp
            da.SelectCommand.Parameters.Add("@host_name", SqlDbType.VarChar, 25).Value = Hostname
            da.SelectCommand.Parameters.Add("@i_euin", SqlDbType.VarChar, 25).Value = Euin
            ' These two are added with the default Input direction, so the procedure receives
            ' errorno and errormsg as values and anything it writes to them does not come back;
            ' outcomes are read only from the filled tables.
            da.SelectCommand.Parameters.Add("@o_Errno", SqlDbType.VarChar, 25).Value = errorno
            da.SelectCommand.Parameters.Add("@o_Errmsg", SqlDbType.VarChar, 25).Value = errormsg
            ' The IHNO parameter is always sent as "0".
            da.SelectCommand.Parameters.Add("@I_IHNO", SqlDbType.VarChar, 25).Value = "0"
            da.SelectCommand.Parameters.Add("@i_amcBranch", SqlDbType.VarChar, 25).Value = AMC_Branch
            da.SelectCommand.Parameters.Add("@i_rmbname", SqlDbType.VarChar, 25).Value = rmname
            da.SelectCommand.Parameters.Add("@i_dpid", SqlDbType.VarChar, 20).Value = NSDL
            da.SelectCommand.Parameters.Add("@i_clientid", SqlDbType.VarChar, 20).Value = CDSL
            ' CommandTimeout is in seconds, so a slow procedure may run 1000 seconds, about 16.7
            ' minutes, before SqlClient raises a timeout, which the Catch turns into an error
            ' DataSet.
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)

            ' The first result set is named Dtinformation and a second, if any, DtData; a third or
            ' later keeps the adapter's default name. If the procedure returns no result set,
            ' Tables(0) throws and the Catch handles it.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If

            ' Nom_Name is read from the first row only. If the column exists but the table has no
            ' rows, this throws and the request ends in the Catch; a DBNull value becomes an empty
            ' string through Convert.ToString.
            If ds.Tables(0).Columns.Contains(("Nom_Name")) Then
                Nom = Convert.ToString(ds.Tables(0).Rows(0)("Nom_Name"))
            End If

            ' Return_Code is compared as text, so "0" matches while "00" or " 0" does not.
            ' Example: a first row with Return_Code 0 sends the mail, then falls through to the
            ' final Return; a row with 1 skips the mail and returns the same DataSet.
            If ds.Tables(0).Columns.Contains(("Return_Code")) Then
                If (ds.Tables(0).Rows(0)("Return_Code").ToString() = "0") Then
                    ' The mail method catches and logs its own errors, so a mail failure does not
                    ' change the DataSet returned here, and its String result is ignored.
                    Confirmationmail_Empanelment_AgentRegistration_04032022(arncode, pan, email, Nom, bnk_name, bnk_accno, bnk_city, bnk_ifsc)
                End If
            Else
                Return ds
            End If
            Return ds
        Catch ex As Exception
            ' The request number is both the log key and the reference given to WriteLog_WithRef.
            ' It is also prefixed to the message handed to GetErrorcode with code 100, so the
            ' caller gets a DataSet rather than an exception.
            Dim ref As String = Reqno
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString, "Empanelment_AgentRegistration", ref)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        End Try


    End Function

    ''' <summary>
    ''' Checks an ARN code against a fund through the validation procedure and returns its result
    ''' sets with the same table naming as registration. It sends no mail and reads no value from
    ''' the results.
    ''' </summary>
    Public Function ValidateArncode_Taltevia(ByVal Reqno As String, ByVal Fund As String, ByVal Arncode As String) As System.Data.DataSet
        Try
            Dim ds As New DataSet()
            Dim encodedConnection As String = ConfigurationManager.AppSettings("117").ToString
            Dim con As New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim da As New SqlDataAdapter("WB99_117_ARNbased_Empanelment_Validation", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Fund is cut to 15 characters and the ARN code to 20 before sending, narrower than
            ' the registration method, which sizes fund at 100 and leaves the ARN unsized.
            da.SelectCommand.Parameters.Add("@FUND", SqlDbType.VarChar, 15).Value = Fund
            da.SelectCommand.Parameters.Add("@ARN_CODE", SqlDbType.VarChar, 20).Value = Arncode
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)

            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            Dim errref As String = Reqno
            ' As in registration, failures are logged with the request number as both key and
            ' reference and reported through GetErrorcode with code 100.
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString, "wb99_Taltevia_getBankByIFSCorMICR", errref)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        End Try
    End Function

    ''' <summary>
    ''' Builds an HTML confirmation letter listing the advisor's empanelment details and sends it
    ''' through the COM CDO.Message object, using SMTP settings from app settings. Errors are logged
    ''' with the ARN code as reference and never rethrown. No path assigns the String result, so it
    ''' is Nothing.
    ''' </summary>
    Public Function Confirmationmail_Empanelment_AgentRegistration_04032022(ByVal arncode As String, ByVal pan As String, ByVal email As String, ByVal Nominee As String, ByVal bankname As String, ByVal bankacno As String, ByVal branch As String, ByVal ifsccode As String) As String
        Try
            Dim Fromadd As String = "notifications@registrar.example"
            ' Each AppSettings lookup ends in ToString, so a missing key throws
            ' NullReferenceException before any mail is built, and the Catch logs it.
            Dim smtpServer As String = ConfigurationManager.AppSettings("Server").ToString
            Dim smtpUser As String = ConfigurationManager.AppSettings("smtpUserName").ToString
            Dim smtpPass As String = ConfigurationManager.AppSettings("smtpPassword").ToString
            Dim smtpPort As String = ConfigurationManager.AppSettings("smtpserverport").ToString
            Dim sendusing As String = ConfigurationManager.AppSettings("sendusing").ToString
            Dim smtpauthenticate As String = ConfigurationManager.AppSettings("smtpauthenticate").ToString
            Dim fromtext As String = ConfigurationManager.AppSettings("fromEmailid_Miraedistributor").ToString

            Dim objCDOSYSMail As Object
            ' The letter is assembled in pieces. The fixed text carries no caller data, which
            ' enters only in the details table appended last.
            Dim strHTML As New System.Text.StringBuilder()

            strHTML.Append("<html><head>")
            strHTML.Append("<meta http-equiv='Content-Type' content='text/html; charset=us-ascii'></head><body><table border='0' cellspacing='0' cellpadding='0' align='center' width='100%' bgcolor='white'><tbody>")
            strHTML.Append("<tr><td valign:'top'><table border='0':cellpadding='0':cellspacing='0':width='100%' class='TableCls'><tbody><tr>")
            strHTML.Append("<td Class='logo' style='width: 20%'></td><td style = 'width:60%'><div style='background-color:#00305a'><a href='#'><img src='https://transact.fundhouse.example/Images/logo-desktop.png'></td></div>")
            strHTML.Append("<td style = 'width: 20%' ></td></tr></tbody></table></td></tr></tbody></table>")
            strHTML.Append("<div class='NPLtGrayContainer'><div class='NPPurchaseConfirmationContent'><p><strong>Dear Advisor,</strong></p><p>Thank you for choosing Taltevia Asset Mutual Fund.</p><p>We wish to confirm that you that you have been successfully empanelled with Taltevia Asset Mutual Fund.</p>")
            strHTML.Append("<p>Also be informed that we have registered the empanelment details with the credentials available in the CDMS data. All communication as regards to brokerage statements, commissions, updates or any other communication shall be sent to the registered email address on records. </p>")
            strHTML.Append("<p>As you might be aware, Taltevia Asset Mutual Fund has been successfully able to build a robust business foundation based on a combination of unique products, consistent performance and strong channel partner engagements. Today, our equity portfolio comprises differentiated offerings which are a mix of domestic funds and other products. Our distinct strategy of being equity focused fund house with fixed income as an asset allocation play has enabled us to craft a distinct position for ourselves in the industry.</p>")

            strHTML.Append("<p>As a Taltevia Asset Mutual Fund empanelled advisor, you can now avail of the following convenient facilities:</p><p></p>")
            strHTML.Append("<li><strong>Daily Digest</strong>:A daily newsletter that provides you quick update on the latest financial and investment news across the globe</li><li><strong>Co-branded literature/ Marketing Collaterals:</strong> Request for a product promotion email/ leaflet with your firm's logo andaddress incorporated</li><li><strong>Pre-printed ARN application forms</strong>: Generate the customized application form online by simply entering your ARN code</li><li><strong>Customized ARN links</strong>: Key in the requisite details and we provide you a link to facilitate your transaction process</li></ul><p></p>")

            strHTML.Append("<p>In addition to the above mentioned requests, we also offer a range of services to meet your customized requirements to assist and advise your clients while keeping them abreast on the progress of their investments.</p>")
            strHTML.Append("<p>For more details on the facilities or if you have any other query, please contact your Taltevia Asset Relationship Manager. You may alternatively email us at customercare@fundhouse.example for further assistance.</p>")

            strHTML.Append("<p>Look forward to a mutually beneficial relationship in the years to come.</p>")
            strHTML.Append("<p><strong>Sincerely,</strong><br><br><strong>Anil Sharma</strong> <br><strong>CEO , Taltevia Asset Global Investments (India) Pvt. Ltd.</strong> </p><p><strong>Encl: Empanelment details</strong><br><i>*Please note that your empanelment is subject to submission of all necessary documents and details as may be required by theAMC/AMFI/regulatory authorities from time to time. If at any time the AMC find that the requisite documents/details are not submittedby you tothe AMC, then the AMC at its discretion may take necessary action including (withholding ofcommission/brokerage payment).</i></p>")
            ' Every caller-supplied value goes through HttpUtility.HtmlEncode, so a bank name such
            ' as A&B appears as A&amp;B in the markup and displays as typed instead of altering
            ' the table.
            strHTML.Append(" <p><b> Details of your Empanelment :</b></p><table align='left' style='border: 1px solid black; border-collapse: collapse;'><tr  style='border: 1px solid black;'><td  style='border: 1px solid black;'>ARN</td><td  style='border: 1px solid black;'>" & HttpUtility.HtmlEncode(arncode) & "</td></tr><tr style='border: 1px solid black;'><td  style='border: 1px solid black;'>PAN</td><td  style='border: 1px solid black;'>" & HttpUtility.HtmlEncode(pan) & "</td></tr><tr  style='border: 1px solid black;'><td  style='border: 1px solid black;'>Email ID</td><td  style='border: 1px solid black;'>" & HttpUtility.HtmlEncode(email) & "</td></tr><tr  style='border: 1px solid black;'><td  style='border: 1px solid black;'>Nominee Name</td><td  style='border: 1px solid black;'>" & HttpUtility.HtmlEncode(Nominee) & "</td></tr><tr  style='border: 1px solid black;'><td  style='border: 1px solid black;'>Bank Name</td><td  style='border: 1px solid black;'>" & HttpUtility.HtmlEncode(bankname) & "</td></tr><tr  style='border: 1px solid black;'><td  style='border: 1px solid black;'>Bank A/c Number</td><td  style='border: 1px solid black;'>" & HttpUtility.HtmlEncode(bankacno) & "</td></tr><tr  style='border: 1px solid black;'><td  style='border: 1px solid black;'>Bank Branch</td><td  style='border: 1px solid black;'>" & HttpUtility.HtmlEncode(branch) & "</td></tr><tr  style='border: 1px solid black;'><td  style='border: 1px solid black;'>IFSC Code</td><td  style='border: 1px solid black;'>" & HttpUtility.HtmlEncode(ifsccode) & "</td></tr></table></div></div></td></tr></tbody></table></body></html>")

            ' CreateObject binds late to the COM CDO.Message class, so the members used below are
            ' resolved at run time; a missing member or unregistered class fails only when this
            ' runs, and the Catch logs it.
            objCDOSYSMail = CreateObject("CDO.Message")

            ' The transport settings are copied as strings from app settings, and Update commits
            ' them to the message's configuration before Send uses them.
            With objCDOSYSMail.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = smtpServer
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = smtpPort
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendusing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = smtpauthenticate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = smtpUser
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = smtpPass
                .Update()
            End With

            With objCDOSYSMail.Fields
                ' The custom header value is a fixed prefix followed by the ARN code, so each
                ' registration's message carries its own header value. The second Update commits
                ' this field to the message.
                .Item("urn:schemas:mailheader:X-APIHEADER") = "KFinkart_PrepareMailPurchaseDistributor_" & arncode
                .Update()
            End With

            objCDOSYSMail.From = fromtext

            ' The letter goes to one fixed mailbox, with a Bcc list from app settings, not to the
            ' email parameter, which appears only inside the body.
            objCDOSYSMail.To = "registrations@registrar.example"
            objCDOSYSMail.bcc = ConfigurationManager.AppSettings("TalteviaBccMailids")
            objCDOSYSMail.subject = "Confirmation Mail For Empanelment  " & arncode
            objCDOSYSMail.htmlBody = strHTML.ToString()
            objCDOSYSMail.Send()
            ' Setting the variable to Nothing drops this reference to the COM object once Send has
            ' returned.
            objCDOSYSMail = Nothing

        Catch ex As Exception
            ' Any failure, from settings lookup through Send, is logged with plain WriteLog under
            ' the ARN code and then swallowed, so the caller continues as if mail had been sent.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "SendConfMail", arncode)
        End Try

    End Function
End Class
