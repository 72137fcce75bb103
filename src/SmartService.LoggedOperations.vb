Imports System.Web.Script.Serialization
Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' The common path of the operations below: log the request (REQ), check the admin user and
    ''' device, run the data call with the request's KMR_Slno, serialize its tables and log the
    ''' response (RES, "N" when Error_Code is not "0").
    ''' </summary>
    Private Function RunLoggedOperation(ByVal paramlist As String(), ByVal paramname As String, ByVal datacall As Func(Of String, DataSet)) As String
        ' methodname is read from the class field, not passed in. Each public wrapper must
        ' therefore set it first, or the log gets whatever name the previous call left behind.
        Try
            responsestring = Preparereqrespstring(methodname, paramlist, paramname)
            ' Fundparam is passed without decoding, and the response flag is left to the callee's
            ' default.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ")
            ' When the request text is empty, datacall never runs, no RES row is logged, and the
            ' function returns Nothing.
            If responsestring <> "" Then
                Dim checkAdminimei As DataSet = Checkvalidadmin_imei(paramlist, paramname)
                ' Validation requires "500" and "Sucess" exactly. Because And is used, both
                ' columns are read even when the first test fails.
                If checkAdminimei.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And checkAdminimei.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' datacall receives the KMR_Slno as a string. The wrappers' lambdas decode
                    ' their own parameters inside it, so decoding only happens after validation
                    ' has passed.
                    encDataset = datacall(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString)
                Else
                    ' On failure, the check's own DataSet is serialized and goes through the same
                    ' response logging below.
                    encDataset = checkAdminimei
                End If
                serialize = New JavaScriptSerializer()
                response = serialize.Serialize(ToDictionary(encDataset))
                ' AndAlso means row 0 of table 0 is only read when there are at least two tables.
                ' Any result with one table or none is logged as a failure.
                If encDataset.Tables.Count > 1 AndAlso encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES")
                Else
                    ' The failure flag is passed by name as Response_Flag, and the response is
                    ' also written with WriteLog.
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", Response_Flag:="N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                End If
                Return response
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception, including one from datacall or from reading dsreq, is reported as
            ' Code0115 with its message.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' Logging is guarded because dsreq may have no usable row if the request log
                ' itself failed.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", Response_Flag:="N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    Public Function GetSchemeDetailsByFolio(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal fund As String, ByVal acno As String, ByVal trtype As String, ByVal branch As String, ByVal assetclass As String, ByVal planmode As String, ByVal plandivtype As String, ByVal errno As String) As String Implements ISmartService.GetSchemeDetailsByFolio
        methodname = "GetSchemeDetailsByFolio"
        ' The thirteen values and names are kept in the same order. The lambda passes ReqNo first,
        ' followed by the eight decoded folio fields.
        Return RunLoggedOperation(New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, fund, acno, trtype, branch, assetclass, planmode, plandivtype, errno},
                                  "Adminusername, Adminpassword, IMEI, OS, APKVer, fund, acno, trtype, branch, assetclass, planmode, plandivtype, errno",
                                  Function(ReqNo) obj.GetSchemeDetailsByFolio(ReqNo, obj1.Decode(fund), obj1.Decode(acno), obj1.Decode(trtype), obj1.Decode(branch), obj1.Decode(assetclass), obj1.Decode(planmode), obj1.Decode(plandivtype), obj1.Decode(errno)))
    End Function

    Public Function RegisterUser_Viaemailotp(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fname As String, ByVal Lname As String, ByVal MailId As String, ByVal Hintqstn As String, ByVal HintAns As String, ByVal dob As String, ByVal mobile As String, ByVal userid As String, ByVal pwd As String, ByVal pan As String, ByVal ModuleName As String) As String Implements ISmartService.RegisterUser_Viaemailotp
        methodname = "RegisterUser_Viaemailotp"
        ' Reguser_Viaemailotp is called without ReqNo, so the registration is not given the
        ' KMR_Slno, although the log rows still are.
        Return RunLoggedOperation(New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, Fname, Lname, MailId, Hintqstn, HintAns, dob, mobile, userid, pwd, pan, ModuleName},
                                  "Adminusername, Adminpassword, IMEI, OS, APKVer, Fname, Lname, MailId, Hintqstn, HintAns, dob, mobile, userid, pwd, pan, ModuleName",
                                  Function(ReqNo) obj.Reguser_Viaemailotp(obj1.Decode(Fname), obj1.Decode(Lname), obj1.Decode(MailId), obj1.Decode(Hintqstn), obj1.Decode(HintAns), obj1.Decode(dob), obj1.Decode(mobile), obj1.Decode(userid), obj1.Decode(pwd), obj1.Decode(pan), obj1.Decode(ModuleName)))
    End Function

    Public Function RegisterUser_Viaemailotp_New(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fname As String, ByVal Lname As String, ByVal MailId As String, ByVal Hintqstn As String, ByVal HintAns As String, ByVal dob As String, ByVal mobile As String, ByVal userid As String, ByVal pwd As String, ByVal pan As String, ByVal ModuleName As String, ByVal customfund As String) As String Implements ISmartService.RegisterUser_Viaemailotp_New
        methodname = "RegisterUser_Viaemailotp_New"
        ' This is the same registration flow with one extra field, customfund, which is decoded
        ' and passed last. It is also called without ReqNo.
        Return RunLoggedOperation(New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, Fname, Lname, MailId, Hintqstn, HintAns, dob, mobile, userid, pwd, pan, ModuleName, customfund},
                                  "Adminusername, Adminpassword, IMEI, OS, APKVer, Fname, Lname, MailId, Hintqstn, HintAns, dob, mobile, userid, pwd, pan, ModuleName, customfund",
                                  Function(ReqNo) obj.Reguser_Viaemailotp_New(obj1.Decode(Fname), obj1.Decode(Lname), obj1.Decode(MailId), obj1.Decode(Hintqstn), obj1.Decode(HintAns), obj1.Decode(dob), obj1.Decode(mobile), obj1.Decode(userid), obj1.Decode(pwd), obj1.Decode(pan), obj1.Decode(ModuleName), obj1.Decode(customfund)))
    End Function

    Public Function Ktrack_WB99_GetNextRefno_Cons(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Ref_type As String, ByVal trno As String, ByVal OutPutFlag As String) As String Implements ISmartService.Ktrack_WB99_GetNextRefno_Cons
        methodname = "Ktrack_WB99_GetNextRefno_Cons"
        ' Passes ReqNo and the three decoded reference fields to the data layer.
        Return RunLoggedOperation(New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, Ref_type, trno, OutPutFlag},
                                  "Adminusername, Adminpassword, IMEI, OS, APKVer, Ref_type, trno, OutPutFlag",
                                  Function(ReqNo) obj.getKtrack_WB99_GetNextRefno_Cons(ReqNo, obj1.Decode(Ref_type), obj1.Decode(trno), obj1.Decode(OutPutFlag)))
    End Function

    Public Function Ktrack_mailer_cannogetdata(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal i_can As String, ByVal i_fromdate As String, ByVal i_todate As String, ByVal i_password As String, ByVal i_status As String, ByVal i_reqip As String, ByVal i_detailed As String, ByVal i_source As String) As String Implements ISmartService.Ktrack_mailer_cannogetdata
        methodname = "Ktrack_mailer_cannogetdata"
        ' The eight i_ fields are decoded and passed after ReqNo, in the same order as they appear
        ' in the arrays.
        Return RunLoggedOperation(New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, i_can, i_fromdate, i_todate, i_password, i_status, i_reqip, i_detailed, i_source},
                                  "Adminusername, Adminpassword, IMEI, OS, APKVer, i_can, i_fromdate, i_todate, i_password, i_status, i_reqip, i_detailed, i_source",
                                  Function(ReqNo) obj.getKtrack_mailer_cannogetdata(ReqNo, obj1.Decode(i_can), obj1.Decode(i_fromdate), obj1.Decode(i_todate), obj1.Decode(i_password), obj1.Decode(i_status), obj1.Decode(i_reqip), obj1.Decode(i_detailed), obj1.Decode(i_source)))
    End Function

    Public Function Ktrack_KARVYMFS_247SPLREPORTS_INSERT(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal FUND As String, ByVal STDT As String, ByVal ENDDT As String, ByVal REPTYPE As String, ByVal DISTUID As String, ByVal DISTCODE As String, ByVal REFNO As String, ByVal EMAIL As String, ByVal ZIPPWD As String, ByVal REPTYPEDESC As String, ByVal ENCTYPE As String, ByVal REPORTNO As String, ByVal TRTYPE As String, ByVal PAN As String, ByVal i_detailed As String) As String Implements ISmartService.Ktrack_KARVYMFS_247SPLREPORTS_INSERT
        methodname = "Ktrack_KARVYMFS_247SPLREPORTS_INSERT"
        ' There are twenty values and names, five admin fields followed by fifteen report fields.
        ' The report fields are decoded and passed after ReqNo, in that order.
        Return RunLoggedOperation(New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, FUND, STDT, ENDDT, REPTYPE, DISTUID, DISTCODE, REFNO, EMAIL, ZIPPWD, REPTYPEDESC, ENCTYPE, REPORTNO, TRTYPE, PAN, i_detailed},
                                  "Adminusername, Adminpassword, IMEI, OS, APKVer, FUND, STDT, ENDDT, REPTYPE, DISTUID, DISTCODE, REFNO, EMAIL, ZIPPWD, REPTYPEDESC, ENCTYPE, REPORTNO, TRTYPE, PAN, i_detailed",
                                  Function(ReqNo) obj.getKtrack_KARVYMFS_247SPLREPORTS_INSERT(ReqNo, obj1.Decode(FUND), obj1.Decode(STDT), obj1.Decode(ENDDT), obj1.Decode(REPTYPE), obj1.Decode(DISTUID), obj1.Decode(DISTCODE), obj1.Decode(REFNO), obj1.Decode(EMAIL), obj1.Decode(ZIPPWD), obj1.Decode(REPTYPEDESC), obj1.Decode(ENCTYPE), obj1.Decode(REPORTNO), obj1.Decode(TRTYPE), obj1.Decode(PAN), obj1.Decode(i_detailed)))
    End Function

    ''' <summary>
    ''' Takes no admin parameters: the request is logged and GetData.SendNFOLink_ITI runs with its
    ''' KMR_Slno. ITINfoLinkGeneration calls this on its own instance.
    ''' </summary>
    Public Function SendNFOLink_ITI() As String Implements ISmartService.SendNFOLink_ITI
        ' There is no admin or device check here, and the logged request text is just the method
        ' name.
        Try
            methodname = "SendNFOLink_ITI"
            responsestring = methodname
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ")
            ' The data layer's string is returned as it is, without JSON serialization.
            response = obj.SendNFOLink_ITI(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString)
            ' The response row always uses the default flag, whatever the returned string
            ' contains, and WriteLog is never called on this path.
            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES")
            Return response
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' In the Catch, methodname takes the first WriteLog argument, where the other methods
            ' pass KMR_Slno, and no RES row is logged.
            WriteLog(methodname, response, Date.Now.ToString, methodname, responsestring)
            Return response
        End Try
    End Function

End Class
