Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports System.Web
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.Web.Services.Protocols
Imports System.Data
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports System.Web.Script.Serialization
Imports System.Net.Mail
Imports System.Xml.Serialization
Imports System.Web.Mail
Partial Public Class SmartService
    Implements ISmartService
    ''' <summary>
    ''' Validates the caller, decodes the nominee fields and saves them through
    ''' ProfileNomeneeADataSave, then returns the data layer's DataSet serialized as JSON. Each
    ''' method in this file follows the same sequence of log request, validate, call, serialize and
    ''' log result. ChkeKYC departs from it only on its success path, where it returns a plain
    ''' string.
    ''' </summary>
    Public Function SaveNomineeDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String, ByVal NomName As String, ByVal NomRelation As String, ByVal NomDOB As String, ByVal NomAdd As String, ByVal NomCity As String, ByVal NomState As String, ByVal NomCountry As String, ByVal NomPIN As String, ByVal Slno As String, ByVal Customfund As String, ByVal GuardianPan As String, ByVal GuardianName As String) As String Implements ISmartService.SaveNomineeDetails
        Try
            Dim MainDataset As DataSet
            ' Upper bound 17 gives 18 slots, one for each of the 18 names in fields, in the same
            ' order. Slno is not among them, so it is left out of the validation input and the
            ' logged request string, although it is still decoded and saved below.
            Dim values As String() = New String(17) {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN, NomName, NomRelation, NomDOB, NomAdd, NomCity, NomState, NomCountry, NomPIN, Customfund, GuardianPan, GuardianName}
            ' The names follow values entry for entry, so a new parameter belongs in both at the
            ' same position, and the array bound must grow with it.
            Dim fields As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN, NomName, NomRelation, NomDOB, NomAdd, NomCity, NomState, NomCountry, NomPIN, Customfund, GuardianPan, GuardianName"
            ' methodname, responsestring, dsreq and the result variables are declared outside this
            ' method. Each one is assigned here before any branch or the Catch block reads it.
            methodname = "SavNomineeDetails"
            responsestring = Preparereqrespstring(methodname, values, fields)
            ' Writing the REQ row before validation means rejected calls are recorded too.
            ' KMR_Slno in the first row of this result is what every RES entry below uses to refer
            ' back to the request.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            ' When the prepared string is empty, none of the branches run and the function reaches
            ' End Function, so the caller gets Nothing instead of JSON.
            If responsestring <> "" Then
                ' The validator works on the raw, undecoded values. Its first row carries the
                ' verdict that is read on the next line.
                MainDataset = Checkvalidadmin_imei(values, fields)

                ' The validator signals success with Error_Code "500" together with Error_Message
                ' "Sucess", compared exactly as written. And, unlike AndAlso, evaluates both
                ' sides, and a result with no table or no row throws into the Catch.
                If MainDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And MainDataset.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' Every argument passes through obj1.Decode before it reaches the data layer.
                    ' An exception from Decode or from the save ends in the Catch block.
                    encDataset = obj.ProfileNomeneeADataSave(obj1.Decode(Fund), obj1.Decode(PAN), obj1.Decode(NomName), obj1.Decode(NomRelation), obj1.Decode(NomDOB), obj1.Decode(NomAdd), obj1.Decode(NomCity), obj1.Decode(NomState), obj1.Decode(NomCountry), obj1.Decode(NomPIN), obj1.Decode(Slno), obj1.Decode(Customfund), obj1.Decode(GuardianPan), obj1.Decode(GuardianName))
                    ' An error code is read only when the result has two or more tables. A result
                    ' with a single table goes to the Else branch, where it is returned and logged
                    ' as a failure without its code being checked.
                    If encDataset.Tables.Count > 1 Then
                        ' Error_Code "0" in the first row of the first table means success.
                        ' Together with the ElseIf below, the two branches cover every value, so
                        ' this inner If always returns.
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            ' The same DataSet that carries the status row is serialized as the
                            ' response, so the caller gets the status and the data in one JSON
                            ' string.
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Success writes the RES row with flag "Y" and, unlike every failure
                            ' branch, does not call WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Failures write the RES row with flag "N". WriteLog then receives the
                            ' new row's KMR_Slno, the response JSON, the current time, the method
                            ' name and the prepared request string.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        ' Here the table count alone decides failure, so this path logs with "N"
                        ' even though no error code was examined.
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' The validator's own DataSet becomes the response, so the caller sees its
                    ' error code and message and no data-layer call is made.
                    response = serialize.Serialize(ToDictionary(MainDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception, whether from logging, validation, decoding or the data layer, becomes
            ' a Code0115 error that carries the exception message and is serialized like a normal
            ' response.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' If the exception came from or before the REQ insert, dsreq may be Nothing or have no
            ' row, and reading it would throw again. This nested Try keeps that second exception
            ' inside the method.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Fetches NAV graph data from fnGetNavGraph for a decoded fund, scheme, plan and flag, with
    ''' the same validation, serialization and logging steps as SaveNomineeDetails.
    ''' </summary>
    Public Function GetNAVGraph(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal flag As String) As String Implements ISmartService.GetNAVGraph
        Try
            Dim MainDataset As DataSet
            ' Bound 8 gives nine slots, matching the nine names in fields, so every parameter is
            ' both validated and recorded in the request string.
            Dim values As String() = New String(8) {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Scheme, Plan, flag}
            Dim fields As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Scheme, Plan, flag"
            methodname = "GetNAVGraph"
            responsestring = Preparereqrespstring(methodname, values, fields)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                ' A failed validation skips the data layer entirely, so fnGetNavGraph is reached
                ' only for callers the validator accepts.
                MainDataset = Checkvalidadmin_imei(values, fields)

                If MainDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And MainDataset.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' Only these four decoded values go to the data layer. The credentials, IMEI,
                    ' OS and APKVer serve only the validation and the log.
                    encDataset = obj.fnGetNavGraph(obj1.Decode(Fund), obj1.Decode(Scheme), obj1.Decode(Plan), obj1.Decode(flag))
                    ' A result with a single table skips the Error_Code check and takes the
                    ' failure path in the Else branch.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Success logs only the RES row with flag "Y" and returns the JSON
                            ' without calling WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(MainDataset))
                    ' The request row's KMR_Slno links this failure entry to the REQ entry written
                    ' at the start of the call.
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' The Code0115 error built from the exception message is returned whether or not the
            ' logging below succeeds.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' On success this returns a bare string, either an eKYC page address carrying a request id or
    ''' the word FAILED. Validation failures and exceptions still return JSON, and the success path
    ''' writes no RES log.
    ''' </summary>
    Public Function ChkeKYC(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal UserID As String, ByVal Adhaarno As String, ByVal AgencyCode As String, ByVal AgencyTransactionID As String, ByVal Pan As String, ByVal PanName As String, ByVal Mobile As String, ByVal EmailID As String, ByVal Refno As String) As String Implements ISmartService.ChkeKYC
        ' value is declared before the Try so it exists on every path. It first holds the
        ' generated request id and then the string that is returned.
        Dim value As String = ""
        Try
            Dim MainDataset As DataSet

            ' Bound 13 gives 14 slots matching the 14 names, with Adhaarno labelled Aadhar. Refno
            ' is not included, so it is neither validated nor logged, although the token and the
            ' request below use it.
            Dim values As String() = New String(13) {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, UserID, Adhaarno, AgencyCode, AgencyTransactionID, Pan, PanName, Mobile, EmailID}
            Dim fields As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, UserID, Aadhar, AgencyCode, AgencyTransactionID, Pan, PanName, Mobile, EmailID"
            methodname = "ChkeKYC"
            responsestring = Preparereqrespstring(methodname, values, fields)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            ' This runs before the empty-string check, so an exception here is reported through
            ' the Catch block like any other.
            Dim AgencyCodedi As String = TamperProofStringDecode(pass, "<DECODE_KEY>")
            If responsestring <> "" Then
                MainDataset = Checkvalidadmin_imei(values, fields)

                ' Every eKYC step below runs only after the validator's "500" and "Sucess" pair is
                ' found.
                If MainDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And MainDataset.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' Convert.ToInt32 throws on a decoded agency code that is not a whole number
                    ' within Int32 range. That stops the call before any token or request is made
                    ' and returns Code0115 JSON.
                    Dim code As Integer = Convert.ToInt32(obj1.Decode(AgencyCode))
                    Dim chk As ValneTia.checkekycNEW1.Clientsnew
                    chk = New ValneTia.checkekycNEW1.Clientsnew()
                    ' The token is requested for the decoded Refno. It must exist before
                    ' GenerateDataRequest, which takes it as an argument.
                    Dim requestToken As String = chk.RequestToken(obj1.Decode(Refno), "<TOKEN_PASSWORD>")
                    ' The decoded agency code, Refno, Aadhaar number, PAN, PAN name, mobile and
                    ' email occupy fixed positions in this call, so their order must match the
                    ' method's signature.
                    value = chk.GenerateDataRequest("2703", obj1.Decode(AgencyCode), obj1.Decode(Refno), obj1.Decode(Adhaarno), obj1.Decode(Pan), obj1.Decode(PanName), obj1.Decode(Mobile), obj1.Decode(EmailID), "1", "", "", "", "", requestToken, "", "", "")
                    ' An empty result is treated as failure, and the caller gets the plain text
                    ' FAILED instead of JSON.
                    If value = "" Then
                        value = "FAILED"
                    Else
                        ' A non-empty result becomes the requestid query value. For a result of
                        ' ABC, the caller receives the page address ending in requestid=ABC.
                        value = "https://ekyc.example/Partner_withckyc_fp_otp.aspx?requestid=" + value
                    End If
                    ' Trim strips surrounding whitespace from either outcome and leaves FAILED
                    ' unchanged.
                    Return value.Trim
                Else
                    serialize = New JavaScriptSerializer()
                    ' The rejection reply is JSON even though the success reply of this method is
                    ' plain text, so callers must handle both shapes.
                    response = serialize.Serialize(ToDictionary(MainDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Passes the decoded fund, scheme, plan, account number, units, amount, trdt and ttrtype to
    ''' fncExitloadcalculate and returns its DataSet as JSON, after the usual validation and request
    ''' logging.
    ''' </summary>
    Public Function exitloadcalc(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal fund As String, ByVal scheme As String, ByVal plan As String, ByVal acno As String, ByVal units As String, ByVal Amount As String, ByVal trdt As String, ByVal ttrtype As String) As String Implements ISmartService.exitloadcalc
        Try
            Dim MainDataset As DataSet
            ' Bound 12 gives 13 slots, matching the 13 names in fields, in the same order.
            Dim values As String() = New String(12) {Adminusername, Adminpassword, IMEI, OS, APKVer, fund, scheme, plan, acno, units, Amount, trdt, ttrtype}
            Dim fields As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Scheme, Plan, acno, units, Amount, trdt, ttrtype"
            methodname = "exitloadcalc"
            responsestring = Preparereqrespstring(methodname, values, fields)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                MainDataset = Checkvalidadmin_imei(values, fields)

                If MainDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And MainDataset.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' units and Amount arrive as decoded strings, and no numeric parsing happens
                    ' here, so no format error can arise in this method before the data-layer
                    ' call.
                    encDataset = obj.fncExitloadcalculate(obj1.Decode(fund), obj1.Decode(scheme), obj1.Decode(plan), obj1.Decode(acno), obj1.Decode(units), obj1.Decode(Amount), obj1.Decode(trdt), obj1.Decode(ttrtype))
                    ' A result with fewer than two tables is returned as is and logged as a
                    ' failure.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Only this branch logs with flag "Y". Every other branch in the
                            ' method logs "N" and calls WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' The validator's DataSet is the response, so the caller sees its code and
                    ' message.
                    response = serialize.Serialize(ToDictionary(MainDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Exceptions from any step above, including the REQ insert, become Code0115 JSON
            ' carrying the exception message.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Returns the profile data that fnProfilepercentage builds for one decoded user id, using the
    ''' same validate, call, serialize and log steps as the other methods.
    ''' </summary>
    Public Function Profilepercentage(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal UserID As String) As String Implements ISmartService.Profilepercentage
        Try
            Dim MainDataset As DataSet
            ' Bound 6 gives seven slots, matching the seven names. UserID is labelled Userid in
            ' fields.
            Dim values As String() = New String(6) {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, UserID}
            Dim fields As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Userid"
            methodname = "Profilepercentage"
            responsestring = Preparereqrespstring(methodname, values, fields)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                MainDataset = Checkvalidadmin_imei(values, fields)

                If MainDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And MainDataset.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' Only the user id reaches the data layer. Fund is validated and logged but
                    ' not passed on.
                    encDataset = obj.fnProfilepercentage(obj1.Decode(UserID))
                    ' A single-table result skips the status check and falls to the Else failure
                    ' branch.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The success path records the RES row with "Y" and returns without
                            ' WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' The rejection DataSet from the validator is returned unchanged as JSON.
                    response = serialize.Serialize(ToDictionary(MainDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' The exception message is carried in the Code0115 response, so it reaches the caller
            ' as well as the log.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
End Class
