' Runs stored procedures for pausing, ending and cancelling SIPs, plus translation text and link
' logging, and returns each result as a DataSet. Every method follows the same path: read a
' connection string from appSettings, keyed by the fund code or by a fixed key, decode it with
' TamperProofStringDecode and "KBCONSTR", bind the inputs as stored-procedure parameters, and call
' SqlDataAdapter.Fill. The methods share no state and need no call order, since each call builds
' its own connection and adapter. On failure the functions do not throw: they log with the request
' number and return an error DataSet built by GetErrorcode_refno or GetErrorcode with code 100, so
' callers must check what comes back.
Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports Microsoft.Reporting.WebForms
Imports System.ServiceModel.Web
Imports System.Configuration
Imports System.Security.Cryptography
Imports PrisavoDataMasking
Imports PrisavoBusinessAccessLayer
Imports System.Dynamic
Imports System.Drawing
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports iTextSharp.text.html
Imports System.Net.Mail
Imports OnlineCalculators

Partial Public Class GetData


#Region "Pause SIpValidations"

    ''' <summary>
    ''' This function is used to Get PausesipValidations according to  Input value
    ''' </summary>
    ''' <param name="Reqno">Request no</param>
    ''' <param name="Fund"> fund</param>
    ''' <param name="scheme">scheme</param>
    ''' <param name="plan">plan</param>
    ''' <param name="acno">accountnumber</param>
    ''' <param name="pauseihno">pauseihno</param>
    ''' <param name="sipregihno">sipregihno</param>
    ''' <param name="freq">freq</param>
    ''' <param name="sipstdt">sipstdt</param>
    ''' <param name="sipenddt">sipenddt</param>
    ''' <param name="pausesipstdt">pausesipstdt</param>
    ''' <param name="pausesipenddt">pausesipenddt</param>
    ''' <param name="amt">amt</param>
    ''' <param name="reportingdt">reportingdt</param>
    ''' <returns>System.Data.DataSet</returns>
    Public Function Fn_PauseSIPValidations(ByVal Reqno As String, ByVal Fund As String, ByVal scheme As String, ByVal plan As String, ByVal acno As String, _
                                           ByVal pauseihno As String, ByVal sipregihno As String, ByVal freq As String, ByVal sipstdt As String, ByVal sipenddt As String, _
                                           ByVal pausesipstdt As String, ByVal pausesipenddt As String, ByVal amt As String, ByVal reportingdt As String) As System.Data.DataSet
        Dim errorcode As String

        ' In VB, Nothing compares equal to "", so a null or empty account number, pause IH number,
        ' registration IH number or amount is sent as "0", while empty dates and frequency go
        ' through unchanged.
        acno = If(acno = "", 0, acno)
        pauseihno = If(pauseihno = "", 0, pauseihno)
        sipregihno = If(sipregihno = "", 0, sipregihno)
        amt = If(amt = "", 0, amt)
        Dim EncDec As New EncodingDecoding
        Dim ds As New DataSet
        Dim sqlcmd As New SqlClient.SqlCommand
        Try
            ' The trimmed fund code is itself the appSettings key that picks the database. If the
            ' key is missing, AppSettings returns Nothing, .ToString throws, and the Catch returns
            ' the error DataSet.
            Dim prdconstr As String = System.Configuration.ConfigurationManager.AppSettings(Trim(Fund)).ToString
            Dim cnt As New SqlClient.SqlConnection(TamperProofStringDecode(prdconstr, "KBCONSTR"))
            ' Fill opens the connection if it is closed and closes it again afterwards, so no
            ' explicit Open or Close is needed here.
            Dim adapter As New SqlClient.SqlDataAdapter("ktrack_PauseSIPValidations", cnt)
            adapter.SelectCommand.CommandType = Data.CommandType.StoredProcedure
            ' A VarChar parameter with a fixed size sends at most that many characters. For
            ' example, a scheme of "ABCD" with size 3 reaches the procedure as "ABC".
            adapter.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 10).Value = Fund
            adapter.SelectCommand.Parameters.Add("@Sch", SqlDbType.VarChar, 3).Value = scheme
            adapter.SelectCommand.Parameters.Add("@Pln", SqlDbType.VarChar, 3).Value = plan
            adapter.SelectCommand.Parameters.Add("@Acno", SqlDbType.VarChar, 15).Value = acno
            adapter.SelectCommand.Parameters.Add("@PauseIHno", SqlDbType.VarChar, 15).Value = pauseihno
            adapter.SelectCommand.Parameters.Add("@SIPRegIhno", SqlDbType.VarChar, 15).Value = sipregihno
            adapter.SelectCommand.Parameters.Add("@Freq", SqlDbType.VarChar, 8).Value = freq
            adapter.SelectCommand.Parameters.Add("@SIPStartdt", SqlDbType.VarChar, 30).Value = sipstdt
            adapter.SelectCommand.Parameters.Add("@SIPEnddt", SqlDbType.VarChar, 30).Value = sipenddt
            ' With no size given, the parameter size is taken from the length of the value, so
            ' this start date is not cut the way the 30-character end date is.
            adapter.SelectCommand.Parameters.Add("@PauseSIPStartdt", SqlDbType.VarChar).Value = pausesipstdt
            adapter.SelectCommand.Parameters.Add("@PauseSIPEnddt", SqlDbType.VarChar, 30).Value = pausesipenddt
            adapter.SelectCommand.Parameters.Add("@Amt", SqlDbType.VarChar, 50).Value = amt
            adapter.SelectCommand.Parameters.Add("@Reportingdt", SqlDbType.VarChar, 40).Value = reportingdt
            ' The timeout is in seconds, so the procedure may run for about 16 minutes before the
            ' call fails into the Catch.
            adapter.SelectCommand.CommandTimeout = 1000
            ' Each result set the procedure returns becomes one table, named "Table", "Table1" and
            ' so on, because no names are assigned here.
            adapter.Fill(ds)
            Return ds
        Catch ex As Exception
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString(), "ktrack_PauseSIPValidations", errorcode)
            ' The error is returned as a DataSet rather than thrown, so callers tell success from
            ' failure by the content of what comes back.
            Return GetErrorcode_refno(100, "Error occured while processing the Request ", Reqno)
        Finally
        End Try
    End Function

