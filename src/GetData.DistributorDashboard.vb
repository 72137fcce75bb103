' Runs stored procedures for distributor screens (transaction checks, dashboards, folio lookups,
' mailback and statement reports) and returns each result as a DataSet. The first table is named
' "Dtinformation" and the second "DtData". Each database method reads an encoded connection string
' from appSettings and decodes it with GetData.TamperProofStringDecode and the key "KBCONSTR". It
' then fills a new DataSet through a SqlDataAdapter and renames the tables. On any exception it
' logs through WriteLog_WithRef and returns GetErrorcode(100, ...) instead of throwing. The calls
' share no state, so they can be made in any order; one method reads an XML file and another sends
' a test mail.
Imports System.Web
Imports System.Net
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Configuration
Imports System.IO
Imports System.Web.UI
Imports System.Xml
Imports System.Security.Cryptography
Imports System.Text
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Partial Public Class GetData


    ''' <summary>
    ''' ReqNo is used only for logging and the error text; the other eight values go to the
    ''' validation procedure as VarChar(50), and the parameter size truncates longer strings.
    ''' </summary>
    Public Function checkTransactionValidation(ByVal ReqNo As String, ByVal fund As String, ByVal scheme As String,
                                   ByVal amount As String, ByVal ihno As String, ByVal trtype As String, ByVal sipsrtdt As String, ByVal sipenddt As String, ByVal sipflg As String) As DataSet
        Dim Result As DataSet
        Dim con As SqlConnection
        Dim da As SqlDataAdapter
        Dim encodeObj As New EncodingDecoding
        Dim ds As New DataSet
        Try

            Dim cmd As New SqlCommand
            Dim encodedConnection As String = ConfigurationManager.AppSettings("KBOLT").ToString
            ' The connection is not opened here; SqlDataAdapter.Fill opens a closed connection
            ' itself and closes it again afterwards.
            con = New SqlConnection(GetData.TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            da = New SqlDataAdapter("ktrack_TransactionValidation", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar, 50).Value = fund
            da.SelectCommand.Parameters.Add("@Scheme", SqlDbType.VarChar, 50).Value = scheme
            da.SelectCommand.Parameters.Add("@Amount", SqlDbType.VarChar, 50).Value = amount
            da.SelectCommand.Parameters.Add("@ihno", SqlDbType.VarChar, 50).Value = ihno
            da.SelectCommand.Parameters.Add("@trtype", SqlDbType.VarChar, 50).Value = trtype
            da.SelectCommand.Parameters.Add("@sipstartdt", SqlDbType.VarChar, 50).Value = sipsrtdt
            da.SelectCommand.Parameters.Add("@sipenddt", SqlDbType.VarChar, 50).Value = sipenddt
            da.SelectCommand.Parameters.Add("@Sipflag", SqlDbType.VarChar, 50).Value = sipflg
            ' The timeout is in seconds, so a slow procedure may run for about 16 minutes before
            ' the call fails.
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            ' Callers find the tables by these names. A third table would keep its Fill default
            ' name "Table2". If no table comes back, Tables(0) throws, and the catch returns the
            ' error set.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Result = ds
        Catch ex As Exception
            ' Joins the inputs into one "name=value" string so the log entry shows what was sent.
            Dim reqq As String = "@Fund=" & fund & ",@scheme=" & scheme & ",@amount=" & amount & ",@ihno=" & ihno & ",@trtypr=" & trtype & ",@sipsrtdt=" & sipsrtdt & ",@sipenddt=" & sipenddt & ",@sipflg=" & sipflg
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString(), "ktrack_TransactionValidation", reqq)
            ' ReqNo is prepended with no separator, so "R1" yields "R1Error occured while
            ' processing the Request".
            Result = GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
        Return Result
    End Function


    ''' <summary>
    ''' Checks whether SIP cancellation is blocked, but only queries the database for two fund
    ''' codes. Every other fund gets a built-in success response with the same table layout.
    ''' </summary>
    Public Function check_SipNotAllowed(ByVal ReqNo As String, ByVal fund As String, ByVal scheme As String, ByVal plan As String, ByVal acno As String, ByVal ihno As String) As DataSet
        Dim Result As DataSet
        Dim con As SqlConnection
        Dim da As SqlDataAdapter
        Dim encodeObj As New EncodingDecoding
        Dim ds As New DataSet
        Try

            Dim cmd As New SqlCommand
            ' The fund code itself is the appSettings key, so each of the two funds reads its own
            ' connection string. Or evaluates both comparisons, which is harmless here.
            If fund = "128" Or fund = "176" Then
                Dim encodedConnection As String = ConfigurationManager.AppSettings(fund).ToString
                con = New SqlConnection(GetData.TamperProofStringDecode(encodedConnection, "KBCONSTR"))
                da = New SqlDataAdapter("ktrack_SIP_cancel_notallowed", con)
                da.SelectCommand.CommandType = CommandType.StoredProcedure
                da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 50).Value = fund
                da.SelectCommand.Parameters.Add("@scheme", SqlDbType.VarChar, 50).Value = scheme
                da.SelectCommand.Parameters.Add("@plan", SqlDbType.VarChar, 50).Value = plan
                da.SelectCommand.Parameters.Add("@acno", SqlDbType.VarChar, 50).Value = acno
                da.SelectCommand.Parameters.Add("@ihno", SqlDbType.VarChar, 50).Value = ihno

                da.SelectCommand.CommandTimeout = 1000
                da.Fill(ds)
                If ds.Tables.Count > 1 Then
                    ds.Tables(0).TableName = "Dtinformation"
                    ds.Tables(1).TableName = "DtData"
                Else
                    ds.Tables(0).TableName = "Dtinformation"
                End If
            Else
                ' Builds the response the database path would return: a status row (Error_code 0,
                ' "Success", EncryptionFlag "N") and a DtData table with one empty Msg row, so
                ' callers need no special case.
                Dim Table1 As New DataTable
                Dim Table2 As New DataTable
                Table1.Columns.Add("Error_code", GetType(Int32))
                Table1.Columns.Add("Error_Message", GetType(String))
                Table1.Columns.Add("EncryptionFlag", GetType(String))
                ' The string "0" is converted to Int32 by the column type when the row is added.
                Table1.Rows.Add("0", "Success", "N")
                ds.Tables.Add(Table1)

                Table2.Columns.Add("Msg", GetType(String))
                Table2.Rows.Add("")
                ds.Tables.Add(Table2)

                ' Two tables were just added, so this branch always takes the first arm.
                If ds.Tables.Count > 1 Then
                    ds.Tables(0).TableName = "Dtinformation"
                    ds.Tables(1).TableName = "DtData"
                Else
                    ds.Tables(0).TableName = "Dtinformation"
                End If
            End If
            Result = ds
        Catch ex As Exception
            Dim reqq As String = "@Fund=" & fund & ",@scheme=" & scheme & ",@plan=" & plan & ",@acno=" & acno & ",@ihno=" & ihno
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString(), "ktrack_SIP_cancel_notallowed", reqq)
            Result = GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Fetches the mailback list for one custom fund code (VarChar(10)) and marks the status table
    ''' with EncryptionFlag "Y" in both branches.
    ''' </summary>
    Public Function DistMailbackList(ByVal ReqNo As String, ByVal CustomFund As String) As DataSet
        Dim Result As DataSet
        Dim con As SqlConnection
        Dim da As SqlDataAdapter
        Dim encodeObj As New EncodingDecoding
        Dim ds As New DataSet
        Try

            Dim cmd As New SqlCommand
            Dim encodedConnection As String = ConfigurationManager.AppSettings("MFDWEB").ToString
            con = New SqlConnection(GetData.TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            da = New SqlDataAdapter("ValneTia_GetDistMailbackListV13", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = CustomFund
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ' The flag is set only on the first row, so the procedure must return at least one
                ' row in its first table. An empty table makes Rows(0) throw, and the call returns
                ' the error set.
                ds.Tables(0).Columns.Add("EncryptionFlag", GetType(String))
                ds.Tables(0).Rows(0)("EncryptionFlag") = "Y"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(0).Columns.Add("EncryptionFlag", GetType(String))
                ds.Tables(0).Rows(0)("EncryptionFlag") = "Y"
            End If
            Result = ds
        Catch ex As Exception
            ' No inputs are logged for this procedure, so the log entry carries only ReqNo and the
            ' exception.
            Dim reqq As String = ""
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString(), "ValneTia_GetDistMailbackListV13", reqq)
            Result = GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
        Return Result
    End Function
    ''' <summary>
    ''' Loads dashboard figures for one agent code, filtered by custom fund, from the KBOLT
    ''' database.
    ''' </summary>
    Public Function Ktrack_Dist_Dashboard(ByVal ReqNo As String, ByVal agentCode As String, ByVal customfund As String) As DataSet
        Dim Result As DataSet
        Dim con As SqlConnection
        Dim da As SqlDataAdapter
        Dim encodeObj As New EncodingDecoding
        Dim ds As New DataSet
        Try

            Dim cmd As New SqlCommand
            Dim encodedConnection As String = ConfigurationManager.AppSettings("KBOLT").ToString
            con = New SqlConnection(GetData.TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            da = New SqlDataAdapter("Ktrack_Dist_Dashboard", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' No size is given, so ADO.NET infers the parameter length from the agent code's own
            ' length.
            da.SelectCommand.Parameters.Add("@agentcode", SqlDbType.VarChar).Value = agentCode
            da.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = customfund
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Result = ds
        Catch ex As Exception
            Dim reqq As String = ""
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString(), "Ktrack_Dist_Dashboard", reqq)
            Result = GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
        Return Result
    End Function
    ''' <summary>
    ''' Returns detailed transactions for an agent, filtered by fund, transaction type, investor
    ''' name and flags. The invdistflag value picks which of two procedures runs.
    ''' </summary>
    Public Function Ktrack_Dist_DetailedTransaction(ByVal ReqNo As String, ByVal fund As String, ByVal trType As String, ByVal invname As String, ByVal arn As String, ByVal trnsflag As String, ByVal customfund As String, ByVal invdistflag As String, ByVal requid As String, ByVal reqsource As String) As DataSet
        Dim Result As DataSet
        Dim con As SqlConnection
        Dim da As SqlDataAdapter
        Dim encodeObj As New EncodingDecoding
        Dim ds As New DataSet
        Try

            Dim cmd As New SqlCommand
            Dim encodedConnection As String = ConfigurationManager.AppSettings("KBOLT").ToString
            con = New SqlConnection(GetData.TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            ' ToUpper makes "g" and "G" both select the _KB procedure. A Nothing flag throws here
            ' and is caught like any other failure.
            If invdistflag.ToUpper = "G" Then
                da = New SqlDataAdapter("Ktrack_Dist_DetailedTransaction_KB", con)
            Else
                da = New SqlDataAdapter("Ktrack_Dist_DetailedTransaction", con)
            End If
            ' Both procedures get the same six parameters, so the one chosen above must accept
            ' this exact list.
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 20).Value = fund
            da.SelectCommand.Parameters.Add("@trtype", SqlDbType.VarChar, 50).Value = trType
            da.SelectCommand.Parameters.Add("@invname", SqlDbType.VarChar, 100).Value = invname
            da.SelectCommand.Parameters.Add("@arn", SqlDbType.VarChar, 20).Value = arn
            da.SelectCommand.Parameters.Add("@tran_flag", SqlDbType.VarChar, 20).Value = trnsflag
            da.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = customfund
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Result = ds
        Catch ex As Exception
            Dim reqq As String = ""
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString(), "Ktrack_Dist_DetailedTransaction", reqq)
            Result = GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Looks up an investor's folios by fund, PAN and agent, each sent as VarChar(25).
    ''' </summary>
    Public Function fn_ktrackGetDistDetailbyInvFolio(ByVal ReqNo As String, ByVal fund As String, ByVal PAN As String, ByVal AGENT As String) As DataSet
        Dim Result As DataSet
        Dim con As SqlConnection
        Dim da As SqlDataAdapter
        Dim encodeObj As New EncodingDecoding
        Dim ds As New DataSet
        Try

            Dim cmd As New SqlCommand
            Dim encodedConnection As String = ConfigurationManager.AppSettings("KARVYMFS").ToString
            con = New SqlConnection(GetData.TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            da = New SqlDataAdapter("Ktrack_Dis_Inv_Folios", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 25).Value = fund
            da.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 25).Value = PAN
            da.SelectCommand.Parameters.Add("@agent", SqlDbType.VarChar, 25).Value = AGENT
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Result = ds
        Catch ex As Exception
            Dim reqq As String = ""
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString(), "Ktrack_Dis_Inv_Folios", reqq)
            Result = GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Requests a statement-of-account mailback report. The procedure is filled first, then a
    ''' status table is appended to the same DataSet.
    ''' </summary>
    Public Function SOAMailBackReport(ByVal ReqNo As String, ByVal userId As String,
                                  ByVal fund As String, ByVal stdt As String, ByVal enddt As String, ByVal reptype As String, ByVal arn As String, ByVal Pan As String, ByVal freq As String, ByVal zippwd As String, ByVal acno As String) As DataSet

        ' Unlike most methods here, this one returns directly from inside Try and Catch rather
        ' than through a Result variable.
        Dim ds As DataSet
        Dim con As SqlConnection
        Dim da As SqlDataAdapter
        Dim encodeObj As New EncodingDecoding
        Dim dt As DataTable
        Try
            ds = New DataSet
            Dim cmd As New SqlCommand
            Dim encodedConnection As String = ConfigurationManager.AppSettings("mfdweb").ToString
            con = New SqlConnection(GetData.TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            da = New SqlDataAdapter("ktrack_mfsd248", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' These parameters have no size, so each length follows its value, including the zip
            ' password.
            da.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar).Value = userId
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar).Value = fund
            da.SelectCommand.Parameters.Add("@stDt", SqlDbType.VarChar).Value = stdt
            da.SelectCommand.Parameters.Add("@endDt", SqlDbType.VarChar).Value = enddt
            da.SelectCommand.Parameters.Add("@reptype", SqlDbType.VarChar).Value = reptype
            da.SelectCommand.Parameters.Add("@arncode", SqlDbType.VarChar).Value = arn
            da.SelectCommand.Parameters.Add("@Pan", SqlDbType.VarChar).Value = Pan
            da.SelectCommand.Parameters.Add("@freq", SqlDbType.VarChar).Value = freq
            da.SelectCommand.Parameters.Add("@zippwd", SqlDbType.VarChar).Value = zippwd
            da.SelectCommand.Parameters.Add("@acno", SqlDbType.VarChar).Value = acno
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)


            ' Fill has already run, so this table is appended after the procedure's tables. Its
            ' index therefore equals the number of tables the procedure returned.
            dt = New DataTable("Dtinformation")
            dt.Columns.Add(New DataColumn("Error_Code", GetType(System.String)))
            dt.Columns.Add(New DataColumn("Error_Message", GetType(System.String)))
            dt.Columns.Add(New DataColumn("EncryptionFlag", GetType(System.String)))
            ds.Tables.Add(dt)
            ds.Tables(0).Rows.Add("0", "Success", "Y")
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If

            Return ds
        Catch ex As Exception
            ' The zip password is replaced with "****" so it is not written to the log; the other
            ' inputs appear as given.
            Dim reqq As String = "@uid=" & userId & ",@fund=" & fund & ",@stdt=" & stdt & ",@enddt=" & enddt & ",@reptype=" & reptype & ",@arn=" & arn & ",@email=" & Pan & ",@freq=" & freq & ",@zippwd=" & "****" & ",@acno=" & acno
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString(), "GetDistPostQryData", reqq)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Returns the distributor post-query content from an XML file instead of the database. Table
    ''' and column names are inferred by ReadXml from the file's elements.
    ''' </summary>
    Public Function GetDistPostQryData(ByVal ReqNo As String) As DataSet

        Dim ds As DataSet
        Try
            ' The file name is appended with no separator, so the setting must end with one. For
            ' example, "C:\data\" gives "C:\data\DistributorPostQuery.xml".
            Dim path As String = ConfigurationManager.AppSettings("xmlpath").ToString
            ds = New DataSet()
            ds.ReadXml(path & "DistributorPostQuery.xml")
            Return ds
        Catch ex As Exception
            Dim reqq As String = ""
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString(), "GetDistPostQryData", reqq)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function
    'KTRACK_DFW_LANDING_PAGE
    Public Function KTRACK_DFW_LANDING_PAGE(ByVal ReqNo As String, ByVal agent As String) As DataSet
        ' Loads the landing-page data for one agent from the "fundwatch" connection, expecting a
        ' status table plus eight data tables.
        Dim Result As DataSet
        Dim con As SqlConnection
        Dim da As SqlDataAdapter
        Dim encodeObj As New EncodingDecoding
        Dim ds As New DataSet
        Try

            Dim cmd As New SqlCommand
            Dim encodedConnection As String = ConfigurationManager.AppSettings("fundwatch").ToString
            con = New SqlConnection(GetData.TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            da = New SqlDataAdapter("KTRACK_DFW_LANDING_PAGE", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@agent", SqlDbType.VarChar).Value = agent
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            ' Once more than one table returns, the code names nine tables by index, so the
            ' procedure must return at least nine. Two to eight tables make the indexer throw, and
            ' the error set is returned.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
                ds.Tables(2).TableName = "DtData1"
                ds.Tables(3).TableName = "DtData2"
                ds.Tables(4).TableName = "DtData3"
                ds.Tables(5).TableName = "DtData4"
                ds.Tables(6).TableName = "DtData5"
                ds.Tables(7).TableName = "DtData6"
                ds.Tables(8).TableName = "DtData7"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Result = ds
        Catch ex As Exception
            Dim reqq As String = "@agent=" & agent
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString(), "GetDistPostQryData", reqq)
            Result = GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Fetches distributor marker details for one agent from the secondary mfdweb connection; only
    ''' the agent code is sent to the procedure.
    ''' </summary>
    Public Function GetDistributorDetails(ByVal ReqNo As String, ByVal userId As String, ByVal agent As String) As DataSet
        Dim Result As DataSet
        Dim con As SqlConnection
        Dim da As SqlDataAdapter
        Dim encodeObj As New EncodingDecoding
        Dim ds As New DataSet
        Try
            Dim cmd As New SqlCommand
            Dim encodedConnection As String = ConfigurationManager.AppSettings("mfdwebSecondary").ToString
            con = New SqlConnection(GetData.TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            da = New SqlDataAdapter("KTrack_agentmarkerVer14", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@agent", SqlDbType.VarChar).Value = agent
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ' EncryptionFlag "N" is added only when a data table follows. A single-table
                ' response reaches the caller without that column, and an empty first table makes
                ' Rows(0) throw into the catch.
                ds.Tables(0).Columns.Add("EncryptionFlag", GetType(String))
                ds.Tables(0).Rows(0)("EncryptionFlag") = "N"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Result = ds
        Catch ex As Exception
            Dim reqq As String = "@agent=" & agent
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString(), "GetDistPostQryData", reqq)
            Result = GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
        Return Result
    End Function
    ''' <summary>
    ''' No return type is declared; once the mail is sent it returns a status table (Error_Code 0).
    ''' Configuration and send failures are not caught and reach the caller.
    ''' </summary>
    Public Function TestMailForCurrency(reqno As String, toMail As String, amount As String)
        ' Both Using blocks dispose the message and the SMTP client even when Send throws. The
        ' exception still propagates, since nothing here catches it.
        Using mailMessage As New System.Net.Mail.MailMessage()

            Using SmtpConnection As New System.Net.Mail.SmtpClient()
            ' Host, credentials, port and sender all come from appSettings. A missing key makes
            ' .ToString throw before any mail is built.
            SmtpConnection.Host = System.Configuration.ConfigurationManager.AppSettings("Server").ToString
            SmtpConnection.Credentials = New System.Net.NetworkCredential(System.Configuration.ConfigurationManager.AppSettings("smtpUserName").ToString, System.Configuration.ConfigurationManager.AppSettings("smtpPassword").ToString)
            SmtpConnection.Port = Convert.ToInt32(System.Configuration.ConfigurationManager.AppSettings("smtpserverport").ToString)
            ' SSL is always turned on, so the server at the configured port must accept an
            ' encrypted SMTP session.
            SmtpConnection.EnableSsl = True
            mailMessage.From = New System.Net.Mail.MailAddress(System.Configuration.ConfigurationManager.AppSettings("frmEmailid").ToString)
            mailMessage.To.Add(toMail)

            mailMessage.Subject = "KFintech LanroDexKart Email Verification"
            Dim body As StringBuilder = New StringBuilder()
            ' The amount is HTML-encoded once and reused in all three lines, so "5<6" appears as
            ' "5&lt;6" and cannot inject markup.
            Dim amountHtml As String = WebUtility.HtmlEncode(amount)
            ' This first line writes the currency sign as a decimal HTML character reference.
            body.Append("<table width='85%'><tr><td><span>Amount is: <b>&#8377." + amountHtml + "</b></span></td></tr><tr><td><br></td></tr>")
            ' This second line takes the currency symbol from the hi-IN culture's number format
            ' and HTML-encodes it before insertion.
            Dim ci As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CreateSpecificCulture("hi-IN")
            Dim sign As String = ci.NumberFormat.CurrencySymbol
            body.Append("<tr><td>Amount is: <b>" & WebUtility.HtmlEncode(sign) & "." & amountHtml & "</b></td></tr><tr><td><br></td></tr>")

            ' This third line writes the same code point as a hexadecimal reference (8377 decimal
            ' is 20B9 hex), so all three forms can be compared in one mail.
            body.Append("<table width='85%'><tr><td><span>Amount is: <b>&#x20B9." + amountHtml + "</b></span></td></tr><tr><td><br></td></tr>")

            body.Append("</table>")
            body.Append("Regards,<br/>")
            body.Append("KFintech LanroDexKart<br/>")
            ' Without IsBodyHtml the table markup would be shown as literal text.
            mailMessage.IsBodyHtml = True
            mailMessage.Body = body.ToString()
            SmtpConnection.Send(mailMessage)
            End Using
        End Using
        ' Send is synchronous, so this status set is returned only after the SMTP server has
        ' accepted the message.
        Return GetErrorcode(0, "Success")


    End Function

End Class
