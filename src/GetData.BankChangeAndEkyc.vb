' Wraps a set of stored-procedure lookups and one save in methods that each return their result as
' a DataSet. Each method follows the same path: it reads a connection-string app setting, decodes
' it with TamperProofStringDecode, builds a SqlDataAdapter for one stored procedure, adds typed
' parameters, allows 1000 seconds, and fills a new DataSet. Most methods then rename the first
' result table to Dtinformation and, if there is a second, that one to DtData, so callers can find
' tables by name. Any exception is logged and replaced by the dataset GetErrorcode builds for code
' 100, so the methods return instead of throwing. No state is shared between calls, because each
' call builds its own connection and adapter.
Imports System
Imports System.Data
Imports System.Linq
Imports System.Data.SqlClient
Imports ValneTia.EncodingDecoding
Imports Newtonsoft.Json
Imports System.Configuration
Imports System.Security
Imports System.Security.Cryptography
Imports System.Web
Imports System.Xml
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html

Partial Public Class GetData

    Inherits ValneTia.CoreFunction
    Implements ValneTia.IGetData

#Region "21/02/2022"

    ''' <summary>
    ''' Runs ktrack_bankdetails_search_v17 on the KBOLT database with a PAN and a combined
    ''' account/IFSC value. ReqNo is not sent to the procedure; it appears only in the log entry and
    ''' the error text.
    ''' </summary>
    Public Function getEmailMobile(ByVal ReqNo As String, ByVal Pan As String, ByVal bankacnoifsc As String) As DataSet
        Try
            Dim lobjEncodingDecoding As New EncodingDecoding()
            Dim lobjDataSet As New DataSet()
            Dim lobjcmd As New SqlCommand()
            ' AppSettings returns Nothing for a missing key, so ToString throws
            ' NullReferenceException here, and the Catch turns that into the code-100 error
            ' dataset.
            Dim lstrConn As String = ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim lobjSQLConn As New SqlConnection(TamperProofStringDecode(lstrConn, "KBCONSTR"))
            Dim lobjSQLDa As New SqlDataAdapter("ktrack_bankdetails_search_v17", lobjSQLConn)
            lobjSQLDa.SelectCommand.CommandType = CommandType.StoredProcedure
            ' ADO.NET cuts input strings longer than the declared size before sending them, so a
            ' PAN longer than 15 characters reaches the procedure shortened.
            lobjSQLDa.SelectCommand.Parameters.Add("@Pan", SqlDbType.VarChar, 15).Value = Pan
            lobjSQLDa.SelectCommand.Parameters.Add("@BankAcnoifsccode", SqlDbType.VarChar, 250).Value = bankacnoifsc
            ' CommandTimeout is in seconds, so a slow procedure has about 16.7 minutes before a
            ' SqlException ends up in the Catch.
            lobjSQLDa.SelectCommand.CommandTimeout = 1000
            ' Fill opens the connection if it is closed and closes it again afterwards. It names
            ' the result tables Table, Table1 and so on, in the order the procedure returns them.
            lobjSQLDa.Fill(lobjDataSet)
            ' With three or more result sets, only the first two are renamed and the rest keep
            ' their default names, such as Table2. If no result set comes back, Tables(0) throws
            ' and the Catch returns the error dataset.
            If lobjDataSet.Tables.Count > 1 Then
                lobjDataSet.Tables(0).TableName = "Dtinformation"
                lobjDataSet.Tables(1).TableName = "DtData"
            Else
                lobjDataSet.Tables(0).TableName = "Dtinformation"
            End If
            Return lobjDataSet
        Catch ex As Exception
            Dim strseterror As String
            strseterror = "Pan=" + Pan + ",@Bankacnoifsc=" + bankacnoifsc
            ' The detail string records the PAN and the account/IFSC value under the procedure
            ' label, so the failing input can be traced from the log by ReqNo.
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "ktrack_ELSS", strseterror)
            Return GetErrorcode(100, ReqNo + "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Runs get_userinfo_AIF on the KARVYMFS database with a user id and a login mode, each allowed
    ''' up to 100 characters.
    ''' </summary>
    Public Function getAIFUserDetails(ByVal ReqNo As String, ByVal Uid As String, ByVal LoginMode As String) As DataSet
        Try
            Dim lobjEncodingDecoding As New EncodingDecoding()
            Dim lobjDataSet As New DataSet()
            Dim lobjcmd As New SqlCommand()
            Dim lstrConn As String = ConfigurationManager.AppSettings("KARVYMFS").ToString()
            Dim lobjSQLConn As New SqlConnection(TamperProofStringDecode(lstrConn, "KBCONSTR"))
            Dim lobjSQLDa As New SqlDataAdapter("get_userinfo_AIF", lobjSQLConn)
            lobjSQLDa.SelectCommand.CommandType = CommandType.StoredProcedure
            lobjSQLDa.SelectCommand.Parameters.Add("@i_UserId", SqlDbType.VarChar, 100).Value = Uid
            lobjSQLDa.SelectCommand.Parameters.Add("@i_LoginMode", SqlDbType.VarChar, 100).Value = LoginMode
            lobjSQLDa.SelectCommand.CommandTimeout = 1000
            lobjSQLDa.Fill(lobjDataSet)
            If lobjDataSet.Tables.Count > 1 Then
                lobjDataSet.Tables(0).TableName = "Dtinformation"
                lobjDataSet.Tables(1).TableName = "DtData"
            Else
                lobjDataSet.Tables(0).TableName = "Dtinformation"
            End If
            Return lobjDataSet
        Catch ex As Exception
            Dim strseterror As String
            strseterror = "i_UserId=" + Uid + ",@i_LoginMode=" + LoginMode
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "get_userinfo_AIF", strseterror)
            Return GetErrorcode(100, ReqNo + "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Sends the whole change-bank request to ktrack_nct_save_change_bankdetails as one XML
    ''' document. The caller must build that document in the shape the procedure reads.
    ''' </summary>
    Public Function saveChangeBankDetails(ByVal ReqNo As String, ByVal params As String) As DataSet
        Try
            Dim lobjEncodingDecoding As New EncodingDecoding()
            Dim lobjDataSet As New DataSet()
            Dim lobjcmd As New SqlCommand()
            Dim lstrConn As String = ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim lobjSQLConn As New SqlConnection(TamperProofStringDecode(lstrConn, "KBCONSTR"))
            Dim lobjSQLDa As New SqlDataAdapter("ktrack_nct_save_change_bankdetails", lobjSQLConn)
            lobjSQLDa.SelectCommand.CommandType = CommandType.StoredProcedure
            ' With SqlDbType.Xml, text that is not well-formed XML is rejected by SQL Server. The
            ' resulting exception is caught, and the full params text is logged.
            lobjSQLDa.SelectCommand.Parameters.Add("@params", SqlDbType.Xml).Value = params
            lobjSQLDa.SelectCommand.CommandTimeout = 1000
            lobjSQLDa.Fill(lobjDataSet)
            If lobjDataSet.Tables.Count > 1 Then
                lobjDataSet.Tables(0).TableName = "Dtinformation"
                lobjDataSet.Tables(1).TableName = "DtData"
            Else
                lobjDataSet.Tables(0).TableName = "Dtinformation"
            End If
            Return lobjDataSet
        Catch ex As Exception
            Dim strseterror As String
            strseterror = "Params=" + params
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "ktrack_nct_save_change_bankdetails", strseterror)
            Return GetErrorcode(100, ReqNo + "Error occured while processing the Request")
        Finally
        End Try
    End Function
#End Region
#Region "16-06-2022"
    ''' <summary>
    ''' Runs Ktrack_Dist_DetailedTransaction1 with five filter values. None of them is used on the
    ''' client side beyond being passed through.
    ''' </summary>
    Public Function Ktrack_Dist_DetailedTransaction_new(ByVal ReqNo As String, ByVal fund As String, ByVal trType As String, ByVal invname As String, ByVal arn As String, ByVal trnsflag As String) As DataSet
        Try
            Dim lobjEncodingDecoding As New EncodingDecoding()
            Dim lobjDataSet As New DataSet()
            Dim lobjcmd As New SqlCommand()
            Dim lstrConn As String = ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim lobjSQLConn As New SqlConnection(TamperProofStringDecode(lstrConn, "KBCONSTR"))
            Dim lobjSQLDa As New SqlDataAdapter("Ktrack_Dist_DetailedTransaction1", lobjSQLConn)
            lobjSQLDa.SelectCommand.CommandType = CommandType.StoredProcedure
            ' No size is given for these VarChar parameters, so ADO.NET infers each size from the
            ' length of its value and nothing is cut.
            lobjSQLDa.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar).Value = fund
            lobjSQLDa.SelectCommand.Parameters.Add("@trtype", SqlDbType.VarChar).Value = trType
            lobjSQLDa.SelectCommand.Parameters.Add("@Invname", SqlDbType.VarChar).Value = invname
            lobjSQLDa.SelectCommand.Parameters.Add("@arn", SqlDbType.VarChar).Value = arn
            lobjSQLDa.SelectCommand.Parameters.Add("@tran_flag", SqlDbType.VarChar).Value = trnsflag
            lobjSQLDa.SelectCommand.CommandTimeout = 1000
            lobjSQLDa.Fill(lobjDataSet)
            If lobjDataSet.Tables.Count > 1 Then
                lobjDataSet.Tables(0).TableName = "Dtinformation"
                lobjDataSet.Tables(1).TableName = "DtData"
            Else
                lobjDataSet.Tables(0).TableName = "Dtinformation"
            End If
            Return lobjDataSet
        Catch ex As Exception
            Dim strseterror As String
            strseterror = ""
            ' An empty detail string is logged, so a failure here is traced only by ReqNo and the
            ' exception text.
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "Ktrack_Dist_DetailedTransaction", strseterror)
            Return GetErrorcode(100, ReqNo + "Error occured while processing the Request")
        Finally
        End Try
    End Function
#End Region
#Region "20-06-2022"
    ''' <summary>
    ''' Fetches a client request by PAN from the KARVYMFS database. The procedure name depends on
    ''' the PAN value.
    ''' </summary>
    Public Function Ktrack_CKYC_ClientRequest_pan(ByVal ReqNo As String, ByVal pan As String) As DataSet
        Try
            Dim lobjEncodingDecoding As New EncodingDecoding()
            Dim lobjDataSet As New DataSet()
            Dim lobjcmd As New SqlCommand()
            Dim lstrConn As String = ConfigurationManager.AppSettings("KARVYMFS").ToString()
            Dim lobjSQLConn As New SqlConnection(TamperProofStringDecode(lstrConn, "KBCONSTR"))
            Dim lobjSQLDa As SqlDataAdapter
            ' The PAN is compared after ToUpper, so "aaapa1111a" matches the first literal and
            ' goes to ktrack_CKYC_ClientRequest_pan; every other PAN goes to
            ' CKYC_ClientRequest_pan. Or does not short-circuit, so a Nothing pan throws at the
            ' first ToUpper and is caught.
            If pan.ToUpper = "AAAPA1111A" Or pan.ToUpper = "AAAPB2222B" Or pan.ToUpper = "AAAPC3333C" Then
                lobjSQLDa = New SqlDataAdapter("ktrack_CKYC_ClientRequest_pan", lobjSQLConn)
            Else
                lobjSQLDa = New SqlDataAdapter("CKYC_ClientRequest_pan", lobjSQLConn)
            End If

            lobjSQLDa.SelectCommand.CommandType = CommandType.StoredProcedure
            ' The PAN is sent as the caller passed it, not the upper-cased form used for the
            ' routing test.
            lobjSQLDa.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = pan
            lobjSQLDa.SelectCommand.CommandTimeout = 1000
            lobjSQLDa.Fill(lobjDataSet)
            If lobjDataSet.Tables.Count > 1 Then
                lobjDataSet.Tables(0).TableName = "Dtinformation"
                lobjDataSet.Tables(1).TableName = "DtData"
            Else
                lobjDataSet.Tables(0).TableName = "Dtinformation"
            End If
            Return lobjDataSet
        Catch ex As Exception
            Dim strseterror As String
            ' The PAN is appended straight after "@pan" with no separator in the log detail.
            strseterror = "@pan" + pan
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "CKYC_ClientRequest_pan", strseterror)
            Return GetErrorcode(100, ReqNo + "Error occured while processing the Request")
        Finally
        End Try
    End Function
#End Region
#Region "23-06-2022"
    ''' <summary>
    ''' Runs ktrack_ekyc_status with only the PAN. Fund is used only in the log detail. The tables
    ''' are not renamed, so callers see the default names Table, Table1 and so on.
    ''' </summary>
    Public Function fnKtrackeKYCStatus(ByVal reqno As String, ByVal Fund As String, ByVal PAN As String) As DataSet
        Try
            Dim lobjEncodingDecoding As New EncodingDecoding()
            Dim lobjDataSet As New DataSet()
            Dim lobjcmd As New SqlCommand()
            Dim lstrConn As String = ConfigurationManager.AppSettings("KARVYMFS").ToString()
            Dim lobjSQLConn As New SqlConnection(TamperProofStringDecode(lstrConn, "KBCONSTR"))
            Dim lobjSQLDa As New SqlDataAdapter("ktrack_ekyc_status", lobjSQLConn)
            lobjSQLDa.SelectCommand.CommandType = CommandType.StoredProcedure
            lobjSQLDa.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 25).Value = PAN
            lobjSQLDa.SelectCommand.CommandTimeout = 1000
            lobjSQLDa.Fill(lobjDataSet)
            Return lobjDataSet

        Catch ex As Exception
            ' WriteLog is used without the request number, and the error text carries no ReqNo
            ' prefix, unlike the other methods here.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "ktrack_ekyc_status", Fund + "," + PAN)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function
#End Region
#Region "27-06-2022"
    ''' <summary>
    ''' Returns profile-completion data for a user. It picks one of two procedures depending on
    ''' whether a custom fund is given.
    ''' </summary>
    Public Function Ktrack_KycProfilePercentage(ByVal ReqNo As String, userid As String, flag As String, pan As String, customfund As String) As DataSet
        Try
            Dim lobjEncodingDecoding As New EncodingDecoding()
            Dim lobjDataSet As New DataSet()
            Dim lobjcmd As New SqlCommand()
            Dim lstrConn As String = ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim lobjSQLConn As New SqlConnection(TamperProofStringDecode(lstrConn, "KBCONSTR"))
            Dim lobjSQLDa As SqlDataAdapter
            ' In Visual Basic, a Nothing string compares equal to "", so a Nothing customfund
            ' takes the kyc branch. The two branches therefore cover every input.
            If customfund <> "" Then
                lobjSQLDa = New SqlDataAdapter("ktrack_profile_percentage_v17_customfund", lobjSQLConn)
            ElseIf customfund = "" Then
                lobjSQLDa = New SqlDataAdapter("ktrack_profile_percentage_v17_kyc", lobjSQLConn)
            End If
            lobjSQLDa.SelectCommand.CommandType = CommandType.StoredProcedure
            lobjSQLDa.SelectCommand.Parameters.Add("@userid", SqlDbType.VarChar, 100).Value = userid
            lobjSQLDa.SelectCommand.Parameters.Add("@flag", SqlDbType.VarChar, 5).Value = flag
            lobjSQLDa.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = pan
            ' The @customfund parameter is added only for the customfund procedure, which keeps
            ' the parameter list matched to the procedure chosen above.
            If customfund <> "" Then
                lobjSQLDa.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            End If

            lobjSQLDa.SelectCommand.CommandTimeout = 1000
            lobjSQLDa.Fill(lobjDataSet)
            ' When the procedure returns two or more tables, the first one gets three status
            ' columns on its first row. The second table is not renamed here and keeps the name
            ' Table1.
            If (lobjDataSet.Tables.Count > 1) Then
                lobjDataSet.Tables(0).TableName = "Dtinformation"
                Dim dtblresponse As New DataTable
                ' Columns.Add with no type creates String columns, so the status values are stored
                ' as text.
                lobjDataSet.Tables(0).Columns.Add("Error_Code")
                lobjDataSet.Tables(0).Columns.Add("Error_Message")
                lobjDataSet.Tables(0).Columns.Add("EncryptionFlag")
                Dim dr As DataRow = lobjDataSet.Tables(0).NewRow()
                ' Rows(0) needs at least one row. If the first table is empty, this throws
                ' IndexOutOfRangeException and the Catch returns the error dataset. Only the first
                ' row gets these values; any other rows keep DBNull in the new columns.
                lobjDataSet.Tables(0).Rows(0)("Error_Code") = "0"
                lobjDataSet.Tables(0).Rows(0)("Error_Message") = "Success"
                lobjDataSet.Tables(0).Rows(0)("EncryptionFlag") = "Y"
            Else
                ' With a single result table, no status columns are added. Callers must allow for
                ' Dtinformation either with or without Error_Code, Error_Message and
                ' EncryptionFlag.
                lobjDataSet.Tables(0).TableName = "Dtinformation"
            End If

            Return lobjDataSet
        Catch ex As Exception
            Dim strseterror As String
            strseterror = ""
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "Ktrack_Dist_DetailedTransaction", strseterror)
            Return GetErrorcode(100, ReqNo + "Error occured while processing the Request")

        Finally
        End Try
    End Function
#End Region
#Region "Distmafia"
    ''' <summary>
    ''' Runs ktrack_distributor_aum on the MFDWEB database for an agent code and a user id.
    ''' </summary>
    Public Function GetDistributorAUM(ByVal ReqNo As String, ByVal Agentcode As String, ByVal userid As String) As DataSet
        Try
            Dim lobjEncodingDecoding As New EncodingDecoding()
            Dim lobjDataSet As New DataSet()
            Dim lobjcmd As New SqlCommand()
            Dim lstrConn As String = ConfigurationManager.AppSettings("MFDWEB").ToString()
            Dim lobjSQLConn As New SqlConnection(TamperProofStringDecode(lstrConn, "KBCONSTR"))
            Dim lobjSQLDa As New SqlDataAdapter("ktrack_distributor_aum", lobjSQLConn)
            lobjSQLDa.SelectCommand.CommandType = CommandType.StoredProcedure
            lobjSQLDa.SelectCommand.Parameters.Add("@agentcode", SqlDbType.VarChar, 50).Value = Agentcode
            ' The user id is declared as VarChar(60) here but as VarChar(50) in
            ' GetDistributorMailid, so longer ids are cut at different lengths by the two methods.
            lobjSQLDa.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar, 60).Value = userid
            lobjSQLDa.SelectCommand.CommandTimeout = 1000
            lobjSQLDa.Fill(lobjDataSet)
            If lobjDataSet.Tables.Count > 1 Then
                lobjDataSet.Tables(0).TableName = "Dtinformation"
                lobjDataSet.Tables(1).TableName = "DtData"
            Else
                lobjDataSet.Tables(0).TableName = "Dtinformation"
            End If
            Return lobjDataSet
        Catch ex As Exception
            Dim strseterror As String
            strseterror = ""
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "ktrack_distributor_aum", strseterror)
            Return GetErrorcode(100, ReqNo + "Error occured while processing the Request")
        Finally
        End Try
    End Function
    Public Function GetDistributorMailid(ByVal ReqNo As String, ByVal DistUserId As String, ByVal ArnCode As String) As DataSet
        Try
            Dim lobjEncodingDecoding As New EncodingDecoding()
            Dim lobjDataSet As New DataSet()
            Dim lobjcmd As New SqlCommand()
            Dim lstrConn As String = ConfigurationManager.AppSettings("KARVYMFS").ToString()
            Dim lobjSQLConn As New SqlConnection(TamperProofStringDecode(lstrConn, "KBCONSTR"))
            Dim lobjSQLDa As New SqlDataAdapter("Ktrack_Dist_Mailid", lobjSQLConn)
            lobjSQLDa.SelectCommand.CommandType = CommandType.StoredProcedure
            ' The agent code is limited to 20 characters, and longer values are cut before
            ' sending.
            lobjSQLDa.SelectCommand.Parameters.Add("@Agentcode", SqlDbType.VarChar, 20).Value = ArnCode
            lobjSQLDa.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar, 50).Value = DistUserId
            lobjSQLDa.SelectCommand.CommandTimeout = 1000
            lobjSQLDa.Fill(lobjDataSet)
            If lobjDataSet.Tables.Count > 1 Then
                lobjDataSet.Tables(0).TableName = "Dtinformation"
                lobjDataSet.Tables(1).TableName = "DtData"
            Else
                lobjDataSet.Tables(0).TableName = "Dtinformation"
            End If
            Return lobjDataSet
        Catch ex As Exception
            Dim strseterror As String
            strseterror = ""
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "ktrack_distributor_aum", strseterror)
            Return GetErrorcode(100, ReqNo + "Error occured while processing the Request")
        Finally
        End Try
    End Function
#End Region
End Class
