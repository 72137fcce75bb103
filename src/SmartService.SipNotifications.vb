Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography
Imports System.Net
Imports Newtonsoft.Json

Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' Runs the stored procedure SET_Mailback_PortfolioDetailsnew with the eight decoded inputs and
    ''' returns its result sets as JSON. Unlike the other service methods, it does no admin or
    ''' device check and writes no request or response log.
    ''' </summary>
    Function InsertMailBackSOARequestByPanRpt_new(funds As String, pan As String, pswd As String, myIp As String, pagetype As String, emailid As String, fromdate As String, todate As String) As String Implements ISmartService.InsertMailBackSOARequestByPanRpt_new

        Dim pan1 As String = ""
        Dim message As String = ""
        Dim dsresp As New DataSet
        Dim sconfig, constring As String
        Try

            ' Every input arrives encoded and is decoded once here; the procedure receives only
            ' the decoded values.
            Dim fund1 As String = obj1.Decode(funds)
            Dim pan2 As String = obj1.Decode(pan)
            Dim email As String = obj1.Decode(emailid)
            Dim pswd1 As String = obj1.Decode(pswd)
            Dim ip1 As String = obj1.Decode(myIp)
            Dim pagetype1 As String = obj1.Decode(pagetype)
            Dim fromdate1 As String = obj1.Decode(fromdate)
            Dim todate1 As String = obj1.Decode(todate)
            ' The "mfdweb" app setting holds an encoded connection string, which
            ' TamperProofStringDecode turns into a usable one with the key "KBCONSTR". A missing
            ' setting throws on ToString and is returned as Code0115.
            sconfig = ConfigurationSettings.AppSettings("mfdweb").ToString()
            constring = TamperProofStringDecode(sconfig, "KBCONSTR")
            ' Using closes the connection on every exit, including the Return inside the block and
            ' any exception raised in it.
            Using sqlcon As New System.Data.SqlClient.SqlConnection(constring)
                Dim cmd = New System.Data.SqlClient.SqlCommand()
                cmd.Connection = sqlcon
                cmd.CommandText = "SET_Mailback_PortfolioDetailsnew"
                cmd.CommandType = System.Data.CommandType.StoredProcedure

                ' AddWithValue infers each SQL parameter type from the String value it receives,
                ' the date ranges included.
                cmd.Parameters.AddWithValue("@Fund", fund1)
                cmd.Parameters.AddWithValue("@PAN", pan2)
                cmd.Parameters.AddWithValue("@Emailid", email)
                cmd.Parameters.AddWithValue("@Password", pswd1)
                cmd.Parameters.AddWithValue("@IPAddress", ip1)
                cmd.Parameters.AddWithValue("@PageType", pagetype1)
                cmd.Parameters.AddWithValue("@fromdate", fromdate1)
                cmd.Parameters.AddWithValue("@todate", todate1)
                ' CommandTimeout is in seconds, so the procedure may run for up to 1000 seconds
                ' (about 16.7 minutes) before SqlClient gives up.
                cmd.CommandTimeout = 1000
                Dim dr As New System.Data.SqlClient.SqlDataAdapter
                ' The connection is opened here, so Fill leaves it open afterwards and the Using
                ' block is what closes it.
                sqlcon.Open()
                dr.SelectCommand = cmd
                ' Fill loads each result set the procedure returns into dsresp as its own table,
                ' and ToDictionary converts the whole DataSet for serialization.
                dr.Fill(dsresp)
                serialize = New JavaScriptSerializer()
                response = serialize.Serialize(ToDictionary(dsresp))
                Return response
            End Using
        Catch ex As Exception

            ' On failure the error JSON is returned without any logging call.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Return response
        End Try


    End Function
    ''' <summary>
    ''' Passes the decoded PAN to obj.GetSipFundDtlsForCurDay after logging the request and
    ''' validating the admin and device values. The result or error is returned as JSON.
    ''' </summary>
    Function GetSipFundDetailsToday(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Pan As String) As String Implements ISmartService.GetSipFundDetailsToday

        Try
            Dim inputs As String()
            Dim paramname As String
            ' New String(5) sets the upper bound, not the length, giving six slots for the six
            ' values. VB rejects an initializer whose count differs from the bound plus one, so
            ' the bound must change whenever a value is added.
            inputs = New String(5) {Adminusername, Adminpassword, IMEI, OS, APKVer, Pan}
            paramname = "Adminusername, Adminpassword, IMEI, OS, APKVer, Pan"
            methodname = "GetSipFundDetailsToday"
            responsestring = Preparereqrespstring(methodname, inputs, paramname)
            ' Unlike the cancellation methods, the log calls in these methods pass Fundparam
            ' through obj1.Decode first.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim adminvalid As DataSet
                adminvalid = Checkvalidadmin_imei(inputs, paramname)
                ' Both status values must match, "500" and "Sucess", before the backend is called.
                If adminvalid.Tables(0).Rows(0)("Error_Code").ToString() = "500" And adminvalid.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then


                    encDataset = obj.GetSipFundDtlsForCurDay(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(Pan))
                    If encDataset.Tables.Count > 1 Then
                        ' EncryptionFlag is read into the class-level flag field before Error_Code
                        ' is checked. A status table without that column makes this lookup throw,
                        ' which ends in the Code0115 error.
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString()
                        ' Error_Code "0" logs "Y" only. The ElseIf below takes every other code,
                        ' logs "N" and calls WriteLog.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' With fewer than two tables the EncryptionFlag read is skipped, and the
                        ' result is answered as a failure.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    ' The validation DataSet is serialized in place of any backend data.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(adminvalid))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Passes an Ihno, the notification date and flags, a timestamp and a UserId, all decoded, to
    ''' obj.GetSipDetailNotifications. It uses the same log, validate, call and log sequence.
    ''' </summary>
    Function SipDetailNotifications(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Ihno As String, DateNotification As String, NotificationFlag As String, onedayNotificationFlag As String, twodaysNotificationFlag As String, Timestamp As String, UserId As String) As String Implements ISmartService.SipDetailNotifications

        Try
            Dim inputs As String()
            Dim paramname As String
            ' New String(11) gives twelve slots for the twelve values listed in paramname.
            inputs = New String(11) {Adminusername, Adminpassword, IMEI, OS, APKVer, Ihno, DateNotification, NotificationFlag, onedayNotificationFlag, twodaysNotificationFlag, Timestamp, UserId}
            paramname = "Adminusername, Adminpassword, IMEI, OS, APKVer, Ihno, DateNotification, NotificationFlag, onedayNotificationFlag, twodaysNotificationFlag, Timestamp, UserId"
            methodname = "SipDetailNotifications"
            responsestring = Preparereqrespstring(methodname, inputs, paramname)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim adminvalid As DataSet
                adminvalid = Checkvalidadmin_imei(inputs, paramname)
                If adminvalid.Tables(0).Rows(0)("Error_Code").ToString() = "500" And adminvalid.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then


                    ' Eight decoded values follow the serial, with the decoded OS last. OS is the
                    ' only admin or device value the backend receives.
                    encDataset = obj.GetSipDetailNotifications(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(Ihno), obj1.Decode(DateNotification), obj1.Decode(NotificationFlag), obj1.Decode(onedayNotificationFlag), obj1.Decode(twodaysNotificationFlag), obj1.Decode(Timestamp), obj1.Decode(UserId), obj1.Decode(OS))
                    If encDataset.Tables.Count > 1 Then
                        ' The flag read comes before the status check, so the status table must
                        ' carry an EncryptionFlag column even for failures.
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString()
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    ' Failed validation returns the validation DataSet and skips
                    ' GetSipDetailNotifications.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(adminvalid))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' The catch both serializes Code0115 and attempts the "N" log; the inner Catch keeps a
            ' logging failure from escaping.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Passes the decoded Ihno to obj.Ktrack_SipNotifications after the usual request log and admin
    ''' check, and returns the DataSet as JSON.
    ''' </summary>
    Function GetSipNotifications(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Ihno As String) As String Implements ISmartService.GetSipNotifications

        Try
            Dim inputs As String()
            Dim paramname As String
            ' New String(5) again means six slots, one for each of the six values.
            inputs = New String(5) {Adminusername, Adminpassword, IMEI, OS, APKVer, Ihno}
            paramname = "Adminusername, Adminpassword, IMEI, OS, APKVer, Ihno"
            methodname = "GetSipNotifications"
            responsestring = Preparereqrespstring(methodname, inputs, paramname)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim adminvalid As DataSet
                adminvalid = Checkvalidadmin_imei(inputs, paramname)
                If adminvalid.Tables(0).Rows(0)("Error_Code").ToString() = "500" And adminvalid.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then


                    ' Only the request serial and the decoded Ihno reach the backend.
                    encDataset = obj.Ktrack_SipNotifications(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(Ihno))
                    If encDataset.Tables.Count > 1 Then
                        ' Reading EncryptionFlag requires that column in row 0 of table 0; without
                        ' it the lookup throws and Code0115 is returned.
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString()
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    ' The validation result is returned as the response when the admin or device
                    ' check fails.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(adminvalid))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Passes the decoded Fund, Ihno, Status, SchemeDesc and TrDate to
    ''' obj.Ktrack_TrackTransactionDetails under the request serial. The outcome is returned as JSON
    ''' with the same logging as the methods above.
    ''' </summary>
    Function TrackTransactionDetails(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, Ihno As String, Status As String, SchemeDesc As String, TrDate As String) As String Implements ISmartService.TrackTransactionDetails

        Try
            Dim inputs As String()
            Dim paramname As String
            ' New String(9) holds ten values, matching the ten names in paramname.
            inputs = New String(9) {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Ihno, Status, SchemeDesc, TrDate}
            paramname = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Ihno, Status, SchemeDesc, TrDate"
            methodname = "TrackTransactionDetails"
            responsestring = Preparereqrespstring(methodname, inputs, paramname)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim adminvalid As DataSet
                adminvalid = Checkvalidadmin_imei(inputs, paramname)
                If adminvalid.Tables(0).Rows(0)("Error_Code").ToString() = "500" And adminvalid.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then


                    ' The five business values are decoded at the call; the logged request string
                    ' was built from them still encoded.
                    encDataset = obj.Ktrack_TrackTransactionDetails(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(Ihno), obj1.Decode(Status), obj1.Decode(SchemeDesc), obj1.Decode(TrDate))
                    If encDataset.Tables.Count > 1 Then
                        ' The flag is stored before the status check, as in the other notification
                        ' methods.
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString()
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' With fewer than two tables the EncryptionFlag read is skipped, and the
                        ' result is logged as a failure.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(adminvalid))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' Any exception yields the Code0115 JSON, returned whether or not the response log
            ' succeeds.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

End Class
