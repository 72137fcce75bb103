Imports System.Web.Script.Serialization
Imports System.Data
Imports System.Web
Imports System.Web.Mail
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports System.Net
Imports DotNetIntegrationKit
Imports System.Xml
Imports System.Security.Cryptography
Imports Microsoft.Reporting.WebForms.Internal.Soap.ReportingServices2005.Execution
Imports System.Security.Cryptography.X509Certificates
Imports System.EnterpriseServices
Imports System.Web.Security.AntiXss
Imports System.Net.Mime
Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.ServiceModel.Channels
Imports Newtonsoft.Json
Imports System.ServiceModel.Activation
Imports System.Security.Cryptography.Pkcs
Imports System.Dynamic

Partial Public Class SmartService
    Implements ISmartService


#Region "********** SaveNCTEmailData ***************"
#End Region
    ''' <summary>
    ''' Handles one client call from start to finish. It logs the raw request, checks the admin
    ''' credentials and device, and passes the decoded PAN, email, mobile and update values to
    ''' fnGetEmailData. It returns that dataset as JSON, and each response it returns is logged
    ''' against the request's KMR_Slno.
    ''' </summary>
    Public Function SaveNCTEmailData(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Pan As String, ByVal Email As String, ByVal Mobile As String, ByVal Paramtype As String, ByVal Old_Mobile As String, ByVal UpdateFlag As String) As String Implements ISmartService.SaveNCTEmailData
        Try
            ' The values here and the names in reqstringName must keep the same order and count
            ' (eleven each), because both go side by side to Preparereqrespstring and
            ' Checkvalidadmin_imei. A new parameter has to be added to both.
            Dim reqstring() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Pan, Email, Mobile, Paramtype, Old_Mobile, UpdateFlag}
            Dim reqstringName As String = "Adminusername, Adminpassword, IMEI, OS, APKVer,Pan,Email,Mobile, Paramtype, Old_Mobile, UpdateFlag"
            ' methodname and responsestring are not declared in this method. They are written here
            ' and read again by every later logging call, including the Catch block.
            methodname = "SaveNCTEmailData"
            responsestring = Preparereqrespstring(methodname, reqstring, reqstringName)

            ' The request is logged before validation, with status "Y". The first row's KMR_Slno
            ' then ties this call together: a request logged as slno 1234 passes 1234 to the data
            ' call and gets its RES row written against 1234.
            dsreq = obj.SmartService_InserLogRequest(Me.Fundparam, responsestring, "", "", "REQ", "Y")
            Dim validate As DataSet
            ' If Preparereqrespstring returns an empty string, no branch below runs. The function
            ' then reaches End Function without a Return, so the caller receives Nothing.
            If responsestring <> "" Then
                validate = Me.Checkvalidadmin_imei(reqstring, reqstringName)
                ' Validation passes only when the code is "500" and the message is exactly
                ' "Sucess". Any other pair takes the Else branch. And does not short-circuit, so
                ' both columns are read every time.
                If validate.Tables(0).Rows(0)("Error_Code").ToString() = "500" And validate.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' Only the business parameters are decoded here. The admin and device fields
                    ' went to Checkvalidadmin_imei exactly as received.
                    encDataset = obj.fnGetEmailData(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Pan), obj1.Decode(Email), obj1.Decode(Mobile), obj1.Decode(Paramtype), obj1.Decode(Old_Mobile), obj1.Decode(UpdateFlag))
                    ' Row 0 of table 0 is read only when the result has at least two tables. With
                    ' one table or none, the Else branch serializes the dataset as it is and logs
                    ' it as "N".
                    If encDataset.Tables.Count > 1 Then
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString()
                        ' Error_Code "0" is the success case: the response row is logged as "Y"
                        ' and WriteLog is skipped. Only non-success paths reach WriteLog.
                        If (encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0") Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Me.Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf (encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0") Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The client gets the same kind of payload as on success. The
                            ' difference is only in logging: "N" here, plus a WriteLog entry.
                            respDataset = obj.SmartService_InserLogRequest(Me.Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            ' CDate(DateTime.Now.ToString()) sends the time through a
                            ' current-culture string, which drops fractions of a second before
                            ' WriteLog receives it.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, CDate(DateTime.Now.ToString()), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        ' The error code is not checked on this path, so whatever fnGetEmailData
                        ' returned is sent back.
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Me.Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, CDate(DateTime.Now.ToString()), methodname, responsestring)
                        Return response

                    End If
                Else
                    serialize = New JavaScriptSerializer
                    ' On failed validation fnGetEmailData is never called, and the client receives
                    ' the validation dataset itself.
                    response = serialize.Serialize(ToDictionary(validate))
                    respDataset = obj.SmartService_InserLogRequest(Me.Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, CDate(DateTime.Now.ToString()), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' Any exception becomes a Code0115 error carrying ex.Message, including a failed
            ' request log, a missing column or an empty table.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' dsreq can be Nothing or empty if the exception came from the request log itself. The
            ' inner Try keeps a second exception from replacing the error response.
            Try
                respDataset = obj.SmartService_InserLogRequest(Me.Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, CDate(DateTime.Now.ToString()), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

#Region "*****************DIST_ChkpanexistsinKRA**************"
#End Region
    ''' <summary>
    ''' Looks up a PAN with the CheckKRA web service and saves the KRA and status it reports. It
    ''' then asks GetkraStatus for the final answer using that status, the decoded fund and the PAN,
    ''' and returns the result as JSON.
    ''' </summary>
    Public Function DIST_ChkpanexistsinKRA_bkp02092021(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal i_pan As String, ByVal fund As String, ByVal userid As String) As String Implements ISmartService.DIST_ChkpanexistsinKRA_bkp02092021
        Try
            ' This setting is process-wide, not limited to the CheckKRA call, so later outbound
            ' connections anywhere in the application domain also use TLS 1.2.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            ' fund and userid are not in reqstring. They are neither part of the logged request
            ' string nor passed to Checkvalidadmin_imei.
            Dim reqstring() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, i_pan}
            Dim reqstringName As String = "Adminusername, Adminpassword, IMEI, OS, APKVer,i_pan"

            ' The log name differs from the function name, so log rows for this call appear under
            ' "DIST_ChkpanexistsinKRA".
            methodname = "DIST_ChkpanexistsinKRA"
            responsestring = Preparereqrespstring(methodname, reqstring, reqstringName)

            dsreq = obj.SmartService_InserLogRequest(Me.Fundparam, responsestring, "", "", "REQ", "Y")
            Dim validate As DataSet
            Dim flag As String
            flag = TamperProofStringDecode(pass, "KBCONSTR")
            If responsestring <> "" Then
                validate = Me.Checkvalidadmin_imei(reqstring, reqstringName)

                If validate.Tables(0).Rows(0)("Error_Code").ToString() = "500" And validate.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then

                    Dim ws As New ValneTia.CheckKRA.CheckKRA
                    Dim credential As New ValneTia.CheckKRA.UserCredential
                    Dim kraResult As New DataSet
                    Dim status As String = ""
                    Dim kra As String = ""
                    Dim kraXml As String = ""
                    Dim KRAstatus As String = ""
                    Dim mystring As String = ""
                    credential.Username = "<KRA_USERNAME>"
                    credential.Password = "<KRA_PASSWORD>"
                    ' The credential is attached to the proxy before SinglePanSearch, so the
                    ' search call carries it.
                    ws.UserCredentialValue = credential
                    ' The decoded PAN is sent. The reply is either XML or a plain message string.
                    mystring = ws.SinglePanSearch(obj1.Decode(i_pan), "<KRA_SEARCH_USER>", "<KRA_SEARCH_CODE>")

                    ' Only this exact text counts as not registered. Any other reply is parsed as
                    ' XML, and a reply that is not well-formed throws in LoadXml and ends in the
                    ' Code0115 response.
                    If mystring <> "Pan Number Not Registered With Any KRA" Then
                        KRAstatus = mystring.ToString()
                        Dim xmld As New XmlDocument
                        ' DataSet.ReadXml infers tables from the document through the
                        ' XmlNodeReader. The first inferred table must have KRA and Status
                        ' columns, or the lookups below throw.
                        xmld.LoadXml(mystring)
                        Dim xmlReader As New XmlNodeReader(xmld)
                        kraResult.ReadXml(xmlReader)
                        ' With no rows, kra and status stay empty and KRAstatusSave is not called.
                        If kraResult.Tables(0).Rows.Count > 0 Then
                            kra = kraResult.Tables(0).Rows(0)("KRA").ToString()
                            status = kraResult.Tables(0).Rows(0)("Status").ToString()
                            ' The reported status is stored for the PAN before GetkraStatus runs,
                            ' so it stays saved even if the next step fails.
                            obj.KRAstatusSave(kra, status, obj1.Decode(i_pan))
                        End If
                    ElseIf encDataset.Tables.Count > 0 AndAlso encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Me.Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, CDate(DateTime.Now.ToString()), methodname, responsestring)
                        Return response
                    End If
                    ' status is still empty when the PAN was not registered or the reply had no
                    ' rows, and GetkraStatus is called with that empty value. Unlike the other
                    ' methods' data calls, no KMR_Slno is passed here.
                    encDataset = obj.GetkraStatus(status, obj1.Decode(fund), obj1.Decode(i_pan))
                    ' The same two-table rule applies: row 0 is read only when at least two tables
                    ' came back.
                    If encDataset.Tables.Count > 1 Then
                        If (encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0") Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Me.Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf (encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0") Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Me.Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, CDate(DateTime.Now.ToString()), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Me.Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, CDate(DateTime.Now.ToString()), methodname, responsestring)
                        Return response
                    End If
                Else
                    ' A failed validation skips the KRA search entirely, so nothing is saved for
                    ' the PAN.
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(validate))
                    respDataset = obj.SmartService_InserLogRequest(Me.Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, CDate(DateTime.Now.ToString()), methodname, responsestring)
                    Return response
                End If
            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' XML parse errors and missing KRA or Status columns also end here as Code0115.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Me.Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, CDate(DateTime.Now.ToString()), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Validates the caller and device, then passes the request's KMR_Slno and the decoded mail
    ''' address, OTP, module name and custom fund to Sendeotpviaemail. The resulting dataset is
    ''' returned as JSON.
    ''' </summary>
    Public Function Sentotpviamail(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal OTP As String, ByVal MailId As String, ByVal modulename As String, ByVal customfund As String) As String Implements ISmartService.Sentotpviamail
        Dim fileName As String
        ' These locals hide the same-named members that the other methods use, so each call here
        ' gets its own GetData and EncodingDecoding instances. methodname, responsestring and
        ' respDataset are not redeclared and are still shared.
        Dim dsreq As DataSet
        Dim obj As New GetData
        Dim obj1 As New EncodingDecoding
        Dim res As String
        Dim flag As String = String.Empty
        Dim MaxRowCnt As String = String.Empty
        fileName = String.Empty
        Dim encDataset As New DataSet
        Dim serialize As JavaScriptSerializer
        Dim response As String
        Try
            Dim reqstring() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, OTP, MailId, modulename, customfund}
            Dim reqstringName As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, OTP, MailId, modulename, customfund"

            ' methodname and responsestring are not among the locals above, so writing them here
            ' changes the values the other methods also use.
            methodname = "Sentotpviamail"
            responsestring = Preparereqrespstring(methodname, reqstring, reqstringName)
            ' The request log goes through this method's own GetData instance, and its KMR_Slno is
            ' passed to Sendeotpviaemail below.
            dsreq = obj.SmartService_InserLogRequest(Me.Fundparam, responsestring, "", "", "REQ", "Y")
            Dim validate As DataSet
            If responsestring <> "" Then
                validate = Me.Checkvalidadmin_imei(reqstring, reqstringName)

                If validate.Tables(0).Rows(0)("Error_Code").ToString() = "500" And validate.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    Dim Admin_username = obj1.Decode(Adminusername)
                    Dim Admin_password = obj1.Decode(Adminpassword)
                    ' The OTP is decoded only at this point. Its encoded form is also in
                    ' reqstring, which went to Preparereqrespstring and Checkvalidadmin_imei.
                    encDataset = obj.Sendeotpviaemail(Convert.ToString(dsreq.Tables(0).Rows(0)("KMR_Slno")), obj1.Decode(MailId), obj1.Decode(OTP), obj1.Decode(modulename), obj1.Decode(customfund))
                    If encDataset.Tables.Count > 1 Then
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString()
                        ' On success the response row is logged as "Y" and WriteLog is skipped, as
                        ' in the other methods.
                        If (encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0") Then

                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Me.Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response

                        ElseIf (encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0") Then

                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Me.Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, CDate(DateTime.Now.ToString()), methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' Fewer than two tables means the error code is never checked, and the
                        ' dataset is returned as it came back.
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Me.Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, CDate(DateTime.Now.ToString()), methodname, responsestring)
                        Return response
                    End If
                Else
                    ' Sendeotpviaemail is not called when validation fails, and the client
                    ' receives the validation result.
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(validate))
                    respDataset = obj.SmartService_InserLogRequest(Me.Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, CDate(DateTime.Now.ToString()), methodname, responsestring)
                    Return response
                End If
            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' Here dsreq is the local declared above, so it is Nothing when the exception came
                ' before or from the request log. The inner Try covers that case.
                respDataset = obj.SmartService_InserLogRequest(Me.Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, CDate(DateTime.Now.ToString()), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Validates the caller, then fetches caption master data for the decoded fund, scheme and plan
    ''' through fnGetLoadCaptionMaster. Responses are returned and logged the same way as in
    ''' SaveNCTEmailData.
    ''' </summary>
    Public Function GetLoadCaptionMaster(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String) As String Implements ISmartService.GetLoadCaptionMaster
        Try
            Dim reqstring() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Scheme, Plan}
            ' The eight names must match the eight values above, in the same order.
            Dim reqstringName As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund,Scheme,Plan"
            methodname = "GetLoadCaptionMaster"
            responsestring = Preparereqrespstring(methodname, reqstring, reqstringName)

            dsreq = obj.SmartService_InserLogRequest(Me.Fundparam, responsestring, "", "", "REQ", "Y")
            Dim validate As DataSet
            If responsestring <> "" Then
                validate = Me.Checkvalidadmin_imei(reqstring, reqstringName)
                If validate.Tables(0).Rows(0)("Error_Code").ToString() = "500" And validate.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' Fund, Scheme and Plan are decoded and passed with the request's KMR_Slno.
                    ' The admin and device fields were checked as received.
                    encDataset = obj.fnGetLoadCaptionMaster(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(Scheme), obj1.Decode(Plan))
                    ' Row 0 of table 0 is read only when at least two tables were returned.
                    ' Otherwise the Else branch answers.
                    If encDataset.Tables.Count > 1 Then
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString()
                        If (encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0") Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Me.Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf (encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0") Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Me.Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, CDate(DateTime.Now.ToString()), methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' This path skips the error code check and is logged as "N" whatever the
                        ' dataset contains.
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Me.Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, CDate(DateTime.Now.ToString()), methodname, responsestring)
                        Return response

                    End If
                Else
                    ' Failed validation returns the validation dataset, and fnGetLoadCaptionMaster
                    ' is not called.
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(validate))
                    respDataset = obj.SmartService_InserLogRequest(Me.Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, CDate(DateTime.Now.ToString()), methodname, responsestring)
                    Return response
                End If
            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' Logging here can fail for the same reasons that caused the exception. The empty
            ' Catch makes sure the Code0115 response is still returned.
            Try
                respDataset = obj.SmartService_InserLogRequest(Me.Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, CDate(DateTime.Now.ToString()), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function


End Class
