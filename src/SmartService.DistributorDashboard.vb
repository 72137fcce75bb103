' Four service operations (a dashboard, detailed transactions, folios by PAN and a statement
' mail-back report) each run the same pipeline. Each packs its raw arguments with a matching
' comma-separated name list, builds a request string and logs it as a REQ entry. Only when that
' string is non-empty does it validate the caller through Checkvalidadmin_imei. A validated call
' sends its arguments, each passed through obj1.Decode, to a data call on obj together with the
' KMR_Slno of the REQ log row, and serializes the returned DataSet to JSON through ToDictionary.
' Every outcome is logged as a RES entry tied to that serial, failures also go to WriteLog, and
' exceptions become a Code0115 error response. The methods work through class-level members such
' as methodname, responsestring, dsreq, encDataset and response rather than locals, so each call
' overwrites what the previous call left there.
Imports System.Linq
Imports System.ServiceModel
Imports System.Web
Imports System.Data
Imports System.Xml.Serialization
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography

Partial Public Class SmartService
    Implements ISmartService

    Public Function Dist_Dashboard(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal AgentCode As String, ByVal customfund As String) As String Implements ISmartService.Dist_Dashboard
        Try
            ' value and key list the same seven arguments in the same order and are always handed
            ' over as a pair, so keep the two aligned when adding or removing an argument.
            Dim value() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, AgentCode, customfund}
            Dim key As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, AgentCode, customfund"

            ' methodname is a class member that Preparereqrespstring and every WriteLog call below
            ' read, so it is set before either is reached.
            methodname = "Dist_Dashboard"

            responsestring = Preparereqrespstring(methodname, value, key)

            ' The REQ entry is written before any validation, with flag Y. The first row of dsreq
            ' carries KMR_Slno, the serial that the data call and every later RES entry reuse to
            ' tie the pieces of one call together. Fundparam is decoded anew for each log call.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            ' When the request string is empty, validation and the data call are skipped, the Try
            ' ends without a Return, and the function returns Nothing after the REQ row has
            ' already been written.
            If responsestring <> "" Then
                Dim dschkuser As DataSet = Checkvalidadmin_imei(value, key)
                ' Validation passes only when the first row reports Error_Code "500" together with
                ' the exact Error_Message text "Sucess". VB's And evaluates both comparisons, so
                ' both columns must exist. Any other pair, such as 500 with a different message,
                ' takes the rejection branch at the end.
                If dschkuser.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dschkuser.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' Only AgentCode and customfund reach the data call; the credentials, IMEI, OS
                    ' and APKVer serve validation and the request string alone.
                    encDataset = obj.Ktrack_Dist_Dashboard(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(AgentCode), obj1.Decode(customfund))
                    ' Two or more tables count as a full answer whose first table is a status row.
                    ' With one table or none, EncryptionFlag and Error_Code are never read, and
                    ' the DataSet is returned as a failure, logged N and passed to WriteLog.
                    If encDataset.Tables.Count > 1 Then
                        ' EncryptionFlag is copied into the class member flag before the status is
                        ' checked.
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString()
                        ' Error_Code "0" marks success. This is the only path that logs RES with Y
                        ' and skips WriteLog.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The RES call moves responsestring to the third argument and passes
                            ' the request's KMR_Slno as the fourth, linking this entry to the REQ
                            ' row. The JSON response is not part of this call.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            ' WriteLog is keyed by the serial in respDataset rather than dsreq. It
                            ' receives the JSON, the current local time as culture-formatted text,
                            ' the operation name and the request string.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    ' A rejected validation returns the Checkvalidadmin_imei DataSet itself as
                    ' JSON, so the caller sees its Error_Code and Error_Message and nothing from
                    ' the data layer.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dschkuser))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If

            End If
        Catch ex As Exception
            ' Any exception from the steps above ends here, including a missing table, row or
            ' column in dsreq, dschkuser or encDataset, and becomes a Code0115 error carrying
            ' ex.Message.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' If the exception struck before dsreq was assigned in this call, dsreq may hold
                ' no usable row, so this logging can itself throw.
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Runs the same validate, fetch, serialize and log sequence as Dist_Dashboard, sending the
    ''' KMR_Slno and ten decoded filter arguments to obj.Ktrack_Dist_DetailedTransaction.
    ''' </summary>
    Public Function Ktrack_Dist_DetailedTransaction(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal TrType As String, ByVal Invname As String, ByVal Arn As String, ByVal transflag As String, ByVal customfund As String, ByVal invdistflag As String, ByVal requid As String, ByVal reqsource As String) As String Implements ISmartService.Ktrack_Dist_DetailedTransaction
        Try
            Dim value() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, TrType, Invname, Arn, customfund, invdistflag, requid, reqsource}
            Dim key As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, TrType, Invname, Arn, customfund, invdistflag, requid, reqsource"

            ' methodname is shared by all four operations, so it is set before
            ' Preparereqrespstring; otherwise the value left by the previous call would be used.
            methodname = "Ktrack_Dist_DetailedTransaction"

            responsestring = Preparereqrespstring(methodname, value, key)

            ' dsreq is reassigned here, so the KMR_Slno used later in this call belongs to this
            ' request's own REQ row.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim dschkuser As DataSet = Checkvalidadmin_imei(value, key)
                If dschkuser.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dschkuser.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' The decoded arguments follow the parameter order of the obj method, led by
                    ' the KMR_Slno. Every argument is a string, so a shifted position would send
                    ' one filter in place of another without any type error.
                    encDataset = obj.Ktrack_Dist_DetailedTransaction(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(TrType), obj1.Decode(Invname), obj1.Decode(Arn), obj1.Decode(transflag), obj1.Decode(customfund), obj1.Decode(invdistflag), obj1.Decode(requid), obj1.Decode(reqsource))
                    If encDataset.Tables.Count > 1 Then
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString()
                        ' For example, a status row with Error_Code "0" and three tables in all
                        ' returns every table serialized, with a single RES Y entry and no
                        ' WriteLog.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dschkuser))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If

            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' All four operations report unexpected exceptions with this same Code0115, so
            ' ex.Message is the only detail telling the caller which step failed.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Looks up data through obj.fn_ktrackGetDistDetailbyInvFolio with Fund, PAN and Agent.
    ''' ModuleName takes part in validation and the request string but is not passed to that call.
    ''' </summary>
    Public Function GetDistFoliobyPan(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String, ByVal Agent As String, ByVal ModuleName As String) As String Implements ISmartService.GetDistFoliobyPan
        Try
            Dim value() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN, Agent, ModuleName}
            Dim key As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN, Agent, ModuleName"

            methodname = "GetDistFoliobyPan"

            responsestring = Preparereqrespstring(methodname, value, key)

            ' Because the request is logged first, calls that later fail validation or throw still
            ' leave a REQ entry without a matching RES Y.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim dschkuser As DataSet = Checkvalidadmin_imei(value, key)
                If dschkuser.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dschkuser.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' The decoded PAN is forwarded as received; this method performs no format
                    ' check on it before the data call.
                    encDataset = obj.fn_ktrackGetDistDetailbyInvFolio(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(PAN), obj1.Decode(Agent))
                    ' For instance, a DataSet holding only one table with an error row skips the
                    ' status checks and returns through the Else below, logged N.
                    If encDataset.Tables.Count > 1 Then
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString()
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Only this branch logs Y; the three failure branches log N and each
                            ' adds a WriteLog entry.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' Here the JSON comes from the validation DataSet, not encDataset, because no
                    ' data call has been made.
                    response = serialize.Serialize(ToDictionary(dschkuser))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If

            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' The serializer is created anew on every path, including this one, so a failure while
            ' building the error dictionary would escape this Catch.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' After the same validation and logging as the other operations, passes eleven values to
    ''' obj.SOAMailBackReport: the KMR_Slno followed by ten decoded arguments from UserId to Acno.
    ''' </summary>
    Public Function SOAMailBackReport(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal UserId As String, ByVal Fund As String, ByVal StDt As String, ByVal EndDt As String, ByVal RepType As String, ByVal ARN As String, ByVal Pan As String, ByVal Freq As String, ByVal Zippwd As String, ByVal Acno As String) As String Implements ISmartService.SOAMailBackReport

        Try
            ' All fifteen arguments go into the validation input and the logged request string,
            ' where the passwords are masked.
            Dim value() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, UserId, Fund, StDt, EndDt, RepType, ARN, Pan, Freq, Zippwd, Acno}
            Dim key As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, UserId, Fund, StDt, EndDt, RepType, ARN, Pan, Freq, Zippwd, Acno"

            ' The name set here also appears in the WriteLog entries of this call's failure
            ' branches.
            methodname = "SOAMailBackReport"

            responsestring = Preparereqrespstring(methodname, value, key)

            ' The REQ entry holds the request string built above, so this operation's log rows
            ' share its KMR_Slno.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim dschkuser As DataSet = Checkvalidadmin_imei(value, key)
                If dschkuser.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dschkuser.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' StDt and EndDt are decoded and forwarded as strings; this method neither
                    ' parses nor compares them, so their format and order are not checked here.
                    ' Zippwd is likewise decoded and passed on unchanged.
                    encDataset = obj.SOAMailBackReport(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(UserId), obj1.Decode(Fund), obj1.Decode(StDt), obj1.Decode(EndDt), obj1.Decode(RepType), obj1.Decode(ARN), obj1.Decode(Pan), obj1.Decode(Freq), obj1.Decode(Zippwd), obj1.Decode(Acno))
                    ' The same table-count gate applies: a result with a single table never
                    ' reaches the EncryptionFlag read.
                    If encDataset.Tables.Count > 1 Then
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString()
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            ' The failure log records the full JSON response alongside the request
                            ' string.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' A rejection returns before any decoding, so none of the ten data arguments
                    ' are decoded on this path.
                    response = serialize.Serialize(ToDictionary(dschkuser))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If

            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' ex.Message goes into the response as is, so the caller receives the exception text.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

End Class
