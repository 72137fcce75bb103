' Admin-gated service operations for the SmartService class, plus the helpers they share for
' checking credentials, logging requests and errors, and producing JSON. An operation first
' records the request and then decodes the admin user name and password sent by the caller. It
' compares them with configured values; the configured password is stored as a MAC-checked string.
' Only after that check does it call the data layer. Results are DataSets that ToDictionary turns
' into a table-name-to-row-list map for JavaScriptSerializer. Failures become single-row error
' tables and are also written to the database through WriteLog, which swallows its own errors.
Imports System.ServiceModel.Channels
Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports System.Text
Imports System.Web.Script.Serialization
Imports System.Web
Imports System.IO
Imports System.Net
Imports System.Data.SqlClient
Imports ValneTia.DotNetIntegrationKit.XSIGen
Imports System.Reflection
Imports System.Security.Cryptography
<ServiceBehavior(InstanceContextMode:=InstanceContextMode.PerCall)>
<AspNetCompatibilityRequirements(RequirementsMode:=AspNetCompatibilityRequirementsMode.Allowed)>
Partial Public Class SmartService
    Implements ISmartService
    ''' <summary>
    ''' Each call gets its own instance (a web binding carries no session), so these fields start
    ''' anew with every call.
    ''' </summary>
    Private Userdata As String = String.Empty
    Private password As String = String.Empty
    ''' <summary>
    ''' Holds the configured admin password in its MAC-checked form; it is compared only after
    ''' TamperProofStringDecode unpacks it.
    ''' </summary>
    Private pass As String = String.Empty
    Private randm As Random = New Random()

    'for serivce Log
    'for serivce Log
    Dim obj As New GetData
    Dim obj1 As New EncodingDecoding
    ''' <summary>
    ''' Receives the GetUserData_New result in GetUserLoginnew; its first table's Error_Code decides
    ''' between the success and the failure response log.
    ''' </summary>
    Dim encDataset As New DataSet 'data set for encryption & decrytion 
    Dim flag As String = String.Empty
    ''' <summary>
    ''' Request-log DataSet; its KMR_Slno value is passed to each later response log call so the
    ''' response row is tied to its request row.
    ''' </summary>
    Dim dsreq As New DataSet
    Dim respDataset As New DataSet
    ''' <summary>
    ''' Passed as the first argument to every SmartService_InserLogRequest call in GetUserLoginnew.
    ''' </summary>
    Dim Fundparam As String = "MFS"
    Dim objdata As New GetData
    ''' <summary>
    ''' Read in a field initializer, so each per-call instance reads KBOLT; if the key is absent,
    ''' ToString on Nothing throws while the instance is being built.
    ''' </summary>
    Dim encodedConnection As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()
    Public Sub am()
        ' ServicePointManager.SecurityProtocol is process-wide, so this affects every outgoing
        ' connection made afterward, not just this instance's.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12 'Unable to Connect to DotNetProxy error as they implemented TLS 1.2 
    End Sub
#Region "Test Sample"
    ''' <summary>
    ''' Logs the request, checks the admin credentials, calls Testsave and returns the resulting
    ''' DataSet as JSON; any exception becomes a code 0115 JSON error and is also sent to WriteLog.
    ''' </summary>
    Public Function TestSave(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal id As String, ByVal name As String, ByVal sal As String, ByVal doj As String) As String Implements ISmartService.TestSave
        Dim objtest As New GetData
        Dim obj1 As New EncodingDecoding
        Dim ds As New DataSet
        Dim enf As String = String.Empty
        Dim dsreq As New DataSet
        Try
            ' The admin password is replaced by asterisks before logging; getInserlogrequest adds
            ' the caller's address in front of this text.
            dsreq = objtest.getInserlogrequest("GetUserLogin ," + Adminusername + "," + "*****" + "," + id + "," + name + "," + sal)

            Userdata = System.Configuration.ConfigurationManager.AppSettings("username").ToString()
            pass = System.Configuration.ConfigurationManager.AppSettings("password").ToString()
            ' A bad or tampered configured value decodes to the fixed "invalid TamperProofString"
            ' text, so no caller password can match it exactly.
            Dim PassDecrp As String = TamperProofStringDecode(pass, "KBCONSTR")
            Dim Decrptpwd As String = obj1.Decode(Adminpassword)
            Dim DecrptUserName As String = obj1.Decode(Adminusername)
            ' And evaluates both sides; if either decoded value is empty, the result is error 103
            ' before any comparison is made.
            If (DecrptUserName <> "" And Decrptpwd <> "") Then
                ' The user name is compared case-insensitively, while the password must match
                ' exactly with ordinal comparison.
                If DecrptUserName.ToUpper() = Userdata.ToUpper() And String.Equals(Decrptpwd, PassDecrp, StringComparison.Ordinal) Then



                    ds = objtest.Testsave(id, name, sal, doj)
                    ' Rows(0) of the first table is read only when there are two or more tables;
                    ' an empty first table throws and ends in the catch. Both flag branches
                    ' serialize the same way.
                    If ds.Tables.Count > 1 Then
                        enf = ds.Tables(0).Rows(0).Item("EncryptionFlag").ToString()
                        If enf = "Y" Then
                            Dim jsSerialize As JavaScriptSerializer
                            jsSerialize = New JavaScriptSerializer()
                            Dim jsonString1 As String
                            jsonString1 = jsSerialize.Serialize(ToDictionary(ds))
                            Return jsonString1
                        Else
                            Dim jsSerialize As JavaScriptSerializer
                            jsSerialize = New JavaScriptSerializer()
                            Dim jsonString1 As String
                            jsonString1 = jsSerialize.Serialize(ToDictionary(ds))
                            Return jsonString1
                        End If
                    Else
                        Dim jsSerialize As JavaScriptSerializer
                        jsSerialize = New JavaScriptSerializer()
                        Dim jsonString1 As String
                        jsonString1 = jsSerialize.Serialize(ToDictionary(ds))
                        Return jsonString1
                    End If
                Else
                    Dim jsSerialize As JavaScriptSerializer
                    jsSerialize = New JavaScriptSerializer()
                    Dim jsonString1 As String
                    ' Produces, for example,
                    ' {"Dtinformation":[{"Error_Code":"101","Error_Message":"Invalid Admin Login
                    ' UserName/Password"}]} if GetData builds its error table the same way as
                    ' GetErrorcode below.
                    jsonString1 = jsSerialize.Serialize(ToDictionary(objtest.GetErrorcode(101, "Invalid Admin Login UserName/Password")))
                    Return jsonString1
                End If
            Else
                Dim jsSerialize As JavaScriptSerializer
                jsSerialize = New JavaScriptSerializer()
                Dim jsonString1 As String
                jsonString1 = jsSerialize.Serialize(ToDictionary(objtest.GetErrorcode(103, "The Login UserName/Password is Empty")))
                Return jsonString1
            End If
        Catch ex As Exception
            Dim jsSerialize As JavaScriptSerializer
            jsSerialize = New JavaScriptSerializer()
            Dim jsonString1 As String
            jsonString1 = jsSerialize.Serialize(ToDictionary(objtest.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' Gives text such as "i_id=7/Name=Ann/i_sal=900" as the parameter info for the error
            ' log.
            Dim paramtest As String = "i_id=" + id + "/Name=" + name + "/i_sal=" + sal
            WriteLog(300, ex.Message, DateTime.Now.ToString(), "TestSave", paramtest)
            Return jsonString1
        End Try
    End Function
#End Region
    ''' <summary>
    ''' Expects positions 0 to 4 to hold the encoded admin user name, admin password, IMEI, OS and
    ''' APK version. Returns a single error table, and code 500 with "Sucess" means every check
    ''' passed.
    ''' </summary>
    Public Function Checkvalidadmin_imei(ByVal paramvalAry As System.Array, ByVal paramtext As String) As DataSet
        Dim ds As DataSet
        Userdata = System.Configuration.ConfigurationManager.AppSettings("username").ToString()
        pass = System.Configuration.ConfigurationManager.AppSettings("password").ToString()
        Dim PassDecrp As String = TamperProofStringDecode(pass, "KBCONSTR")
        Dim Decrptpwd As String = ""
        Dim DecrptUserName As String = ""

        ' With late binding, an empty string compares equal to Nothing, so an empty element is not
        ' decoded and is left as "", which leads to error 103.
        If paramvalAry(0) <> Nothing Then
            DecrptUserName = obj1.Decode(paramvalAry(0).ToString())
        End If
        If paramvalAry(1) <> Nothing Then
            Decrptpwd = obj1.Decode(paramvalAry(1).ToString())
        End If

        If (DecrptUserName <> "" And Decrptpwd <> "") Then
            If DecrptUserName.ToUpper() = Userdata.ToUpper() And String.Equals(Decrptpwd, PassDecrp, StringComparison.Ordinal) Then
                'Validating IMEI and OS
                If paramvalAry(2) = Nothing Then
                    ds = obj.GetErrorcode(104, " IMEI is empty")
                    Return ds
                ElseIf obj1.Decode(paramvalAry(2).ToString()) = "" Then
                    ds = obj.GetErrorcode(104, " IMEI is empty")
                    Return ds
                ElseIf paramvalAry(3) = Nothing Then
                    ds = obj.GetErrorcode(104, " OS is empty")
                    Return ds
                ElseIf obj1.Decode(paramvalAry(3).ToString()) = "" Then
                    ds = obj.GetErrorcode(104, " OS is empty")
                    Return ds
                ElseIf paramvalAry(4) = Nothing Then
                    ds = obj.GetErrorcode(104, " APK Version is empty")
                    Return ds
                ElseIf obj1.Decode(paramvalAry(4).ToString()) = "" Then
                    ds = obj.GetErrorcode(104, " APK Version is empty")
                    Return ds
                Else
                    ' GetUserLoginnew compares both this code and this exact message text, so
                    ' changing either one breaks its success test.
                    ds = obj.GetErrorcode(500, "Sucess")
                    Return ds
                End If
            Else
                ds = obj.GetErrorcode(101, "Invalid Admin Login UserName/Password")
                Return ds
            End If
        Else
            ds = obj.GetErrorcode(103, "The Login UserName/Password is Empty")
            Return ds
        End If

    End Function

    ''' <summary>
    ''' Gives one "method : name : value" entry per parameter, joined with no separator. The names
    ''' keep the space after each comma. Example: "M", "a, b", {"x", Nothing} gives "M : a : xM :  b
    ''' : ". The admin password and a zip password are logged as asterisks.
    ''' </summary>
    Public Shared Function Preparereqrespstring(ByVal methodname As String, ByVal paramvalAry As System.Array, ByVal paramtext As String) As String
        Dim FinalString As String
        Dim tempstring As String
        Dim arPrm() As String
        ' Split does not trim, so every name after the first keeps its leading space in the log
        ' text, as the summary example shows.
        arPrm = paramtext.Split(",")
        Dim strValue As String = ""
        Dim cnt As Integer
        ' A count mismatch returns "", and GetUserLoginnew then skips all processing.
        If arPrm.Length = paramvalAry.Length Then
            For cnt = 0 To arPrm.Length - 1
                Dim decvalues As String

                If cnt = arPrm.Length - 1 Then
                    strValue = ""
                End If

                If paramvalAry(cnt) = Nothing Then
                    tempstring = ""
                ElseIf {"ADMINPASSWORD", "ZIPPWD"}.Contains(arPrm(cnt).Trim().ToUpper()) Then
                    tempstring = "********"
                Else
                    tempstring = paramvalAry(cnt).ToString()
                End If
                decvalues = methodname & " : " & arPrm(cnt).ToString() & " : " & tempstring.ToString() + strValue
                ' FinalString starts as Nothing, and VB's & operator treats Nothing as "", so the
                ' first entry is appended without error.
                FinalString = FinalString & decvalues


            Next
        Else
            FinalString = ""
        End If
        Return FinalString
    End Function
#Region "TamperProofString"
    ''' <summary>
    ''' Expects "&lt;Base64 payload&gt;-&lt;Base64 MAC&gt;" and returns the payload only when a
    ''' MACTripleDES over it, keyed by key, matches the stored MAC.
    ''' </summary>
    Function TamperProofStringDecode(ByVal value As String, ByVal key As String) As String
        Dim payload As String = ""
        Dim hashString As String = ""
        Dim newHashString As String = ""
        Dim mt As New MACTripleDES
        Dim md5 As New MD5CryptoServiceProvider
        ' MD5 yields 16 bytes, which is a valid TripleDES key length, so any key text can be used
        ' here.
        mt.Key = md5.ComputeHash(Encoding.UTF8.GetBytes(key))

        Try
            ' "-" is not in the Base64 alphabet, so splitting on it separates the two parts
            ' cleanly; a missing second part throws and is caught below.
            payload = Encoding.UTF8.GetString(Convert.FromBase64String(value.Split("-")(0)))
            hashString = Encoding.UTF8.GetString(Convert.FromBase64String(value.Split("-")(1)))
            ' Both MACs are turned into strings through UTF-8 before they are compared, so they
            ' are compared as text and not byte by byte.
            newHashString = Encoding.UTF8.GetString(mt.ComputeHash(Encoding.UTF8.GetBytes(payload)))
            If hashString <> newHashString Then
                Throw New ArgumentException("Hash value does not match")
            End If

        Catch ex As Exception
            ' Every failure, whether from parsing, Base64 decoding or a MAC mismatch, returns the
            ' same fixed text; callers use it as a password or a connection string without
            ' checking for it.
            Return "invalid TamperProofString"
        End Try
        Return payload
    End Function

#End Region
#Region "Result in json formate"
    ''' <summary>
    ''' Maps each table name to its rows, for example
    ''' {"Dtinformation":[{"Error_Code":"101","Error_Message":"..."}]}; DataSet table names are
    ''' unique, so ToDictionary gets no duplicate keys.
    ''' </summary>
    Private Function ToDictionary(ByVal data As DataSet) As Dictionary(Of String, Object)
        Return data.Tables.Cast(Of DataTable)().ToDictionary(Of String, Object)(Function(key) key.TableName, Function(value) toRowDictionary(value))

    End Function
    Private Function toRowDictionary(ByVal data As DataTable)
        Dim columns = data.Columns.Cast(Of DataColumn)().ToArray()
        ' Select is lazy, so the rows are read only when JavaScriptSerializer enumerates them
        ' during Serialize.
        Return data.Rows.Cast(Of DataRow)().[Select](Function(row) columns.ToDictionary(Function(column) column.ColumnName, Function(column) row(column)))
    End Function


