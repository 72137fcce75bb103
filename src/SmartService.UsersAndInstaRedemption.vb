' Five operations share one request pipeline, each packing its raw arguments into reqarr with
' matching names in reqparam, building a request string with Preparereqrespstring and logging it
' as "REQ" first. Checkvalidadmin_imei then checks the admin login and IMEI. Only Error_Code "500"
' with Error_Message "Sucess" lets an operation decode its own arguments with obj1.Decode and call
' its data method on obj. The returned DataSet becomes JSON through ToDictionary and
' JavaScriptSerializer and is logged as "RES" against the request's KMR_Slno. methodname,
' responsestring, dsreq, encDataset, respDataset, serialize and response are class members that
' each call sets before reading.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.HttpContext
Imports System.Web.Script.Serialization
Imports System.Web.Security.AntiXss
Partial Public Class SmartService
    Implements ISmartService
    ''' <summary>
    ''' Records whether a user accepts migration under a fund, with the decoding depth of Userid and
    ''' Acceptflag chosen by the caller's OS; any exception becomes a Code0115 error response
    ''' instead of leaving the method.
    ''' </summary>
    Public Function UserMigrationSave(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, Userid As String, Acceptflag As String) As String Implements ISmartService.UserMigrationSave
        Try
            ' The names in reqparam follow the same order as the values in reqarr, and the two are
            ' always passed together to Preparereqrespstring and Checkvalidadmin_imei.
            Dim reqarr() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Userid, Acceptflag}
            Dim reqparam As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Userid, Acceptflag"
            methodname = "UserMigrationSave"
            responsestring = Preparereqrespstring(methodname, reqarr, reqparam)
            ' The request is logged before validation so that every later "RES" entry can point at
            ' this row's KMR_Slno; each response path below reads dsreq row 0 for that key.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            Dim KBConstr As String = TamperProofStringDecode(pass, "KBCONSTR")
            ' With an empty request string no branch returns, so the function runs to its end and
            ' returns Nothing with no response logged.
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(reqarr, reqparam)
                ' Both conditions must hold; a check result with code "500" but any other message,
                ' or a different code, is serialized back to the caller as the failure response.
                ' Because And does not short-circuit, both cells are read even when the first
                ' comparison fails.
                If (ds.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess") Then
                    ' OS is decoded and upper-cased before comparing, so a value that decodes to
                    ' "android" or "Android" takes this branch, and Userid and Acceptflag are
                    ' decoded twice on it.
                    If obj1.Decode(OS).Toupper = "ANDROID" Then
                        Userid = obj1.Decode(obj1.Decode(Userid))
                        Acceptflag = obj1.Decode(obj1.Decode(Acceptflag))
                    End If
                    ' iOS values are decoded once; for an OS that decodes to neither name, Userid
                    ' and Acceptflag reach fn_Usermigrationsave still encoded, while Fund is
                    ' always decoded once in the call itself.
                    If obj1.Decode(OS).Toupper = "IOS" Then
                        Userid = obj1.Decode(Userid)
                        Acceptflag = obj1.Decode(Acceptflag)
                    End If
                    encDataset = obj.fn_Usermigrationsave(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(Fund), Userid, Acceptflag)
                    ' A result with more than one table is read as status plus data, and its first
                    ' table's row 0 decides between success and failure.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Success is logged with "Y" and, unlike every other path, skips
                            ' WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            ' WriteLog takes the KMR_Slno of the response log row rather than the
                            ' request row, together with the JSON response, the current time and
                            ' the request string.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' Here the validation DataSet itself is serialized, so the caller sees the
                    ' check's own code and message.
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' The exception message is wrapped by GetErrorcode with Code0115, so every failure in
            ' this method returns the same error code shape.
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' If the exception came before dsreq was set, or dsreq has no row, reading
                ' KMR_Slno fails here as well, which is why this logging has its own Try.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Creates a user under a distributor code from the caller's details. With no Try block, any
    ''' exception from validation, the data call or logging propagates to the caller.
    ''' </summary>
    Public Function DistributorAddUser(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Username As String, Fullname As String, Add1 As String, Add2 As String, City As String, Emailid As String, Password As String, tpin As String, DistCode As String) As String Implements ISmartService.DistributorAddUser
        Dim reqarr() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Username, Fullname, Add1, Add2, City, Emailid, Password, tpin, DistCode}
        Dim reqparam As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Username, Fullname, Add1, Add2,City,Emailid,Password,tpin, DistCode"
        methodname = "DistributorAddUser"
        responsestring = Preparereqrespstring(methodname, reqarr, reqparam)
        dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
        Dim KBConstr As String = TamperProofStringDecode(pass, "KBCONSTR")
        If responsestring <> "" Then
            Dim ds As DataSet = Checkvalidadmin_imei(reqarr, reqparam)
            If (ds.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess") Then
                ' Only the password goes through GetConvertedLogin after decoding; every other
                ' field is passed to fn_DistributorAddUser just decoded once.
                Dim newpass As String = GetConvertedLogin(obj1.Decode(Password))
                ' The argument order here must match fn_DistributorAddUser, with the request's
                ' KMR_Slno first and the converted password between Emailid and tpin.
                encDataset = obj.fn_DistributorAddUser(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(Username), obj1.Decode(Fullname), obj1.Decode(Add1), obj1.Decode(Add2), obj1.Decode(City), obj1.Decode(Emailid), newpass, obj1.Decode(tpin), obj1.Decode(DistCode))
                ' When one table or none comes back, the dataset is serialized as it is and
                ' logged with "N".
                If encDataset.Tables.Count > 1 Then
                    If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                        Return response
                    ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(encDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            Else
                ' A failed admin or IMEI check returns the check's DataSet, and
                ' fn_DistributorAddUser is never called.
                serialize = New JavaScriptSerializer
                response = serialize.Serialize(ToDictionary(ds))
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                Return response
            End If
        End If
    End Function
    ''' <summary>
    ''' Registers a user against funds and a distributor code. It logs under methodname
    ''' "DistributorAddUser", so its log entries carry the same name as DistributorAddUser. It has
    ''' no Try block either, so exceptions reach the caller.
    ''' </summary>
    Public Function DistributorAddUserReg(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Username As String, funds As String, distCode As String, tpin As String) As String Implements ISmartService.DistributorAddUserReg
        Dim reqarr() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Username, funds, distCode, tpin}
        Dim reqparam As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Username, funds, distCode, tpin"
        methodname = "DistributorAddUser"
        responsestring = Preparereqrespstring(methodname, reqarr, reqparam)
        dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
        Dim KBConstr As String = TamperProofStringDecode(pass, "KBCONSTR")
        If responsestring <> "" Then
            Dim ds As DataSet = Checkvalidadmin_imei(reqarr, reqparam)
            If (ds.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess") Then
                ' Username, funds, distCode and tpin are each decoded once and passed after the
                ' request's KMR_Slno.
                encDataset = obj.fn_DistributorAddUserReg(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(Username), obj1.Decode(funds), obj1.Decode(distCode), obj1.Decode(tpin))
                If encDataset.Tables.Count > 1 Then
                    If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                        Return response
                    ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(encDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            Else
                serialize = New JavaScriptSerializer
                response = serialize.Serialize(ToDictionary(ds))
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                Return response
            End If
        End If
    End Function
    ''' <summary>
    ''' Looks up insta redemption data for a folio under a fund. scheme and pln are optional and
    ''' default to an empty string, and errors are turned into a Code0115 response as in
    ''' UserMigrationSave.
    ''' </summary>
    Public Function InstaRedemption(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, FolioNo As String, EligibleFlag As String, Output As String, Optional scheme As String = "", Optional pln As String = "") As String Implements ISmartService.InstaRedemption
        Dim reqarr() As String
        Dim reqparam As String
        Try
            ' scheme and pln sit between FolioNo and EligibleFlag in reqarr and reqparam, even
            ' though they are the last parameters of the method.
            reqarr = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, FolioNo, scheme, pln, EligibleFlag, Output}
            reqparam = "Adminusername, Adminpassword, IMEI, OS, APKVer,Fund,FolioNo, scheme,pln, EligibleFlag, Output"
            methodname = "InstaRedemption"
            responsestring = Preparereqrespstring(methodname, reqarr, reqparam)
            ' Unlike the other operations, this one passes no KMR_Slno to its data method; the
            ' request row is used only for the response logging below.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(reqarr, reqparam)
                If (ds.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess") Then
                    ' Convert.ToString turns Nothing into an empty string, so both an omitted and
                    ' a Nothing scheme skip decoding and are passed on as they came.
                    If Not Convert.ToString(scheme) = "" Then
                        scheme = obj1.Decode(scheme)
                    Else
                        scheme = scheme
                    End If
                    ' pln follows the same rule as scheme: it is decoded only when it has content.
                    If Not Convert.ToString(pln) = "" Then
                        pln = obj1.Decode(pln)
                    Else
                        pln = pln
                    End If
                    ' Fund, FolioNo, EligibleFlag and Output are always decoded, while scheme and
                    ' pln arrive already decoded or empty from the checks above.
                    encDataset = obj.InstaRedemption_NEW(obj1.Decode(Fund), obj1.Decode(FolioNo), obj1.Decode(EligibleFlag), obj1.Decode(Output), scheme, pln)
                    If encDataset.Tables.Count > 1 Then
                        ' The EncryptionFlag cell is read from row 0 of the first table and kept
                        ' in the class member flag before the error code is checked. A missing
                        ' column throws here and ends in the Catch block.
                        flag = encDataset.Tables(0).Rows(0).Item("EncryptionFlag").ToString
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Fetches email and mobile data for a PAN, with ParamType and UpdateFlag passed through to the
    ''' data method. It is logged under methodname "GetEmailMobileData", not under its own name.
    ''' </summary>
    Public Function GetNCTMobilebyEmail(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Pan As String, ParamType As String, UpdateFlag As String) As String Implements ISmartService.GetNCTMobilebyEmail
        Dim reqarr() As String
        Dim reqparam As String
        Try
            reqarr = {Adminusername, Adminpassword, IMEI, OS, APKVer, Pan, ParamType, UpdateFlag}
            reqparam = "Adminusername, Adminpassword, IMEI, OS, APKVer,Pan, ParamType, UpdateFlag"
            methodname = "GetEmailMobileData"
            responsestring = Preparereqrespstring(methodname, reqarr, reqparam)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(reqarr, reqparam)
                If (ds.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess") Then
                    ' Pan, ParamType and UpdateFlag are decoded once each and follow the request's
                    ' KMR_Slno, which ties the data call to the logged request.
                    encDataset = obj.fnGetEmailMobileData(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(Pan), obj1.Decode(ParamType), obj1.Decode(UpdateFlag))
                    If encDataset.Tables.Count > 1 Then
                        ' As in InstaRedemption, the first table must carry an EncryptionFlag
                        ' column, because it is read before Error_Code on every result with more
                        ' than one table.
                        flag = encDataset.Tables(0).Rows(0).Item("EncryptionFlag").ToString
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' Every exception here, including one raised by the request logging or by
            ' Checkvalidadmin_imei returning no rows, yields the same Code0115 response with the
            ' exception message.
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
End Class
