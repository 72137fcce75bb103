' Exposes distributor-facing service operations that all follow one pipeline. The raw arguments
' are packed into an array alongside a matching comma-separated name list, turned into a request
' string by Preparereqrespstring, and logged as a "REQ" row whose KMR_Slno ties together all later
' logging for the call. Checkvalidadmin_imei then checks the credential and device fields, and
' only on a pass is the same-named method on obj called with the KMR_Slno and the obj1.Decode
' output of the operation-specific arguments. The resulting dataset is serialized to JSON and
' returned after a "RES" log row, marked "Y" on success or "N" plus a WriteLog entry otherwise.
' Because the methods share class fields (methodname, responsestring, dsreq, encDataset,
' respDataset, response, serialize), each call must assign them in this order, while TestAPI
' stands apart and only echoes its inputs.
Imports System.Net.Mail
Imports System.ServiceModel.Web
Imports System.Runtime.Serialization.Json
Imports System.Web.HttpContext
Imports System.Security.Cryptography
Imports System.Web
Imports System.Web.Security.AntiXss
Imports System.Web.Script.Serialization
Imports System.Dynamic
Partial Public Class SmartService
    Implements ISmartService

''' <summary>
''' Returns the JSON for distributor post-query data. Beyond the five shared credential and device
''' arguments it takes no inputs, so the backend call receives only the request's KMR_Slno.
''' </summary>
Public Function GetDistPostQryData(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String) As String Implements ISmartService.GetDistPostQryData
       Try
            ' Array order must match namesstring order, since both go together to
            ' Preparereqrespstring and Checkvalidadmin_imei: position 0 pairs with Adminusername
            ' and position 4 with APKVer.
            Dim newarray() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer}
            Dim namesstring As String = "Adminusername, Adminpassword, IMEI, OS, APKVer"
            ' methodname is a class field that is later passed to WriteLog, so it is assigned
            ' before any step that might fail and reach the Catch block.
            methodname = "GetDistPostQryData"
            ' The request text produced here is logged on the next line and reused as the payload
            ' of every response log row below.
            responsestring = Preparereqrespstring(methodname, newarray, namesstring)
            ' The request is logged before validation, so even rejected calls leave a "REQ" row.
            ' The KMR_Slno column of the first row of dsreq is the key later passed both to the
            ' backend and to every "RES" log row.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            ' When the request string is empty, none of the branches below run and the function
            ' reaches its end without any Return, so no JSON is built for the caller.
            If responsestring <> "" Then
                Dim checkDataset As DataSet = Checkvalidadmin_imei(newarray, namesstring)
                ' Validation passes only when Error_Code is "500" and Error_Message is exactly
                ' "Sucess". A row with "500" and any other message, or any other code, falls to
                ' the Else branch. Because And does not short-circuit, both columns are read every
                ' time.
                If checkDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And checkDataset.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then

                    ' The backend receives only the KMR_Slno, not the raw arguments, so it depends
                    ' on the request row written above.
                    encDataset = obj.GetDistPostQryData(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString())
                    ' More than one table is the shape expected for a normal result. With one
                    ' table or none, the dataset is serialized as is in the Else branch and logged
                    ' as a failure.
                    If encDataset.Tables.Count > 1 Then
                        flag = encDataset.Tables(0).Rows(0).Item("EncryptionFlag").ToString()
                        ' Backend success is Error_Code "0", unlike the "500" that validation
                        ' uses. The ElseIf covers every other value, so once this check runs,
                        ' exactly one of the two branches returns.
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then

                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' On success only the database log row is written, marked "Y";
                            ' WriteLog is reserved for the failure paths.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Failure rows are marked "N" and are then also written through
                            ' WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            ' WriteLog is keyed by the KMR_Slno returned from the response log
                            ' insert, not the one from the request row.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' Reached when the backend returned at most one table. No column of it is
                        ' inspected, so its content goes to the caller unchanged.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If

                Else
                    ' The validation dataset, not a backend result, is serialized here, so the
                    ' caller sees Checkvalidadmin_imei's own error code and message.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(checkDataset))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' Any exception from decoding, logging, validation or the backend becomes the Code0115
            ' error dataset carrying the exception message.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' Logging sits in its own Try because this call may not have set dsreq. If the
                ' failure came before the request log returned, dsreq still holds its earlier
                ' value, and reading its first row can itself throw.
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            ' The Code0115 JSON is returned whether or not the logging above succeeded.
            Return response
        End Try

    End Function
