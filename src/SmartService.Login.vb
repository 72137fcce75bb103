' Handles mobile-app login, Facebook login, bank lookup by IFSC and forgotten-username requests,
' returning each result as a JSON string built by passing a DataSet through ToDictionary and
' JavaScriptSerializer. Three of the methods pack their raw parameters into paramvalu with a
' matching comma-separated paramList, build a request string with Preparereqrespstring, and check
' admin credentials and the device through Checkvalidadmin_imei before decoding the user fields
' with obj1 and calling a data method on obj. The Facebook and forgotten-username paths first
' write a REQ row with SmartService_InserLogRequest, then key their RES row and WriteLog entry on
' that row's KMR_Slno. Working values such as methodname, responsestring, encDataset, dsreq and
' respDataset are class-level fields that each call overwrites.
Imports System.ServiceModel.Activation
Imports System.Data
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports System.Web.Script.Serialization
Imports System.Data.SqlClient
Imports System.Configuration
Imports DotNetIntegrationKit
Imports System.Dynamic
Imports System.Web.Script.Services
Imports System.Web.Services
Imports System.Web
Imports System.ServiceModel
Partial Public Class SmartService
    Implements ISmartService

#Region "MFSmartAppService-v17"
    ''''MFS SmartAppService - v17 '''
    Public Function GetUserLoginnew_v17(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal username As String, ByVal password As String, ByVal ReqBy As String, ByVal LoginMode As String, ByVal Token As String, ByVal CustomFund As String) As String Implements ISmartService.GetUserLoginnew_v17
        ' Any exception in the body, including a missing table or row in a returned DataSet, is
        ' turned into a Code0115 error carrying the exception message.
        Try
            ' The order of values in paramvalu must match the names in paramList, because both are
            ' handed together to Preparereqrespstring and Checkvalidadmin_imei.
            Dim paramvalu As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, username, password, ReqBy, LoginMode, Token, CustomFund}
            Dim paramList = "Adminusername, Adminpassword, IMEI, OS, APKVer, username, password, ReqBy, LoginMode, Token, CustomFund"
            ' The logged name is "GetUserLoginnew" rather than this method's own name, so log
            ' entries from this method carry that name.
            methodname = "GetUserLoginnew"
            ' If responsestring comes back empty, no branch below runs and the function ends
            ' without a Return, so a VB String function yields Nothing.
            responsestring = Preparereqrespstring(methodname, paramvalu, paramList)
            If responsestring <> "" Then
                Dim adminoutput As DataSet = Checkvalidadmin_imei(paramvalu, paramList)
                ' The admin check passes only when the first row holds Error_Code "500" and
                ' Error_Message "Sucess", spelled as returned. Any other row, such as a wrong
                ' admin password, is serialized and sent back unchanged.
                If adminoutput.Tables(0).Rows(0)("Error_Code").ToString = "500" And adminoutput.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' Username and password arrive encoded. The password is decoded and then
                    ' passed through GetConvertedLogin before it reaches the data call.
                    Dim dUserName As String = obj1.Decode(username)
                    Dim dpassword As String = obj1.Decode(password)
                    ' Token is the only argument passed as received. Every other argument is
                    ' decoded first.
                    encDataset = obj.GetUserData_New_V17(dUserName, GetConvertedLogin(dpassword), obj1.Decode(ReqBy), obj1.Decode(IMEI), obj1.Decode(OS), obj1.Decode(LoginMode), Token, obj1.Decode(APKVer), obj1.Decode(CustomFund))
                    ' A result with only one table goes to the Else branch and is logged as a
                    ' failure, whatever its Error_Code.
                    If encDataset.Tables.Count > 1 Then
                        ' Error_Code "0" means success and is returned without WriteLog. The
                        ' ElseIf catches every other code, so each path through this If returns.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' No request row is written in this method, so there is no KMR_Slno to
                            ' key the log on and the fixed id "1111" is used instead.
                            WriteLog("1111", response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        WriteLog("1111", response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(adminoutput))
                    WriteLog("1111", response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            WriteLog("1111", response, DateTime.Now.ToString, methodname, responsestring)
            Return response
        End Try
    End Function
#End Region
#Region "MFSmart App Service FaceBook"
    ''' <summary>
    ''' LoginMode is not part of paramvalu, so it plays no part in the request string or the admin
    ''' check. It is only decoded and passed to the data call.
    ''' </summary>
    Public Function GetUserLoginnew_facebook(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal username As String, ByVal password As String, ByVal ReqBy As String, ByVal LoginMode As String) As String Implements ISmartService.GetUserLoginnew_facebook
        Try
            Dim paramvalu As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, username, password, ReqBy}
            Dim paramList = "Adminusername, Adminpassword, IMEI, OS, APKVer, username, password, ReqBy"
            methodname = "GetUserLoginnew"
            responsestring = Preparereqrespstring(methodname, paramvalu, paramList)
            ' The REQ row is written before responsestring is checked. Its KMR_Slno links the
            ' later RES row to this request.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim adminoutput As DataSet = Checkvalidadmin_imei(paramvalu, paramList)
                If adminoutput.Tables(0).Rows(0)("Error_Code").ToString = "500" And adminoutput.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    Dim dUserName As String = obj1.Decode(username)
                    Dim dpassword As String = obj1.Decode(password)
                    encDataset = obj.GetUserData_New_Facebook(dUserName, GetConvertedLogin(dpassword), obj1.Decode(ReqBy), obj1.Decode(IMEI), obj1.Decode(OS), obj1.Decode(LoginMode))
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' On success the RES row is flagged "Y" and WriteLog is skipped.
                            ' Failure paths flag "N" and also call WriteLog, keyed on the RES
                            ' row's own KMR_Slno.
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
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(adminoutput))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' The catch block reads dsreq as well, so it logs only when the request row was written above.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            ' The Code0115 response is returned whether or not the logging in the inner Try
            ' succeeded.
            Return response
        End Try
    End Function
