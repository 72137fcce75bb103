' Exposes four service operations (eKYC status, KYC profile percentage, distributor AUM and the
' eKYC mail send) that share one request pipeline. Each builds a request string from its
' parameters, logs it as a REQ row, checks the admin credentials and device through
' Checkvalidadmin_imei, decodes its business parameters with obj1.Decode and calls a matching obj
' method keyed by the request's KMR_Slno. The resulting DataSet is serialized to JSON and logged
' as a RES row that reuses that KMR_Slno, with flag Y on success and N otherwise, and the failure
' branches also call WriteLog. Working values such as methodname, responsestring, dsreq and
' response are class-level fields rather than locals, so each call overwrites what the previous
' one left there.
Imports System.Web.Script.Serialization
Partial Public Class SmartService
    Implements ISmartService
#Region "Karvyinvest"
    ''' <summary>
    ''' Returns JSON for the eKYC status of a PAN within a fund; the admin fields, IMEI, OS and
    ''' APKVer serve the validity check, while Fund and PAN are decoded and passed to the backend.
    ''' </summary>
    Public Function KtrackeKYCStatus(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String) As String Implements ISmartService.KtrackeKYCStatus
        Try
            ' reqstring and paramnames list the parameters in the same order and always travel
            ' together to Preparereqrespstring and Checkvalidadmin_imei, so a parameter added to
            ' one belongs in the other at the same position.
            Dim reqstring As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN}
            Dim paramnames As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN"
            ' methodname names the operation both in the prepared request string and in WriteLog
            ' entries.
            methodname = "KtrackeKYCStatus"
            ' responsestring holds the prepared request text; it is written to the REQ row now and
            ' to the RES row on every logged outcome.
            responsestring = Preparereqrespstring(methodname, reqstring, paramnames)
            ' The REQ row is inserted before any check, so even a call that is later rejected is
            ' logged; the KMR_Slno in its first row is the key that the backend call and each RES
            ' row reuse.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            ' When the prepared string is empty, no branch below runs and the function ends
            ' without a Return, so the caller receives Nothing and no RES row is written.
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(reqstring, paramnames)
                ' Both tests must hold: Error_Code 500 together with the exact message Sucess
                ' marks a passing check. Error_Code 500 with any other message, or a code such as
                ' 401, goes to the rejection branch. VB's And evaluates both sides, so both
                ' columns must exist in the first row.
                If ds.Tables(0).Rows(0)("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' Fund and PAN arrive encoded and are decoded here, whereas the admin fields
                    ' were checked in their received form.
                    encDataset = obj.fnKtrackeKYCStatus(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(PAN))
                    ' A result with two or more tables goes through the error-code check; a result
                    ' with one table goes to the Else branch and is logged as a failure.
                    If encDataset.Tables.Count > 1 Then
                        ' EncryptionFlag is copied from the status row into the shared flag field
                        ' before that row's error code is examined.
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString()
                        ' Only Error_Code 0 in the first row of table 0 counts as success; success
                        ' is logged with flag Y and skips WriteLog.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize((ToDictionary(encDataset)))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize((ToDictionary(encDataset)))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            ' WriteLog receives the RES row's KMR_Slno, the JSON response, the
                            ' current time as text, the operation name and the prepared request
                            ' string.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' The one-table result is still serialized in full and returned, so the
                        ' caller sees whatever status the backend placed in it.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize((ToDictionary(encDataset)))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    ' A failed check returns the checker's own dataset as JSON, giving the caller
                    ' its Error_Code and Error_Message; the backend is not called.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize((ToDictionary(ds)))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' Any exception in the steps above ends here. The error response reuses the request's
            ' KMR_Slno, so it is logged only when the REQ row was written.
            serialize = New JavaScriptSerializer()
            ' Code0115 wraps the exception message into an error dataset that is serialized the
            ' same way as a normal result.
            response = serialize.Serialize((ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message))))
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
    ''' Same pipeline for the KYC profile percentage; UserId, Flag, Pan and Customfund are decoded
    ''' and passed on with the request's KMR_Slno.
    ''' </summary>
    Public Function KycProfilePercentage(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal UserId As String, ByVal Flag As String, ByVal Pan As String, ByVal Customfund As String) As String Implements ISmartService.KycProfilePercentage
        Try
            Dim reqstring As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, UserId, Flag, Pan, Customfund}
            Dim paramnames As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, UserId, Flag, Pan, Customfund"
            ' The logged name carries a Ktrack_ prefix that the public method name lacks, so log
            ' entries for this operation appear as Ktrack_KycProfilePercentage.
            methodname = "Ktrack_KycProfilePercentage"
            responsestring = Preparereqrespstring(methodname, reqstring, paramnames)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(reqstring, paramnames)
                If ds.Tables(0).Rows(0)("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' Unlike the eKYC status call, this result's EncryptionFlag is not read into
                    ' flag.
                    encDataset = obj.Ktrack_KycProfilePercentage(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(UserId), obj1.Decode(Flag), obj1.Decode(Pan), obj1.Decode(Customfund))
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize((ToDictionary(encDataset)))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize((ToDictionary(encDataset)))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize((ToDictionary(encDataset)))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize((ToDictionary(ds)))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' The Code0115 response is built before the logging attempt, so it is ready to return
            ' even when the inner logging fails.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize((ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message))))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
#End Region

#Region "Prisavo_Distributors"
    ''' <summary>
    ''' Returns JSON with distributor AUM for the decoded Agentcode and UserId, following the same
    ''' validate, call, serialize and log steps.
    ''' </summary>
    Public Function GetDistributorAUM(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Agentcode As String, ByVal UserId As String) As String Implements ISmartService.GetDistributorAUM
        Try
            Dim reqstring As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Agentcode, UserId}
            Dim paramnames As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Agentcode, UserId"
            methodname = "GetDistributorAUM"
            responsestring = Preparereqrespstring(methodname, reqstring, paramnames)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            ' As in the other operations, an empty prepared string leaves the function returning
            ' Nothing without a RES row.
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(reqstring, paramnames)
                If ds.Tables(0).Rows(0)("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    encDataset = obj.GetDistributorAUM(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Agentcode), (obj1.Decode(UserId)))
                    ' Two or more tables reach the error-code check; a single table is returned as
                    ' a failure and logged with N.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize((ToDictionary(encDataset)))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize((ToDictionary(encDataset)))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize((ToDictionary(encDataset)))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize((ToDictionary(ds)))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Exceptions from the checker, the decoding or the AUM call all end here and come back
            ' as Code0115 JSON carrying the exception message.
            response = serialize.Serialize((ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message))))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
#End Region

#Region "Send InvestorInfo & Investor Docs Email by Distributors"
    ''' <summary>
    ''' Sends the eKYC mail for an investor on behalf of a distributor; the decoded investor,
    ''' distributor, link, ARN, flag and custom fund values go to obj.sendeKYCMail.
    ''' </summary>
    Public Function Send_eKYCMail(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal InvName As String, ByVal InvEmail As String, ByVal InvPan As String, ByVal InvMobile As String, ByVal DistName As String, ByVal DistUserId As String, ByVal Url As String, ByVal ArnCode As String, ByVal InvFund As String, ByVal InvDistFlag As String, ByVal customfund As String) As String Implements ISmartService.Send_eKYCMail
        Try
            Dim reqstring As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, InvName, InvEmail, InvPan, InvMobile, DistName, DistUserId, Url, ArnCode, InvFund, InvDistFlag, customfund}
            Dim paramnames As String = "Adminusername, Adminpassword, IMEI, OS, APKVer,  InvName, InvEmail, InvPan, InvMobile, DistName, DistUserId, Url, ArnCode, InvFund, InvDistFlag, customfund"
            ' surl and invurl hold the link in two successive forms: the URL-decoded text and then
            ' the obj1-decoded value.
            Dim surl As String
            Dim invurl As String

            methodname = "Send_eKYCMail"
            responsestring = Preparereqrespstring(methodname, reqstring, paramnames)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(reqstring, paramnames)
                If ds.Tables(0).Rows(0)("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' Line breaks are removed before URL decoding, and URL decoding runs before
                    ' obj1.Decode. A received value abc%3D followed by CR LF becomes abc%3D, then
                    ' abc=, which obj1.Decode receives. UrlDecode also turns a plus sign into a
                    ' space. Only this parameter gets the URL-decoding step.
                    surl = System.Web.HttpUtility.UrlDecode(Url.Replace(vbCr, "").Replace(vbLf, ""))
                    invurl = obj1.Decode(surl)
                    ' The REQ row's KMR_Slno comes first, then the decoded investor and
                    ' distributor fields; the link is passed as invurl, already decoded above.
                    encDataset = obj.sendeKYCMail(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(InvName), obj1.Decode(InvEmail), obj1.Decode(InvPan), obj1.Decode(InvMobile), obj1.Decode(DistName), obj1.Decode(DistUserId), invurl, obj1.Decode(ArnCode), obj1.Decode(InvDistFlag), obj1.Decode(customfund))
                    If encDataset.Tables.Count > 1 Then
                        ' The mail send counts as done only when the first row of table 0 has
                        ' Error_Code 0.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize((ToDictionary(encDataset)))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize((ToDictionary(encDataset)))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize((ToDictionary(encDataset)))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    ' A rejected check returns before the link is decoded, so a malformed Url
                    ' cannot raise an error on this path.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize((ToDictionary(ds)))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Failures in the URL decoding or the mail call end here too and reach the caller as
            ' Code0115 JSON instead of a service fault.
            response = serialize.Serialize((ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message))))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
#End Region

End Class
