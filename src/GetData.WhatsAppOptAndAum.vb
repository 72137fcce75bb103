Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Configuration
Imports System.Web
Imports System.Net
Imports System.IO

Imports System.Web.HttpServerUtility


Imports ValneTia.TokenValidationService
Imports System.Runtime.Remoting.Messaging
Imports System.Xml.Linq
Imports System.Text
Imports Newtonsoft.Json

Imports System.Data.OleDb
Imports Newtonsoft.Json.Linq

Imports System.Web.Script.Serialization
Imports ValneTia.MFSmartAPI
Imports System.Web.UI


Partial Public Class GetData

    ''' <summary>
    ''' Sets a user's first password for a custom fund through a stored procedure and returns its
    ''' result tables. On any exception it returns the code-100 error set instead, tagged with
    ''' ReqNo.
    ''' </summary>
    Public Function Fn_FirstUpdatePassword(ReqNo As String, Fund As String, Uid As String, Pwd As String, CustomFund As String) As DataSet

        Dim myConnection As SqlConnection
        Dim cmd As SqlDataAdapter
        Dim mydataset As DataSet

        Try
            ' The password is scrambled with GetConvertedLogin before it reaches the procedure, so
            ' the database never receives the typed text.
            Pwd = GetConvertedLogin(Pwd)
            Dim ENCD As New EncodingDecoding()
            mydataset = New DataSet()
            Dim myCom As New SqlCommand
            Dim encodedConnection As String
            encodedConnection = System.Configuration.ConfigurationManager.AppSettings("KARVYMFS").ToString
            ' The connection string is stored encoded in configuration and is decoded with the key
            ' "KBCONSTR". Fill opens and closes the connection itself, so no explicit Open is
            ' needed.
            myConnection = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            cmd = New SqlDataAdapter("ktrack_customfund_first_passwd", myConnection)
            cmd.SelectCommand.CommandType = CommandType.StoredProcedure
            cmd.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 10).Value = Fund
            cmd.SelectCommand.Parameters.Add("@userid", SqlDbType.VarChar, 60).Value = Uid
            cmd.SelectCommand.Parameters.Add("@passwd", SqlDbType.VarChar, 50).Value = Pwd
            ' The timeout is 1000 seconds, far above the 30-second default, so slow procedure runs
            ' are waited out rather than failed.
            cmd.SelectCommand.CommandTimeout = 1000
            cmd.Fill(mydataset)
            ' The first result table is named "Dtinformation" and carries the status. A second
            ' table, when present, is named "DtData". If the procedure returns no table at all,
            ' Tables(0) throws and the catch returns error 100.
            If mydataset.Tables.Count > 1 Then
                mydataset.Tables(0).TableName = "Dtinformation"
                mydataset.Tables(1).TableName = "DtData"
            Else
                mydataset.Tables(0).TableName = "Dtinformation"
            End If
            Return mydataset
        Catch ex As Exception
            ' The password is masked in the log text, while fund and user id are written as
            ' received.
            Dim ErrMsg As String = "fund=" & Fund & ",Uid=" & Uid & ",Pwd=****"
            Me.WriteLog_WithRef(ReqNo, ex.Message, ex.Source, System.DateTime.Now.ToString(), "ktrack_customfund_first_passwd", ErrMsg)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Maps each character through XOR with 84 and then with 200, which equals one XOR with 156.
    ''' For example, "A" (65) becomes 221. Applying the function again gives back the input, because
    ''' 221 XOR 156 is 65.
    ''' </summary>
    Public Function GetConvertedLogin(Value1 As String) As String
        Dim ReturnValue As String = String.Empty
        Dim ReturnText1, Value, Value2, Value3 As Object
        Dim HTMLDECODE As String

        Dim i As Object
        Value3 = ""
        HTMLDECODE = ""
        ' An empty input skips the loop and returns an empty string.
        For i = 1 To Len(Value1)
            Value2 = Asc(Mid(Value1, i, 1))
            Value = Value2 Xor (84)
            Value = Value Xor (200)
            Value3 = Value3 + Chr(Value)
        Next i
        HTMLDECODE = Value3
        Return HTMLDECODE

    End Function
    ''' <summary>
    ''' Saves a WhatsApp opt choice for a mobile number. When the save returns data, it also pushes
    ''' the choice to the WhatsApp consent service, and adds that service's answer as a third table.
    ''' </summary>
    Public Function Ktrack_SaveWhatsapp_Opt(ReqNo As String, mobile As String, opt As String, uid As String, customfund As String) As DataSet
        Dim myConnection As SqlConnection
        Dim cmd As SqlDataAdapter
        Dim mydataset As DataSet
        Try

            Dim ENCD As New EncodingDecoding()
            mydataset = New DataSet()
            Dim myCom As New SqlCommand
            Dim encodedConnection As String

            encodedConnection = System.Configuration.ConfigurationManager.AppSettings("KARVYMFS").ToString
            myConnection = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            ' The same procedure is called again inside checkOptInOut, so one call to this method
            ' runs the save twice, the second time with the gateway's outcome.
            cmd = New SqlDataAdapter("ktrack_whatsapp_optinout_save", myConnection)
            cmd.SelectCommand.CommandType = CommandType.StoredProcedure
            cmd.SelectCommand.Parameters.Add("@mobile", SqlDbType.VarChar, 25).Value = mobile
            cmd.SelectCommand.Parameters.Add("@opt", SqlDbType.VarChar, 1).Value = opt
            cmd.SelectCommand.Parameters.Add("@entby", SqlDbType.VarChar, 60).Value = uid
            cmd.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            cmd.SelectCommand.CommandTimeout = 1000
            cmd.Fill(mydataset)
            ' The gateway call happens only when the procedure returns at least two tables and
            ' DtData has an "opt" column. Otherwise the plain save result is returned.
            If mydataset.Tables.Count > 1 Then
                mydataset.Tables(0).TableName = "Dtinformation"
                mydataset.Tables(1).TableName = "DtData"


                Dim OptStatus As String = ""
                ' Only the first DtData row is read. An empty DtData makes Rows(0) throw and ends
                ' in error 100.
                If mydataset.Tables(1).Columns.Contains("opt") Then
                    OptStatus = mydataset.Tables(1).Rows(0)("opt").ToString()

                    ' A stored "Y" or "N" becomes the gateway's word "optin" or "optout". Any
                    ' other value leaves opt as the caller passed it.
                    If OptStatus = "Y" Then
                        opt = "optin"
                    ElseIf OptStatus = "N" Then
                        opt = "optout"
                    End If
                    ' Source "WEB" and agent "Chrome" are fixed here, and the IP is sent empty.
                    Dim response As String = checkOptInOut(opt, mobile, "WEB", "Chrome", "", uid, customfund)
                    Dim stocks As JObject = JObject.Parse(response)
                    Dim dtwa As New DataTable()
                    dtwa.Columns.Add("response_Status")
                    dtwa.Columns.Add("response_Code")
                    dtwa.Columns.Add("response_Message")
                    Dim rowwa As DataRow = dtwa.NewRow()
                    ' On "failure" the row gets the error code and message. Otherwise it gets only
                    ' the message, and response_Code stays empty.
                    rowwa("response_Status") = stocks.Root("status")
                    If (stocks.Root("status")) = "failure" Then
                        rowwa("response_Code") = stocks.Root("error")("code")
                        rowwa("response_Message") = stocks.Root("error")("message")
                    Else
                        rowwa("response_Message") = stocks.Root("message")
                    End If
                    dtwa.Rows.Add(rowwa)
                    mydataset.Tables.Add(dtwa)
                    ' With the two filled tables at indexes 0 and 1, the added table lands at
                    ' index 2.
                    mydataset.Tables(2).TableName = "DtWhatsappResponse"
                End If

            Else
                ' A one-table result means no data, so no gateway call is made.
                mydataset.Tables(0).TableName = "Dtinformation"
            End If
            Return mydataset
        Catch ex As Exception
            Dim ErrMsg As String = "Mobile=" & mobile & ",Opt=" & opt & ",UserId=" & uid & ",Customfund=" & customfund
            Me.WriteLog_WithRef(ReqNo, ex.Message, ex.Source, System.DateTime.Now.ToString(), "ktrack_whatsapp_optinout_save", ErrMsg)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Returns a distributor's AUM summary for a date from the secondary database. The table naming
    ''' and the error handling are the same as in the other procedures here.
    ''' </summary>
    Public Function Dist_AumSummary(ReqNo As String, dateVal As String, UserId As String, AgentCode As String, customfund As String) As DataSet

        Dim myConnection As SqlConnection
        Dim cmd As SqlDataAdapter
        Dim mydataset As DataSet

        Try
            Dim ENCD As New EncodingDecoding()
            mydataset = New DataSet()
            Dim myCom As New SqlCommand
            Dim encodedConnection As String
            ' This reads the "mfdwebSecondary" connection, not "KARVYMFS" as the opt-in and
            ' password methods do.
            encodedConnection = System.Configuration.ConfigurationManager.AppSettings("mfdwebSecondary").ToString
            myConnection = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            cmd = New SqlDataAdapter("Ktrack_Dist_Aumsummery_V17", myConnection)
            cmd.SelectCommand.CommandType = CommandType.StoredProcedure
            cmd.SelectCommand.Parameters.Add("@date", SqlDbType.VarChar).Value = dateVal
            cmd.SelectCommand.Parameters.Add("@userid", SqlDbType.VarChar, 15).Value = UserId
            cmd.SelectCommand.Parameters.Add("@agentCode", SqlDbType.VarChar, 15).Value = AgentCode
            cmd.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            cmd.SelectCommand.CommandTimeout = 1000
            cmd.Fill(mydataset)
            If mydataset.Tables.Count > 1 Then
                mydataset.Tables(0).TableName = "Dtinformation"
                mydataset.Tables(1).TableName = "DtData"
            Else
                mydataset.Tables(0).TableName = "Dtinformation"
            End If
            Return mydataset
        Catch ex As Exception
            Dim ErrMsg As String = "Date=" & dateVal
            ' The log entry carries the opt-in procedure's name and only the date, not the
            ' procedure run here.
            Me.WriteLog_WithRef(ReqNo, ex.Message, ex.Source, System.DateTime.Now.ToString(), "ktrack_whatsapp_optinout_save", ErrMsg)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Fetches SIP AUM for a user and agent code from the secondary database.
    ''' </summary>
    Public Function GetSipAum(ReqNo As String, uid As String, agentcode As String, customfund As String) As DataSet

        Dim myConnection As SqlConnection
        Dim cmd As SqlDataAdapter
        Dim mydataset As DataSet

        Try
            Dim ENCD As New EncodingDecoding()
            mydataset = New DataSet()
            Dim myCom As New SqlCommand
            Dim encodedConnection As String
            ' Uses the same secondary connection as Dist_AumSummary.
            encodedConnection = System.Configuration.ConfigurationManager.AppSettings("mfdwebSecondary").ToString
            myConnection = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            cmd = New SqlDataAdapter("ktrack_get_sipaum", myConnection)
            cmd.SelectCommand.CommandType = CommandType.StoredProcedure
            cmd.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar, 50).Value = uid
            cmd.SelectCommand.Parameters.Add("@agentcode", SqlDbType.VarChar, 50).Value = agentcode
            cmd.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            cmd.SelectCommand.CommandTimeout = 1000
            cmd.Fill(mydataset)
            If mydataset.Tables.Count > 1 Then
                mydataset.Tables(0).TableName = "Dtinformation"
                mydataset.Tables(1).TableName = "DtData"
            Else
                mydataset.Tables(0).TableName = "Dtinformation"
            End If
            Return mydataset
        Catch ex As Exception
            Dim ErrMsg As String = "Uid=" & uid & ",AgentCode=" & agentcode
            Me.WriteLog_WithRef(ReqNo, ex.Message, ex.Source, System.DateTime.Now.ToString(), "ktrack_whatsapp_optinout_save", ErrMsg)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Posts an opt-in or opt-out to the WhatsApp consent endpoint, and stores the raw answer with
    ''' the derived outcome through the opt-in procedure. It returns the raw answer text.
    ''' </summary>
    Public Function checkOptInOut(opttype As String, recipient As String, source As String, useragent As String, ip As String, uid As String, customfund As String) As String

        Try

            ' The second assignment replaces the first, so only TLS 1.2 is in effect.
            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Ssl3
            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            ' The base URL comes from configuration and must end with a slash, because the path is
            ' appended directly.
            Dim URL As String = System.Configuration.ConfigurationManager.AppSettings("WhatsappURL") & "consent/manage/"
            Dim request As HttpWebRequest = HttpWebRequest.Create(URL)
            request.Method = "POST"
            request.Headers.Add("Authorization", ConfigurationManager.AppSettings("WhatsappHeader"))
            Dim values As New Dictionary(Of String, Object)

            Dim recipientArr As New Dictionary(Of String, String)

            Dim Recipient_To_Merge = New Dictionary(Of String, String)
            values("type") = opttype
            recipientArr("recipient") = recipient
            recipientArr("source") = source
            recipientArr("user_agent") = useragent
            recipientArr("ip") = ip

            ' Builds the recipient array by hand with unquoted keys and values. For example,
            ' recipient 9000000000 gives
            ' "[{recipient:9000000000,source:WEB,user_agent:Chrome,ip:}]".
            Dim RecipientList As String = "[{" & String.Join(",", recipientArr.Select(Function(x) x.Key & ":" & x.Value)) & "}]"

            Dim ser As New JavaScriptSerializer

            values("recipients") = RecipientList

            Dim json As String = ser.Serialize(values)

            ' The recipient text was serialized as a quoted JSON string. These replacements remove
            ' every backslash, and the quotes around its brackets, so the array is inlined into
            ' the body.
            json = json.Replace(vbCr, "").Replace(vbLf, "")
            json = json.Replace("\", "")
            json = json.Replace("""[{", "[{").Replace("}]""", "}]")

            request.ContentType = "application/json"

            ' The body is ASCII-encoded and ContentLength is set from the byte count, so both must
            ' come from the same array.
            Dim byteArray As Byte() = Encoding.ASCII.GetBytes(json)
            request.ContentLength = byteArray.Length
            Dim datastream As Stream = request.GetRequestStream()
            datastream.Write(byteArray, 0, byteArray.Length)
            datastream.Close()

            Dim response As HttpWebResponse
            ' A non-success HTTP status makes GetResponse throw, which goes to the catch below.
            response = request.GetResponse()

            Dim reader As StreamReader = New StreamReader(response.GetResponseStream)

            Dim readData As String = reader.ReadToEnd()
            reader.Close()
            ' The status is parsed by position, not as JSON. With {"status":"success",...}, the
            ' first comma piece split on ":" gives "success" once the quotes are trimmed. This
            ' only works while status is the first key.
            Dim status As String = readData.Split(",")(0).Split(":")(1).Trim(""""c)
            Dim Reason As String
            Dim optins As String
            Dim messagein As String
            If status = "success" Then
                ' With ,"message":"Optin successfully added."}, the second piece after its first
                ' colon, trimmed of } and quotes, gives the message.
                messagein = readData.Split(",")(1).Split(":")(1).Trim("}"c).Trim(""""c)
            ElseIf status = "failure" Then
                ' With ,"error":{"code":"8002", the third colon part is "8002", once { and quotes
                ' are trimmed.
                Reason = readData.Split(",")(1).Split(":")(2).Trim("{"c).Trim(""""c)
                messagein = readData
            End If
            ' The outcome flag depends only on these four exact status and code or message pairs.
            ' Any other answer leaves optins unset.
            If status = "failure" And Reason = "8002" Then
                optins = "N"
            ElseIf status = "failure" And Reason = "8005" Then
                optins = "Y"
            ElseIf status = "success" And messagein = "Optin successfully added." Then
                optins = "Y"
            ElseIf status = "success" And messagein = "Optout successfully done." Then
                optins = "N"
            End If
            ' The word is turned back into the one-character form that the procedure's @opt
            ' parameter takes.
            If opttype = "optin" Then
                opttype = "Y"
            ElseIf opttype = "optout" Then
                opttype = "N"
            End If
            Dim ENCD As New EncodingDecoding()
            Dim mydataset As DataSet
            mydataset = New DataSet()
            Dim myCom As New SqlCommand
            Dim encodedConnection As String

            encodedConnection = System.Configuration.ConfigurationManager.AppSettings("KARVYMFS").ToString
            Dim myConnection As SqlConnection = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            ' This is the same save procedure, now given the gateway's raw answer and its outcome
            ' flag.
            Dim cmd As SqlDataAdapter = New SqlDataAdapter("ktrack_whatsapp_optinout_save", myConnection)
            cmd.SelectCommand.CommandType = CommandType.StoredProcedure
            cmd.SelectCommand.Parameters.Add("@mobile", SqlDbType.VarChar, 25).Value = recipient
            cmd.SelectCommand.Parameters.Add("@opt", SqlDbType.VarChar, 1).Value = opttype
            cmd.SelectCommand.Parameters.Add("@entby", SqlDbType.VarChar, 60).Value = uid
            cmd.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            ' The whole raw answer is stored as the reason.
            cmd.SelectCommand.Parameters.Add("@reason", SqlDbType.VarChar, 500).Value = readData
            cmd.SelectCommand.Parameters.Add("@NetcoreOpt", SqlDbType.VarChar, 5).Value = optins
            cmd.SelectCommand.CommandTimeout = 1000
            cmd.Fill(mydataset)


            ' The procedure's result tables are not used. The caller gets the gateway's raw text,
            ' which Ktrack_SaveWhatsapp_Opt parses as JSON.
            Return readData

        Catch ex As Exception
            ' The exception is neither logged nor returned. The function then ends with Nothing as
            ' its result.
            Dim errormessage As String = ex.Message.ToString()
        End Try
    End Function


    ''' <summary>
    ''' Asks the WhatsApp consent endpoint about one phone number and returns the raw answer text.
    ''' </summary>
    Public Function checkConsent(mobno As String) As String
        Try

            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Ssl3
            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            Dim URL As String = System.Configuration.ConfigurationManager.AppSettings("WhatsappURL") & "consent/"

            Dim request As HttpWebRequest = HttpWebRequest.Create(URL)
            request.Method = "POST"
            request.UserAgent = "api-explorer-client"
            request.Headers.Add("Authorization", ConfigurationManager.AppSettings("WhatsappHeader"))

            Dim Recipient As New Dictionary(Of String, String)

            Recipient.Add("phone_number", mobno)

            ' The body is {"phone_number":"<mobno>"}, produced by JavaScriptSerializer, so the
            ' number is quoted as a string.
            Dim jsonUid = New JavaScriptSerializer().Serialize(Recipient.ToDictionary(Function(kvp) kvp.Key, Function(kvp) kvp.Value))

            request.ContentType = "application/json"

            Dim byteArray As Byte() = Encoding.ASCII.GetBytes(jsonUid)
            request.ContentLength = byteArray.Length
            Dim datastream As Stream = request.GetRequestStream()
            datastream.Write(byteArray, 0, byteArray.Length)
            datastream.Close()

            Dim response As HttpWebResponse
            ' The answer is not parsed here. Callers receive it exactly as sent.
            response = request.GetResponse()

            Dim reader As StreamReader = New StreamReader(response.GetResponseStream)

            Dim readData As String = reader.ReadToEnd()
            reader.Close()

            Return readData

        Catch ex As Exception
            Dim ErrMsg As String = "mobNo=" & mobno
            Me.WriteLog_WithRef("checkConsent", ex.Message, ex.Source, System.DateTime.Now.ToString(), "checkConsent", ErrMsg)
            ' Failures are logged with "checkConsent" as the reference, since no request number is
            ' passed in.
            Return GetErrorcode(100, "checkConsentError occured while processing the Request")
        End Try
    End Function


End Class
