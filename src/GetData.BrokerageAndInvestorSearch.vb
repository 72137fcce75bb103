' Each method runs one stored procedure against a database chosen from application settings and
' returns the DataSet it fills, so callers never see a thrown exception. Every method decodes a
' connection string from AppSettings with TamperProofStringDecode and the fixed key argument
' "KBCONSTR", builds a SqlDataAdapter in stored-procedure mode, and calls Fill, which opens and
' closes the connection itself. Most methods then rename the result tables so callers find an
' information table "Dtinformation" first and the data table second. Failures are logged with the
' request number and inputs, and a code-100 DataSet from GetErrorcode is returned in place of
' results. InvestorSearch alone runs two queries, using the first to pick the database for the
' second.
Imports System.Data.SqlClient
Imports ValneTia.KTrackService
Imports System.Web.Script.Services
Imports System.Web.Services
Imports System.Configuration
Imports System.Security.Cryptography
Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.ServiceModel.Activation
Imports System.Web

Partial Public Class GetData
#Region "Get Brokerage Data"
    ''' <summary>
    ''' Runs the brokerage details procedure on the "mfdwebSecondary" database for a fund, requester
    ''' and agent. Reqno tags the log entry and the error message.
    ''' </summary>
    Public Function GetBrokerageDetails(ByVal Reqno As String, ByVal Fund As String, ByVal ReqBy As String, ByVal Agent As String) As DataSet
        Try
            Dim Cmd As New SqlClient.SqlCommand
            Dim Con As SqlConnection
            Dim Ds As DataSet
            Dim Da As SqlDataAdapter
            Dim obj_encoder As New EncodingDecoding
            Ds = New DataSet
            ' Assigns the class-level encodedConnection rather than a local, so the decoded
            ' setting stays on the instance after the call; GetMailBackRequestStatus writes the
            ' same field.
            encodedConnection = ConfigurationManager.AppSettings("mfdwebSecondary").ToString()
            Con = New SqlClient.SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Da = New SqlClient.SqlDataAdapter("KTrack_Smartservice_BROKDetailsV14", Con)
            Da.SelectCommand.CommandType = CommandType.StoredProcedure
            Da.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 150).Value = Fund
            Da.SelectCommand.Parameters.Add("@i_ReqBy", SqlDbType.VarChar, 150).Value = ReqBy
            Da.SelectCommand.Parameters.Add("@i_Agent", SqlDbType.VarChar, 150).Value = Agent
            ' CommandTimeout is in seconds, so 1000 allows a query to run for about 16.7 minutes
            ' before the adapter gives up and the catch block takes over.
            Da.SelectCommand.CommandTimeout = 1000
            Da.Fill(Ds)
            ' A second result set means the call returned data. The extra EncryptionFlag column
            ' tells the caller whether fields in the data table are encoded: "N" here, "Y" in
            ' GetMasterData_Newpurchase_All, where Login_MailID is encoded.
            If Ds.Tables.Count > 1 Then
                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(0).Columns.Add("EncryptionFlag", GetType(String))
                ' Only the first row is flagged. If the information table has no rows, Rows(0)
                ' throws, and the caller gets the error DataSet instead of results.
                Ds.Tables(0).Rows(0)("EncryptionFlag") = "N"
                Ds.Tables(1).TableName = "DtData"
            Else
                ' With one result set, only the information table is named. If Fill returned no
                ' tables at all, Tables(0) throws and the error path runs.
                Ds.Tables(0).TableName = "Dtinformation"
            End If
            Return Ds
        Catch ex As Exception
            ' The inputs are joined with no separators. Fund "A", ReqBy "U1" and Agent "X" log as
            ' "@i_Fund=A@i_ReqBy=U1@i_Agent=X".
            Dim str_KARVYMFS As String = "@i_Fund=" & Fund & "@i_ReqBy=" & ReqBy & "@i_Agent=" & Agent
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, System.DateTime.Now.ToString(), "GetBrokerageDetails", str_KARVYMFS)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        Finally

        End Try
    End Function
