' Exposes three service operations that run one shared pipeline: each logs the raw arguments as a
' request, checks the admin credentials and device with Checkvalidadmin_imei, decodes the business
' arguments with obj1.Decode, calls a backend method on obj, and returns the resulting DataSet
' serialized to JSON. Every response log entry points back to its request through the KMR_Slno
' serial from the request log and carries a Y or N status, and failures are also written through
' WriteLog. The methods pass data through fields declared outside them (methodname,
' responsestring, dsreq, encDataset, respDataset, response), so each call overwrites them.
' Exceptions become an error-code JSON response instead of propagating.
Imports System.Security.Cryptography

Imports System.Data


Imports System.Web

Imports System.Web.HttpContext

Imports System.Data.SqlClient

Imports System.ServiceModel
Imports System.Web.Script.Serialization
Imports System.ServiceModel.Web
Imports System.Web.UI
Imports System.Windows
Imports System.DBNull
Imports System.Web.Services

Imports Newtonsoft.Json

Imports System.Security.Cryptography.RijndaelManaged
Imports System.Security.Cryptography.Rijndael
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports DotNetIntegrationKit

Imports System.Web.Mail
Imports System.ServiceModel.Activation
Imports System.Data.OleDb


Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' Looks up ARN details from the decoded ARN, PAN, email, mobile and custom fund values.
    ''' customfund is in neither myarray nor myString, so it is decoded and forwarded to
    ''' GetARNDetails but is not part of the logged request string or the validator's input.
    ''' </summary>
    Public Function EvsaVik(adminusername As String, adminpassword As String, imei As String, os As String, apkver As String, ARNcode As String, PAN As String, Email As String, Mobileno As String, customfund As String) As String Implements ISmartService.EvsaVik
        Try

            ' The value array and the name list are passed together to Preparereqrespstring and
            ' Checkvalidadmin_imei and list the same nine names in the same order, so keep them
            ' aligned when adding a parameter.
            Dim myarray() As String = {adminusername, adminpassword, imei, os, apkver, ARNcode, PAN, Email, Mobileno}
            Dim myString = "adminusername, adminpassword, imei, os, apkver, ARNcode, PAN, Email, Mobileno"
            ' methodname is set first because the WriteLog calls in every branch, including the
            ' catch, read it.
            methodname = "EvsaVik"
            responsestring = Preparereqrespstring(methodname, myarray, myString)
            ' The request is logged before validation with REQ/Y, and the KMR_Slno in the first
            ' row of the returned DataSet is the serial that every response entry below refers to.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            ' If Preparereqrespstring returns an empty string, no branch runs, no response is
            ' logged, and the function ends returning Nothing.
            If responsestring <> "" Then
                Dim dsvalidate As DataSet = Checkvalidadmin_imei(myarray, myString)
                ' Validation passes only when Error_Code is "500" and Error_Message is exactly
                ' "Sucess", spelled as the validator returns it; for example 500 with any other
                ' message takes the rejection branch, which returns the validator's own DataSet as
                ' JSON.
                If dsvalidate.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dsvalidate.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then

                    ' Only the business fields are decoded and forwarded, prefixed by the request
                    ' serial; the admin credentials, imei, os and apkver stop at validation.
                    encDataset = obj.GetARNDetails(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(ARNcode), obj1.Decode(PAN), obj1.Decode(Email), obj1.Decode(Mobileno), obj1.Decode(customfund))
                    ' A result with one table counts as failure whatever it contains; only a
                    ' result with two or more tables is inspected further.
                    If encDataset.Tables.Count > 1 Then
                        ' Success is judged from the second table's Error_Code here; any other
                        ' result is treated as a failure below.
                        If (encDataset.Tables(1).Rows(0)("Error_Code").ToString() = "0") Then
                            serialize = New JavaScriptSerializer()
                            ' Every table of the backend DataSet goes through ToDictionary into
                            ' the JSON, so callers get the same shape whether the call succeeded
                            ' or failed.
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Successful responses are logged with status Y and skip WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        Else
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            ' WriteLog gets the response-log serial, not the request serial,
                            ' together with the original request string so the failure can be
                            ' matched to its input.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dsvalidate))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception, including a DataSet with no tables or rows, produces a response built
            ' from Errorcode.Code0115 and the exception message.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' This can fail when the exception came before or during request logging, which is
                ' why it is wrapped separately.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function
    ''' <summary>
    ''' Registers an agent from address, contact, bank, checker and depository fields in one call to
    ''' the backend method of the same name.
    ''' </summary>
    Public Function Empanelment_AgentRegistration(adminusername As String, adminpassword As String, imei As String, os As String, apkver As String, fund As String, arncode As String, name As String, add1 As String, add2 As String, add3 As String, add4 As String, pincode As String, state As String, country As String, contactperson As String, email As String, mobile As String, pan As String, Validitydate As String, DOB As String, Status As String, Category As String, bnk_name As String, branch As String, bnk_city As String, bnk_accno As String, bnk_ifsc As String, bnk_acctype As String, AGENT_REGDT As String, AGENT_BRANCH As String, Checker_date As String, Paymode As String, CheckerIp As String, Hostname As String, Euin As String, errorno As String, errormsg As String, Ihno As String, AMC_Branch As String, rmname As String, Customfund As String, CDSL As String, NSDL As String) As String Implements ISmartService.Empanelment_AgentRegistration
        Try

            ' These 44 entries pair position by position with myString, with email listed twice
            ' and no CheckerIp; CheckerIp is decoded and forwarded below but does not appear in
            ' the logged request.
            Dim myarray() As String = {adminusername, adminpassword, imei, os, apkver, fund, arncode, name, email, add1, add2, add3, add4, pincode,
                state, country, contactperson, email, mobile, pan, Validitydate, DOB, Status, Category, bnk_name, branch,
         bnk_city, bnk_accno, bnk_ifsc, bnk_acctype, AGENT_REGDT, AGENT_BRANCH, Checker_date, Paymode, Hostname,
        Euin, errorno, errormsg, Ihno, AMC_Branch, rmname, Customfund, CDSL, NSDL}
            Dim myString = "adminusername, adminpassword, imei, os, apkver, fund, arncode, name, email, add1, add2, add3, add4, pincode," & _
                           "state, country, contactperson, email, mobile, pan, Validitydate, DOB, Status, Category, bnk_name, branch," & _
                           "bnk_city, bnk_accno, bnk_ifsc, bnk_acctype, AGENT_REGDT, AGENT_BRANCH, Checker_date, Paymode, Hostname," & _
                           "Euin, errorno, errormsg, Ihno, AMC_Branch, rmname,Customfund,CDSL,NSDL"


            ' The logged method name differs from the operation name, so log entries for this
            ' operation appear under Empanelment_Registration.
            methodname = "Empanelment_Registration"
            responsestring = Preparereqrespstring(methodname, myarray, myString)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim dsvalidate As DataSet = Checkvalidadmin_imei(myarray, myString)
                If dsvalidate.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dsvalidate.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then

                    ' The backend takes the request serial and then 39 decoded values by position
                    ' in its own order, which differs from myarray (email follows contactperson,
                    ' CheckerIp sits between Paymode and Hostname), so reordering here changes
                    ' which column gets which value.
                    encDataset = obj.Empanelment_AgentRegistration(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(fund), obj1.Decode(arncode), obj1.Decode(name), obj1.Decode(add1), obj1.Decode(add2), obj1.Decode(add3), obj1.Decode(add4), obj1.Decode(pincode), obj1.Decode(state), obj1.Decode(country), obj1.Decode(contactperson), obj1.Decode(email), obj1.Decode(mobile), obj1.Decode(pan), obj1.Decode(Validitydate), obj1.Decode(DOB), obj1.Decode(Status), obj1.Decode(Category), obj1.Decode(bnk_name), obj1.Decode(branch), obj1.Decode(bnk_city), obj1.Decode(bnk_accno), obj1.Decode(bnk_ifsc), obj1.Decode(bnk_acctype), obj1.Decode(AGENT_REGDT), obj1.Decode(AGENT_BRANCH), obj1.Decode(Checker_date), obj1.Decode(Paymode), obj1.Decode(CheckerIp), obj1.Decode(Hostname),
                    obj1.Decode(Euin), obj1.Decode(errorno), obj1.Decode(errormsg), obj1.Decode(Ihno), obj1.Decode(AMC_Branch), obj1.Decode(rmname), obj1.Decode(Customfund), obj1.Decode(CDSL), obj1.Decode(NSDL))
                    ' A result with one table is failure here too, even if its Error_Code would be
                    ' "0".
                    If encDataset.Tables.Count > 1 Then
                        ' Unlike EvsaVik, both success and failure are judged from the first
                        ' table's Error_Code.
                        If (encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0") Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        ' The backend DataSet is returned as is, so the caller sees whatever error
                        ' row it holds.
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dsvalidate))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' The same error-code response as the other operations; methodname already identifies
            ' which operation failed in the log.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function
    ''' <summary>
    ''' Checks an ARN code against a fund; unlike the other two operations, success depends only on
    ''' the backend returning more than one table, with no Error_Code check.
    ''' </summary>
    Public Function ValidateArncode_Taltevia(adminusername As String, adminpassword As String, imei As String, os As String, apkver As String, Fund As String, Arncode As String) As String Implements ISmartService.ValidateArncode_Taltevia
        Try

            ' Seven values here; the name list must match them in order and count.
            Dim myarray() As String = {adminusername, adminpassword, imei, os, apkver, Fund, Arncode}
            Dim myString = "adminusername, adminpassword, imei, os, apkver, Fund, Arncode"
            methodname = "ValidateArncode_Taltevia"
            ' The request string is built from the raw, still-encoded arguments; decoding happens
            ' only for the backend call.
            responsestring = Preparereqrespstring(methodname, myarray, myString)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim dsvalidate As DataSet = Checkvalidadmin_imei(myarray, myString)
                If dsvalidate.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dsvalidate.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then

                    ' Only Fund and Arncode are decoded and forwarded after the request serial.
                    encDataset = obj.ValidateArncode_Taltevia(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(Arncode))
                    ' Two or more tables means success and a Y log; for example a backend
                    ' returning a single error table takes the N path and is also written by
                    ' WriteLog.
                    If encDataset.Tables.Count > 1 Then
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                        Return response
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' On rejection the validator's DataSet, not the backend's, is serialized,
                    ' since the backend is never called.
                    response = serialize.Serialize(ToDictionary(dsvalidate))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' The exception message is embedded in the JSON returned to the caller.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function

End Class