#End Region

#Region "GetBankdetailsByIFSC"
    Public Function GetBankdetailsByIFSC(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal IFSC As String, ByVal BankName As String, ByVal BankCity As String, ByVal BankBranch As String) As String Implements ISmartService.GetBankdetailsByIFSC
        ' Here obj1 is a local GetData that hides the EncodingDecoding field of the same name.
        ' Decoding in this method goes through encoder.
        Dim obj1 As New GetData
        Dim encoder As New EncodingDecoding
        Dim ds_error As New DataSet
        ' The local response and the JavaScriptSerializer instances hide the class fields of the
        ' same names. Userdata, pass and respDataset are assigned without Dim, so they are stored
        ' outside this method.
        Dim response As String = String.Empty
        Dim reqdataset As New DataSet()
        Try
            ' The request row masks the admin password as "****" but records Adminusername, OS,
            ' APKVer and IFSC as received, still encoded. It is written before validation, so
            ' rejected calls leave a REQ row with no RES row.
            reqdataset = obj1.SmartService_InserLogRequest(Fundparam, "getBankdetailsByIFSC," + Adminusername + ",****" + " iOS : " & OS & " APKVer : " & APKVer & " IFSC : " & IFSC, "", "", "REQ", "Y")
            ' If either setting is missing, ToString on the null value throws, and the catch
            ' returns Code0115.
            Userdata = ConfigurationManager.AppSettings("username").ToString()
            pass = ConfigurationManager.AppSettings("password").ToString()
            ' The configured password is stored encoded and is decoded with
            ' TamperProofStringDecode and a fixed key before the comparison.
            Dim p As String = TamperProofStringDecode(pass, "KBCONSTR")
            Dim dadminpass As String = encoder.Decode(Adminpassword)
            Dim dadminusername As String = encoder.Decode(Adminusername)
            '---------*****for ADMIN Validation*****----------
            If dadminusername <> "" And dadminpass <> "" Then
                ' The username comparison ignores case: "admin" matches a configured "ADMIN". The
                ' password must match exactly.
                If dadminusername.ToUpper = Userdata.ToUpper And dadminpass = p Then
                    ' All four search fields are decoded before the lookup, so empty values are
                    ' passed through as empty strings.
                    ds_error = obj1.GetBankdetByIFSC(encoder.Decode(IFSC), encoder.Decode(BankName), encoder.Decode(BankCity), encoder.Decode(BankBranch))
                    ' A result with one table or none is serialized and returned directly, with no
                    ' RES row and no WriteLog.
                    If ds_error.Tables.Count > 1 Then
                        If ds_error.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            Dim serialize As New JavaScriptSerializer()
                            Dim finalresponse As String = serialize.Serialize(ToDictionary(ds_error))
                            ' Unlike the login methods, this RES row text embeds the full JSON
                            ' response together with the request details.
                            respDataset = obj1.SmartService_InserLogRequest(Fundparam, "", "getBankdetailsByIFSC," & finalresponse & "," + Adminusername + ",****" + " iOS : " & OS & " APKVer : " & APKVer & " IFSC : " & IFSC, reqdataset.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return finalresponse
                        ElseIf ds_error.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            Dim serialize As New JavaScriptSerializer()
                            Dim finalresponse As String = serialize.Serialize(ToDictionary(ds_error))
                            respDataset = obj1.SmartService_InserLogRequest(Fundparam, "", "getBankdetailsByIFSC," & finalresponse & "," + Adminusername + ",****" + " iOS : " & OS & " APKVer : " & APKVer & " IFSC : " & IFSC, reqdataset.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            ' WriteLog records OS, APKVer and IFSC decoded, while the RES row
                            ' above keeps them encoded.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, finalresponse, DateTime.Now.ToString, "getBankdetailsByIFSC", " iOS : " & encoder.Decode(OS) & " APKVer : " & encoder.Decode(APKVer) & " IFSC : " & encoder.Decode(IFSC))
                            Return finalresponse
                        End If
                    Else
                        Dim serialize As New JavaScriptSerializer()
                        Return serialize.Serialize(ToDictionary(ds_error))
                    End If
                Else
                    Dim serialize As New JavaScriptSerializer()
                    ' Code 101 means the credentials were present but wrong. Code 103, below, is
                    ' returned when either decoded value is empty, and that test comes first.
                    Return serialize.Serialize(ToDictionary(obj1.GetErrorcode(101, "Invalid Admin Login UserName/Password")))
                End If
            Else
                Dim serialize As New JavaScriptSerializer()
                Return serialize.Serialize(ToDictionary(obj1.GetErrorcode(103, "The Login UserName/Password is Empty")))
            End If
        Catch ex As Exception
            Dim serialize As New JavaScriptSerializer()
            ' Exceptions here are returned as Code0115 without any RES row or WriteLog entry.
            Return serialize.Serialize(ToDictionary(obj1.GetErrorcode(Errorcode.Code0115, ex.Message)))
        End Try
    End Function
#End Region

#Region "Get for Username"
    Public Function GetForgotUsername(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Emailid As String, ByVal ReqBy As String, ByVal ModuleName As String, ByVal CustomFund As String) As String Implements ISmartService.GetForgotUsername
        Try
            Dim EMAILID_VAL As String = ""
            Dim paramvalu As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, Emailid, ReqBy, ModuleName, CustomFund}
            Dim paramList = "Adminusername, Adminpassword, IMEI, OS, APKVer, Emailid, ReqBy, ModuleName, CustomFund"
            methodname = "GetForgotUsername"
            responsestring = Preparereqrespstring(methodname, paramvalu, paramList)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            ' Emailid is decoded before responsestring is checked, so a decoding failure goes
            ' straight to the catch block, after the REQ row is written.
            EMAILID_VAL = obj1.Decode(Emailid)
            If responsestring <> "" Then
                Dim adminoutput As DataSet = Checkvalidadmin_imei(paramvalu, paramList)
                If adminoutput.Tables(0).Rows(0)("Error_Code").ToString = "500" And adminoutput.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' The empty-email check runs only after the admin check passes. An empty
                    ' decoded email returns code 131 with the message "The Userid is empty".
                    If EMAILID_VAL <> "" Then
                        encDataset = obj.getForgotUsernameData(EMAILID_VAL, obj1.Decode(ReqBy), obj1.Decode(ModuleName), obj1.Decode(CustomFund))
                        ' The table count is not checked here. If the result has no table or no
                        ' row, indexing throws and the catch returns Code0115.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' As in the Facebook path, success writes a "Y" RES row without
                            ' WriteLog, while each failure writes "N" and calls WriteLog.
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
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(obj.GetErrorcode(131, "The Userid is empty")))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' The admin-check DataSet is returned to the caller as is, so the client sees
                    ' the code and message produced by Checkvalidadmin_imei.
                    response = serialize.Serialize(ToDictionary(adminoutput))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' This reads the class field dsreq. It only links to this call's request if the
                ' REQ write above completed, and any failure here is swallowed by the inner Catch.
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