#End Region
#Region "Get MailBack Request Log Data"
    ''' <summary>
    ''' Reads the mail-back request log from the "mfdweb" database for a user from a given date. It
    ''' uses the same table naming and EncryptionFlag "N" marking as GetBrokerageDetails.
    ''' </summary>
    Public Function GetMailBackRequestStatus(ByVal Reqno As String, ByVal iUserId As String, ByVal iAgent As String, ByVal iFromDate As String) As DataSet
        Try
            Dim Cmd As New SqlClient.SqlCommand
            Dim Con As SqlConnection
            Dim Ds As DataSet
            Dim Da As SqlDataAdapter
            Dim obj_encoder As New EncodingDecoding
            Ds = New DataSet
            encodedConnection = ConfigurationManager.AppSettings("mfdweb").ToString()
            Con = New SqlClient.SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Da = New SqlClient.SqlDataAdapter("ValneTia__MobileRepLogVer13", Con)
            Da.SelectCommand.CommandType = CommandType.StoredProcedure
            Da.SelectCommand.Parameters.Add("@Uid", SqlDbType.VarChar, 150).Value = iUserId
            ' The from-date goes through as text with no parsing here, so the stored procedure
            ' alone decides which date formats it accepts.
            Da.SelectCommand.Parameters.Add("@iFromDate", SqlDbType.VarChar, 150).Value = iFromDate
            Da.SelectCommand.CommandTimeout = 1000
            Da.Fill(Ds)
            If Ds.Tables.Count > 1 Then
                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(0).Columns.Add("EncryptionFlag", GetType(String))
                Ds.Tables(0).Rows(0)("EncryptionFlag") = "N"
                Ds.Tables(1).TableName = "DtData"
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If
            Return Ds
        Catch ex As Exception
            Dim str_KARVYMFS As String = "@Uid=" & iUserId & "@i_Agent=" & iAgent & "@iFromDate=" & iFromDate
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, System.DateTime.Now.ToString(), "GetMailBackRequestStatus", str_KARVYMFS)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        Finally

        End Try
    End Function
#End Region
#Region "Notification for Distributor"
    ''' <summary>
    ''' Sends a serial number and a flag value to the distributor notification procedure on the
    ''' "kbolt" database. Fill runs the procedure and keeps whatever result sets it returns.
    ''' </summary>
    Public Function fngetnotificationFlag_update_dist(ByVal Reqno As String, ByVal SlNo As String, ByVal Flag As String) As DataSet
        Try
            Dim Cmd As New SqlClient.SqlCommand
            Dim Con As SqlConnection
            Dim Ds As DataSet
            Dim Da As SqlDataAdapter
            Dim obj_encoder As New EncodingDecoding
            Ds = New DataSet
            ' Uses a local variable for the setting, unlike the shared encodedConnection field in
            ' the first two methods.
            Dim str_server As String = ConfigurationManager.AppSettings("kbolt").ToString()
            Con = New SqlClient.SqlConnection(TamperProofStringDecode(str_server, "KBCONSTR"))
            Da = New SqlClient.SqlDataAdapter("ktrack_notificationflag_update_Distributor", Con)
            Da.SelectCommand.CommandType = CommandType.StoredProcedure
            Da.SelectCommand.Parameters.Add("@slno", SqlDbType.VarChar, 50).Value = SlNo
            Da.SelectCommand.Parameters.Add("@flag", SqlDbType.VarChar, 50).Value = Flag
            Da.SelectCommand.CommandTimeout = 1000
            Da.Fill(Ds)

            ' The second table is named "Dtdata" here but "DtData" elsewhere. DataSet lookups by
            ' name fall back to a case-insensitive match, so either spelling finds it when no
            ' other table differs only by case.
            If Ds.Tables.Count > 1 Then
                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "Dtdata"
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If
            Return Ds
        Catch ex As Exception
            Dim sinputparameters As String = "@slno=" & SlNo & "@flag=" & Flag
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, System.DateTime.Now.ToString(), "ktrack_notificationflag_update_Distributor", sinputparameters)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        Finally

        End Try
    End Function
