' Implements web service operations that answer mobile clients with JSON strings: fetching eNACH
' frequency data, and checking whether a PAN is registered with the CVL KRA for investors and for
' distributors. Each operation follows the same path. Its inputs are packed into a request string
' by Preparereqrespstring, and that string is logged to obtain a KMR_Slno serial. The admin
' credentials and device are checked by Checkvalidadmin_imei before any real work is done. The
' resulting DataSet is flattened by ToDictionary, serialized with JavaScriptSerializer, logged
' against the same serial with a Y or N flag, and returned. The methods share values not declared
' in them (methodname, responsestring, dsreq, encDataset, response), so each call overwrites them,
' and the request log must run first because every later log line reads KMR_Slno from dsreq.
Imports System.ServiceModel.Activation
Imports System.Runtime.CompilerServices
Imports System
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.Data.Linq.Mapping
Imports System.Text
Imports System.IO
Imports System.Data
Imports System.Web.Script.Services
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography
Imports System.Net
Imports System.Net.Mail
Imports System.Web.Mail
Imports Newtonsoft.Json
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports ValneTia.MFTransact
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Web.HttpServerUtility
Imports System.Web.HttpContext
Imports System.Security.Cryptography.Pkcs
Imports System.Security.Cryptography.Cms
Imports Org.BouncyCastle.Cms
Imports System.Net.Mime.MediaTypeNames
Imports System.Text.RegularExpressions.Regex
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates.X509CertificateCollection
Imports System.Security.Permissions
Imports Microsoft.Reporting.WebForms
Imports ValneTia.API.CheckKRA
Imports iTextSharp.text.pdf
Imports iTextSharp.text

Partial Public Class SmartService
    Implements ISmartService

#Region "Enach Frequency"
    'SMART_Get_EnachFrequency---start
    Public Function GetEnachFrequency(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String) As String Implements ISmartService.GetEnachFrequency
        ' The result is always a JSON string built from one of three DataSets: the frequency data,
        ' the failed admin check, or a Code0115 error object.
        Try
            ' The array and Authenticationstring list the same five inputs in the same order and
            ' are always handed over together, so adding an input means changing both.
            Dim Adddatastring As String() = {adminusername, adminpassword, imei, os, apkver}

            Dim Authenticationstring As String = "adminusername, adminpassword, imei, os, apkver"
            methodname = "GetEnachFrequency"  '--- method name
            ' responsestring is reused by every response-log call and WriteLog below. When it
            ' comes back empty, none of the branches runs and the function ends by returning
            ' Nothing rather than JSON.
            responsestring = Preparereqrespstring(methodname, Adddatastring, Authenticationstring)

            ' "REQ" marks a request row. The first row of the returned DataSet carries KMR_Slno,
            ' the serial that ties each later "RES" row and file log entry to this request.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            If responsestring <> "" Then
                Dim dtadminchk_imei As DataSet = Checkvalidadmin_imei(Adddatastring, Authenticationstring)
                ' Validation passes only for the exact pair Error_Code "500" and Error_Message
                ' "Sucess", spelled this way. Any other row, such as a wrong admin or an unknown
                ' device, becomes the response itself. VB's And evaluates both sides, so both
                ' columns must exist.
                If dtadminchk_imei.Tables(0).Rows(0)("Error_Code").ToString = "500" And dtadminchk_imei.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then     ' validation of admin and imei number

                    ' The data call receives the logged request serial, not a client input, so it
                    ' depends on the request row inserted above.
                    encDataset = obj.GetEnachFrequency(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString)

                    ' More than one table is read as a data result with a status row in table 0. A
                    ' single-table DataSet is serialized and returned as a failure with the "N"
                    ' flag.
                    If encDataset.Tables.Count > 1 Then
                        ' Error_Code "0" is the only success code: that response row is flagged
                        ' "Y" and no file log is written. Any other code is flagged "N" and also
                        ' goes to WriteLog with the serial, the time and the request string.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then       'FC Sucess 0 will come
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then       'FC Sucess 0 will come
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now().ToString, methodname, responsestring)
                            Return response
                        End If

                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now().ToString, methodname, responsestring)
                        Return response
                    End If

                Else
                    ' The admin check's own DataSet is returned, so the client receives its
                    ' Error_Code and Error_Message unchanged.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dtadminchk_imei))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now().ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' Every exception raised in the Try ends here. This includes an empty table or missing
            ' row in any DataSet indexed above. The client gets Code0115 with the exception text.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' Logging is wrapped on its own so that a failure here cannot replace the error
            ' response built above. One such failure is the request row never having been created.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")      ' inserting response with encrypted string with error
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now().ToString, methodname, responsestring)                 ' exception
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function
    'SMART_Get_EnachFrequency---end
