Imports System.Web
Imports System.ServiceModel.Web
Imports System.Net
Imports System.Configuration
Imports System.Data.SqlClient.SqlDataAdapter
Imports System.Data.OleDb.OleDbDataAdapter
Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Text
Imports System.Data.SqlClient
Imports System.Math
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography
Imports Microsoft.Reporting.WebForms
Imports System.Net.Mime.MediaTypeNames
Imports System.Net.Mail
Imports System.Xml.Schema
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html

Partial Public Class GetData

    ''' <summary>
    ''' Writes a password-protected A4 PDF that states the investor's PAN and online PIN, both taken
    ''' from the first row of the second table. The file is saved under the pdfpath setting's
    ''' Statements folder and its path is returned. The wording and contact lines depend on
    ''' modulename and customfund. Any exception is logged and Nothing is returned, which callers
    ''' must treat as "no file".
    ''' </summary>
    Private Function Genpdf_New(dsinvdet As DataSet, userid As String, Optional ByVal modulename As String = "", Optional ByVal customfund As String = "") As String
        Try
            Dim customerCareContact As String
            Dim ocustomfundname As String
            Dim oFromEmailID As String
            ocustomfundname = GetCustomFundDesc(customfund)
            Dim ocustomfundemailid As String
            Dim oSmartService As SmartService = New SmartService
            ' The PDF's user password is the pdfpwd column converted by
            ' SmartService.GetConvertedLogin. The reader must enter that value to open the file.
            Dim pdfUserPassword As String = oSmartService.GetConvertedLogin(dsinvdet.Tables(1).Rows(0).Item("pdfpwd"))
            Dim savePath As String = ConfigurationManager.AppSettings("pdfpath").ToString()
            ocustomfundemailid = ConfigurationManager.AppSettings("CustomfundEmailId").ToString()
            customerCareContact = ConfigurationManager.AppSettings("DORVIMEXCustomerCare").ToString()
            oFromEmailID = "mfspins@mail.example"
            ' savePath is joined to "Statements" by plain concatenation, so the pdfpath setting
            ' must end with a path separator for the folder to sit inside it.
            If Not Directory.Exists(savePath + "Statements") Then
                Directory.CreateDirectory(savePath + "Statements")
            End If
            ' The file name is a space, the fixed prefix and a timestamp running from day down to
            ' six fractional-second digits. Calls made within the same second therefore still get
            ' distinct files.
            Dim oPath = savePath + "Statements\" + " " + "KTRACK" + Format(Now(), "ddMMyyyyHHmmssffffff") + ".pdf"
            Dim s As StringBuilder = New StringBuilder("")
            Dim s1 As StringBuilder = New StringBuilder("")
            Dim s2 As StringBuilder = New StringBuilder("")
            Dim s3 As StringBuilder = New StringBuilder("")
            Dim s4 As StringBuilder = New StringBuilder("")
            Dim header As Font = FontFactory.GetFont("Arial", 12, Font.BOLD)
            Dim normal As Font = FontFactory.GetFont("Arial", 9, Font.NORMAL)
            Dim bold As Font = FontFactory.GetFont("Arial", 9, Font.BOLD)
            Dim doc As Document
            doc = New Document(PageSize.A4)
            ' PdfWriter takes over the new FileStream, and closing the document flushes and closes
            ' that stream.
            Dim writer As PdfWriter = PdfWriter.GetInstance(doc, New FileStream(oPath, System.IO.FileMode.Create))
            ' SetEncryption must run before doc.Open to take effect. The True argument selects
            ' 128-bit encryption, and the permissions allow printing only.
            writer.SetEncryption(True, pdfUserPassword, "<PDF_OWNER_PASSWORD>", PdfWriter.AllowPrinting)
            doc.Open()
            s = New StringBuilder("")
            doc.Add(New Paragraph(s.ToString(), header))
            '------------------------Reamarks-----------------------------
            s1.AppendLine("")
            s1.AppendLine("")
            s1.AppendLine("")

            doc.Add(New Paragraph("Dear Investor,", bold))
            ' The custom-fund module variant names the custom fund and takes its care contact and
            ' reply address from configuration.
            If modulename.ToUpper = "DORVIMEX" And customfund <> "" Then
                doc.Add(New Paragraph("Thank you for using the " + ocustomfundname + " and registering for Investor services. We hope you would have already registered for our online services and are aware of your login credentials.  The details given for PIN request are mentioned below:", normal))
                doc.Add(New Paragraph("", bold))
                doc.Add(New Paragraph(s1.ToString(), normal))
                doc.Add(New Paragraph("PAN: " & dsinvdet.Tables(1).Rows(0).Item("PAN") & " ", bold))
                doc.Add(New Paragraph("", bold))
                s2.AppendLine("")
                doc.Add(New Paragraph(s2.ToString(), normal))
                doc.Add(New Paragraph("Below are the online PIN and login details:", bold))
                doc.Add(New Paragraph("", bold))
                doc.Add(New Paragraph("", bold))
                doc.Add(New Paragraph("Online PIN: " & dsinvdet.Tables(1).Rows(0).Item("pwd") & " ", bold))

                s2.AppendLine("")
                s3.AppendLine("")
                doc.Add(New Paragraph("For any further clarifications, please get In touch with us on" + " " + customerCareContact + " " + "or write a mail to us on :" + ocustomfundemailid + "", normal))
                s3.AppendLine("")
                doc.Add(New Paragraph(s3.ToString(), normal))
                doc.Add(New Paragraph(""))
                doc.Add(New Paragraph("Best Regards,", bold))
                doc.Add(New Paragraph(ocustomfundname + " team", normal))
                doc.Add(New Paragraph(""))

                s4.AppendLine("")
                s4.AppendLine("")
                s4.AppendLine("")
                s4.AppendLine("")
                doc.Add(New Paragraph(s4.ToString(), normal))

                ' Close writes the file. IsOpen is false after Close, so the second Close in the
                ' following block is skipped.
                doc.Close()

                If (doc.IsOpen()) Then
                    doc.Close()
                    doc = Nothing
                End If
            ElseIf modulename.ToUpper = "" Or modulename.ToUpper = "KARVYMFS" Then
                If modulename.ToUpper = "" Then
                    doc.Add(New Paragraph("Thank you for using the KFintech MFS Android App LanroDexKart and registering for Investor services. We hope you would have already registered for our online services and are aware of your login credentials.  The details given for PIN request are mentioned below:", normal))
                ElseIf modulename.ToUpper = "KARVYMFS" Then
                    doc.Add(New Paragraph("Thank you for using the KFintech MFS website and registering for Investor services. We hope you would have already registered for our online services and are aware of your login credentials.  The details given for PIN request are mentioned below:", normal))
                End If
                doc.Add(New Paragraph("", bold))
                doc.Add(New Paragraph(s1.ToString(), normal))
                doc.Add(New Paragraph("PAN: " & dsinvdet.Tables(1).Rows(0).Item("PAN") & " ", bold))
                doc.Add(New Paragraph("", bold))
                s2.AppendLine("")
                doc.Add(New Paragraph(s2.ToString(), normal))
                doc.Add(New Paragraph("Below are the online PIN and login details:", bold))
                doc.Add(New Paragraph("", bold))
                doc.Add(New Paragraph("", bold))
                doc.Add(New Paragraph("Online PIN: " & dsinvdet.Tables(1).Rows(0).Item("pwd") & " ", bold))

                s2.AppendLine("")
                s3.AppendLine("")
                doc.Add(New Paragraph("For any further clarifications, please get In touch with us on 040-55550100 or write a mail to us on :" + oFromEmailID + "", normal))
                s3.AppendLine("")
                doc.Add(New Paragraph(s3.ToString(), normal))
                doc.Add(New Paragraph(""))
                doc.Add(New Paragraph("Best Regards,", bold))
                doc.Add(New Paragraph("MFS Pins team", normal))
                doc.Add(New Paragraph(""))

                s4.AppendLine("")
                s4.AppendLine("")
                s4.AppendLine("")
                s4.AppendLine("")
                doc.Add(New Paragraph(s4.ToString(), normal))

                doc.Close()

                If (doc.IsOpen()) Then
                    doc.Close()
                    doc = Nothing
                End If
            End If
            ' The path is returned for every module name, including values that match neither
            ' branch.
            Return oPath
        Catch ex As System.Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "Genpdf_New", userid + "\" + modulename + "\" + customfund)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Fetches NAV data through the MFDWEB connection. All thirteen values, including the integer
    ''' day count, are sent as VarChar(150). o_ErrNo and o_ErrMsg are sent as input values and are
    ''' not read back. When data is returned, an EncryptionFlag of "N" is added to the status table.
    ''' </summary>
    Public Function GetNav(ByVal i_Schemecode As String, ByVal fundcode As String, ByVal emailid As String, ByVal navflag As String, ByVal fromdate As String, ByVal todate As String, ByVal noofdays As Int32, ByVal i_ReqBy As String, ByVal i_Agent As String, ByVal i_Folio As String, ByVal i_LoginMode As String, o_ErrNo As String, o_ErrMsg As String) As DataSet

        Try
            Dim dsUserDetail As New DataSet()
            Dim cmd As New SqlCommand()
            Dim encodedConnection As String = ConfigurationManager.AppSettings("MFDWEB").ToString()
            Dim connection As New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim Sqladp = New SqlDataAdapter("KTrack_Smartservice_GetNav14_V17", connection)
            Sqladp.SelectCommand.CommandType = CommandType.StoredProcedure
            Sqladp.SelectCommand.Parameters.Add("@i_ReqBy", SqlDbType.VarChar, 150).Value = i_ReqBy
            Sqladp.SelectCommand.Parameters.Add("@i_fundcode", SqlDbType.VarChar, 150).Value = fundcode
            Sqladp.SelectCommand.Parameters.Add("@i_Emailid", SqlDbType.VarChar, 150).Value = emailid
            Sqladp.SelectCommand.Parameters.Add("@i_NoDays", SqlDbType.VarChar, 150).Value = noofdays
            Sqladp.SelectCommand.Parameters.Add("@i_Schemecode", SqlDbType.VarChar, 150).Value = i_Schemecode
            Sqladp.SelectCommand.Parameters.Add("@i_navflag", SqlDbType.VarChar, 150).Value = navflag
            Sqladp.SelectCommand.Parameters.Add("@i_Frmdt", SqlDbType.VarChar, 150).Value = fromdate
            Sqladp.SelectCommand.Parameters.Add("@i_Todt", SqlDbType.VarChar, 150).Value = todate
            Sqladp.SelectCommand.Parameters.Add("@i_Agent", SqlDbType.VarChar, 150).Value = i_Agent
            Sqladp.SelectCommand.Parameters.Add("@i_Folio", SqlDbType.VarChar, 150).Value = i_Folio
            Sqladp.SelectCommand.Parameters.Add("@o_ErrNo", SqlDbType.VarChar, 150).Value = o_ErrNo
            Sqladp.SelectCommand.Parameters.Add("@o_ErrMsg ", SqlDbType.VarChar, 150).Value = o_ErrMsg
            Sqladp.SelectCommand.Parameters.Add("@i_LoginMode ", SqlDbType.VarChar, 150).Value = i_LoginMode
            Sqladp.SelectCommand.CommandTimeout = 600
            Sqladp.Fill(dsUserDetail)
            'Add Ecryption flag----
            If dsUserDetail.Tables.Count > 1 Then
                dsUserDetail.Tables(0).TableName = "Dtinformation"
                dsUserDetail.Tables(0).Columns.Add("EncryptionFlag", GetType(String))
                dsUserDetail.Tables(0).Rows(0).Item("EncryptionFlag") = "N"
                dsUserDetail.Tables(1).TableName = "DtData"
            Else
                dsUserDetail.Tables(0).TableName = "Dtinformation"
            End If
            Return dsUserDetail
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "GetNav", fundcode + "\" + emailid + "\" + navflag + "\" + fromdate + "\" + todate + "\" + CStr(noofdays) + "\" + i_ReqBy + "\" + i_Agent)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Changes a password through the KARVYMFS database. The result is labelled the same way as in
    ''' GetNav. The function has no declared return type, so callers receive an Object that holds a
    ''' DataSet. Exceptions here are not logged.
    ''' </summary>
    Public Function Getchangepassworddata(ByVal userid As String, ByVal newpassword As String, ByVal encoldpassword As String, ByVal i_ReqBy As String, CustomFund As String)
        Try
            Dim dsUserDetail As New DataSet()
            Dim cmd As New SqlCommand()
            Dim encodedConnection As String = ConfigurationManager.AppSettings("KARVYMFS").ToString()
            Dim connection As New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim Sqladp = New SqlDataAdapter("ValneTia_getChangepasswordVer13_V17", connection)
            Sqladp.SelectCommand.Parameters.Add("@i_Userid", SqlDbType.VarChar, 150).Value = userid
            Sqladp.SelectCommand.Parameters.Add("@i_newpassword", SqlDbType.VarChar, 150).Value = newpassword
            Sqladp.SelectCommand.Parameters.Add("@i_oldpassword", SqlDbType.VarChar, 150).Value = encoldpassword
            Sqladp.SelectCommand.Parameters.Add("@i_ReqBy", SqlDbType.VarChar, 150).Value = i_ReqBy
            Sqladp.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 150).Value = CustomFund
            ' Setting CommandType after adding the parameters is enough, because it only has to be
            ' in place before Fill runs.
            Sqladp.SelectCommand.CommandType = CommandType.StoredProcedure
            Sqladp.SelectCommand.CommandTimeout = 600
            Sqladp.Fill(dsUserDetail)
            'Add Ecryption flag----
            If dsUserDetail.Tables.Count > 1 Then
                dsUserDetail.Tables(0).TableName = "Dtinformation"
                dsUserDetail.Tables(0).Columns.Add("EncryptionFlag", GetType(String))
                dsUserDetail.Tables(0).Rows(0).Item("EncryptionFlag") = "N"
                dsUserDetail.Tables(1).TableName = "DtData"
            Else
                dsUserDetail.Tables(0).TableName = "Dtinformation"
            End If
            Return dsUserDetail
        Catch ex As Exception
            Return GetErrorcode(100, "Error occured while processing the Request")
        End Try
    End Function
    ''' <summary>
    ''' Returns the QC remarks for one scheme and plan on an account, or "" when no QC-approved row
    ''' matches. The trimmed fund code names the app setting that holds the connection string. There
    ''' is no Try block, so database and setting errors reach the caller.
    ''' </summary>
    Public Function GetIsDemat(ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As String) As String
        Dim encodedConnection As String = ConfigurationManager.AppSettings(Trim(Fund)).ToString()
        Dim con As New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))

        Dim sqlAdp = New SqlDataAdapter("KBOLT_RetrieveSchemeDetails_V17", con)
        Dim ds As New DataSet()
        sqlAdp.SelectCommand.CommandType = CommandType.StoredProcedure
        sqlAdp.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar).Value = Fund
        sqlAdp.SelectCommand.Parameters.Add("@acno", SqlDbType.VarChar).Value = Acno
        ' Only fund "103" also sends a from-date and to-date, both set to today.
        If Fund = "103" Then
            sqlAdp.SelectCommand.Parameters.Add("@fromdt", SqlDbType.DateTime).Value = Date.Today.Date
            sqlAdp.SelectCommand.Parameters.Add("@todt", SqlDbType.DateTime).Value = Date.Today.Date
        End If

        sqlAdp.Fill(ds)
        Dim dvGetData As DataView
        dvGetData = ds.Tables(0).DefaultView
        ' The filter is built from quoted literals. For example, Acno "12", Scheme "AB" and Plan
        ' "G" give Acno='12' AND QcFlag='Y' and Scheme='AB' and Pln='G', and the first row that
        ' passes supplies QcRemarks.
        dvGetData.RowFilter = "Acno=" & RowFilterLiteral(Acno) & " AND QcFlag='Y' and Scheme=" & RowFilterLiteral(Scheme) & " and Pln=" & RowFilterLiteral(Plan)
        If dvGetData.Count > 0 Then
            Return dvGetData.Item(0).Item("QcRemarks").ToString
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Wraps a value in single quotes for a DataView filter, doubling any embedded quote so it
    ''' stays literal. Nothing becomes an empty literal. For example, a'b becomes 'a''b'.
    ''' </summary>
    Private Shared Function RowFilterLiteral(ByVal value As String) As String
        Return "'" & If(value, "").Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' Fetches an investor's online PIN. When the procedure returns two or more tables, it builds
    ''' the PIN PDF using the default empty module and mails it with the folio-link message. The
    ''' mail result is ignored, and the first table is always renamed Dtinformation. If the
    ''' procedure returns no table at all, that rename throws and the Catch returns the error
    ''' dataset.
    ''' </summary>
    Public Function GetinvOnlinePIN(Userid As String, pan As String, relation As String) As DataSet
        Try
            Dim dsUserDetail As New DataSet()
            Dim cmd As New SqlCommand()
            Dim encodedConnection As String = ConfigurationManager.AppSettings("KARVYMFS").ToString()
            Dim connection As New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim Sqladp = New SqlDataAdapter("ValneTia_GetInvpin_new_V17", connection)
            Dim oAttachmentFileName As String
            Sqladp.SelectCommand.CommandType = CommandType.StoredProcedure
            Sqladp.SelectCommand.Parameters.Add("@i_Userid", SqlDbType.VarChar, 150).Value = Userid
            Sqladp.SelectCommand.Parameters.Add("@i_PAN", SqlDbType.VarChar, 150).Value = pan
            Sqladp.SelectCommand.Parameters.Add("@i_relation", SqlDbType.VarChar, 150).Value = relation
            Sqladp.SelectCommand.CommandTimeout = 600
            Sqladp.Fill(dsUserDetail)

            If dsUserDetail.Tables.Count > 1 Then
                ' If Genpdf_New fails, it returns Nothing. In VB, Nothing compares equal to "", so
                ' the mail is then sent without an attachment.
                oAttachmentFileName = Genpdf_New(dsUserDetail, Userid)
                AssocicateFolio_email(dsUserDetail, oAttachmentFileName, Userid)
            End If

            dsUserDetail.Tables(0).TableName = "Dtinformation"
            Return dsUserDetail
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "GetOnlinePIN", pan + "\" + relation + "\" + Userid + "\" + Userid)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Emails the holder of the linked folio an accept link and the OTP, attaching the PIN PDF when
    ''' a path is given. The link's refno, name and OTP values each pass through
    ''' EncodingDecoding.Encode before being placed in the query string. The success path ends
    ''' without a Return, so the caller gets Nothing. Failures are logged and answered with the
    ''' GetErrorcode result.
    ''' </summary>
    Public Function AssocicateFolio_email(dsinvdetails As DataSet, attachment As String, userid As String) As String
        Try
            Dim oEncoding As EncodingDecoding
            oEncoding = New EncodingDecoding()

            Dim oFromName As String = dsinvdetails.Tables(1).Rows(0).Item("Invname").ToString()
            Dim oPwd As String = dsinvdetails.Tables(1).Rows(0).Item("pwd").ToString()
            ' The link is the proceedurl setting plus the folio page, so that setting must end
            ' where the page name can be appended.
            Dim otpurl As String = ConfigurationManager.AppSettings("proceedurl") + "KtrackAssociatefolio.aspx?refno=" + oEncoding.Encode(dsinvdetails.Tables(1).Rows(0).Item("Refno").ToString()) + "&invname=" + oEncoding.Encode(oFromName) + "&otp=" + oEncoding.Encode(oPwd)
            Dim msg As New MailMessage
            Try
                Dim sentFlag As String = Nothing

                Dim omailpwd As String
                omailpwd = dsinvdetails.Tables(1).Rows(0).Item("pwd").ToString()

                ' The Using block disposes the SMTP client right after Send, before the
                ' notification option is read.
                Using smtp As New SmtpClient()
                smtp.Host = ConfigurationManager.AppSettings("Server").ToString()
                smtp.Credentials = New System.Net.NetworkCredential(ConfigurationManager.AppSettings("smtpUserName").ToString(), ConfigurationManager.AppSettings("smtpPassword").ToString())
                smtp.Port = Convert.ToInt32(ConfigurationManager.AppSettings("smtpserverport").ToString)
                smtp.EnableSsl = True
                msg.From = New System.Net.Mail.MailAddress(ConfigurationManager.AppSettings("frmEmailid").ToString)
                msg.To.Add(dsinvdetails.Tables(1).Rows(0).Item("FolioMailid").ToString)
                msg.Subject = "KFintech LanroDexKart Associate Folio"
                Dim sb As StringBuilder
                sb = New StringBuilder()
                sb.Append("<table width='85%'><tr><td><b>Dear Investor,<b></td></tr>")
                sb.Append("<tr><td><br></td></tr>")
                sb.Append("<tr><td width='80%'>Your Family Member " + "  " + oFromName + "  has initiated to link you Folio(s) to group your folio under the Family Portfolio </td></tr>")
                sb.Append("<tr><td width='80%'> You can accept the request by accessing the link <a href='" + otpurl + "'>Click Here</a></td></tr>")
                sb.Append("<tr><td>or by sharing the OTP (" + omailpwd + ") with your family member.  </td></tr>")
                sb.Append("<tr><td>The weblink OTP will expire in 1 day if not accessed.  </td></tr>")
                sb.Append("<tr><td><br></td></tr>")
                sb.Append("<tr><td>By accepting this request, your family member can view your mapped folios and also initiate transaction </td></tr>")
                sb.Append("<tr><td>request on your behalf and such transactions will be processed subject to your payment confirmation or ")
                sb.Append("<tr><td>OTP confirmation wherever applicable. </td></tr>")
                sb.Append("</table>")
                sb.Append("Regards,<br/>")
                sb.Append("LanroDexKart Support<br/>")

                msg.IsBodyHtml = True
                msg.Body = sb.ToString()
                ' A Nothing attachment path compares equal to "" here, so it is skipped rather
                ' than passed to Attachment.
                If attachment <> "" Then
                    msg.Attachments.Add(New Attachment(attachment))
                End If
                msg.Headers.Add("X-APIHEADER", "KFinkart_AssocicateFolioEmail_All_123456_AssocicateFolioEmail")
                smtp.Send(msg)
                End Using
                ' DeliveryNotificationOptions stays at None, which converts to "0". The rename
                ' therefore happens after every Send that returns, and because it acts on the
                ' caller's dataset, the caller sees the new table names.
                sentFlag = msg.DeliveryNotificationOptions
                If sentFlag = "0" Then
                    If dsinvdetails.Tables.Count > 1 Then
                        dsinvdetails.Tables(0).TableName = "Dtinformation"
                        dsinvdetails.Tables(1).TableName = "DtData"
                    Else
                        dsinvdetails.Tables(0).TableName = "Dtinformation"
                    End If
                End If
            Finally
                ' Disposing the message also releases its attachment, which frees the PDF file
                ' handle.
                If (msg IsNot Nothing) Then
                    msg.Dispose()
                End If
            End Try

        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "", userid + "," + userid)
            Return GetErrorcode(100, ex.Message.ToString)
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Accepts a folio link by reference number and OTP through the KARVYMFS database. refno must
    ''' parse as an Int32: a non-numeric value throws into the Catch, while Nothing converts to 0.
    ''' modulename is not sent to the procedure.
    ''' </summary>
    Public Function AssociateFoliono(refno As String, otp As String, modulename As String, customfund As String) As DataSet
        Try
            Dim dsUserDetail As New DataSet()
            Dim cmd As New SqlCommand()
            Dim encodedConnection As String = ConfigurationManager.AppSettings("KARVYMFS").ToString()
            Dim connection As New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim Sqladp = New SqlDataAdapter("ValneTia_AssociateFolio_new_V17", connection)
            Sqladp.SelectCommand.CommandType = CommandType.StoredProcedure
            Sqladp.SelectCommand.Parameters.Add("@refno", SqlDbType.Int, 8).Value = Convert.ToInt32(refno)
            Sqladp.SelectCommand.Parameters.Add("@otp", SqlDbType.VarChar, 25).Value = otp
            Sqladp.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = customfund
            Sqladp.SelectCommand.CommandTimeout = 600
            Sqladp.Fill(dsUserDetail)
            dsUserDetail.Tables(0).TableName = "Dtinformation"
            Return dsUserDetail
        Catch ex As Exception
            ' The OTP is written to the log as asterisks, so only the reference number is
            ' recorded.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "GetUserFolios", "\" + refno + "\" + "****")
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try
    End Function
End Class