#End Region
#Region "Get transaction Status detail"
    ''' <summary>
    ''' Fetches a transaction's status from the "kbolt" database by its number and applies the same
    ''' two-table naming.
    ''' </summary>
    Public Function fngetTrnxStatus(ByVal Reqno As String, ByVal IhNo As String) As DataSet
        Try
            Dim Cmd As New SqlClient.SqlCommand
            Dim Con As SqlConnection
            Dim Ds As DataSet
            Dim Da As SqlDataAdapter
            Dim obj_encoder As New EncodingDecoding
            Ds = New DataSet
            Dim str_server As String = ConfigurationManager.AppSettings("kbolt").ToString()
            Con = New SqlClient.SqlConnection(TamperProofStringDecode(str_server, "KBCONSTR"))
            Da = New SqlClient.SqlDataAdapter("ktrack_gettransactionstatus", Con)
            Da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Trim removes stray spaces, so " 123 " is sent as "123". A Nothing IhNo throws here,
            ' and that throw lands in the catch block.
            Da.SelectCommand.Parameters.Add("@ihno", SqlDbType.VarChar, 50).Value = IhNo.Trim()
            Da.SelectCommand.CommandTimeout = 1000
            Da.Fill(Ds)

            If Ds.Tables.Count > 1 Then
                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "Dtdata"
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If
            Return Ds
        Catch ex As Exception
            Dim sinputparameters As String = "@ihno=" & IhNo
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, System.DateTime.Now.ToString(), "ktrack_gettransactionstatus", sinputparameters)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        Finally

        End Try
    End Function
#End Region

#Region "EXIT LOAD CALC"
    ''' <summary>
    ''' Calls the exit-load calculator for one account and transaction. Units, amount and date are
    ''' passed as text for the procedure to interpret.
    ''' </summary>
    Public Function exitLoadCalc_allfund(ByVal Reqno As String, ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As String, ByVal Units As String, ByVal Amount As String, ByVal Trdt As String, ByVal Trtype As String) As DataSet
        Try
            Dim Cmd As New SqlClient.SqlCommand
            Dim Con As SqlConnection
            Dim Ds As DataSet
            Dim Da As SqlDataAdapter
            Dim obj_encoder As New EncodingDecoding
            ' In Visual Basic, Nothing = "" is True for strings, so both an empty and a missing
            ' Units value are sent as "0".
            Dim iunits As String = If(Units = "", "0", Units)
            Ds = New DataSet
            ' The fund code itself is the settings key, so every fund needs its own AppSettings
            ' entry. For an unknown key, AppSettings returns Nothing, ToString throws, and the
            ' error DataSet is returned.
            Dim str_server As String = ConfigurationManager.AppSettings(Fund).ToString()
            Con = New SqlClient.SqlConnection(TamperProofStringDecode(str_server, "KBCONSTR"))
            Da = New SqlClient.SqlDataAdapter("ktrack_ExitLoadCalculator_v17", Con)
            Da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' SqlClient cuts input values longer than a parameter's Size. A scheme "ABC" reaches
            ' the procedure as "AB". Parameters without a size take their length from the value.
            Da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 5).Value = Fund
            Da.SelectCommand.Parameters.Add("@scheme", SqlDbType.VarChar, 2).Value = Scheme
            Da.SelectCommand.Parameters.Add("@plan", SqlDbType.VarChar, 2).Value = Plan
            Da.SelectCommand.Parameters.Add("@acno", SqlDbType.VarChar).Value = Acno
            Da.SelectCommand.Parameters.Add("@units", SqlDbType.VarChar).Value = iunits
            Da.SelectCommand.Parameters.Add("@Amount", SqlDbType.VarChar).Value = Amount
            Da.SelectCommand.Parameters.Add("@trdt", SqlDbType.VarChar).Value = Trdt
            Da.SelectCommand.Parameters.Add("@ttrtype", SqlDbType.VarChar, 10).Value = Trtype
            Da.SelectCommand.CommandTimeout = 1000
            Da.Fill(Ds)

            If Ds.Tables.Count > 1 Then
                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "Dtdata"
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If

            Return Ds
        Catch ex As Exception
            Dim str_KARVYMFS As String
            ' Only the account and fund are logged. The other calculator inputs do not appear in
            ' the log text.
            str_KARVYMFS = ("@Acno=" & Acno & "@Fund=" & Fund)
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, System.DateTime.Now.ToString(), "ktrack_gaurdianPan", str_KARVYMFS)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        Finally

        End Try
    End Function

