Imports System.IO
Imports System.Web.HttpServerUtility
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports System.Data
Imports System.Linq
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports DotNetIntegrationKit
Imports System.Configuration
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Mail
Imports System.Math
Imports System.Web.UI
Imports System.Object
Imports System.Web.UI.WebControls
Imports System.Random
Imports System.Web.Security
Imports System.Data.Odbc
Imports System.Net.Security
Imports System.Net.HttpWebRequest
Imports System.Net.ServicePointManager
Imports System.ServiceModel.Activation

Partial Public Class SmartService
    Implements ISmartService


    ''Purpose : Used to Get Account statements

    ''Function Name : AccountStatementByEmailId
    Public Function AccountStatementByEmailId(ByVal StatementType As String, ByVal FromDate As String, ByVal ToDate As String, ByVal Password As String, ByVal EmailId As String, ByVal Period As String, ByVal AsOn As String, ByVal RequestIP As String, Optional ByVal AccountStatementType As String = "") As String Implements ISmartService.AccountStatementByEmailId
        Dim logWriter As StreamWriter

        Dim ConnectionString1 As String
        ' The connection string is read from the mfdweb app setting and decoded with the KBCONSTR
        ' key. These steps, and the decoding of StatementType, run before any Try, so a missing
        ' setting or a failed decode throws to the caller instead of returning "Error".
        Dim enc_ConString As String = System.Configuration.ConfigurationSettings.AppSettings("mfdweb").ToString
        ConnectionString1 = TamperProofStringDecode(enc_ConString, "KBCONSTR")
        ' The connection is opened only inside the inner Try. The Finally below closes it on every
        ' exit, including both Return statements.
        Dim connec As New SqlClient.SqlConnection(ConnectionString1)
        Dim httpContext As System.Web.HttpContext = System.Web.HttpContext.Current
        Dim errWriter As StreamWriter
        Dim objTemp As Object


        Dim response As String = Nothing
        Dim requestString As String = Nothing

        Dim logERR As New StringBuilder()
        Dim logMessage As New StringBuilder()
        ' StatementType and AccountStatementType are decoded here. The later tests against "S" and
        ' "pdf" therefore compare decoded text, and the decoded StatementType is what reaches
        ' @i_detailed.
        StatementType = obj1.Decode(StatementType)
        ''Added on 21022012
        AccountStatementType = obj1.Decode(AccountStatementType)
        ''End
        Try
            Dim finqry As String
            Dim xmlDoc As XmlDocument
            Dim command As SqlClient.SqlCommand
            Dim Queryflag As String
            Dim tdate As String
            Dim reqip As String
            Dim pass As String
            Dim email As String
            Dim trdate As String
            Dim strTo As String
            Dim frommonth As String
            Dim fromtohmonth As String
            Dim fmonth As String
            Dim fyr As String
            Dim tdatemonth As String
            Dim tdateyear As String

            Dim frmdate As String
            Dim Sqrysp As String
            Dim spResponse As XmlDocument

            Dim strperiod As String
            Dim strperiod_mob As String
            Dim fnlyear As String
            Dim Fromdateopen As String
            Dim Todateclose As String
            Dim monthweb1 As String
            Dim fromdateopen1 As String
            Dim todateclose1 As String
            Try
                tdate = ""
                trdate = ""


                ' For type "S" the start value is a fixed encoded constant and the end value comes
                ' from AsOn, so FromDate and ToDate are ignored. Any other type uses FromDate and
                ' ToDate, trimmed while still encoded.
                If StatementType = "S" Then
                    tdate = "MDEvMDEvMTk3MA=="
                    trdate = AsOn
                Else
                    tdate = FromDate.Trim
                    trdate = ToDate.Trim

                End If

                Sqrysp = "& stramccode & "

                xmlDoc = New XmlDocument
                spResponse = New XmlDocument
                connec.Open()

                ' Queryflag is always "E" in this method and is sent as @i_queryflag.
                Queryflag = "E"

                ' Both dates are decoded here and then treated as slash-separated text with three
                ' parts. A non-empty value with fewer than three parts makes an index lookup
                ' throw, and the catch turns that into "Error".
                frmdate = obj1.Decode(tdate)

                strTo = obj1.Decode(trdate)

                ' fromdateopen1 and todateclose1 swap the first two parts, so 05/03/Y becomes
                ' 03/05/Y. They are built only when both decoded dates are non-blank.
                If Trim(frmdate & "") <> "" And Trim(strTo & "") <> "" Then

                    frommonth = Split(frmdate, "/")(1)
                    fmonth = Split(frmdate, "/")(0)
                    fyr = Split(frmdate, "/")(2)
                    fromdateopen1 = frommonth & "/" & fmonth & "/" & fyr

                    fromtohmonth = Split(strTo, "/")(1)
                    tdatemonth = Split(strTo, "/")(0)
                    tdateyear = Split(strTo, "/")(2)
                    todateclose1 = fromtohmonth & "/" & tdatemonth & "/" & tdateyear


                End If

                ' The request is appended to AccDetails.log in the LogFile folder under the
                ' application base directory. AppendText creates the file but not the folder, so
                ' that folder has to exist.
                logWriter = File.AppendText(System.AppDomain.CurrentDomain.BaseDirectory + "\LogFile\AccDetails.log")
                logMessage.Append("Request Time :" & vbTab & Now() & vbCrLf)
                logMessage.Append("From Date " & vbTab & frmdate & vbCrLf)
                logMessage.Append("To Date " & vbTab & strTo & vbCrLf)
                logMessage.Append("Email " & vbTab & EmailId & vbCrLf)
                ' The password itself is never written to this log; a fixed mask is written in its
                ' place.
                logMessage.Append("Password " & vbTab & "********" & vbCrLf)
                logWriter.WriteLine(logMessage.ToString())
                logWriter.Close()
                logMessage = Nothing
                logWriter = Nothing


                strperiod_mob = "106"

                ' The first slash-separated part of the start date is looked up as a month number,
                ' with or without a leading zero, so "05" and "5" both give "May". Any other text,
                ' such as "13" or "005", leaves the name empty.
                fnlyear = Split(frmdate.ToString, "/")(0)

                monthweb1 = ""
                Select Case fnlyear
                    Case "01", "1"
                        monthweb1 = "Jan"
                    Case "02", "2"
                        monthweb1 = "Feb"
                    Case "03", "3"
                        monthweb1 = "Mar"
                    Case "04", "4"
                        monthweb1 = "Apr"
                    Case "05", "5"
                        monthweb1 = "May"
                    Case "06", "6"
                        monthweb1 = "Jun"
                    Case "07", "7"
                        monthweb1 = "Jul"
                    Case "08", "8"
                        monthweb1 = "Aug"
                    Case "09", "9"
                        monthweb1 = "Sep"
                    Case "10"
                        monthweb1 = "Oct"
                    Case "11"
                        monthweb1 = "Nov"
                    Case "12"
                        monthweb1 = "Dec"
                End Select

                ' The same month lookup is applied to the first part of the end date.
                Dim tdatefyear As String = Split(strTo, "/")(0)

                Dim monthfweb1 As String = ""
                Select Case tdatefyear
                    Case "01", "1"
                        monthfweb1 = "Jan"
                    Case "02", "2"
                        monthfweb1 = "Feb"
                    Case "03", "3"
                        monthfweb1 = "Mar"
                    Case "04", "4"
                        monthfweb1 = "Apr"
                    Case "05", "5"
                        monthfweb1 = "May"
                    Case "06", "6"
                        monthfweb1 = "Jun"
                    Case "07", "7"
                        monthfweb1 = "Jul"
                    Case "08", "8"
                        monthfweb1 = "Aug"
                    Case "09", "9"
                        monthfweb1 = "Sep"
                    Case "10"
                        monthfweb1 = "Oct"
                    Case "11"
                        monthfweb1 = "Nov"
                    Case "12"
                        monthfweb1 = "Dec"
                End Select

                ' Each date is rebuilt as its second part, the month name and its third part, so
                ' 05/03/Y gives 03-May-Y. If either decoded date is empty, neither is rebuilt, and
                ' both date parameters go out as empty strings because of the & "" where they are
                ' added.
                If frmdate <> "" And strTo <> "" Then

                    Fromdateopen = Split(frmdate, "/")(1) + "-" + monthweb1 + "-" + Split(frmdate, "/")(2)
                    Todateclose = Split(strTo, "/")(1) + "-" + monthfweb1 + "-" + Split(strTo, "/")(2)

                End If


                ' The email and password are trimmed after decoding. The period and request IP are
                ' passed exactly as decoded.
                email = obj1.Decode(EmailId).Trim
                strperiod = obj1.Decode(Period)

                pass = obj1.Decode(Password).Trim

                reqip = obj1.Decode(RequestIP)

                ''Added on 21022012
                If AccountStatementType = "pdf" Then
                    ' Only the exact lowercase text "pdf" selects this procedure. Any other value,
                    ' including the empty default, selects the Excel procedure, which also
                    ' receives @i_type.
                    finqry = "CAS_InsertRequest_prisavo"
                Else
                    finqry = "CAS_InsertRequest_prisavoExcel"
                End If

                ''End 


                command = New SqlClient.SqlCommand(finqry, connec)
                command.CommandType = CommandType.StoredProcedure
                ' The decoded email is sent both as the requester and, through @i_recieveremail,
                ' as the receiver. @i_panno is always an empty string.
                command.Parameters.AddWithValue("@i_email", email & "")
                command.Parameters.AddWithValue("@i_panno", Trim(""))
                command.Parameters.AddWithValue("@i_period", strperiod & "")
                command.Parameters.AddWithValue("@i_queryflag", Queryflag)
                command.Parameters.AddWithValue("@i_fromdate", Fromdateopen & "")
                command.Parameters.AddWithValue("@i_todate", Todateclose & "")
                command.Parameters.AddWithValue("@i_password", pass & "")
                command.Parameters.AddWithValue("@i_reqip", reqip & "")
                command.Parameters.AddWithValue("@i_detailed", StatementType & "")
                command.Parameters.AddWithValue("@i_recieveremail", email & "")
                command.Parameters.AddWithValue("@i_flag", "Prisavo")
                If AccountStatementType <> "pdf" Then
                    command.Parameters.AddWithValue("@i_type", "Excel")
                End If
                ' The row count from ExecuteNonQuery is not read, so "Success" means only that the
                ' call completed without an exception.
                command.ExecuteNonQuery()
                command.Dispose()

                connec.Close()
                Return ("Success")

            Catch ex As Exception


                ' The error log is named after the current month and year in MMMyyyy form and sits
                ' in the same LogFile folder. Only the exception message is recorded, and the
                ' caller receives the plain text "Error", not JSON.
                errWriter = File.AppendText(System.AppDomain.CurrentDomain.BaseDirectory + "\LogFile\" & Format(Now.Date, "MMMyyyy") & ".log")
                logERR.Append("Err Date:" & vbTab & Now() & vbCrLf)
                logERR.Append("Err Desc:" & vbTab & ex.Message & vbCrLf)
                errWriter.WriteLine(logERR.ToString())
                errWriter.Close()
                logERR = Nothing
                errWriter = Nothing
                httpContext = Nothing


                Return ("Error")
            End Try
        Finally
            ' Closing a connection that is already closed, or was never opened, does nothing, so
            ' the Finally can close it on every path.
            connec.Close()
            logERR = Nothing
            errWriter = Nothing
            httpContext = Nothing
            objTemp = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Passes the decoded request fields to Ktrack_MultiRed_Otp and returns its result as JSON. The
    ''' steps match the methods above: log the request, run the admin and device check, call the
    ''' data layer, then log the response. The difference is that every log call here receives the
    ''' decoded Fund rather than Fundparam.
    ''' </summary>
    Public Function MultiRed_Otp(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal TrType As String, ByVal Folio As String, ByVal Ihno As String,
                             ByVal Amount As String, ByVal Mobile As String, ByVal MsgTrType As String, ByVal OtpPin As String, ByVal ModuleName As String, ByVal Scheme As String, ByVal Email As String, ByVal customfund As String) As String Implements ISmartService.MultiRed_Otp
        Try

            ' The value array and the name list must hold the same parameters in the same order,
            ' with customfund last in both.
            Dim inputparametervalues() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, TrType, Folio, Ihno, Amount, Mobile, MsgTrType, OtpPin, ModuleName, Scheme, Email, customfund}
            Dim inputparametername As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, TrType, Folio, Ihno, Amount, Mobile, MsgTrType, OtpPin, ModuleName,Scheme, Email, customfund"
            methodname = "MultiRed_Otp"
            responsestring = Preparereqrespstring(methodname, inputparametervalues, inputparametername)
            ' The request row is written before any check, so rejected calls are logged too. Its
            ' KMR_Slno is reused both as the first argument of the data call and as the link for
            ' the response entry.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fund), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(inputparametervalues, inputparametername)
                ' The check passes only when Error_Code is exactly "500" and Error_Message is
                ' exactly "Sucess". And evaluates both sides, so a check result with no row throws
                ' and ends as error 115.
                If ds.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then

                    ' Every input except the admin and device fields is decoded before the call,
                    ' and they follow the request log's KMR_Slno.
                    encDataset = obj.Ktrack_MultiRed_Otp(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(TrType), obj1.Decode(Folio), obj1.Decode(Ihno), obj1.Decode(Amount), obj1.Decode(Mobile), obj1.Decode(MsgTrType), obj1.Decode(OtpPin),
                                                         obj1.Decode(ModuleName), obj1.Decode(Scheme), obj1.Decode(Email), obj1.Decode(customfund))
                    If encDataset.Tables.Count > 1 Then
                        ' EncryptionFlag is read from the first table before Error_Code is tested,
                        ' so a result without that column throws and is answered as error 115. The
                        ' value is stored in the shared field flag and is not read in this method.
                        flag = encDataset.Tables(0).Rows(0).Item("EncryptionFlag").ToString()
                        ' Only this branch logs "Y" and skips WriteLog. Every other outcome logs
                        ' "N" and also writes the response with WriteLog.
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fund), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fund), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' A result with a single table is reported as a failure whatever its
                        ' Error_Code says.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fund), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    ' The check's own DataSet is serialized, so the caller receives the error that
                    ' the admin and device check produced.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fund), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If


        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception becomes error 115 carrying the exception message, so the caller still
            ' gets JSON.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' If this response logging throws, the inner Catch ignores it and the error JSON
                ' is still returned.
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fund), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
End Class
