#Region "Namespace"
Imports System.Data
Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports System.IO
Imports System.Web
Imports System.Configuration
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Web.Script.Serialization
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports DotNetIntegrationKit
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.ServiceModel.Channels
Imports System.IO.Compression
Imports System.Web.Script.Serialization.JavaScriptSerializer
#End Region

Partial Public Class SmartService
    Implements ISmartService

#Region "Declaration"

#End Region
    ''' <summary>
    ''' Returns the folio data for a PAN as JSON, but only after the admin user and device pass
    ''' Checkvalidadmin_imei. When the request text is not empty, the request is logged as REQ
    ''' before any check, and a RES row is logged on every path that returns. Any result that is not
    ''' a success is flagged "N" and also written with WriteLog.
    ''' </summary>
    Public Function PANFolio_Ktrackgo(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, Branch As String, Pan As String) As String Implements ISmartService.PANFolio_Ktrackgo

        Try
            ' The array has eight slots, indexes 0 to 7. Keep them in the same order as the names
            ' in myparamName, because both are passed together to Preparereqrespstring and
            ' Checkvalidadmin_imei.
            Dim myparam(7) As String
            myparam(0) = Adminusername
            myparam(1) = Adminpassword
            myparam(2) = IMEI
            myparam(3) = OS
            myparam(4) = APKVer
            myparam(5) = Fund
            myparam(6) = Branch
            myparam(7) = Pan
            Dim myparamName As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Branch, Pan"
            ' methodname, responsestring, dsreq, encDataset, response, respDataset and serialize
            ' are not declared here. They are fields of the partial class, so their values stay on
            ' the instance after the call returns.
            methodname = "PANFolio_Ktrackgo"
            ' Builds the request text. It is logged as the REQ row, and whether it is empty
            ' decides if any work is done at all.
            responsestring = Preparereqrespstring(methodname, myparam, myparamName)

            ' The request is logged before validation. The KMR_Slno in row 0 of the returned
            ' DataSet links the data call, the RES row and WriteLog to this request. Fundparam is
            ' decoded here before logging.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            ' When the request text is empty, no branch returns. The function then returns
            ' Nothing, and no response row is logged.
            If responsestring <> "" Then
                Dim dtValid As DataSet = Checkvalidadmin_imei(myparam, myparamName)
                ' The admin and device count as valid only when Error_Code is "500" and
                ' Error_Message is "Sucess", both compared exactly. Because And is used, both
                ' columns are read even when the first test fails.
                If dtValid.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dtValid.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' Fund, Branch and Pan arrive encoded and are decoded just before the data
                    ' call. The admin fields in myparam are passed on undecoded.
                    encDataset = obj.PANFolio_Ktrackgo(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(Branch), obj1.Decode(Pan))

                    'Response Array
                    If encDataset.Tables.Count > 1 Then
                        ' Only Error_Code "0" in row 0 of the first table counts as success. That
                        ' path logs the response with flag "Y" and skips WriteLog.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            ' Any other Error_Code is still serialized and returned to the caller,
                            ' but it is logged with flag "N" and written with WriteLog.
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' A result with fewer than two tables ends up here and is treated as a
                        ' failure, whatever its Error_Code says.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' The validation DataSet itself is serialized, so the caller receives the
                    ' check's own code and message instead of folio data.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dtValid))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' Any exception thrown above ends here, including a missing table or row in dsreq or
            ' in the result. It is reported as Errorcode.Code0115 with the exception's message.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' Logging is wrapped in its own Try because the exception may have come from the
            ' request log itself, in which case dsreq has no usable row.
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            ' The error JSON is returned whether or not the logging above succeeded.
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Gets an account statement PDF as bytes, saves it under KtrackGo_Statements in the
    ''' application folder, and returns JSON with a download URL. When MailBack is "Y", it also
    ''' mails the file to MailId. Request and response logging follow the same REQ/RES pattern as
    ''' PANFolio_Ktrackgo.
    ''' </summary>
    Public Function InsertAcst_Ktrackgo(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, Acno As String, Sch As String, Pln As String, Opt As String, Userid As String, Fromdate As String, Todate As String, Remarks As String, Detailed As String, Refno As String, Requestedby As String, IdProof As String, IdproofSubmitted As String, Source As String, Macid As String, Macip As String, Branch As String, Language As String, SoaType As String, MailBack As String, MailId As String) As String Implements ISmartService.InsertAcst_Ktrackgo

        Try

            ' The array has 26 slots, indexes 0 to 25. MailId is the 27th parameter and is not in
            ' the array, so it appears neither in the logged request text nor in the admin check.
            Dim myparam(25) As String
            myparam(0) = Adminusername
            myparam(1) = Adminpassword
            myparam(2) = IMEI
            myparam(3) = OS
            myparam(4) = APKVer
            myparam(5) = Fund
            myparam(6) = Acno
            myparam(7) = Sch
            myparam(8) = Pln
            myparam(9) = Opt
            myparam(10) = Userid
            myparam(11) = Fromdate
            myparam(12) = Todate
            myparam(13) = Remarks
            myparam(14) = Detailed
            myparam(15) = Refno
            myparam(16) = Requestedby
            myparam(17) = IdProof
            myparam(18) = IdproofSubmitted
            myparam(19) = Source
            myparam(20) = Macid
            myparam(21) = Macip
            myparam(22) = Branch
            myparam(23) = Language
            myparam(24) = SoaType
            myparam(25) = MailBack

            Dim myparamName As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno, Sch, Pln, Opt, Userid, Fromdate, Todate, Remarks, Detailed, Refno, Requestedby, IdProof, IdproofSubmitted, Source, Macid, Macip, Branch, Language, SoaType, MailBack"
            methodname = "InsertAcst_Ktrackgo"
            responsestring = Preparereqrespstring(methodname, myparam, myparamName)

            Dim Host, fromid, Pwd, port, useid, authenth As String
            ' These mail settings are read on every call, before the request is logged. A missing
            ' key makes ToString throw, and control goes straight to the Catch with Code0115.
            Host = ConfigurationManager.AppSettings("Server").ToString()
            fromid = ConfigurationManager.AppSettings("smtpUserName").ToString()
            Pwd = ConfigurationManager.AppSettings("smtpPassword").ToString()
            port = ConfigurationManager.AppSettings("smtpserverport").ToString()
            useid = ConfigurationManager.AppSettings("sendusing").ToString()
            authenth = ConfigurationManager.AppSettings("smtpauthenticate").ToString()

            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            Dim binData As Byte()
            If responsestring <> "" Then
                Dim dtValid As DataSet = Checkvalidadmin_imei(myparam, myparamName)
                If dtValid.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dtValid.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' After validation passes, the statement fields are decoded in place. From
                    ' here on, the parameters hold the plain values used for the data call, the
                    ' file name and the mail.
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
                    Macid = obj1.Decode(IMEI)
                    Macip = obj1.Decode(Macip)
                    Branch = obj1.Decode(Branch)
                    Language = obj1.Decode(Language)
                    SoaType = obj1.Decode(SoaType)
                    MailBack = obj1.Decode(MailBack)
                    MailId = obj1.Decode(MailId)

                    ' The data layer returns the PDF content as raw bytes. Both Nothing and an
                    ' empty array lead to Error_Code "1" with "File Not Found".
                    binData = obj.InsertAcst_Ktrackgo(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), Fund, Acno, Sch, Pln, Opt, Userid, Fromdate, Todate, Remarks, Detailed, Refno, Requestedby, IdProof, IdproofSubmitted, Source, Macid, Macip, Branch, Language, SoaType, MailBack)
                    If Not IsNothing(binData) Then
                        If binData.Length > 0 Then

                            Dim FDNumber As Integer
                            ' Rnd(1) gives the next value in [0, 1), so the product rounds to a
                            ' number from 0 to 10000. For example, 0.12345 * 10000 = 1234.5, which
                            ' Math.Round takes to the even 1234.
                            FDNumber = Math.Round(Rnd(1) * 10000)
                            ' The name joins the trimmed fund, the account number, a 14-digit
                            ' ddMMyyyyHHmmss timestamp, the random number and a 32-character GUID
                            ' without hyphens. For example, Fund "F1", Acno "A9" and random 1234
                            ' give "F1A9" + 14 digits + "1234" + 32 hex + ".pdf".
                            Dim pdffileName As String = (System.Web.Hosting.HostingEnvironment.ApplicationPhysicalPath.ToString()) & "KtrackGo_Statements\" & Trim(Fund) & Acno & Format(Now, "ddMMyyyyHHmmss") & FDNumber & Guid.NewGuid().ToString("N") & ".pdf"
                            Dim statementFolder As String = System.IO.Path.GetFullPath((System.Web.Hosting.HostingEnvironment.ApplicationPhysicalPath.ToString()) & "KtrackGo_Statements\")
                            Dim resolvedFileName As String = System.IO.Path.GetFullPath(pdffileName)
                            ' The full path is resolved, and its directory plus a trailing
                            ' separator must equal the statement folder, ignoring case. A decoded
                            ' Fund or Acno containing "..\" or a separator would move the file
                            ' elsewhere. Such a name is rejected with ArgumentException, which the
                            ' Catch reports as Code0115.
                            If Not String.Equals(System.IO.Path.GetDirectoryName(resolvedFileName) & System.IO.Path.DirectorySeparatorChar, statementFolder, StringComparison.OrdinalIgnoreCase) Then
                                Throw New ArgumentException("Invalid statement file name.")
                            End If
                            pdffileName = resolvedFileName

                            Dim path As String = pdffileName
                            ' The GUID makes a name clash very unlikely, so this delete only
                            ' matters on a collision. FileMode.Create would overwrite the file in
                            ' any case.
                            If File.Exists(path) Then
                                File.Delete(path)
                            End If

                            ' The bytes are written unchanged, so the saved file is exactly the
                            ' content returned by the data layer.
                            Dim st As New FileStream(path, FileMode.Create)
                            st.Write(binData, 0, binData.Length)
                            st.Close()

                            Dim provisionalfilename() As String = Split(path, "\")

                            Dim linkspl() As String
                            ' The last segment after splitting on the separator is the bare file
                            ' name, which is appended to the fixed statement URL to form the link
                            ' returned to the caller.
                            linkspl = Split(path, System.IO.Path.DirectorySeparatorChar)
                            Dim ReportsUrl = "https://api.statements.example/25/KtrackGo_Statements/" & linkspl(UBound(linkspl))

                            ' The success result carries the URL with code "0" and message
                            ' "Success".
                            encDataset = PreparereturnDataSet("0", "Success", "N", ReportsUrl)

                            ' The tables are renamed before serialization. With a single table,
                            ' only Dtinformation is set.
                            If encDataset.Tables.Count > 1 Then
                                encDataset.Tables(0).TableName = "Dtinformation"
                                encDataset.Tables(1).TableName = "DtData"
                            Else
                                encDataset.Tables(0).TableName = "Dtinformation"
                            End If
                            ' Because of ToUpper, "y" also sends mail. Mail is only sent after the
                            ' file has been saved. If sending fails, the exception reaches the
                            ' Catch and the caller gets Code0115, even though the PDF is already
                            ' on disk.
                            If MailBack.ToUpper() = "Y" Then


                                Dim Attachfile As Object = Nothing


                                Dim DISCLAIMER As String = ""
                                ' This HTML disclaimer is appended only to the body used for funds
                                ' other than "128".
                                DISCLAIMER = "<font face = 'verdana' size='1'><small><small><BR><BR><BR><p align='justify'><hr size='1'>"
                                DISCLAIMER = DISCLAIMER & "This message is confidential and privileged and is intended only for the "
                                DISCLAIMER = DISCLAIMER & "addressee named herein. Any unauthorized form of access, copying, distribution "
                                DISCLAIMER = DISCLAIMER & "or reuse of this information by anyone except the addressee is strictly "
                                DISCLAIMER = DISCLAIMER & "prohibited and such use may result in legal action. If you are not the intended "
                                DISCLAIMER = DISCLAIMER & "addressee, please destroy all copies of the said information in your possession "
                                DISCLAIMER = DISCLAIMER & "and also delete the same from your computer. The Information furnished here is "
                                DISCLAIMER = DISCLAIMER & "liable to be confirmed and reconciled and may not be final. Information on the "
                                DISCLAIMER = DISCLAIMER & "internet cannot be guaranteed to be secure or error-free. </p></small></small></font>"
                                DISCLAIMER = DISCLAIMER & "<p align='justify'>"
                                DISCLAIMER = DISCLAIMER & "<hr size='1'>"
                                DISCLAIMER = DISCLAIMER & "</p>"
                                Dim tmpstartdate As DateTime
                                ' CDO.Message is created late-bound through COM, so it depends on
                                ' CDO being registered on the server. Its configuration fields
                                ' take the AppSettings values read earlier. Update must run after
                                ' all of them so they apply before Send.
                                Dim objmail As Object = CreateObject("CDO.Message")
                                With objmail.Configuration.Fields
                                    .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = Host
                                    .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = port
                                    .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = useid
                                    .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = authenth
                                    .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = fromid
                                    .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = Pwd
                                    ' A custom header joins the fund, the account number and the
                                    ' recipient with underscores, after a fixed prefix.
                                    .Item("urn:schemas:mailheader:X-APIHEADER") = "Ktrackgo_SoaStatement" & Fund & "_" & Acno & "_" & MailId
                                    .Update()
                                End With

                                With objmail
                                    .From = System.Configuration.ConfigurationManager.AppSettings("frmEmailid_NEW")
                                    .To = MailId
                                    .Cc = ""
                                    ' The decoded Fund value "128" selects a different subject and
                                    ' a different body from all other funds.
                                    If Fund = "128" Then
                                        .Subject = "Here's your Account Statement"
                                    Else
                                        .Subject = "Account Statement"
                                    End If
                                    If Fund = "128" Then
                                        Dim SENDNAME As String = ""
                                        .HTMLBody = "Dear " & SENDNAME & ",<br><br> Please find attached Account Statement as requested by you.<br>Account Number :" & Acno & " <br><br>In case you have any queries, kindly contact your financial advisor or feel free to call us on 1800 000 111 / 1800 0000 1111 anytime between 8 am & 7 pm on a working day. You may also write to us at customerservice@fundhouse.example.<br><br>Regards,<br><br>Example Investments"
                                    Else
                                        .HTMLBody = "Dear Investor,<br><br>" & "Please find attached Account Statement as requested by you.<br>" & "Account Number :" & Acno & "<br>" & "Enclosed is a .PDF file which contains your Account Statement.  This PDF file requires Adobe Acrobat Reader to be viewed and printed. Here is the URL <a href='http://www.adobe.com/products/acrobat/readstep2.html'>http://www.adobe.com/products/acrobat/readstep2.html</a> to download the Adobe Acrobat Reader, in case, this software is not available with you." & DISCLAIMER

                                    End If

                                    ' The file is attached by its resolved full path. It stays on
                                    ' disk after the mail is sent.
                                    .AddAttachment(pdffileName)
                                    .Send()
                                End With
                                ' Only the variable is cleared; nothing here explicitly releases
                                ' the COM object.
                                objmail = Nothing

                            End If


                        Else
                            ' Bytes were returned but were empty, so no file is written and no
                            ' mail is sent.
                            encDataset = PreparereturnDataSet("1", "File Not Found", "N", "File Not Found")
                        End If
                    Else
                        ' The data call returned Nothing, which is handled the same way as an
                        ' empty result.
                        encDataset = PreparereturnDataSet("1", "File Not Found", "N", "File Not Found")
                    End If

                    'Response Array
                    If encDataset.Tables.Count > 1 Then
                        ' Only Error_Code "0" counts as success. It is logged with flag "Y", and
                        ' WriteLog is skipped.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            ' This covers "File Not Found" and any other non-zero code whenever
                            ' the result has more than one table.
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' If PreparereturnDataSet builds a single table, even the success result
                        ' with the URL lands here and is logged with flag "N" and WriteLog.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' The validation result is returned as is, so no statement is fetched, saved
                    ' or mailed.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dtValid))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' Failures from the path check, file writing, mail sending or missing settings all end
            ' here as Code0115.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' The inner Try keeps a failed log write from replacing the error response.
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

End Class
