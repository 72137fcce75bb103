' Sends a distributor notification email for a distributor-initiated transaction, and wraps
' several stored procedures that each return a DataSet. The mail method reads row 0 of tables 1, 2
' and 3 of the DataSet it is given, builds a fixed HTML body and sends it through a late-bound
' CDO.Message object configured from app settings. The data methods share one pattern: read the
' encoded connection string from app settings, decode it with TamperProofStringDecode and the
' "KBCONSTR" key, and fill a DataSet from a stored procedure. Most then rename the first two
' tables to Dtinformation and DtData. On any exception they log it and return the DataSet built by
' GetErrorcode(100, ...) instead of throwing.
Imports System.Data
Imports System
Imports System.ServiceModel
Imports System.Data.SqlClient
Imports System.ServiceModel.Web
Imports System.Text
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports System.Xml.Serialization
Imports System.Configuration
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.IO.Path
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.ServiceModel.Channels
Imports System.Web.Script.Serialization
Imports Newtonsoft
Imports System.Web.Mail
Imports System.Data.OleDb
Imports System.Linq
Imports System.Xml.Linq

Partial Public Class GetData

#Region "Taltevia DIT "

    ''' <summary>
    ''' Expects Dstraninfo to hold at least four tables, using index 1 for the transaction, 2 for
    ''' the investor and 3 for the distributor, and reads only row 0 of each. Every failure, from a
    ''' missing table or row to a failed send, ends in the Catch block below.
    ''' </summary>
    Public Function PrepareMail_TalteviaDIT_Dist_New(Dstraninfo As DataSet, attachment As String, userid As String, url As String, Optional pangno As String = "", Optional Distflag As String = "") As String
        Dim cumAmt As String
        Dim trtype As String
        Dim ihno As String
        Dim email As String
        Dim fromEmailid As String
        Dim frmEmail_NEW As String
        Dim frmEmail_NEW_distributor As String
        Dim frmEmail_NEW_distributorKboltgo As String
        Dim invname As String
        Dim fromEmailid_Miraedistributor As String
        Dim invtoken As String
        Dim ihno_CA As String
        Dim dd_SIPAmount As String
        Dim Distriname As String
        Dim Mailidnew As String
        Dim appno_AddBank As String
        Dim smtpServer As String
        Dim smtpUserName As String
        Dim smtpPassword As String
        Dim smtpserverport As String
        Dim sendusing As String
        Dim smtpauthenticate As String
        Try
            ' ToString on a missing app setting throws NullReferenceException, so any absent key
            ' here stops the mail before it is built.
            fromEmailid = ConfigurationManager.AppSettings("frmEmailid").ToString()
            smtpServer = ConfigurationManager.AppSettings("Server").ToString()
            smtpUserName = ConfigurationManager.AppSettings("smtpUserName").ToString()
            smtpPassword = ConfigurationManager.AppSettings("smtpPassword").ToString()
            smtpserverport = ConfigurationManager.AppSettings("smtpserverport").ToString()
            sendusing = ConfigurationManager.AppSettings("sendusing").ToString()
            smtpauthenticate = ConfigurationManager.AppSettings("smtpauthenticate").ToString()
            frmEmail_NEW = ConfigurationManager.AppSettings("frmEmailid_NEW").ToString()
            frmEmail_NEW_distributor = ConfigurationManager.AppSettings("frmEmailid_NEW_distributor").ToString()
            frmEmail_NEW_distributorKboltgo = ConfigurationManager.AppSettings("frmEmailid_NEW_distributorKboltgo").ToString()
            fromEmailid_Miraedistributor = ConfigurationManager.AppSettings("fromEmailid_Miraedistributor").ToString()
            Dim mesege1_client As New StringBuilder
            Dim ReviewAndThankYou As String
            Dim ScehmeDescription As String
            Dim ICONtLOGO As String
            Dim appno As String
            Dim urnno As String
            Dim dist_mail_id As String
            Dim dd_from_date As String
            ReviewAndThankYou = ""

            ' Each column is read only when Columns.Contains finds it, so a missing column leaves
            ' its variable unset. Rows(0) still throws if the table has no rows. CType to String
            ' throws on a DBNull value, while the Convert.ToString reads used further down turn
            ' DBNull into an empty string.
            Dim Cols_ihno = Dstraninfo.Tables(1).Columns.Contains("ihno")
            If (Cols_ihno = True) Then
                ihno = CType(Dstraninfo.Tables(1).Rows(0).Item("ihno"), String)
            End If
            Dim Cols_TrType = Dstraninfo.Tables(1).Columns.Contains("TrType")
            If (Cols_TrType = True) Then
                trtype = CType(Dstraninfo.Tables(1).Rows(0).Item("TrType"), String)
            End If
            Dim Cols_appno = Dstraninfo.Tables(1).Columns.Contains("appno")
            If (Cols_appno = True) Then
                appno = CType(Dstraninfo.Tables(1).Rows(0).Item("appno"), String)
            End If
            Dim cols_amount = Dstraninfo.Tables(1).Columns.Contains("Amount")
            If (cols_amount = True) Then
                cumAmt = CType(Dstraninfo.Tables(1).Rows(0).Item("Amount"), String)
            End If
            ' Maps the stored TrType code to subject wording. NEW becomes "New Purchase" and SIP
            ' becomes "New Purchase With SIP", while any other code goes into the subject
            ' unchanged. The comparison is case-insensitive through ToUpper, and it needs the
            ' TrType column to be present.
            If trtype.ToUpper() = "NEW" Then
                trtype = "New Purchase"
            ElseIf trtype.ToUpper() = "SIP" Then
                trtype = "New Purchase With SIP"
            End If

            ' A positive dd_sipamount overrides the mapped TrType, so the subject reads "New
            ' Purchase With SIP" even for a NEW code. The amount is formatted to two decimals, for
            ' example 1500 becomes "1500.00". An empty (null) value counts as zero.
            Dim Cols_dd_sipamount = Dstraninfo.Tables(1).Columns.Contains("dd_sipamount")
            If (Cols_dd_sipamount = True) Then
                If Val(Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_sipamount"))) > 0 Then
                    dd_SIPAmount = String.Format("{0:0.00}", Dstraninfo.Tables(1).Rows(0).Item("dd_sipamount"))
                    trtype = "New Purchase With SIP"
                End If
            End If

            Dim Cols_urnno = Dstraninfo.Tables(1).Columns.Contains("URNNo")
            If (Cols_urnno = True) Then
                urnno = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("URNNo"))
            End If

            ' The investor email comes from table 2 and the distributor email and name from table
            ' 3. Only the distributor address is used as a recipient below.
            Dim cols_email = Dstraninfo.Tables(2).Columns.Contains("Email")
            If (cols_email = True) Then
                email = Convert.ToString(Dstraninfo.Tables(2).Rows(0).Item("Email"))
            End If

            Dim Cols_DistributorEmail = Dstraninfo.Tables(3).Columns.Contains("Distributor_Email")
            If (Cols_DistributorEmail = True) Then
                dist_mail_id = Convert.ToString(Dstraninfo.Tables(3).Rows(0).Item("Distributor_Email"))
            End If


            Dim cols_distributor_name = Dstraninfo.Tables(3).Columns.Contains("Distributor_name")
            If (cols_distributor_name = True) Then
                Distriname = Convert.ToString(Dstraninfo.Tables(3).Rows(0).Item("Distributor_name"))
            End If
            ' When table 2 has app_pangno, it replaces whatever PAN the caller passed in the
            ' optional pangno argument.
            Dim cols_pgno = Dstraninfo.Tables(2).Columns.Contains("app_pangno")
            If (cols_pgno = True) Then
                pangno = CType(Dstraninfo.Tables(2).Rows(0).Item("app_pangno"), String)
            End If

            ' The investor name is taken from dd_lname in table 1 first. Investor_name in table 2
            ' is tried only when that leaves the name empty, and this name is the one that appears
            ' in the greeting line.
            If invname = "" Then
                Dim Cols_dd_lname = Dstraninfo.Tables(1).Columns.Contains("dd_lname")
                If (Cols_dd_lname = True) Then
                    invname = Dstraninfo.Tables(1).Rows(0).Item("dd_lname").ToString()
                End If
            End If
            If invname = "" Then
                Dim Cols_Investor_name = Dstraninfo.Tables(2).Columns.Contains("Investor_name")
                If (Cols_Investor_name = True) Then
                    invname = CType(Dstraninfo.Tables(2).Rows(0).Item("Investor_name"), String)
                End If
            End If

            Dim Cols_ScehmeDescripn = Dstraninfo.Tables(2).Columns.Contains("schdesc")
            If (Cols_ScehmeDescripn = True) Then
                ScehmeDescription = CType(Dstraninfo.Tables(2).Rows(0).Item("schdesc"), String)
            End If

            ' The logo URL from the Miraelogo setting and the investor name are the only values
            ' inserted into otherwise fixed HTML. If the setting is missing, the img src is left
            ' empty and no exception is raised.
            ICONtLOGO = ConfigurationManager.AppSettings("Miraelogo")
            mesege1_client.Append("<html><body><table width='85%'><tr><td><img src='" + ICONtLOGO + "' /></td></tr>")
            mesege1_client.Append("<tr><td>&nbsp;</td></tr>")
            mesege1_client.Append("<tr><td>Dear Partner,</b></td></tr>")
            mesege1_client.Append("<tr><td><br></td></tr>")
            mesege1_client.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Greetings from Taltevia Asset Mutual Fund!!</span></td></tr>")
            mesege1_client.Append("<tr><td>&nbsp;</td></tr>")
            mesege1_client.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We Thank you for recommending our funds to your esteemed investor " + invname + ".</span></td></tr>")
            mesege1_client.Append("<tr><td>&nbsp;</td></tr>")
            mesege1_client.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'>We have sent an email requesting the Investor to confirm the transaction. As such, we also request you to kindly check with the Investor on the receipt of the transaction link.</td></tr>")
            mesege1_client.Append("<tr><td>&nbsp;</td></tr>")
            mesege1_client.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>This is an auto generated email, please do not reply. For any further assistance, call us: Toll-free:1800-000-0000 or email to: customercare@mutualfund.example </td></tr>")
            mesege1_client.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We assure you of our best services at all times.</span></td></tr>")
            mesege1_client.Append("<tr><td>&nbsp;</td></tr>")
            mesege1_client.Append("<tr><td>Warm Regards,</td></tr>")
            mesege1_client.Append("<tr><td>Team-Investor Relations</td></tr>")
            mesege1_client.Append("<tr><td>Taltevia Asset Mutual Fund</td></tr>")
            mesege1_client.Append("<tr><td><br><br><br><span style='font-family:trebuchet ms;font-size:13px'>Mutual Fund investments are subject to market risks, read all scheme related documents carefully.</span></td></tr>")
            mesege1_client.Append("</table></body></html>")

            ' In VB a Nothing string compares equal to "", so both tests here check the same
            ' thing. checkinvtoken runs only when a PAN is present.
            If pangno <> "" Or pangno <> Nothing Then
                invtoken = checkinvtoken(pangno)
            Else
                invtoken = ""
            End If
            ' Now.ToString("dd-MM-yyyy") contains no {0} placeholder, so String.Format returns it
            ' unchanged. Splitting on "-" gives day, month and year, and the array puts them back
            ' together as month-day-year with dashes.
            Dim trdate_array(4) As String
            trdate_array(0) = String.Format(Now.ToString("dd-MM-yyyy"), "MM/dd/yyyy").Split("-")(1)
            trdate_array(1) = "-"
            trdate_array(2) = String.Format(Now.ToString("dd-MM-yyyy"), "MM/dd/yyyy").Split("-")(0)
            trdate_array(3) = "-"
            trdate_array(4) = String.Format(Now.ToString("dd-MM-yyyy"), "MM/dd/yyyy").Split("-")(2)
            Dim dtapp_date As String
            dtapp_date = String.Concat(trdate_array)

            Dim dd_dt_To_From As String
            dd_dt_To_From = ""
            ' A value with exactly three "/"-separated parts has its first two parts swapped and
            ' is joined with dashes, so "a/b/c" becomes "b-a-c". Any other shape leaves
            ' dd_dt_To_From empty.
            If dd_from_date <> "" Then
                Dim arrApp() As String
                arrApp = dd_from_date.Split("/")
                If arrApp.Length = 3 Then
                    Dim date_to_From_array(4) As String
                    date_to_From_array(0) = dd_from_date.Split("/")(1)
                    date_to_From_array(1) = "-"
                    date_to_From_array(2) = dd_from_date.Split("/")(0)
                    date_to_From_array(3) = "-"
                    date_to_From_array(4) = dd_from_date.Split("/")(2)
                    dd_dt_To_From = String.Concat(date_to_From_array)
                End If
            End If


            ' CDO.Message is created through late-bound COM, so every member call below is
            ' resolved at run time. The configuration fields must be set and committed with Update
            ' before Send for the SMTP server, port and credentials to apply.
            Dim Automail As Object
            Automail = CreateObject("CDO.Message")
            With Automail.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = smtpServer
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = smtpserverport
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendusing

                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = smtpauthenticate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = smtpUserName
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = smtpPassword

                .Update()
            End With

            ' Adds a custom X-APIHEADER mail header. Its value is the fixed prefix followed by
            ' ihno_CA, appno_AddBank and appno, joined by underscores.
            With Automail.Fields
                .Item("urn:schemas:mailheader:X-APIHEADER") = "Taltevia_PrepareMailPurchaseDistributor_" & ihno_CA & "_" & appno_AddBank & "_" & appno
                .Update()
            End With

            ' The sender is the fromEmailid_Miraedistributor setting, the recipient is the
            ' distributor address from table 3, and the TalteviaBccMailids setting is the blind
            ' copy. With trtype "New Purchase" and appno "A1", the subject reads "Distributor
            ' Initiated New Purchase Transaction – Ref : A1".
            Automail.From = fromEmailid_Miraedistributor
            Dim NewInv_name As String
            NewInv_name = ""
            Automail.To = dist_mail_id
            Automail.bcc = ConfigurationManager.AppSettings("TalteviaBccMailids")
            Automail.subject = "Distributor Initiated " & trtype & " Transaction – Ref : " & appno

            Automail.HtmlBody = mesege1_client.ToString
            ' A file is attached only when the attachment path is not blank. A Nothing path throws
            ' on Trim and ends in the Catch block, so no mail is sent.
            If attachment.Trim() <> "" Then
                Automail.AddAttachment(attachment)
            End If
            Automail.Send()
            Automail = Nothing

        Catch ex As Exception
            ' Failures are logged under PrepareMail_TalteviaDIT_Dist and not rethrown, so the
            ' caller cannot tell a failed send from a sent one.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "PrepareMail_TalteviaDIT_Dist", userid)
        End Try
    End Function


    ''' <summary>
    ''' Runs the amount validation procedure with only the PAN and amount, each sent as varchar(10).
    ''' ReqNo is used only when writing the log and the error text.
    ''' </summary>
    Public Function ktrack_talteviaEB_amt_validation(ReqNo As String, pan As String, amt As String) As DataSet
        Try
            Dim object1 As New EncodingDecoding
            Dim ds As New DataSet
            Dim SQLDA As SqlDataAdapter
            Dim SQLDB As SqlConnection
            Dim cmd As New System.Data.SqlClient.SqlCommand
            Dim encodedConnection As String
            encodedConnection = ConfigurationManager.AppSettings("Kbolt").ToString()
            ' The SqlDataAdapter opens the connection for Fill and closes it again, so no explicit
            ' Open or Close is needed here.
            SQLDB = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            SQLDA = New SqlDataAdapter("ktrack_taltevia_EB_amt_validation", SQLDB)
            SQLDA.SelectCommand.CommandType = CommandType.StoredProcedure
            SQLDA.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = pan
            SQLDA.SelectCommand.Parameters.Add("@amt", SqlDbType.VarChar, 10).Value = amt
            ' CommandTimeout is in seconds, so this allows the procedure up to 1000 seconds.
            SQLDA.SelectCommand.CommandTimeout = 1000
            SQLDA.Fill(ds)
            ' The first result set becomes Dtinformation and the second DtData, and any further
            ' tables keep their default names. If the procedure returns no result set, Tables(0)
            ' throws and the caller gets the error DataSet instead.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"

            Else
                ds.Tables(0).TableName = "Dtinformation"

            End If


            Return ds

        Catch ex As Exception
            ' The log entry records the PAN and amount as "pan=...,amt=..." so the failing request
            ' can be traced.
            Dim KauthKey As String = "pan=" & pan & ",amt=" & amt
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "ktrack_taltevia_EB_amt_validation", KauthKey)
            ' ReqNo is joined straight onto the message with no separator, so ReqNo "R1" gives
            ' "R1Error occured while processing the Request".
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")

        Finally
        End Try
    End Function

    ''' <summary>
    ''' Saves one row of the confirmation-link log through ktrack_DIT_txncnfmlink_log_save, passing
    ''' all eight values as varchar parameters with fixed sizes. Invdistflag fits one character and
    ''' Url up to 1000. Unlike the other methods, the result tables are not renamed, so callers see
    ''' the adapter's default table names.
    ''' </summary>
    Public Function ktrack_DIT_txncnfmlink_log_save_taltevia(Fund As String, Ihno As String, Invdistflag As String, Url As String, Email As String, Entby As String, Refno As String, customfund As String) As DataSet
        Try
            Dim object1 As New EncodingDecoding
            Dim ds As New DataSet
            Dim SQLDA As SqlDataAdapter
            Dim SQLDB As SqlConnection
            Dim cmd As New System.Data.SqlClient.SqlCommand
            Dim encodedConnection As String
            encodedConnection = ""
            encodedConnection = ConfigurationManager.AppSettings("KBOLT").ToString()
            SQLDB = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            SQLDA = New SqlDataAdapter("ktrack_DIT_txncnfmlink_log_save", SQLDB)
            SQLDA.SelectCommand.CommandType = CommandType.StoredProcedure
            SQLDA.SelectCommand.Parameters.Add("@kdtl_fund", SqlDbType.VarChar, 10).Value = Fund
            SQLDA.SelectCommand.Parameters.Add("@kdtl_ihno", SqlDbType.VarChar, 20).Value = Ihno
            SQLDA.SelectCommand.Parameters.Add("@kdtl_invdistflg", SqlDbType.VarChar, 1).Value = Invdistflag
            SQLDA.SelectCommand.Parameters.Add("@kdtl_cnfm_url", SqlDbType.VarChar, 1000).Value = Url
            SQLDA.SelectCommand.Parameters.Add("@kdtl_email", SqlDbType.VarChar, 100).Value = Email
            SQLDA.SelectCommand.Parameters.Add("@kdtl_entby", SqlDbType.VarChar, 100).Value = Entby
            SQLDA.SelectCommand.Parameters.Add("@kdtl_refno", SqlDbType.VarChar, 50).Value = Refno
            SQLDA.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 50).Value = customfund
            ' Allows up to 600 seconds for the save.
            SQLDA.SelectCommand.CommandTimeout = 600
            SQLDA.Fill(ds)
            Return ds

        Catch ex As Exception
            ' Failures are logged under the label EmailLog with an empty user field, and the error
            ' DataSet is returned without a request number.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "EmailLog", "")
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Looks up bank names for a fund and PAN through ktrack_getbanknames_bypan. The acno value is
    ''' passed as a filter, with up to 20 characters.
    ''' </summary>
    Public Function GetEnachBankByFolio(Reqno As String, fund As String, pan As String, acno As String) As DataSet
        Try
            Dim ds As New DataSet
            Dim SQLDA As SqlDataAdapter
            Dim SQLDB As SqlConnection
            Dim cmd As New System.Data.SqlClient.SqlCommand
            Dim encodedConnection As String
            ' An empty account number becomes "0", because the integer 0 is converted implicitly
            ' back to a string. The procedure therefore always receives a value.
            If acno = "" Then
                acno = 0
            End If
            encodedConnection = ConfigurationManager.AppSettings("KBOLT").ToString()
            SQLDB = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            SQLDA = New SqlDataAdapter("ktrack_getbanknames_bypan", SQLDB)
            SQLDA.SelectCommand.CommandType = CommandType.StoredProcedure
            SQLDA.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 10).Value = fund
            SQLDA.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 25).Value = pan
            SQLDA.SelectCommand.Parameters.Add("@acno", SqlDbType.VarChar, 20).Value = acno
            SQLDA.SelectCommand.CommandTimeout = 1000
            SQLDA.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"

            Else
                ds.Tables(0).TableName = "Dtinformation"

            End If


            Return ds

        Catch ex As Exception
            ' The log line joins the request number, fund, PAN and account number with commas.
            ' acno here already shows "0" when an empty value was replaced.
            Dim logValues As String = Reqno & "," & fund & "," & pan & "," & acno
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString, "GetEnachBankByFolio", logValues)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")

        Finally
        End Try
    End Function
    ''' <summary>
    ''' Reads the eNACH frequency list from a procedure that takes no parameters. Reqno serves only
    ''' for logging and the error text.
    ''' </summary>
    Public Function GetEnachFrequency(ByVal Reqno As String) As DataSet
        Try
            Dim ds As New DataSet
            Dim SQLDA As SqlDataAdapter
            Dim SQLDB As SqlConnection
            Dim cmd As New System.Data.SqlClient.SqlCommand
            Dim encodedConnection As String
            encodedConnection = ConfigurationManager.AppSettings("KBOLT").ToString()
            SQLDB = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            SQLDA = New SqlDataAdapter("ktrack_enach_frequency_get", SQLDB)
            SQLDA.SelectCommand.CommandType = CommandType.StoredProcedure
            SQLDA.SelectCommand.CommandTimeout = 1000
            SQLDA.Fill(ds)
            ' Applies the same table renaming as the other lookups, and likewise falls through to
            ' the error DataSet when no table comes back.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"

            Else
                ds.Tables(0).TableName = "Dtinformation"

            End If

            Return ds

        Catch ex As Exception
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString, "GetEnachFrequency", Reqno)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        End Try
    End Function

    ''' <summary>
    ''' Has no declared return type, so it returns Object, which is either the filled DataSet or the
    ''' error DataSet. The KRA status and fund are sent to KTRACK_getkrastatus_CVL_V17, while PAN is
    ''' used only for the KRAstatusSave call.
    ''' </summary>
    Public Function GetkraStatus_CVL(Krastatus As String, Fund As String, PAN As String)
        Try
            Dim object1 As New EncodingDecoding
            Dim ds As New DataSet
            Dim SQLDA As SqlDataAdapter
            Dim SQLDB As SqlConnection
            Dim cmd As New System.Data.SqlClient.SqlCommand
            Dim encodedConnection As String
            Dim KYCBlock As String
            encodedConnection = ""
            encodedConnection = ConfigurationManager.AppSettings("KBOLT").ToString()
            SQLDB = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            SQLDA = New SqlDataAdapter("KTRACK_getkrastatus_CVL_V17", SQLDB)
            SQLDA.SelectCommand.CommandType = CommandType.StoredProcedure
            SQLDA.SelectCommand.Parameters.Add("@Status", SqlDbType.VarChar, 150).Value = Krastatus
            SQLDA.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 150).Value = Fund
            SQLDA.SelectCommand.CommandTimeout = 600
            SQLDA.Fill(ds)
            ' Only when the procedure returns a second table is KYCBlock read from its row 0, and
            ' KRAstatusSave is then called even when that value is empty. An empty second table
            ' makes Rows(0) throw, so the save is skipped and the error DataSet is returned.
            If ds.Tables.Count > 1 Then
                KYCBlock = ""
                If (ds.Tables(1).Columns.Contains("KYCBlock")) Then
                    KYCBlock = ds.Tables(1).Rows(0)("KYCBlock").ToString()
                End If

                KRAstatusSave(Fund, KYCBlock, PAN)
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"

            Else
                ds.Tables(0).TableName = "Dtinformation"

            End If
            Return ds

        Catch ex As Exception
            ' Errors from this method are logged under the name GetBankdetByIFSC, together with
            ' the status and fund, so log searches need that label.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "GetBankdetByIFSC", Krastatus & "," & Fund)
            Return GetErrorcode(100, "Error occured while processing the Request")

        Finally

        End Try

    End Function

#End Region

End Class
