#Region "Imports"
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Text
Imports System.Data
Imports System.Web
Imports System.IO
Imports System.IO.File
Imports System.Net.Dns
Imports System.Configuration
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports System.Runtime.Serialization.Json
Imports System.Web.Script.Serialization
Imports System.Web.Script.Services
Imports System.Runtime.Serialization.Formatters.Binary
#End Region

Partial Public Class SmartService
    Implements ISmartService
#Region "Declaration"
#End Region


#Region "Consolidated Account Statement"

    ''' <summary>
    ''' Records a consolidated account statement request by running the CAS_InsertRequest_new
    ''' procedure with decoded inputs, then returns the plain text "Success" or "Error" rather than
    ''' JSON. StatementType picks the date source. The blankness of the raw PAN picks the query
    ''' flag. A request summary goes to AccDetails.log before the database call.
    ''' </summary>
    Public Function ConsolidatedAccountStaement(ByVal StatementType As String, ByVal FromDate As String, ByVal ToDate As String, ByVal Password As String, ByVal EmailId As String, ByVal PAN As String, ByVal Period As String, ByVal AsOn As String, ByVal RequestIP As String) As String Implements ISmartService.ConsolidatedAccountStaement

        ' These lines run before the Try, so a missing "mfdweb" app setting (ToString on Nothing)
        ' or a failing decode throws straight to the caller instead of returning "Error".
        Dim ls_constr As String = ConfigurationSettings.AppSettings("mfdweb").ToString()
        Dim connectionString As String = TamperProofStringDecode(ls_constr, "KBCONSTR")
        ' The connection is created outside the Try so that the Finally block can always reach it
        ' and close it, whether the insert succeeds or throws.
        Dim con As New SqlClient.SqlConnection(connectionString)

        Dim lobj_Logfile As StreamWriter '' Declare Log file object
        Dim lobj_writer As StreamWriter '' Declare Log file object
        Dim lobj_Result As Object
        Dim context As HttpContext = HttpContext.Current
        Dim Cookie_Address, Session_Address As String
        Dim sresult As String = Nothing
        Dim sb As New StringBuilder
        Dim sb2 As New StringBuilder

        ' StatementType is compared only after decoding, so the caller must send "S" in encoded
        ' form to select the as-on path below.
        StatementType = obj1.Decode(StatementType)

        Try
            Dim effectedrows As Integer

            Dim sFundname As String
            Dim sAllRcode As String
            Dim FromdateA, todateA, stramccode, sqlStr, LogTableName As String
            Dim statementDateType As String = ""
            Dim cmd As SqlCommand
            Dim ds As DataSet
            Dim Todate1, Fromdate1, ds1 As String
            Dim Fromdateform, todateform As String
            Dim Uid As String
            Dim ReqType As String

            FromdateA = ""
            todateA = ""

            ' For "S" the start date is a fixed encoded literal and the end is AsOn, untrimmed.
            ' Otherwise FromDate and ToDate are trimmed. Every path still holds encoded text at
            ' this point, and it is decoded further down.
            If StatementType = "S" Then
                FromdateA = "MDEvMDEvMTk3MA=="
                todateA = AsOn
            Else
                FromdateA = FromDate.Trim
                todateA = ToDate.Trim
            End If

            stramccode = "& stramccode & "

            Dim xmldoc As New System.Xml.XmlDocument
            Dim xmldoc1 As New System.Xml.XmlDocument

            con.Open()

            ' The flag comes from the raw PAN before decoding: blank or whitespace gives "E", and
            ' anything else gives "B". It is sent to the procedure as @i_queryflag.
            If Trim(PAN) = "" Then
                ReqType = "E"
            Else
                ReqType = "B"
            End If
            ' From here on, Fromdate1 and Todate1 hold the decoded dates. These decoded values,
            ' not the reformatted ones, are what the procedure receives.
            Fromdate1 = obj1.Decode(FromdateA)
            Todate1 = obj1.Decode(todateA)

            ' The parts are swapped only when both dates are non-blank. Input "03/15/2024" becomes
            ' "15/03/2024". A non-blank date with fewer than three "/" parts throws
            ' IndexOutOfRange, and the Catch then returns "Error".
            If Trim(Fromdate1 & "") <> "" And Trim(Todate1 & "") <> "" Then

                'spliting date with format DD/MM/YYYY
                Fromdateform = Split(Fromdate1, "/")(1) & "/" & Split(Fromdate1, "/")(0) & "/" & Split(Fromdate1, "/")(2)
                todateform = Split(Todate1, "/")(1) & "/" & Split(Todate1, "/")(0) & "/" & Split(Todate1, "/")(2)

            End If

            ' AppendText creates AccDetails.log when it is missing, but the LogFile folder must
            ' already exist under the application base directory, or this throws into the Catch.
            LogTableName = AppDomain.CurrentDomain.BaseDirectory + "\LogFile\AccDetails.log"

            lobj_writer = IO.File.AppendText(LogTableName)
            sb2.Append("Request Time :" + vbTab + Now + vbCrLf)
            sb2.Append("From Date " + vbTab + Fromdate1 + vbCrLf)
            sb2.Append("To Date " + vbTab + Todate1 + vbCrLf)
            sb2.Append("Email " + vbTab + EmailId + vbCrLf)
            ' Only asterisks are written in place of the password, so the log never holds the
            ' Password argument.
            sb2.Append("Password " + vbTab + "********" + vbCrLf)
            lobj_writer.WriteLine(sb2.ToString)
            lobj_writer.Close()
            sb2 = Nothing
            lobj_writer = Nothing
            Uid = "106"

            ' The first "/" part of the decoded start date is read as the month number, and both
            ' one- and two-digit forms match. A value outside 1 to 12, or an empty date, leaves
            ' monthname1 as "".
            Dim startmonth As String = Split(Fromdate1.ToString, "/")(0)
            Dim monthname1 As String = ""

            Select Case startmonth
                Case "01", "1"
                    monthname1 = "Jan"
                Case "02", "2"
                    monthname1 = "Feb"
                Case "03", "3"
                    monthname1 = "Mar"
                Case "04", "4"
                    monthname1 = "Apr"
                Case "05", "5"
                    monthname1 = "May"
                Case "06", "6"
                    monthname1 = "Jun"
                Case "07", "7"
                    monthname1 = "Jul"
                Case "08", "8"
                    monthname1 = "Aug"
                Case "09", "9"
                    monthname1 = "Sep"
                Case "10"
                    monthname1 = "Oct"
                Case "11"
                    monthname1 = "Nov"
                Case "12"
                    monthname1 = "Dec"
            End Select

            Dim endmonth As String = Split(Todate1, "/")(0)
            Dim monthname As String = ""
            Select Case endmonth
                Case "01", "1"
                    monthname = "Jan"
                Case "02", "2"
                    monthname = "Feb"
                Case "03", "3"
                    monthname = "Mar"
                Case "04", "4"
                    monthname = "Apr"
                Case "05", "5"
                    monthname = "May"
                Case "06", "6"
                    monthname = "Jun"
                Case "07", "7"
                    monthname = "Jul"
                Case "08", "8"
                    monthname = "Aug"
                Case "09", "9"
                    monthname = "Sep"
                Case "10"
                    monthname = "Oct"
                Case "11"
                    monthname = "Nov"
                Case "12"
                    monthname = "Dec"
            End Select

            Dim strEmail As String = obj1.Decode(EmailId).Trim
            Dim strPAN As String = obj1.Decode(PAN)
            Dim RTAName As String = obj1.Decode(Period)
            Dim uname As String = obj1.Decode(Password).Trim
            Dim pword As String = obj1.Decode(RequestIP)

            Dim SqlQuery As String
            Dim strSql As String
            Dim sqlFromdate, SqlTodate, querystring, testquerystring As String

            ' The dates are rebuilt as day-month name-year: "03/15/2024" gives "15-Mar-2024". The
            ' day is the second part and the month name comes from the first part.
            If Not Fromdate1 = "" And Not Todate1 = "" Then
                sqlFromdate = Split(Fromdate1, "/")(1) & "-" & monthname1 & "-" & Split(Fromdate1, "/")(2)
                SqlTodate = Split(Todate1, "/")(1) & "-" & monthname & "-" & Split(Todate1, "/")(2)
            End If

            ' The text begins with the procedure name and has no EXEC, which SQL Server accepts as
            ' the first statement of a batch. Every value is bound as a parameter, not
            ' concatenated into the text.
            SqlQuery = "CAS_InsertRequest_new @i_email=@i_email,@i_panno=@i_panno,@i_period=@i_period,@i_queryflag=@i_queryflag,"
            SqlQuery = SqlQuery & "@i_fromdate=@i_fromdate,@i_todate=@i_todate,@i_password=@i_password,@i_reqip=@i_reqip,@i_detailed=@i_detailed,"
            SqlQuery = SqlQuery + "@i_recieveremail=@i_recieveremail"

            Dim sqlcmd As New SqlCommand(SqlQuery, con)
            ' If(x, "") sends an empty string wherever a decoded value is Nothing, so each of the
            ' ten parameters always gets a value.
            sqlcmd.Parameters.AddWithValue("@i_email", If(strEmail, ""))
            sqlcmd.Parameters.AddWithValue("@i_panno", If(strPAN, ""))
            sqlcmd.Parameters.AddWithValue("@i_period", If(RTAName, ""))
            sqlcmd.Parameters.AddWithValue("@i_queryflag", ReqType)
            sqlcmd.Parameters.AddWithValue("@i_fromdate", If(Fromdate1, ""))
            sqlcmd.Parameters.AddWithValue("@i_todate", If(Todate1, ""))
            ' @i_password receives the decoded Password (uname), and @i_reqip receives the decoded
            ' RequestIP (pword). @i_period receives the decoded Period.
            sqlcmd.Parameters.AddWithValue("@i_password", If(uname, ""))
            sqlcmd.Parameters.AddWithValue("@i_reqip", If(pword, ""))
            sqlcmd.Parameters.AddWithValue("@i_detailed", If(StatementType, ""))
            sqlcmd.Parameters.AddWithValue("@i_recieveremail", If(strEmail, ""))
            ' The affected row count is not read. "Success" is returned whenever the procedure
            ' runs without throwing.
            sqlcmd.ExecuteNonQuery()
            sqlcmd.Dispose()
            con.Close()

            Return "Success"
        Catch ex As Exception
            ' Errors go to a separate log named by the current month abbreviation and four-digit
            ' year. Only the exception message is written. If this write itself throws, the
            ' exception leaves the method once Finally has run.
            lobj_Logfile = IO.File.AppendText(AppDomain.CurrentDomain.BaseDirectory & "\LogFile\" & Format(Now.Date, "MMMyyyy") & ".log")
            sb.Append("Err Date:" + vbTab + Now + vbCrLf)
            sb.Append("Err Desc:" + vbTab + ex.Message + vbCrLf)
            lobj_Logfile.WriteLine(sb.ToString)
            lobj_Logfile.Close()
            sb = Nothing
            lobj_Logfile = Nothing
            context = Nothing
            Return "Error"
        Finally
            ' Close runs again even after the success path has closed the connection.
            ' SqlConnection allows repeated Close calls, so this is harmless.
            con.Close()
            sb = Nothing
            lobj_Logfile = Nothing
            context = Nothing
            lobj_Result = Nothing
        End Try
    End Function

#End Region

#Region "CheckNotAllowed"
    ''' <summary>
    ''' Checks whether SIP is disallowed for one fund, scheme, plan, account and Ihno. The flow is:
    ''' log the request, validate the admin and device through Checkvalidadmin_imei, call the data
    ''' layer, serialize its DataSet to JSON, then log the response under the same KMR_Slno.
    ''' </summary>
    Public Function SipNotAllowed(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As String, ByVal Ihno As String, ByVal ModuleName As String) As String Implements ISmartService.SipNotAllowed
        Try
            Dim items As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Scheme, Plan, Acno, Ihno, ModuleName}
            Dim Name As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Scheme, Plan, Acno, Ihno, ModuleName"
            ' methodname, responsestring, dsreq, encDataset, flag, serialize, response and
            ' respDataset are class-level fields, not locals. Each call overwrites them, and the
            ' Catch reads the values this call stored.
            methodname = "SipNotAllowed"
            responsestring = Preparereqrespstring(methodname, items, Name)
            'Log Request
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds As DataSet
                ds = Checkvalidadmin_imei(items, Name)
                If ds.Tables(0).Rows(0)("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' Only the five payload arguments are decoded, in parameter order, before the
                    ' data call. The KMR_Slno from the request log row links this call to its log
                    ' entries.
                    encDataset = obj.check_SipNotAllowed(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund).ToString(), obj1.Decode(Scheme).ToString(), obj1.Decode(Plan).ToString(), obj1.Decode(Acno).ToString(), obj1.Decode(Ihno).ToString())
                    If encDataset.Tables.Count > 1 Then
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
                        ' With fewer than two tables, the status row is never read. The DataSet is
                        ' serialized as it is and logged as a failure.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If

            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception becomes error 115 carrying ex.Message. If it is thrown before dsreq is
            ' set, the nested Try below swallows the logging failure, and the JSON is still
            ' returned.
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
#End Region

#Region "CheckNotAllowed"
    ''' <summary>
    ''' Returns the distributor mailback list for one CustomFund as JSON. It uses the same
    ''' request-log, validate, fetch and response-log sequence as SipNotAllowed, with the same
    ''' shared fields and the same undecoded Fundparam.
    ''' </summary>
    Public Function GetDistMailbackList(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal CustomFund As String) As String Implements ISmartService.GetDistMailbackList
        Try
            Dim items As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, CustomFund}
            Dim Name As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, CustomFund"
            ' The logged method name is "DistributorMailBackList", not the function name, so
            ' search the logs and WriteLog entries under that label.
            methodname = "DistributorMailBackList"
            responsestring = Preparereqrespstring(methodname, items, Name)
            'Log Request
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds As DataSet
                ds = Checkvalidadmin_imei(items, Name)
                If ds.Tables(0).Rows(0)("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' Only CustomFund is decoded for the data layer. The logged request string
                    ' keeps every argument as received.
                    encDataset = obj.DistMailbackList(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(CustomFund))
                    If encDataset.Tables.Count > 1 Then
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
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If

            End If
        Catch ex As Exception
            ' As in SipNotAllowed, the failure becomes error 115 JSON, and the response is
            ' returned even when the logging below fails.
            serialize = New JavaScriptSerializer()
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
#End Region


End Class