#End Region

    'Check Pan exists / not in KRA second CONNECTION(CVL) for Distributor
    Public Function DIST_ChkpanexistsinKRA(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal i_pan As String, ByVal fund As String, ByVal userid As String) As String Implements ISmartService.DIST_ChkpanexistsinKRA

        Try
            ' ServicePointManager is static, so requiring TLS 1.2 here affects every outbound
            ' connection the application opens afterwards, not just the KRA call.
            System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12

            ' Six inputs are validated here. fund and userid are not part of the validated string,
            ' and fund is only decoded later for the status lookup.
            Dim Checkdistpanarr = {Adminusername, Adminpassword, IMEI, OS, APKVer, i_pan}
            Dim Authenticationstring As String = "Adminusername, Adminpassword, IMEI, OS, APKVer,i_pan"
            ' Logs carry the name with a _CVL suffix, so log searches must use this string rather
            ' than the function name.
            methodname = "DIST_ChkpanexistsinKRA_CVL"   ' method name
            responsestring = Preparereqrespstring(methodname, Checkdistpanarr, Authenticationstring)

            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")         'inserting request with encrypted string
            Dim decodedPass As String = TamperProofStringDecode(pass, "YOUR_DECODE_KEY")

            If responsestring <> "" Then
                Dim dtadminchk As DataSet = Checkvalidadmin_imei(Checkdistpanarr, Authenticationstring)
                If dtadminchk.Tables(0).Rows(0)("Error_Code").ToString = "500" And dtadminchk.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then    ' validation of admin and imei number

                    Dim auth As New CheckKRA.UserCredential
                    Dim dsdata As New DataSet
                    Dim o_message As String = ""
                    Dim o_messagecode As String = ""
                    Dim o_status As String = ""
                    Dim o_expirydate As String = ""

                    Dim srvcType As String = ""
                    Dim pc As String = ""

                    Dim trimPAN = ""
                    Dim request As System.Net.HttpWebRequest
                    Dim webResponse As System.Net.WebResponse
                    Dim address As String

                    ' Fund and PAN arrive encoded and are decoded through obj1.Decode before use.
                    ' The decoded PAN goes into the URL, and both values go to the status
                    ' procedures.
                    Dim decodedFund As String = obj1.Decode(fund)
                    auth.Username = "YOUR_KRA_USERNAME"
                    auth.Password = "YOUR_KRA_PASSWORD"


                    srvcType = "MAF_WEB"
                    pc = "YOUR_KRA_PASSCODE"
                    trimPAN = obj1.Decode(i_pan)
                    ' The URL is the NewPanKRA setting followed by service type, passcode and PAN.
                    ' The only slashes are the ones added here, so the configured base must end
                    ' with one. For a base B/ and PAN P, the call goes to B/MAF_WEB/<passcode>/P.
                    address = System.Configuration.ConfigurationManager.AppSettings("NewPanKRA") + srvcType + "/" + pc + "/" + trimPAN

                    request = DirectCast(WebRequest.Create(address), System.Net.HttpWebRequest)
                    ' KeepAlive False closes the connection after this single response instead of
                    ' keeping it for reuse. The request is the default GET with no body, so write
                    ' buffering has nothing to hold.
                    request.KeepAlive = False
                    request.AllowWriteStreamBuffering = False

                    '=========================================request and response log
                    WriteLog_CVLKRAReqRes(srvcType, pc, trimPAN, address, "")
                    '=========================================

                    webResponse = request.GetResponse()
                    ' If GetResponse above throws a WebException for an error status, timeout or
                    ' network failure, control goes to the Catch. The earlier log entry with an
                    ' empty reply then stays as the only record of the attempt.
                    Using webResponse
                        Using reader = New System.IO.StreamReader(webResponse.GetResponseStream())
                            ' The whole body is read as text and logged with the URL.
                            ' WriteLog_CVLKRAReqRes masks the passcode wherever it appears in that
                            ' URL.
                            Dim strsplit As String = reader.ReadToEnd()
                            '=========================================request and response log
                            WriteLog_CVLKRAReqRes(srvcType, pc, trimPAN, address, strsplit)
                            '=========================================
                            If strsplit <> "" Then
                                ' The reply is cut two ways, on "~" and on "-". For a body
                                ' a-S~Status-x~m-M, sp is {a-S, Status-x, m-M} and sp1 is {a,
                                ' S~Status, x~m, M}. savestatus becomes S once "~Status" is
                                ' stripped from sp1(1), and savemsg becomes M, the piece after the
                                ' first "-" in sp(2).
                                Dim sp() As String = strsplit.Split("~")
                                Dim sp1() As String = strsplit.Split("-")
                                Dim savestatus = ""
                                ' Some bodies make the indexing below throw, and the Catch then
                                ' returns Code0115. This happens when the body has no "-", has
                                ' fewer than two "~", or has no "-" in its third "~" piece.
                                If sp1.Length > 0 Then
                                    savestatus = sp1(1)
                                    savestatus = savestatus.Replace("~Status", "")
                                End If
                                Dim StrReqBAN = ""
                                Dim savemsg = ""
                                If sp.Length > 0 Then
                                    ' KRAstatusSave stores the raw status and message before
                                    ' GetkraStatus_CVL runs, so the saved record remains even when
                                    ' the lookup afterwards fails.
                                    StrReqBAN = sp(2)
                                    Dim sp2() As String = StrReqBAN.Split("-")
                                    savemsg = sp2(1)
                                    '=========================================save KRA status
                                    obj.KRAstatusSave(savestatus, savemsg, obj1.Decode(i_pan))
                                    '=========================================
                                    encDataset = obj.GetkraStatus_CVL(savemsg, decodedFund, obj1.Decode(i_pan))
                                End If


                            End If
                        End Using
                    End Using

                    ' encDataset is assigned above only for a non-empty reply that parses.
                    ' Otherwise this check reads whatever the shared field already held.
                    If encDataset.Tables.Count > 1 Then

                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then       'FC Sucess 0 will come
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then       'FC Sucess 0 will come
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now().ToString, methodname, responsestring)
                            Return response
                        End If

                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now().ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dtadminchk))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now().ToString, methodname, responsestring)
                    Return response
                End If

            End If

        Catch ex As Exception
            ' Failures of the KRA call also end here, such as an HTTP error status or a reply too
            ' short to split. The client sees Code0115 with the exception message, not the KRA
            ' text.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")      ' inserting response with encrypted string with error
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now().ToString, methodname, responsestring)                 ' exception
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function

    'Check Pan exists / not in KRA second CONNECTION(CVL)
    Public Function ChkpanexistsinKRA(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Userid As String,
                                ByVal i_pan As String, ByVal Customfund As String, ByVal Modulename As String) As String Implements ISmartService.ChkpanexistsinKRA

        Try
            System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12

            ' Nine inputs are validated. Modulename is not among them but is still passed,
            ' decoded, to Primarypancheck.
            Dim Checkpanarr = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Userid, i_pan, Customfund}
            Dim Authenticationstring As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Userid, i_pan, Customfund"
            methodname = "ChkpanexistsinKRA_CVL"   ' method name
            responsestring = Preparereqrespstring(methodname, Checkpanarr, Authenticationstring)

            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")         'inserting request with encrypted string
            Dim decodedPass As String = TamperProofStringDecode(pass, "YOUR_DECODE_KEY")

            If responsestring <> "" Then
                Dim dtadminchk As DataSet = Checkvalidadmin_imei(Checkpanarr, Authenticationstring)
                If dtadminchk.Tables(0).Rows(0)("Error_Code").ToString = "500" And dtadminchk.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then    ' validation of admin and imei number
                    ' Re-applies the same process-wide TLS 1.2 setting already set at the start of
                    ' the Try.
                    System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
                    Dim auth As New CheckKRA.UserCredential
                    Dim dsdata As New DataSet
                    Dim o_message As String = ""
                    Dim o_messagecode As String = ""
                    Dim o_status As String = ""
                    Dim o_expirydate As String = ""

                    Dim srvcType As String = ""
                    Dim pc As String = ""

                    Dim trimPAN = ""
                    Dim request As System.Net.HttpWebRequest
                    Dim webResponse As System.Net.WebResponse
                    Dim address As String

                    auth.Username = "YOUR_KRA_USERNAME"
                    auth.Password = "YOUR_KRA_PASSWORD"

                    srvcType = "MAF_WEB"
                    pc = "YOUR_KRA_PASSCODE"
                    trimPAN = obj1.Decode(i_pan)
                    ' The local check runs first, using the decoded fund, PAN, user, custom fund
                    ' and module. Its DataSet stays in encDataset and is what gets returned unless
                    ' the KRA branch below replaces it.
                    encDataset = obj.Primarypancheck(obj1.Decode(Fund), obj1.Decode(i_pan), obj1.Decode(Userid), obj1.Decode(Customfund), obj1.Decode(Modulename))
                    If encDataset.Tables.Count > 1 Then
                        ' The KRA call happens only when the local check returns more than one
                        ' table and its first row has Error_Code "0" with Error_Message "Success".
                        ' That message uses the "Success" spelling, unlike the admin check's
                        ' "Sucess".
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" And encDataset.Tables(0).Rows(0)("Error_Message").ToString = "Success" Then
                            ' Builds the same URL shape as the distributor method: the configured
                            ' base must end with a slash, and the passcode and decoded PAN follow.
                            address = System.Configuration.ConfigurationManager.AppSettings("NewPanKRA") + srvcType + "/" + pc + "/" + trimPAN

                            request = DirectCast(WebRequest.Create(address), System.Net.HttpWebRequest)
                            request.KeepAlive = False
                            request.AllowWriteStreamBuffering = False

                            '=========================================request and response log
                            WriteLog_CVLKRAReqRes(srvcType, pc, trimPAN, address, "")
                            '=========================================

                            webResponse = request.GetResponse()
                            Using webResponse
                                Using reader = New System.IO.StreamReader(webResponse.GetResponseStream())
                                    Dim strsplit As String = reader.ReadToEnd()
                                    '=========================================request and response log
                                    WriteLog_CVLKRAReqRes(srvcType, pc, trimPAN, address, strsplit)
                                    '=========================================
                                    If strsplit <> "" Then
                                        ' Parsing and saving mirror DIST_ChkpanexistsinKRA.
                                        ' savestatus comes from the second "-" piece with
                                        ' "~Status" removed, and savemsg from the part after "-"
                                        ' in the third "~" piece.
                                        Dim sp() As String = strsplit.Split("~")
                                        Dim sp1() As String = strsplit.Split("-")
                                        Dim savestatus = ""
                                        If sp1.Length > 0 Then
                                            savestatus = sp1(1)
                                            savestatus = savestatus.Replace("~Status", "")
                                        End If
                                        Dim StrReqBAN = ""
                                        Dim savemsg = ""
                                        If sp.Length > 0 Then
                                            StrReqBAN = sp(2)
                                            Dim sp2() As String = StrReqBAN.Split("-")
                                            savemsg = sp2(1)
                                            '=========================================save KRA status
                                            obj.KRAstatusSave(savestatus, savemsg, obj1.Decode(i_pan))
                                            '=========================================
                                            encDataset = obj.GetkraStatus_CVL(savemsg, obj1.Decode(Fund), obj1.Decode(i_pan))
                                        End If


                                    End If
                                End Using
                            End Using
                        End If


                    End If

                    ' If the local check failed, its DataSet is serialized and returned here. If
                    ' it succeeded but the KRA reply was empty, its own success row is returned
                    ' with the "Y" flag, because encDataset was never replaced.
                    If encDataset.Tables.Count > 1 Then

                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then       'FC Sucess 0 will come
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then       'FC Sucess 0 will come
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now().ToString, methodname, responsestring)
                            Return response
                        End If

                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now().ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dtadminchk))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now().ToString, methodname, responsestring)
                    Return response
                End If

            End If

        Catch ex As Exception
            ' Any exception, from validation, the local check, the KRA call or parsing, is
            ' reported as Code0115 with its message.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")      ' inserting response with encrypted string with error
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now().ToString, methodname, responsestring)                 ' exception
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Appends one block per call to a daily file under the Logfile folder. The callers pass the
    ''' service type as UserId, the passcode as Password, the URL as Req and the reply body as Resp,
    ''' so each block records one KRA call, not a user login.
    ''' </summary>
    Public Sub WriteLog_CVLKRAReqRes(ByVal UserId As String, ByVal Password As String, ByVal Pan As String, ByVal Req As String, ByVal Resp As String)

        ' The folder is created on first use. A missing Logfile setting makes ToString throw on
        ' Nothing, and in the callers that ends as the Code0115 response.
        If (Not System.IO.Directory.Exists(System.Configuration.ConfigurationManager.AppSettings("Logfile").ToString)) Then
            System.IO.Directory.CreateDirectory(System.Configuration.ConfigurationManager.AppSettings("Logfile").ToString)

        End If

        ' The file name is CVLKRALog plus today's date formatted ddMMMyyyy, giving one file per
        ' day. AppendText creates the file on the first write and appends on later ones.
        Dim sw As IO.StreamWriter = File.AppendText(System.Configuration.ConfigurationManager.AppSettings("Logfile").ToString + "\\" + "CVLKRALog" + DateTime.Now.ToString("ddMMMyyyy") + ".log")
        Dim safeReq As String = Req
        ' Every occurrence of the password text in Req is replaced with asterisks. An empty
        ' password is skipped because String.Replace throws when asked to search for an empty
        ' string.
        If Not String.IsNullOrEmpty(Req) AndAlso Not String.IsNullOrEmpty(Password) Then safeReq = Req.Replace(Password, "********")
        'Write to the file:
        Dim sb As New StringBuilder("")
        sb.Append("UserId      :" + UserId.ToString + vbNewLine)
        ' This line never shows the value passed in, whatever the caller supplied.
        sb.Append("Password       :" + "********" + vbNewLine)
        sb.Append("Pan      :" + Pan + vbNewLine)
        sb.Append("Req      :" + safeReq + vbNewLine)
        sb.Append("Resp        :" + Resp + vbNewLine)
        ' The row of asterisks separates one call's block from the next in the shared daily file.
        sb.Append("*********************************************************************")

        sw.WriteLine(sb.ToString())
        ' Close flushes the buffered text to disk and releases the file, so the next call can
        ' append to it.
        sw.Close()
        If sw Is Nothing Then

            sw.Close()
            sw = Nothing

        End If
    End Sub

End Class
