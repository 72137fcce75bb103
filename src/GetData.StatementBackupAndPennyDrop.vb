Imports System.Configuration
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Net.Mail
Imports System.Text
Imports Newtonsoft.Json

Partial Public Class GetData
    ''' <summary>
    ''' Makes one statement per scheme in the comma-separated Sch list and returns one status row
    ''' per statement in a table named "Dtinformation". When mailback is "Y", it also emails the
    ''' generated files to mailid. Any exception, including a failed send, returns the GetErrorcode
    ''' DataSet instead, even if some PDF files were already written.
    ''' </summary>
    Function InsertAcst_Ktrackgo_New_29112020backup(ByVal ReqNo As String, ByVal Fund As String, ByVal Acno As String, ByVal Sch As String,
                                      ByVal Pln As String, ByVal Opt As String, ByVal Userid As String,
                              ByVal Fromdate As String, ByVal Todate As String, ByVal Remarks As String, ByVal Detailed As String,
                            ByVal Refno As String, ByVal Requestedby As String, ByVal IdProof As String, ByVal IdproofSubmitted As String, ByVal Source As String,
                            ByVal Macid As String, ByVal Macip As String, ByVal Branch As String, ByVal Language As String, ByVal Soatype As String, ByVal mailback As String, ByVal mailid As String) As DataSet
        Dim kboltfilename As String
        ' Refnumber is declared outside the loop. If the reference procedure's first table has no
        ' rows, the previous scheme's number is reused, or 0 on the first pass.
        Dim Refnumber As Integer = 0
        Dim Statementcount As Integer = 0
        Dim schemeList As String
        Dim planCodes() As String
        Dim schemeCodes() As String
        Dim Strpath() As String
        Dim statementLink As String
        Dim server, smtpUserName, smtpPassword, smtpserverport As String
        Dim DtFinal As DataTable
        Dim DsFinal As DataSet
        Dim dtrw As DataRow
        ' Collects every file path as "path," per scheme. A failed scheme adds only the comma,
        ' because kboltfilename stays empty.
        Dim attachmentfile As String = ""
        Dim Fromdtnew As String
        Dim sendusing, smtpauthenticate As String

        Try

            Dim DsStatement As New DataSet
            Refnumber = 0
            Statementcount = 0
            ' The SMTP settings are read before any statement is made. A missing key makes
            ' ToString throw, so the method fails before any database or file work, even when
            ' mailback is not "Y".
            server = ConfigurationManager.AppSettings("Server").ToString
            smtpUserName = ConfigurationManager.AppSettings("smtpUserName").ToString
            smtpPassword = ConfigurationManager.AppSettings("smtpPassword").ToString
            smtpserverport = ConfigurationManager.AppSettings("smtpserverport").ToString
            sendusing = ConfigurationManager.AppSettings("sendusing").ToString
            smtpauthenticate = ConfigurationManager.AppSettings("smtpauthenticate").ToString

            Fromdtnew = ""

            DtFinal = New DataTable

            ' Every result row has the same three text columns. Error_Code "0" means success with
            ' a download link, and "1" means the statement service returned nothing.
            DtFinal.Columns.Add("Error_Code")
            DtFinal.Columns.Add("Error_Message")
            DtFinal.Columns.Add("FilePath")

            DsFinal = New DataSet
            attachmentfile = ""

            schemeList = Sch
            ' Split always yields at least one element, so an empty Sch still runs the loop once
            ' with an empty scheme code. For example, "AB,CD" gives 2 passes.
            Statementcount = schemeList.Split(",").Count()
            schemeCodes = Sch.Split(",")
            ' Plans are matched to schemes by position. If Pln has fewer entries than Sch,
            ' planCodes(i) throws inside the loop and the whole call returns the error DataSet.
            planCodes = Pln.Split(",")
            For i As Integer = 0 To Statementcount - 1
                kboltfilename = ""
                Dim enc = New EncodingDecoding()
                Dim DtTrackgo As New DataSet
                Dim ds_kbolt As New DataSet
                Dim sqlcmd As New SqlCommand
                Dim KbConnection As String
                ' The connection setting is chosen by the trimmed fund code on each pass. It is
                ' decoded before use, in the same way as the other GetData data-access methods.
                KbConnection = ConfigurationManager.AppSettings(Trim(Fund)).ToString()
                Dim dad_Refno As SqlDataAdapter, dad_kbolt As SqlDataAdapter


                Dim connection As New SqlConnection(TamperProofStringDecode(KbConnection, "KBCONSTR"))


                ' A new reference number is generated for each scheme. It then tags both the
                ' inserted request row and the statement print call, which links the two.
                dad_Refno = New SqlDataAdapter("Ktrack_AcstRefnoGeneration", connection)
                dad_Refno.SelectCommand.CommandType = CommandType.StoredProcedure
                dad_Refno.SelectCommand.Parameters.Add("@RefNo", SqlDbType.VarChar, 5).Value = 0
                dad_Refno.SelectCommand.CommandTimeout = 1000
                dad_Refno.Fill(ds_kbolt)

                If ds_kbolt.Tables.Count > 0 And ds_kbolt.Tables(0).Rows.Count > 0 Then
                    Refnumber = Convert.ToInt32(ds_kbolt.Tables(0).Rows(0)("RefNo").ToString)
                End If

                dad_kbolt = New SqlDataAdapter("KTRACK_InsertAcst_kboltGo", connection)

                dad_kbolt.SelectCommand.CommandType = CommandType.StoredProcedure
                dad_kbolt.SelectCommand.CommandTimeout = 1000
                dad_kbolt.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 4).Value = Fund
                dad_kbolt.SelectCommand.Parameters.Add("@i_Acno", SqlDbType.VarChar, 20).Value = Acno
                ' Scheme, plan and option are declared 2 wide, and the fund 4 wide. SqlClient cuts
                ' longer values to those sizes before they reach the procedure.
                dad_kbolt.SelectCommand.Parameters.Add("@i_Sch", SqlDbType.VarChar, 2).Value = schemeCodes(i)
                dad_kbolt.SelectCommand.Parameters.Add("@i_Pln", SqlDbType.VarChar, 2).Value = planCodes(i)
                dad_kbolt.SelectCommand.Parameters.Add("@i_Opt", SqlDbType.VarChar, 2).Value = Opt
                dad_kbolt.SelectCommand.Parameters.Add("@i_User", SqlDbType.VarChar, 50).Value = Userid
                dad_kbolt.SelectCommand.Parameters.Add("@i_Fromdt", SqlDbType.VarChar).Value = Fromdate
                dad_kbolt.SelectCommand.Parameters.Add("@i_Todt", SqlDbType.VarChar).Value = Todate
                dad_kbolt.SelectCommand.Parameters.Add("@i_Remarks", SqlDbType.VarChar, 40).Value = Remarks
                dad_kbolt.SelectCommand.Parameters.Add("@i_Detailed", SqlDbType.VarChar, 1).Value = Detailed
                ' The generated Refnumber is sent here, not the Refno argument. The Refno argument
                ' appears only in the error log.
                dad_kbolt.SelectCommand.Parameters.Add("@i_Refno", SqlDbType.VarChar).Value = Refnumber
                dad_kbolt.SelectCommand.Parameters.Add("@i_RequestedBy", SqlDbType.VarChar, 20).Value = Requestedby
                dad_kbolt.SelectCommand.Parameters.Add("@I_IdProof", SqlDbType.VarChar, 20).Value = IdProof
                dad_kbolt.SelectCommand.Parameters.Add("@i_idproofSubmitted", SqlDbType.VarChar, 50).Value = IdproofSubmitted
                dad_kbolt.SelectCommand.Parameters.Add("@i_Source", SqlDbType.VarChar, 30).Value = Source
                dad_kbolt.SelectCommand.Parameters.Add("@i_MacId", SqlDbType.VarChar, 100).Value = Macid
                dad_kbolt.SelectCommand.Parameters.Add("@i_MacIp", SqlDbType.VarChar, 30).Value = Macip
                dad_kbolt.SelectCommand.Parameters.Add("@i_branch", SqlDbType.VarChar, 30).Value = Branch
                dad_kbolt.SelectCommand.Parameters.Add("@i_language", SqlDbType.VarChar, 30).Value = Language
                dad_kbolt.SelectCommand.Parameters.Add("@i_soatype", SqlDbType.VarChar, 30).Value = Soatype


                dad_kbolt.SelectCommand.CommandTimeout = 1000
                ' The insert must run before the print call below, because the statement services
                ' receive only Refnumber to identify the request.
                dad_kbolt.Fill(DtTrackgo)

                Dim statementService As New ValneTia.accountstatement222.AccountStatementService
                Dim Solderelmfs As New ValneTia.Solderelmfsoa.AccountStatementService

                Dim KBoltdata As Byte()
                Dim IsAttach As Boolean = True

                Fromdtnew = Fromdate

                Dim Iscommit As Boolean = True

                ' The fund code decides which statement service builds the PDF. Funds "128", "108"
                ' and "RMF" use statementService, and every other code, including unlisted ones,
                ' falls to Solderelmfs. Iscommit is set to True and never changed, so all the
                ' Solderelmfs branches pass identical arguments.
                If Fund = "128" Then

                    KBoltdata = statementService.Print_AccountStatement(Fund & "", Refnumber, Fromdtnew, 1, Userid & "", Branch & "", "N", Iscommit, False, 2, IsAttach, "", "", "")


                ElseIf Fund = "103" Then
                    KBoltdata = Solderelmfs.Print_AccountStatement(Fund & "", Refnumber, Fromdtnew, Solderelmfsoa.StatementFrom.KBOLT, Userid & "", Branch & "", "N", True, False, Solderelmfsoa.LangType.English, False, "", "", "")

                ElseIf Fund = "122" Then
                    KBoltdata = Solderelmfs.Print_AccountStatement(Fund & "", Refnumber, Fromdtnew, Solderelmfsoa.StatementFrom.KBOLT, Userid & "", Branch & "", "N", True, False, Solderelmfsoa.LangType.English, False, "", "", "")
                ElseIf Fund = "166" Or Fund = "117" Or Fund = "118" Or Fund = "125" Or Fund = "129" Or Fund = "102" Or Fund = "120" Or Fund = "135" Or Fund = "129" Or Fund = "176" Or Fund = "178" Then

                    KBoltdata = Solderelmfs.Print_AccountStatement(Fund & "", Refnumber, Fromdtnew, Solderelmfsoa.StatementFrom.KBOLT, Userid & "", Branch & "", "N", True, False, Solderelmfsoa.LangType.English, False, "", "", "")

                ElseIf Fund = "108" Then

                    Dim signdroptnew As Integer = 2
                    ' Fund "108" differs from "128" and "RMF" only in the fourth argument, which
                    ' is 2 here and 1 for the others.
                    KBoltdata = statementService.Print_AccountStatement(Fund & "", Refnumber, Fromdtnew, signdroptnew, Userid & "", Branch & "", "N", Iscommit, False, 2, IsAttach, "", "", "")
                ElseIf Fund = "127" Or Fund = "107" Or Fund = "101" Or Fund = "116" Or Fund = "123" Or Fund = "130" Then
                    KBoltdata = Solderelmfs.Print_AccountStatement(Fund & "", Refnumber, Fromdtnew, Solderelmfsoa.StatementFrom.KBOLT, Userid & "", Branch & "", "N", Iscommit, False, Solderelmfsoa.LangType.English, False, "", "", "")
                ElseIf Fund = "RMF" Then
                    KBoltdata = statementService.Print_AccountStatement(Fund & "", Refnumber, Fromdtnew, 1, Userid & "", Branch & "", "N", Iscommit, False, 2, IsAttach, "", "", "")


                ElseIf Fund = "105" Or Fund = "109" Then
                    KBoltdata = Solderelmfs.Print_AccountStatement(Fund & "", Refnumber, Fromdtnew, Solderelmfsoa.StatementFrom.KBOLT, Userid & "", Branch & "", "N", True, False, Solderelmfsoa.LangType.English, False, "", "", "")
                ElseIf Fund = "104" Then
                    KBoltdata = Solderelmfs.Print_AccountStatement(Fund & "", Refnumber, Fromdtnew, Solderelmfsoa.StatementFrom.KBOLT, Userid & "", Branch & "", "N", True, False, Solderelmfsoa.LangType.English, False, "", "", "")
                ElseIf Fund = "152" Then
                    KBoltdata = Solderelmfs.Print_AccountStatement(Fund & "", Refnumber, Fromdtnew, Solderelmfsoa.StatementFrom.KBOLT, Userid & "", Branch & "", "N", Iscommit, False, Solderelmfsoa.LangType.English, False, "", "", "")
                Else
                    KBoltdata = Solderelmfs.Print_AccountStatement(Fund & "", Refnumber, Fromdtnew, Solderelmfsoa.StatementFrom.KBOLT, Userid & "", Branch & "", "N", True, False, Solderelmfsoa.LangType.English, False, "", "", "")
                End If


                ' Nothing produces a failure row. A zero-length array adds no row at all, so
                ' DtFinal can have fewer rows than there are schemes.
                If Not IsNothing(KBoltdata) Then
                    If KBoltdata.Length > 0 Then
                        Dim RandomBytes(3) As Byte
                        Using RandomGenerator As New System.Security.Cryptography.RNGCryptoServiceProvider()
                            RandomGenerator.GetBytes(RandomBytes)
                        End Using
                        ' Four random bytes form an unsigned 32-bit value, and Mod 10001 keeps it
                        ' in 0 to 10000. For example, 20005 gives 3. This separates files created
                        ' for the same fund and account in the same second.
                        Dim Ranno As Integer = CInt(BitConverter.ToUInt32(RandomBytes, 0) Mod 10001UI)
                        ' The file name is the trimmed fund, the account number, a ddMMyyyyHHmmss
                        ' timestamp, the random number and ".pdf". It is placed in the
                        ' KtrackGo_Statements folder under the application root.
                        kboltfilename = Web.Hosting.HostingEnvironment.ApplicationPhysicalPath.ToString & "KtrackGo_Statements\" & Trim(Fund) & Acno & Format(Now, "ddMMyyyyHHmmss") & Ranno & ".pdf"
                        ' Any file already at that exact path is removed, so the new statement
                        ' replaces it instead of being appended to it.
                        If File.Exists(kboltfilename) Then
                            File.Delete(kboltfilename)
                        End If

                        ' FileMode.Create writes the service's bytes unchanged as the PDF.
                        Dim KBfile As FileStream = New FileStream(kboltfilename, FileMode.Create)
                        KBfile.Write(KBoltdata, 0, KBoltdata.Length)
                        KBfile.Close()

                        statementLink = kboltfilename


                        ' Only the last part after the final backslash is kept. For example,
                        ' "...\KtrackGo_Statements\X.pdf" gives "X.pdf", which is appended to the
                        ' download URL prefix from configuration.
                        Strpath = Split(kboltfilename, "\")
                        statementLink = ConfigurationManager.AppSettings("KrackGoAcStmtDwnldURL") & Strpath(UBound(Strpath))

                        dtrw = DtFinal.NewRow()

                        dtrw("Error_Code") = "0"
                        dtrw("Error_Message") = "Success"
                        dtrw("FilePath") = statementLink
                        DtFinal.Rows.Add(dtrw)

                    End If
                Else

                    dtrw = DtFinal.NewRow()

                    dtrw("Error_Code") = "1"
                    dtrw("Error_Message") = "Failure"
                    dtrw("FilePath") = "File Not Found"
                    DtFinal.Rows.Add(dtrw)
                End If

                attachmentfile = attachmentfile & kboltfilename & ","
            Next

            ' The name "Dtinformation" lets callers find the status table by name, as the
            ' pause-date methods do.
            DsFinal.Tables.Add(DtFinal)

            DsFinal.Tables(0).TableName = "Dtinformation"

            ' ToUpper makes "y" and "Y" both trigger the email. A Nothing mailback throws and ends
            ' in the error DataSet.
            If mailback.ToUpper() = "Y" Then
                Dim emailstatus As Object = Nothing
                Dim emailbody As String = Nothing
                ' This HTML footer is added only to the body used for funds other than "128".
                emailbody = "<font face = 'verdana' size='1'><small><small><BR><BR><BR><p align='justify'><hr size='1'>"
                emailbody = emailbody & "This message is confidential and privileged and is intended only for the "
                emailbody = emailbody & "addressee named herein. Any unauthorized form of access, copying, distribution "
                emailbody = emailbody & "or reuse of this information by anyone except the addressee is strictly "
                emailbody = emailbody & "prohibited and such use may result in legal action. If you are not the intended "
                emailbody = emailbody & "addressee, please destroy all copies of the said information in your possession "
                emailbody = emailbody & "and also delete the same from your computer. The Information furnished here is "
                emailbody = emailbody & "liable to be confirmed and reconciled and may not be final. Information on the "
                emailbody = emailbody & "internet cannot be guaranteed to be secure or error-free. </p></small></small></font>"
                emailbody = emailbody & "<p align='justify'>"
                emailbody = emailbody & "<hr size='1'>"
                emailbody = emailbody & "</p>"

                Using MailMessage As MailMessage = New MailMessage()


                    Dim strarry() As String
                    Dim namedis As String = Nothing
                    Dim filepath() As String

                    Dim arrfiles As String
                    ' The client settings are read from configuration again instead of from the
                    ' variables filled at the start. SSL is always enabled.
                    Using client As New SmtpClient()
                    client.Host = ConfigurationManager.AppSettings("Server").ToString()
                    client.Credentials = New NetworkCredential(ConfigurationManager.AppSettings("smtpUserName").ToString(), ConfigurationManager.AppSettings("smtpPassword").ToString())
                    client.Port = Convert.ToInt32(ConfigurationManager.AppSettings("smtpserverport").ToString())
                    client.EnableSsl = True
                    MailMessage.From = New MailAddress(ConfigurationManager.AppSettings("frmEmailid").ToString())
                    ' MailAddressCollection.Add accepts a comma-separated string, so mailid may
                    ' hold several recipients. The Bcc line relies on the same behaviour to add
                    ' two addresses in one call.
                    MailMessage.[To].Add(mailid)
                    MailMessage.Bcc.Add("statements.archive@mail.example,statements.test@mail.example")
                    ' Fund "128" gets its own subject and body text. Every other fund shares a
                    ' generic subject and body.
                    If Fund = "128" Then
                        MailMessage.Subject = "Here's your Account Statement"

                    Else
                        MailMessage.Subject = "Account Statement"

                    End If

                    Dim bodyContents As StringBuilder = New StringBuilder()
                    If Fund = "128" Then
                        Dim investorName = ""
                        bodyContents.Append("Dear " + investorName + ",<br><br> Please find attached Account Statement as requested by you.<br>Account Number :" + Acno + " <br><br>In case you have any queries, kindly contact your financial advisor or feel free to call us on 1800 000 000 / 1800 0000 0000 anytime between 8 am & 7 pm on a working day. You may also write to us at customerservice@fundhouse.example.<br><br>Regards,<br><br>Contoso Investments")

                    Else
                        bodyContents.Append("Dear Investor,<br><br>Please find attached Account Statement as requested by you.<br>Account Number :" + Acno + "<br>Enclosed is a .PDF file which contains your Account Statement.  This PDF file requires Adobe Acrobat Reader to be viewed and printed. Here is the URL <a href='http://www.adobe.com/products/acrobat/readstep2.html'>http://www.adobe.com/products/acrobat/readstep2.html</a> to download the Adobe Acrobat Reader, in case, this software is not available with you." + emailbody)

                    End If

                    ' This sign-off is appended after either body.
                    bodyContents.Append("Regards,<br/>")
                    bodyContents.Append("Northwind Registry<br/>")

                    MailMessage.IsBodyHtml = True
                    MailMessage.Body = bodyContents.ToString()
                    arrfiles = attachmentfile
                    ' The trailing comma leaves an empty last entry, and failed schemes leave
                    ' empty entries too. These are skipped below, so only files actually written
                    ' are attached.
                    filepath = arrfiles.Split(",")
                    If filepath.Count > 0 Then
                        For Each str1 As String In filepath
                            If str1 <> "" Then
                                ' Each Attachment opens its file. Disposing the MailMessage at the
                                ' end of its Using block releases those handles.
                                MailMessage.Attachments.Add(New Attachment(str1))
                            End If
                        Next

                    End If


                    ' The custom header carries the account and fund, so the sent message can be
                    ' matched to its request.
                    MailMessage.Headers.Add("X-APIHEADER", "Ktrackgo_Accountstatement" & Acno & "_" & Fund & "_123456_" & Acno)
                    client.Send(MailMessage)
                    End Using

                End Using
            End If


            ' Assigning to the function name sets the return value, and the method returns it when
            ' it ends here.
            InsertAcst_Ktrackgo_New_29112020backup = DsFinal

        Catch ex As Exception

            ' The inputs are logged in name=value form under ReqNo so a failed request can be
            ' traced.
            Dim Parameters As String = "Fund=" & Fund & "&Acno=" & Acno & "&Sch=" & Sch & "&pln=" & Pln & "&Opt=" & Opt & "&User=" & Userid &
                "&Fromdt=" & Fromdate & "&Todt=" & Todate & "&Remarks=" & Remarks & "&Detailed=" & Detailed & "&Refno=" & Refno &
                    "&RequestedBy=" & Requestedby & "&IdProof=" & IdProof & "&Idproofsubmitted=" & IdproofSubmitted & "&Source=" & Source &
                    "&Macid=" & Macid & "&Macip=" & Macip & "&Branch=" & Branch & "&Language=" & Language & "&Soatype=" & Soatype



            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, Now.ToString, "KTRACK_InsertAcst_kboltGo_New", Parameters)

            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")

        Finally


        End Try

    End Function

    ''' <summary>
    ''' Builds a two-table result. The first table has one row with the code, the message and the
    ''' encryption flag. The second table holds either the file data or, for code "1", the message.
    ''' Fpath is always empty.
    ''' </summary>
    Function PreparereturnDataSet(ByVal errcode As String, ByVal ermsg As String, ByVal EncryptionFlag As String, ByVal FileData As String) As DataSet

        Dim DtStatements As New DataTable
        Dim DsStatements As New DataSet

        Dim dtinfo As New DataTable

        DtStatements.Columns.Add("Error_code", GetType(String))
        DtStatements.Columns.Add("Error_Message", GetType(String))
        DtStatements.Columns.Add("EncryptionFlag", GetType(String))
        DtStatements.Rows.Add(errcode, ermsg, EncryptionFlag)

        dtinfo.Columns.Add("Fdata", GetType(String))
        dtinfo.Columns.Add("Fpath", GetType(String))

        DsStatements.Tables.Add(DtStatements)
        DsStatements.Tables.Add(dtinfo)
        ' DataTable column lookup falls back to a case-insensitive match, so "error_code" finds
        ' "Error_code". For example, errcode "1" with ermsg "Not found" puts "Not found" in Fdata
        ' instead of FileData.
        If DtStatements.Rows(0)("error_code") <> "1" Then
            dtinfo.Rows.Add(FileData, "")
        Else
            dtinfo.Rows.Add(ermsg, "")
        End If
        Return DsStatements

    End Function

    ''' <summary>
    ''' Checks a bank account through a live one-rupee transfer and fuzzy-matches the returned
    ''' beneficiary name against InvName. It uses a name stored by PennydropValidate when no live
    ''' call is needed. The result is wrapped by GetFuzzyResultDs.
    ''' </summary>
    Function Ktrack_Pennydrop(ByVal ReqNo As String, ByVal IFSC As String, ByVal AccNo As String, ByVal MobNo As String, ByVal Pan As String, ByVal InvName As String, ByVal UserId As String, ByVal Fund As String, ByVal CustomFund As String) As DataSet

        Dim strresult As String = ""
        Dim Operationrefno As String
        Dim AccountNumbers As String
        Dim BeneName As String
        Dim Status As String

        Dim responseData As String = ""
        Dim Strdata As String = ""
        Dim dsnew As New DataSet
        Try
            ' Random().Next() gives a non-negative integer, converted to text. The same value goes
            ' to the validation step and is sent as the customer reference number.
            Dim dt = New Random().Next().ToString()
            Dim dsvalidatestatus As New DataSet
            ' The shown code reads status and beneficiary data from the first table and the
            ' attempt count from the second.
            dsvalidatestatus = PennydropValidate(ReqNo, IFSC, AccNo, dt, MobNo, Pan)
            ' No validation row means no check is made, and the caller gets "N".
            If dsvalidatestatus.Tables(0).Rows.Count > 0 Then
                ' Val turns an empty or non-numeric count into 0. A count of 5 still proceeds, but
                ' 6 returns "N" without calling the service.
                If Val(dsvalidatestatus.Tables(1).Rows(0)("NoofAttempts").ToString) <= 5 Then
                    ' Only statusCode "200" triggers the live transfer. Any other status matches
                    ' InvName against the BeneficaryName already held in the validation result.
                    If (dsvalidatestatus.Tables(0).Rows(0)("statusCode").ToString() = "200") = True Then
                        Dim request = CType(WebRequest.Create(ConfigurationManager.AppSettings("PennyDropURL")), HttpWebRequest)
                        request.ContentType = "application/json"
                        request.Method = "POST"
                        Dim dsImpsBankdetails As New DataSet
                        Dim response As HttpWebResponse
                        ' ServicePointManager is static, so this setting also applies to later
                        ' requests elsewhere in the application.
                        ServicePointManager.Expect100Continue = True
                        Using streamWriter = New StreamWriter(request.GetRequestStream())
                            ' JsonConvert.ToString quotes and escapes each inserted value, so
                            ' quotes or backslashes in the inputs stay inside their JSON strings.
                            ' The transaction amount is fixed at "1".
                            Strdata = "{ ""AdditionalDetails"":{ ""remiMobileNumber"":"""",""IFSCCode"":" & JsonConvert.ToString(IFSC) & ",""PAN"":" & JsonConvert.ToString(Pan) & ",""remarks"":""Live IMPS""},""customerID"":""YOUR_CUSTOMER_ID"",""customerReferenceNumber"":" & JsonConvert.ToString(dt) & ",""creditAccountNumber"":" & JsonConvert.ToString(AccNo) & ",""dealerCode"":"""",""transactionAmount"":""1"",""debitNarration"":""IMPS By DSK12"",""creditNarration"":""IMPS By DSK2"",""investorname2"":" + JsonConvert.ToString(Trim(InvName)) + "}"
                            streamWriter.Write(Strdata)
                            streamWriter.Flush()
                            streamWriter.Close()
                        End Using

                        ' GetResponse throws WebException on an error status or timeout. That
                        ' reaches the Catch and returns the error DataSet.
                        response = CType(request.GetResponse(), HttpWebResponse)

                        Using sr = New StreamReader(response.GetResponseStream())
                            responseData = sr.ReadToEnd()
                        End Using

                        ' The full request and response bodies are logged before parsing, so a
                        ' malformed reply is still recorded.
                        WriteLog(Strdata, responseData, Now.ToString, "Pennydrop", "Pennydrop")

                        Dim JsonResult As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(responseData)
                        ' errorDetails is a nested object. Its text form is parsed again to read
                        ' errorCode, and a missing key at either level throws into the Catch.
                        Dim strerrorDetails As String = JsonResult("errorDetails").ToString()
                        Dim JsonResult1 As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(strerrorDetails)
                        Dim errorCode As String = JsonResult1("errorCode").ToString()
                        ' BeneName is read before errorCode is checked, so a reply without it
                        ' fails on both the success and the failure path.
                        BeneName = JsonResult("BeneName").ToString().Trim()
                        ' "000" marks a successful transfer. The status is saved as "Y", and the
                        ' bank-held name is compared with InvName to give the result.
                        If errorCode = "000" Then

                            Status = "Y"

                            AccountNumbers = AccNo

                            Call Pennydropupdate(ReqNo, IFSC, AccNo, BeneName, Status)
                            strresult = fuzzyload(BeneName, InvName)

                        Else

                            Status = "N"
                            ' A failed transfer is still recorded, with status "N", and the caller
                            ' gets a fixed mismatch message instead of a name comparison.
                            Call Pennydropupdate(ReqNo, IFSC, AccNo, BeneName, Status)
                            strresult = "IFSCCODE and Bank AccountNo is not matched.Please provide the correct details."
                        End If
                        dsnew = GetFuzzyResultDs(ReqNo, strresult)
                    Else
                        strresult = fuzzyload(dsvalidatestatus.Tables(0).Rows(0)("BeneficaryName").ToString(), InvName)
                        dsnew = GetFuzzyResultDs(ReqNo, strresult)

                    End If
                Else
                    ' Once the attempt limit is exceeded, the caller gets the same "N" result as
                    ' when there is no validation row.
                    dsnew = GetFuzzyResultDs(ReqNo, "N")
                End If
            Else
                dsnew = GetFuzzyResultDs(ReqNo, "N")
            End If
            Return dsnew
        Catch ex As Exception
            ' The failure is logged without ReqNo, but ReqNo is joined to the returned error
            ' message.
            WriteLog(ex.Message, ex.Source, Now.ToString, "Ktrack_Pennydrop", "Ktrack_Pennydrop")
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        End Try

    End Function

End Class
