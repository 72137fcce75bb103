' Implements four operations of the SmartService contract that share one request pipeline. Each
' masks sensitive arguments, builds a request string with Preparereqrespstring, logs it as a REQ
' row, validates the admin credentials and IMEI with Checkvalidadmin_imei, and then calls one
' back-end routine on obj with arguments passed through obj1.Decode. The resulting DataSet goes
' through ToDictionary and JavaScriptSerializer to become the JSON reply. The REQ row's KMR_Slno
' is reused to log a RES row flagged Y on success and N otherwise, and WriteLog is called only on
' the N paths. Working values live in class-level fields (methodname, responsestring, dsreq,
' encDataset, respDataset, serialize, response), so each catch block can read what its try block
' reached.
Imports System.Web.HttpContext
Imports System.Web
Imports System.ServiceModel.Activation
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Cryptography
Imports System.ServiceModel
Imports DotNetIntegrationKit
Imports System.Configuration
Imports System.Web.Services
Imports System.Web.Script.Serialization
Imports System.Data.SqlClient
Imports Newtonsoft.Json


Partial Public Class SmartService
    Implements ISmartService

#Region "K-VINE new code"


    ''' <summary>
    ''' Passes an investor's decoded IFSC, account number, mobile number, PAN, name, user id, fund
    ''' and custom fund to obj.Ktrack_Pennydrop, together with the KMR_Slno of this call's REQ log
    ''' row. Returns a JSON string, or Nothing when the prepared request string is empty.
    ''' </summary>
    Public Function Ktrack_PennyDrop(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal IFSC As String, ByVal AccountNo As String, ByVal MobileNo As String, ByVal PAN As String, ByVal InvestorName As String, ByVal UserId As String, ByVal Fund As String, ByVal CustomFund As String) As String Implements ISmartService.Ktrack_PennyDrop
        Try
            Dim param As String()
            ' Order matters: Checkvalidadmin_imei reads values by position against the name list
            ' below, and index 1 (Adminpassword) is the slot masked for logging.
            param = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, IFSC, AccountNo, MobileNo, PAN, InvestorName, UserId, Fund, CustomFund}
            ' Comma-separated names that match param position by position; both
            ' Preparereqrespstring and Checkvalidadmin_imei receive it alongside the values.
            Dim val As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, IFSC, AccountNo, MobileNo, PAN, InvestorName, UserId, Fund, CustomFund"
            methodname = "Ktrack_PennyDrop"

            ' Only the logged text is masked; param itself stays intact for validation. For
            ' example, {"admin","secret",...} is logged as {"admin","*****",...}.
            responsestring = Preparereqrespstring(methodname, MaskLogParams(param, 1), val)

            ' The REQ row must be written first, because its first table's first row carries the
            ' KMR_Slno that the back-end call and every RES row below reuse.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            ' When the prepared string is empty, no branch runs and control falls through to the
            ' final Return Nothing.
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(param, val)
                ' Validation passes only when row 0 has Error_Code "500" together with
                ' Error_Message exactly "Sucess". Any other pair sends the validation DataSet back
                ' as the reply. An empty table makes Rows(0) throw, which lands in the catch.
                If ds.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then

                    encDataset = obj.Ktrack_Pennydrop(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(IFSC), obj1.Decode(AccountNo), obj1.Decode(MobileNo), obj1.Decode(PAN), obj1.Decode(InvestorName), obj1.Decode(UserId), obj1.Decode(Fund), obj1.Decode(CustomFund))
                    ' A result counts as usable only with more than one table, with table 0 row 0
                    ' carrying the status. With one table or none, the result is still serialized
                    ' and returned but logged with flag N.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Success path: the RES row is flagged Y and nothing is written
                            ' through WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    ' Validation failure: the reply serializes ds, so the caller sees
                    ' Checkvalidadmin_imei's own code and message.
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' Every exception, including a missing table or row in any DataSet above, becomes the
            ' Code0115 error with ex.Message as its text.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' Logging is guarded separately because dsreq or the log call itself may be what
            ' failed. The inner catch absorbs that so the error reply still goes out.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
        ' Reached only when responsestring is empty.
        Return Nothing
    End Function
    ''' <summary>
    ''' Runs the shared pipeline for obj.fn_pancheckAotm, which receives only the decoded fund, PAN
    ''' and account number. Unlike Ktrack_PennyDrop, no KMR_Slno is passed to the back end.
    ''' </summary>
    Public Function CheckPANAotm(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String, ByVal uid As String, ByVal customfund As String, ByVal acno As String) As String Implements ISmartService.CheckPANAotm


        Try
            Dim param As String() = {Adminusername, Adminpassword, IMEI, OS,
                                     APKVer, Fund, PAN, uid, customfund, acno}
            ' Ten names, matching the ten values in param in the same order; adding a parameter
            ' means updating both.
            Const val As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN, uid, customfund,acno"
            methodname = "CheckPANAotm"

            ' Only index 1 (Adminpassword) is masked here; PAN and the account number appear in
            ' the logged text as received.
            responsestring = Preparereqrespstring(methodname, MaskLogParams(param, 1), val)

            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(param, val)
                If ds.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then
                    ' Each argument is decoded before the call. An exception from Decode or from
                    ' the back end goes to the catch as a Code0115 reply.
                    encDataset = obj.fn_pancheckAotm(obj1.Decode(Fund), obj1.Decode(PAN), obj1.Decode(acno))
                    ' Same rule as the other methods: more than one table is needed, and row 0 of
                    ' table 0 must have Error_Code "0" for a Y-flagged result.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer

                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    ' Validation failure returns the check's own DataSet as JSON, logged with flag
                    ' N.
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' Builds the Code0115 reply from the exception message before attempting to log it.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Runs the shared pipeline for obj.fn_getuserinfononlogin. That call receives the decoded
    ''' fund, account number and PAN in that order, so the account number comes before PAN, the
    ''' reverse of this method's parameter list.
    ''' </summary>
    Public Function GetuserinfoNonlogin(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String, ByVal uid As String, ByVal customfund As String, ByVal Acno As String) As String Implements ISmartService.GetuserinfoNonlogin
        Try
            Dim param As String() = {Adminusername, Adminpassword, IMEI, OS,
                                     APKVer, Fund, PAN, uid, customfund, Acno}
            Const val As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN, uid, customfund,Acno"
            ' The logged method name differs from the public one, so log entries for this
            ' operation appear under "Get_userinfo_nonlogin".
            methodname = "Get_userinfo_nonlogin"

            ' Masking covers index 1 only, so PAN and account number are logged as received.
            responsestring = Preparereqrespstring(methodname, MaskLogParams(param, 1), val)

            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(param, val)
                If ds.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then
                    encDataset = obj.fn_getuserinfononlogin(obj1.Decode(Fund), obj1.Decode(Acno), obj1.Decode(PAN))
                    ' Fewer than two tables is treated as a failure even if table 0 reports
                    ' success.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer

                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    ' The serialized ds carries the validation's Error_Code and Error_Message back
                    ' to the caller.
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' Any exception thrown above, including from Decode, ends here as a Code0115 reply.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Changes a password for a login reference. After validation, the old and new passwords are
    ''' decoded and each passed through obj1.EncryptString_Ktrackgo. obj.Fn_UpdatePassword_Ktrackgo
    ''' then receives them together with the REQ row's KMR_Slno, the decoded fund, login reference,
    ''' source IP and Errno.
    ''' </summary>
    Public Function PasswordUpdate_Ktrackgo(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal LoginRef As String, ByVal Oldpassword As String, ByVal Newpassword As String, ByVal FromIP As String, ByVal Errno As String) As String Implements ISmartService.PasswordUpdate_Ktrackgo

        Dim login As String = String.Empty
        Dim funddesc As String = String.Empty
        ' The REQ log row is held in local ds1 here rather than the shared dsreq field. If an
        ' exception occurs before logging, ds1 is still an empty DataSet, so Tables(0) throws in
        ' the catch and the inner catch absorbs it.
        Dim ds1 As New DataSet
        Try


            ' AppSettings returns Nothing for a missing key, so ToString then throws and the call
            ' goes straight to the Code0115 reply.
            Userdata = ConfigurationManager.AppSettings("username").ToString()
            pass = ConfigurationManager.AppSettings("password").ToString()


            Dim funddetailsparam() As String
            ' Positions 1, 7 and 8 are Adminpassword, Oldpassword and Newpassword. The name list
            ' below must keep the same order for validation to match.
            funddetailsparam = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, LoginRef, Oldpassword, Newpassword, FromIP, Errno}
            Dim val = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, LoginRef, Oldpassword, Newpassword, FromIP, Errno"
            methodname = "Password_Upd_New_Ktrackgo"

            ' All three secrets are masked in the logged text. A null or empty entry is left as it
            ' is, so an empty Oldpassword still logs as empty rather than as "*****".
            responsestring = Preparereqrespstring(methodname, MaskLogParams(funddetailsparam, 1, 7, 8), val)


            ds1 = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(funddetailsparam, val)
                If ds.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' Decoding happens before EncryptString_Ktrackgo, so the back end receives the
                    ' passwords in the form that method produces, never the raw argument strings.
                    encDataset = obj.Fn_UpdatePassword_Ktrackgo(ds1.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(LoginRef), obj1.EncryptString_Ktrackgo(obj1.Decode(Oldpassword)), obj1.EncryptString_Ktrackgo(obj1.Decode(Newpassword)), obj1.Decode(FromIP), obj1.Decode(Errno))
                    If encDataset.Tables.Count > 1 Then
                        ' Here, any status other than "0" takes the Else branch directly: the
                        ' result is returned, flagged N and written to WriteLog.
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer

                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, ds1.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")

                            Return response
                        Else
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, ds1.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' One table or none: the result is still returned to the caller, logged as
                        ' a failure.
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, ds1.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                        Return response

                    End If

                Else

                    serialize = New JavaScriptSerializer
                    ' When validation fails, the reply is built from error code 130 with a fixed
                    ' message rather than from ds, so the caller does not receive the validation
                    ' DataSet's own text.
                    response = serialize.Serialize(ToDictionary(obj.GetErrorcode(130, "The Userid/newpassword is empty")))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, ds1.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                    Return response

                End If
            Else
                ' Reached only when responsestring is empty; the reply serializes whatever the
                ' encDataset field holds at that point.
                serialize = New JavaScriptSerializer
                response = serialize.Serialize(ToDictionary(encDataset))
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, ds1.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                Return response
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' Every exception becomes the Code0115 reply carrying ex.Message.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' Uses ds1 rather than dsreq to find the REQ row's KMR_Slno for the failure log.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, ds1.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function

    ''' <summary>
    ''' Returns a copy of param in which each listed index holds "*****", leaving the caller's array
    ''' untouched so the real values still reach validation. Indexes at or beyond the array length,
    ''' and null or empty entries, are skipped. For example, a three-element array with positions 1
    ''' and 7 masks only index 1.
    ''' </summary>
    Private Shared Function MaskLogParams(ByVal param As String(), ByVal ParamArray positions As Integer()) As String()
        ' Clone gives a new array, so assigning elements of copy never changes param.
        Dim copy As String() = CType(param.Clone(), String())
        For Each i As Integer In positions
            If i < copy.Length AndAlso Not String.IsNullOrEmpty(copy(i)) Then
                copy(i) = "*****"
            End If
        Next
        ' The result always has the same length and order as param, so it still lines up with the
        ' caller's name list.
        Return copy
    End Function

#End Region

End Class