#End Region

#Region "Pausesiv enddate dynamic"

    ''' <summary>
    ''' this function is execute to get date based upon the dynamic
    ''' </summary>
    ''' <param name="ReqNo">ReqNo</param>
    ''' <param name="srtdt">srtdt</param>
    ''' <param name="count">count</param>
    ''' <param name="fund">fund</param>
    ''' <returns>System.Data.DataSet</returns>
    Public Function Ktrack_PauseSipEnddt(ByVal ReqNo As String, ByVal srtdt As String, ByVal count As String, ByVal fund As String) As System.Data.DataSet
        ' The whole body sits inside Try, so a missing config key or a null fund, which fails at
        ' fund.Trim, also ends in the error DataSet instead of an exception.
        Try
            Dim EncDec As New EncodingDecoding
            Dim ds As New DataSet
            Dim sqlcmd As New SqlClient.SqlCommand
            Dim prdconstr As String = System.Configuration.ConfigurationManager.AppSettings(fund.Trim).ToString
            Dim cnt As New SqlClient.SqlConnection(TamperProofStringDecode(prdconstr, "KBCONSTR"))
            Dim adapter As New SqlClient.SqlDataAdapter("ktrack_PauseSIPEnddateDecider", cnt)
            adapter.SelectCommand.CommandType = Data.CommandType.StoredProcedure
            ' Both the start date and the count go as untyped-length strings, so any date format
            ' or number parsing happens inside the procedure.
            adapter.SelectCommand.Parameters.Add("@Stardt", SqlDbType.VarChar).Value = srtdt
            adapter.SelectCommand.Parameters.Add("@CNT", SqlDbType.VarChar).Value = count
            adapter.SelectCommand.CommandTimeout = 1000
            adapter.Fill(ds)
            ' Naming the tables lets callers read them as "Dtinformation" and "DtData" whatever
            ' order the procedure's index names would give. If the procedure returns no result set
            ' at all, Tables(0) in the Else branch throws and the error DataSet is returned.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            ' The inputs are joined as key=value pairs in query-string style, for example
            ' "Fund=ABC&Startdt=01/01/2020&Count=3", so the log entry shows what was requested.
            Dim para As String = "Fund=" & fund & "&Startdt=" & srtdt & "&Count=" & count
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, Date.Now.ToString(), "ktrack_PauseSIPEnddateDecider", para)
            ' Unlike the other functions, this path uses GetErrorcode and puts the request number
            ' in front of the message text instead of passing it separately.
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function

