Imports Microsoft.VisualBasic
Imports System.Net.Mail
Imports System.Data
Imports System.ServiceModel.Description
Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Activation
Imports System.Security.Cryptography
Imports System.Web.HttpContext
Imports System.Web
Imports System.Linq
Imports System.Xml.XPath
Imports System.Web.Script.Serialization

Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' Relays an OTP request for an email and mobile pair to obj.SendOTP_EmailandMob and returns
    ''' the backend DataSet as a JSON string. Failures are returned as serialized JSON rather than
    ''' thrown. Each path that returns writes a "RES" log row tied to the "REQ" row created at the
    ''' start.
    ''' </summary>
    Public Function SendOTP_EmailandMob(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Email As String, ByVal Mobile As String, ByVal OTP As String, ByVal CustomFund As String, ByVal ModuleName As String, ByVal UserId As String, ByVal AutoRead As String) As String Implements ISmartService.SendOTP_EmailandMob
        Try
            ' arrstr holds the raw, still-encoded arguments, and arrstr1 names them in the same
            ' order. Preparereqrespstring and Checkvalidadmin_imei both take this pair, so adding
            ' or reordering a parameter means editing both lines together.
            Dim arrstr() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Email, Mobile, OTP, CustomFund, ModuleName, UserId, AutoRead}
            Dim arrstr1 As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Email, Mobile, OTP, CustomFund, ModuleName, UserId, AutoRead"
            ' methodname, responsestring, dsreq, encDataset, respDataset, serialize and response
            ' are not declared in this method. They are shared members of SmartService that each
            ' service method overwrites, and the catch block reads whatever they hold when the
            ' failure happens.
            methodname = "SendOTP_EmailandMob"
            responsestring = Preparereqrespstring(methodname, arrstr, arrstr1)
            ' The request is logged first, with type "REQ" and flag "Y". Row 0 of the returned
            ' DataSet supplies KMR_Slno, which the backend call and every later "RES" log call use
            ' to link the reply to this request.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            ' When responsestring is empty, no branch runs and the function reaches End Function
            ' without a Return, so the caller receives Nothing instead of a JSON string.
            If (responsestring <> "") Then
                Dim dschk As DataSet = Checkvalidadmin_imei(arrstr, arrstr1)
                ' Validation passes only when Error_Code is "500" and Error_Message is exactly
                ' "Sucess". VB And evaluates both sides. An empty first table makes Rows(0) throw,
                ' which ends in the catch with a Code0115 reply.
                If dschk.Tables(0).Rows(0)("Error_Code").ToString = "500" And dschk.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' Each client argument is run through obj1.Decode before the backend call,
                    ' while arrstr and the logs keep the encoded form. The request's KMR_Slno goes
                    ' first so the backend can tie its work to the log row.
                    encDataset = obj.SendOTP_EmailandMob(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Email), obj1.Decode(Mobile), obj1.Decode(OTP), obj1.Decode(CustomFund), obj1.Decode(ModuleName), obj1.Decode(UserId), obj1.Decode(AutoRead))
                    ' A reply with a single table is treated as a failure even if its Error_Code
                    ' is "0". The Else branch serializes it unchanged and logs it with "N".
                    If (encDataset.Tables.Count > 1) Then
                        ' On Error_Code "0", the response row is flagged "Y" and WriteLog is not
                        ' called. Only the failing paths also write through WriteLog.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            ' WriteLog gets the serial number of the response log row, the JSON
                            ' sent back, the current time as text, the method name and the request
                            ' string. Together these let a failed call be matched to both log
                            ' rows.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' An empty or single-table backend reply is still sent to the client as
                        ' serialized JSON, so callers must check its content rather than expect an
                        ' exception.
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    ' The validation DataSet itself is serialized, so the client sees the admin
                    ' and IMEI check's own code and message instead of a backend result.
                    response = serialize.Serialize(ToDictionary(dschk))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' Any exception above, such as a missing column, an empty table or a failed Decode,
            ' becomes a Code0115 error built from ex.Message.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' Logging is wrapped in its own Try because dsreq may be Nothing or stale when the
            ' exception came before or from the request log call.
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Saves a transaction rating and comment through obj.TrxnRatingSave. It follows the same steps
    ''' as SendOTP_EmailandMob: log the request, validate admin and IMEI, call the backend,
    ''' serialize, then log the response.
    ''' </summary>
    Public Function KtrackTrxnRatingSave(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal UserId As String, ByVal Name As String, ByVal Mobile As String, ByVal Rating As String, ByVal Comment As String, ByVal Version As String, ByVal RedirectionFlag As String) As String Implements ISmartService.KtrackTrxnRatingSave
        Try
            Dim arrstr() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, UserId, Name, Mobile, Rating, Comment, Version, RedirectionFlag}
            Dim arrstr1 As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, UserId, Name, Mobile, Rating, Comment, Version, RedirectionFlag"
            methodname = "KtrackTrxnRatingSave"
            responsestring = Preparereqrespstring(methodname, arrstr, arrstr1)
            ' The KMR_Slno from this "REQ" row is the only link between the request log, the
            ' backend save and the response log. Reordering these calls would break that link.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If (responsestring <> "") Then
                Dim dschk As DataSet = Checkvalidadmin_imei(arrstr, arrstr1)
                If dschk.Tables(0).Rows(0)("Error_Code").ToString = "500" And dschk.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' IMEI and OS are checked by Checkvalidadmin_imei and are also decoded and
                    ' forwarded to the backend. The argument order differs from the parameter
                    ' order: IMEI comes after Comment, and OS after Version.
                    encDataset = obj.TrxnRatingSave(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(UserId), obj1.Decode(Name), obj1.Decode(Mobile), obj1.Decode(Rating), obj1.Decode(Comment), obj1.Decode(IMEI), obj1.Decode(Version), obj1.Decode(OS), obj1.Decode(RedirectionFlag))
                    ' The same rule applies here: the reply needs at least two tables before its
                    ' status row is trusted as a success.
                    If (encDataset.Tables.Count > 1) Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    ' A failed admin or IMEI check stops the save entirely; TrxnRatingSave is
                    ' never called on this branch.
                    response = serialize.Serialize(ToDictionary(dschk))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' Errorcode.Code0115 is the single code used for every exception in these methods; the
            ' exception text is what tells the cases apart.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Saves a redemption limit for a folio through obj.KtrackRedLmtSave. Line breaks are first
    ''' stripped from Fund, Acno, Limit, Pan and UserId, and then the same log, validate, call and
    ''' serialize sequence follows.
    ''' </summary>
    Public Function KtrackRedLimitSave(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String, ByVal Limit As String, ByVal Pan As String, ByVal UserId As String) As String Implements ISmartService.KtrackRedLimitSave
        Try
            ' In VB, comparing a String to Nothing with = is also true for "", so empty values
            ' skip the cleanup just as null ones do.
            If Not (Fund = Nothing) Then
                ' The cleanup runs only when a line feed is present, and then it removes both CR
                ' and LF. For example, "12\r\n34" becomes "1234", but a value holding only a CR
                ' and no LF stays unchanged.
                If Fund.Contains(ControlChars.Lf) Then
                    Fund = Fund.Replace(ControlChars.Cr, "").Replace(ControlChars.Lf, "")
                End If
            End If
            If Not (Acno = Nothing) Then
                If Acno.Contains(ControlChars.Lf) Then
                    Acno = Acno.Replace(ControlChars.Cr, "").Replace(ControlChars.Lf, "")
                End If
            End If
            If Not (Limit = Nothing) Then
                If Limit.Contains(ControlChars.Lf) Then
                    Limit = Limit.Replace(ControlChars.Cr, "").Replace(ControlChars.Lf, "")
                End If
            End If
            If Not (Pan = Nothing) Then
                If Pan.Contains(ControlChars.Lf) Then
                    Pan = Pan.Replace(ControlChars.Cr, "").Replace(ControlChars.Lf, "")
                End If
            End If
            If Not (UserId = Nothing) Then
                If UserId.Contains(ControlChars.Lf) Then
                    UserId = UserId.Replace(ControlChars.Cr, "").Replace(ControlChars.Lf, "")
                End If
            End If
            ' The array is built after the cleanup, so validation, the request log and the backend
            ' all see the stripped values. Adminusername, Adminpassword, IMEI, OS and APKVer are
            ' not cleaned.
            Dim arrstr() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno, Limit, Pan, UserId}
            Dim arrstr1 As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno, Limit, Pan, UserId"
            ' The logged method name is "KtrackRedLmtSave", not the public method name, so log
            ' searches for this endpoint must use this spelling.
            methodname = "KtrackRedLmtSave"
            responsestring = Preparereqrespstring(methodname, arrstr, arrstr1)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If (responsestring <> "") Then
                Dim dschk As DataSet = Checkvalidadmin_imei(arrstr, arrstr1)
                If dschk.Tables(0).Rows(0)("Error_Code").ToString = "500" And dschk.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' Only the five cleaned data fields and KMR_Slno reach the backend. The admin
                    ' credentials, IMEI, OS and APKVer are used only for validation and logging.
                    encDataset = obj.KtrackRedLmtSave(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(Acno), obj1.Decode(Limit), obj1.Decode(Pan), obj1.Decode(UserId))
                    If (encDataset.Tables.Count > 1) Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(dschk))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Logs the request under a fixed fund value of "test" instead of Fundparam, runs the admin and
    ''' IMEI check, and then returns obj.TestMail's string directly. On success it writes no "RES"
    ''' log row and makes no WriteLog entry.
    ''' </summary>
    Public Function testmail(ByVal email As String, ByVal content As String, ByVal credential As String) As String Implements ISmartService.testmail
        Try
            Dim testFund As String = "test"
            Dim arrstr() As String = {email, content}
            Dim arrstr1 As String = "email, content"
            methodname = "testmail"
            responsestring = Preparereqrespstring(methodname, arrstr, arrstr1)
            ' The fixed "test" value goes through obj1.Decode just as Fundparam does in the other
            ' methods, so the logging call receives the decoded form.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(testFund), responsestring, "", "", "REQ", "Y")
            Dim dschk As DataSet = Checkvalidadmin_imei(arrstr, arrstr1)
            ' email, content and credential are passed to TestMail as received, without
            ' obj1.Decode. credential is also left out of arrstr, so it is neither validated nor
            ' logged.
            Return obj.TestMail(email, content, credential)
        Catch ex As Exception
            ' testFund is declared again because the variable from the Try block is out of scope
            ' inside Catch.
            Dim testFund As String = "test"
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(testFund), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Fetches investor details for a fund and account number through obj.investordetails. It uses
    ''' the same request logging, admin and IMEI validation, two-table success rule and response
    ''' logging as the methods above.
    ''' </summary>
    Public Function Ktrack_Invdetailsbyfolio(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String) As String Implements ISmartService.Ktrack_Invdetailsbyfolio
        Try
            Dim arrstr() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno}
            Dim arrstr1 As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund,Acno"
            methodname = "Ktrack_Invdetailsbyfolio"
            responsestring = Preparereqrespstring(methodname, arrstr, arrstr1)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If (responsestring <> "") Then
                Dim dschk As DataSet = Checkvalidadmin_imei(arrstr, arrstr1)
                If dschk.Tables(0).Rows(0)("Error_Code").ToString = "500" And dschk.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' Fund and Acno are decoded only here. The validation step and the request log
                    ' work on their encoded forms.
                    encDataset = obj.investordetails(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(Acno))
                    If (encDataset.Tables.Count > 1) Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(dschk))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                    ' Like every non-exception path, this return happens only after both the
                    ' response log row and the WriteLog entry are written, so a failure in either
                    ' turns the reply into a Code0115 error.
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            ' The catch returns JSON even when logging fails, so the caller always gets a string
            ' once an exception has been raised.
            Return response
        End Try
    End Function
End Class
