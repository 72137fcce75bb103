Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Net.Mail
Imports System.Math
Imports System.Web
Imports System.Web.Security.AntiXss
Imports System.Net
Imports System.Text.UTF8Encoding
Imports System.Data
Imports System.Web.Services
Imports DotNetIntegrationKit
Imports System.Web.Script.Serialization

Partial Public Class SmartService
    Implements ISmartService

    Public Function Login_mobile_Ktrackgo(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal UserId As String, ByVal Password As String, ByVal TPin As String, ByVal SessionId As String, ByVal IpAddress As String, ByVal ErrNo As String) As String Implements ISmartService.Login_mobile_Ktrackgo

        ' Any exception from decoding, from reading a missing table or row, or from the downstream
        ' call lands in the Catch below, so the caller gets a JSON error and not a service fault.
        Try
            'Preparing request string to maintain request log
            Dim param() As String = {
                                     Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, UserId, Password, TPin, SessionId, IpAddress, ErrNo
                                     }
            ' The names are in the same order as param, and both go together to
            ' Preparereqrespstring and Checkvalidadmin_imei, so a new parameter must be added at
            ' the same position in each.
            Dim paramname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, UserId, Password, TPin, SessionId, IpAddress, ErrNo"
            ' methodname, responsestring, dsreq, encDataset, respDataset, serialize and response
            ' are not declared in this method. They are assigned here and read again in the Catch
            ' block, which relies on these assignments having run earlier in the same call.
            methodname = "Login_mobile_Ktrackgo"

            ' The request string built here is passed to every response log call. If it comes back
            ' empty, the If below is skipped and no Return runs, so the function ends and returns
            ' Nothing.
            responsestring = Preparereqrespstring(methodname, param, paramname)
            ' The "REQ" row created here supplies KMR_Slno, read from row 0 of dsreq. That serial
            ' goes to the business call and to every "RES" log call, so the request and its
            ' response share one serial.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")

            'Check Request string is not empty.
            If responsestring <> "" Then
                'Checking valid admin IMEI no.
                Dim ds As DataSet = Checkvalidadmin_imei(param, paramname)
                ' Both columns are read from the first row of the first table. A validation result
                ' with no rows throws here, and the Catch turns that into the Code0115 response.
                Dim validstring As String = ds.Tables(0).Rows(0)("Error_Code").ToString()
                Dim validstr1 As String = ds.Tables(0).Rows(0)("Error_Message").ToString()

                'Valid admin calling function
                If validstring = "500" And validstr1 = "Sucess" Then

                    ' Only the password is decoded before the loop. param still holds the caller's
                    ' undecoded Password, because reassigning the parameter variable does not
                    ' change the array element built above.
                    Password = obj1.Decode(Password)
                    Dim dt As String = Nothing
                    Dim inputText As String = String.Empty
                    Dim sOriginal As String = Nothing
                    Dim encrText As String = Nothing
                    Dim oAes As String = Nothing
                    ' cnt is a Short, so a decoded password longer than 32767 characters overflows
                    ' the loop limit, and the Catch returns the Code0115 response.
                    Dim cnt As Short = 0

                    sOriginal = ""
                    dt = ""

                    ' Each character whose Asc code is below 127 is shifted up by 127, and every
                    ' other character is kept. For example "a" (97) becomes Chr(224), while a
                    ' character with code 127 or above passes through unchanged. An empty password
                    ' skips the loop and stays an empty string.
                    For cnt = 1 To Len(Password)
                        If Asc(Mid(Password, cnt, 1)) < 127 Then
                            ' The Integer sum is stored in the String encrText by implicit
                            ' conversion, and CInt below turns it back into a number for Chr. The
                            ' largest shifted code is 126 + 127 = 253.
                            encrText = Asc(Mid(Password, cnt, 1)) + 127
                        Else
                            encrText = Asc(Mid(Password, cnt, 1))
                        End If
                        sOriginal = sOriginal & Chr(CInt(encrText))
                    Next
                    ' obj.Login_mobile_Ktrackgo receives the shifted string as the password, not
                    ' the decoded one.
                    Password = sOriginal
                    ' Fund, UserId, TPin, SessionId, IpAddress and ErrNo are decoded one by one
                    ' here. The admin fields, IMEI, OS and APKVer are used only by the validation
                    ' step above.
                    encDataset = obj.Login_mobile_Ktrackgo(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(UserId), Password, obj1.Decode(TPin), obj1.Decode(SessionId), obj1.Decode(IpAddress), obj1.Decode(ErrNo))

                    ' A result with two or more tables is read as a full reply whose first table
                    ' carries Error_Code. A result with one table or none falls to the Else below
                    ' and is logged as a failure.
                    If encDataset.Tables.Count > 1 Then

                        ' Error_Code "0" is the only success case. It is logged with "Y" and is
                        ' not sent to WriteLog.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(Me.ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(Me.ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            ' WriteLog gets the serial from the response log row rather than the
                            ' request row, along with the JSON sent back and the request string.
                            Me.WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(Me.ToDictionary(encDataset))
                        ' A reply with fewer than two tables is logged the same way as a non-zero
                        ' Error_Code: flagged "N" and written through WriteLog.
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        Me.WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' When admin validation fails, the validation dataset itself is serialized, so
                    ' the client sees Checkvalidadmin_imei's Error_Code and Error_Message and no
                    ' login is attempted.
                    response = serialize.Serialize(Me.ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    Me.WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' obj.GetErrorcode wraps the exception message under Errorcode.Code0115. The response
            ' is built before logging is tried, so it exists even if logging throws.
            response = serialize.Serialize(Me.ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                Me.WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            ' The same Code0115 JSON is returned whether or not the response was logged.
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Checks an account number for a fund. After the same request logging and admin validation as
    ''' the login method, it passes the request serial with the decoded Fund and Acno to
    ''' obj.ValidAcnoCheck_Ktrackgo and returns the result as JSON. Every response is logged, and
    ''' non-success responses also go to WriteLog.
    ''' </summary>
    Public Function ValidAcnoCheck_Ktrackgo(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String) As String Implements ISmartService.ValidAcnoCheck_Ktrackgo

        Try
            'Preparing request string to maintain request log
            Dim param() As String = {
                                     Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno
                                     }
            ' The order matches param, with Acno last in both.
            Dim paramname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno"
            methodname = "ValidAcnoCheck_Ktrackgo"

            responsestring = Preparereqrespstring(methodname, param, paramname)
            ' The request log uses the decoded Fundparam, not this method's Fund argument.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")

            'Check Request string is not empty.
            If responsestring <> "" Then
                'Checking valid admin IMEI no.
                Dim ds As DataSet = Checkvalidadmin_imei(param, paramname)
                ' An empty validation dataset throws here, and the caller then receives the
                ' Code0115 JSON.
                Dim validstring As String = ds.Tables(0).Rows(0)("Error_Code").ToString()
                Dim validstr1 As String = ds.Tables(0).Rows(0)("Error_Message").ToString()

                'Valid admin calling function
                If validstring = "500" And validstr1 = "Sucess" Then
                    ' No password transform applies here. Only Fund and Acno are decoded and
                    ' passed, together with the request serial from dsreq.
                    encDataset = obj.ValidAcnoCheck_Ktrackgo(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(Acno))

                    ' Fewer than two tables skips the Error_Code check entirely, and the result is
                    ' always flagged "N".
                    If encDataset.Tables.Count > 1 Then

                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(Me.ToDictionary(encDataset))
                            ' Only this branch flags the response log "Y" and skips WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(Me.ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            ' Non-zero codes from the account check are logged and also written
                            ' with the response serial.
                            Me.WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(Me.ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        Me.WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' The client gets the admin check's code and message instead of any account
                    ' result.
                    response = serialize.Serialize(Me.ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    Me.WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' A failure anywhere above, including a missing KMR_Slno column, becomes this Code0115
            ' response.
            response = serialize.Serialize(Me.ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                Me.WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Passes the decoded Fund and Acno, with the request serial, to
    ''' obj.Getmobilenobyfolio_Ktrackgo after the same request logging and admin check. It returns
    ''' that dataset serialized to JSON, flagging the response log "Y" only when the first table's
    ''' Error_Code is "0".
    ''' </summary>
    Public Function Getmobilenobyfolio_Ktrackgo(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String) As String Implements ISmartService.Getmobilenobyfolio_Ktrackgo

        Try
            'Preparing request string to maintain request log
            Dim param() As String = {
                                     Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno
                                     }
            Dim paramname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno"
            methodname = "Getmobilenobyfolio_Ktrackgo"

            ' An empty request string skips every branch below, and the function returns Nothing.
            responsestring = Preparereqrespstring(methodname, param, paramname)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")

            'Check Request string is not empty.
            If responsestring <> "" Then
                'Checking valid admin IMEI no.
                Dim ds As DataSet = Checkvalidadmin_imei(param, paramname)
                ' Error_Code and Error_Message from the first validation row must both match
                ' exactly for the lookup to run.
                Dim validstring As String = ds.Tables(0).Rows(0)("Error_Code").ToString()
                Dim validstr1 As String = ds.Tables(0).Rows(0)("Error_Message").ToString()

                'Valid admin calling function
                If validstring = "500" And validstr1 = "Sucess" Then
                    ' Acno is decoded the same way as in ValidAcnoCheck_Ktrackgo, but the result
                    ' comes from a different obj member.
                    encDataset = obj.Getmobilenobyfolio_Ktrackgo(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(Acno))

                    ' A one-table reply, such as an error-only dataset, takes the Else path and is
                    ' always logged as a failure.
                    If encDataset.Tables.Count > 1 Then

                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(Me.ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(Me.ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            Me.WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(Me.ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        Me.WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' Returns the rejection from Checkvalidadmin_imei unchanged, serialized to
                    ' JSON.
                    response = serialize.Serialize(Me.ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    Me.WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(Me.ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' The request serial from dsreq links this failure record to the logged request.
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                Me.WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Passes the decoded UserId and CustomFund, with the request serial, to
    ''' obj.Ktrack_registration_Customfund once the admin and device pass Checkvalidadmin_imei. It
    ''' returns the result as JSON. Request and response logging follow the same pattern as the
    ''' other methods here.
    ''' </summary>
    Public Function Ktrack_registration_Customfund(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal UserId As String, ByVal CustomFund As String) As String Implements ISmartService.Ktrack_registration_Customfund

        Try
            'Preparing request string to maintain request log
            Dim param() As String = {
                                     Adminusername, Adminpassword, IMEI, OS, APKVer, UserId, CustomFund
                                     }
            ' This method takes no Fund argument, so the request log below still depends on
            ' Fundparam alone.
            Dim paramname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, UserId, CustomFund"
            methodname = "Ktrack_registration_Customfund"

            responsestring = Preparereqrespstring(methodname, param, paramname)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")

            'Check Request string is not empty.
            If responsestring <> "" Then
                'Checking valid admin IMEI no.
                Dim ds As DataSet = Checkvalidadmin_imei(param, paramname)
                Dim validstring As String = ds.Tables(0).Rows(0)("Error_Code").ToString()
                Dim validstr1 As String = ds.Tables(0).Rows(0)("Error_Message").ToString()

                'Valid admin calling function
                If validstring = "500" And validstr1 = "Sucess" Then
                    ' UserId and CustomFund are the only caller fields decoded for the business
                    ' call. The others serve validation and logging.
                    encDataset = obj.Ktrack_registration_Customfund(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(UserId), obj1.Decode(CustomFund))

                    If encDataset.Tables.Count > 1 Then

                        ' "0" in the first table's Error_Code marks a completed registration, and
                        ' only that case is logged with "Y".
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(Me.ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(Me.ToDictionary(encDataset))
                            ' Any other code is logged with "N" and recorded through WriteLog
                            ' using the new response serial.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            Me.WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(Me.ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        Me.WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' A rejected admin or device returns the validation dataset, so no
                    ' registration is attempted.
                    response = serialize.Serialize(Me.ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    Me.WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Even when the registration call itself throws, the caller receives this serialized
            ' Code0115 error.
            response = serialize.Serialize(Me.ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                Me.WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
End Class
