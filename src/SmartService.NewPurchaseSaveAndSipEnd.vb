Imports System.IO
Imports System.Web
Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.Web.Hosting
Imports System.Web.Services
Imports System.Web.Services.WebService
Imports System.Web.Services.Protocols
Imports System.Data
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.HttpServerUtility
Imports System.Web.HttpRequest
Imports System.Configuration

Imports System.Security.Cryptography

Imports System.Math
Imports System.Web.Script.Serialization

Imports Newtonsoft.Json


Partial Public Class SmartService
    Implements ISmartService


#Region "Transactions"


    ''' <summary>
    ''' Saves a new purchase for a caller whose encoded admin login matches the configured username
    ''' and password. Each outcome becomes a JSON reply, and each reply updates the application log
    ''' row that was created at the start of the call.
    ''' </summary>
    Public Function KTRACK_Newpurchasesave_New11(Adminusername As String, Adminpassword As String, i_id As String, i_tab As String, i_pan As String, i_fund As String, i_name As String, i_dob As String, i_gender As String, i_mobile As String, i_moh As String, i_incometype As String, i_income As String, i_occupation As String, i_pep As String, i_anyinfo As String, i_taxstatus As String, i_birthcountry As String, i_citizenship As String, i_nri As String, i_ifsccode As String, i_micrcode As String, i_bankname As String, i_bankacno As String, i_bankbranchname As String, i_accounttype As String, i_assettype As String, i_Schemetype As String, i_Scheme As String, i_plan As String, i_minamount As String, i_brokercode As String, i_sbbroker As String, i_euinno As String, i_amount As String, i_paymode As String, i_entdate As String, i_entby As String, i_otp As String, o_ErrNo As String, o_ErrMsg As String, i_trtype As String, i_option As String, i_euindec As String, i_email As String, i_Adharid As String, i_adharrefno As String) As String Implements ISmartService.KTRACK_Newpurchasesave_New11
        Dim obj As New GetData
        Dim obj1 As New EncodingDecoding
        Dim response As String
        Dim responsestring As String = String.Empty
        Dim ds As New DataSet
        Dim encryptionflag As String = String.Empty
        Dim dsreq As New DataSet
        Dim serialize As JavaScriptSerializer

        Try
            '''''For AppLog'''''''''''''
            dsreq = obj.getInserlogrequest("savedata_Newpurchase_New ," + i_id + "," + i_tab + "," + i_pan + "," + i_fund + "," + i_name + "," + i_dob + "," + i_gender + "," + i_mobile + "," + i_moh + "," + i_incometype + "," + i_income + "," + i_occupation + "," + i_pep + "," + i_anyinfo + "," + i_taxstatus + "," + i_birthcountry + "," + i_citizenship + "," + i_nri + "," + i_ifsccode + "," + i_micrcode + "," + i_bankname + "," + i_bankacno + "," + i_entby + "," + i_bankbranchname + "," + i_accounttype + "," + i_assettype + "," + i_Scheme + "," + i_plan + "," + i_minamount + "," + i_brokercode + "," + i_sbbroker + "," + i_euinno + "," + i_amount + "," + i_paymode + "," + i_entdate + "," + i_entdate + "," + o_ErrNo + "," + o_ErrMsg + "," + i_email + "," + i_adharrefno)

            Dim Adminusername1 As String = obj1.Decode(Adminusername)
            Dim Adminpassword1 As String = obj1.Decode(Adminpassword)


            ' Userdata and pass are not declared in this method. They are set here from the
            ' username and password app settings. If either key is missing, ToString fails and the
            ' call ends in the Catch block.
            Userdata = ConfigurationManager.AppSettings("username").ToString
            pass = ConfigurationManager.AppSettings("password").ToString
            ' The stored password is decoded with the fixed key before it is compared with the
            ' decoded caller password.
            Dim password As String = TamperProofStringDecode(pass, "KBCONSTR")


            ' The empty check looks at the encoded arguments, not the decoded ones. So an argument
            ' that decodes to an empty string still passes this test.
            If Adminusername <> "" And Adminpassword <> "" Then
                ' The username match ignores case because both sides are upper-cased. The password
                ' must match exactly.
                If Adminusername1.ToUpper = Userdata.ToUpper And Adminpassword1 = password Then
                    ' Every argument is decoded again for the save call, including the admin pair.
                    ' The one exception is i_adharrefno, which is passed through as received.
                    ds = obj.savedata_Newpurchase_New11(obj1.Decode(Adminusername), obj1.Decode(Adminpassword), obj1.Decode(i_id), obj1.Decode(i_tab), obj1.Decode(i_pan), obj1.Decode(i_fund), obj1.Decode(i_name), obj1.Decode(i_dob), obj1.Decode(i_gender), obj1.Decode(i_mobile), obj1.Decode(i_moh), obj1.Decode(i_incometype), obj1.Decode(i_income), obj1.Decode(i_occupation), obj1.Decode(i_pep), obj1.Decode(i_anyinfo), obj1.Decode(i_taxstatus), obj1.Decode(i_birthcountry), obj1.Decode(i_citizenship), obj1.Decode(i_nri), obj1.Decode(i_ifsccode), obj1.Decode(i_micrcode), obj1.Decode(i_bankname), obj1.Decode(i_bankacno), obj1.Decode(i_bankbranchname), obj1.Decode(i_accounttype), obj1.Decode(i_assettype), obj1.Decode(i_Schemetype), obj1.Decode(i_Scheme), obj1.Decode(i_plan), obj1.Decode(i_minamount), obj1.Decode(i_brokercode), obj1.Decode(i_sbbroker), obj1.Decode(i_euinno), obj1.Decode(i_amount), obj1.Decode(i_paymode), obj1.Decode(i_entdate), obj1.Decode(i_entby), obj1.Decode(i_otp), obj1.Decode(o_ErrNo), obj1.Decode(o_ErrMsg), obj1.Decode(i_trtype), obj1.Decode(i_option), obj1.Decode(i_euindec), obj1.Decode(i_email), obj1.Decode(i_Adharid), i_adharrefno)
                    ' EncryptionFlag is read from the first row of table 0 only when at least two
                    ' tables came back. A reply with one table goes to the Else branch and is
                    ' returned as plain JSON.
                    If ds.Tables.Count > 1 Then
                        encryptionflag = ds.Tables(0).Rows(0)("EncryptionFlag").ToString()
                        ' With flag "Y", the plain JSON is returned. It is also written through
                        ' getresponseLogData before the request row is updated.
                        If encryptionflag = "Y" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(ds))
                            obj.getresponseLogData("savedata_Newpurchase_New,", response)
                            obj.getUpdatelogrequest(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, response)
                            Return response

                        ElseIf encryptionflag = "N" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(ds))
                            ' With flag "N", the JSON text is passed through Encode before it is
                            ' returned. The log row still receives the plain JSON.
                            responsestring = obj1.Encode(response)
                            obj.getUpdatelogrequest(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, response)
                            Return responsestring
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(ds))
                        obj.getUpdatelogrequest(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, response)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' Non-empty credentials that do not match the configured pair produce error
                    ' 101.
                    response = serialize.Serialize(ToDictionary(obj.GetErrorcode(101, "Invalid Admin Login UserName/Password")))
                    obj.getUpdatelogrequest(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, response)
                    Return response
                End If
            Else
                serialize = New JavaScriptSerializer()
                ' Error 102 is returned when either encoded credential is an empty string.
                response = serialize.Serialize(ToDictionary(obj.GetErrorcode(102, "The Admin  Login UserName/Password is Empty")))
                obj.getUpdatelogrequest(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, response)
                Return response
            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' The log update sits in its own Try. This matters when the failure happened before
            ' dsreq held a row: the code 115 reply is still returned.
            Try
                obj.getUpdatelogrequest(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, response)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function

    ''' <summary>
    ''' Works out a SIP end date from the decoded fund, frequency, start date, installment count,
    ''' trtype and scheme, after the admin and device check. Most working variables, such as
    ''' responsestring, dsreq, encDataset and response, are members of the class and are not
    ''' declared here.
    ''' </summary>
    Public Function CalcSIPEnddt(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, Frequency As String, StartDate As String, Installments As String, trtype As String, sch As String) As String Implements ISmartService.CalcSIPEnddt
        Try

            Dim fundparamlist As String
            ' The value array and the name list must keep the same order. Both go to
            ' Preparereqrespstring and Checkvalidadmin_imei.
            Dim param As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Frequency, StartDate, Installments, trtype, sch}
            fundparamlist = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Frequency, StartDate, Installments,trtype, sch"

            methodname = "KtrackCalcSIPEnddt"
            responsestring = Preparereqrespstring(methodname, param, fundparamlist)
            ' The request is logged before any check. The KMR_Slno it returns links each later
            ' "RES" entry to this request.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            Dim password As String = TamperProofStringDecode(pass, "YOUR_DECODE_KEY")
            If responsestring <> "" Then

                Dim dvalid As DataSet = Checkvalidadmin_imei(param, fundparamlist)
                ' The check passes only when the pair is Error_Code "500" with Error_Message
                ' "Sucess", spelled exactly as written here.
                If dvalid.Tables(0).Rows(0)("Error_Code").ToString = "500" And dvalid.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then

                    ' Only the six business values are decoded and passed on. The admin, device,
                    ' OS and APK values are used only by the check above.
                    encDataset = obj.GetCalucateSIPEnddt(obj1.Decode(Fund), obj1.Decode(Frequency), obj1.Decode(StartDate), obj1.Decode(Installments), obj1.Decode(trtype), obj1.Decode(sch))
                    If encDataset.Tables.Count > 1 Then
                        ' Error_Code "0" is logged with "Y" and skips WriteLog. Every other path
                        ' logs "N" and also calls WriteLog with the KMR_Slno of the response log
                        ' row.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' When fewer than two tables come back, the call is treated as a failure,
                        ' but whatever the data call returned is still serialized and sent.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' On a rejected check, the validation dataset itself is returned, so the
                    ' caller sees its code and message.
                    response = serialize.Serialize(ToDictionary(dvalid))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception becomes error 115 carrying the exception message. Logging is attempted
            ' in an inner Try so that the reply is returned even when logging fails.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function