#End Region

#Region "Pause SIP Cancellation"
    ''' <summary>
    ''' Fetches SIP cancellation reporting details for one account and transaction type from the
    ''' fund's own database, using SIPCancellationReportingdet_Revised. It returns the procedure's
    ''' result sets as they are, or the error DataSet if anything fails.
    ''' </summary>
    Public Function Fn_SchemesPauseSipCancelation( _
      ByVal Reqno As String _
      , ByVal Fund As String _
      , ByVal acno As String _
      , ByVal trtype As String _
      ) As System.Data.DataSet
        Dim errorcode As String
        Dim EncDec As New EncodingDecoding
        Dim ds As New DataSet
        Dim sqlcmd As New SqlClient.SqlCommand
        Try
            Dim prdconstr As String = System.Configuration.ConfigurationManager.AppSettings(Trim(Fund)).ToString
            Dim cnt As New SqlClient.SqlConnection(TamperProofStringDecode(prdconstr, "KBCONSTR"))
            Dim adapter As New SqlClient.SqlDataAdapter("SIPCancellationReportingdet_Revised", cnt)
            adapter.SelectCommand.CommandType = Data.CommandType.StoredProcedure
            ' Here @fund is limited to 3 characters, while the validation call allows 10, so a
            ' longer fund code reaches this procedure cut short even though the full code chose
            ' the connection.
            adapter.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 3).Value = Fund
            adapter.SelectCommand.Parameters.Add("@acno", SqlDbType.VarChar, 15).Value = acno
            adapter.SelectCommand.Parameters.Add("@trtype", SqlDbType.VarChar, 10).Value = trtype
            adapter.SelectCommand.CommandTimeout = 1000
            adapter.Fill(ds)
            Return ds
        Catch ex As Exception
            ' The procedure name is logged with a trailing space, and errorcode is passed as the
            ' last log field.
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString(), "SIPCancellationReportingdet_Revised ", errorcode)
            Return GetErrorcode_refno(100, "Error occured while processing the Request ", Reqno)
        Finally

        End Try
    End Function

#End Region

#Region "SIP pause Functionality and other"
    ''' <summary>
    ''' Sends a full SIP modification record, covering old and new scheme, plan and option, SIP
    ''' dates, amount, frequency, cheque and broker details, to ktrack_Modifysip. It returns
    ''' whatever result sets the procedure produces.
    ''' </summary>
    Public Function Fn_SIPPause( _
      ByVal Reqno As String _
      , ByVal Fund As String _
      , ByVal oldscheme As String _
      , ByVal oldplan As String _
      , ByVal newscheme As String _
      , ByVal newplan As String _
      , ByVal oldoption As String _
      , ByVal newoption As String _
      , ByVal acno As String _
      , ByVal trdate As String _
      , ByVal branch As String _
      , ByVal trtype As String _
      , ByVal lname As String _
      , ByVal entby As String _
      , ByVal ihno As String _
      , ByVal refno As String _
      , ByVal batchno As String _
      , ByVal rcpno As String _
      , ByVal appldt As String _
      , ByVal termdt As String _
      , ByVal cycledtpart As String _
      , ByVal cycleihno As String _
      , ByVal amt As String _
      , ByVal remarks As String _
      , ByVal barcode As String _
      , ByVal slno As String _
      , ByVal mobile As String _
      , ByVal subTrType As String _
      , ByVal allotmentFlag As String _
      , ByVal dpid As String _
      , ByVal clientid As String _
      , ByVal cmlflag As String _
      , ByVal distributorid As String _
      , ByVal subBrokerCode As String _
      , ByVal sipstdt As String _
      , ByVal sipenddt As String _
      , ByVal sipamt As String _
      , ByVal sipfreq As String _
      , ByVal chqtype As String _
      , ByVal chqbank As String _
      , ByVal noofinst As String _
      , ByVal invdistflag As String _
      , ByVal customfund As String _
      ) As System.Data.DataSet
        Dim errorcode As String
        Dim EncDec As New EncodingDecoding
        Dim ds As New DataSet
        Dim sqlcmd As New SqlClient.SqlCommand
        Try
            ' The connection comes from the fixed "KBOLT" key, not from Fund, so every fund's
            ' modification goes to the same database, and Fund travels only as a parameter.
            Dim prdconstr As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString
            Dim cnt As New SqlClient.SqlConnection(TamperProofStringDecode(prdconstr, "KBCONSTR"))
            Dim adapter As New SqlClient.SqlDataAdapter("ktrack_Modifysip", cnt)
            adapter.SelectCommand.CommandType = Data.CommandType.StoredProcedure
            adapter.SelectCommand.Parameters.Add("@i_fund", SqlDbType.VarChar, 10).Value = Fund
            adapter.SelectCommand.Parameters.Add("@i_old_scheme", SqlDbType.VarChar, 4).Value = oldscheme
            adapter.SelectCommand.Parameters.Add("@i_old_plan", SqlDbType.VarChar, 4).Value = oldplan
            adapter.SelectCommand.Parameters.Add("@i_New_scheme", SqlDbType.VarChar, 4).Value = newscheme
            adapter.SelectCommand.Parameters.Add("@i_New_plan", SqlDbType.VarChar, 4).Value = newplan
            ' The options are single characters, so anything past the first character of oldoption
            ' or newoption is dropped.
            adapter.SelectCommand.Parameters.Add("@i_old_option", SqlDbType.VarChar, 1).Value = oldoption
            adapter.SelectCommand.Parameters.Add("@i_new_option", SqlDbType.VarChar, 1).Value = newoption
            adapter.SelectCommand.Parameters.Add("@i_acno", SqlDbType.VarChar, 15).Value = acno
            adapter.SelectCommand.Parameters.Add("@i_trdate", SqlDbType.VarChar, 15).Value = trdate
            adapter.SelectCommand.Parameters.Add("@i_branch", SqlDbType.VarChar, 8).Value = branch
            adapter.SelectCommand.Parameters.Add("@i_trtype", SqlDbType.VarChar, 8).Value = trtype
            adapter.SelectCommand.Parameters.Add("@i_lname", SqlDbType.VarChar, 80).Value = lname
            adapter.SelectCommand.Parameters.Add("@i_entby", SqlDbType.VarChar, 40).Value = entby
            ' The "@o_" parameters are added with the default Input direction, so the ihno, refno
            ' and batchno values are only sent and never read back. Any generated numbers must
            ' come from the returned tables.
            adapter.SelectCommand.Parameters.Add("@o_ihno", SqlDbType.VarChar, 15).Value = ihno
            adapter.SelectCommand.Parameters.Add("@o_refno", SqlDbType.VarChar, 15).Value = refno
            adapter.SelectCommand.Parameters.Add("@o_batchno", SqlDbType.VarChar, 15).Value = batchno
            adapter.SelectCommand.Parameters.Add("@i_rcpno", SqlDbType.VarChar, 30).Value = rcpno
            adapter.SelectCommand.Parameters.Add("@i_appldt", SqlDbType.VarChar, 30).Value = appldt
            adapter.SelectCommand.Parameters.Add("@i_termdt", SqlDbType.VarChar, 15).Value = termdt
            adapter.SelectCommand.Parameters.Add("@i_cycledtpart", SqlDbType.VarChar, 2).Value = cycledtpart
            adapter.SelectCommand.Parameters.Add("@i_cycleihno", SqlDbType.VarChar, 15).Value = cycleihno
            adapter.SelectCommand.Parameters.Add("@i_amt", SqlDbType.VarChar, 15).Value = amt
            adapter.SelectCommand.Parameters.Add("@i_remarks", SqlDbType.VarChar, 500).Value = remarks
            adapter.SelectCommand.Parameters.Add("@i_barcode", SqlDbType.VarChar, 40).Value = barcode
            adapter.SelectCommand.Parameters.Add("@i_slno", SqlDbType.VarChar, 40).Value = slno
            adapter.SelectCommand.Parameters.Add("@i_mobile", SqlDbType.VarChar, 30).Value = mobile
            adapter.SelectCommand.Parameters.Add("@i_subTrType", SqlDbType.VarChar, 20).Value = subTrType
            adapter.SelectCommand.Parameters.Add("@i_allotmentFlag", SqlDbType.VarChar, 1).Value = allotmentFlag
            adapter.SelectCommand.Parameters.Add("@i_dpid", SqlDbType.VarChar, 20).Value = dpid
            adapter.SelectCommand.Parameters.Add("@i_clientid", SqlDbType.VarChar, 20).Value = clientid
            adapter.SelectCommand.Parameters.Add("@i_cmlflag", SqlDbType.VarChar, 1).Value = cmlflag
            adapter.SelectCommand.Parameters.Add("@i_disitributorid", SqlDbType.VarChar, 20).Value = distributorid
            adapter.SelectCommand.Parameters.Add("@i_subBrokerCode", SqlDbType.VarChar, 40).Value = subBrokerCode
            adapter.SelectCommand.Parameters.Add("@i_Sipstdt", SqlDbType.VarChar, 40).Value = sipstdt
            adapter.SelectCommand.Parameters.Add("@i_Sipenddt", SqlDbType.VarChar, 40).Value = sipenddt
            adapter.SelectCommand.Parameters.Add("@i_SipAmt", SqlDbType.VarChar).Value = sipamt
            adapter.SelectCommand.Parameters.Add("@i_sipfreq", SqlDbType.VarChar, 30).Value = sipfreq
            adapter.SelectCommand.Parameters.Add("@i_chqtype", SqlDbType.VarChar, 50).Value = chqtype
            adapter.SelectCommand.Parameters.Add("@i_chqbank", SqlDbType.VarChar, 40).Value = chqbank
            ' For Int the size of 50 has no effect. The string noofinst is converted to an integer
            ' when the command runs, so an empty or non-numeric value makes Fill fail and the
            ' error DataSet is returned.
            adapter.SelectCommand.Parameters.Add("@i_noofinst", SqlDbType.Int, 50).Value = noofinst
            adapter.SelectCommand.Parameters.Add("@InvDistFlag", SqlDbType.VarChar, 1).Value = invdistflag
            adapter.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = customfund
            adapter.SelectCommand.CommandTimeout = 1000
            adapter.Fill(ds)
            Return ds
        Catch ex As Exception
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString(), "ktrack_Modifysip ", errorcode)
            Return GetErrorcode_refno(100, "Error occured while processing the Request ", Reqno)
        Finally

        End Try
    End Function
