' Wraps back-end calls for bank-account verification and desk login as methods of the partial
' GetData class, each returning a DataSet or a short flag. fuzzyload posts two names to a
' configured name-matching service and reduces its decision to Y or N, and GetFuzzyResultDs turns
' such a flag into a two-table result. The other methods each run one stored procedure through a
' SqlDataAdapter. Every database method reads a connection string from an app setting, passes it
' through TamperProofStringDecode with the same key, and fills a new DataSet. On any exception,
' every database method logs the error and returns what GetErrorcode builds for code 100.
Imports System.Web.Mail
Imports System.IO
Imports ValneTia.EncodingDecoding
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports System.Net
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports System.Web.Script.Serialization
Imports ValneTia.PaymentGatway_KGo
Imports ValneTia.PaymentGatway_KGo.PaymentGatway_KGo
Partial Public Class GetData


    ''' <summary>
    ''' Sends the investor name and beneficiary name to the name-matching service. It returns "Y"
    ''' when the reply's decision field is "Approved" and "N" for any other decision. If anything
    ''' throws, such as a connection failure, a reply that is not JSON or a missing decision key,
    ''' the error is logged and the function ends without a Return. It then yields Nothing rather
    ''' than Y or N, so callers such as GetFuzzyResultDs must cope with that.
    ''' </summary>
    Public Function fuzzyload(ByVal BeneName As String, ByVal InvestorName As String) As String
        Try
            Dim responseData As String
            Dim result As String
            Dim json As String
            ' The endpoint comes from the NameMatchURL app setting; a missing setting makes
            ' WebRequest.Create throw, which lands in the Catch below.
            Dim httpWebRequest2 As HttpWebRequest = DirectCast(WebRequest.Create(ConfigurationManager.AppSettings("NameMatchURL")), HttpWebRequest)
            httpWebRequest2.ContentType = "application/json"
            httpWebRequest2.Method = "POST"
            ' ServicePointManager is process-wide, so this setting applies to every later HTTP
            ' request in the application, not only this one.
            ServicePointManager.Expect100Continue = True

            Using streamWriter As StreamWriter = New StreamWriter(httpWebRequest2.GetRequestStream())

                ' JsonConvert.ToString quotes each trimmed name and escapes embedded quotes or
                ' backslashes, so the hand-built body stays valid JSON. For InvestorName "  A B "
                ' and BeneName "A  B" the body is {"Name1":"A B","Name2":"A
                ' B","low_th":"60","upp_th":"90"}. Inner spaces survive, and the two fixed
                ' thresholds go out as JSON strings, not numbers.
                json = "{ ""Name1"":" + JsonConvert.ToString(Trim(InvestorName)) + "," + """Name2""" + ":" + JsonConvert.ToString(Trim(BeneName)) + "," + """low_th""" + ":" + """60""" + "," + """upp_th""" + ":" + """90""" + "}"

                streamWriter.Write(json)
                streamWriter.Flush()
                streamWriter.Close()
            End Using

            ' GetResponse throws a WebException for error HTTP statuses, so only a successful
            ' reply reaches the parsing below.
            Dim httpResponse As HttpWebResponse = DirectCast(httpWebRequest2.GetResponse(), HttpWebResponse)

            Using streamReader As StreamReader = New StreamReader(httpResponse.GetResponseStream())
                responseData = streamReader.ReadToEnd()
            End Using
            ' The request body and raw reply are logged before parsing, so a reply that later
            ' fails to deserialize is still recorded.
            writelog(json, responseData, Date.Now.ToString, "FUZZY", "Pennydrop")

            Dim obj As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(responseData)
            ' Indexing throws KeyNotFoundException when the reply lacks a decision key, and
            ' ToString fails when its value is JSON null; both cases end in the Catch.
            result = obj("decision").ToString

            ' Any decision text other than Approved becomes N.
            If result <> "Approved" Then
                result = "N"
            Else
                result = "Y"
            End If
            Return result

        Catch ex As Exception
            writelog(ex.Message, ex.Source, Date.Now.ToString, "Pennydrop", "fuzzyload")
        End Try
    End Function

    ''' <summary>
    ''' Runs Ktrack_PennyDropValidate with the IFSC code, account number, customer reference, mobile
    ''' number and PAN. It returns whatever result sets the procedure produces, without renaming
    ''' them. ReqNo is used only in the error log and error message.
    ''' </summary>
    Private Function PennydropValidate(ByVal ReqNo As String, ByVal IFSCcode As String, bnkacno As String, custno As String, Mobileno As String, PAN As String) As DataSet
        Try
            Dim ds As New DataSet
            Dim objencoding As New EncodingDecoding
            Dim adp As SqlClient.SqlDataAdapter
            Dim cn As SqlClient.SqlConnection
            Dim sqlcmd As New SqlClient.SqlCommand
            ' TamperProofStringDecode is given the KARVYMFS setting and the key name KBCONSTR, and
            ' its result is handed to SqlConnection. A missing setting throws at ToString and is
            ' caught below.
            Dim connstr As String = System.Configuration.ConfigurationManager.AppSettings("KARVYMFS").ToString
            Dim decryptedcon As String = TamperProofStringDecode(connstr, "KBCONSTR")

            cn = New SqlClient.SqlConnection(decryptedcon)

            ' Fill opens a closed connection itself and closes it again afterwards, which is why
            ' no explicit Open appears.
            adp = New SqlClient.SqlDataAdapter("Ktrack_PennyDropValidate", cn)
            adp.SelectCommand.CommandType = CommandType.StoredProcedure
            adp.SelectCommand.Parameters.Add("@IFSCCODE", SqlDbType.VarChar, 100).Value = IFSCcode
            adp.SelectCommand.Parameters.Add("@BankAccountNo", SqlDbType.VarChar, 100).Value = bnkacno
            adp.SelectCommand.Parameters.Add("@Customerreferenceno", SqlDbType.VarChar, 100).Value = custno
            adp.SelectCommand.Parameters.Add("@Mobileno", SqlDbType.VarChar, 100).Value = Mobileno
            adp.SelectCommand.Parameters.Add("@PAN", SqlDbType.VarChar, 100).Value = PAN
            ' CommandTimeout is in seconds, so the procedure may run for up to 1000 seconds before
            ' the call fails.
            adp.SelectCommand.CommandTimeout = 1000
            adp.Fill(ds)
            Return ds
        Catch ex As Exception
            Dim para As String
            ' The inputs are flattened into one key=value string so the log entry shows what was
            ' being validated when the call failed.
            para = "IFSC=" & IFSCcode & ",BankAccountNo=" & bnkacno & ",CustomerRefNo=" & custno & ",MobileNo=" & Mobileno & ",Pan=" & PAN
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, Date.Now.ToString, "Ktrack_PennyDropValidate", para)
            ' GetErrorcode receives code 100 and the request number followed directly by the text,
            ' so ReqNo R1 gives "R1Error occured while processing the Request".
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Runs Ktrack_PennyDropStatusUpdate with the IFSC code, account number, beneficiary name and
    ''' status. It returns the procedure's result sets without renaming them. The failure path
    ''' matches PennydropValidate, including the code 100 error DataSet.
    ''' </summary>
    Private Function Pennydropupdate(ByVal ReqNo As String, ByVal IFSCcode As String, bnkacno As String, beneficiaryname As String, status As String) As DataSet
        Try
            Dim ds As New DataSet
            Dim objencoding As New EncodingDecoding
            Dim adp As SqlClient.SqlDataAdapter
            Dim cn As SqlClient.SqlConnection
            Dim sqlcmd As New SqlClient.SqlCommand
            Dim connstr As String = System.Configuration.ConfigurationManager.AppSettings("KARVYMFS").ToString
            Dim decryptedcon As String = TamperProofStringDecode(connstr, "KBCONSTR")

            cn = New SqlClient.SqlConnection(decryptedcon)

            adp = New SqlClient.SqlDataAdapter("Ktrack_PennyDropStatusUpdate", cn)
            adp.SelectCommand.CommandType = CommandType.StoredProcedure
            adp.SelectCommand.Parameters.Add("@IFSCCODE", SqlDbType.VarChar, 100).Value = IFSCcode
            adp.SelectCommand.Parameters.Add("@BankAccountNo", SqlDbType.VarChar, 100).Value = bnkacno
            adp.SelectCommand.Parameters.Add("@Beneficaryname", SqlDbType.VarChar, 100).Value = beneficiaryname
            adp.SelectCommand.Parameters.Add("@status", SqlDbType.VarChar, 100).Value = status
            adp.SelectCommand.CommandTimeout = 1000
            adp.Fill(ds)
            Return ds
        Catch ex As Exception
            Dim para As String
            para = "IFSC=" & IFSCcode & ",BankAccountNo=" & bnkacno & ",BeneficiaryName=" & beneficiaryname & "status=" & status
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, Date.Now.ToString, "Ktrack_PennyDropValidate", para)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Builds the response DataSet for a fuzzy-match flag. Table Dtinformation holds one row of
    ''' Error_Code and Error_Message, and table DtData holds one row whose Msg column echoes the
    ''' flag. "Y" gives 0 and Success; "N" gives 1 and Failure.
    ''' </summary>
    Function GetFuzzyResultDs(ByVal Reqno As String, FuzzyResult As String) As DataSet
        Try
            Dim dt As New DataTable
            Dim dtdata As New DataTable
            Dim row As DataRow
            Dim rowdata As DataRow
            Dim ds As New DataSet

            dt.Columns.Add("Error_Code")
            dt.Columns.Add("Error_Message")
            dtdata.Columns.Add("Msg")

            row = dt.NewRow()
            rowdata = dtdata.NewRow()

            Dim StErrorCode As String
            Dim sterrormsg As String

            ' Only Y and N are mapped; any other input, including the Nothing fuzzyload returns
            ' after a failure, leaves both variables unassigned when they are written into the
            ' row.
            If FuzzyResult = "Y" Then
                StErrorCode = "0"
                sterrormsg = "Success"
            ElseIf FuzzyResult = "N" Then
                StErrorCode = "1"
                sterrormsg = "Failure"
            End If

            row("Error_Code") = StErrorCode
            row("Error_Message") = sterrormsg
            rowdata("Msg") = FuzzyResult
            dt.Rows.Add(row)
            dtdata.Rows.Add(rowdata)

            ' Two tables are always added here, so the count test names them Dtinformation and
            ' DtData, the same names the stored-procedure wrappers below give their results.
            ds.Tables.Add(dt)
            ds.Tables.Add(dtdata)

            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds

        Catch ex As Exception
            ' Concatenation with + treats a Nothing string as empty, so this log text is built
            ' even when FuzzyResult is Nothing.
            Dim errorstring As String = "FuzzyResult=" + FuzzyResult
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString, "GetFuzzyResultDs", errorstring)
            ' Assigning to the function name sets the return value, so the error DataSet from
            ' GetErrorcode is what the function returns after the Catch.
            GetFuzzyResultDs = GetErrorcode(100, Reqno & "Error occured while processing the Request")
        End Try
    End Function