''' <summary>
''' Fetches landing-page data for an agent. Agent is validated with the credentials and then decoded
''' with obj1.Decode before it reaches the backend.
''' </summary>
Public Function KTRACK_DFW_LANDING_PAGE(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Agent As String) As String Implements ISmartService.KTRACK_DFW_LANDING_PAGE
       Try
            ' Agent enters the validated array as received, so Checkvalidadmin_imei sees the
            ' undecoded form while the backend gets the decoded one.
            Dim newarray() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Agent}
            Dim namesstring As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Agent"
            methodname = "KTRACK_DFW_LANDING_PAGE"
            responsestring = Preparereqrespstring(methodname, newarray, namesstring)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim checkDataset As DataSet = Checkvalidadmin_imei(newarray, namesstring)
                If checkDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And checkDataset.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then

                    ' Argument order is KMR_Slno then the decoded Agent, matching the data-layer
                    ' method of the same name.
                    encDataset = obj.KTRACK_DFW_LANDING_PAGE(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(Agent))
                    ' Same table-count rule as the other operations: a single-table result skips
                    ' the Error_Code check and is returned as a failure.
                    If encDataset.Tables.Count > 1 Then
                        flag = encDataset.Tables(0).Rows(0).Item("EncryptionFlag").ToString()
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then

                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' The serialized dataset here may have no Error_Code column at all, since
                        ' its first table is never read on this path.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If

                Else
                    ' A validation failure returns before the backend is ever called, so no
                    ' landing-page query runs for rejected credentials.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(checkDataset))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' ex.Message goes into the response text, so the caller receives the exception's
            ' wording inside the Code0115 dataset.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' The swallowed inner exception means a logging failure leaves no trace beyond the
                ' returned response.
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function
''' <summary>
''' Looks up details for UserId under Agent, decoding both before the backend call. The seven
''' entries in newarray line up one to one with the seven names in namesstring.
''' </summary>
Public Function GetDistributorDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal UserId As String, ByVal Agent As String) As String Implements ISmartService.GetDistributorDetails
        Try
            Dim newarray() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, UserId, Agent}
            Dim namesstring As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, UserId, Agent"
            methodname = "GetDistributorDetails"
            responsestring = Preparereqrespstring(methodname, newarray, namesstring)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim checkDataset As DataSet = Checkvalidadmin_imei(newarray, namesstring)
                If checkDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And checkDataset.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then

                    ' Argument order is KMR_Slno, decoded UserId, decoded Agent. Swapping the last
                    ' two would not be caught by the compiler, since both are strings.
                    encDataset = obj.GetDistributorDetails(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(UserId), obj1.Decode(Agent))
                    If encDataset.Tables.Count > 1 Then
                        flag = encDataset.Tables(0).Rows(0).Item("EncryptionFlag").ToString()
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The "Y" flag is written only on this path. Every other exit from the
                            ' method logs "N".
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If

                Else
                    ' checkDataset's first row decides the branch, so a validation dataset without
                    ' rows would throw here and end up in the Catch block.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(checkDataset))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' The response log reuses responsestring as set at the start of this call, or its
                ' earlier value if Preparereqrespstring had not yet returned.
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function
''' <summary>
''' Passes a destination address and an amount to the backend TestMailForCurrency call. This method
''' only validates, decodes, logs and serializes; any mail work happens in that call.
''' </summary>
Public Function TestMailForCurrency(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal ToEmail As String, ByVal Amount As String) As String Implements ISmartService.TestMailForCurrency
        Try
            Dim newarray() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, ToEmail, Amount}
            Dim namesstring As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, ToEmail, Amount"
            methodname = "TestMailForCurrency"
            responsestring = Preparereqrespstring(methodname, newarray, namesstring)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim checkDataset As DataSet = Checkvalidadmin_imei(newarray, namesstring)
                If checkDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And checkDataset.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then

                    ' ToEmail and Amount reach the backend as decoded strings. Amount is never
                    ' parsed here, so any numeric checking is left to the backend.
                    encDataset = obj.TestMailForCurrency(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(ToEmail), obj1.Decode(Amount))
                    If encDataset.Tables.Count > 1 Then
                        flag = encDataset.Tables(0).Rows(0).Item("EncryptionFlag").ToString()
                        ' A backend Error_Code of "0" counts as success even when no mail-related
                        ' column is present, because only Error_Code is read.
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then

                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' With a single table, for example one holding only an error row, the
                        ' caller gets that table serialized and the call is logged as "N".
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If

                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(checkDataset))
                    ' The raw ToEmail and Amount reach the log only through responsestring, which
                    ' Preparereqrespstring built from the undecoded array.
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' As in the other operations, this logging runs inside a Try so the Code0115
                ' response is returned even if dsreq has no rows.
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function
''' <summary>
''' Returns client details for an ARN, passing AllFavFlag and customfund through as decoded strings.
''' With eight arguments it has the most of any method here, and the array and name list must stay
''' aligned at eight entries each.
''' </summary>
Public Function Dist_AllClientDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal ARN As String, ByVal AllFavFlag As String, ByVal customfund As String) As String Implements ISmartService.Dist_AllClientDetails
        Try
            Dim newarray() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, ARN, AllFavFlag, customfund}
            Dim namesstring As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, ARN, AllFavFlag, customfund"
            methodname = "Dist_AllClientDetails"
            responsestring = Preparereqrespstring(methodname, newarray, namesstring)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim checkDataset As DataSet = Checkvalidadmin_imei(newarray, namesstring)
                ' The same "500" and "Sucess" pair gates the call. ARN, AllFavFlag and customfund
                ' are not part of that check beyond being in the array handed to it.
                If checkDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And checkDataset.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then

                    ' All three extra arguments are decoded separately, and their order must
                    ' follow the data-layer signature: ARN, AllFavFlag, customfund.
                    encDataset = obj.Dist_AllClientDetails(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(ARN), obj1.Decode(AllFavFlag), obj1.Decode(customfund))
                    If encDataset.Tables.Count > 1 Then
                        flag = encDataset.Tables(0).Rows(0).Item("EncryptionFlag").ToString()
                        ' Error_Code is read from the first row of the first table even though the
                        ' client rows are expected in later tables.
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' Reached when the backend returned one table or fewer, which for this
                        ' operation means no client table accompanies the status table.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If

                Else
                    ' Only validation's dataset is sent back here, so the caller receives no
                    ' client data when the credentials or device check fails.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(checkDataset))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' Both the database log and WriteLog run inside this guard; if the first throws,
                ' WriteLog is skipped.
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function
''' <summary>
''' Skips validation, decoding and logging and builds a greeting directly. For EID "7" and ENAME
''' "Test" it returns "Welcome Test ID :  7", with two spaces after the colon.
''' </summary>
Public Function TestAPI(ByVal EID As String, ByVal ENAME As String) As String Implements ISmartService.TestAPI
        Return "Welcome " & ENAME & " ID :  " & EID
    End Function
End Class
