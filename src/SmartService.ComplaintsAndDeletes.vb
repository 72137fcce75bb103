Imports ValneTia.PrisavoService
Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.Data.SqlClient
Imports System.Data
Imports System.Security.Cryptography
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.IO.Compression
Imports Model
Imports System.Web
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports Newtonsoft.Json
Imports System.Xml.Serialization

Partial Public Class SmartService
    Implements ISmartService
#Region "Declarations"
#End Region

    ''' <summary>
    ''' Five service operations share one pipeline. The arguments are packed with their names into a
    ''' request string and logged as a "REQ" row, the caller is checked by Checkvalidadmin_imei, and
    ''' the decoded business arguments go to one data call on obj. The resulting DataSet is returned
    ''' as JSON via ToDictionary, with a "RES" log row keyed by the request's KMR_Slno marked "Y" or
    ''' "N"; non-success outcomes are also sent to WriteLog. methodname, responsestring, dsreq,
    ''' encDataset, respDataset, serialize and response are not declared in these methods, so every
    ''' call writes state shared across the class, and exceptions become a JSON error built from
    ''' Errorcode.Code0115.
    ''' </summary>
    Public Function Ktrackcomplaint(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Name As String, ByVal Folio As String, ByVal Email As String, ByVal Mobile As String, ByVal Content As String, ByVal pan As String, ByVal qrytype As String) As String Implements ISmartService.Ktrackcomplaint
        Try
            ' New String(12) sets the upper bound to 12, so the array has 13 slots, one for each
            ' argument from Adminusername through qrytype. The bound and the initializer list must
            ' grow together or the declaration no longer compiles.
            Dim strparams As String() = New String(12) {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Name, Folio, Email, Mobile, Content, pan, qrytype}
            ' The names are listed in the same order as strparams, so entry n of this list labels
            ' element n of the array. Both are always passed together to Preparereqrespstring and
            ' Checkvalidadmin_imei.
            Dim reqparams As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Name, Folio, Email, Mobile, Content,pan,qrytype"
            ' The name is set first because Preparereqrespstring embeds it in the request string
            ' and WriteLog reuses it on every failure branch below.
            methodname = "Ktrack_complaint"
            responsestring = Preparereqrespstring(methodname, strparams, reqparams)
            ' The request is logged before any validation, so rejected calls still leave a "REQ"
            ' row. The KMR_Slno in row 0 of this result is the key that every later "RES" row of
            ' this call points back to.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, [String].Empty, [String].Empty, "REQ", "Y")
            ' Validation and the data call run only when Preparereqrespstring produced a non-empty
            ' string.
            If responsestring <> "" Then
                ' The still-encoded argument array is validated as received; only the business
                ' fields are decoded, and only when they are handed to the data call.
                Dim datset As DataSet = Checkvalidadmin_imei(strparams, reqparams)
                ' The caller passes only when row 0 of the first table holds Error_Code "500"
                ' together with Error_Message "Sucess", spelled exactly so. VB's And evaluates
                ' both sides, so both columns must exist on that row. Any other pair goes to the
                ' outer Else, and the validation DataSet itself becomes the response.
                If datset.Tables(0).Rows(0)("Error_Code").ToString() = "500" And datset.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' The request's KMR_Slno is passed ahead of the decoded fields, which ties the
                    ' saved complaint to its log row.
                    encDataset = obj.SaveKtrackcomplaint(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(Name), obj1.Decode(Folio), obj1.Decode(Email), obj1.Decode(Mobile), obj1.Decode(Content), obj1.Decode(pan), obj1.Decode(qrytype))
                    ' A result with fewer than two tables skips the Error_Code check and is
                    ' returned as a failure exactly as received.
                    If encDataset.Tables.Count > 1 Then
                        ' Error_Code "0" in row 0 of the first table is the only success case. It
                        ' is logged with flag "Y" and is the one outcome that skips WriteLog.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The empty second argument and the request's KMR_Slno mark this as
                            ' the response row matching the earlier "REQ" row.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, [String].Empty, responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            ' Any code other than "0" is serialized unchanged, so the caller sees
                            ' the data layer's own code and message.
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Failures are logged with flag "N", as on every other non-success
                            ' branch of these methods.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, [String].Empty, responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            ' WriteLog receives the KMR_Slno of the response row just written, not
                            ' the request's, along with the JSON, the current time as text, the
                            ' operation name and the request string.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' The data call returned zero or one table. That DataSet is still
                        ' serialized through ToDictionary, so the caller sees whatever it holds.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, [String].Empty, responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' The caller sees the validation result rather than any data result, because
                    ' the data call was never made.
                    response = serialize.Serialize(ToDictionary(datset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, [String].Empty, responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' Any exception from the steps above, including a missing table, row or column, lands
            ' here. The exception text is returned to the caller under Errorcode.Code0115.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' Logging is guarded separately because dsreq may not have been assigned by this call,
            ' or the log call may itself throw. Either way the error JSON built above is still
            ' returned.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, [String].Empty, responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Deletes the bank details identified by PAN, Slno and Customfund, after the same request
    ''' logging and admin/device check as Ktrackcomplaint. Unlike the complaint save, the data call
    ''' receives no log serial number.
    ''' </summary>
    Public Function DeleteBankDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal PAN As String, ByVal Slno As String, ByVal Customfund As String) As String Implements ISmartService.DeleteBankDetails
        Try
            ' The upper bound of 7 gives 8 slots, matching the eight parameters in order.
            Dim strparams As String() = New String(7) {Adminusername, Adminpassword, IMEI, OS, APKVer, PAN, Slno, Customfund}
            Dim reqparams As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, PAN,  Slno, Customfund"
            methodname = "DeleteBankDetails"
            responsestring = Preparereqrespstring(methodname, strparams, reqparams)
            ' The "REQ" row is written before validation, so a rejected delete attempt is still
            ' recorded.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, [String].Empty, [String].Empty, "REQ", "Y")
            Dim decodedPass As String = TamperProofStringDecode(pass, "KBCONSTR")
            ' Validation and the delete run only when the request string is non-empty.
            If responsestring <> "" Then
                Dim datset As DataSet = Checkvalidadmin_imei(strparams, reqparams)
                ' The delete runs only after the same "500"/"Sucess" validation pair; otherwise
                ' nothing is removed and the validation result is returned.
                If datset.Tables(0).Rows(0)("Error_Code").ToString() = "500" And datset.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' Only the three decoded identifiers reach Delete_BankDetails, so the
                    ' request's KMR_Slno links to this delete only through the log rows.
                    encDataset = obj.Delete_BankDetails(obj1.Decode(PAN), obj1.Decode(Slno), obj1.Decode(Customfund))
                    ' The success rules match the complaint save: at least two tables, then
                    ' Error_Code "0" in row 0 of the first.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' A successful delete is logged with flag "Y" and produces no WriteLog
                            ' entry.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, [String].Empty, responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' A delete refused by the data layer is logged with flag "N" and its
                            ' DataSet is returned unchanged.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, [String].Empty, responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        ' A result with fewer than two tables is treated as a failed delete.
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, [String].Empty, responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' Rejected callers get the validation DataSet back.
                    response = serialize.Serialize(ToDictionary(datset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, [String].Empty, responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' The exception message goes back to the caller under Code0115, which all five methods
            ' use for this case.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' The log rows are written inside their own Try, so a failure there cannot replace
                ' the error JSON.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, [String].Empty, responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Removes a nominee record. Its parameters, argument array and branch structure are identical
    ''' to DeleteBankDetails; only methodname and the data call differ, so a change to the shared
    ''' shape affects both delete paths.
    ''' </summary>
    Public Function DeleteNominee(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal PAN As String, ByVal Slno As String, ByVal Customfund As String) As String Implements ISmartService.DeleteNominee
        Try
            ' Eight slots, upper bound 7, in the same order as the parameter list.
            Dim strparams As String() = New String(7) {Adminusername, Adminpassword, IMEI, OS, APKVer, PAN, Slno, Customfund}
            Dim reqparams As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, PAN,  Slno, Customfund"
            ' This name is the only thing that separates these log rows and WriteLog entries from
            ' DeleteBankDetails, whose request strings otherwise carry the same fields.
            methodname = "DeleteNominee"
            responsestring = Preparereqrespstring(methodname, strparams, reqparams)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, [String].Empty, [String].Empty, "REQ", "Y")
            Dim decodedPass As String = TamperProofStringDecode(pass, "KBCONSTR")
            If responsestring <> "" Then
                Dim datset As DataSet = Checkvalidadmin_imei(strparams, reqparams)
                ' Without the "500"/"Sucess" pair no nominee is deleted.
                If datset.Tables(0).Rows(0)("Error_Code").ToString() = "500" And datset.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' As in the bank delete, the decoded PAN, Slno and Customfund are passed
                    ' without the request serial number.
                    encDataset = obj.Delete_NomineeDetails(obj1.Decode(PAN), obj1.Decode(Slno), obj1.Decode(Customfund))
                    ' A result with two or more tables goes on to the status code check; anything
                    ' smaller is returned as a failure.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Success ends with a single "Y" log row and no WriteLog call.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, [String].Empty, responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, [String].Empty, responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            ' A non-zero code is also written to WriteLog under the response row's
                            ' serial number.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, [String].Empty, responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' Validation failure is returned as received from Checkvalidadmin_imei.
                    response = serialize.Serialize(ToDictionary(datset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, [String].Empty, responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' The error response carries ex.Message, so any failure in the steps above surfaces to
            ' the caller as text.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, [String].Empty, responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Returns the result of fn_GetFoliosForSIPCancelation for a fund, PAN, Trtype and InvDistFlag,
    ''' using the same logging, validation and status rules as the other operations.
    ''' </summary>
    Public Function GetFoliosForSIPCancelation(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Pan As String, ByVal Trtype As String, ByVal InvDistFlag As String) As String Implements ISmartService.GetFoliosForSIPCancelation
        Try
            ' New String(8) gives nine slots, from Adminusername through InvDistFlag.
            Dim strparams As String() = New String(8) {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Pan, Trtype, InvDistFlag}
            Dim reqparams As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Pan, Trtype, InvDistFlag"
            methodname = "GetFoliosForSIPCancelation"
            responsestring = Preparereqrespstring(methodname, strparams, reqparams)
            ' The request row is recorded first; its KMR_Slno is later passed to the lookup
            ' itself.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, [String].Empty, [String].Empty, "REQ", "Y")
            Dim decodedPass As String = TamperProofStringDecode(pass, "KBCONSTR")
            If responsestring <> "" Then
                Dim datset As DataSet = Checkvalidadmin_imei(strparams, reqparams)
                ' The lookup runs only for a caller validated with the "500"/"Sucess" pair.
                If datset.Tables(0).Rows(0)("Error_Code").ToString() = "500" And datset.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' Like the complaint save, the lookup receives the request's KMR_Slno ahead of
                    ' the four decoded filters.
                    encDataset = obj.fn_GetFoliosForSIPCancelation(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(Pan), obj1.Decode(Trtype), obj1.Decode(InvDistFlag))
                    ' Only a result with two or more tables is checked for Error_Code; a smaller
                    ' result is returned as a failure.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' A lookup with Error_Code "0" is logged as "Y", and the whole DataSet
                            ' is returned.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, [String].Empty, responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Non-zero codes are logged as "N" and passed to WriteLog with the
                            ' operation name "GetFoliosForSIPCancelation".
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, [String].Empty, responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, [String].Empty, responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' The validation DataSet is serialized in place of lookup data.
                    response = serialize.Serialize(ToDictionary(datset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, [String].Empty, responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' The exception falls back to the same Code0115 error shape used across this class.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, [String].Empty, responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Looks up a status for a fund and mobile number through fn_KOTMSTATUSByMobile. The flow is
    ''' the same as the folio lookup, with fewer arguments.
    ''' </summary>
    Public Function KOTMSTATUSByMobile(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Mobile As String) As String Implements ISmartService.KOTMSTATUSByMobile
        Try
            ' An upper bound of 6 yields seven slots, the five caller fields followed by Fund and
            ' Mobile.
            Dim strparams As String() = New String(6) {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Mobile}
            Dim reqparams As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Mobile"
            methodname = "KOTMSTATUSByMobile"
            responsestring = Preparereqrespstring(methodname, strparams, reqparams)
            ' The "REQ" row is written before validation, and its KMR_Slno feeds both the lookup
            ' and the later response rows.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, [String].Empty, [String].Empty, "REQ", "Y")
            Dim decodedPass As String = TamperProofStringDecode(pass, "KBCONSTR")
            If responsestring <> "" Then
                Dim datset As DataSet = Checkvalidadmin_imei(strparams, reqparams)
                ' Only the "500"/"Sucess" pair from Checkvalidadmin_imei lets the lookup run.
                If datset.Tables(0).Rows(0)("Error_Code").ToString() = "500" And datset.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' Only Fund and Mobile are decoded; the serial number is passed as read from
                    ' the request log row.
                    encDataset = obj.fn_KOTMSTATUSByMobile(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(Mobile))
                    ' A lookup returning fewer than two tables goes to the Else branch and is
                    ' logged as a failure.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Success is recorded with flag "Y" against the request's serial
                            ' number.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, [String].Empty, responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' A non-zero status is logged with flag "N", and WriteLog records it
                            ' as well.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, [String].Empty, responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, [String].Empty, responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' For an invalid caller the validation result becomes the response.
                    response = serialize.Serialize(ToDictionary(datset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, [String].Empty, responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any thrown exception becomes the Code0115 error, which includes the exception's
            ' message.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' A failure while logging the error is swallowed so the error JSON is still
                ' returned.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, [String].Empty, responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

End Class