#End Region

#Region "Get Google tranlator data"
    ''' <summary>
    ''' Loads translation text for a given type and language from the database under the fixed
    ''' "KARVYMFS" key, through KTrack_Translationdata.
    ''' </summary>
    Public Function Fn_GetGoogleTransalation( _
      ByVal Reqno As String _
      , ByVal Userid As String _
      , ByVal Type As String _
      , ByVal Lang As String _
      ) As System.Data.DataSet
        Dim errorcode As String
        Dim EncDec As New EncodingDecoding
        Dim ds As New DataSet
        Dim sqlcmd As New SqlClient.SqlCommand
        Try
            Dim prdconstr As String = System.Configuration.ConfigurationManager.AppSettings("KARVYMFS").ToString
            Dim cnt As New SqlClient.SqlConnection(TamperProofStringDecode(prdconstr, "KBCONSTR"))
            Dim adapter As New SqlClient.SqlDataAdapter("KTrack_Translationdata", cnt)
            adapter.SelectCommand.CommandType = Data.CommandType.StoredProcedure
            ' Only the type and language reach the procedure, each cut to 10 characters. Reqno is
            ' used only for error logging and the error result.
            adapter.SelectCommand.Parameters.Add("@type", SqlDbType.VarChar, 10).Value = Type
            adapter.SelectCommand.Parameters.Add("@Lang", SqlDbType.VarChar, 10).Value = Lang
            adapter.SelectCommand.CommandTimeout = 1000
            adapter.Fill(ds)
            Return ds
        Catch ex As Exception
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString(), "ktrack_Modifysip ", errorcode)
            Return GetErrorcode_refno(100, "Error occured while processing the Request ", Reqno)
        Finally

        End Try
    End Function