#End Region


#Region "BSEStar"

    ''' <summary>
    ''' Produces an account statement PDF for the decoded fund, scheme, plan and account. The PDF is
    ''' saved under the DStatement folder of the application, and a download link is returned. The
    ''' caller gets a message instead when the data layer reports the account through GetIsDemat, or
    ''' when no file can be produced.
    ''' </summary>
    Public Function GetAccountStatement_ByACno(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, ACno As String, Scheme As String, Plan As String, [Option] As String, Userid As String, FrmDt As String, ToDt As String, Remarks As String, Detail As String, Refno As String, RequestedBy As String, IdProof As String, IDproofSubmitted As String, Source As String, MacId As String, MacIp As String, Branch As String, Language As String, SOAtype As String) As String Implements ISmartService.GetAccountStatement_ByACno
        Try
            Dim fundparamlist As String
            ' As in the other methods, the value array and the name list are kept in matching
            ' order.
            Dim param As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, ACno, Scheme, Plan, [Option], Userid, FrmDt, ToDt, Remarks, Detail, Refno, RequestedBy, IdProof, IDproofSubmitted, Source, MacId, MacIp, Branch, Language, SOAtype}
            fundparamlist = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, ACno, Scheme, Plan, [Option], Userid, FrmDt, ToDt, Remarks, Detail, Refno, RequestedBy, IdProof, idproofSubmitted, Source, MacId, MacIp, Branch, Language, SOAtype"

            methodname = "GetAccountStatement_ByACno"

            responsestring = Preparereqrespstring(methodname, param, fundparamlist)
            ' The request log row is created first. Its KMR_Slno is used by each response log call
            ' in this method.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            Dim password As String = TamperProofStringDecode(pass, "YOUR_DECODE_KEY")
            If responsestring <> "" Then

                Dim dvalid As DataSet = Checkvalidadmin_imei(param, fundparamlist)
                ' Passes only on Error_Code "500" together with Error_Message "Sucess".
                If dvalid.Tables(0).Rows(0)("Error_Code").ToString = "500" And dvalid.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    Dim OK As Byte()
                    Dim s As String = ""
                    ' A non-empty string from GetIsDemat stops the statement request. That string
                    ' becomes both the message and the value of a code "1" reply.
                    s = obj.GetIsDemat(obj1.Decode(Fund), obj1.Decode(Scheme), obj1.Decode(Plan), obj1.Decode(ACno))
                    If s <> "" Then
                        Dim ss As String = s
                        encDataset = PreparereturnDataSet("1", ss, "N", ss)
                    Else
                        ' The statement arrives as a byte array. Nothing or a zero-length array is
                        ' reported as "File Not Found".
                        OK = obj.getAccountstatement_Byacno(Trim(obj1.Decode(Fund)), obj1.Decode(ACno), obj1.Decode(Scheme), obj1.Decode(Plan), obj1.Decode([Option]), obj1.Decode(Userid), obj1.Decode(FrmDt), obj1.Decode(ToDt), obj1.Decode(Remarks), obj1.Decode(Detail), obj1.Decode(Refno), obj1.Decode(RequestedBy), obj1.Decode(IdProof), obj1.Decode(IDproofSubmitted), obj1.Decode(Source), obj1.Decode(MacId), obj1.Decode(MacIp), obj1.Decode(Branch), obj1.Decode(Language), obj1.Decode(SOAtype))
                        If Not IsNothing(OK) Then
                            If OK.Length > 0 Then
                                ' Rnd(1) gives a Single from zero up to, but not including, one.
                                ' Scaled by 10000 and stored as an Integer, it adds a number of up
                                ' to five digits to the file name.
                                Dim rndval As Integer = Rnd(1) * 10000
                                ' The file name is built from these parts, in order: the trimmed
                                ' decoded fund, the decoded account, a ddMMyyyyHHmmss timestamp,
                                ' the random number and a 32-character GUID, then ".pdf". For fund
                                ' "F1" and account "123", the name begins "F1123", followed by the
                                ' 14 timestamp digits.
                                Dim FilName As String = String.Concat(HostingEnvironment.ApplicationPhysicalPath.ToString() + "DStatement\", Trim(obj1.Decode(Fund))) & obj1.Decode(ACno) & Format(Now(), "ddMMyyyyHHmmss") & rndval & Guid.NewGuid().ToString("N") & ".pdf"
                                Dim StatementDir As String = System.IO.Path.GetFullPath(HostingEnvironment.ApplicationPhysicalPath.ToString() + "DStatement\")
                                ' GetFullPath resolves separators and ".." segments in the decoded
                                ' fund and account. The file's resolved folder, plus a trailing
                                ' separator, must equal the statement folder, compared without
                                ' regard to case. For example, a fund that decodes to "sub\" would
                                ' place the file in DStatement\sub, so the check fails and the
                                ' reply says "File Not Found".
                                If Not String.Equals(System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(FilName)) + System.IO.Path.DirectorySeparatorChar, StatementDir, StringComparison.OrdinalIgnoreCase) Then
                                    encDataset = PreparereturnDataSet("1", "File Not Found", "N", "File Not Found")
                                Else
                                    ' Any file already at that name is removed before the new
                                    ' bytes are written.
                                    If (System.IO.File.Exists(FilName)) Then
                                        System.IO.File.Delete(FilName)
                                    End If

                                    Using fs As New FileStream(FilName, FileMode.Create)
                                        fs.Write(OK, 0, OK.Length)
                                        fs.Close()
                                    End Using
                                    ' The last segment after a backslash is the bare file name.
                                    ' Only that segment goes into the link.
                                    Dim arr As String() = Split(FilName, "\")
                                    arr = Split(FilName, "\")
                                    Dim FileLink As String = "https://statements.example/25/DStatement/" + arr(UBound(arr))
                                    ' On success, the reply carries code "0", and its value is the
                                    ' public link, not the local path.
                                    encDataset = PreparereturnDataSet("0", "Success", "N", FileLink)
                                End If
                            Else
                                encDataset = PreparereturnDataSet("1", "File Not Found", "N", "File Not Found")
                            End If
                        Else
                            encDataset = PreparereturnDataSet("1", "File Not Found", "N", "File Not Found")

                        End If
                    End If

                    ' All three outcomes above, whether demat message, missing file or saved file,
                    ' reach this same reply and logging logic. Here code "0" is logged "Y", and
                    ' anything else is logged "N" and also written with WriteLog.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' When the prepared dataset has fewer than two tables, it is still
                        ' returned, but it is logged as a failure.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' A failed admin or device check returns the validation dataset unchanged.
                    response = serialize.Serialize(ToDictionary(dvalid))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Exceptions, including those from file writing, are reported as code 115 with the
            ' exception message. The inner Try lets the reply go out even when logging fails as
            ' well.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function

#End Region

End Class
