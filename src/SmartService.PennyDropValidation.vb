Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports System.Security.Cryptography
Imports System.Text
Imports System.IO
Imports System.Web
Imports System.Web.Script.Services
Imports System.Web.Services
Imports System.Web.Script.Serialization
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Net
Imports System.Configuration
Imports Newtonsoft
Partial Public Class SmartService
    Implements ISmartService
    ''' <summary>
    ''' Runs the two-step penny-drop flow. It logs the request, checks the admin and IMEI values,
    ''' builds two one-off passphrases from a random number, and stores them against the request
    ''' serial through GenerateToken. It then encrypts the decoded investor fields and posts them to
    ''' Token/GenerateToken. When the reply carries Status "S", it hands RefNumber and PasswordKey
    ''' to centdrip and returns centdrip's reply. Any other reply, or a failing lookup, is logged
    ''' and returned as a JSON string. Exceptions become a Code0115 error.
    ''' </summary>
    Public Function ValidatePennyDrop(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal IFSC As String, ByVal AccountNo As String, ByVal MobileNo As String, ByVal PAN As String, ByVal InvestorName As String, ByVal RequestType As String, ByVal Fund As String, ByVal Consent As String, ByVal APPID As String, ByVal CustomFund As String, CustomFundCode As String) As String Implements ISmartService.ValidatePennyDrop
        Try

            ' Keys names the entries of values in the same order, and both go to
            ' Preparereqrespstring and Checkvalidadmin_imei, so a parameter added here must be
            ' placed at the same position in both.
            Dim values = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, IFSC, AccountNo, MobileNo, PAN, InvestorName, RequestType, Fund, Consent, APPID, CustomFund, CustomFundCode}
            Dim Keys As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, IFSC, AccountNo, MobileNo, PAN, InvestorName, RequestType, Fund, Consent, APPID, CustomFund, CustomFundCode"
            ' methodname, responsestring and dsreq are class-level fields that centdrip also
            ' overwrites, which is why they are saved and restored around the nested call further
            ' down.
            methodname = "ValidatePennyDrop"
            responsestring = Preparereqrespstring(methodname, values, Keys)
            ' The REQ row returned here supplies KMR_Slno, the serial that GenerateToken,
            ' PennyDropDest and every RES log entry of this call are keyed on; note that the fund
            ' passed to the logger comes from the Fundparam field, not the Fund parameter.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim Sterr As DataSet = Checkvalidadmin_imei(values, Keys)
                ' Success needs both Error_Code "500" and Error_Message "Sucess", spelled exactly
                ' as compared here; any other pair sends the Sterr dataset back to the caller as
                ' the error reply.
                If (Sterr.Tables(0).Rows(0)("Error_Code").ToString() = "500" And Sterr.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess") Then
                    ' Both custom-fund parameters are overwritten with fixed literals, so the
                    ' caller's values are discarded and only feed the two key strings built below.
                    CustomFund = "117"
                    CustomFundCode = "Taltevia Mutual Fund"
                    ' The upper bound is exclusive, so PassKey is a six-digit number from 104020
                    ' to 999998, converted implicitly to text.
                    Dim PassKey As String = NextRandomInRange(104020, 999999)
                    ' With PassKey 123456 and CustomFund "117", PasswordKey is the fixed prefix,
                    ' then "123456117", then CustomFundCode; it later travels Base64-encoded as
                    ' the SessionId header and is passed to centdrip as its SessionID.
                    Dim PasswordKey As String = "#@!@#$#" & PassKey & CustomFund & CustomFundCode
                    ' SecurityPassword is the passphrase for every Encrypt call in this method, so
                    ' the headers and body fields of the token request are all encrypted under it.
                    Dim SecurityPassword As String = CustomFundCode & "#@!@!#" & PassKey & "_" & CustomFund
                    ' centdrip later calls getsessionid with the same serial and PasswordKey and
                    ' encrypts with the SecurityKey it reads back, so this stored pair is what
                    ' links the two requests.
                    encDataset = obj.GenerateToken(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), PasswordKey, SecurityPassword)
                    If encDataset.Tables(0).Rows(0)("ErrorCode").ToString() = "0" Then
                        ' Fund and APPID arrive encoded and are decoded before the lookup; the
                        ' returned row must carry Status, UserID and Passwd columns.
                        Dim CommaKMRSLNOs As DataSet = obj.PennyDropDest(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(APPID))
                        If CommaKMRSLNOs.Tables(0).Rows(0)("Status").ToString = "S" Then
                            Dim EncryptLoginID = Encrypt(CommaKMRSLNOs.Tables(0).Rows(0)("UserID").ToString(), SecurityPassword)
                            Dim EncryptPassword = Encrypt(CommaKMRSLNOs.Tables(0).Rows(0)("Passwd").ToString(), SecurityPassword)
                            Dim appidchck As String = obj1.Decode(APPID)
                            Dim EncryptAppid = Encrypt(appidchck, SecurityPassword)
                            Dim UrlType As System.String = ConfigurationManager.AppSettings("UrlType").ToString()
                            Dim myURI1 As Uri
                            If UrlType = "UAT" Then
                                myURI1 = New Uri(ConfigurationManager.AppSettings("UrlUAT").ToString() & "Token/GenerateToken")
                            ElseIf UrlType = "LIVE" Then
                                myURI1 = New Uri(ConfigurationManager.AppSettings("UrlLive").ToString() & "Token/GenerateToken")
                            End If
                            ' Each investor field arrives encoded, is decoded through obj1.Decode,
                            ' and is then re-encrypted with SecurityPassword; RequestType is
                            ' decoded but only Base64-encoded, and it is sent as a header rather
                            ' than in the body.
                            Dim IFSCCODE As String = obj1.Decode(IFSC)
                            Dim accountNumber As String = obj1.Decode(AccountNo)
                            Dim mobileNumber As String = obj1.Decode(MobileNo)
                            Dim panNumber As String = obj1.Decode(PAN)
                            Dim name As String = obj1.Decode(InvestorName)
                            Dim consentcheck As String = obj1.Decode(Consent)
                            Dim requesttypecheck As String = obj1.Decode(RequestType)
                            Dim IFSCCODEencrypt As String = Encrypt(IFSCCODE, SecurityPassword)
                            Dim accountNumberencrypt As String = Encrypt(accountNumber, SecurityPassword)
                            Dim mobileNumberencrypt As String = Encrypt(mobileNumber, SecurityPassword)
                            Dim panNumberencrypt As String = Encrypt(panNumber, SecurityPassword)
                            Dim nameencrypt As String = Encrypt(name, SecurityPassword)
                            Dim consentencrypt As String = Encrypt(consentcheck, SecurityPassword)
                            ' The fixed address literal is encrypted like the other fields and
                            ' sent as the Ip body value.
                            Dim IPEncrypt As String = Encrypt("10.192.18.119", SecurityPassword)
                            ' ServicePointManager settings are process-wide, so this also switches
                            ' every later outgoing request in the same application domain to TLS
                            ' 1.2 only.
                            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
                            ' The dictionary keys become the JSON property names of the body;
                            ' RequestKey is sent empty because the reference number only exists
                            ' after this call succeeds.
                            Dim grades As New Dictionary(Of String, String)
                            grades.Add("IFSC", IFSCCODEencrypt)
                            grades.Add("AccountNo", accountNumberencrypt)
                            grades.Add("MobileNo", mobileNumberencrypt)
                            grades.Add("PAN", panNumberencrypt)
                            grades.Add("InvestorName", nameencrypt)
                            grades.Add("Ip", IPEncrypt)
                            grades.Add("RequestKey", "")
                            grades.Add("Consent", consentencrypt)
                            ' encoded is plain Base64 of the UTF-8 bytes, so anyone can read the
                            ' session key and request type back from the headers.
                            Dim sessionstr As String = encoded(PasswordKey)
                            Dim requesttypeheader As String = encoded(requesttypecheck)
                            Dim json1 = Newtonsoft.Json.JsonConvert.SerializeObject(grades)
                            Dim httpWebRequest1 As HttpWebRequest
                            Dim httpResponse1 As HttpWebResponse
                            Dim dataStream1 As Stream

                            httpWebRequest1 = CType(WebRequest.Create(myURI1), HttpWebRequest)
                            httpWebRequest1.Method = "POST"
                            httpWebRequest1.Headers.Add("SessionId", sessionstr)
                            httpWebRequest1.Headers.Add("RequestType", requesttypeheader)
                            httpWebRequest1.Headers.Add("UserName", EncryptLoginID)
                            httpWebRequest1.Headers.Add("Password", EncryptPassword)
                            httpWebRequest1.Headers.Add("APPID", EncryptAppid)
                            httpWebRequest1.ContentType = "application/json"
                            ' Every body value is Base64 text or empty, so the JSON is pure ASCII
                            ' and its character count equals the number of bytes written below.
                            httpWebRequest1.ContentLength = json1.Length
                            Dim data1 As Byte() = System.Text.Encoding.ASCII.GetBytes(json1)
                            ' The body must be written and its stream closed before GetResponse is
                            ' called, or the request is not sent complete.
                            Dim objrequests1 As Stream = httpWebRequest1.GetRequestStream()
                            objrequests1.Write(data1, 0, data1.Length)
                            objrequests1.Close()
                            ' A non-success HTTP status makes GetResponse throw a WebException,
                            ' which lands in the Catch block and yields the Code0115 error instead
                            ' of the remote reply.
                            httpResponse1 = CType(httpWebRequest1.GetResponse(), HttpWebResponse)
                            dataStream1 = httpResponse1.GetResponseStream()
                            Dim reader As StreamReader = New StreamReader(dataStream1)
                            Dim responseFromServer As String = reader.ReadToEnd()
                            reader.Close()
                            ' The reply is parsed twice: first into an object, then its string
                            ' form is parsed as a dictionary, so the remote side is expected to
                            ' return a JSON string whose content is itself a JSON object.
                            Dim tokenvaluevarresult = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Object)(responseFromServer)
                            Dim isTokenGenerated As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(CStr(tokenvaluevarresult))
                            Dim RefNumber As String = ""
                            Dim Status1 As String = ""
                            If True Then
                                ' Only a reply with exactly two keys is treated as a token; a
                                ' reply holding RefNumber, Status and a third key falls to the
                                ' Else branch below.
                                If (isTokenGenerated.Count = 2) Then
                                    If (isTokenGenerated.ContainsKey("RefNumber")) Then
                                        RefNumber = CStr(isTokenGenerated("RefNumber"))
                                    End If
                                    If (isTokenGenerated.ContainsKey("Status")) Then
                                        Status1 = CStr(isTokenGenerated("Status"))
                                    End If
                                    ' Only Status "S" continues to the penny drop itself; any
                                    ' other status returns the raw token reply.
                                    If (Status1 = "S") Then
                                        ' centdrip writes its own log state into dsreq, methodname
                                        ' and responsestring, so they are saved here and put back
                                        ' afterwards, keeping the RES entry tied to this method's
                                        ' own request serial.
                                        Dim savedReq = dsreq
                                        Dim savedMethod = methodname
                                        Dim savedResp = responsestring
                                        ' The original, still-encoded parameters are passed
                                        ' because centdrip decodes them itself; RefNumber becomes
                                        ' RequestKey and PasswordKey becomes SessionID so that
                                        ' centdrip can look up the stored key.
                                        Dim json As String = centdrip(Adminusername, Adminpassword, IMEI, OS, APKVer, IFSC, AccountNo, MobileNo, PAN, InvestorName, RefNumber, RequestType, Fund, Consent, APPID, PasswordKey)
                                        dsreq = savedReq
                                        methodname = savedMethod
                                        responsestring = savedResp
                                        ' The RES entry is flagged "Y" and linked to the restored
                                        ' serial, while WriteLog records centdrip's reply as this
                                        ' method's response.
                                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), json, Date.Now.ToString(), methodname, responsestring)
                                        Return json
                                    Else
                                        ' A two-key reply whose status is not "S" is still logged
                                        ' with flag "Y", but the token reply is returned
                                        ' unchanged.
                                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), responseFromServer, Date.Now.ToString(), methodname, responsestring)
                                        Return responseFromServer
                                    End If
                                Else
                                    ' A reply of another shape is no token: it is logged and returned as it came.
                                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), responseFromServer, Date.Now.ToString(), methodname, responsestring)
                                    Return responseFromServer
                                End If
                            End If
                        Else
                            ' A failed credential lookup is answered with the PennyDropDest
                            ' dataset itself, flattened by ToDictionary and serialized to JSON.
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(CommaKMRSLNOs))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, Date.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(Sterr))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, Date.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception in the steps above is turned into a Code0115 error carrying the
            ' exception message, and this is returned as JSON in place of a remote reply.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, Date.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Sends the penny-drop request. It logs its own request and repeats the admin and IMEI check,
    ''' then reads back through getsessionid the key stored for SessionID. It encrypts the decoded
    ''' fields and credentials with that key, posts them to Drop/PennyDrop, and returns the remote
    ''' reply as it came. Lookup failures and exceptions are returned as JSON error strings.
    ''' </summary>
    Public Function centdrip(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal IFSC As String, ByVal AccountNo As String, ByVal MobileNo As String, ByVal PAN As String, ByVal InvestorName As String, ByVal RequestKey As String, ByVal RequestType As String, ByVal Fund As String, ByVal Consent As String, ByVal APPID As String, ByVal SessionID As String) As String Implements ISmartService.centdrip
        Try
            ' SessionID is left out of values and Keys, so it is neither logged nor checked by
            ' Checkvalidadmin_imei.
            Dim values = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, IFSC, AccountNo, MobileNo, PAN, InvestorName, RequestKey, RequestType, Fund, Consent, APPID}
            Dim Keys As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, IFSC, AccountNo, MobileNo, PAN, InvestorName, RequestKey,RequestType, Fund, Consent, APPID"
            ' Assigning these shared fields replaces whatever a calling ValidatePennyDrop had
            ' stored in them; that caller restores its own values afterwards.
            methodname = "centdrip"
            responsestring = Preparereqrespstring(methodname, values, Keys)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim Sterr As DataSet = Checkvalidadmin_imei(values, Keys)
                If (Sterr.Tables(0).Rows(0)("Error_Code").ToString() = "500" And Sterr.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess") Then
                    ' SessionID is the PasswordKey that ValidatePennyDrop stored through
                    ' GenerateToken; getsessionid looks it up under this request's serial.
                    Dim PasswordKey As String = SessionID
                    encDataset = obj.getsessionid(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), PasswordKey)
                    Dim SessionPassword As String
                    If encDataset.Tables(0).Rows(0)("ErrorCode").ToString() = "0" Then
                        ' The SecurityKey read here is the passphrase for every Encrypt call that
                        ' follows, in the headers and in the body alike.
                        SessionPassword = encDataset.Tables(0).Rows(0)("SecurityKey").ToString()
                    End If
                    Dim CommaKMRSLNOs As DataSet = obj.PennyDropDest(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(APPID))
                    If CommaKMRSLNOs.Tables(0).Rows(0)("Status").ToString = "S" Then
                        Dim EncryptLoginID = Encrypt(CommaKMRSLNOs.Tables(0).Rows(0)("UserID").ToString(), SessionPassword)
                        Dim EncryptPassword = Encrypt(CommaKMRSLNOs.Tables(0).Rows(0)("Passwd").ToString(), SessionPassword)
                        Dim appidchck As String = obj1.Decode(APPID)
                        Dim EncryptAppid = Encrypt(appidchck, SessionPassword)
                        Dim myURI As Uri
                        ' This uses the same base-URL selection as the token call, with
                        ' "Drop/PennyDrop" appended, so the same trailing-slash rule applies.
                        Dim UrlType = ConfigurationManager.AppSettings("UrlType").ToString()
                        If UrlType = "UAT" Then
                            myURI = New Uri(ConfigurationManager.AppSettings("UrlUAT").ToString() & "Drop/PennyDrop")
                        ElseIf UrlType = "LIVE" Then
                            myURI = New Uri(ConfigurationManager.AppSettings("UrlLive").ToString() & "Drop/PennyDrop")
                        End If
                        Dim IFSCCODE As String = obj1.Decode(IFSC)
                        Dim accountNumber As String = obj1.Decode(AccountNo)
                        Dim mobileNumber As String = obj1.Decode(MobileNo)
                        Dim panNumber As String = obj1.Decode(PAN)
                        Dim name As String = obj1.Decode(InvestorName)
                        Dim Requesttypecheck As String = obj1.Decode(RequestType)
                        Dim IFSCCODEencrypt = Encrypt(IFSCCODE, SessionPassword)
                        Dim accountNumberencrypt = Encrypt(accountNumber, SessionPassword)
                        Dim mobileNumberencrypt = Encrypt(mobileNumber, SessionPassword)
                        Dim panNumberencrypt = Encrypt(panNumber, SessionPassword)
                        ' nameencrypt2 holds the encrypted request type, which this endpoint takes
                        ' as a body field rather than as a header.
                        Dim nameencrypt2 = Encrypt(Requesttypecheck, SessionPassword)
                        Dim nameencrypt = Encrypt(name, SessionPassword)
                        ' RequestKey is encrypted without decoding because it arrives as the plain
                        ' RefNumber taken from the token reply.
                        Dim requestkeyenc = Encrypt(RequestKey, SessionPassword)
                        Dim IPEncrypt = Encrypt("10.192.18.119", SessionPassword)
                        System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
                        ' This body differs from the token call's: Consent is absent, RequestKey
                        ' is filled, and RequestType is added.
                        Dim grades As New Dictionary(Of String, String)
                        grades.Add("IFSC", IFSCCODEencrypt)
                        grades.Add("AccountNo", accountNumberencrypt)
                        grades.Add("MobileNo", mobileNumberencrypt)
                        grades.Add("PAN", panNumberencrypt)
                        grades.Add("InvestorName", nameencrypt)
                        grades.Add("Ip", IPEncrypt)
                        grades.Add("RequestKey", requestkeyenc)
                        grades.Add("RequestType", nameencrypt2)


                        Dim json As String = Newtonsoft.Json.JsonConvert.SerializeObject(grades)

                        Dim pennyDropRequest As HttpWebRequest = CType(WebRequest.Create(myURI), HttpWebRequest)
                        pennyDropRequest.Method = "POST"
                        ' The SessionId header carries the same Base64 form of the key that the
                        ' token call sent.
                        Dim sessionstr As String = encoded(PasswordKey)
                        pennyDropRequest.Headers.Add("SessionId", sessionstr)
                        pennyDropRequest.Headers.Add("UserName", EncryptLoginID)
                        pennyDropRequest.Headers.Add("Password", EncryptPassword)
                        pennyDropRequest.Headers.Add("APPID", EncryptAppid)
                        pennyDropRequest.ContentType = "application/json"
                        ' As in the token call, every value is Base64 text, so the character count
                        ' matches the ASCII byte count.
                        pennyDropRequest.ContentLength = json.Length
                        Dim data As Byte() = System.Text.Encoding.ASCII.GetBytes(json)
                        Dim objrequest As Stream = pennyDropRequest.GetRequestStream()
                        objrequest.Write(data, 0, data.Length)
                        objrequest.Close()
                        Dim httpResponse As HttpWebResponse = CType(pennyDropRequest.GetResponse(), HttpWebResponse)
                        Dim dataStream = httpResponse.GetResponseStream()
                        Dim reader As StreamReader = New StreamReader(dataStream)
                        Dim responseFromServer As String = reader.ReadToEnd()
                        reader.Close()
                        If True Then
                            ' The reply is logged with flag "Y" and returned without parsing,
                            ' whatever status it reports.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), responseFromServer, Date.Now.ToString(), methodname, responsestring)
                            Return responseFromServer
                        Else
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), responseFromServer, Date.Now.ToString(), methodname, responsestring)
                            Return responseFromServer
                        End If
                    Else
                        ' A failed credential lookup is returned as the serialized PennyDropDest
                        ' dataset and logged with flag "N".
                        response = serialize.Serialize(ToDictionary(CommaKMRSLNOs))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, Date.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(Sterr))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, Date.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' Exceptions here produce the same Code0115 error shape as in ValidatePennyDrop, so
            ' either entry point fails in a uniform way.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, Date.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function

    ''' <summary>
    ''' Returns the Base64 text of the UTF-8 bytes, for example "ab" becomes "YWI="; a Nothing
    ''' argument makes GetBytes throw an ArgumentNullException.
    ''' </summary>
    Public Shared Function encoded(ByVal text As String) As String
        Dim plainTextBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(text)
        Dim base64 As String = System.Convert.ToBase64String(plainTextBytes)
        Return base64
    End Function
    ''' <summary>
    ''' Returns a uniformly random integer from minValue up to maxValue minus one by rejection
    ''' sampling. For 104020 and 999999 the range is 895979 and the limit is 4294427347, so almost
    ''' no draws are rejected. A draw of 0 gives 104020, and a draw of limit minus 1 gives 999998.
    ''' Equal bounds divide by zero, and a maxValue below minValue overflows CUInt.
    ''' </summary>
    Private Shared Function NextRandomInRange(ByVal minValue As Integer, ByVal maxValue As Integer) As Integer
        Dim range As UInteger = CUInt(maxValue - minValue)
        ' limit is the largest multiple of range that fits in a UInteger; dropping draws at or
        ' above it makes every remainder equally likely.
        Dim limit As UInteger = UInteger.MaxValue - (UInteger.MaxValue Mod range)
        Dim buffer(3) As Byte
        Dim value As UInteger
        ' A cryptographic generator is used so that PassKey cannot be predicted from earlier
        ' values.
        Using rng As New RNGCryptoServiceProvider()
            Do
                rng.GetBytes(buffer)
                value = BitConverter.ToUInt32(buffer, 0)
            Loop While value >= limit
        End Using
        ' The addition is done in Long and the result always lies below maxValue, so the
        ' conversion back with CInt cannot overflow.
        Return CInt(minValue + CLng(value Mod range))
    End Function
    ''' <summary>
    ''' Encrypts text for the remote service and returns Base64. A Nothing plaintext returns
    ''' Nothing, and a Nothing password is treated as empty. Because the salt is fixed, the same
    ''' text and password always give the same ciphertext; for example an 11-byte IFSC pads to 16
    ''' bytes and yields 24 Base64 characters.
    ''' </summary>
    Public Shared Function Encrypt(ByVal plainText As String, ByVal password As String) As String
        If plainText Is Nothing Then Return Nothing
        If password Is Nothing Then password = String.Empty

        ' encrypt bytes
        Dim bytesToBeEncrypted() As Byte = Encoding.UTF8.GetBytes(plainText)
        Dim passwordBytes() As Byte = Encoding.UTF8.GetBytes(password)

        ' Hash the password with SHA256
        passwordBytes = SHA256.Create().ComputeHash(passwordBytes)

        Dim bytesEncrypted() As Byte = Encrypt(bytesToBeEncrypted, passwordBytes)

        ' Convert result to base 64
        Return Convert.ToBase64String(bytesEncrypted)

    End Function
    ''' <summary>
    ''' Reverses the string Encrypt with the same password. Text that is not Base64 throws a
    ''' FormatException. A wrong password normally fails the padding check with a
    ''' CryptographicException instead of returning garbage.
    ''' </summary>
    Public Shared Function Decrypt(ByVal encryptedText As String, ByVal password As String) As String
        If encryptedText Is Nothing Then Return Nothing
        If password Is Nothing Then password = String.Empty

        ' decrypt bytes
        Dim bytesToBeDecrypted() As Byte = Convert.FromBase64String(encryptedText)
        Dim passwordBytes() As Byte = Encoding.UTF8.GetBytes(password)

        ' Hash the password with SHA256
        passwordBytes = SHA256.Create().ComputeHash(passwordBytes)

        Dim bytesDecrypted() As Byte = Decrypt(bytesToBeDecrypted, passwordBytes)

        Return Encoding.UTF8.GetString(bytesDecrypted)
    End Function
    ''' <summary>
    ''' Key and IV both come from PBKDF2 over the hashed password with 1000 iterations and the fixed
    ''' salt, so they depend on the password alone. Decrypt repeats these settings exactly, and any
    ''' change here must be made in both places. CBC mode with the default PKCS7 padding rounds the
    ''' output up to the next multiple of 16 bytes, so 16 input bytes become 32.
    ''' </summary>
    Private Shared Function Encrypt(ByVal bytesToBeEncrypted As Byte(), ByVal passwordBytes As Byte()) As Byte()
        Dim encryptedBytes As Byte() = Nothing

        ' The salt bytes must be at least 8 bytes.
        Dim saltBytes As Byte() = New Byte() {0, 0, 0, 0, 0, 0, 0, 0}

        Using ms As New MemoryStream()
            Using aesAlg As New RijndaelManaged()
                Dim key As New Rfc2898DeriveBytes(passwordBytes, saltBytes, 1000)
                aesAlg.KeySize = 256
                aesAlg.BlockSize = 128
                ' GetBytes continues the same derived stream, so the key takes the first 32 bytes
                ' and the IV the next 16; swapping these two lines would change both values.
                aesAlg.Key = key.GetBytes(CInt(aesAlg.KeySize / 8))
                aesAlg.IV = key.GetBytes(CInt(aesAlg.BlockSize / 8))
                aesAlg.Mode = CipherMode.CBC

                Using cs As New CryptoStream(ms, aesAlg.CreateEncryptor(), CryptoStreamMode.Write)
                    cs.Write(bytesToBeEncrypted, 0, bytesToBeEncrypted.Length)
                    ' Closing the CryptoStream writes the final padded block; ToArray still works
                    ' on the MemoryStream after it has been closed with it.
                    cs.Close()
                End Using
                encryptedBytes = ms.ToArray()
            End Using
        End Using

        Return encryptedBytes
    End Function
    Private Shared Function Decrypt(ByVal bytesToBeDecrypted As Byte(), ByVal passwordBytes As Byte()) As Byte()
        Dim decryptedBytes As Byte() = Nothing

        ' The salt bytes must be at least 8 bytes.
        Dim saltBytes As Byte() = New Byte() {0, 0, 0, 0, 0, 0, 0, 0}

        Using ms As New MemoryStream()
            Using aesAlg As New RijndaelManaged()
                Dim key As New Rfc2898DeriveBytes(passwordBytes, saltBytes, 1000)
                aesAlg.KeySize = 256
                aesAlg.BlockSize = 128
                aesAlg.Key = key.GetBytes(CInt(aesAlg.KeySize / 8))
                aesAlg.IV = key.GetBytes(CInt(aesAlg.BlockSize / 8))
                aesAlg.Mode = CipherMode.CBC

                ' The ciphertext is pushed through a write-mode stream, and closing it strips the
                ' padding before ms holds the plain bytes.
                Using cs As New CryptoStream(ms, aesAlg.CreateDecryptor(), CryptoStreamMode.Write)
                    cs.Write(bytesToBeDecrypted, 0, bytesToBeDecrypted.Length)
                    cs.Close()
                End Using
                decryptedBytes = ms.ToArray()
            End Using
        End Using

        Return decryptedBytes
    End Function
End Class
