' Handles two SmartService operations that share one pattern. Each builds a request string from
' its raw parameters, logs it, and checks the admin credentials and IMEI through
' Checkvalidadmin_imei. Only then are the parameters decoded with obj1.Decode and the work done.
' Both build the reply by passing a DataSet through ToDictionary and JavaScriptSerializer. The
' first operation asks one of two remote statement services for a PDF, chosen by fund code, saves
' it under the DStatement folder of the application, and returns a download URL. The second passes
' an account statement request to obj.InsertAcst_Ktrackgo_New and logs the outcome against the
' request's KMR_Slno. Both assign the class fields methodname, responsestring, dsreq, encDataset,
' serialize and response instead of locals.
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports System.IO
Imports System.Configuration
Imports System.Web.HttpUtility
Imports Microsoft.VisualBasic
Imports Newtonsoft.Json
Imports System.ServiceModel.Web
Imports System.Web.Script.Serialization
Imports System.Web
Imports System.Text
Imports System.Math
Imports System.Web.Hosting

Partial Public Class SmartService
    Implements ISmartService
#Region "Account Statement for arabic Users"
    ''' <summary>
    ''' Returns a JSON string describing either the statement URL or an error. When
    ''' Preparereqrespstring yields an empty string, no branch returns, so the function gives back
    ''' Nothing.
    ''' </summary>
    Public Function Whatsapp_PrintAccountStatement(Adminusername As String, Adminpassword As String, IMEI As String, OS As String,
                                      APKVer As String, Fund As String, i_userid As String, intRefno As String, Acno As String) As String Implements ISmartService.Whatsapp_PrintAccountStatement
        Try
            Dim reqparam, reqparamnames As String
            Dim soatype As Int32
            Dim st As String
            Dim reqparamarray As String()
            Dim arabicdataset As DataSet
            ' The array order must match the comma-separated names in reqparam, because
            ' Preparereqrespstring and Checkvalidadmin_imei both receive the pair.
            reqparamarray = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, i_userid, intRefno, Acno}
            reqparam = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, i_userid, intRefno, Acno"
            methodname = "Whatsapp_PrintAccountStatement"
            responsestring = Preparereqrespstring(methodname, reqparamarray, reqparam)
            ' The request is logged before any validation, using the Fundparam field as it stands.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                arabicdataset = Checkvalidadmin_imei(reqparamarray, reqparam)
                ' Validation passes only when Error_Code is "500" and Error_Message is "Sucess",
                ' spelled exactly as compared. Any other result sends the validation DataSet back
                ' as the reply.
                If arabicdataset.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And arabicdataset.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' Decoded values are trimmed here because Fund selects the service branch and,
                    ' together with Acno, forms part of the PDF file name.
                    Fund = obj1.Decode(Fund).Trim
                    i_userid = obj1.Decode(i_userid).Trim
                    intRefno = obj1.Decode(intRefno).Trim
                    Acno = obj1.Decode(Acno).Trim
                    ' Every proxy is constructed, but each request calls only the one used by the
                    ' branch its fund code selects.
                    Dim detailedWS As New ValneTia.AcstWebReference.AccountStatementService
                    Dim detailedWS_peerless1 As New ValneTia.WelraVex.Service
                    Dim detailedWS_peerless2 As New ValneTia.WelraVex.Service
                    Dim detailedWS_uti As New ValneTia.UTIWebReference.AccountStatementService
                    Dim detailedWS_sbi As New ValneTia.SOAArabicservice.AccountStatementService
                    Dim detailedWS_nippon As New ValneTia.AccountStatementService.AccountStatementService
                    Dim detailedWS_Reliance As New ValneTia.accountstatement222.AccountStatementService
                    Dim detailedWS_ As New ValneTia.Solderelmfsoa.AccountStatementService
                    Dim pdfstream As Byte()
                    Dim cachegt As Boolean = False
                    Dim rstring As Boolean
                    Dim holder_35 As String
                    Dim dsdataexists As Boolean = True
                    Dim filenameparts As String()
                    Dim filepath, url As String
                    Dim fs As FileStream
                    Dim rndmf As Int32

                    ' Gives today's date as two-digit month, two-digit day and four-digit year in
                    ' the invariant culture. It is passed as the third argument of every statement
                    ' call.
                    st = DateTime.Parse(DateTime.Now).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture)

                    ' rstring starts as True and is passed to the accountstatement222 calls and to
                    ' some Solderelmfsoa calls; the other Solderelmfsoa calls pass the literal
                    ' True.
                    rstring = True


                    ' Fund codes 128, 108 and RMF go to the accountstatement222 service, with 2
                    ' passed in the fourth argument for 108 and 1 for the others. Every other
                    ' code, including unlisted ones, goes to the Solderelmfsoa service with KBOLT
                    ' and English.
                    If Fund = "128" Then
                        ' Concatenating with an empty string turns a Nothing value into an empty
                        ' string, so the service never receives Nothing for these arguments.
                        pdfstream = detailedWS_Reliance.Print_AccountStatement(Fund & "", intRefno, st, 1, i_userid & "", holder_35 & "", "N", rstring, False, 2, dsdataexists, "", "", "")
                    ElseIf Fund = "103" Then
                        pdfstream = detailedWS_.Print_AccountStatement(Fund & "", intRefno, st, Solderelmfsoa.StatementFrom.KBOLT, i_userid & "", holder_35 & "", "N", True, False, Solderelmfsoa.LangType.English, False, "", "", "")
                    ElseIf Fund = "122" Then
                        pdfstream = detailedWS_.Print_AccountStatement(Fund & "", intRefno, st, Solderelmfsoa.StatementFrom.KBOLT, i_userid & "", holder_35 & "", "N", True, False, Solderelmfsoa.LangType.English, False, "", "", "")
                    ElseIf Fund = "166" Or Fund = "117" Or Fund = "118" Or Fund = "125" Or Fund = "129" Or Fund = "102" _
                      Or Fund = "120" Or Fund = "135" Or Fund = "129" Or Fund = "176" Or Fund = "178" Then
                        pdfstream = detailedWS_.Print_AccountStatement(Fund & "", intRefno, st, Solderelmfsoa.StatementFrom.KBOLT, i_userid & "", holder_35 & "", "N", True, False, Solderelmfsoa.LangType.English, False, "", "", "")

                    ElseIf Fund = "108" Then
                        soatype = 2
                        ' Fund 108 is the only branch that passes 2 in the fourth argument,
                        ' through soatype.
                        pdfstream = detailedWS_Reliance.Print_AccountStatement(Fund & "", intRefno, st, soatype, i_userid & "", holder_35 & "", "N", rstring, False, 2, dsdataexists, "", "", "")
                    ElseIf Fund = "127" Or Fund = "107" Or Fund = "101" Or Fund = "116" Or Fund = "123" Or Fund = "130" Then
                        pdfstream = detailedWS_.Print_AccountStatement(Fund & "", intRefno, st, Solderelmfsoa.StatementFrom.KBOLT, i_userid & "", holder_35 & "", "N", rstring, False, Solderelmfsoa.LangType.English, False, "", "", "")

                    ElseIf Fund = "RMF" Then
                        pdfstream = detailedWS_Reliance.Print_AccountStatement(Fund & "", intRefno, st, 1, i_userid & "", holder_35 & "", "N", rstring, False, 2, dsdataexists, "", "", "")
                    ElseIf Fund = "105" Or Fund = "109" Then
                        pdfstream = detailedWS_.Print_AccountStatement(Fund & "", intRefno, st, Solderelmfsoa.StatementFrom.KBOLT, i_userid & "", holder_35 & "", "N", True, False, Solderelmfsoa.LangType.English, False, "", "", "")
                    ElseIf Fund = "104" Then
                        pdfstream = detailedWS_.Print_AccountStatement(Fund & "", intRefno, st, Solderelmfsoa.StatementFrom.KBOLT, i_userid & "", holder_35 & "", "N", True, False, Solderelmfsoa.LangType.English, False, "", "", "")
                    ElseIf Fund = "152" Then
                        pdfstream = detailedWS_.Print_AccountStatement(Fund & "", intRefno, st, Solderelmfsoa.StatementFrom.KBOLT, i_userid & "", holder_35 & "", "N", rstring, False, Solderelmfsoa.LangType.English, False, "", "", "")
                    Else
                        pdfstream = detailedWS_.Print_AccountStatement(Fund & "", intRefno, st, Solderelmfsoa.StatementFrom.KBOLT, i_userid & "", holder_35 & "", "N", True, False, Solderelmfsoa.LangType.English, False, "", "", "")

                    End If
                    ' A reply of Nothing and an empty byte array both end in the same "File Not
                    ' Found" response with code "1".
                    If Not IsNothing(pdfstream) Then
                        If pdfstream.Length > 0 Then
                            ' Four random bytes are read as an unsigned 32-bit value, and Mod
                            ' 10001 brings it into 0 to 10000. For example, a value of 25000 gives
                            ' 25000 - 20002 = 4998.
                            Dim rndbytes(3) As Byte
                            Using rng As New RNGCryptoServiceProvider()
                                rng.GetBytes(rndbytes)
                            End Using
                            rndmf = CInt(BitConverter.ToUInt32(rndbytes, 0) Mod 10001UI)
                            ' Resolves the absolute statement folder. It ends with a separator, so
                            ' the file name can be appended directly.
                            Dim statementdir As String = Path.GetFullPath(System.Web.Hosting.HostingEnvironment.ApplicationPhysicalPath.ToString() + "DStatement\")
                            ' The name joins fund, account, a fourteen-digit ddMMyyyyHHmmss
                            ' timestamp and the random number with no separators. For example,
                            ' fund "128", account "123" and random 42 give "128123", then the
                            ' timestamp, then "42.pdf".
                            filepath = Path.GetFullPath(statementdir & Trim(Fund) & Acno & Format(Now, "ddMMyyyyHHmmss") & rndmf & ".pdf")
                            ' Fund and Acno come from the caller, so path characters in them could
                            ' resolve outside the statement folder. The resolved directory must
                            ' equal statementdir, ignoring case and trailing separators. Otherwise
                            ' the exception reaches the outer Catch and yields the Code0115 error
                            ' reply.
                            If Not String.Equals(Path.GetDirectoryName(filepath).TrimEnd("\"c), statementdir.TrimEnd("\"c, "/"c), StringComparison.OrdinalIgnoreCase) Then
                                Throw New ArgumentException("Invalid account statement file name")
                            End If
                            ' A file already at that name is replaced rather than appended to.
                            If File.Exists(filepath) Then
                                File.Delete(filepath)
                            End If

                            ' FileMode.Create truncates any existing file. The Finally block
                            ' closes the stream even when the write throws, so the handle is
                            ' always released.
                            fs = New FileStream(filepath, FileMode.Create)
                            Try
                                fs.Write(pdfstream, 0, pdfstream.Length)
                            Finally
                                fs.Close()
                            End Try

                            ' Only the last element is used: it is the bare file name, which is
                            ' appended to the configured URL base.
                            filenameparts = Split(filepath, "\")
                            filenameparts = Split(filepath, Path.DirectorySeparatorChar)
                            ' The setting's value is joined directly to the file name, so it must
                            ' already end with whatever separator the URL needs.
                            url = ConfigurationManager.AppSettings("whatsappAcstmtrtnUrl") & filenameparts(UBound(filenameparts))
                            encDataset = PreparereturnDataSet("0", "Success", "N", url)
                        Else
                            encDataset = PreparereturnDataSet("1", "File Not Found", "N", "File Not Found")
                        End If
                    Else
                        encDataset = PreparereturnDataSet("1", "File Not Found", "N", "File Not Found")
                    End If
                    ' Every branch below serializes encDataset the same way; the table count and
                    ' error code do not change the output.
                    If encDataset.Tables.Count > 1 Then

                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        Return response
                    End If
                Else
                    ' A failed admin or IMEI check returns the validation DataSet unchanged as
                    ' JSON.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(arabicdataset))
                    Return response
                End If
            End If
        Catch ex As Exception
            ' Any exception, including the file-name check above, becomes a Code0115 reply
            ' carrying the exception message. The log key uses intRefno, which may already be
            ' decoded or still encoded depending on where the failure happened.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            obj.WriteLog_WithRef("WhatsappPrintStmt" & intRefno, ex.Message, ex.Source, Date.Now, "Whatsapp_PrintAccountStatement", "Whatsapp_PrintAccountStatement")
            Return response
        End Try
    End Function
#End Region
#Region "K Track Go"
    ''' <summary>
    ''' Validates the caller, decodes the statement request fields and passes them to
    ''' obj.InsertAcst_Ktrackgo_New. The request's log serial is passed as the first argument so the
    ''' stored request links back to its log entry. A response log entry is written on every return
    ''' path, flagged "Y" only when Error_Code is "0".
    ''' </summary>
    Public Function InsertAcst_Ktrackgo_New(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, Acno As String, Sch As String, Pln As String, Opt As String, Userid As String, Fromdate As String, Todate As String, Remarks As String, Detailed As String, Refno As String, Requestedby As String, IdProof As String, IdproofSubmitted As String, Source As String, Macid As String, Macip As String, Branch As String, Language As String, SoaType As String, MailBack As String, MailId As String) As String Implements ISmartService.InsertAcst_Ktrackgo_New
        Try
            Dim reqparam As String
            Dim reqparamarray As String()
            Dim ErrDataset As DataSet
            ' As in the other method, the array and the name list must stay in the same order for
            ' logging and validation to line up.
            reqparamarray = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno, Sch, Pln, Opt, Userid, Fromdate, Todate, Remarks, Detailed, Refno, Requestedby, IdProof, IdproofSubmitted, Source, Macid, Macip, Branch, Language, SoaType, MailBack, MailId}
            reqparam = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno, Sch, Pln, Opt, Userid, Fromdate, Todate, Remarks, Detailed, Refno, Requestedby, IdProof, IdproofSubmitted, Source, Macid, Macip, Branch, Language, SoaType, MailBack, MailId"
            methodname = "InsertAcst_Ktrackgo_New"
            responsestring = Preparereqrespstring(methodname, reqparamarray, reqparam)
            ' A missing key makes ToString throw, which sends control to the Catch before the
            ' request is logged.
            Dim Server As String = ConfigurationManager.AppSettings("Server").ToString
            Dim smtpUserName As String = System.Configuration.ConfigurationManager.AppSettings("smtpUserName").ToString
            Dim smtpPassword As String = System.Configuration.ConfigurationManager.AppSettings("smtpPassword").ToString
            Dim smtpserverport As String = System.Configuration.ConfigurationManager.AppSettings("smtpserverport").ToString
            Dim sendusing As String = System.Configuration.ConfigurationManager.AppSettings("sendusing").ToString
            Dim smtpauthenticate As String = System.Configuration.ConfigurationManager.AppSettings("smtpauthenticate").ToString

            ' Fundparam is decoded before logging here. The KMR_Slno in the first row of dsreq is
            ' the key used by every later response log and by the insert call.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")

            If responsestring <> "" Then
                ErrDataset = Checkvalidadmin_imei(reqparamarray, reqparam)
                If ErrDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ErrDataset.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then

                    ' Values are decoded but, unlike in the statement method, not trimmed.
                    Acno = obj1.Decode(Acno)
                    Userid = obj1.Decode(Userid)
                    Fund = obj1.Decode(Fund)
                    Sch = obj1.Decode(Sch)
                    Pln = obj1.Decode(Pln)
                    Opt = obj1.Decode(Opt)
                    Fromdate = obj1.Decode(Fromdate)
                    Todate = obj1.Decode(Todate)
                    Remarks = obj1.Decode(Remarks)
                    Detailed = obj1.Decode(Detailed)
                    Refno = obj1.Decode(Refno)
                    Requestedby = obj1.Decode(Requestedby)
                    IdProof = obj1.Decode(IdProof)
                    IdproofSubmitted = obj1.Decode(IdproofSubmitted)
                    Source = obj1.Decode(Source)
                    ' Macid is filled from the decoded IMEI; the decoded Macid argument is not
                    ' used.
                    Macid = obj1.Decode(IMEI)
                    Macip = obj1.Decode(Macip)
                    Branch = obj1.Decode(Branch)
                    Language = obj1.Decode(Language)
                    SoaType = obj1.Decode(SoaType)
                    MailBack = obj1.Decode(MailBack)
                    MailId = obj1.Decode(MailId)

                    encDataset = obj.InsertAcst_Ktrackgo_New(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, Fund, Acno, Sch, Pln, Opt, Userid, Fromdate, Todate, Remarks, Detailed, Refno, Requestedby, IdProof, IdproofSubmitted, Source, Macid, Macip, Branch, Language, SoaType, MailBack, MailId)
                    If encDataset.Tables.Count > 1 Then

                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Success is logged with flag "Y" and no WriteLog call. The second
                            ' argument is empty and the request string goes in the third,
                            ' alongside the original KMR_Slno.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Non-zero codes are logged with flag "N" and also written with
                            ' WriteLog. WriteLog is keyed by the KMR_Slno returned from this
                            ' response log.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                            Return response
                        End If

                    Else
                        ' A result with one table or fewer is treated as a failure for logging,
                        ' whatever its error code.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ErrDataset))
                    ' A failed validation is still logged as a response, so each logged request
                    ' has a matching "N" entry.
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' The logging is wrapped because dsreq may be missing or empty when the exception came
            ' before or during request logging. Without this wrapper, a logging failure here would
            ' escape the method instead of returning the error reply.
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
#End Region
End Class
