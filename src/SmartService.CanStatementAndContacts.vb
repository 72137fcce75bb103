Imports System.ServiceModel
Imports System.Web.Script.Serialization
Imports BullDog
Imports System.IO
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Text
Imports System.Web

Partial Public Class SmartService
    Implements ISmartService
#Region "Variable Declaration"
#End Region

    ''' <summary>
    ''' Serves a statement request for a CAN over a date range, passes text to a KYC service client
    ''' for encryption, and answers two admin-checked lookups with JSON. InsertCanBaseAccountStmt
    ''' logs the request to a text file, turns day/month/year text dates into day-Mon-year strings,
    ''' runs a stored procedure on a second connection and wraps its message in a one-row
    ''' ErrorCode/Message table. GetcontactDetails and GetPersonDetails follow one sequence: record
    ''' the request, validate the admin and device values, call the data layer with the serial
    ''' number from the request log, serialize the resulting DataSet to JSON, then record the
    ''' response. Their request string, log datasets, serializer and response are assigned but not
    ''' declared inside the methods, so they hold values beyond a single call.
    ''' </summary>
    Public Function InsertCanBaseAccountStmt(ByVal i_StatementType As String, ByVal i_can As String, ByVal i_fromdate As String, ByVal i_todate As String, _
                                       ByVal i_password As String, ByVal i_reqip As String, ByVal i_TimePeriod As String) As DataSet Implements ISmartService.InsertCanBaseAccountStmt
        Dim txtwritter1 As StreamWriter
        Dim context As HttpContext = HttpContext.Current
        Dim txtwritter As StreamWriter
        Dim sLogMsg, strvalidate As New StringBuilder()
        Dim stramccode As String = Nothing
        Dim Timeperiod As String = Nothing
        Dim strjointholder1pan As String = ""
        Dim objresult As Object

        ' The connection string is the mfdweb app setting passed through TamperProofStringDecode
        ' with the KBCONSTR key; the outer Finally closes this connection on every path.
        Dim objConnection As New SqlConnection(TamperProofStringDecode(System.Configuration.ConfigurationManager.AppSettings("mfdweb").ToString(), "KBCONSTR"))
        Dim ds As New DataSet
        Dim error_message As String = ""
        Dim sendmode As String
        Try
            Dim fromdt, tod As String
            Dim xmld, xmld1 As XmlDocument
            Dim strcode, strquery As String
            ' An empty from-date empties both dates; unless the type is "S", splitting an empty
            ' string at the month step gives one element, index 1 throws, and the caller receives
            ' error code 100.
            If i_fromdate.Trim().Length = 0 Then
                fromdt = ""
                tod = ""
            Else
                fromdt = i_fromdate.Trim()
                tod = i_todate.Trim()
            End If

            ' Type "S" replaces the start with a fixed date and keeps only the requested end date,
            ' so any i_fromdate sent with it is ignored.
            If i_StatementType = "S" Then
                fromdt = "01/01/1970"
                tod = i_todate.Trim
            End If

            strquery = "& stramccode & "
            xmld = New XmlDocument()
            xmld1 = New XmlDocument()
            objConnection.Open()
            sendmode = "E"

            ' The request is appended to AccDetails.log under the LogFile folder before any
            ' database work, so it is recorded even when later steps fail; if the folder cannot be
            ' opened, AppendText throws and the error table is returned.
            txtwritter1 = File.AppendText(AppDomain.CurrentDomain.BaseDirectory & "\LogFile\AccDetails.log")
            strvalidate.Append("Request Time :" & vbTab & Now & vbNewLine)
            strvalidate.Append("From Date " & vbTab & i_fromdate & vbNewLine)
            strvalidate.Append("To Date " & vbTab & i_todate & vbNewLine)
            strvalidate.Append("CAN " & vbTab & i_can & vbNewLine)
            txtwritter1.WriteLine(strvalidate.ToString)
            txtwritter1.Close()
            strvalidate = Nothing
            txtwritter1 = Nothing

            strcode = "106"

            Dim Frommnth As String
            Dim Tomnth As String
            Dim checkstring As String

            ' Dates are read as day/month/year split on "/", so index 1 is the month; padded and
            ' unpadded forms map alike, and a month outside 1 to 12 leaves the name empty.
            checkstring = Split(fromdt, "/")(1)
            Frommnth = ""

            Select Case checkstring
                Case "01", "1"
                    Frommnth = "Jan"
                Case "02", "2"
                    Frommnth = "Feb"
                Case "03", "3"
                    Frommnth = "Mar"
                Case "04", "4"
                    Frommnth = "Apr"
                Case "05", "5"
                    Frommnth = "May"
                Case "06", "6"
                    Frommnth = "Jun"
                Case "07", "7"
                    Frommnth = "Jul"
                Case "08", "8"
                    Frommnth = "Aug"
                Case "09", "9"
                    Frommnth = "Sep"
                Case "10"
                    Frommnth = "Oct"
                Case "11"
                    Frommnth = "Nov"
                Case "12"
                    Frommnth = "Dec"
            End Select


            Dim Secondstring As String = Split(tod, "/")(1)
            Tomnth = ""

            Select Case Secondstring
                Case "01", "1"
                    Tomnth = "Jan"
                Case "02", "2"
                    Tomnth = "Feb"
                Case "03", "3"
                    Tomnth = "Mar"
                Case "04", "4"
                    Tomnth = "Apr"
                Case "05", "5"
                    Tomnth = "May"
                Case "06", "6"
                    Tomnth = "Jun"
                Case "07", "7"
                    Tomnth = "Jul"
                Case "08", "8"
                    Tomnth = "Aug"
                Case "09", "9"
                    Tomnth = "Sep"
                Case "10"
                    Tomnth = "Oct"
                Case "11"
                    Tomnth = "Nov"
                Case "12"
                    Tomnth = "Dec"
            End Select
            ' Example: "05/3/2020" gives parts "05", "3", "2020" and becomes "05-Mar-2020"; a
            ' month of "13" would produce "05--2020".
            Dim resultfrmdt As String = Split(fromdt, "/")(0) & "-" & Frommnth & "-" + Split(fromdt, "/")(2)

            Dim resulttodt As String = Split(tod, "/")(0) & "-" & Tomnth & "-" + Split(tod, "/")(2)
            Timeperiod = i_TimePeriod
            stramccode = i_StatementType

            Dim objcon2 As New SqlConnection(TamperProofStringDecode(System.Configuration.ConfigurationManager.AppSettings("Kbolt").ToString(), "KBCONSTR"))

            ' The procedure runs on the Kbolt connection, not on objConnection, and receives the
            ' trimmed CAN, both converted dates, the trimmed password, the caller IP and the
            ' statement type.
            Dim cmd As New SqlCommand("mailer_cannogetdata", objcon2)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.Add("@i_can", SqlDbType.VarChar, 15).Direction = ParameterDirection.Input
            cmd.Parameters("@i_can").Value = i_can.Trim()
            ' The DateTime parameters are given strings, so conversion happens when the command
            ' executes; a malformed value such as "05--2020" fails inside Fill and reaches the
            ' outer Catch.
            cmd.Parameters.Add("@i_fromdate", SqlDbType.DateTime).Direction = ParameterDirection.Input
            cmd.Parameters("@i_fromdate").Value = resultfrmdt
            cmd.Parameters.Add("@i_todate", SqlDbType.DateTime).Direction = ParameterDirection.Input
            cmd.Parameters("@i_todate").Value = resulttodt
            cmd.Parameters.Add("@i_password", SqlDbType.VarChar, 10).Direction = ParameterDirection.Input
            cmd.Parameters("@i_password").Value = Trim(i_password)

            cmd.Parameters.Add("@i_reqip", SqlDbType.VarChar, 20).Direction = ParameterDirection.Input
            cmd.Parameters("@i_reqip").Value = i_reqip

            cmd.Parameters.Add("@i_detailed", SqlDbType.VarChar, 10).Direction = ParameterDirection.Input
            ' Commas in the statement type are widened to quote-comma-quote, for example "A,B"
            ' becomes "A','B", before the procedure receives it.
            cmd.Parameters("@i_detailed").Value = Replace(stramccode, ",", "','")

            objcon2.Open()
            ' This block has only a Finally, so an exception from Fill still releases objcon2 and
            ' then propagates to the outer Catch.
            Try
            Dim da As New SqlDataAdapter(cmd)
            Dim ds1 As New DataSet
            da.Fill(ds1)
            ' Only the first row of the first result table is read, and it must have an
            ' Error_message column; no tables or no rows leave the message empty while ErrorCode
            ' is still "0".
            If ds1.Tables.Count > 0 Then
                If ds1.Tables(0).Rows.Count > 0 Then
                    error_message = ds1.Tables(0).Rows(0)("Error_message").ToString
                End If
            End If
            Finally
                objcon2.Dispose()
                objcon2.Close()
            End Try

            ' On success the caller gets one table named Table with ErrorCode "0" and the
            ' procedure's message, whatever that message says.
            Dim tbl As DataTable = ds.Tables.Add("Table")

            Dim dc1 As New DataColumn("ErrorCode")
            dc1.DataType = System.Type.GetType("System.String")
            tbl.Columns.Add(dc1)
            Dim dc2 As New DataColumn("Message")
            dc2.DataType = System.Type.GetType("System.String")
            tbl.Columns.Add(dc2)
            Dim dr1 As DataRow = tbl.NewRow

            dr1("Message") = error_message
            dr1("ErrorCode") = "0"
            tbl.Rows.Add(dr1)
        Catch ex As Exception
            ' Errors go to a per-month log whose name is the month abbreviation followed by the
            ' four-digit year, separate from AccDetails.log.
            txtwritter = File.AppendText(AppDomain.CurrentDomain.BaseDirectory & "\LogFile\" & Format(Now.Date, "MMMyyyy") & ".log")
            sLogMsg.Append("Err Date:" & vbTab & Now & "" & vbNewLine)
            sLogMsg.Append("Err Desc:" & vbTab & ex.Message & "" & vbNewLine)

            txtwritter.WriteLine(sLogMsg.ToString)
            txtwritter.Close()
            sLogMsg = Nothing
            txtwritter = Nothing
            context = Nothing
            ' The error path builds the same two-column table with code "100" and fixed text, so
            ' callers read one shape either way; the exception text reaches only the log file.
            Dim tbl As DataTable = ds.Tables.Add("Table")
            Dim dc2 As New DataColumn("ErrorCode")
            dc2.DataType = System.Type.GetType("System.String")
            tbl.Columns.Add(dc2)

            Dim dc As New DataColumn("Message")
            dc.DataType = System.Type.GetType("System.String")
            tbl.Columns.Add(dc)

            Dim dr As DataRow = tbl.NewRow
            dr("Message") = "An Error Occured While Processing Your Request"
            dr("ErrorCode") = "100"

            tbl.Rows.Add(dr)
        Finally
            sLogMsg = Nothing
            txtwritter = Nothing
            context = Nothing
            objresult = Nothing
            objConnection.Close()
        End Try
        ' ds holds the single result table from whichever path ran.
        Return ds
    End Function

    Public Function PrisavoKyc_Encrypt(Str As String) As String Implements ISmartService.PrisavoKyc_Encrypt
        Dim serv As New PrisavoKycService.PrisavoKYCServiceClient
        ' The literal "RMF" and the PrisavoKycPassword and PrisavoKycUserId app settings are
        ' passed to the client's Encrypt call along with the input text.
        Dim EncStr As String = serv.Encrypt(Str, "RMF", ConfigurationManager.AppSettings("PrisavoKycPassword"), ConfigurationManager.AppSettings("PrisavoKycUserId"))
        ' The encrypted text is URL-encoded before it is returned.
        EncStr = System.Web.HttpUtility.UrlEncode(EncStr)
        Return EncStr
    End Function

    Public Function GetcontactDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal InvName As String) As String Implements ISmartService.GetcontactDetails

        Dim inputvalues, strConnection As String
        Dim reqparam() As String
        Try
            ' The order in reqparam must match the names in inputvalues, because
            ' Preparereqrespstring and Checkvalidadmin_imei receive both together.
            reqparam = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, InvName}
            inputvalues = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, InvName"
            methodname = "GetcontactDetails"
            responsestring = Preparereqrespstring(methodname, reqparam, inputvalues)

            ' The request is logged as "REQ" with "Y" before validation; the KMR_Slno from the
            ' first row of that result ties the later response entry to it and is also passed to
            ' the data call.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            strConnection = TamperProofStringDecode(pass, "KBCONSTR")
            ' When responsestring is empty no branch returns, so the function ends and returns
            ' Nothing.
            If responsestring <> "" Then
                Dim DS_validate As DataSet = Checkvalidadmin_imei(reqparam, inputvalues)
                ' VB's And evaluates both sides; validation passes only when Error_Code is "500"
                ' and Error_Message is exactly "Sucess".
                If DS_validate.Tables(0).Rows(0)("Error_Code").ToString = "500" And DS_validate.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    encDataset = obj.GetcontactDetails(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(InvName))
                    ' A result with one table or fewer is treated as a failure: it is still
                    ' serialized as is, but logged with "N".
                    If encDataset.Tables.Count > 1 Then

                        ' Only this branch logs the response with "Y" and skips WriteLog; every
                        ' other outcome logs "N" and also calls WriteLog.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))

                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")

                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))

                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    ' On failed validation, the validation DataSet itself is serialized, so the
                    ' caller sees its own code and message.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(DS_validate))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' Any exception becomes the Code0115 error DataSet carrying ex.Message, serialized the
            ' same way as normal results.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' Logging can fail again here, for example when the exception came from the first log
            ' call and dsreq has no usable row.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try


    End Function
    ''' <summary>
    ''' Mirrors GetcontactDetails step for step; the only differences are the method name recorded
    ''' in the log and that Userid, rather than InvName, is decoded and passed to the data layer.
    ''' </summary>
    Public Function GetPersonDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Userid As String) As String Implements ISmartService.GetPersonDetails

        Dim inputvalues, strConnection As String
        Dim reqparam() As String
        Try
            reqparam = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Userid}
            inputvalues = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Userid"
            methodname = "GetPersonDetails"
            responsestring = Preparereqrespstring(methodname, reqparam, inputvalues)

            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            strConnection = TamperProofStringDecode(pass, "KBCONSTR")
            If responsestring <> "" Then
                Dim DS_validate As DataSet = Checkvalidadmin_imei(reqparam, inputvalues)
                ' The same "500" and "Sucess" pair must both match before any data is fetched.
                If DS_validate.Tables(0).Rows(0)("Error_Code").ToString = "500" And DS_validate.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    encDataset = obj.GetPersonDetails(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(Userid))
                    ' A result with one table or fewer goes to the Else branch and is logged as a
                    ' failure, even if its first row carries a zero code.
                    If encDataset.Tables.Count > 1 Then
                        ' A zero code is the only outcome logged with "Y" and not written through
                        ' WriteLog.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))

                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")

                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))

                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(DS_validate))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' As in GetcontactDetails, the exception becomes the Code0115 response, and the
            ' logging below it cannot stop that response from being returned.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try


    End Function

End Class
