Imports System
Imports System.Linq
Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.Data
Imports System.Web
Imports System.Security.Cryptography
Imports System.Web.Script.Serialization
Imports DotNetIntegrationKit
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Newtonsoft.Json
Imports System.Net.WebRequestMethods
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security

Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' Passes a SIP cancellation to the data layer's Ktrack_Dist_SipCancellation and returns its
    ''' result as JSON. Each business argument arrives encoded and is decoded with obj1.Decode only
    ''' while that call is built. The five admin and device values feed only the request string and
    ''' the validation check. methodname, responsestring, dsreq, encDataset, serialize, response and
    ''' respDataset are not declared in this method, so they are class members that every method
    ''' here overwrites in the same order.
    ''' </summary>
    Public Function Ktrack_Dist_SipCancellation(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Agent As String, ByVal Ihno As String, ByVal Trtype As String, ByVal Pan As String, ByVal Folio As String, ByVal Uid As String, ByVal Invdistflag As String) As String Implements ISmartService.Ktrack_Dist_SipCancellation
        Try
            Dim strArray(), NameArray As String
            ' strArray and the names in NameArray pair up by position, so Preparereqrespstring and
            ' Checkvalidadmin_imei see each value under its own name. When a parameter is added or
            ' moved, edit both lists in the same order.
            strArray = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Agent, Ihno, Trtype, Pan, Folio, Uid, Invdistflag}
            NameArray = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Agent, Ihno, Trtype, Pan, Folio, Uid, Invdistflag"
            ' methodname must be set before Preparereqrespstring and WriteLog read it. Because it
            ' is a member and not a local, each method sets it first.
            methodname = "Ktrack_Dist_SipCancellation"
            responsestring = Preparereqrespstring(methodname, strArray, NameArray)
            ' The REQ row is written before validation, so rejected calls are recorded too. Its
            ' KMR_Slno is the first argument to the data layer and the key of every RES row for
            ' this call. The fund value for the log comes from the Fundparam member, not from the
            ' Fund argument.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            ' With an empty request string no branch runs and End Function is reached. The caller
            ' then gets Nothing rather than JSON, and no RES row is written.
            If responsestring <> "" Then
                Dim dsvalrequest As DataSet = Checkvalidadmin_imei(strArray, NameArray)
                ' Validation passes only on the exact pair Error_Code "500" and Error_Message
                ' "Sucess" in row 0 of table 0. And is used rather than AndAlso, so both columns
                ' are read on every call.
                If dsvalrequest.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And dsvalrequest.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then
                    ' Arguments go by position and all of them are strings, so a swapped pair
                    ' still compiles. Keep this order matched to the data-layer method's
                    ' parameters.
                    encDataset = obj.Ktrack_Dist_SipCancellation(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(Agent), obj1.Decode(Ihno), obj1.Decode(Trtype), obj1.Decode(Pan), obj1.Decode(Folio), obj1.Decode(Uid), obj1.Decode(Invdistflag))
                    ' A result with two or more tables is judged by Error_Code in row 0 of table
                    ' 0. For example, a result with a single table whose Error_Code is "0" still
                    ' takes the Else branch below and is logged with flag "N".
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Only this branch writes a RES row flagged "Y", and it skips
                            ' WriteLog. Every other exit writes "N" and also calls WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            ' WriteLog is keyed by the KMR_Slno of the RES row just inserted, not
                            ' the REQ row. It records the server's local time in the current
                            ' culture's default format.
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
                    serialize = New JavaScriptSerializer()
                    ' The validation dataset itself is serialized, so the client sees that check's
                    ' code and message, and the data layer is never called.
                    response = serialize.Serialize(ToDictionary(dsvalrequest))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' Any exception in the Try becomes error 115 carrying ex.Message, whether it comes
            ' from logging, validation, the data-layer call or serialization. A throw from these
            ' two lines is outside the nested Try and leaves the method.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' This reuses the dsreq and responsestring members as they stand when the
                ' exception occurred. Any throw here goes to the empty handler below.
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Passes the decoded fund, scheme, trtype, frequency, amount and installment count to the data
    ''' layer's Ktrack_GetMinAmt and returns the result as JSON. It follows the same steps as
    ''' Ktrack_Dist_SipCancellation: log the request, validate, call the data layer, then log the
    ''' response.
    ''' </summary>
    Public Function Ktrack_GetMinAmt(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Scheme As String, ByVal Trtype As String, ByVal Frequency As String, ByVal Amount As String, ByVal noofinstallments As String) As String Implements ISmartService.Ktrack_GetMinAmt
        Try
            Dim strArray(), NameArray As String
            ' These eleven values line up one for one with the eleven names in NameArray.
            strArray = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Scheme, Trtype, Frequency, Amount, noofinstallments}
            NameArray = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Scheme, Trtype, Frequency, Amount, noofinstallments"
            methodname = "Ktrack_GetMinAmt"
            responsestring = Preparereqrespstring(methodname, strArray, NameArray)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim dsvalrequest As DataSet = Checkvalidadmin_imei(strArray, NameArray)
                If dsvalrequest.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And dsvalrequest.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then
                    ' Amount and noofinstallments are passed as decoded text. Nothing here parses
                    ' them as numbers, so any format check is left to the data layer.
                    encDataset = obj.Ktrack_GetMinAmt(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(Scheme), obj1.Decode(Trtype), obj1.Decode(Frequency), obj1.Decode(Amount), obj1.Decode(noofinstallments))
                    ' Worked case: with two tables and Error_Code "12" in table 0, control takes
                    ' the ElseIf. It logs "N", calls WriteLog and still returns the serialized
                    ' dataset, so the client reads the failure code from the reply.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            ' JavaScriptSerializer throws once its output passes MaxJsonLength,
                            ' which defaults to 2097152 characters. A large result therefore ends
                            ' in the Catch as error 115.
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
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dsvalrequest))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' The exception reply is built by obj.GetErrorcode from Code0115 and the exception
            ' text, not from any result dataset.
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
    ''' Passes a PAN, a date range, an Ip value and a Period to the data layer's
    ''' DividendSummaryReport and returns the result as JSON. It takes no Fund argument, yet its log
    ''' rows still get their fund value from the Fundparam member.
    ''' </summary>
    Public Function DividendSummaryReport(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Pan As String, ByVal FromDate As String, ByVal ToDate As String, ByVal Ip As String, ByVal Period As String) As String Implements ISmartService.DividendSummaryReport
        Try
            Dim strArray(), NameArray As String
            ' Ten values here match the ten names in NameArray by position.
            strArray = {Adminusername, Adminpassword, IMEI, OS, APKVer, Pan, FromDate, ToDate, Ip, Period}
            NameArray = "Adminusername, Adminpassword, IMEI, OS, APKVer, Pan, FromDate, ToDate, Ip, Period"
            methodname = "DividendSummaryReport"
            responsestring = Preparereqrespstring(methodname, strArray, NameArray)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim dsvalrequest As DataSet = Checkvalidadmin_imei(strArray, NameArray)
                If dsvalrequest.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And dsvalrequest.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then
                    ' FromDate, ToDate and Period reach the data layer as decoded strings. This
                    ' method does not parse dates or check their order, so a FromDate later than
                    ' ToDate is not rejected here.
                    encDataset = obj.DividendSummaryReport(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(Pan), obj1.Decode(FromDate), obj1.Decode(ToDate), obj1.Decode(Ip), obj1.Decode(Period))
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The RES row points back to the REQ row through the KMR_Slno read
                            ' from dsreq, not from the report result.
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
                        ' A result with fewer than two tables, even an empty DataSet, is
                        ' serialized as it is and logged as a failure.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' On a failed check no report is run, and the reply carries the validation
                    ' code and message instead of report data.
                    response = serialize.Serialize(ToDictionary(dsvalrequest))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' A report that raises any exception, including one from serializing a large result,
            ' reaches the client only as error 115 with the exception text.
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
    ''' Passes a password update to the data layer's Fn_FirstUpdatePassword and returns the result
    ''' as JSON. The log, validate, call and log steps match the other methods in this file, and the
    ''' same shared members carry state between them.
    ''' </summary>
    Public Function FirstUpdatePassword(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal UserId As String, ByVal Pwd As String, ByVal ModuleName As String, ByVal CustomFund As String) As String Implements ISmartService.FirstUpdatePassword
        Try
            Dim strArray(), NameArray As String
            ' All ten values, including Pwd and ModuleName, go into the request string and the
            ' validation check in this order, matching NameArray.
            strArray = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, UserId, Pwd, ModuleName, CustomFund}
            NameArray = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, UserId, Pwd, ModuleName, CustomFund"
            methodname = "FirstUpdatePassword"
            responsestring = Preparereqrespstring(methodname, strArray, NameArray)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim dsvalrequest As DataSet = Checkvalidadmin_imei(strArray, NameArray)
                If dsvalrequest.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And dsvalrequest.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then
                    ' The data layer receives the REQ row's KMR_Slno followed by decoded Fund,
                    ' UserId, Pwd and CustomFund, in that order.
                    encDataset = obj.Fn_FirstUpdatePassword(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(UserId), obj1.Decode(Pwd), obj1.Decode(CustomFund))
                    If encDataset.Tables.Count > 1 Then
                        ' Error_Code "0" in row 0 of table 0 marks success only when the result
                        ' has at least two tables.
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
                    serialize = New JavaScriptSerializer()
                    ' The validation result is returned as it is, so no password change is
                    ' attempted when the admin or device check fails.
                    response = serialize.Serialize(ToDictionary(dsvalrequest))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Exceptions from Fn_FirstUpdatePassword or from serialization surface to the client
            ' only as error 115 with the exception message.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            ' Every path through this Catch returns the error JSON, whether or not the RES row and
            ' WriteLog entry were written.
            Return response
        End Try
    End Function
End Class
