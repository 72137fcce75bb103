' Calls four SQL Server stored procedures through one shared pattern and returns each result as a
' DataSet with predictable table names. Every public method reads a connection string from
' application settings, decodes it with TamperProofStringDecode under the "KBCONSTR" label, binds
' its arguments as sized VarChar parameters and lets SqlDataAdapter.Fill open and close the
' connection. Result tables are renamed so callers can look up "Dtinformation" and, when a second
' set exists, "DtData". Any exception is logged through WriteLog_WithRef, keyed by ReqNo, and the
' caller receives the result of GetErrorcode(100, ...) cast to a DataSet instead of a thrown
' error.
Imports System
Imports System.Data
Imports System.Linq
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.Script.Serialization
Imports System.Configuration
Imports DotNetIntegrationKit.PrisavoEnableSSL
Imports DotNetIntegrationKit.FundTransferSIP
Imports DotNetIntegrationKit.SipFileUpload
Imports DotNetIntegrationKit.TransErrorcodeparams
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Data.OleDb
Imports System.Net.Mail
Imports System.Web.Mail

Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Newtonsoft.Json

Partial Public Class GetData

    ''' <summary>
    ''' Runs Ktrack_mailer_cannogetdata on the "kbolt" connection with the eight i_ arguments. ReqNo
    ''' is used only for logging and for the error result, and is not sent to the procedure.
    ''' </summary>
    Public Function getKtrack_mailer_cannogetdata(ByVal ReqNo As String, ByVal i_can As String, ByVal i_fromdate As String, ByVal i_todate As String, ByVal i_password As String, ByVal i_status As String, ByVal i_reqip As String, ByVal i_detailed As String, ByVal i_source As String) As DataSet
        Try
            Dim cmd As New SqlCommand
            Dim sqlcon As SqlConnection
            Dim da As SqlDataAdapter
            Dim ds As New DataSet
            Dim objenc As New EncodingDecoding
            Dim KBCONSTR As String = System.Configuration.ConfigurationManager.AppSettings("kbolt").ToString
            ' The stored setting is encoded, so it must go through TamperProofStringDecode before
            ' SqlConnection can parse it. The connection is left closed here because Fill opens it
            ' and closes it again when done.
            sqlcon = New SqlConnection(TamperProofStringDecode(KBCONSTR, "KBCONSTR"))
            da = New SqlDataAdapter("Ktrack_mailer_cannogetdata", sqlcon)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Each Size caps what is sent, because a longer VarChar input is truncated. A
            ' 12-character @i_todate therefore reaches the procedure as its first 10 characters.
            da.SelectCommand.Parameters.Add("@i_can", SqlDbType.VarChar, 50).Value = i_can
            da.SelectCommand.Parameters.Add("@i_fromdate", SqlDbType.VarChar, 50).Value = i_fromdate
            da.SelectCommand.Parameters.Add("@i_todate", SqlDbType.VarChar, 10).Value = i_todate
            da.SelectCommand.Parameters.Add("@i_password", SqlDbType.VarChar, 50).Value = i_password
            da.SelectCommand.Parameters.Add("@i_status ", SqlDbType.VarChar, 50).Value = i_status
            da.SelectCommand.Parameters.Add("@i_reqip", SqlDbType.VarChar, 10).Value = i_reqip
            da.SelectCommand.Parameters.Add("@i_detailed", SqlDbType.VarChar, 50).Value = i_detailed
            da.SelectCommand.Parameters.Add("@i_source", SqlDbType.VarChar, 50).Value = i_source

            ' CommandTimeout is in seconds, so the procedure may run about 16 minutes before
            ' SqlClient aborts it and the catch block takes over.
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            ' The first result set always becomes "Dtinformation", a second one becomes "DtData",
            ' and any further sets keep their default names. If the procedure returns no result
            ' set, Tables(0) throws and the request ends in the error path below.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            ' The password value is replaced by "****" in the logged parameter list, while the
            ' other arguments appear as they were passed.
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, CDate(DateTime.Now.ToString()), "Ktrack_mailer_cannogetdata", "@i_can=" + i_can + ",@i_fromdate=" + i_fromdate + ",@i_todate=" + i_todate + ",@i_password=" + "****" + ",@i_status=" + i_status + ",@i_reqip=" + i_reqip + ",@i_detailed=" + i_detailed + ",@i_source=" + i_source)
            ' GetErrorcode's result is converted with CType, so at runtime it must already be
            ' something convertible to a DataSet, or this line throws out of the catch block.
            Return CType(GetErrorcode(100, ReqNo & "Error occured while processing the Request"), DataSet)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Sends fifteen report-request fields to Ktrack_KARVYMFS_247SPLREPORTS_INSERT on the
    ''' connection named by the "MFDWEB" setting. It uses the same decode, fill, rename and error
    ''' handling as the mailer lookup.
    ''' </summary>
    Public Function getKtrack_KARVYMFS_247SPLREPORTS_INSERT(ByVal ReqNo As String, ByVal FUND As String, ByVal STDT As String, ByVal ENDDT As String, ByVal REPTYPE As String, ByVal DISTUID As String, ByVal DISTCODE As String, ByVal REFNO As String, ByVal EMAIL As String, ByVal ZIPPWD As String, ByVal REPTYPEDESC As String, ByVal ENCTYPE As String, ByVal REPORTNO As String, ByVal TRTYPE As String, ByVal PAN As String, ByVal i_detailed As String) As DataSet
        Try
            Dim cmd As New SqlCommand
            Dim sqlcon As SqlConnection
            Dim da As SqlDataAdapter
            Dim ds As New DataSet
            Dim objenc As New EncodingDecoding
            Dim KBCONSTR As String = System.Configuration.ConfigurationManager.AppSettings("MFDWEB").ToString
            sqlcon = New SqlConnection(TamperProofStringDecode(KBCONSTR, "KBCONSTR"))
            da = New SqlDataAdapter("Ktrack_KARVYMFS_247SPLREPORTS_INSERT", sqlcon)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Most fields are capped at 10 characters, DISTUID at 50 and EMAIL at 200. Values
            ' beyond a cap are truncated rather than rejected.
            da.SelectCommand.Parameters.Add("@FUND", SqlDbType.VarChar, 10).Value = FUND
            da.SelectCommand.Parameters.Add("@STDT", SqlDbType.VarChar, 10).Value = STDT
            da.SelectCommand.Parameters.Add("@ENDDT", SqlDbType.VarChar, 10).Value = ENDDT
            da.SelectCommand.Parameters.Add("@REPTYPE", SqlDbType.VarChar, 10).Value = REPTYPE
            da.SelectCommand.Parameters.Add("@DISTUID", SqlDbType.VarChar, 50).Value = DISTUID
            da.SelectCommand.Parameters.Add("@DISTCODE", SqlDbType.VarChar, 10).Value = DISTCODE
            da.SelectCommand.Parameters.Add("@REFNO", SqlDbType.VarChar, 10).Value = REFNO
            da.SelectCommand.Parameters.Add("@EMAIL", SqlDbType.VarChar, 200).Value = EMAIL
            da.SelectCommand.Parameters.Add("@ZIPPWD ", SqlDbType.VarChar, 10).Value = ZIPPWD
            da.SelectCommand.Parameters.Add("@REPTYPEDESC", SqlDbType.VarChar, 10).Value = REPTYPEDESC
            da.SelectCommand.Parameters.Add("@ENCTYPE", SqlDbType.VarChar, 10).Value = ENCTYPE
            da.SelectCommand.Parameters.Add("@REPORTNO", SqlDbType.VarChar, 10).Value = REPORTNO
            da.SelectCommand.Parameters.Add("@TRTYPE", SqlDbType.VarChar, 10).Value = TRTYPE
            da.SelectCommand.Parameters.Add("@PAN", SqlDbType.VarChar, 10).Value = PAN
            da.SelectCommand.Parameters.Add("@i_detailed", SqlDbType.VarChar, 10).Value = i_detailed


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
            ' ZIPPWD is masked in the log, while EMAIL, PAN and the other fields are logged in
            ' full.
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, CDate(DateTime.Now.ToString()), "Ktrack_KARVYMFS_247SPLREPORTS_INSERT", "Fund=" + FUND + "," + "STDT=" + STDT + "," + "ENDDT=" + ENDDT + "," + "REPTYPE=" + REPTYPE + "," + "DISTUID=" + DISTUID + "," + "DISTCODE=" + DISTCODE + "," + "REFNO=" + REFNO + "," + "EMAIL=" + EMAIL + "," + "ZIPPWD=" + "****" + "," + "REPTYPEDESC=" + REPTYPEDESC + "," + "ENCTYPE=" + ENCTYPE + "," + "REPORTNO=" + REPORTNO + "," + "TRTYPE=" + TRTYPE + "pan=" + PAN + "," + "i_detailed=" + i_detailed)
            Return CType(GetErrorcode(100, ReqNo & "Error occured while processing the Request"), DataSet)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' The fund argument is not passed to Ktrack_Karvymfs_TransactionsStatus. After trimming, it
    ''' serves as the application-settings key that picks which database to query, so " X " and "X"
    ''' select the same connection.
    ''' </summary>
    Public Function KtrackKarvymfsTransactionsStatus(ByVal ReqNo As String, ByVal i_TrType As String, ByVal i_Appno As String, ByVal i_PAN As String, ByVal i_Acno As String, ByVal i_Chqno As String, fund As String) As DataSet
        Try
            Dim cmd As New SqlCommand
            Dim sqlcon As SqlConnection
            Dim da As SqlDataAdapter
            Dim ds As New DataSet
            Dim objenc As New EncodingDecoding
            ' If no setting matches the key, AppSettings returns Nothing and ToString throws,
            ' which lands in the catch block. A Nothing fund fails the same way at Trim.
            Dim KBCONSTR As String = System.Configuration.ConfigurationManager.AppSettings(fund.Trim()).ToString
            sqlcon = New SqlConnection(TamperProofStringDecode(KBCONSTR, "KBCONSTR"))
            da = New SqlDataAdapter("Ktrack_Karvymfs_TransactionsStatus", sqlcon)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@i_TrType", SqlDbType.VarChar, 10).Value = i_TrType
            da.SelectCommand.Parameters.Add("@i_Appno", SqlDbType.VarChar, 10).Value = i_Appno
            da.SelectCommand.Parameters.Add("@i_PAN", SqlDbType.VarChar, 50).Value = i_PAN
            da.SelectCommand.Parameters.Add("@i_Acno", SqlDbType.VarChar, 20).Value = i_Acno
            da.SelectCommand.Parameters.Add("@i_Chqno", SqlDbType.VarChar, 50).Value = i_Chqno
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
            ' fund is left out of the logged parameters, so the log alone does not show which
            ' connection was chosen.
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, CDate(DateTime.Now.ToString()), "Ktrack_Karvymfs_TransactionsStatus", "i_TrType=" + i_TrType + "," + "i_Appno=" + i_Appno + "," + "i_PAN=" + i_PAN + "," + "i_Acno=" + i_Acno + "," + "i_Chqno=" + i_Chqno)
            Return CType(GetErrorcode(100, ReqNo & "Error occured while processing the Request"), DataSet)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Passes uid, Rating and Comment to the InvestorAppRating procedure on the "kbolt" connection
    ''' and returns its result sets under the usual table names.
    ''' </summary>
    Public Function GetInvestorAppRating(ByVal ReqNo As String, ByVal uid As String, ByVal Rating As String, ByVal Comment As String) As DataSet
        Try
            Dim ds As New DataSet
            Dim sqlcm As New SqlCommand
            Dim dasql As SqlDataAdapter
            Dim sqlcon As SqlConnection
            Dim objenc As New EncodingDecoding
            Dim KBCONSTR As String = System.Configuration.ConfigurationManager.AppSettings("kbolt").ToString()
            sqlcon = New SqlClient.SqlConnection(TamperProofStringDecode(KBCONSTR, "KBCONSTR"))
            dasql = New SqlDataAdapter("InvestorAppRating", sqlcon)
            dasql.SelectCommand.CommandType = CommandType.StoredProcedure
            dasql.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar, 10).Value = uid
            dasql.SelectCommand.Parameters.Add("Rating", SqlDbType.VarChar, 10).Value = Rating
            ' Comment is capped at 50 characters, so longer text is truncated before the procedure
            ' sees it.
            dasql.SelectCommand.Parameters.Add("@Comment", SqlDbType.VarChar, 50).Value = Comment
            dasql.SelectCommand.CommandTimeout = 1000
            dasql.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            ' No argument is masked here, so uid, Rating and Comment are all written to the log as
            ' passed.
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, CDate(DateTime.Now.ToString()), "InvestorAppRating", "uid=" & uid & ",Rating=" & Rating & ",Comment=" & Comment)
            Return CType(GetErrorcode(100, ReqNo & "Error occured while processing the Request"), DataSet)
        Finally
        End Try
    End Function

End Class
