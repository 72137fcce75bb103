Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography
Imports System.Math
Imports System.Data.SqlClient
Imports System.Data
Imports System.Configuration

Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' Returns the folio lookup for a fund and user as JSON. Every outcome is a serialized DataSet,
    ''' including success, a failed admin check, a lookup error and an exception. Callers therefore
    ''' tell results apart by the Error_Code inside the JSON, not by a thrown exception.
    ''' </summary>
    Public Function GetFoliobyUserid(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, Userid As String) As String Implements ISmartService.GetFoliobyUserid
        Try

            Dim username As String
            Dim pwd As String
            Dim password As String

            ' values and Params must name the same parameters in the same order. They travel as a
            ' pair into Preparereqrespstring and Checkvalidadmin_imei, so adding a parameter means
            ' adding it to both at the same position.
            Dim values As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Userid}
            Dim Params As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Userid"

            methodname = "GetFoliobyuserid"
            ' responsestring is the request text built from methodname and the raw, still-encoded
            ' inputs. The REQ row below stores it, and every RES row and file log entry in this
            ' method reuses it.
            responsestring = Preparereqrespstring(methodname, values, Params)
            ' The REQ row is written before any check, so even a rejected call leaves an entry.
            ' Its KMR_Slno, from row 0 of table 0, is the serial every later RES insert refers
            ' back to. dsreq must therefore be set before any branch below reads it.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            ' The inputs arrive encoded and pass through obj1.Decode before use. The values array
            ' handed to the admin check and the log still holds the encoded forms.
            username = obj1.Decode(Adminusername)
            pwd = obj1.Decode(Adminpassword)

            ' Both AppSettings keys must exist. A missing key makes ToString throw after the REQ
            ' row is already written, and the Catch then answers with code 115.
            Userdata = ConfigurationManager.AppSettings("username").ToString()
            pass = ConfigurationManager.AppSettings("password").ToString()

            password = TamperProofStringDecode(pass, "KBCONSTR")
            ' When responsestring is empty, no branch runs. The function leaves the Try without a
            ' Return, so it gives back Nothing and writes no RES row.
            If responsestring <> "" Then
                Dim dschk As DataSet = Checkvalidadmin_imei(values, Params)
                ' The check passes only on Error_Code "500" together with the exact text "Sucess".
                ' And evaluates both sides, so row 0 must carry an Error_Message column even when
                ' the code already differs.
                If dschk.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dschk.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' Only Fund and Userid reach the lookup, each decoded. IMEI, OS and APKVer
                    ' matter only to the admin check and the logs.
                    encDataset = obj.KTrack_GetFoliobyUserid(obj1.Decode(Fund), obj1.Decode(Userid))

                    ' table 0 is read as a status row only when there is more than one table. For
                    ' example, a status table plus a data table gives Count 2 and reaches the
                    ' Error_Code test. Zero or one table goes to the Else branch unchanged.
                    If (encDataset.Tables.Count > 1) Then
                        ' Only Error_Code "0" counts as success. This is the single branch that
                        ' logs flag "Y" and does not call WriteLog.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))

                            ' The RES row stores responsestring, the request text, not the JSON
                            ' reply. The REQ row's KMR_Slno links it back to the request.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")

                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            ' Any code other than "0" still returns the lookup's own dataset. The
                            ' client therefore sees the lookup's code and message.
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))

                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            ' The file entry is keyed by the KMR_Slno of the RES row just
                            ' inserted, taken from respDataset. The insert itself was given the
                            ' REQ row's serial.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)

                            Return response
                        End If
                    Else
                        ' A result with one table, or none, is serialized as is and logged with
                        ' flag "N", with no Error_Code test.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))

                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)

                        Return response
                    End If
                Else
                    ' A failed admin check returns the check's own dataset. The client sees the
                    ' code and message produced by Checkvalidadmin_imei, and the lookup is never
                    ' called.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dschk))

                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)

                    Return response
                End If
            End If

        Catch ex As Exception
            ' Every exception becomes Errorcode.Code0115 with ex.Message as its text. That
            ' includes a missing config key, a missing table or row, or a failing data call.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' This throws when dsreq was never set, for example when the failure came from
                ' Preparereqrespstring or from the REQ insert itself.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try

            ' The code 115 JSON is returned whether or not the two logging calls above succeeded.
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Follows the same log, check, lookup and log sequence as GetFoliobyUserid. Here the lookup is
    ''' keyed by fund, account number and transaction type.
    ''' </summary>
    Public Function GetSchemebyACno(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, Acno As String, Trtype As String) As String Implements ISmartService.GetSchemebyACno
        Try

            Dim username As String
            Dim pwd As String
            Dim password As String

            ' Acno and Trtype come after Fund here, and the Params text must keep that same order.
            Dim values As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno, Trtype}
            Dim Params As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno, Trtype"

            methodname = "GetSchemebyACno"
            responsestring = Preparereqrespstring(methodname, values, Params)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            username = obj1.Decode(Adminusername)
            pwd = obj1.Decode(Adminpassword)

            Userdata = ConfigurationManager.AppSettings("username").ToString()
            pass = ConfigurationManager.AppSettings("password").ToString()

            password = TamperProofStringDecode(pass, "KBCONSTR")
            ' An empty responsestring skips everything below, and the function returns Nothing
            ' with no RES row.
            If responsestring <> "" Then
                Dim dschk As DataSet = Checkvalidadmin_imei(values, Params)
                If dschk.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dschk.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' All three lookup arguments are decoded. Passing a raw one would hand the
                    ' encoded text to KTrack_GetSchemebyAcno.
                    encDataset = obj.KTrack_GetSchemebyAcno(obj1.Decode(Fund), obj1.Decode(Acno), obj1.Decode(Trtype))

                    ' As an example, a status table plus a scheme table gives Count 2, and table 0
                    ' row 0 is then read for Error_Code. A lone table skips that read and is
                    ' returned unchanged.
                    If (encDataset.Tables.Count > 1) Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))

                            ' Only this success path logs flag "Y". Every other path below logs
                            ' "N" and also calls WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")

                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))

                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)

                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))

                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)

                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' When the admin check fails, its dataset, not a lookup result, becomes the
                    ' JSON reply.
                    response = serialize.Serialize(ToDictionary(dschk))

                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)

                    Return response
                End If
            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception, including one from a missing Error_Code column or an empty table, is
            ' reported as code 115 with its message.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try

            Return response
        End Try
    End Function

    ''' <summary>
    ''' Returns the active fund list. Only the five admin and device fields are taken, so only those
    ''' are checked and logged, and GetActivefnds receives no argument.
    ''' </summary>
    Public Function GetActiveFunds(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String) As String Implements ISmartService.GetActiveFunds
        ' response is declared before the Try, so both the Try branches and the Catch assign and
        ' return the same variable.
        Dim response As String
        Try

            Dim username As String
            Dim pwd As String
            Dim password As String

            ' With no fund or user fields, the array and the Params text hold just the five shared
            ' parameters, still in matching order.
            Dim values As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer}
            Dim Params As String = "Adminusername, Adminpassword, IMEI, OS, APKVer"

            methodname = "GetActiveFunds"
            responsestring = Preparereqrespstring(methodname, values, Params)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            username = obj1.Decode(Adminusername)
            pwd = obj1.Decode(Adminpassword)

            Userdata = ConfigurationManager.AppSettings("username").ToString()
            pass = ConfigurationManager.AppSettings("password").ToString()

            password = TamperProofStringDecode(pass, "KBCONSTR")
            If responsestring <> "" Then
                Dim dschk As DataSet = Checkvalidadmin_imei(values, Params)
                If dschk.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dschk.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' Nothing from the client except the admin fields affects this result. The
                    ' same fund list comes back for every caller who passes the check.
                    encDataset = obj.GetActivefnds()

                    ' More than one table must come back before Error_Code in table 0 is read.
                    ' Otherwise the dataset is returned unchanged and logged with flag "N".
                    If (encDataset.Tables.Count > 1) Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))

                            ' Success writes only the RES row with flag "Y". The failure branches
                            ' below add a file log entry through WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")

                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))

                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)

                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))

                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)

                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' A failed admin check answers with the check's own dataset and never calls
                    ' GetActivefnds.
                    response = serialize.Serialize(ToDictionary(dschk))

                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)

                    Return response
                End If
            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' All exceptions map to code 115, and the exception message is placed in the reply.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try

            Return response
        End Try
    End Function

    ''' <summary>
    ''' Returns the branch list. It follows the same five-parameter check and logging flow as
    ''' GetActiveFunds.
    ''' </summary>
    Public Function GetBranchList(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String) As String Implements ISmartService.GetBranchList
        ' Declared before the Try so that every path, including the Catch, returns this one
        ' variable.
        Dim response As String
        Try

            Dim username As String
            Dim pwd As String
            Dim password As String

            Dim values As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer}
            Dim Params As String = "Adminusername, Adminpassword, IMEI, OS, APKVer"

            methodname = "GetBranchList"
            responsestring = Preparereqrespstring(methodname, values, Params)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            username = obj1.Decode(Adminusername)
            pwd = obj1.Decode(Adminpassword)

            Userdata = ConfigurationManager.AppSettings("username").ToString()
            pass = ConfigurationManager.AppSettings("password").ToString()

            password = TamperProofStringDecode(pass, "KBCONSTR")
            If responsestring <> "" Then
                Dim dschk As DataSet = Checkvalidadmin_imei(values, Params)
                If dschk.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dschk.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' This call is qualified by obj, so it goes to the data object's
                    ' GetBranchList, not back into this service method of the same name.
                    encDataset = obj.GetBranchList()

                    ' A status table plus a data table gives Count 2 and reaches the Error_Code
                    ' test. A single table is returned as is with flag "N".
                    If (encDataset.Tables.Count > 1) Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))

                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")

                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))

                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)

                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))

                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)

                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' On a failed admin check, the client gets the check's dataset, and
                    ' GetBranchList is not called.
                    response = serialize.Serialize(ToDictionary(dschk))

                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)

                    Return response
                End If
            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception, including a missing column in the check or the lookup result, is
            ' reported as code 115.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try

            Return response
        End Try
    End Function

    ''' <summary>
    ''' After the admin check, passes a decoded fund, folio, OtpPin, mobile number, transaction
    ''' type, PAN, module name and custom fund to obj.KTrack_GenerateOTP. Its dataset is returned as
    ''' JSON with the same logging pattern as the other methods here.
    ''' </summary>
    Public Function KTrack_GenerateOTP(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, Folio As String, OtpPin As String, MobileNo As String, TranType As String, pan As String, modulename As String, customfund As String) As String Implements ISmartService.KTrack_GenerateOTP
        Dim response As String
        Try

            Dim username As String
            Dim pwd As String
            Dim password As String

            ' All thirteen values, OtpPin and MobileNo included, go into responsestring in their
            ' encoded form. The Params text must list them in this same order.
            Dim values As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Folio, OtpPin, MobileNo, TranType, pan, modulename, customfund}
            Dim Params As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Folio, OtpPin, MobileNo, TranType, pan, modulename, customfund"

            methodname = "KTrack_GenerateOTP"
            responsestring = Preparereqrespstring(methodname, values, Params)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            username = obj1.Decode(Adminusername)
            pwd = obj1.Decode(Adminpassword)

            Userdata = ConfigurationManager.AppSettings("username").ToString()
            pass = ConfigurationManager.AppSettings("password").ToString()

            password = TamperProofStringDecode(pass, "KBCONSTR")
            If responsestring <> "" Then
                Dim dschk As DataSet = Checkvalidadmin_imei(values, Params)
                If dschk.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dschk.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' The sixth argument is the fixed string "400", placed between the decoded
                    ' TranType and pan; it does not come from the client. Every other argument is
                    ' decoded first, so their positions must match the data call's parameter
                    ' order.
                    encDataset = obj.KTrack_GenerateOTP(obj1.Decode(Fund), obj1.Decode(Folio), obj1.Decode(OtpPin), obj1.Decode(MobileNo), obj1.Decode(TranType), "400", obj1.Decode(pan), obj1.Decode(modulename), obj1.Decode(customfund))

                    ' More than one table is required before table 0 is read for Error_Code. A
                    ' single table is returned unchanged with flag "N".
                    If (encDataset.Tables.Count > 1) Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))

                            ' Only Error_Code "0" logs flag "Y". That branch writes no file log
                            ' entry.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")

                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            ' A non-"0" code returns the data call's own dataset, so its message
                            ' goes back to the client.
                            response = serialize.Serialize(ToDictionary(encDataset))

                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)

                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))

                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)

                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' When the admin check fails, KTrack_GenerateOTP is never called, and the
                    ' check's dataset is the reply.
                    response = serialize.Serialize(ToDictionary(dschk))

                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)

                    Return response
                End If
            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Every exception from this method is reported as code 115, carrying ex.Message.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try

            ' The code 115 JSON is returned even when dsreq was never set and the logging above
            ' failed.
            Return response
        End Try
    End Function

End Class