#Region "Aotm"
    ''' <summary>
    ''' Runs ktrack_pancheckaotm_v17 against the KBOLT database for a PAN, fund and account number
    ''' and returns the raw result sets without renaming them.
    ''' </summary>
    Function fn_pancheckAotm(Fund As String, PAN As String, acno As String) As DataSet

        Try
            Dim ds As New DataSet
            Dim objencoding As New EncodingDecoding
            Dim adp As SqlClient.SqlDataAdapter
            Dim cn As SqlClient.SqlConnection
            Dim sqlcmd As New SqlClient.SqlCommand
            Dim connstr As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString
            Dim decryptedcon As String = TamperProofStringDecode(connstr, "KBCONSTR")
            cn = New SqlClient.SqlConnection(decryptedcon)
            ' An empty account number is replaced by 0, converted to the string "0". In Visual
            ' Basic a Nothing string compares equal to "", so a Nothing account number is replaced
            ' as well.
            If acno = "" Then
                acno = 0
            End If

            adp = New SqlClient.SqlDataAdapter("ktrack_pancheckaotm_v17", cn)
            adp.SelectCommand.CommandType = CommandType.StoredProcedure
            adp.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 20).Value = PAN
            adp.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 10).Value = Fund
            adp.SelectCommand.Parameters.Add("@acno", SqlDbType.VarChar, 20).Value = acno
            adp.SelectCommand.CommandTimeout = 1000
            adp.Fill(ds)
            Return ds
        Catch ex As Exception
            ' Only fund and PAN are logged, and the error message carries no request number since
            ' this method takes none.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "ktrack_pancheckAotm_V17", Fund & "," & PAN)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Fetches user information for a fund, account number and PAN through get_userinfo_nonlogin on
    ''' the KARVYMFS database and returns the tables without renaming them. Unlike fn_pancheckAotm,
    ''' it passes an empty account number through unchanged.
    ''' </summary>
    Function fn_getuserinfononlogin(Fund As String, Acno As String, PAN As String) As DataSet
        Try
            Dim ds As New DataSet
            Dim objencoding As New EncodingDecoding
            Dim adp As SqlClient.SqlDataAdapter
            Dim cn As SqlClient.SqlConnection
            Dim sqlcmd As New SqlClient.SqlCommand
            Dim connstr As String = System.Configuration.ConfigurationManager.AppSettings("KARVYMFS").ToString
            Dim decryptedcon As String = TamperProofStringDecode(connstr, "KBCONSTR")
            cn = New SqlClient.SqlConnection(decryptedcon)

            adp = New SqlClient.SqlDataAdapter("get_userinfo_nonlogin", cn)
            adp.SelectCommand.CommandType = CommandType.StoredProcedure
            adp.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 100).Value = Fund
            adp.SelectCommand.Parameters.Add("@acno", SqlDbType.VarChar, 20).Value = Acno
            adp.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 20).Value = PAN
            adp.SelectCommand.CommandTimeout = 1000
            adp.Fill(ds)

            Return ds

        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "get_userinfo_nonlogin", Fund & "," & PAN)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Calls Ktrack_Password_UpdNew on KBOLT with the old and new passwords for a login reference
    ''' and returns its tables named Dtinformation and DtData.
    ''' </summary>
    Public Function Fn_UpdatePassword_Ktrackgo(ByVal ReqNo As String, ByVal fund As String, ByVal LoginRef As String, ByVal Oldpassword As String, ByVal Newpassword As String, ByVal FromIP As String, ByVal Errno As String) As DataSet
        Try
            Dim ds As New DataSet
            Dim objencoding As New EncodingDecoding
            Dim adp As SqlClient.SqlDataAdapter
            Dim cn As SqlClient.SqlConnection
            Dim sqlcmd As New SqlClient.SqlCommand
            Dim connstr As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString
            Dim decryptedcon As String = TamperProofStringDecode(connstr, "KBCONSTR")
            cn = New SqlClient.SqlConnection(decryptedcon)

            adp = New SqlClient.SqlDataAdapter("Ktrack_Password_UpdNew", cn)
            adp.SelectCommand.CommandType = CommandType.StoredProcedure
            adp.SelectCommand.Parameters.Add("@i_fund", SqlDbType.VarChar, 10).Value = fund
            adp.SelectCommand.Parameters.Add("@i_LoginRef ", SqlDbType.VarChar).Value = LoginRef
            adp.SelectCommand.Parameters.Add("@i_OldPassword", SqlDbType.VarChar, 30).Value = Oldpassword
            adp.SelectCommand.Parameters.Add("@i_NewPassword", SqlDbType.VarChar, 30).Value = Newpassword
            adp.SelectCommand.Parameters.Add("@i_FromIP", SqlDbType.VarChar, 20).Value = FromIP
            ' @o_ErrNo is an Int parameter given the Errno string, so a non-numeric Errno fails
            ' conversion when the command executes and ends in the Catch.
            adp.SelectCommand.Parameters.Add("@o_ErrNo", SqlDbType.Int).Value = Errno
            adp.SelectCommand.CommandTimeout = 1000
            adp.Fill(ds)
            ' If the procedure returns no result set, Tables(0) throws and the Catch returns the
            ' error DataSet instead. With a single table only Dtinformation is named, and tables
            ' beyond the second keep their default names.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            Dim para As String
            ' Both password values are written as *** so neither reaches the log.
            para = "Fund=" & fund & "&LoginRef=" & LoginRef & "&Oldpassword=***" & "&Newpassword=***" & "&FromIP=" & FromIP & "&Errono=" & Errno
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, Date.Now.ToString, "Ktrack_Password_UpdNew", para)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Validates a desk login through Ktrack_LoginValidate on KBOLT, passing user id, user type,
    ''' password, TPIN, session id and client IP. Table naming and the empty-result case behave as
    ''' in Fn_UpdatePassword_Ktrackgo.
    ''' </summary>
    Public Function Fn_Ktrack_Loginvalidate_Ktrackgo(ByVal fund As String, ByVal Userid As String, ByVal Usertype As String, ByVal password As String, ByVal tpin As String, ByVal sessionid As String, ByVal Ipadd As String) As DataSet
        Try
            Dim ds As New DataSet
            Dim objencoding As New EncodingDecoding
            Dim adp As SqlClient.SqlDataAdapter
            Dim cn As SqlClient.SqlConnection
            Dim sqlcmd As New SqlClient.SqlCommand
            Dim connstr As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString
            Dim decryptedcon As String = TamperProofStringDecode(connstr, "KBCONSTR")
            cn = New SqlClient.SqlConnection(decryptedcon)

            adp = New SqlClient.SqlDataAdapter("Ktrack_LoginValidate", cn)
            adp.SelectCommand.CommandType = CommandType.StoredProcedure
            adp.SelectCommand.Parameters.Add("@i_fund", SqlDbType.VarChar, 10).Value = fund
            adp.SelectCommand.Parameters.Add("@i_UserID ", SqlDbType.VarChar, 40).Value = Userid
            adp.SelectCommand.Parameters.Add("@i_UserType", SqlDbType.VarChar, 40).Value = Usertype
            adp.SelectCommand.Parameters.Add("@i_Password", SqlDbType.VarChar, 40).Value = password
            adp.SelectCommand.Parameters.Add("@i_tpin", SqlDbType.VarChar, 30).Value = tpin
            adp.SelectCommand.Parameters.Add("@i_sessionid", SqlDbType.VarChar, 100).Value = sessionid
            adp.SelectCommand.Parameters.Add("@i_IPAddress", SqlDbType.VarChar, 15).Value = Ipadd
            adp.SelectCommand.CommandTimeout = 1000
            adp.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            Dim para As String
            ' Password and TPIN are masked, and the log reference is empty because this method
            ' receives no request number.
            para = "Fund=" & fund & "&Userid=" & Userid & "&Usertype=" & Usertype & "&password=***" & "&tpin=***" & "&sessionid=" & sessionid & "&Ipadd=" & Ipadd
            WriteLog_WithRef("", ex.Message, ex.Source, Date.Now.ToString, "Ktrack_LoginValidate", para)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function

    Public Function Fn_IsPasswordmatch_Ktrackgo(ByVal fund As String, ByVal Branch As String, ByVal password As String, ByVal Errno As String) As DataSet
        Try
            Dim ds As New DataSet
            Dim objencoding As New EncodingDecoding
            Dim adp As SqlClient.SqlDataAdapter
            Dim cn As SqlClient.SqlConnection
            Dim sqlcmd As New SqlClient.SqlCommand
            Dim connstr As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString
            Dim decryptedcon As String = TamperProofStringDecode(connstr, "KBCONSTR")
            cn = New SqlClient.SqlConnection(decryptedcon)

            adp = New SqlClient.SqlDataAdapter("Ktrack_IsPasswordmatch", cn)
            adp.SelectCommand.CommandType = CommandType.StoredProcedure
            adp.SelectCommand.Parameters.Add("@i_fund", SqlDbType.VarChar, 10).Value = fund
            adp.SelectCommand.Parameters.Add("@i_Branch ", SqlDbType.VarChar).Value = Branch
            adp.SelectCommand.Parameters.Add("@i_Password", SqlDbType.VarChar, 30).Value = password
            adp.SelectCommand.Parameters.Add("@errno", SqlDbType.Int).Value = Errno
            adp.SelectCommand.CommandTimeout = 1000
            adp.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            Dim para As String
            para = "Fund=" & fund & "&Branch=" & Branch & "&password=***" & "&Errno=" & Errno
            WriteLog_WithRef("", ex.Message, ex.Source, Date.Now.ToString, "Ktrack_IsPasswordmatch", para)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Saves a KRA status for a PAN through ktrack_pan_krastatus_save on KBOLT and returns tables
    ''' named Dtinformation and DtData. The two VarChar parameters are added without a size, so
    ''' ADO.NET sizes each from its value.
    ''' </summary>
    Function KRAstatusSave(ByVal fund As String, krastatus As String, pan As String) As DataSet
        Try
            Dim ds As New DataSet
            Dim objencoding As New EncodingDecoding
            Dim adp As SqlClient.SqlDataAdapter
            Dim cn As SqlClient.SqlConnection
            Dim sqlcmd As New SqlClient.SqlCommand
            Dim connstr As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString
            Dim decryptedcon As String = TamperProofStringDecode(connstr, "KBCONSTR")
            cn = New SqlClient.SqlConnection(decryptedcon)

            adp = New SqlClient.SqlDataAdapter("ktrack_pan_krastatus_save", cn)
            adp.SelectCommand.CommandType = CommandType.StoredProcedure
            adp.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar).Value = pan
            adp.SelectCommand.Parameters.Add("@krastatus", SqlDbType.VarChar).Value = krastatus

            adp.SelectCommand.CommandTimeout = 1000
            adp.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            Dim para As String
            para = "pan=" & pan & "&krastatus=" & krastatus
            WriteLog_WithRef("", ex.Message, ex.Source, Date.Now.ToString, "ktrack_pan_krastatus_save", para)

            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Reads NCT details through KTRACK_NCTDetail, which takes no parameters. The fund chooses
    ''' which database is queried instead.
    ''' </summary>
    Function fn_GetNCTKtrackgo(ByVal ReqNo As String, ByVal fund As String) As DataSet
        Try
            Dim ds As New DataSet
            Dim objencoding As New EncodingDecoding
            Dim adp As SqlClient.SqlDataAdapter
            Dim cn As SqlClient.SqlConnection
            Dim sqlcmd As New SqlClient.SqlCommand
            ' The trimmed fund code is itself the app-setting key, so " XYZ " reads the setting
            ' named XYZ. An unknown fund yields Nothing, and ToString then throws a
            ' NullReferenceException, which the Catch turns into the code 100 error DataSet.
            Dim connstr As String = System.Configuration.ConfigurationManager.AppSettings(Trim(fund)).ToString
            Dim decryptedcon As String = TamperProofStringDecode(connstr, "KBCONSTR")
            cn = New SqlClient.SqlConnection(decryptedcon)

            adp = New SqlClient.SqlDataAdapter("KTRACK_NCTDetail", cn)
            adp.SelectCommand.CommandType = CommandType.StoredProcedure
            adp.SelectCommand.CommandTimeout = 1000
            adp.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            Dim para As String
            para = "Fund=" & fund
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, Date.Now.ToString, "KTRACK_NCTDetail", para)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function
End Class