#End Region

#Region "Get pause sip dates"
    ''' <summary>
    ''' Fetches the pause dates for one SIP registration, identified by fund and IH number, through
    ''' Ktrack_sippausedate, and names the result tables the same way as Ktrack_PauseSipEnddt.
    ''' </summary>
    Public Function Fn_Ktrack_sippausedate(ByVal ReqNo As String, ByVal fund As String, ByVal ihno As String) As System.Data.DataSet
        Try
            Dim EncDec As New EncodingDecoding
            Dim ds As New DataSet
            Dim sqlcmd As New SqlClient.SqlCommand

            ' Here fund is used without trimming, both as the appSettings key and as the @fund
            ' value, so it must match the config key exactly.
            Dim prdconstr As String = System.Configuration.ConfigurationManager.AppSettings(fund).ToString
            Dim cnt As New SqlClient.SqlConnection(TamperProofStringDecode(prdconstr, "KBCONSTR"))
            Dim adapter As New SqlClient.SqlDataAdapter("Ktrack_sippausedate", cnt)

            adapter.SelectCommand.CommandType = Data.CommandType.StoredProcedure
            adapter.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar).Value = fund
            adapter.SelectCommand.Parameters.Add("@ihno", SqlDbType.VarChar).Value = ihno

            adapter.SelectCommand.CommandTimeout = 1000
            adapter.Fill(ds)
            ' With two or more result sets the first two are named "Dtinformation" and "DtData".
            ' With none, Tables(0) throws and the Catch returns the error DataSet.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"

            End If
            Return ds

        Catch ex As Exception
            Dim para As String = "fund=" & fund & "&ihno=" & ihno
            ' The log records the method name instead of the procedure name, together with the
            ' fund and IH number as key=value pairs.
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, Date.Now.ToString(), "Fn_Ktrack_sippausedate", para)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try

    End Function
