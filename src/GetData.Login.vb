' Authenticates mobile-app users, looks up bank details by IFSC code, and handles
' forgotten-username requests, each by calling one stored procedure through a SqlDataAdapter and
' returning the filled DataSet. Each method decodes a connection string from an app setting with
' TamperProofStringDecode, binds its arguments as typed VarChar parameters, fills a DataSet, and
' renames the result tables to "Dtinformation" and, if present, "DtData" for the caller. A second
' result table is taken as the sign of success, and only then is the first table's single row
' given an EncryptionFlag. Any exception is logged with WriteLog and replaced by the DataSet from
' GetErrorcode(100, ...), so callers always get a DataSet back and never an exception.
Imports System.Data
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.Data.OleDb
Imports System.Web
Imports Microsoft.Reporting.WebForms
Imports ValneTia.GetData.DemoResponse
Partial Public Class GetData

    ''' <summary>
    ''' Checks the credentials and device details against the authentication procedure and returns
    ''' its result sets: status information in table 0 and, when present, user data in table 1.
    ''' </summary>
    Public Function GetUserData_New(ByVal UserName As String, ByVal Password As String, ByVal i_ReqBy As String, ByVal Imei As String, ByVal OS As String, ByVal LoginMode As String) As DataSet
        Try
            Dim con As SqlConnection
            Dim sqlda As SqlDataAdapter
            Dim dtset As DataSet
            Dim EncodeDecode As EncodingDecoding
            EncodeDecode = New EncodingDecoding
            dtset = New DataSet
            Dim command As SqlCommand
            command = New SqlCommand
            Dim connectionString As String = ""
            ' The request source picks the database; the comparison ignores case, so "i" and "I"
            ' both select the first setting and any other value selects the second. A Nothing
            ' i_ReqBy throws here and ends in the Catch block.
            If i_ReqBy.ToUpper = "I" Then
                connectionString = System.Configuration.ConfigurationManager.AppSettings.Item("KARVYMFS").ToString()
            Else
                connectionString = System.Configuration.ConfigurationManager.AppSettings.Item("mfdweb").ToString()
            End If

            ' Fill opens the connection itself and closes it again when it finishes, so no
            ' explicit Open or Close is needed.
            con = New SqlConnection(TamperProofStringDecode(connectionString, "KBCONSTR"))
            sqlda = New SqlDataAdapter("ValneTia_AuthenticateUserVer14_V17", con)
            sqlda.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Values longer than each parameter's declared size are cut to that size when sent, so
            ' @i_ReqBy carries only one character.
            sqlda.SelectCommand.Parameters.Add("@i_UserID", SqlDbType.VarChar, 120).Value = UserName
            sqlda.SelectCommand.Parameters.Add("@i_Password", SqlDbType.VarChar, 50).Value = Password
            sqlda.SelectCommand.Parameters.Add("@i_ReqBy", SqlDbType.VarChar, 1).Value = i_ReqBy
            sqlda.SelectCommand.Parameters.Add("@i_IMEI", SqlDbType.VarChar, 150).Value = Imei
            sqlda.SelectCommand.Parameters.Add("@i_OS", SqlDbType.VarChar, 100).Value = OS
            sqlda.SelectCommand.Parameters.Add("@i_LoginMode", SqlDbType.VarChar, 100).Value = LoginMode
            ' Allows the procedure up to 600 seconds, ten minutes, before the call times out.
            sqlda.SelectCommand.CommandTimeout = 600
            sqlda.Fill(dtset)
            ' Fill names the result tables "Table", "Table1" and so on. Two or more tables are
            ' treated as success: table 0 gets a new EncryptionFlag column set to "Y" on its first
            ' row. If table 0 has no rows, Rows(0) throws and the error DataSet is returned.
            If dtset.Tables.Count > 1 Then
                dtset.Tables(0).TableName = "Dtinformation"
                dtset.Tables(0).Columns.Add("EncryptionFlag", GetType(System.String))
                dtset.Tables(0).Rows(0).Item("EncryptionFlag") = "Y"
                dtset.Tables(1).TableName = "DtData"
            Else
                ' With one table, only the name changes and no EncryptionFlag column is added. If
                ' Fill returned no tables at all, Tables(0) throws and the Catch block runs.
                dtset.Tables(0).TableName = "Dtinformation"
            End If
            Return dtset
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, CDate(DateTime.Now.ToString()), "GetUserData_New", UserName & i_ReqBy)
            ' The caller receives error code 100 in place of the procedure's output. The exception
            ' details go only to the log.
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Same flow as GetUserData_New but against a separate authentication procedure that also takes
    ''' a push token, app version and custom fund code.
    ''' </summary>
    Public Function GetUserData_New_V17(ByVal UserName As String, ByVal Password As String, ByVal i_ReqBy As String, ByVal Imei As String, ByVal OS As String, ByVal LoginMode As String, ByVal token As String, ByVal APKVer As String, ByVal customfund As String) As DataSet
        Try
            Dim con As SqlConnection
            Dim sqlda As SqlDataAdapter
            Dim dtset As DataSet
            Dim EncodeDecode As EncodingDecoding
            EncodeDecode = New EncodingDecoding
            dtset = New DataSet
            Dim command As SqlCommand
            command = New SqlCommand
            Dim connectionString As String = ""
            ' Unlike GetUserData_New, i_ReqBy does not choose the database here; it is only passed
            ' through as a parameter.
            connectionString = System.Configuration.ConfigurationManager.AppSettings.Item("KARVYMFS").ToString()
            con = New SqlConnection(TamperProofStringDecode(connectionString, "KBCONSTR"))
            sqlda = New SqlDataAdapter("ValneTia_AuthenticateUser_v17", con)
            sqlda.SelectCommand.CommandType = CommandType.StoredProcedure
            sqlda.SelectCommand.Parameters.Add("@i_UserID", SqlDbType.VarChar, 120).Value = UserName
            sqlda.SelectCommand.Parameters.Add("@i_Password", SqlDbType.VarChar, 50).Value = Password
            sqlda.SelectCommand.Parameters.Add("@i_ReqBy", SqlDbType.VarChar, 1).Value = i_ReqBy
            sqlda.SelectCommand.Parameters.Add("@i_IMEI", SqlDbType.VarChar, 150).Value = Imei
            sqlda.SelectCommand.Parameters.Add("@i_OS", SqlDbType.VarChar, 100).Value = OS
            sqlda.SelectCommand.Parameters.Add("@i_LoginMode", SqlDbType.VarChar, 100).Value = LoginMode
            sqlda.SelectCommand.Parameters.Add("@i_token", SqlDbType.VarChar, 5000).Value = token
            sqlda.SelectCommand.Parameters.Add("@i_apkver", SqlDbType.VarChar, 500).Value = APKVer
            sqlda.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = customfund
            sqlda.SelectCommand.CommandTimeout = 600
            sqlda.Fill(dtset)
            If dtset.Tables.Count > 1 Then
                dtset.Tables(0).TableName = "Dtinformation"
                dtset.Tables(0).Columns.Add("EncryptionFlag", GetType(System.String))
                dtset.Tables(0).Rows(0).Item("EncryptionFlag") = "Y"
                dtset.Tables(1).TableName = "DtData"
            Else
                dtset.Tables(0).TableName = "Dtinformation"
            End If
            Return dtset
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, CDate(DateTime.Now.ToString()), "GetUserData_New", UserName & i_ReqBy)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Calls the same procedure with the same parameters as GetUserData_New. The only difference is
    ''' the extra handling of the Login_MailID column on success.
    ''' </summary>
    Public Function GetUserData_New_Facebook(ByVal UserName As String, ByVal Password As String, ByVal i_ReqBy As String, ByVal Imei As String, ByVal OS As String, ByVal LoginMode As String) As DataSet
        Try
            Dim con As SqlConnection
            Dim sqlda As SqlDataAdapter
            Dim dtset As DataSet
            Dim EncodeDecode As EncodingDecoding
            EncodeDecode = New EncodingDecoding
            dtset = New DataSet
            Dim command As SqlCommand
            command = New SqlCommand
            Dim connectionString As String = ""
            If i_ReqBy.ToUpper = "I" Then
                connectionString = System.Configuration.ConfigurationManager.AppSettings.Item("KARVYMFS").ToString()
            Else
                connectionString = System.Configuration.ConfigurationManager.AppSettings.Item("mfdweb").ToString()
            End If

            con = New SqlConnection(TamperProofStringDecode(connectionString, "KBCONSTR"))
            sqlda = New SqlDataAdapter("ValneTia_AuthenticateUserVer14_V17", con)
            sqlda.SelectCommand.CommandType = CommandType.StoredProcedure
            sqlda.SelectCommand.Parameters.Add("@i_UserID", SqlDbType.VarChar, 120).Value = UserName
            sqlda.SelectCommand.Parameters.Add("@i_Password", SqlDbType.VarChar, 50).Value = Password
            sqlda.SelectCommand.Parameters.Add("@i_ReqBy", SqlDbType.VarChar, 1).Value = i_ReqBy
            sqlda.SelectCommand.Parameters.Add("@i_IMEI", SqlDbType.VarChar, 150).Value = Imei
            sqlda.SelectCommand.Parameters.Add("@i_OS", SqlDbType.VarChar, 100).Value = OS
            sqlda.SelectCommand.Parameters.Add("@i_LoginMode", SqlDbType.VarChar, 100).Value = LoginMode
            sqlda.SelectCommand.CommandTimeout = 600
            sqlda.Fill(dtset)
            If dtset.Tables.Count > 1 Then
                dtset.Tables(0).TableName = "Dtinformation"
                dtset.Tables(0).Columns.Add("EncryptionFlag", GetType(System.String))
                dtset.Tables(0).Rows(0).Item("EncryptionFlag") = "Y"
                dtset.Tables(1).TableName = "DtData"
                ' Writing back the value's ToString stores a string, so a DBNull mail ID becomes
                ' an empty string. If table 1 lacks the column or has no rows, this throws and the
                ' error DataSet is returned.
                dtset.Tables(1).Rows(0).Item("Login_MailID") = dtset.Tables(1).Rows(0).Item("Login_MailID").ToString()
            Else
                dtset.Tables(0).TableName = "Dtinformation"
            End If
            Return dtset
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, CDate(DateTime.Now.ToString()), "GetUserData_New", UserName & i_ReqBy)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Looks up bank branch details from an IFSC code plus optional name, city and branch filters,
    ''' using the same result-shaping rules as the login methods.
    ''' </summary>
    Public Function GetBankdetByIFSC(ByVal IFSC As String, ByVal BankName As String, ByVal BankCity As String, ByVal BankBranch As String) As DataSet
        Try
            Dim con As SqlConnection
            Dim sqlda As SqlDataAdapter
            Dim dtset As DataSet
            Dim EncodeDecode As EncodingDecoding
            EncodeDecode = New EncodingDecoding
            dtset = New DataSet
            Dim command As SqlCommand
            command = New SqlCommand
            Dim connectionString As String = ""
            ' Uses its own app setting, decoded with the same "KBCONSTR" key as the other methods.
            connectionString = System.Configuration.ConfigurationManager.AppSettings.Item("KBOLT").ToString()
            con = New SqlConnection(TamperProofStringDecode(connectionString, "KBCONSTR"))
            sqlda = New SqlDataAdapter("KTrack_GETBANKDetailsbyIFSC_V17", con)
            sqlda.SelectCommand.CommandType = CommandType.StoredProcedure
            sqlda.SelectCommand.Parameters.Add("@IFSC", SqlDbType.VarChar, 30).Value = IFSC
            sqlda.SelectCommand.Parameters.Add("@bankname", SqlDbType.VarChar, 150).Value = BankName
            sqlda.SelectCommand.Parameters.Add("@bankcity", SqlDbType.VarChar, 150).Value = BankCity
            sqlda.SelectCommand.Parameters.Add("@bankbranch", SqlDbType.VarChar, 150).Value = BankBranch
            sqlda.SelectCommand.CommandTimeout = 600
            sqlda.Fill(dtset)
            If dtset.Tables.Count > 1 Then
                dtset.Tables(0).TableName = "Dtinformation"
                dtset.Tables(0).Columns.Add("EncryptionFlag", GetType(System.String))
                dtset.Tables(0).Rows(0).Item("EncryptionFlag") = "Y"
                dtset.Tables(1).TableName = "DtData"
            Else
                dtset.Tables(0).TableName = "Dtinformation"
            End If
            Return dtset
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, CDate(DateTime.Now.ToString()), "GetBankdetByIFSC", IFSC)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Runs the forgot-username procedure for the given mail ID and, on success, sends the notice
    ''' through SendForgotPassword_New. Only the status table is returned, flagged "N".
    ''' </summary>
    Public Function getForgotUsernameData(ByVal uname As String, ByVal i_ReqBy As String, ByVal moduleName As String, ByVal customfund As String) As DataSet

        Try
            Dim con As SqlConnection
            Dim sqlda As SqlDataAdapter
            Dim dtset As New DataSet
            Dim cmd As New SqlCommand
            Dim ConnectionString As String = System.Configuration.ConfigurationManager.AppSettings.Item("KARVYMFS").ToString()
            con = New SqlConnection(TamperProofStringDecode(ConnectionString, "KBCONSTR"))
            sqlda = New SqlDataAdapter("ValneTia_ForgotUsernameVer13_V17", con)
            sqlda.SelectCommand.Parameters.Add("@i_mailid", SqlDbType.VarChar, 50).Value = uname
            ' The request origin is fixed at "MobileAPP", so callers cannot set it.
            sqlda.SelectCommand.Parameters.Add("@i_reqfrm", SqlDbType.VarChar, 10).Value = "MobileAPP"
            sqlda.SelectCommand.Parameters.Add("@i_ReqBy", SqlDbType.VarChar, 1).Value = i_ReqBy
            sqlda.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = customfund
            ' Setting CommandType after the parameters is safe because it only matters when Fill
            ' executes the command.
            sqlda.SelectCommand.CommandType = CommandType.StoredProcedure
            sqlda.SelectCommand.CommandTimeout = 600
            sqlda.Fill(dtset)
            If dtset.Tables.Count > 1 Then
                ' SendForgotPassword_New is called before any renaming or removal, so it sees
                ' every result table under Fill's default names. The "U" argument is fixed for the
                ' username case.
                SendForgotPassword_New(dtset, "", uname, "U", "", i_ReqBy, moduleName, customfund)
                dtset.Tables(0).TableName = "Dtinformation"
                dtset.Tables(0).Columns.Add("EncryptionFlag", GetType(System.String))
                dtset.Tables(0).Rows(0).Item("EncryptionFlag") = "N"
                dtset.Tables(1).TableName = "dtHistoricNavDays"
                ' After the naming, table 1 is dropped, so the caller receives only Dtinformation.
                dtset.Tables.RemoveAt(1)
            Else
                dtset.Tables(0).TableName = "Dtinformation"
                ' Unlike the login methods, the single-table path also gets an EncryptionFlag of
                ' "N". An empty table 0 therefore throws here as well.
                dtset.Tables(0).Columns.Add("EncryptionFlag", GetType(System.String))
                dtset.Tables(0).Rows(0).Item("EncryptionFlag") = "N"
            End If
            Return dtset
        Catch ex As Exception
            ' The log entry carries the procedure name and an empty detail string, not the mail
            ' ID.
            WriteLog(ex.Message, ex.Source, CDate(DateTime.Now.ToString()), "ValneTia_ForgotUsernameVer13_V17", "")
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try

    End Function


End Class