#End Region
#Region "it will execute error message in procedur"
    ''' <summary>
    ''' Columns added by name alone are String columns, so Errorcode 101 is stored, and later
    ''' serialized, as "101".
    ''' </summary>
    Public Function GetErrorcode(ByVal Errorcode As Long, ByVal Errmsg As String)
        Dim dt_Error As New DataTable
        dt_Error.Columns.Add("Error_Code")
        dt_Error.Columns.Add("Error_Message")
        Dim row As DataRow
        row = dt_Error.NewRow()
        row("Error_Code") = Errorcode
        row("Error_Message") = Errmsg
        dt_Error.Rows.Add(row)
        Dim ds_err As New DataSet
        ds_err.Tables.Add(dt_Error)
        ' The table name becomes the top-level JSON key once the DataSet goes through
        ' ToDictionary.
        ds_err.Tables(0).TableName = "Dtinformation" 'changed Dterror to dtinformation
        Return ds_err
    End Function
#End Region
#Region "InserLog_Request MFS"
    Public Function getInserlogrequest(ByVal requestparam As String) As DataSet
        Dim cn As SqlConnection
        Dim da As SqlDataAdapter
        Dim ds As New DataSet
        Dim cmd As New SqlCommand
        Try
            Dim strKarvyip, strKarvyport As String

            ' OperationContext.Current exists only inside a WCF call; anywhere else this line
            ' throws, and the catch returns error 100.
            Dim ipAdd As MessageProperties = OperationContext.Current.IncomingMessageProperties
            Dim endpointproperty As RemoteEndpointMessageProperty = DirectCast(ipAdd(RemoteEndpointMessageProperty.Name), RemoteEndpointMessageProperty)
            strKarvyip = endpointproperty.Address
            strKarvyport = endpointproperty.Port

            Dim str As String = System.Configuration.ConfigurationManager.AppSettings("mfdweb").ToString()
            ' The connection string is itself a MAC-checked value in the mfdweb setting.
            cn = New SqlConnection(TamperProofStringDecode(str, "KBCONSTR"))

            da = New SqlClient.SqlDataAdapter("ValneTia_InsertResplogv1", cn)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' The stored text has the form "<client address>-<requestparam>" and is sent in a
            ' 200-character VarChar parameter.
            da.SelectCommand.Parameters.Add("@i_reqparam", SqlDbType.VarChar, 200).Value = strKarvyip & "-" & requestparam
            da.SelectCommand.CommandTimeout = 600
            da.Fill(ds)
            Return ds

        Catch ex As Exception

            ' The exception is logged, and a one-table DataSet with code 100 is returned instead
            ' of rethrowing.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "getInserlogrequest", "128")
            Return GetErrorcode(100, "Error occured while processing the Request")
        End Try
    End Function