#End Region

#Region "Save transaction linklog"
    ''' <summary>
    ''' Records one transaction-link event in the KBOLT database by running
    ''' Ktrack_TransactionLinkLog. Being a Sub, it hands nothing back: the filled DataSet is
    ''' discarded, and any error is only written to the log, so callers cannot tell whether the row
    ''' was saved.
    ''' </summary>
    Public Sub Ktrack_SaveLinkLog(ByVal refno As String, ByVal appno As String, ByVal Fund As String, ByVal Userid As String, ByVal URL As String, ByVal Trtype As String, ByVal Desc As String, ByVal LinkStatus As String, ByVal Email As String, ByVal ErrorDesc As String)
        Try

            Dim EncDec As New EncodingDecoding
            Dim ds As New DataSet
            Dim sqlcmd As New SqlClient.SqlCommand
            Dim prdconstr As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString
            Dim cnt As New SqlClient.SqlConnection(TamperProofStringDecode(prdconstr, "KBCONSTR"))
            Dim adapter As New SqlClient.SqlDataAdapter("Ktrack_TransactionLinkLog", cnt)
            adapter.SelectCommand.CommandType = Data.CommandType.StoredProcedure
            ' refno is bound as Int, so a value that is not numeric fails when the command runs
            ' and ends up in the Catch instead of the database.
            adapter.SelectCommand.Parameters.Add("@RefNo", SqlDbType.Int).Value = refno
            adapter.SelectCommand.Parameters.Add("@Appno", SqlDbType.VarChar, 20).Value = appno
            adapter.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar, 200).Value = Fund
            adapter.SelectCommand.Parameters.Add("@UserId", SqlDbType.VarChar, 500).Value = Userid
            adapter.SelectCommand.Parameters.Add("@URL", SqlDbType.VarChar).Value = URL
            adapter.SelectCommand.Parameters.Add("@trtype", SqlDbType.VarChar, 500).Value = Trtype
            adapter.SelectCommand.Parameters.Add("@Desc", SqlDbType.VarChar, 500).Value = Desc
            ' The parameter name "@LinkStuats" must match the procedure's own parameter name
            ' exactly. A LinkStatus longer than 3000 characters is cut to that length.
            adapter.SelectCommand.Parameters.Add("@LinkStuats", SqlDbType.VarChar, 3000).Value = LinkStatus
            adapter.SelectCommand.Parameters.Add("@Email", SqlDbType.VarChar, 200).Value = Email
            adapter.SelectCommand.Parameters.Add("@ErrorDesc", SqlDbType.VarChar, 100).Value = ErrorDesc
            adapter.SelectCommand.CommandTimeout = 1000
            adapter.Fill(ds)
        Catch ex As Exception
            ' This path uses WriteLog, with fixed category text and no request number, and does
            ' not rethrow, so a failed save stays silent apart from the log entry.
            WriteLog(ex.Message, "Ktrack_SaveLinkLog", Date.Now, "customfund", "")
        End Try
    End Sub


#End Region


End Class
