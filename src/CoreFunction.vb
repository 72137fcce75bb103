Imports System.Data.SqlClient
Imports System.IO
Imports System.Security.Cryptography
Imports System.ServiceModel
Imports System.ServiceModel.Channels

''' <summary>
''' Base class of GetData: the shared helpers of the data layer (error tables, settings decoding,
''' the request/response log and the error log). They follow SmartService's own copies in
''' SmartService.AdminCheckAndLog.vb.
''' </summary>
Public Class CoreFunction

#Region "it will execute error message in procedur"
    ''' <summary>
    ''' One row of Error_Code and Error_Message in a table named "Dtinformation". Untyped, like
    ''' SmartService.GetErrorcode, so callers of any return type can pass it on.
    ''' </summary>
    Public Function GetErrorcode(ByVal Errorcode As Long, ByVal Errmsg As String)
        Return GetErrorcode_refno(Errorcode, Errmsg, Nothing)
    End Function

    ''' <summary>
    ''' GetErrorcode with the request's reference number in a Refno column.
    ''' </summary>
    Public Function GetErrorcode_refno(ByVal Errorcode As Long, ByVal Errmsg As String, ByVal Refno As String) As DataSet
        Dim dt_Error As New DataTable
        dt_Error.Columns.Add("Error_Code")
        dt_Error.Columns.Add("Error_Message")
        If Refno IsNot Nothing Then dt_Error.Columns.Add("Refno")
        Dim row As DataRow = dt_Error.NewRow()
        row("Error_Code") = Errorcode
        row("Error_Message") = Errmsg
        If Refno IsNot Nothing Then row("Refno") = Refno
        dt_Error.Rows.Add(row)
        Dim ds_err As New DataSet
        ds_err.Tables.Add(dt_Error)
        ds_err.Tables(0).TableName = "Dtinformation"
        Return ds_err
    End Function
#End Region

#Region "TamperProofString"
    ''' <summary>
    ''' Expects "base64(payload)-base64(mac)", the MAC a MACTripleDES keyed with MD5(key). On any
    ''' failure it returns "invalid TamperProofString".
    ''' </summary>
    Public Shared Function TamperProofStringDecode(ByVal value As String, ByVal key As String) As String
        Dim payload As String
        Try
            Dim mt As New MACTripleDES
            Dim md5 As New MD5CryptoServiceProvider
            mt.Key = md5.ComputeHash(Encoding.UTF8.GetBytes(key))
            payload = Encoding.UTF8.GetString(Convert.FromBase64String(value.Split("-")(0)))
            Dim hashString As String = Encoding.UTF8.GetString(Convert.FromBase64String(value.Split("-")(1)))
            If hashString <> Encoding.UTF8.GetString(mt.ComputeHash(Encoding.UTF8.GetBytes(payload))) Then
                Throw New ArgumentException("Hash value does not match")
            End If
        Catch ex As Exception
            Return "invalid TamperProofString"
        End Try
        Return payload
    End Function
#End Region

#Region "InserLog_Request"
    ''' <summary>
    ''' Writes one row of the service's request/response log (ReqRes "REQ" or "RES", flag "Y" or
    ''' "N") and returns the procedure's result: table 0 holds the row's KMR_Slno. A RES row carries
    ''' the KMR_Slno of its REQ row in ReqSlno.
    ''' </summary>
    Public Function SmartService_InserLogRequest(ByVal Fund As String, ByVal Request As String, ByVal Response As String, ByVal ReqSlno As String, ByVal ReqRes As String, Optional ByVal Response_Flag As String = "Y") As DataSet
        Return SmartService_InserLogRequest_New(Fund, Request, Response, ReqSlno, ReqRes, Response_Flag, "", "", "")
    End Function

    ''' <summary>
    ''' The same log row with an application number, a reference number and remarks.
    ''' </summary>
    Public Function SmartService_InserLogRequest_New(ByVal Fund As String, ByVal Request As String, ByVal Response As String, ByVal ReqSlno As String, ByVal ReqRes As String, ByVal Response_Flag As String, ByVal Appno As String, ByVal Refno As String, ByVal Remarks As String) As DataSet
        Try
            Dim ds As New DataSet
            Dim str As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim cn As New SqlConnection(TamperProofStringDecode(str, "KBCONSTR"))
            Dim da As New SqlDataAdapter("SmartService_InserLogRequest", cn)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar, 20).Value = Fund & ""
            da.SelectCommand.Parameters.Add("@Request", SqlDbType.VarChar, -1).Value = Request & ""
            da.SelectCommand.Parameters.Add("@Response", SqlDbType.VarChar, -1).Value = Response & ""
            da.SelectCommand.Parameters.Add("@ReqSlno", SqlDbType.VarChar, 20).Value = ReqSlno & ""
            da.SelectCommand.Parameters.Add("@ReqRes", SqlDbType.VarChar, 10).Value = ReqRes & ""
            da.SelectCommand.Parameters.Add("@Response_Flag", SqlDbType.VarChar, 10).Value = Response_Flag & ""
            da.SelectCommand.Parameters.Add("@Appno", SqlDbType.VarChar, 50).Value = Appno & ""
            da.SelectCommand.Parameters.Add("@Refno", SqlDbType.VarChar, 50).Value = Refno & ""
            da.SelectCommand.Parameters.Add("@Remarks", SqlDbType.VarChar, 500).Value = Remarks & ""
            da.SelectCommand.CommandTimeout = 600
            da.Fill(ds)
            Return ds
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "SmartService_InserLogRequest", ReqRes & " " & ReqSlno)
            Return GetErrorcode(100, "Error occured while processing the Request")
        End Try
    End Function

    ''' <summary>
    ''' The older request log: the caller's IP and the request text go to ValneTia_InsertResplogv1
    ''' on mfdweb; table 0 holds KMR_Slno.
    ''' </summary>
    Public Function getInserlogrequest(ByVal requestparam As String) As DataSet
        Try
            Dim ds As New DataSet
            Dim endpointproperty As RemoteEndpointMessageProperty = DirectCast(OperationContext.Current.IncomingMessageProperties(RemoteEndpointMessageProperty.Name), RemoteEndpointMessageProperty)
            Dim str As String = System.Configuration.ConfigurationManager.AppSettings("mfdweb").ToString()
            Dim cn As New SqlConnection(TamperProofStringDecode(str, "KBCONSTR"))
            Dim da As New SqlDataAdapter("ValneTia_InsertResplogv1", cn)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@i_reqparam", SqlDbType.VarChar, 200).Value = endpointproperty.Address & "-" & requestparam
            da.SelectCommand.CommandTimeout = 600
            da.Fill(ds)
            Return ds
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "getInserlogrequest", "128")
            Return GetErrorcode(100, "Error occured while processing the Request")
        End Try
    End Function

    ''' <summary>
    ''' Stores the response against the row getInserlogrequest wrote.
    ''' </summary>
    Public Sub getUpdatelogrequest(ByVal KMR_Slno As String, ByVal response As String)
        Try
            Dim str As String = System.Configuration.ConfigurationManager.AppSettings("mfdweb").ToString()
            Dim cn As New SqlConnection(TamperProofStringDecode(str, "KBCONSTR"))
            Dim da As New SqlDataAdapter("ValneTia_UpdateResplogv1", cn)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@i_slno", SqlDbType.VarChar, 20).Value = KMR_Slno
            da.SelectCommand.Parameters.Add("@i_respparam", SqlDbType.VarChar, -1).Value = response
            da.SelectCommand.CommandTimeout = 600
            da.Fill(New DataSet)
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "getUpdatelogrequest", KMR_Slno)
        End Try
    End Sub

    ''' <summary>
    ''' The separate response log: one entry per response in a daily file under appSettings
    ''' "Logfile".
    ''' </summary>
    Public Sub getresponseLogData(ByVal method As String, ByVal response As String)
        Try
            Dim folder As String = System.Configuration.ConfigurationManager.AppSettings("Logfile").ToString()
            Directory.CreateDirectory(folder)
            File.AppendAllText(Path.Combine(folder, "Response" & DateTime.Now.ToString("ddMMMyyyy") & ".log"), DateTime.Now.ToString() & vbTab & method & vbTab & response & vbCrLf)
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "maintain Errorlog in data base"
    ''' <summary>
    ''' The error log row of ktrack_InsertApiErrorLog, as SmartService.WriteLog writes it. All
    ''' exceptions are swallowed.
    ''' </summary>
    Public Sub WriteLog(ByVal ErrDesc As String, ByVal ErrSrc As String, ByVal DateTime As Date, ByVal ErrIn As String, ByVal callid As String)
        InsertApiErrorLog(ErrDesc, ErrIn, DateTime, ErrSrc, DateTime.ToString(), callid, ErrIn & " (API Interface)")
    End Sub

    ''' <summary>
    ''' The same error log row keyed by the request's reference number.
    ''' </summary>
    Public Sub WriteLog_WithRef(ByVal Reqrefno As String, ByVal ErrDesc As String, ByVal ErrSrc As String, ByVal DateTime As Date, ByVal ErrIn As String, ByVal callid As String)
        InsertApiErrorLog(Reqrefno, ErrIn, DateTime, ErrDesc, ErrSrc, callid, ErrIn & " (DATALAYER)")
    End Sub

    Public Sub WriteLogNew(ByVal Reqrefno As String, ByVal ErrDesc As String, ByVal ErrSrc As String, ByVal DateTime As Date, ByVal ErrIn As String, ByVal callid As String)
        WriteLog_WithRef(Reqrefno, ErrDesc, ErrSrc, DateTime, ErrIn, callid)
    End Sub

    Private Sub InsertApiErrorLog(ByVal ErrorRef As String, ByVal ErrorIn As String, ByVal ErrorDate As Date, ByVal ErrorDesc As String, ByVal OtherInfo As String, ByVal ParameterInfo As String, ByVal ModuleName As String)
        Try
            Dim str As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim cn As New SqlConnection(TamperProofStringDecode(str, "KBCONSTR"))
            Dim da As New SqlDataAdapter("ktrack_InsertApiErrorLog", cn)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@ErrorRef", SqlDbType.VarChar, 20).Value = ErrorRef
            da.SelectCommand.Parameters.Add("@ErrorIn", SqlDbType.VarChar, 200).Value = ErrorIn
            da.SelectCommand.Parameters.Add("@ErrorDate", SqlDbType.DateTime).Value = ErrorDate
            da.SelectCommand.Parameters.Add("@ErrorDesc", SqlDbType.VarChar, 500).Value = ErrorDesc
            da.SelectCommand.Parameters.Add("@OtherInfo", SqlDbType.VarChar, 500).Value = OtherInfo
            da.SelectCommand.Parameters.Add("@ParameterInfo", SqlDbType.VarChar, 500).Value = ParameterInfo
            da.SelectCommand.Parameters.Add("@ModuleName", SqlDbType.VarChar, 100).Value = ModuleName
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(New DataSet)
        Catch ex As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' The display name of a custom fund (the signature of its mails), from
    ''' GetCustomFundDesc on KBOLT; "" when the fund has none or the lookup fails.
    ''' </summary>
    Public Function GetCustomFundDesc(ByVal customfund As String) As String
        Try
            Dim ds As New DataSet
            Dim str As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim cn As New SqlConnection(TamperProofStringDecode(str, "KBCONSTR"))
            Dim da As New SqlDataAdapter("GetCustomFundDesc", cn)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 20).Value = customfund & ""
            da.Fill(ds)
            If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                Return ds.Tables(0).Rows(0)(0).ToString()
            End If
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "GetCustomFundDesc", customfund)
        End Try
        Return ""
    End Function

    Private Shared lastUniqueID As Long
    ''' <summary>
    ''' A batch number from the clock (yyyyMMddHHmmssfff), raised past the last one given out so
    ''' two calls never share it.
    ''' </summary>
    Public Function GetUniqueID() As Long
        SyncLock GetType(CoreFunction)
            lastUniqueID = Math.Max(lastUniqueID + 1, CLng(DateTime.Now.ToString("yyyyMMddHHmmssfff")))
            Return lastUniqueID
        End SyncLock
    End Function

End Class