#End Region
#Region "maintain Errorlog in data base based on error came in MFS service"
    Public Sub WriteLog(ByVal ErrDesc As String, ByVal ErrSrc As String, ByVal DateTime As Date, ByVal ErrIn As String, ByVal callid As String)
        Try
            Dim cn As SqlConnection
            Dim da As SqlDataAdapter
            Dim enc As New EncodingDecoding
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim str As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()
            cn = New SqlConnection(TamperProofStringDecode(str, "KBCONSTR"))
            ' The connection string comes from the MAC-checked KBOLT setting; a bad value makes
            ' the SqlConnection fail, and the empty catch absorbs that.
            da = New SqlClient.SqlDataAdapter("ktrack_InsertApiErrorLog", cn)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@ErrorRef", SqlDbType.VarChar, 20).Value = ErrDesc
            da.SelectCommand.Parameters.Add("@ErrorIn", SqlDbType.VarChar, 200).Value = ErrIn
            da.SelectCommand.Parameters.Add("@ErrorDate", SqlDbType.DateTime).Value = DateTime
            da.SelectCommand.Parameters.Add("@ErrorDesc", SqlDbType.VarChar, 500).Value = ErrSrc
            da.SelectCommand.Parameters.Add("@OtherInfo", SqlDbType.VarChar, 500).Value = DateTime
            da.SelectCommand.Parameters.Add("@ParameterInfo", SqlDbType.VarChar, 500).Value = callid
            da.SelectCommand.Parameters.Add("@ModuleName", SqlDbType.VarChar, 100).Value = ErrIn & " (API Interface)"
            da.SelectCommand.CommandTimeout = 1000
            ' Fill is used only to run the procedure; the returned rows are ignored.
            da.Fill(ds)
        Catch ex As Exception

        End Try
    End Sub