#End Region

#Region "New Purchase transaction"
    ''' <summary>
    ''' Loads master data for the new-purchase flow from the "KBOLT" database, filtered by option,
    ''' fund, scheme type and plan mode.
    ''' </summary>
    Public Function GetMasterData_Newpurchase_All(ByVal Reqno As String, ByVal opt As String, ByVal fund As String, ByVal schemetype As String, ByVal plntype As String) As DataSet
        Try
            Dim Cmd As New SqlClient.SqlCommand
            Dim Con As SqlConnection
            Dim Ds As DataSet
            Dim Da As SqlDataAdapter
            Dim obj_encoder As New EncodingDecoding
            Ds = New DataSet
            Dim str_server As String = ""
            str_server = ConfigurationManager.AppSettings("KBOLT").ToString()
            Con = New SqlClient.SqlConnection(TamperProofStringDecode(str_server, "KBCONSTR"))
            Da = New SqlClient.SqlDataAdapter("ktrack_new_purchase_registration_masters_V17", Con)
            Da.SelectCommand.CommandType = CommandType.StoredProcedure
            Da.SelectCommand.Parameters.Add("@option", SqlDbType.VarChar, 150).Value = opt
            Da.SelectCommand.Parameters.Add("@FUND", SqlDbType.VarChar, 150).Value = fund
            Da.SelectCommand.Parameters.Add("@Asset_Scheme_Type", SqlDbType.VarChar, 150).Value = schemetype
            Da.SelectCommand.Parameters.Add("@PlnMode", SqlDbType.VarChar, 150).Value = plntype
            ' This timeout is 600 seconds, ten minutes, shorter than the 1000 used by most methods
            ' here.
            Da.SelectCommand.CommandTimeout = 600
            Da.Fill(Ds)
            ' When data comes back, the information table is marked "Y" because a field of the
            ' data table is encoded before return.
            If Ds.Tables.Count > 1 Then
                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(0).Columns.Add("EncryptionFlag", GetType(String))
                Ds.Tables(0).Rows(0)("EncryptionFlag") = "Y"
                Ds.Tables(1).TableName = "DtData"
                ' Only the first data row's Login_MailID is replaced with the output of
                ' EncodingDecoding.Encode. If the column is absent or the table has no rows, this
                ' line throws and the caller gets the error DataSet.
                Ds.Tables(1).Rows(0)("Login_MailID") = obj_encoder.Encode(Ds.Tables(1).Rows(0)("Login_MailID").ToString())
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If
            Return Ds
        Catch ex As Exception
            ' The logged input is opt and fund run together, so "A" and "B" are recorded as "AB".
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, System.DateTime.Now.ToString(), "ktrack_new_purchase_registration_masters_V17", opt + fund)
            Return GetErrorcode(100, Reqno & "  Error occured while processing the Request")
        Finally

        End Try
    End Function
#End Region

