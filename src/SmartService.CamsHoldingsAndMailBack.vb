' Exposes service operations that place a mail-back report request and fetch account statement,
' e-mail and portfolio data through the CamsService SOAP client and the data layer. Each operation
' follows one pattern: it packs its arguments into a request string, writes a REQ log row, checks
' the admin and device credentials, calls a data-layer method keyed by the REQ row's KMR_Slno,
' then serializes the result to JSON and writes a RES row under that KMR_Slno. Every non-success
' outcome also goes to WriteLog. The methods share class-level fields such as methodname,
' responsestring, dsreq, encDataset, respDataset, response and flag, so a nested call overwrites
' them. CamsAccountStatement chains the others: GetCamsMultipleEmails supplies e-mail rows, each
' e-mail drives one AccountStatement SOAP call, and each XML result goes to GetCAMSPortFolio.
Imports System.Data
Imports System.Web
Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports DotNetIntegrationKit
Imports System.Math
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Xml
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports AppLogger
Imports System.Web.UI.ScriptControl
Imports System.Security.AccessControl
Imports System.DateTime
Imports System.Configuration
Imports System.Net.Mail
Imports Microsoft.Reporting.WebForms
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.ServiceModel.Description
Imports ValneTia.NDMLISIN
Imports System.ServiceModel.Channels
Imports System.Security.Principal
Imports ValneTia.ClientReportsNew
Imports ValneTia.GetHitechCalc
Imports ValneTia.SmartService
Partial Public Class SmartService
    Implements ISmartService


    ''' <summary>
    ''' Returns a JSON string in every branch that returns: the data-layer result on success, the
    ''' validation DataSet when the credentials check fails, or a Code0115 error built from the
    ''' exception message.
    ''' </summary>
    Public Function GetDistMailbackRequest(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal ReportNumber As String, ByVal Fund As String, ByVal FromDate As String, ByVal ToDate As String, ByVal ReqBy As String, ByVal Agent As String, ByVal ZipPwd As String, ByVal Userid As String, ByVal EmailID As String, ByVal LogInFlag As String, ByVal Reporttype As String) As String Implements ISmartService.GetDistMailbackRequest
        Dim intctr As Integer = 0
        Dim strreqfields As String
        Dim reqparams() As String
        Dim Dt As DataSet
        Dim reportno, ToEmailid, frmdt, todt, icode, zippwd1, uid, pwd, Reptyp, reqb, logflg As String
        Try
            ' strreqfields names the values in the same order as reqparams, and the two always
            ' travel together to Preparereqrespstring and Checkvalidadmin_imei, so a new argument
            ' must be added to both.
            reqparams = {Adminusername, Adminpassword, ReportNumber, Fund, FromDate, ToDate, ReqBy, Agent, ZipPwd, Userid, EmailID, LogInFlag, Reporttype}
            strreqfields = "Adminusername, Adminpassword, ReportNumber, Fund, FromDate, ToDate, ReqBy, Agent, ZipPwd, Userid, EmailID, LogInFlag, Reporttype"
            methodname = "GetDistMailbackRequest"
            responsestring = Preparereqrespstring(methodname, reqparams, strreqfields)
            ' The REQ row is written before validation, so rejected requests are logged too. Its
            ' KMR_Slno, read from dsreq, is the key passed to the data layer and to every RES row
            ' below.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            ' When the prepared string is empty, no branch inside the Try returns, so the function
            ' falls out and returns Nothing, the default for a String function.
            If responsestring <> "" Then
                Dt = Checkvalidadmin_imei(reqparams, strreqfields)
                ' Validation passes only on the exact pair "500" and "Sucess", spelled as written.
                ' VB's And evaluates both sides, so row 0 must carry both columns. Any other pair
                ' sends the validation DataSet itself back as the error response.
                If (Dt.Tables(0).Rows(0)("Error_Code").ToString = "500") And (Dt.Tables(0).Rows(0)("Error_Message").ToString = "Sucess") Then
                    ' Arguments are decoded only after validation passes. The decoded Agent value
                    ' becomes ToEmailid, EmailID becomes uid and Userid becomes pwd, and they are
                    ' passed to the data layer in that order.
                    reportno = obj1.Decode(ReportNumber)
                    icode = obj1.Decode(Fund)
                    frmdt = obj1.Decode(FromDate)
                    todt = obj1.Decode(ToDate)
                    ToEmailid = obj1.Decode(Agent)
                    zippwd1 = obj1.Decode(ZipPwd)
                    uid = obj1.Decode(EmailID)
                    pwd = obj1.Decode(Userid)
                    Reptyp = obj1.Decode(Reporttype)
                    reqb = obj1.Decode(ReqBy)
                    logflg = obj1.Decode(LogInFlag)
                    encDataset = obj.GetDistMailbackrequest(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), reportno, icode, frmdt, todt, ToEmailid, zippwd1, uid, pwd, reqb, logflg, Reptyp)
                    ' A result with more than one table is treated as a full answer. Row 0 of
                    ' table 0 carries the status columns EncryptionFlag and Error_Code.
                    If encDataset.Tables.Count > 1 Then
                        ' flag is written to the shared field and is not read again in this
                        ' method.
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString()
                        ' Error_Code "0" is success: the RES row is flagged "Y" and WriteLog is
                        ' not called.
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
                        ' A result with zero or one table is still serialized whole and returned,
                        ' but it is logged as a failure.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(Dt))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception, including one from the REQ logging or from decoding, becomes a
            ' Code0115 error that carries the exception message.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' Logging is nested in its own Try because dsreq or respDataset may lack a row
                ' when the failure came from logging itself.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' There is no Try here, so an exception from validation, the SOAP call or configuration
    ''' reaches the caller. The result is the GetCAMSPortFolio JSON from the last e-mail processed.
    ''' </summary>
    Public Function CamsAccountStatement(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal ApplicationId As String, ByVal password As String, ByVal PanEmailFlag As String, ByVal PanNo As String, ByVal EmailId As String, ByVal AMCCode As String, ByVal FromDate As String, ByVal ToDate As String, ByVal BrokerCode As String) As String Implements ISmartService.CamsAccountStatement
        Dim reqparams() As String
        Dim strreqfields As String
        Dim Dt1 As DataSet = New DataSet
        Dim ApplicationId1, password1, AMCCode1, BrokerCode1 As String
        Dim Dt As DataSet
        Dim FromDate1, ToDate1 As String
        Dim xmlout As String

        reqparams = {Adminusername, Adminpassword, IMEI, OS, APKVer, ApplicationId, password, PanEmailFlag, PanNo, EmailId, AMCCode, FromDate, ToDate, BrokerCode}
        strreqfields = "Adminusername, Adminpassword, IMEI, OS, APKVer,ApplicationId, password, PanEmailFlag, PanNo, EmailId, AMCCode, FromDate, ToDate, BrokerCode"
        methodname = "CamsAccountStatement"
        responsestring = Preparereqrespstring(methodname, reqparams, strreqfields)
        ' Only the REQ row is written under this method's name. The nested calls below overwrite
        ' methodname, responsestring and dsreq with their own values.
        dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
        If responsestring <> "" Then

            Dt = Checkvalidadmin_imei(reqparams, strreqfields)

            If (Dt.Tables(0).Rows(0)("Error_Code").ToString = "500") And (Dt.Tables(0).Rows(0)("Error_Message").ToString = "Sucess") Then

                ' PanNo is passed still encoded because GetCamsMultipleEmails decodes it itself.
                ' Table 1 of the returned DataSet is expected to hold one row per address in an
                ' "email" column.
                Dt1 = GetCamsMultipleEmails(Adminusername, Adminpassword, IMEI, OS, APKVer, PanNo)
            End If
        End If

        ' Dt1 starts as an empty DataSet and is filled only when validation passes. The loop needs
        ' a table at index 1 and runs only when one is present.
        For i = 0 To If(Dt1.Tables.Count > 1, Dt1.Tables(1).Rows.Count, 0) - 1
            ' A new SOAP client is created for each e-mail row.
            Dim z As New CamsService.ServicesPlatform_ASSoapClient
            EmailId = Dt1.Tables(1).Rows(i)("email").ToString
            ' Configuration overrides the caller's ApplicationId, password, AMCCode, BrokerCode
            ' and FromDate, so those arguments have no effect. A missing key makes ToString throw.
            ApplicationId1 = ConfigurationManager.AppSettings("camsAppId").ToString
            password1 = ConfigurationManager.AppSettings("camsPassword").ToString
            AMCCode1 = ConfigurationManager.AppSettings("camsamccode").ToString
            BrokerCode1 = ConfigurationManager.AppSettings("camsbrokercode").ToString
            FromDate = ConfigurationManager.AppSettings("camsfromdate").ToString
            ' The end date is always today, formatted as a two-digit day, abbreviated month name
            ' and four-digit year. The month name follows the current culture.
            ToDate = DateTime.Today.ToString("dd-MMM-yyyy")
            ' Flag "E" goes with the e-mail address from the current row. The caller's
            ' PanEmailFlag and EmailId are overwritten.
            PanEmailFlag = "E"
            Dim d As System.Xml.XmlElement
            Dim fdate, tdate As String
            fdate = FromDate
            tdate = ToDate
            ' PanNo is decoded here, while the address from the data row is passed as stored.
            d = z.AccountStatement(ApplicationId1, password1, PanEmailFlag, obj1.Decode(PanNo), EmailId, AMCCode1, fdate, tdate, BrokerCode1)
            ' InnerXml passes only the child markup of the returned element, not the element's own
            ' tag. Each call validates and logs on its own, and xmlout is overwritten on each
            ' pass; with three e-mails, only the third result is returned.
            xmlout = Me.GetCAMSPortFolio(Adminusername, Adminpassword, IMEI, OS, APKVer, d.InnerXml)
        Next

        ' When no e-mail rows exist, the loop never runs and xmlout is returned unassigned, that
        ' is, Nothing.
        Return xmlout
    End Function

    ''' <summary>
    ''' Unlike the other operations, this one returns the DataSet itself. The JSON it builds is used
    ''' only for WriteLog.
    ''' </summary>
    Public Function GetCamsMultipleEmails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Pan As String) As DataSet Implements ISmartService.GetCamsMultipleEmails
        Dim intctr As Integer = 0
        Dim strreqfields As String
        Dim reqparams() As String
        Dim Dt As DataSet
        Try
            reqparams = {Adminusername, Adminpassword, IMEI, OS, APKVer, Pan}
            strreqfields = "Adminusername, Adminpassword, IMEI, OS, APKVer,Pan"
            methodname = "GetCamsMultipleEmails"
            responsestring = Preparereqrespstring(methodname, reqparams, strreqfields)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dt = Checkvalidadmin_imei(reqparams, strreqfields)
                If (Dt.Tables(0).Rows(0)("Error_Code").ToString = "500") And (Dt.Tables(0).Rows(0)("Error_Message").ToString = "Sucess") Then
                    ' Pan is the only argument decoded here. The returned DataSet is also kept in
                    ' the shared encDataset field, which is the value returned on every path.
                    encDataset = obj.fnGetCAMSMultipleEmails(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Pan))
                    If encDataset.Tables.Count > 1 Then
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString()
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            ' The serialized text is not returned on success. It is built and then
                            ' left in the shared response field.
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return encDataset
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                            Return encDataset
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                        Return encDataset
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(Dt))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    ' The validation DataSet is logged but not returned. This path returns the
                    ' encDataset field, which this call has not assigned.
                    Return encDataset
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            ' The exception path returns the encDataset field too, so the caller receives a
            ' DataSet rather than the Code0115 JSON.
            Return encDataset
        End Try
    End Function

    ''' <summary>
    ''' Receives XML from CamsAccountStatement, or from any external caller, and returns the data
    ''' layer's JSON answer.
    ''' </summary>
    Public Function GetCAMSPortFolio(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal xmlParams As String) As String Implements ISmartService.GetCAMSPortFolio
        Dim intctr As Integer = 0
        Dim strreqfields As String
        Dim reqparams() As String
        Dim Dt As DataSet

        Try
            ' The whole XML becomes part of the request string, so it is stored in the REQ log
            ' row.
            reqparams = {Adminusername, Adminpassword, IMEI, OS, APKVer, xmlParams}
            strreqfields = "Adminusername, Adminpassword, IMEI, OS, APKVer,xmlParams"
            methodname = "GetCAMSPortFolio"
            responsestring = Preparereqrespstring(methodname, reqparams, strreqfields)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dt = Checkvalidadmin_imei(reqparams, strreqfields)
                If (Dt.Tables(0).Rows(0)("Error_Code").ToString = "500") And (Dt.Tables(0).Rows(0)("Error_Message").ToString = "Sucess") Then
                    ' xmlParams goes to the data layer as received. Unlike every other argument in
                    ' this class that reaches the data layer, it is not decoded.
                    encDataset = obj.fnGetCAMSPortFolio(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), xmlParams)
                    If encDataset.Tables.Count > 1 Then
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString()
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            ' Error_Code "0" in row 0 of table 0 marks success, as in the other
                            ' operations.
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
                        ' A result with zero or one table is logged as a failure but still
                        ' returned as JSON.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(Dt))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Exceptions become Code0115 JSON, and only a failure while logging is swallowed.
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
    ''' Runs CamsAccountStatement for the PAN first, then reads statement data for the PAN, user and
    ''' date range from the data layer and returns it as JSON.
    ''' </summary>
    Public Function GetCAMSAccountStatementData(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Pan As String, ByVal UserId As String, ByVal FromDate As String, ByVal ToDate As String) As String Implements ISmartService.GetCAMSAccountStatementData
        Dim intctr As Integer = 0
        Dim strreqfields As String
        Dim reqparams() As String
        Dim Dt As DataSet
        Try
            reqparams = {Adminusername, Adminpassword, IMEI, OS, APKVer, Pan, UserId, FromDate, ToDate}
            strreqfields = "Adminusername, Adminpassword, IMEI, OS, APKVer,Pan,UserId, FromDate, ToDate"
            methodname = "GetCAMSAccountStatementData"
            responsestring = Preparereqrespstring(methodname, reqparams, strreqfields)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dt = Checkvalidadmin_imei(reqparams, strreqfields)
                If (Dt.Tables(0).Rows(0)("Error_Code").ToString = "500") And (Dt.Tables(0).Rows(0)("Error_Message").ToString = "Sucess") Then
                    ' The return value is not used. The call runs only for its fetch-and-store
                    ' effect. Inside it the dates, codes and flag come from configuration, so only
                    ' Pan and the device fields passed here matter. It also reassigns encDataset;
                    ' methodname, responsestring and dsreq are restored after it.
                    Dim savedReq = dsreq
                    ' The three fields are saved because the nested call and its own nested calls
                    ' overwrite them.
                    Dim savedMethod = methodname
                    Dim savedResp = responsestring
                    ' Pan is passed encoded, which is correct because GetCamsMultipleEmails and
                    ' the AccountStatement call each decode it themselves. Empty strings fill the
                    ' arguments that CamsAccountStatement ignores.
                    CamsAccountStatement(Adminusername, Adminpassword, IMEI, OS, APKVer, "", "", "", Pan, "", "", FromDate, ToDate, "")
                    dsreq = savedReq
                    methodname = savedMethod
                    responsestring = savedResp

                    ' After the call above, dsreq holds this request's REQ log row. Its
                    ' KMR_Slno is the one used here and in the RES logging below.
                    encDataset = obj.fnGetCAMSAccountStatementData(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Pan), obj1.Decode(UserId), obj1.Decode(FromDate), obj1.Decode(ToDate))
                    ' From here on the branches mirror the other operations: more than one table
                    ' plus Error_Code "0" is success, and every other case is logged with flag "N"
                    ' and WriteLog.
                    If encDataset.Tables.Count > 1 Then
                        ' flag is set in the shared field here but is not read in this method.
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString()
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
                        ' A result with zero or one table is returned as JSON but logged as a
                        ' failure.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' On failed validation, the credentials DataSet itself is serialized and
                    ' returned.
                    response = serialize.Serialize(ToDictionary(Dt))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' An exception thrown inside the nested CamsAccountStatement call also ends up here as
            ' Code0115 JSON.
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
End Class