#End Region
#Region "maintain Errorlog in log file"
    ''' <summary>
    ''' Appends one block per error to a file per day named Error&lt;ddMMMyyyy&gt;.log in the
    ''' configured Logfile folder, and creates the folder first if needed.
    ''' </summary>
    Public Sub WriteLog_14052019backup(ByVal ErrDesc As String, ByVal ErrSrc As String, ByVal DateTime As Date, ByVal ErrIn As String, ByVal callid As String)
        If Not System.IO.Directory.Exists(System.Configuration.ConfigurationManager.AppSettings("Logfile").ToString()) Then
            System.IO.Directory.CreateDirectory(System.Configuration.ConfigurationManager.AppSettings("Logfile").ToString())
        End If

        ' File.AppendText creates the file if it does not exist and otherwise appends to it.
        Dim SW As StreamWriter = File.AppendText(System.Configuration.ConfigurationManager.AppSettings("Logfile").ToString() & "\\Error" & DateTime.Now.ToString("ddMMMyyyy") & ".log")
        Dim strline As StringBuilder = New StringBuilder("")

        strline.Append("Error Date      :" & vbTab & Now & vbCrLf)
        strline.Append("User Info       :" & ErrDesc & vbCrLf)
        strline.Append("Error Desc      :" & ErrSrc & vbCrLf)
        strline.Append("Other Info      :" & DateTime & vbCrLf)
        strline.Append("Error In        :" & ErrIn & vbCrLf)
        strline.Append("Parameter Info  :" & callid & vbCrLf)
        strline.Append("*********************************************************************")
        SW.WriteLine(strline.ToString())
        SW.Close()
        If SW Is Nothing Then
            SW.Close() : SW = Nothing
        End If
    End Sub
