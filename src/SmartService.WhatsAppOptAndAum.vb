Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports System.Configuration
Imports Newtonsoft.Json
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Web
Imports System.IO
Imports System.Net.Mail
Imports System.Data.SqlClient
Imports System.Web
Imports Microsoft.Reporting.WebForms
Imports System.Web.Script.Serialization
Partial Public Class SmartService
    Implements ISmartService
    ''' <summary>
    ''' Saves a WhatsApp opt value for a mobile number. The request is logged first, then the admin
    ''' and IMEI check runs, then Ktrack_SaveWhatsapp_Opt is called. The resulting DataSet goes to
    ''' JavaScriptSerializer through ToDictionary, and the response log is written with a Y or N
    ''' flag. methodname, responsestring, dsreq, encDataset, respDataset, serialize and response are
    ''' class fields that this call overwrites.
    ''' </summary>
    Public Function WhatsAppOptsave(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Mobile As String, ByVal Opt As String, ByVal UserId As String, ByVal Customfund As String) As String Implements ISmartService.WhatsAppOptsave
        Try
            ' Mobile is decoded before anything else so the length check and the 91 prefix apply
            ' to the plain value. Because invalues is built after this, it holds the decoded and
            ' prefixed Mobile, while every other entry is still in its encoded form.
            Mobile = obj1.Decode(Mobile)
            ' Only a value of exactly ten characters gets the prefix. A ten-digit number becomes
            ' twelve characters starting with 91, and any other length passes through unchanged.
            If Mobile.Length = "10" Then
                Mobile = "91" & Mobile
            End If
            'Input Values
            Dim invalues() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Mobile, Opt, UserId, Customfund}
            ' These names are in the same order as invalues, and both are passed together to
            ' Preparereqrespstring and Checkvalidadmin_imei. A new parameter has to be added at
            ' the same position in both.
            Dim parametrname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Mobile, Opt, UserId, Customfund"
            ' methodname is a shared field that WriteLog reads later in this call, so it must be
            ' set before any logging happens.
            methodname = "WhatsAppOptsave"
            ' When Preparereqrespstring returns an empty string, the whole block below is skipped,
            ' including the admin check and the store call.
            responsestring = Preparereqrespstring(methodname, invalues, parametrname)
            ' The request is logged with REQ before validation. The KMR_Slno in row 0 of the
            ' returned DataSet ties this request to the store call and to every RES log entry
            ' below, so dsreq must come from this call.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                ' Checkvalidadmin_imei validates the still-encoded credentials and device values
                ' in invalues.
                Dim dschkadmin As DataSet = Checkvalidadmin_imei(invalues, parametrname)
                ' Success requires both Error_Code "500" and Error_Message "Sucess" exactly as
                ' spelled. The And operator evaluates both sides, so both columns must exist in
                ' row 0. Any other pair sends the check's own DataSet back as the response.
                If dschkadmin.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And dschkadmin.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' Mobile is passed as already decoded and normalised above. Opt, UserId and
                    ' Customfund are decoded only at this point.
                    encDataset = obj.Ktrack_SaveWhatsapp_Opt(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), Mobile, obj1.Decode(Opt), obj1.Decode(UserId),
                                                    obj1.Decode(Customfund))
                    ' The store result counts as complete only when it has more than one table,
                    ' with the status row in table 0. A result with a single table goes to the
                    ' Else branch and is returned as a failed (N) response.
                    If encDataset.Tables.Count > 1 Then
                        ' With Error_Code "0", the response is logged with flag Y and WriteLog is
                        ' not called. Only failures reach WriteLog.
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' A single-table result is returned as it is, and it is logged as a
                        ' failure.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' A failed admin or IMEI check returns the check's DataSet unchanged, so the
                    ' caller sees that check's own error code and message.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dschkadmin))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' Any exception becomes a Code0115 error carrying the exception message and is
            ' serialized the same way as other responses. This includes a missing row or table in
            ' any DataSet above.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' Logging is wrapped in its own Try. If dsreq has no usable row, for example
                ' because the failure happened before the request log, the logging error cannot
                ' replace the error response.
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Builds a capital gains statement for a folio and sends it by email. It looks up the folio's
    ''' email and a reference number, and inserts one row per scheme under that reference. It then
    ''' fetches a password-protected PDF from the statement service, saves it to disk, mails it,
    ''' records the request and returns the record as JSON. Unlike the other methods here, it has no
    ''' admin check and no request log.
    ''' </summary>
    Public Function InsertCapitalGainsByFolio_new(ByVal Fund As String, ByVal Folio As String, ByVal FromDate As String, ByVal ToDate As String, ByVal Password As String) As String Implements ISmartService.InsertCapitalGainsByFolio_new
        Dim Toemail As String
        Dim Option1 As String
        Dim dss As New DataSet
        Dim dsok As New DataSet
        Dim dstable As New DataSet

        Dim capitalGains As New CapitalGainsByFolio1
        Dim Pwd As String
        Dim statementService As New Capitalgain.AccountStatementService.AccountStatementService
        ' A Timeout of -1 makes the SOAP proxy wait indefinitely for the statement service.
        statementService.Timeout = -1
        Dim requestTime As String = ""
        ' The request time is captured before any work starts and is stored later through
        ' insertdata.
        requestTime = DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss")

        ' Both dates must have three parts separated by "/". The first two parts are swapped and
        ' the parts are joined with "-", so a/b/c becomes b-a-c. These lines run before the Try,
        ' so a date with fewer parts raises an exception to the caller instead of the generic
        ' error response.
        Dim FromDateop As String = FromDate.Split("/")(1) + "-" + FromDate.Split("/")(0) + "-" + FromDate.Split("/")(2)
        Dim toDateop As String = ToDate.Split("/")(1) + "-" + ToDate.Split("/")(0) + "-" + ToDate.Split("/")(2)
        Dim Fund1 As String
        Dim Folio1 As String
        Fund1 = Fund
        Folio1 = Folio
        Pwd = Password

        Dim panname As String = ""
        Dim Schme As String
        Dim Plan As String

        Dim refno As String
        Dim dsref As New DataSet
        Dim hasError As Boolean = False
        Try
            dss = capitalGains.GetMailID(Fund1, Folio1)
            ' If no email row is found, Toemail stays unassigned and processing continues. Only a
            ' found row with a blank email stops the request here.
            If dss.Tables(0).Rows.Count > 0 Then
                Toemail = dss.Tables(0).Rows(0).Item("email")
                If dss.Tables(0).Rows(0).Item("email") = "" Then
                    ' This one-row ErrorCode and Message table has the same shape as the other
                    ' error responses in this method, so callers can parse every failure the same
                    ' way.
                    Dim dt As DataTable = dstable.Tables.Add("Table")
                    Dim dc1 As New DataColumn("ErrorCode")
                    dc1.DataType = System.Type.GetType("System.String")
                    dt.Columns.Add(dc1)
                    Dim dc As New DataColumn("Message")
                    dc.DataType = System.Type.GetType("System.String")
                    dt.Columns.Add(dc)
                    Dim dr As DataRow = dt.NewRow
                    dr.Item("Message") = "Email id is not registered with us"
                    dr.Item("ErrorCode") = "100"
                    dt.Rows.Add(dr)
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dstable))
                    Return response
                End If
            End If
            ' refno is taken from the first row only. It must be set before the insert loop and
            ' the PDF request, because both use it to group this request's schemes.
            dsref = capitalGains.refno(Fund1)
            If dsref.Tables(0).Rows.Count > 0 Then
                refno = dsref.Tables(0).Rows(0).Item("Refno")
            End If
            dsref = capitalGains.retrieveschme(Fund1, Folio)
            If dsref.Tables(0).Rows.Count > 0 Then
                ' Each scheme row for the folio is inserted under the same refno and converted
                ' dates. A DBNull opt column is sent as an empty string.
                For k As Integer = 0 To dsref.Tables(0).Rows.Count - 1
                    Schme = dsref.Tables(0).Rows(k).Item("Scheme")
                    Plan = dsref.Tables(0).Rows(k).Item("pln")
                    If IsDBNull(dsref.Tables(0).Rows(k).Item("opt")) = False Then
                        Option1 = dsref.Tables(0).Rows(k).Item("opt")
                    Else
                        Option1 = ""
                    End If

                    dsok = capitalGains.insertacst(Fund1, Folio, Schme, Plan, Option1, refno, FromDateop, toDateop)
                Next
            End If
            ' The service returns the statement as a byte array for the reference number, with Pwd
            ' passed as the last argument. Nothing means no statement was produced, which sends
            ' the request to the "No data found" branch.
            Dim bytes() As Byte = statementService.Print_CapitalGainStatement_SOAformat(Fund1, refno, 1, True, "PDF", Pwd)
            If bytes IsNot Nothing Then
                Dim coc As Integer = CInt(Rnd(1) * 10000)
                Dim pdfPath As String = ""
                ' The pdfCapitalgainpath setting is joined directly to the folder name, so it has
                ' to end with a path separator. A missing key makes ToString throw, and the Catch
                ' turns that into the generic error.
                Dim pdfLocation As String = ConfigurationManager.AppSettings("pdfCapitalgainpath").ToString()
                If Not System.IO.Directory.Exists(pdfLocation + "Capitalgains") Then
                    System.IO.Directory.CreateDirectory(pdfLocation + "Capitalgains")
                End If
                ' The file name includes the time down to fractions of a second, which keeps names
                ' from separate requests apart. Any existing file with the same name is deleted
                ' first.
                pdfPath = pdfLocation + "Capitalgains\Capitalgains" & Format(Now(), "ddMMyyyyHHmmssffffff") & ".pdf"
                If (System.IO.File.Exists(pdfPath) = True) Then
                    System.IO.File.Delete(pdfPath)
                End If
                Dim fs As New FileStream(pdfPath, FileMode.Create)
                fs.Write(bytes, 0, bytes.Length)
                fs.Close()
                Dim splitfilename() = Split(pdfPath, "\")
                Dim filepath As String = "Capitalgains" + "/" + splitfilename(UBound(splitfilename))

                ' The saved PDF path goes to SendMail together with the looked-up email and
                ' panname, which is still empty here. The DataSet that SendMail returns is
                ' replaced two lines later.
                dstable = capitalGains.SendMail(pdfPath, Fund, Folio, hasError, Toemail, panname)
                ' The request is recorded under the type CAPITAL GAINS with the converted dates,
                ' the password, the request time and the flag C. The DataSet from this call is
                ' what gets serialized as the response.
                dsref = capitalGains.insertdata("CAPITAL GAINS", Fund1, Folio, FromDateop, toDateop, Pwd, requestTime, panname, "C")
                dstable = dsref
                serialize = New JavaScriptSerializer()
                response = serialize.Serialize(ToDictionary(dstable))
                serialize = New JavaScriptSerializer()
                response = serialize.Serialize(ToDictionary(dstable))
                Return response
            Else
                Dim dt As DataTable = dstable.Tables.Add("Table")
                Dim dc1 As New DataColumn("ErrorCode")
                dc1.DataType = System.Type.GetType("System.String")
                dt.Columns.Add(dc1)
                Dim dc As New DataColumn("Message")
                dc.DataType = System.Type.GetType("System.String")
                dt.Columns.Add(dc)
                Dim dr As DataRow = dt.NewRow
                dr.Item("Message") = "No data found for the selected criteria"
                dr.Item("ErrorCode") = "100"
                dt.Rows.Add(dr)
                serialize = New JavaScriptSerializer()
                response = serialize.Serialize(ToDictionary(dstable))
                Return response
            End If

        Catch ex As Exception
            ' Any exception inside the Try only sets hasError, and the block below builds the
            ' generic error table.
            hasError = True
        End Try


        ' The generic failure uses the same ErrorCode 100 as the other failures, and only the
        ' message text tells them apart.
        If hasError = True Then
            Dim dt As DataTable = dstable.Tables.Add("Table")
            Dim dc1 As New DataColumn("ErrorCode")
            dc1.DataType = System.Type.GetType("System.String")
            dt.Columns.Add(dc1)
            Dim dc As New DataColumn("Message")
            dc.DataType = System.Type.GetType("System.String")
            dt.Columns.Add(dc)
            Dim dr As DataRow = dt.NewRow
            dr.Item("Message") = "An Error Occured While Processing Your Request"
            dr.Item("ErrorCode") = "100"
            dt.Rows.Add(dr)
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(dstable))
            Return response
        Else

        End If


    End Function
    ''' <summary>
    ''' Returns a distributor AUM summary. It follows the same sequence as WhatsAppOptsave: request
    ''' log, admin and IMEI check, store call, then a response log with flag Y or N and WriteLog on
    ''' failure. No value is normalised before invalues is built.
    ''' </summary>
    Public Function KtrackDistAumSummary(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal DateVal As String, ByVal UserId As String, ByVal AgentCode As String, ByVal customfund As String) As String Implements ISmartService.KtrackDistAumSummary
        Try

            'Input Values
            Dim invalues() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, DateVal, UserId, AgentCode, customfund}
            ' DateVal sits between APKVer and UserId in both invalues and this names string, so
            ' the two must stay in the same order.
            Dim parametrname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, DateVal, UserId, AgentCode, customfund"
            methodname = "KtrackDistAumSummary"
            responsestring = Preparereqrespstring(methodname, invalues, parametrname)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim dschkadmin As DataSet = Checkvalidadmin_imei(invalues, parametrname)
                If dschkadmin.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And dschkadmin.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' The request's KMR_Slno is passed with DateVal, UserId, AgentCode and
                    ' customfund, each decoded here. The result is judged by the same table-count
                    ' and Error_Code rules as the other methods.
                    encDataset = obj.Dist_AumSummary(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(DateVal), obj1.Decode(UserId), obj1.Decode(AgentCode),
                                                    obj1.Decode(customfund))
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dschkadmin))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Returns SIP AUM for a user and agent code. It follows the same sequence of request log,
    ''' admin and IMEI check, store call and Y or N response log as the other service methods.
    ''' </summary>
    Public Function ktrackGetSipAum(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal UserId As String, ByVal AgentCode As String, ByVal customfund As String) As String Implements ISmartService.ktrackGetSipAum
        Try
            'Input Values
            Dim invalues() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, UserId, AgentCode, customfund}
            ' The names string labels the UserId value as Uid. This label, not the argument name,
            ' is what goes to Preparereqrespstring and Checkvalidadmin_imei.
            Dim parametrname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Uid, AgentCode, customfund"
            methodname = "ktrackGetSipAum"
            responsestring = Preparereqrespstring(methodname, invalues, parametrname)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim dschkadmin As DataSet = Checkvalidadmin_imei(invalues, parametrname)
                If dschkadmin.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And dschkadmin.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' The store call takes the request's KMR_Slno followed by the decoded UserId,
                    ' AgentCode and customfund. Unlike KtrackDistAumSummary, there is no date
                    ' argument.
                    encDataset = obj.GetSipAum(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(UserId), obj1.Decode(AgentCode),
                                                    obj1.Decode(customfund))
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dschkadmin))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' Exceptions here are handled the same way as in the other methods: a Code0115 error
            ' with the exception message, plus a best-effort response log.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

End Class
