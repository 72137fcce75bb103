Imports System.Net
Imports ValneTia.WealthServices
Imports System.ServiceModel.Channels
Imports System.IO
Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.Services.Protocols
Imports System.Net.Mail
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.Page
Imports System.Web.UI.MasterPage
Imports System.ServiceModel
Imports System.Runtime.Serialization.Json
Imports System.Web.Script.Services
Imports System.Configuration
Imports System.Web.Hosting


Partial Public Class GetData

    ''' <summary>
    ''' Fills one account-statement request from start to finish. It takes a reference number,
    ''' inserts one request row per scheme and plan pair, and asks a statement service for the PDF.
    ''' It then saves the PDF under the application folder and returns its download link in a
    ''' Dtinformation table. When mailback is "Y", it also emails the file. Any exception ends in
    ''' the catch, which logs the inputs and returns error code 100.
    ''' </summary>
    Public Function InsertAcst_Ktrackgo_New(ReqNo As String, ByVal Fund As String, ByVal Acno As String, ByVal Sch As String, ByVal Pln As String, ByVal Opt As String, ByVal Userid As String,
                                        ByVal Fromdate As String, ByVal Todate As String, ByVal Remarks As String, Detailed As String, ByVal Refno As String,
                                                  ByVal Requestedby As String, ByVal IdProof As String, ByVal IdproofSubmitted As String, ByVal Source As String,
                                                  ByVal Macid As String, ByVal Macip As String, ByVal Branch As String, ByVal Language As String, ByVal Soatype As String, ByVal mailback As String, ByVal mailid As String) As DataSet

        Try
            Dim FilePath As String

            Dim ds As New DataSet
            Dim p_RefNo As Integer = 0
            Dim RowsCnt As Integer = 0
            Dim Fromdate1 As String = ""
            Dim dtBSEFutSchemeTran As New DataTable
            dtBSEFutSchemeTran.Columns.Add("Error_Code")
            dtBSEFutSchemeTran.Columns.Add("Error_Message")
            dtBSEFutSchemeTran.Columns.Add("FilePath")

            Dim ds3 As New DataSet
            Dim strSqlFilepath = ""
            ' The scheme count drives the loop. Pln is indexed at the same positions, so it needs
            ' at least as many comma-separated parts. For example, Sch "01,02" with Pln "A" throws
            ' on the second pass and ends in error code 100.
            RowsCnt = Sch.Split(",").Count
            Dim SplitSch As String() = Sch.Split(",")
            Dim SplitPln As String() = Pln.Split(",")

            Dim EncodingDecodingClass As New EncodingDecoding()

            Dim ds4 As New DataSet
            Dim ds5 As New DataSet
            Dim cmd As New SqlClient.SqlCommand
            ' Fund, trimmed, is the appSettings key that holds the connection string. An unknown
            ' key gives Nothing, and ToString on it throws into the catch.
            Dim strCon As String = ConfigurationManager.AppSettings(Trim(Fund)).ToString
            Dim con As New SqlClient.SqlConnection(TamperProofStringDecode(strCon, "KBCONSTR"))
            ' This call takes the reference number that every insert and the PDF request share. If
            ' no row comes back, p_RefNo stays 0. A non-numeric RefNo makes Convert.ToInt32 throw.
            Dim da1 As New SqlClient.SqlDataAdapter("Ktrack_AcstRefnoGeneration", con)
            da1.SelectCommand.CommandType = CommandType.StoredProcedure
            da1.SelectCommand.Parameters.Add("@RefNo", SqlDbType.VarChar, 5).Value = 0
            da1.SelectCommand.CommandTimeout = 1000
            da1.Fill(ds5)
            If ds5.Tables.Count > 0 And ds5.Tables(0).Rows.Count > 0 Then
                p_RefNo = Convert.ToInt32(ds5.Tables(0).Rows(0)("RefNo").ToString())
            End If
            ' Each pass sends one scheme and plan pair to the insert procedure. All the other
            ' values, including p_RefNo, are the same on every pass. The adapters share con, and
            ' each Fill opens and closes it.
            For i As Integer = 0 To RowsCnt - 1

                Dim da As New SqlClient.SqlDataAdapter("KTRACK_InsertAcst_kboltGo", con)
                da.SelectCommand.CommandType = CommandType.StoredProcedure
                da.SelectCommand.CommandTimeout = 1000
                da.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 4).Value = Fund
                da.SelectCommand.Parameters.Add("@i_Acno", SqlDbType.VarChar, 20).Value = Acno
                da.SelectCommand.Parameters.Add("@i_Sch", SqlDbType.VarChar, 2).Value = SplitSch(i)
                da.SelectCommand.Parameters.Add("@i_Pln", SqlDbType.VarChar, 2).Value = SplitPln(i)
                da.SelectCommand.Parameters.Add("@i_Opt", SqlDbType.VarChar, 2).Value = Opt
                da.SelectCommand.Parameters.Add("@i_User", SqlDbType.VarChar, 50).Value = Userid
                da.SelectCommand.Parameters.Add("@i_Fromdt", SqlDbType.VarChar).Value = Fromdate
                da.SelectCommand.Parameters.Add("@i_Todt", SqlDbType.VarChar).Value = Todate
                da.SelectCommand.Parameters.Add("@i_Remarks", SqlDbType.VarChar, 40).Value = Remarks
                da.SelectCommand.Parameters.Add("@i_Detailed", SqlDbType.VarChar, 1).Value = Detailed
                ' The integer reference number is sent as text through a VarChar parameter.
                da.SelectCommand.Parameters.Add("@i_Refno", SqlDbType.VarChar).Value = p_RefNo
                da.SelectCommand.Parameters.Add("@i_RequestedBy", SqlDbType.VarChar, 20).Value = Requestedby
                da.SelectCommand.Parameters.Add("@I_IdProof", SqlDbType.VarChar, 20).Value = IdProof
                da.SelectCommand.Parameters.Add("@i_idproofSubmitted", SqlDbType.VarChar, 50).Value = IdproofSubmitted
                da.SelectCommand.Parameters.Add("@i_Source", SqlDbType.VarChar, 30).Value = Source
                da.SelectCommand.Parameters.Add("@i_MacId", SqlDbType.VarChar, 100).Value = Macid
                da.SelectCommand.Parameters.Add("@i_MacIp", SqlDbType.VarChar, 30).Value = Macip
                da.SelectCommand.Parameters.Add("@i_branch", SqlDbType.VarChar, 30).Value = Branch
                da.SelectCommand.Parameters.Add("@i_language", SqlDbType.VarChar, 30).Value = Language
                da.SelectCommand.Parameters.Add("@i_soatype", SqlDbType.VarChar, 30).Value = Soatype
                da.SelectCommand.CommandTimeout = 1000
                da.Fill(ds4)
            Next i
            '================================Entry inserted for file generation====================================================================
            Dim objAcst As New AcstWebReference.AccountStatementService
            Dim objPeerless As New WelraVex.Service
            Dim objPeerless_new As New WelraVex.Service
            Dim objUTI_dotNet As New UTIWebReference.AccountStatementService
            Dim objsoa_Arabic As New SOAArabicservice.AccountStatementService
            Dim objsoa_Arabic1 As New AccountStatementService.AccountStatementService
            Dim objKfin_DotNet As New accountstatement222.AccountStatementService
            Dim objKfinMothila As New Solderelmfsoa.AccountStatementService
            Dim pdfBuffer As [Byte]()
            Dim IsBalEnquiry As Boolean = False
            Dim IsCurDate As Boolean = True
            Dim Isdetailed As Boolean = True
            ' Only Fromdate reaches the PDF call. Todate, Detailed and Soatype go to the insert
            ' procedure alone.
            Fromdate1 = Fromdate
            Dim Idcardorpassportreq As Integer
            ' Fund picks the service call. Funds 128, 108 and RMF use objKfin_DotNet, with a
            ' fourth argument of 1, or 2 for 108. Every other fund, including any code not listed,
            ' goes to objKfinMothila with StatementFrom.KBOLT and English. Isdetailed is always
            ' True here, so the branches that pass it match those that pass True.
            If Fund = "128" Then
                pdfBuffer = objKfin_DotNet.Print_AccountStatement("" & Fund & "", p_RefNo, Fromdate1, 1, "" & Userid & "", "" & Branch & "", "N", Isdetailed, False, 2, IsCurDate, "", "", "")
            ElseIf Fund = "103" Then
                pdfBuffer = objKfinMothila.Print_AccountStatement("" & Fund & "", p_RefNo, Fromdate1, Solderelmfsoa.StatementFrom.KBOLT, "" & Userid & "", "" & Branch & "", "N", True, False, Solderelmfsoa.LangType.English, False, "", "", "")
            ElseIf Fund = "122" Then
                pdfBuffer = objKfinMothila.Print_AccountStatement("" & Fund & "", p_RefNo, Fromdate1, Solderelmfsoa.StatementFrom.KBOLT, "" & Userid & "", "" & Branch & "", "N", True, False, Solderelmfsoa.LangType.English, False, "", "", "")
            ElseIf Fund = "166" Or Fund = "117" Or Fund = "118" Or Fund = "125" Or Fund = "129" Or Fund = "102" Or Fund = "120" Or Fund = "135" Or Fund = "129" Or Fund = "176" Or Fund = "178" Then
                pdfBuffer = objKfinMothila.Print_AccountStatement("" & Fund & "", p_RefNo, Fromdate1, Solderelmfsoa.StatementFrom.KBOLT, "" & Userid & "", "" & Branch & "", "N", True, False, Solderelmfsoa.LangType.English, False, "", "", "")
            ElseIf Fund = "108" Then
                Idcardorpassportreq = 2
                pdfBuffer = objKfin_DotNet.Print_AccountStatement("" & Fund & "", p_RefNo, Fromdate1, Idcardorpassportreq, "" & Userid & "", "" & Branch & "", "N", Isdetailed, False, 2, IsCurDate, "", "", "")
            ElseIf Fund = "127" Or Fund = "107" Or Fund = "101" Or Fund = "116" Or Fund = "123" Or Fund = "130" Then
                pdfBuffer = objKfinMothila.Print_AccountStatement("" & Fund & "", p_RefNo, Fromdate1, Solderelmfsoa.StatementFrom.KBOLT, "" & Userid & "", "" & Branch & "", "N", Isdetailed, False, Solderelmfsoa.LangType.English, False, "", "", "")
            ElseIf Fund = "RMF" Then
                pdfBuffer = objKfin_DotNet.Print_AccountStatement("" & Fund & "", p_RefNo, Fromdate1, 1, "" & Userid & "", "" & Branch & "", "N", Isdetailed, False, 2, IsCurDate, "", "", "")
            ElseIf Fund = "105" Or Fund = "109" Then
                pdfBuffer = objKfinMothila.Print_AccountStatement("" & Fund & "", p_RefNo, Fromdate1, Solderelmfsoa.StatementFrom.KBOLT, "" & Userid & "", "" & Branch & "", "N", True, False, Solderelmfsoa.LangType.English, False, "", "", "")
            ElseIf Fund = "104" Then
                pdfBuffer = objKfinMothila.Print_AccountStatement("" & Fund & "", p_RefNo, Fromdate1, Solderelmfsoa.StatementFrom.KBOLT, "" & Userid & "", "" & Branch & "", "N", True, False, Solderelmfsoa.LangType.English, False, "", "", "")
            ElseIf Fund = "152" Then
                pdfBuffer = objKfinMothila.Print_AccountStatement("" & Fund & "", p_RefNo, Fromdate1, Solderelmfsoa.StatementFrom.KBOLT, "" & Userid & "", "" & Branch & "", "N", Isdetailed, False, Solderelmfsoa.LangType.English, False, "", "", "")
            Else
                pdfBuffer = objKfinMothila.Print_AccountStatement("" & Fund & "", p_RefNo, Fromdate1, Solderelmfsoa.StatementFrom.KBOLT, "" & Userid & "", "" & Branch & "", "N", True, False, Solderelmfsoa.LangType.English, False, "", "", "")
            End If
            ' A Nothing or zero-length buffer produces a single failure row, and FilePath then
            ' stays unset.
            If Not IsNothing(pdfBuffer) AndAlso pdfBuffer.Length > 0 Then
                Dim i1 As Integer
                ' Rnd(1) gives a fraction below 1, so i1 falls between 0 and 10000. Together with
                ' the 14-digit ddMMyyyyHHmmss stamp and a 32-character GUID, this keeps file names
                ' from colliding between requests.
                i1 = CInt(Rnd(1) * 10000)

                Dim StatementFolder As String = Path.GetFullPath(System.Web.Hosting.HostingEnvironment.ApplicationPhysicalPath.ToString() & "KtrackGo_Statements\")
                ' The file name is built by joining the trimmed Fund, Acno, the timestamp, i1 and
                ' the GUID, with .pdf on the end.
                FilePath = Path.GetFullPath(StatementFolder & Trim(Fund) & Acno & Format(Now, "ddMMyyyyHHmmss") & i1 & Guid.NewGuid().ToString("N") & ".pdf")
                ' GetFullPath resolves any separators or ".." inside Fund or Acno. If the resolved
                ' file does not sit directly in the statement folder, the method throws and
                ' returns error code 100. For example, an Acno of "a\b" would place the file one
                ' level down, so it fails this test.
                If Not String.Equals(Path.GetDirectoryName(FilePath), StatementFolder.TrimEnd("\"c, "/"c), StringComparison.OrdinalIgnoreCase) Then
                    Throw New ArgumentException("Invalid fund or account number for statement file name")
                End If

                ' FileMode.Create would overwrite an existing file anyway. The delete only clears
                ' a name that is already taken.
                If System.IO.File.Exists(FilePath) Then
                    System.IO.File.Delete(FilePath)
                End If
                Dim fs As New FileStream(FilePath, FileMode.Create)
                fs.Write(pdfBuffer, 0, pdfBuffer.Length)
                fs.Close()

                ' The last path segment is the bare file name. Appending it to the
                ' KrackGoAcStmtDwnldURL setting gives the link returned to the caller.
                Dim str As String() = Split(FilePath, Path.DirectorySeparatorChar)
                Dim downloadpath As String = System.Configuration.ConfigurationManager.AppSettings("KrackGoAcStmtDwnldURL") & str(UBound(str))

                ' Error_Code "0" marks success and "1" marks failure. Callers read these from the
                ' Dtinformation table.
                Dim dr = dtBSEFutSchemeTran.NewRow()
                dr("Error_Code") = "0"
                dr("Error_Message") = "Success"
                dr("FilePath") = downloadpath
                dtBSEFutSchemeTran.Rows.Add(dr)
            Else
                Dim dr = dtBSEFutSchemeTran.NewRow()
                dr("Error_Code") = "1"
                dr("Error_Message") = "Failure"
                dr("FilePath") = "File Not Found"
                dtBSEFutSchemeTran.Rows.Add(dr)
            End If

            ' The trailing comma makes the later split give the path and then an empty string, and
            ' the empty entry is skipped. When no PDF was written, this becomes just ",".
            strSqlFilepath = FilePath & ","
            ' ds3 always holds exactly one table with one row, and the success or failure of the
            ' email does not change it.
            ds3.Tables.Add(dtBSEFutSchemeTran)
            ds3.Tables(0).TableName = "Dtinformation"

            ' The comparison ignores case. An empty FilePath means no PDF, so no mail is sent. A
            ' Nothing mailback throws on ToUpper and ends in the catch.
            If mailback.ToUpper = "Y" AndAlso Not String.IsNullOrEmpty(FilePath) Then
                Dim mailbody As Object = Nothing
                Dim mailAttachmets As String
                Dim strDisclamer As String = "<font face = 'verdana' size='1'><small><small><BR><BR><BR><p align='justify'><hr size='1'>"
                strDisclamer += "This message is confidential and privileged and is intended only for the "
                strDisclamer += "addressee named herein. Any unauthorized form of access, copying, distribution "
                strDisclamer += "or reuse of this information by anyone except the addressee is strictly "
                strDisclamer += "prohibited and such use may result in legal action. If you are not the intended "
                strDisclamer += "addressee, please destroy all copies of the said information in your possession "
                strDisclamer += "and also delete the same from your computer. The Information furnished here is "
                strDisclamer += "liable to be confirmed and reconciled and may not be final. Information on the "
                strDisclamer += "internet cannot be guaranteed to be secure or error-free. </p></small></small></font>"
                strDisclamer += "<p align='justify'>"
                strDisclamer += "<hr size='1'>"
                strDisclamer += "</p>"
                Dim sendMailMsg As New MailMessage
                ' This Try has no Catch. A send failure disposes the message here, then falls to
                ' the outer catch, which returns error code 100 even though the PDF file was
                ' already written.
                Try
                    Dim IsMailSent As String = Nothing
                    Using SmtpObj As New SmtpClient
                    ' Each setting is read with ToString, so a missing key throws before anything
                    ' is sent.
                    SmtpObj.Host = System.Configuration.ConfigurationManager.AppSettings("Server_komfal").ToString()
                    SmtpObj.Credentials = New NetworkCredential(System.Configuration.ConfigurationManager.AppSettings("smtpUserName_komfal").ToString(), System.Configuration.ConfigurationManager.AppSettings("smtpPassword_komfal").ToString())
                    SmtpObj.Port = Convert.ToInt32(System.Configuration.ConfigurationManager.AppSettings("smtpserverport_komcal").ToString())
                    SmtpObj.EnableSsl = True
                    sendMailMsg.From = New System.Net.Mail.MailAddress(System.Configuration.ConfigurationManager.AppSettings("frmEmailid").ToString())
                    sendMailMsg.To.Add(mailid)
                    ' Bcc.Add accepts a comma-separated string, so each listed address gets a
                    ' copy.
                    sendMailMsg.Bcc.Add("archive.one@example.com,archive.two@example.com")

                    ' Fund 128 gets its own subject and body. All other funds share the generic
                    ' text and the disclaimer.
                    If Fund = "128" Then
                        sendMailMsg.Subject = "Here's your Account Statement"
                    Else
                        sendMailMsg.Subject = "Account Statement"
                    End If

                    Dim sb As New System.Text.StringBuilder
                    If Fund = "128" Then
                        ' Salutation is always empty, so the greeting carries no name.
                        Dim Salutation As String = ""
                        sb.Append("Dear " & Salutation & ",<br><br>" & " Please find attached Account Statement as requested by you.<br>" &
                                  "Account Number :" & Acno &
                                  " <br><br>" &
                                                    "In case you have any queries, kindly contact your financial advisor or feel free to call us on 1800 000 111 / 1800 0000 2222 anytime between 8 am & 7 pm on a working day. You may also write to us at service@fundhouse.example.<br><br>" &
                                                    "Regards,<br><br>Example Asset Management")
                    Else
                        sb.Append("Dear Investor," & "<br><br>" & "Please find attached Account Statement as requested by you." & "<br>" & "Account Number :" & Acno & "<br>" &
                "Enclosed is a .PDF file which contains your Account Statement. " & " " &
                "This PDF file requires Adobe Acrobat Reader to be viewed and printed. " &
                "Here is the URL <a href='http://www.adobe.com/products/acrobat/readstep2.html'>http://www.adobe.com/products/acrobat/readstep2.html</a> to download the Adobe Acrobat Reader, in case, " &
                "this software is not available with you." & strDisclamer)
                    End If
                    Dim toEmailAddresses As String()
                    Dim eachAddress As String
                    ' The entries split from strSqlFilepath are file paths, and each one that is
                    ' not empty becomes an attachment.
                    toEmailAddresses = strSqlFilepath.Split(",")

                    ' This closing is appended after both body variants.
                    sb.Append("Regards,<br/>")
                    sb.Append("Registrar Desk<br/>")
                    sendMailMsg.IsBodyHtml = True
                    sendMailMsg.Body = sb.ToString()

                    ' Split always returns at least one element, so this test always passes.
                    If toEmailAddresses.Count > 0 Then

                        For Each eachAddress In toEmailAddresses
                            If Not eachAddress = "" Then
                                sendMailMsg.Attachments.Add(New Attachment(eachAddress))

                            End If
                        Next
                    End If
                    ' The header value carries Acno twice, along with Fund.
                    sendMailMsg.Headers.Add("X-APIHEADER", "Ktrackgo_Accountstatement" & Acno & "_" & Fund & "_123456_" & Acno)

                    ' The send is synchronous, so the method returns only after the SMTP server
                    ' accepts or rejects the message.
                    SmtpObj.Send(sendMailMsg)
                    End Using
                Finally
                    If sendMailMsg IsNot Nothing Then sendMailMsg.Dispose()
                End Try
            End If
            Return ds3
        Catch ex As Exception
            ' Every input except mailback and mailid is logged as an ampersand-joined key=value
            ' string.
            Dim strError = "Fund=" & Fund & "&Acno=" & Acno & "&Sch=" & Sch & "&pln=" & Pln & "&Opt=" & Opt & "&User=" & Userid & "&Fromdt=" & Fromdate & "&Todt=" & Todate & "&Remarks=" & Remarks & "&Detailed=" & Detailed & "&Refno=" & Refno & "&RequestedBy=" & Requestedby & "&IdProof=" & IdProof & "&Idproofsubmitted=" & IdproofSubmitted & "&Source=" & Source & "&Macid=" & Macid & "&Macip=" & Macip & "&Branch=" & Branch & "&Language=" & Language & "&Soatype=" & Soatype
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, Date.Now.ToString, "KTRACK_InsertAcst_kboltGo_New", strError)
            ' The error dataset's message begins with ReqNo, so failures can be matched to the
            ' request.
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function

End Class
