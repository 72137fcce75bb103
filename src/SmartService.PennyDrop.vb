' Implements service operations that check WhatsApp messages, look up agent names and validate
' PANs, plus helpers for bank-account penny-drop checks. The three service operations share one
' pipeline. They build a request string from the raw arguments, write a REQ log row, validate the
' admin credentials and device through Checkvalidadmin_imei, call the business object with decoded
' arguments, serialize the resulting DataSet to JSON and write a RES log row. The request log must
' be written first, because its KMR_Slno is passed to the business call and to every response log.
' fuzzyload scores two names through an HTTP service. PennydropValidate and Pennydropupdate run
' stored procedures on the connection built from the KARVYMFS setting.
Imports System.Data
Imports System.Web.UI
Imports System.Data.SqlClient
Imports DotNetIntegrationKit
Imports System.Configuration
Imports System.IO
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports Microsoft.ReportingServices.RdlExpressions.ExpressionHostObjectModel
Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports System.Net
Imports System.Collections.Generic
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' Returns a JSON string on every path that reaches a Return: the business result when
    ''' validation passes, the validation DataSet when it fails, or a Code0115 error payload on any
    ''' exception. If Preparereqrespstring yields an empty string, the Try block ends without a
    ''' Return and the caller receives Nothing.
    ''' </summary>
    Function Ktarck_CheckWhatsappMessage(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, _
                                         ByVal OS As String, ByVal APKVer As String, ByVal mobNo As String, ByVal msgType As String, _
                                         ByVal source As String, ByVal tmpltName As String, ByVal locale As String, ByVal policy As String, _
                                         ByVal invDistFlag As String, ByVal entDate As String, ByVal ihno As String, ByVal amount As String, _
                                         ByVal apiHeader As String, ByVal fund As String, ByVal trtype As String, ByVal folio As String, _
                                         ByVal scheme As String, ByVal toscheme As String, ByVal untamtflag As String, ByVal umrno As String, _
                                         ByVal bankname As String, ByVal urn As String, ByVal whatsappflag As String) As String Implements ISmartService.Ktarck_CheckWhatsappMessage
        Try
            ' Only the mobile number is decoded up front. It is then normalised and passed on
            ' already decoded, while every other argument stays encoded until the business call.
            mobNo = obj1.Decode(mobNo)
            ' Length is compared with the string "10", which VB converts to a number. A ten-digit
            ' number gains the 91 prefix, so 10 digits become 12; a number of any other length
            ' passes through unchanged.
            If mobNo.Length = "10" Then
                mobNo = "91" + mobNo
            End If
            ' The order of data must match the comma-separated names in paramname, since both are
            ' handed together to Preparereqrespstring and Checkvalidadmin_imei. mobNo here is the
            ' decoded, prefixed value, while the other entries are the raw inputs.
            Dim data() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, mobNo, msgType, source, tmpltName, locale, policy, _
            invDistFlag, entDate, ihno, amount, apiHeader, fund, trtype, folio, scheme, toscheme, untamtflag, umrno, bankname, urn, whatsappflag}
            Dim paramname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, mobNo, msgType, source, tmpltName, locale, policy,  invDistFlag, entDate, ihno, amount, apiHeader, fund, trtype, folio, scheme, toscheme, untamtflag, umrno, bankname, urn, whatsappflag"
            methodname = "Ktarck_CheckWhatsappMessage"
            ' methodname and responsestring are assigned before any logging so the catch block can
            ' reuse them.
            responsestring = Preparereqrespstring(methodname, data, paramname)
            ' Writes the request log row with type REQ. KMR_Slno in its first table links the
            ' business call and the later response log to this request.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            ' An empty request string skips validation and all response logging.
            If (Not responsestring = "") Then
                Dim ds As DataSet = Checkvalidadmin_imei(data, paramname)
                ' The pass condition is Error_Code 500 together with the message text exactly as
                ' spelled here. Any other pair returns the validation DataSet itself as the
                ' response. And does not short-circuit, so both cells are read even when the code
                ' differs.
                If (ds.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess") Then
                    ' The request's KMR_Slno goes in as the first argument. mobNo is passed as
                    ' already decoded, while every other field is decoded here.
                    encDataset = obj.checkWhatsappMessage(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, mobNo, obj1.Decode(msgType), obj1.Decode(source), obj1.Decode(tmpltName), obj1.Decode(locale), obj1.Decode(policy), obj1.Decode(invDistFlag), obj1.Decode(entDate), obj1.Decode(ihno), obj1.Decode(amount), obj1.Decode(apiHeader), obj1.Decode(fund), obj1.Decode(trtype), obj1.Decode(folio), obj1.Decode(scheme), obj1.Decode(toscheme), obj1.Decode(untamtflag), obj1.Decode(umrno), obj1.Decode(bankname), obj1.Decode(urn), obj1.Decode(whatsappflag))
                    ' A result with more than one table is split on the status in its first table.
                    ' A result with fewer tables is returned as it is and logged as a failure.
                    If (encDataset.Tables.Count > 1) Then
                        ' Error_Code 0 in the first table means success: the response is logged
                        ' with flag Y and no WriteLog entry is made.
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The logged content is responsestring, the request text, not the JSON
                            ' being returned.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            ' Any non-zero Error_Code is still serialized and returned to the
                            ' caller, but it is logged with flag N and also written through
                            ' WriteLog.
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            ' WriteLog gets the response log's own KMR_Slno, the returned JSON and
                            ' the request text, so a failure can be traced in both logs.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' Serializes whatever the business call returned, even with fewer than two
                        ' tables.
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' On a failed admin or device check, the DataSet from Checkvalidadmin_imei is
                    ' what the caller sees.
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' Any exception is answered with error code 115 and the exception message. The catch
            ' reads dsreq, so it logs only when the request log row exists.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    Public Function PennyDrop(ByVal IFSC As String, ByVal AccountNo As String, ByVal MobileNo As String, ByVal PAN As String, ByVal InvestorName As String) As String Implements ISmartService.PennyDrop
        Return ""
    End Function
    ''' <summary>
    ''' Posts the investor and beneficiary names to a name-scoring HTTP service and maps its
    ''' decision to "Y" or "N". Any failure, including a network error, unparseable JSON or a
    ''' missing decision key, is logged. The function then ends without a Return, so the caller
    ''' receives Nothing rather than "N".
    ''' </summary>
    Public Function fuzzyload(ByVal BeneName As String, ByVal InvestorName As String) As String

        Try
            Dim responseFromServer As String
            ' WebRequest.Create returns a WebRequest. The assignment to HttpWebRequest relies on
            ' the http scheme producing that type.
            Dim request As HttpWebRequest = WebRequest.Create("http://namematch.example:1729/scores")

            ' Set the ContentType property of the WebRequest
            request.ContentType = "application/json"
            ' Set the method request to POST.
            request.Method = "POST"

            ' This sets a process-wide ServicePointManager flag, so it affects other outgoing HTTP
            ' requests in the same application domain, not just this one.
            ServicePointManager.Expect100Continue = True
            Dim JSON As String
            Using streamWriter As New StreamWriter(request.GetRequestStream())
                ' JsonConvert.ToString quotes and escapes each trimmed name, so quotes or
                ' backslashes in a name cannot break the JSON. The investor goes in as Name1 and
                ' the beneficiary as Name2. The thresholds 60 and 90 are sent as strings.
                JSON = "{ ""Name1"":" & JsonConvert.ToString(Trim(InvestorName)) & ",""Name2"":" & JsonConvert.ToString(Trim(BeneName)) & ",""low_th"":""60"",""upp_th"":""90""}"
                streamWriter.Write(JSON)
                streamWriter.Flush()
                streamWriter.Close()
            End Using

            'Get response
            Dim response As HttpWebResponse = request.GetResponse()
            'Get the response stream into a reader
            Using reader As New StreamReader(response.GetResponseStream())
                'Read the contents
                responseFromServer = reader.ReadToEnd()
            End Using
            ' The request JSON and the raw reply are logged before parsing, so a reply that later
            ' fails to parse is still recorded.
            WriteLog(JSON, responseFromServer, DateTime.Now.ToString, "FUZZY", "Pennydrop")
            ' The reply must be a JSON object. result("decision") throws if the key is absent,
            ' which lands in the catch.
            Dim result As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(responseFromServer)

            Dim decision As String = result("decision").ToString
            ' The comparison is exact and case-sensitive: "Approved" gives Y, while "approved",
            ' any other decision text or an empty value gives N.
            If Not decision = "Approved" Then
                decision = "N"
            Else
                decision = "Y"
            End If
            Return decision
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "Pennydrop", "fuzzyload")
        End Try
    End Function
    ''' <summary>
    ''' Runs Ktrack_PennyDropValidate with the IFSC, account, customer reference, mobile number and
    ''' PAN, and returns whatever tables it yields. Though Private, it is reachable through
    ''' ISmartService because it implements that member. On any exception it logs the error and ends
    ''' without a Return, so the caller gets Nothing instead of the empty DataSet.
    ''' </summary>
    Private Function PennydropValidate(IFSCcode As String, bnkacno As String, custno As String, Mobileno As String, PAN As String) As DataSet Implements ISmartService.PennydropValidate
        Dim res As New DataSet()
        Try
            ' ToString throws if the KARVYMFS setting is missing, which the catch turns into a
            ' Nothing result.
            encodedConnection = ConfigurationManager.AppSettings("KARVYMFS").ToString

            ' The stored connection string is decoded with the KBCONSTR key before use. The Using
            ' blocks dispose the adapter and connection even when Fill throws.
            Using con As New SqlConnection(objdata.TamperProofStringDecode(encodedConnection, "KBCONSTR"))
                Using da As New SqlDataAdapter("Ktrack_PennyDropValidate", con)
                    da.SelectCommand.CommandType = CommandType.StoredProcedure
                    ' All five parameters are VarChar with size 100, so longer values are cut to
                    ' 100 characters when sent.
                    da.SelectCommand.Parameters.Add("@IFSCCODE", SqlDbType.VarChar, 100).Value = IFSCcode
                    da.SelectCommand.Parameters.Add("@BankAccountNo", SqlDbType.VarChar, 100).Value = bnkacno
                    da.SelectCommand.Parameters.Add("@Customerreferenceno", SqlDbType.VarChar, 100).Value = custno
                    da.SelectCommand.Parameters.Add("@Mobileno", SqlDbType.VarChar, 100).Value = Mobileno
                    da.SelectCommand.Parameters.Add("@PAN", SqlDbType.VarChar, 100).Value = PAN
                    ' CommandTimeout is in seconds, so the procedure may run for up to 1000
                    ' seconds, about 16.7 minutes, before a timeout exception.
                    da.SelectCommand.CommandTimeout = 1000
                    ' Fill opens and closes the connection itself, and each result set of the
                    ' procedure becomes one table in res.
                    da.Fill(res)
                End Using
            End Using

            Return res
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "Pennydrop", "PennydropValidate")
        End Try
    End Function
    ''' <summary>
    ''' Runs Ktrack_PennyDropStatusUpdate with the beneficiary name and status for an IFSC and
    ''' account, and returns any tables it selects. Like PennydropValidate, it is reachable through
    ''' the interface and returns Nothing after logging on any exception.
    ''' </summary>
    Private Function Pennydropupdate(IFSCcode As String, bnkacno As String, beneeficaryname As String, status As String) As DataSet Implements ISmartService.Pennydropupdate
        Dim res As New DataSet()
        Try
            encodedConnection = ConfigurationManager.AppSettings("KARVYMFS").ToString
            Using con As New SqlConnection(objdata.TamperProofStringDecode(encodedConnection, "KBCONSTR"))
                Using da As New SqlDataAdapter("Ktrack_PennyDropStatusUpdate", con)
                    da.SelectCommand.CommandType = CommandType.StoredProcedure
                    da.SelectCommand.Parameters.Add("@IFSCCODE", SqlDbType.VarChar, 100).Value = IFSCcode
                    da.SelectCommand.Parameters.Add("@BankAccountNo", SqlDbType.VarChar, 100).Value = bnkacno
                    da.SelectCommand.Parameters.Add("@Beneficaryname", SqlDbType.VarChar, 100).Value = beneeficaryname
                    ' status is passed through unchanged; this method checks none of the values.
                    da.SelectCommand.Parameters.Add("@status", SqlDbType.VarChar, 100).Value = status

                    da.SelectCommand.CommandTimeout = 1000
                    ' The procedure runs through SelectCommand and Fill, so only rows it selects
                    ' come back in res.
                    da.Fill(res)
                End Using
            End Using

            Return res
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "Pennydrop", "Pennydropupdate")
        End Try
    End Function
    ''' <summary>
    ''' Uses the same pipeline as the WhatsApp check but has no mobile-number handling. Every
    ''' argument goes into data still encoded, and only Fund and AgentCode are decoded for
    ''' GetAgentName. An empty request string leaves the Try without a Return, giving Nothing.
    ''' </summary>
    Function ktrack_getAgentName(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal AgentCode As String) As String Implements ISmartService.ktrack_getAgentName
        Try
            Dim data() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, AgentCode}
            Dim paramname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, AgentCode"
            methodname = "ktrack_getAgentName"
            responsestring = Preparereqrespstring(methodname, data, paramname)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If (Not responsestring = "") Then
                Dim ds As DataSet = Checkvalidadmin_imei(data, paramname)
                ' Error_Code 500 with that exact message is the pass condition; anything else
                ' returns the validation DataSet.
                If (ds.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess") Then
                    encDataset = obj.GetAgentName(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(Fund), obj1.Decode(AgentCode))
                    ' A multi-table result is split on the first table's Error_Code. A result with
                    ' fewer tables is treated as a failure but still returned to the caller.
                    If (encDataset.Tables.Count > 1) Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' A success writes no WriteLog entry; only the RES row with flag Y
                            ' records it.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' An exception becomes a Code0115 payload carrying the exception message, which is
            ' returned even when the logging below fails.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Follows the same pipeline, decoding Pan, CustomFund, ModuleName and UserId for validatePan.
    ''' Unlike the other two operations, every response log row here stores the JSON response rather
    ''' than the request text. WriteLog still receives the request text as its last argument.
    ''' </summary>
    Function ValidatePAN(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Pan As String, ByVal CustomFund As String, ByVal ModuleName As String, ByVal UserId As String) As String Implements ISmartService.ValidatePAN

        Try
            Dim data() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Pan, CustomFund, ModuleName, UserId}
            Dim paramname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Pan, CustomFund, ModuleName, UserId"
            methodname = "ValidatePAN"
            responsestring = Preparereqrespstring(methodname, data, paramname)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If (Not responsestring = "") Then
                Dim ds As DataSet = Checkvalidadmin_imei(data, paramname)
                ' A failed admin or device check returns the validation DataSet as JSON.
                If (ds.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess") Then
                    encDataset = obj.validatePan(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(Pan), obj1.Decode(CustomFund), obj1.Decode(ModuleName), obj1.Decode(UserId))
                    If (encDataset.Tables.Count > 1) Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Passing response here means the RES row holds the JSON sent to the
                            ' caller.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", response, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", response, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", response, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", response, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' The exception path also logs the error JSON rather than the request text.
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", response, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

End Class
