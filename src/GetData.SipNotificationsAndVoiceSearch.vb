' Each public function runs one stored procedure and returns its result sets as a DataSet. The
' database is picked by reading an AppSettings entry and passing it, with the fixed key
' "KBCONSTR", through TamperProofStringDecode; the result becomes the connection string. A
' SqlDataAdapter with CommandType.StoredProcedure binds the typed parameters and fills a new
' DataSet. The first two result tables are then renamed so callers can find them by name. On any
' exception the call and its inputs are logged through WriteLog_WithRef, and GetErrorcode's result
' is returned instead. Every call builds its own connection, so the functions share no state and
' can be called in any order.
Imports System.Web
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Security.Cryptography
Imports System.Web.Security.AntiXss
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Data.Sql
Imports System.Web.HttpServerUtility
Imports System.Security.Permissions
Imports System.Net.Mail


Partial Public Class GetData

    ''' <summary>
    ''' Returns the distributor's client list for an ARN, filtered by the favourite flag and custom
    ''' fund values; ReqNo is used only to tag the log entry and the error result.
    ''' </summary>
    Public Function Dist_AllClientDetails(ByVal ReqNo As String, ByVal arn As String, ByVal allfavflag As String, ByVal customfund As String) As DataSet
        Try
            Dim ed As New EncodingDecoding
            Dim ds As New DataSet
            Dim com As New SqlCommand
            ' AppSettings returns Nothing for a missing key, so a missing "mfdwebSecondary" entry
            ' makes ToString throw, and the Catch turns it into the error result.
            Dim webConStr As String = System.Configuration.ConfigurationManager.AppSettings("mfdwebSecondary").ToString()
            Dim conStr As SqlConnection = New SqlConnection(TamperProofStringDecode(webConStr, "KBCONSTR"))
            ' The adapter is built on a connection that is never opened here; Fill opens it for
            ' the call and closes it again because it was closed beforehand.
            Dim da As New SqlDataAdapter("Ktrack_Distributor_AllClientDetails", conStr)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' The parameters are bound by name because the command is a stored procedure, so their
            ' order of addition does not have to match the procedure's parameter list.
            da.SelectCommand.Parameters.Add("@ARN_Number", SqlDbType.VarChar).Value = arn
            da.SelectCommand.Parameters.Add("@AllFavFlag", SqlDbType.VarChar).Value = allfavflag
            da.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar).Value = customfund
            ' CommandTimeout is in seconds, so a long-running procedure may run for up to 1000 s
            ' (about 16.7 minutes) before Fill throws.
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            ' Fill names result sets "Table", "Table1", "Table2" and so on; only the first two are
            ' renamed, so a third result set keeps the name "Table2".
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ' With exactly one result set only "Dtinformation" exists, and callers must not
                ' expect "DtData". If the procedure returns no result set at all, Tables(0) throws
                ' and the Catch returns the error result.
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            Dim Errf As String
            ' The log detail string is built from the raw inputs with & so that Nothing values
            ' become empty text and cannot throw inside the handler.
            Errf = "@arn=" & arn & ",@allfavflag=" & allfavflag
            ' CDate(Date.Now.ToString) turns the current time into text in the current culture and
            ' back again, which drops the fractional seconds from the logged time.
            Call WriteLog_WithRef(ReqNo, ex.Message, ex.Source, CDate(Date.Now.ToString), "Ktrack_Distributor_AllClientDetails", Errf)
            ' The message is ReqNo joined directly to the text with no separator: for example,
            ' ReqNo "R1" gives "R1Error occured while processing the Request", sent with code 100.
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Looks up the SIP fund details for the current day for one PAN; the date is not passed in, so
    ''' the procedure decides what "today" means.
    ''' </summary>
    Public Function GetSipFundDtlsForCurDay(ByVal ReqNo As String, ByVal pan As String) As DataSet
        Try
            Dim ed As New EncodingDecoding
            Dim ds As New DataSet
            Dim com As New SqlCommand
            ' This function and several below read the "KBOLT" setting, so they all go to the same
            ' database, unlike the distributor calls that use "mfdwebSecondary".
            Dim webConStr As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim conStr As SqlConnection = New SqlConnection(TamperProofStringDecode(webConStr, "KBCONSTR"))
            Dim da As New SqlDataAdapter("ktrack_get_sipfundsdetailsfortoday", conStr)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' No size is given here, so the parameter's size is taken from the length of the value
            ' supplied.
            da.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar).Value = pan
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            Dim Errf As String
            Errf = "@Pan=" & pan
            Call WriteLog_WithRef(ReqNo, ex.Message, ex.Source, CDate(Date.Now.ToString), "ktrack_get_sipfundsdetailsfortoday", Errf)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function


    ''' <summary>
    ''' Passes notification settings for an investor to the procedure together with the user and
    ''' device OS; all flags and the date travel as short strings that the procedure interprets.
    ''' </summary>
    Public Function GetSipDetailNotifications(ByVal ReqNo As String, ByVal ihno As String, ByVal datenotification As String, ByVal notificationflag As String, ByVal onedayNotificationFlag As String, ByVal twodaysNotificationFlag As String, ByVal Timestamp As String, ByVal userid As String, ByVal os As String) As DataSet
        Try
            Dim ed As New EncodingDecoding
            Dim ds As New DataSet
            Dim com As New SqlCommand
            Dim webConStr As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim conStr As SqlConnection = New SqlConnection(TamperProofStringDecode(webConStr, "KBCONSTR"))
            Dim da As New SqlDataAdapter("KTRACK_Notifications_Sipdetails", conStr)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Size 100 lets a long id through here, while Ktrack_SipNotifications sends the same
            ' ihno in a 15-character @id.
            da.SelectCommand.Parameters.Add("@id", SqlDbType.VarChar, 100).Value = ihno
            ' A VarChar value longer than the declared size is cut to that size when sent: a
            ' 20-character date string would arrive as its first 15 characters.
            da.SelectCommand.Parameters.Add("@DateNotification", SqlDbType.VarChar, 15).Value = datenotification
            da.SelectCommand.Parameters.Add("@NotificationFlag", SqlDbType.VarChar, 2).Value = notificationflag
            da.SelectCommand.Parameters.Add("@onedayNotificationFlag", SqlDbType.VarChar, 2).Value = onedayNotificationFlag
            da.SelectCommand.Parameters.Add("@twodaysNotificationFlag", SqlDbType.VarChar, 2).Value = twodaysNotificationFlag
            ' Timestamp is capped at 10 characters, so a 12-character value reaches the procedure
            ' as its first 10.
            da.SelectCommand.Parameters.Add("@Timestamp", SqlDbType.VarChar, 10).Value = Timestamp
            da.SelectCommand.Parameters.Add("@UserId", SqlDbType.VarChar, 120).Value = userid
            da.SelectCommand.Parameters.Add("@OS", SqlDbType.VarChar, 25).Value = os
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            Dim Errf As String
            ' Only the id, date and main flag are logged; the per-day flags, timestamp, user and
            ' OS do not appear in the log entry.
            Errf = "@Ihno=" & ihno & ",@DateNotification=" & datenotification & ",@NotificationFlag=" & notificationflag
            Call WriteLog_WithRef(ReqNo, ex.Message, ex.Source, CDate(Date.Now.ToString), "KTRACK_Notifications_Sipdetails", Errf)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Reads the stored SIP notifications for one id from the "KBOLT" database.
    ''' </summary>
    Public Function Ktrack_SipNotifications(ByVal ReqNo As String, ByVal ihno As String) As DataSet
        Try
            Dim ed As New EncodingDecoding
            Dim ds As New DataSet
            Dim com As New SqlCommand
            Dim webConStr As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim conStr As SqlConnection = New SqlConnection(TamperProofStringDecode(webConStr, "KBCONSTR"))
            Dim da As New SqlDataAdapter("KTRACK_getSipNotifications", conStr)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' An ihno longer than 15 characters is truncated before it reaches the procedure, so
            ' two ids sharing their first 15 characters would be queried the same way.
            da.SelectCommand.Parameters.Add("@id", SqlDbType.VarChar, 15).Value = ihno
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            Dim Errf As String
            Errf = "@Ihno=" & ihno
            Call WriteLog_WithRef(ReqNo, ex.Message, ex.Source, CDate(Date.Now.ToString), "KTRACK_getSipNotifications", Errf)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function


    ''' <summary>
    ''' Fetches transaction details for one fund, investor, status, scheme and transaction date, and
    ''' marks the information table so callers know an encryption flag applies.
    ''' </summary>
    Public Function Ktrack_TrackTransactionDetails(ByVal ReqNo As String, ByVal fund As String, ByVal ihno As String, ByVal status As String, ByVal schemedesc As String, ByVal trdate As String) As DataSet
        Try
            Dim ed As New EncodingDecoding
            Dim ds As New DataSet
            Dim com As New SqlCommand
            ' Trim runs before the lookup because the trimmed fund is both the AppSettings key and
            ' the @fund value: " XYZ " becomes "XYZ" for both. A Nothing fund throws here, inside
            ' the Try.
            fund = fund.Trim()
            ' The setting key is the fund itself, so each fund must have its own AppSettings
            ' entry; an unknown fund makes ToString throw and yields the error result.
            Dim webConStr As String = System.Configuration.ConfigurationManager.AppSettings(fund).ToString()
            Dim conStr As SqlConnection = New SqlConnection(TamperProofStringDecode(webConStr, "KBCONSTR"))
            Dim da As New SqlDataAdapter("Ktrack_TrxnDataDetails_V17", conStr)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 15).Value = fund
            da.SelectCommand.Parameters.Add("@ihno", SqlDbType.VarChar, 15).Value = ihno
            da.SelectCommand.Parameters.Add("@Status", SqlDbType.VarChar, 15).Value = status
            da.SelectCommand.Parameters.Add("@SchemeDesc", SqlDbType.VarChar).Value = schemedesc
            da.SelectCommand.Parameters.Add("@Trdate", SqlDbType.VarChar).Value = trdate
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ' The EncryptionFlag column is added only when the procedure returns at least two
                ' tables; with a single table the caller gets no such column.
                ds.Tables(0).Columns.Add("EncryptionFlag", GetType(System.String))
                ' Only the first row is set to "Y"; any further rows keep DBNull in the new
                ' column. If the first table has no rows, Rows(0) throws and the whole call
                ' returns the error result.
                ds.Tables(0).Rows(0).Item("EncryptionFlag") = "Y"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            Dim Errf As String
            ' The fund logged here is the trimmed value, since the Trim above has already replaced
            ' the parameter.
            Errf = "Fund=" & fund & ",@Ihno=" & ihno & ",@Status=" & status & "@SchemeDesc=" & schemedesc
            Call WriteLog_WithRef(ReqNo, ex.Message, ex.Source, CDate(Date.Now.ToString), "Ktrack_TrxnDataDetails_V17", Errf)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Sends a favourite flag for an investor under an agent code. The adapter's Fill is what runs
    ''' the procedure, so the change is made whenever this call runs and any rows the procedure
    ''' selects come back.
    ''' </summary>
    Public Function DistSaveFav(ByVal ReqNo As String, ByVal agentCode As String, ByVal invpan As String, ByVal favflag As String, ByVal name As String) As DataSet
        Try
            Dim ed As New EncodingDecoding
            Dim ds As New DataSet
            Dim com As New SqlCommand
            Dim webConStr As String = System.Configuration.ConfigurationManager.AppSettings("mfdwebSecondary").ToString()
            Dim conStr As SqlConnection = New SqlConnection(TamperProofStringDecode(webConStr, "KBCONSTR"))
            Dim da As New SqlDataAdapter("Ktrack_Dist_Favorite", conStr)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Agent codes longer than 10 characters and investor names longer than 100 are
            ' truncated before the procedure sees them.
            da.SelectCommand.Parameters.Add("@Agentcode", SqlDbType.VarChar, 10).Value = agentCode
            da.SelectCommand.Parameters.Add("@InvPan", SqlDbType.VarChar, 15).Value = invpan
            ' Only one character of favflag is sent: "YES" would arrive as "Y".
            da.SelectCommand.Parameters.Add("@FavFlag", SqlDbType.VarChar, 1).Value = favflag
            da.SelectCommand.Parameters.Add("@InvName", SqlDbType.VarChar, 100).Value = name
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            Dim Errf As String
            Errf = "AgentCode=" & agentCode & ",@Invpan=" & invpan & ",@FavFlag=" & favflag
            Call WriteLog_WithRef(ReqNo, ex.Message, ex.Source, CDate(Date.Now.ToString), "Ktrack_Dist_Favorite", Errf)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Runs the search procedure on free text for a user, with InvDistFlag passed through so the
    ''' procedure can tell the caller's side apart.
    ''' </summary>
    Public Function ktrack_voice_search(ByVal ReqNo As String, ByVal search_text As String, ByVal Uid As String, ByVal invDistFlag As String) As DataSet
        Try
            Dim ed As New EncodingDecoding
            Dim ds As New DataSet
            Dim com As New SqlCommand
            ' Voice search and the bank mandate lookup below both read the "KARVYMFS" setting
            ' rather than "KBOLT".
            Dim webConStr As String = System.Configuration.ConfigurationManager.AppSettings("KARVYMFS").ToString()
            Dim conStr As SqlConnection = New SqlConnection(TamperProofStringDecode(webConStr, "KBCONSTR"))
            Dim da As New SqlDataAdapter("ktrack_voice_search", conStr)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Search text is capped at 250 characters; anything longer is cut before the query
            ' runs.
            da.SelectCommand.Parameters.Add("@search_text", SqlDbType.VarChar, 250).Value = search_text
            da.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar, 100).Value = Uid
            da.SelectCommand.Parameters.Add("@InvDistFlag", SqlDbType.VarChar, 2).Value = invDistFlag
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            Dim Errf As String
            ' Only the search text is written to the log; the user id and flag are not recorded.
            Errf = "search_text=" & search_text
            Call WriteLog_WithRef(ReqNo, ex.Message, ex.Source, CDate(Date.Now.ToString), "ktrack_voice_search", Errf)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Returns notification data for one investor within one fund. The fund is sent as a parameter
    ''' here and is not used to choose the database as it is in Ktrack_TrackTransactionDetails.
    ''' </summary>
    Public Function ktrack_notificationdata(ByVal ReqNo As String, ByVal fund As String, ByVal ihno As String) As DataSet
        Try
            Dim ed As New EncodingDecoding
            Dim ds As New DataSet
            Dim com As New SqlCommand
            Dim webConStr As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim conStr As SqlConnection = New SqlConnection(TamperProofStringDecode(webConStr, "KBCONSTR"))
            Dim da As New SqlDataAdapter("Ktrack_Notificationdata", conStr)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Fund is limited to 10 characters and ihno to 20 here, wider than the 15 used for
            ' ihno in the transaction lookup.
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 10).Value = fund
            da.SelectCommand.Parameters.Add("@ihno", SqlDbType.VarChar, 20).Value = ihno
            da.SelectCommand.CommandTimeout = 1000

            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds


        Catch ex As Exception
            Dim Errf As String
            Errf = "Fund=" & fund & ",@Ihno=" & ihno
            Call WriteLog_WithRef(ReqNo, ex.Message, ex.Source, CDate(Date.Now.ToString), "Ktrack_Notificationdata", Errf)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Looks up bank mandate records matching the ARN, PAN, bank account number and fund.
    ''' </summary>
    Public Function getBankManadateFunds(ByVal ReqNo As String, ByVal fund As String, ByVal arn As String, ByVal pan As String, ByVal bankacno As String) As DataSet
        Try
            Dim ed As New EncodingDecoding
            Dim ds As New DataSet
            Dim com As New SqlCommand
            Dim webConStr As String = System.Configuration.ConfigurationManager.AppSettings("KARVYMFS").ToString()
            Dim conStr As SqlConnection = New SqlConnection(TamperProofStringDecode(webConStr, "KBCONSTR"))
            Dim da As New SqlDataAdapter("Ktrack_GetBankManadate", conStr)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' The parameters are added in a different order from the function's arguments; binding
            ' is by name, so this has no effect on the call.
            da.SelectCommand.Parameters.Add("@ARN", SqlDbType.VarChar, 20).Value = arn
            da.SelectCommand.Parameters.Add("@Pan", SqlDbType.VarChar, 20).Value = pan
            ' Account numbers longer than 20 characters are truncated, which could match a
            ' different account sharing the same first 20 characters.
            da.SelectCommand.Parameters.Add("@BankAcno", SqlDbType.VarChar, 20).Value = bankacno
            da.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar, 10).Value = fund
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds


        Catch ex As Exception
            Dim Errf As String
            ' The full bank account number and PAN go into the log text exactly as received.
            Errf = "Fund=" & fund & ",@arn=" & arn & ",@Pan=" & pan & ",@BankAcno=" & bankacno
            Call WriteLog_WithRef(ReqNo, ex.Message, ex.Source, CDate(Date.Now.ToString), "Ktrack_GetBankManadate", Errf)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Saves bank correction details for a PAN, recording who entered them; as with the other save
    ''' call, the write happens inside Fill.
    ''' </summary>
    Public Function SaveNctBankCorrectionDetails(ByVal ReqNo As String, ByVal pan As String, ByVal bnk As String, ByVal InvDistFlag As String, ByVal entby As String) As DataSet
        Try
            Dim ed As New EncodingDecoding
            Dim ds As New DataSet
            Dim com As New SqlCommand
            Dim webConStr As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim conStr As SqlConnection = New SqlConnection(TamperProofStringDecode(webConStr, "KBCONSTR"))
            Dim da As New SqlDataAdapter("ktrack_nct_Savebankdetails", conStr)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' A PAN is sent as at most 10 characters, so longer input is cut to its first 10.
            da.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = pan
            da.SelectCommand.Parameters.Add("@bnk", SqlDbType.VarChar, 100).Value = bnk
            ' InvDistFlag is limited to one character here, although voice search allows two for a
            ' parameter of the same name.
            da.SelectCommand.Parameters.Add("@InvDistFlag", SqlDbType.VarChar, 1).Value = InvDistFlag
            da.SelectCommand.Parameters.Add("@entby", SqlDbType.VarChar, 100).Value = entby
            da.SelectCommand.CommandTimeout = 1000

            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            Dim Errf As String
            Errf = "Pan=" & pan & ",@bnk=" & bnk & ",@InvDistFlag=" & InvDistFlag & ",@entby=" & entby
            Call WriteLog_WithRef(ReqNo, ex.Message, ex.Source, CDate(Date.Now.ToString), "ktrack_nct_Savebankdetails", Errf)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Requests the ELSS statement for the given folio, PAN, dates and delivery options, using the
    ''' "mfdweb" setting rather than "mfdwebSecondary".
    ''' </summary>
    Public Function getElssReport(ByVal ReqNo As String, ByVal ReqBy As String, ByVal Fund As String, ByVal EmailId As String, ByVal Folio As String, ByVal Pan As String, ByVal Soapwd As String, ByVal SoaFlag As String, ByVal Broker As String, ByVal BrokerMail As String, ByVal UserId As String, ByVal LoginFlag As String, ByVal FromDate As String, ByVal ToDate As String, ByVal StmtFlag As String) As DataSet
        Try
            Dim ed As New EncodingDecoding
            Dim ds As New DataSet
            Dim com As New SqlCommand

            ' This is the only function here that reads "mfdweb"; changing that entry affects ELSS
            ' reports alone.
            Dim webConStr As String = System.Configuration.ConfigurationManager.AppSettings("mfdweb").ToString()
            Dim conStr As SqlConnection = New SqlConnection(TamperProofStringDecode(webConStr, "KBCONSTR"))
            Dim da As New SqlDataAdapter("ktrack_ELSS", conStr)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' The request source and both flags are capped at two characters, so callers must send
            ' short codes.
            da.SelectCommand.Parameters.Add("@i_reqby", SqlDbType.VarChar, 2).Value = ReqBy
            da.SelectCommand.Parameters.Add("@i_FUND", SqlDbType.VarChar, 10).Value = Fund
            da.SelectCommand.Parameters.Add("@i_Emailid", SqlDbType.VarChar, 120).Value = EmailId
            da.SelectCommand.Parameters.Add("@i_folio", SqlDbType.VarChar).Value = Folio
            da.SelectCommand.Parameters.Add("@i_pan", SqlDbType.VarChar, 10).Value = Pan
            ' The statement password is passed as plain text in a 20-character parameter; longer
            ' passwords are truncated before they are sent.
            da.SelectCommand.Parameters.Add("@i_soapwd", SqlDbType.VarChar, 20).Value = Soapwd
            da.SelectCommand.Parameters.Add("@i_soaflag", SqlDbType.VarChar, 2).Value = SoaFlag
            da.SelectCommand.Parameters.Add("@i_broker", SqlDbType.VarChar, 30).Value = Broker
            da.SelectCommand.Parameters.Add("@i_brokermail", SqlDbType.VarChar, 120).Value = BrokerMail
            da.SelectCommand.Parameters.Add("@i_Userid", SqlDbType.VarChar, 120).Value = UserId
            da.SelectCommand.Parameters.Add("@i_LogInFlag", SqlDbType.VarChar, 2).Value = LoginFlag
            ' The dates stay strings with no size limit and no conversion here, so their format
            ' must be one the procedure accepts.
            da.SelectCommand.Parameters.Add("@i_Fromdate", SqlDbType.VarChar).Value = FromDate
            da.SelectCommand.Parameters.Add("@I_ToDate", SqlDbType.VarChar).Value = ToDate
            da.SelectCommand.Parameters.Add("@stmt_flag", SqlDbType.VarChar, 15).Value = StmtFlag
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds


        Catch ex As Exception
            Dim Errf As String
            ' The statement password is written as **** so it never enters the log, while every
            ' other input is logged in full.
            Errf = "ReqBy=" & ReqBy & ",@Fund=" & Fund & ",@EmailId=" & EmailId & ",@Folio=" & Folio & ",@Pan=" & Pan & ",@Soapwd=****" & ",@SoaFlag=" & SoaFlag & ",@Broker=" & Broker & ",@Brokermail=" & BrokerMail & ",@UserId=" & UserId & ",@LoginFlag=" & LoginFlag & ",@FromDate=" & FromDate & ",@ToDate=" & ToDate & ",@StmtFlag=" & StmtFlag
            Call WriteLog_WithRef(ReqNo, ex.Message, ex.Source, CDate(Date.Now.ToString), "ktrack_ELSS", Errf)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function


End Class
