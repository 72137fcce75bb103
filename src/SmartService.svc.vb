Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Web.UI
Imports System.Data.Sql
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration

Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' Handles two mobile requests, recovering a forgotten password and checking an emailed OTP,
    ''' and each returns the serialized JSON of a DataSet as a string. Both methods first log the
    ''' raw request as "REQ" with SmartService_InserLogRequest and check the admin credentials. They
    ''' then call a data method and turn the DataSet into JSON with ToDictionary and
    ''' JavaScriptSerializer. Each response is logged as "RES" against the KMR_Slno of the request
    ''' row, so the request must be logged before any response. Failed outcomes are flagged "N" and
    ''' also go through WriteLog. GetForgotPassword keeps its working values (methodname,
    ''' responsestring, dsreq, response and others) in members rather than locals, so they outlive
    ''' the call.
    ''' </summary>
    Public Function GetForgotPassword(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Userid As String, ByVal emailid As String, ByVal OTP As String, ByVal ReqBy As String, ByVal ModuleName As String, ByVal CustomFund As String) As String Implements ISmartService.GetForgotPassword

        Dim decuserid As String = String.Empty
        Dim decpin As String = String.Empty
        Dim decpan As String = String.Empty
        Dim dectxn As String = String.Empty
        Try
            Dim encparameter() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Userid, emailid, OTP, ReqBy, ModuleName, CustomFund}
            Dim linkparameter As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Userid, emailid, OTP,ReqBy, ModuleName,CustomFund"
            methodname = "GetForgotPassword"
            'Insert request into SmartService_InserLogRequest
            responsestring = Preparereqrespstring(methodname, encparameter, linkparameter)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            ' Only the user id is decoded here; the other encoded arguments are decoded where they
            ' are passed to the data layer.
            decuserid = obj1.Decode(Userid)
            ' The retrieval call receives empty PIN and PAN values, so the user id, email and OTP
            ' are what identify the account.
            decpan = ""
            decpin = ""
            dectxn = ""
            ' In VB, comparing a string to Nothing is also true for "", so both cases become ""
            ' and the ToUpper calls below cannot throw on a null.
            If ReqBy = Nothing Then
                ReqBy = ""
            End If
            ' An iOS client that sends a plain "A" keeps it undecoded. For example, OS decoding to
            ' "ios" with ReqBy "a" passes because both sides are upper-cased, and ReqBy stays "a".
            ' Any other ReqBy is decoded.
            If obj1.Decode(OS).ToString.ToUpper = "IOS" And ReqBy.ToUpper = "A" Then
                ReqBy = ReqBy
            Else
                ReqBy = obj1.Decode(ReqBy)
            End If
            ' When responsestring is empty, no branch runs and the function reaches End Function,
            ' returning Nothing.
            If (responsestring <> "") Then
                Dim Validationdata As DataSet
                ' The same encoded values and name list used for the request log are passed to the
                ' admin/IMEI validation.
                Validationdata = Checkvalidadmin_imei(encparameter, linkparameter)
                ' Validation succeeds only when Error_Code is "500" and Error_Message is exactly
                ' "Sucess", spelled as the validator returns it.
                If Validationdata.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And Validationdata.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    If (decuserid <> "") Then
                        ' ReqBy was already decoded above, so it is passed as is while the other
                        ' arguments are decoded inline.
                        encDataset = obj.GetRetrievepassworddata(decuserid, decpin, decpan, obj1.Decode(emailid), obj1.Decode(OTP), ReqBy, obj1.Decode(ModuleName), obj1.Decode(CustomFund))
                        If encDataset.Tables.Count > 1 Then

                            ' Error code "0" is the only outcome logged with flag "Y" and kept out
                            ' of WriteLog; every other code is flagged "N".
                            If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                                serialize = New JavaScriptSerializer
                                response = serialize.Serialize(ToDictionary(encDataset))
                                'Insert response into SmartService_InserLogRequest
                                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                                Return response
                            ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                                serialize = New JavaScriptSerializer
                                response = serialize.Serialize(ToDictionary(encDataset))
                                'Insert response into SmartService_InserLogRequest
                                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                                ' WriteLog is keyed by the KMR_Slno of the response log row, not
                                ' the request row.
                                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                                Return response
                            End If
                        Else
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            'Insert response into SmartService_InserLogRequest
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If

                    Else
                        serialize = New JavaScriptSerializer
                        ' Error code 101 is returned when the decoded user id is empty, before any
                        ' data lookup is made.
                        response = serialize.Serialize(ToDictionary(obj.GetErrorcode(101, "The Userid/PIn/pan is empty")))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    ' The validator's own DataSet is returned, so the client sees its error code
                    ' and message unchanged.
                    response = serialize.Serialize(ToDictionary(Validationdata))
                    'Insert response into SmartService_InserLogRequest
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' Any exception is returned as error Code0115 carrying the exception message.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            'Insert response into SmartService_InserLogRequest
            Try
                ' dsreq may not hold a request row if the exception came from the request log
                ' itself, so this read is guarded by its own Try.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Unlike GetForgotPassword, this method checks the admin login itself against configuration
    ''' instead of calling Checkvalidadmin_imei. Its working values are locals, apart from Userdata,
    ''' pass and respDataset.
    ''' </summary>
    Public Function GetemailOtp(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal email As String, ByVal otp As String, ByVal modulename As String, ByVal customfund As String) As String Implements ISmartService.GetemailOtp

        Dim objEncode As EncodingDecoding = New EncodingDecoding
        Dim objData As GetData = New GetData
        Dim dsResult As DataSet = New DataSet
        Dim dsLog As DataSet = New DataSet
        Dim strResponse As String
        Dim objSerializer As JavaScriptSerializer
        Dim decAdminPassword As String
        Dim decAdminUsername As String
        Dim decPass As String
        Try
            Userdata = ConfigurationManager.AppSettings("username").ToString
            pass = ConfigurationManager.AppSettings("password").ToString
            ' The configured password is stored encoded and is decoded with a fixed key before it
            ' is compared.
            decPass = TamperProofStringDecode(pass, "KBCONSTR")
            decAdminPassword = objEncode.Decode(Adminpassword)
            decAdminUsername = objEncode.Decode(Adminusername)
            'Insert request into SmartService_InserLogRequest
            dsLog = objData.SmartService_InserLogRequest(Fundparam, "GetemailOtp," & Adminusername & "," & "****" & " iOS : " & OS & " APKVer : " & APKVer & " email : " & email & " otp : " & otp, "", "", "REQ", "Y")
            ' Error 103 is returned if either decoded admin value is empty. Error 101 is returned
            ' if they do not match the configured pair.
            If decAdminUsername <> "" And decAdminPassword <> "" Then
                ' The username match ignores case, so "admin" matches a configured "ADMIN"; the
                ' password must match exactly.
                If decAdminUsername.ToUpper = Userdata.ToUpper And decAdminPassword = decPass Then
                    ' email and otp are URL-encoded before Decode, so a "+" reaches Decode as
                    ' "%2b". modulename and customfund are decoded directly.
                    dsResult = objData.fnEmailOTP(objEncode.Decode(HttpUtility.UrlEncode(email)), objEncode.Decode(HttpUtility.UrlEncode(otp)), objEncode.Decode(modulename), objEncode.Decode(customfund))
                    ' The same table count and Error_Code rules as in GetForgotPassword decide
                    ' between the "Y" and "N" response logs.
                    If dsResult.Tables.Count > 1 Then
                        If dsResult.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            objSerializer = New JavaScriptSerializer
                            strResponse = objSerializer.Serialize(ToDictionary(dsResult))
                            'Insert response into SmartService_InserLogRequest
                            respDataset = objData.SmartService_InserLogRequest(Fundparam, "", "GetemailOtp " & strResponse & "," & Adminusername & "," & "****" & " iOS : " & OS & " APKVer : " & APKVer & " email : " & email & " otp : " & otp, dsLog.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return strResponse
                        ElseIf dsResult.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            objSerializer = New JavaScriptSerializer
                            strResponse = objSerializer.Serialize(ToDictionary(dsResult))
                            'Insert response into SmartService_InserLogRequest
                            respDataset = objData.SmartService_InserLogRequest(Fundparam, "", "GetemailOtp " & strResponse & "," & Adminusername & "," & "****" & " iOS : " & OS & " APKVer : " & APKVer & " email : " & email & " otp : " & otp, dsLog.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            ' The database log records the encoded values, while WriteLog records
                            ' the decoded OS, APKVer, email and otp.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, strResponse, DateTime.Now.ToString, "GetemailOtp", " iOS : " & objEncode.Decode(OS) & " APKVer : " & objEncode.Decode(APKVer) & " email : " & objEncode.Decode(email) & " otp : " & objEncode.Decode(otp))
                            Return strResponse
                        End If
                    Else
                        objSerializer = New JavaScriptSerializer
                        strResponse = objSerializer.Serialize(ToDictionary(dsResult))
                        'Insert response into SmartService_InserLogRequest
                        respDataset = objData.SmartService_InserLogRequest(Fundparam, "", "GetemailOtp " & strResponse & "," & Adminusername & "," & "****" & " iOS : " & OS & " APKVer : " & APKVer & " email : " & email & " otp : " & otp, dsLog.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, strResponse, DateTime.Now.ToString, "GetemailOtp", " iOS : " & objEncode.Decode(OS) & " APKVer : " & objEncode.Decode(APKVer) & " email : " & objEncode.Decode(email) & " otp : " & objEncode.Decode(otp))
                        Return strResponse
                    End If
                Else
                    objSerializer = New JavaScriptSerializer
                    ' Error 101 here means the admin username or password did not match the
                    ' configured pair.
                    strResponse = objSerializer.Serialize(ToDictionary(objData.GetErrorcode(101, "Invalid Admin Login UserName/Password")))
                    'Insert response into SmartService_InserLogRequest
                    respDataset = objData.SmartService_InserLogRequest(Fundparam, "", "GetemailOtp " & strResponse & "," & Adminusername & "," & "****" & " iOS : " & OS & " APKVer : " & APKVer & " email : " & email & " otp : " & otp, dsLog.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, strResponse, DateTime.Now.ToString, "GetemailOtp", " iOS : " & objEncode.Decode(OS) & " APKVer : " & objEncode.Decode(APKVer) & " email : " & objEncode.Decode(email) & " otp : " & objEncode.Decode(otp))
                    Return strResponse
                End If
            Else
                objSerializer = New JavaScriptSerializer
                strResponse = objSerializer.Serialize(ToDictionary(objData.GetErrorcode(103, "The Login UserName/Password is Empty")))
                'Insert response into SmartService_InserLogRequest
                respDataset = objData.SmartService_InserLogRequest(Fundparam, "", "GetemailOtp " & strResponse & "," & Adminusername & "," & "****" & " iOS : " & OS & " APKVer : " & APKVer & " email : " & email & " otp : " & otp, dsLog.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, strResponse, DateTime.Now.ToString, "GetemailOtp", " iOS : " & objEncode.Decode(OS) & " APKVer : " & objEncode.Decode(APKVer) & " email : " & objEncode.Decode(email) & " otp : " & objEncode.Decode(otp))
                Return strResponse
            End If
        Catch ex As Exception
            objSerializer = New JavaScriptSerializer
            ' Unlike GetForgotPassword, an exception here is only serialized and returned, with no
            ' response log or WriteLog entry.
            strResponse = objSerializer.Serialize(ToDictionary(objData.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Return strResponse
        End Try
    End Function

End Class