#Region "Nav Graph"
    ''' <summary>
    ''' Returns NAV graph data from the "mfdweb" database for a fund, scheme and flag. It takes no
    ''' request number and does not rename tables, so callers see Fill's default names "Table",
    ''' "Table1" and so on.
    ''' </summary>
    Public Function fnGetNavGraph_Karvymfs(ByVal Fund As String, ByVal scheme As String, ByVal flag As String) As DataSet
        Try
            Dim Cmd As New SqlClient.SqlCommand
            Dim Con As SqlConnection
            Dim Ds As DataSet
            Dim Da As SqlDataAdapter
            Dim obj_encoder As New EncodingDecoding
            Ds = New DataSet
            Dim str_server As String = ConfigurationManager.AppSettings("mfdweb").ToString()
            Con = New SqlClient.SqlConnection(TamperProofStringDecode(str_server, "KBCONSTR"))
            Da = New SqlClient.SqlDataAdapter("ktrack_navgraph_V17", Con)
            Da.SelectCommand.CommandType = CommandType.StoredProcedure
            Da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 20).Value = Fund
            Da.SelectCommand.Parameters.Add("@scheme", SqlDbType.VarChar, 500).Value = scheme
            Da.SelectCommand.Parameters.Add("@flag", SqlDbType.VarChar, 10).Value = flag
            Da.SelectCommand.CommandTimeout = 1000
            Da.Fill(Ds)

            Return Ds
        Catch ex As Exception
            ' Uses WriteLog, which takes no request reference. The logged input is the fund and
            ' the scheme, each followed by a comma.
            WriteLog(ex.Message, ex.Source, System.DateTime.Now.ToString(), "ktrack_navgraph", Fund & "," & scheme & ",")
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try
    End Function
#End Region
#Region "Parent PAN"
    ''' <summary>
    ''' Looks up the guardian PAN for an account in the "KARVYMFS" database, keyed by account number
    ''' and fund.
    ''' </summary>
    Public Function fngetGuardianPan(ByVal Reqno As String, ByVal Fund As String, ByVal Acno As String) As DataSet
        Try
            Dim Cmd As New SqlClient.SqlCommand
            Dim Con As SqlConnection
            Dim Ds As DataSet
            Dim Da As SqlDataAdapter
            Dim obj_encoder As New EncodingDecoding
            Ds = New DataSet
            Dim str_server As String = ConfigurationManager.AppSettings("KARVYMFS").ToString()
            Con = New SqlClient.SqlConnection(TamperProofStringDecode(str_server, "KBCONSTR"))
            Da = New SqlClient.SqlDataAdapter("ktrack_gaurdianPan", Con)
            Da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' The account is sent as an integer. Non-numeric text throws FormatException, and a
            ' value beyond Int32 throws OverflowException; both go to the error path.
            ' Convert.ToInt32 turns a Nothing string into 0.
            Da.SelectCommand.Parameters.Add("@Acno", SqlDbType.Int).Value = Convert.ToInt32(Acno)
            ' Fund codes longer than six characters are cut to six when sent.
            Da.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar, 6).Value = Fund
            Da.SelectCommand.CommandTimeout = 1000
            Da.Fill(Ds)

            If Ds.Tables.Count > 1 Then
                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "Dtdata"
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If
            Return Ds
        Catch ex As Exception
            Dim str_KARVYMFS As String = "@Acno=" & Acno & "@Fund=" & Fund
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, System.DateTime.Now.ToString(), "ktrack_gaurdianPan", str_KARVYMFS)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        Finally

        End Try
    End Function
#End Region

#Region "Investor Search"
    ''' <summary>
    ''' Searches investors by name, folio, PAN, mobile or email for a user and agent. Invdistflag
    ''' decides which procedure runs and on which database.
    ''' </summary>
    Public Function InvestorSearch(ByVal Reqno As String, ByVal Fund As String, ByVal Name As String, ByVal Folio As String, ByVal Pan As String, ByVal Mobile As String, ByVal Email As String, ByVal Uid As String, ByVal Agent As String, ByVal customfund As String, ByVal Invdistflag As String) As DataSet
        Try
            Dim Cmd As New SqlClient.SqlCommand
            Dim Con As SqlConnection
            Dim con_mfd As SqlConnection
            Dim Ds As DataSet
            Dim Da As SqlDataAdapter
            Dim Da_MFD As SqlDataAdapter
            Dim ds_mfd As DataSet
            Dim obj_encoder As New EncodingDecoding
            Ds = New DataSet
            ds_mfd = New DataSet
            Dim str_server As String = ""
            ' ToUpper makes the check case-insensitive, so "g" and "G" both take this route. This
            ' route uses a separate procedure that also takes the fund. A Nothing Invdistflag
            ' throws and is caught.
            If Invdistflag.ToUpper = "G" Then
                str_server = ConfigurationManager.AppSettings("KARVYMFS").ToString()
                Con = New SqlClient.SqlConnection(TamperProofStringDecode(str_server, "KBCONSTR"))
                Da = New SqlClient.SqlDataAdapter("ktrack_distributor_namesearch_kboltgo", Con)
                Da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 100).Value = Fund
            Else
                ' Any other flag first asks the "MFDWEB" database about the agent. The ifa_flag in
                ' the first row of that answer picks the database for the search.
                Dim str_server_mfd As String = ConfigurationManager.AppSettings("MFDWEB").ToString()
                con_mfd = New SqlClient.SqlConnection(TamperProofStringDecode(str_server_mfd, "KBCONSTR"))
                Da_MFD = New SqlClient.SqlDataAdapter("ktrack_agent_ind_nonind", con_mfd)
                Da_MFD.SelectCommand.CommandType = CommandType.StoredProcedure
                Da_MFD.SelectCommand.Parameters.Add("@Rec1", SqlDbType.VarChar, 100).Value = Agent
                Da_MFD.SelectCommand.CommandTimeout = 1000
                Da_MFD.Fill(ds_mfd)
                If ds_mfd.Tables.Count >= 0 Then
                    ' Only "Y", which selects "KARVYMFS", and "N", which selects "MFDWEB", set
                    ' str_server. Any other value, or a missing column, leaves str_server as it
                    ' was initialised. If the lookup returns no tables or no rows, Tables(0) or
                    ' Rows(0) throws and the error path runs.
                    If ds_mfd.Tables(0).Columns.Contains("ifa_flag") Then
                        If ds_mfd.Tables(0).Rows(0)("ifa_flag") = "Y" Then
                            str_server = ConfigurationManager.AppSettings("KARVYMFS").ToString()
                        ElseIf ds_mfd.Tables(0).Rows(0)("ifa_flag") = "N" Then
                            str_server = ConfigurationManager.AppSettings("MFDWEB").ToString()
                        End If
                    End If
                End If
                ' Both databases run the same search procedure. Only the connection differs
                ' between the "Y" and "N" cases.
                Con = New SqlClient.SqlConnection(TamperProofStringDecode(str_server, "KBCONSTR"))
                Da = New SqlClient.SqlDataAdapter("ktrack_distributor_namesearch", Con)
            End If
            ' This setup is shared by both routes. Stored-procedure parameters bind by name, so
            ' the @fund added earlier in the "G" route can come before these without changing how
            ' values match.
            Da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Sizes cap each field as sent. A PAN longer than 15 characters or a folio longer than
            ' 30 is cut to that length.
            Da.SelectCommand.Parameters.Add("@Name", SqlDbType.VarChar, 100).Value = Name
            Da.SelectCommand.Parameters.Add("@Folio", SqlDbType.VarChar, 30).Value = Folio
            Da.SelectCommand.Parameters.Add("@Pan", SqlDbType.VarChar, 15).Value = Pan
            Da.SelectCommand.Parameters.Add("@Mobile", SqlDbType.VarChar, 20).Value = Mobile
            Da.SelectCommand.Parameters.Add("@Email", SqlDbType.VarChar, 120).Value = Email
            Da.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar, 100).Value = Uid
            Da.SelectCommand.Parameters.Add("@agent", SqlDbType.VarChar, 100).Value = Agent
            Da.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = customfund
            Da.SelectCommand.CommandTimeout = 1000
            Da.Fill(Ds)
            If Ds.Tables.Count > 1 Then
                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "Dtdata"
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If
            Return Ds
        Catch ex As Exception
            ' The log records the search fields but not the user, agent or fund inputs.
            Dim str_KARVYMFS As String = "@Name=" & Name & "@Folio=" & Folio & "@Pan=" & Pan & "@Mobile=" & Mobile & "@Email=" & Email
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, System.DateTime.Now.ToString(), "ktrack_distributor_namesearch", str_KARVYMFS)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        Finally

        End Try
    End Function
#End Region

#Region "Email Associate "
    ''' <summary>
    ''' Runs the email-association procedure on the "KARVYMFS" database for a user and mail address,
    ''' with a 600-second timeout.
    ''' </summary>
    Public Function fnEmailAssociate(ByVal Reqno As String, ByVal Userid As String, ByVal email As String) As DataSet
        Try
            Dim Cmd As New SqlClient.SqlCommand
            Dim Con As SqlConnection
            Dim Ds As New DataSet
            Dim Da As SqlDataAdapter
            Dim str_server As String = ConfigurationManager.AppSettings("KARVYMFS").ToString()
            Con = New SqlClient.SqlConnection(TamperProofStringDecode(str_server, "KBCONSTR"))
            Da = New SqlClient.SqlDataAdapter("KTRACK_user_migration_case3", Con)
            Da.SelectCommand.Parameters.Add("@i_mailid", SqlDbType.VarChar, 50).Value = email
            Da.SelectCommand.Parameters.Add("@i_UserID", SqlDbType.VarChar, 50).Value = Userid
            ' Setting CommandType after adding parameters works, because the type only matters
            ' when Fill runs the command.
            Da.SelectCommand.CommandType = CommandType.StoredProcedure
            Da.SelectCommand.CommandTimeout = 600
            Da.Fill(Ds)

            If Ds.Tables.Count > 1 Then
                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "DtData"
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If

            Return Ds
        Catch ex As Exception
            Dim str_input As String = "@uid=" & Userid & ",@email=" & email
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, System.DateTime.Now.ToString(), "KTRACK_EmailAssociate", str_input)
            ' This method's error message starts with "Error Code" and the request number, a
            ' different format from the other methods.
            Return GetErrorcode(100, "Error Code " & Reqno & " : Error occured while processing the Request")
        Finally

        End Try
    End Function
#End Region
#Region "SMS Master Data"
    ''' <summary>
    ''' Logs an SMS for a fund and mobile number through a procedure on the "MFDWEB" database, after
    ''' appending a fixed sign-off to the text.
    ''' </summary>
    Public Function KTrack_SendSMSMessage(ByVal Reqno As String, ByVal Fund As String, ByVal MobileNo As String, ByVal Msg As String) As DataSet
        Try
            Dim Cmd As New SqlClient.SqlCommand
            Dim Con As SqlConnection
            Dim Ds As DataSet
            Dim Da As SqlDataAdapter
            Dim obj_encoder As New EncodingDecoding
            Ds = New DataSet
            Dim str_server As String = ConfigurationManager.AppSettings("MFDWEB").ToString()
            Con = New SqlClient.SqlConnection(TamperProofStringDecode(str_server, "KBCONSTR"))
            Da = New SqlClient.SqlDataAdapter("KTrack_Mob_InsertSMSLog_v17_karvymfs", Con)
            Da.SelectCommand.CommandType = CommandType.StoredProcedure
            Da.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 150).Value = Fund
            Da.SelectCommand.Parameters.Add("@i_MobileNo", SqlDbType.VarChar, 150).Value = MobileNo
            ' The 15-character suffix counts toward the 150-character limit. A message of up to
            ' 135 characters keeps the full suffix, and longer text is cut at 150.
            Da.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 150).Value = Msg & " - NorvaNix MFS"
            Da.SelectCommand.CommandTimeout = 1000
            Da.Fill(Ds)
            If Ds.Tables.Count > 1 Then
                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "DtData"
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If
            Return Ds
        Catch ex As Exception
            ' The log records the message without the appended suffix.
            Dim strinputJson As String = "@i_Fund=" & Fund & "@i_MobileNo=" & MobileNo & "@i_Msg=" & Msg
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, System.DateTime.Now.ToString(), "KTrack_Mob_InsertSMSLog_v17_karvymfs", strinputJson)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        Finally
        End Try
    End Function
#End Region

End Class