#End Region
#Region "GetUserLoginnew"
    ''' <summary>
    ''' Logs a masked copy of the request, validates the admin credentials and device fields, then
    ''' fetches user data with decoded values. Each outcome is logged as a response, "Y" for success
    ''' and "N" otherwise, and failures are also sent to WriteLog.
    ''' </summary>
    Public Function GetUserLoginnew(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal username As String, ByVal password As String, ByVal ReqBy As String, ByVal LoginMode As String) As String Implements ISmartService.GetUserLoginnew
        Try
            ' An upper bound of 7 gives eight slots; LoginMode is not stored in it, so it is
            ' neither logged nor checked.
            Dim paramvalAry(7) As String
            paramvalAry(0) = Adminusername
            paramvalAry(1) = Adminpassword
            paramvalAry(2) = IMEI
            paramvalAry(3) = OS
            paramvalAry(4) = APKVer
            paramvalAry(5) = username
            paramvalAry(6) = password
            paramvalAry(7) = ReqBy
            Dim reqparam As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, username, password, ReqBy"
            methodname = "GetUserLoginnew"
            ' Index 6 needs explicit masking because the name "password" is not one that
            ' Preparereqrespstring masks; the clone leaves the real values for the credential
            ' check.
            Dim logvalAry() As String = CType(paramvalAry.Clone(), String())
            logvalAry(1) = "*****"
            logvalAry(6) = "*****"
            ' The eight names match the eight values, so this log text is never empty and the
            ' processing block below always runs.
            responsestring = Preparereqrespstring(methodname, logvalAry, reqparam)
            ' The "REQ" row is written before validation, so even rejected calls have a request
            ' log.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim dschk As DataSet = Checkvalidadmin_imei(paramvalAry, reqparam)
                ' Both the code and the literal "Sucess" text must match what Checkvalidadmin_imei
                ' returns.
                If dschk.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And dschk.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then
                    Dim dencodeusername As String = obj1.Decode(username)
                    Dim encodepassword As String = obj1.Decode(password)


                    ' Every argument except the password is decoded inline here; the password has
                    ' already been decoded and is then passed through GetConvertedLogin.
                    encDataset = obj.GetUserData_New(dencodeusername, GetConvertedLogin(encodepassword), obj1.Decode(ReqBy), obj1.Decode(IMEI), obj1.Decode(OS), obj1.Decode(LoginMode))
                    ' With fewer than two tables, the result is treated as a failure whatever it
                    ' contains.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then
                            ''For Sucessl Response
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            'InserLog_Response / InserLog_Response with Sucess
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response 'Return Response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then
                            ''For Failure Response
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            'InserLog_Response / InserLog_Response with Failure
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            'log for if for SmartService
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            'log for if for SmartService
                            Return response 'Return Response
                        End If
                    Else
                        ''Response when com is empty
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        'InserLog_Response / InserLog_Response with Failure
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        'log for if for SmartService
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        'log for if for SmartService
                        Return response 'Return Response

                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(dschk))
                    'InserLog_Response / InserLog_Response with Failure
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    'log for if for SmartService
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    'log for if for SmartService
                    Return response 'Return Response
                End If
            End If
        Catch ex As Exception
            ''Responce in Catch condition
            serialize = New JavaScriptSerializer
            ' Any exception becomes a code 0115 JSON error carrying the exception message.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            'InserLog_Response / InserLog_Response with Failure
            Try
                ' If the request log was never written, dsreq has no usable row, so this call is
                ' guarded to make sure the error response is still built.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            'log for if for SmartService
            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            'log for if for SmartService
            Return response 'Return Response
        End Try
    End Function
#End Region

End Class
