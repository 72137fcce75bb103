' Each method in this part of GetData runs one stored procedure and returns the rows it yields as
' a DataSet. Every method works the same way: it reads an encoded connection string from
' appSettings, decodes it with TamperProofStringDecode under the KBCONSTR key, and builds a
' SqlDataAdapter in stored-procedure mode. It then adds VarChar parameters, sets a 1000-second
' timeout and fills a new DataSet. On any exception the method logs the inputs and returns an
' error DataSet with code 100 instead of throwing. The methods share no state, and each call opens
' its own connection, so they can be called in any order.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Web.Mail
Imports System.Web
Imports System.Math
Imports System.Data.Common
Imports System.Net.HttpWebRequest
Imports System.Net.HttpWebResponse
Imports System.Security.Cryptography
Imports System.IO.StreamReader

Partial Public Class GetData
    Implements IGetData

    Public Function SaveSWP_WEB(ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Optn As String, _
                            ByVal Acno As String, ByVal Withdrawaltype As String, ByVal Freq As String, ByVal Trdate As String, _
                            ByVal Stdt As String, ByVal Enddt As String, ByVal Noofwithdrawals As String, ByVal Amount As String, _
                            ByVal Branch As String, ByVal Trtype As String, ByVal Entby As String, ByVal Ihno As String, _
                            ByVal Refno As String, ByVal Batchno As String, ByVal Remarks As String, ByVal Errno As String, _
                            ByVal InvDistFlag As String, ByVal Scheduleddt As String, _
                            ByVal CustomFund As String) As DataSet Implements IGetData.SaveSWP_WEB
        Try
            Dim ec As New EncodingDecoding
            Dim ds As New DataSet

            Dim cmd As New SqlCommand
            ' If the KBOLT entry is missing, calling ToString on Nothing throws. The Catch turns
            ' that into the code-100 error DataSet instead of an unhandled failure.
            Dim encodedConnection As String = ConfigurationManager.AppSettings("KBOLT").ToString
            Dim Myconstr As SqlConnection = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim da As New SqlDataAdapter("KTRACK_SWPDataInsert_NET_web", Myconstr)
            ' Without StoredProcedure, the adapter would send the procedure name as a text batch,
            ' and the named parameters below would not bind as procedure arguments.
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Each input is declared as VarChar with an explicit size, so a longer string is cut
            ' to that size when it is sent.
            da.SelectCommand.Parameters.Add("@i_fund", SqlDbType.VarChar, 150).Value = Fund
            da.SelectCommand.Parameters.Add("@i_scheme", SqlDbType.VarChar, 150).Value = Scheme
            da.SelectCommand.Parameters.Add("@i_plan", SqlDbType.VarChar, 150).Value = Plan
            da.SelectCommand.Parameters.Add("@i_option", SqlDbType.VarChar, 150).Value = Optn
            da.SelectCommand.Parameters.Add("@i_acno", SqlDbType.VarChar, 150).Value = Acno
            da.SelectCommand.Parameters.Add("@i_withdrawaltype", SqlDbType.VarChar, 150).Value = Withdrawaltype
            da.SelectCommand.Parameters.Add("@i_freq", SqlDbType.VarChar, 150).Value = Freq
            da.SelectCommand.Parameters.Add("@i_trdate", SqlDbType.VarChar, 150).Value = Trdate
            da.SelectCommand.Parameters.Add("@i_stdt", SqlDbType.VarChar, 150).Value = Stdt
            da.SelectCommand.Parameters.Add("@i_enddt", SqlDbType.VarChar, 150).Value = Enddt
            da.SelectCommand.Parameters.Add("@i_noofwithdrawals", SqlDbType.VarChar, 150).Value = Noofwithdrawals
            da.SelectCommand.Parameters.Add("@i_amount", SqlDbType.VarChar, 150).Value = Amount
            da.SelectCommand.Parameters.Add("@i_branch", SqlDbType.VarChar, 150).Value = Branch
            da.SelectCommand.Parameters.Add("@i_trtype", SqlDbType.VarChar, 150).Value = Trtype
            da.SelectCommand.Parameters.Add("@i_entby", SqlDbType.VarChar, 150).Value = Entby
            ' The @o_ parameters keep the default Input direction and carry the caller's values.
            ' Anything the procedure assigns to them is not read back, so results reach the caller
            ' only through the result sets in ds.
            da.SelectCommand.Parameters.Add("@o_ihno", SqlDbType.VarChar, 150).Value = Ihno
            da.SelectCommand.Parameters.Add("@o_refno", SqlDbType.VarChar, 150).Value = Refno
            da.SelectCommand.Parameters.Add("@o_batchno", SqlDbType.VarChar, 150).Value = Batchno
            da.SelectCommand.Parameters.Add("@i_remarks", SqlDbType.VarChar, 150).Value = Remarks
            da.SelectCommand.Parameters.Add("@o_errno", SqlDbType.VarChar, 150).Value = Errno
            ' This flag is limited to 2 characters, unlike the 150 used for the fields above.
            da.SelectCommand.Parameters.Add("@InvDistFlag", SqlDbType.VarChar, 2).Value = InvDistFlag

            ' These two parameters exist only in this variant. CustomFund is capped at 10
            ' characters.
            da.SelectCommand.Parameters.Add("@Schedule_Date", SqlDbType.VarChar, 100).Value = Scheduleddt
            da.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = CustomFund

            ' The timeout is in seconds, so a slow insert may run for about 16.7 minutes before
            ' the command fails and the Catch path is taken.
            da.SelectCommand.CommandTimeout = 1000
            ' Fill opens the closed connection, adds one DataTable per result set returned by the
            ' procedure, and closes the connection again. If the procedure returns no result set,
            ' ds comes back with no tables.
            da.Fill(ds)
            Return ds

        Catch ex As Exception
            ' Joins most arguments with commas to make the log detail. Scheduleddt and CustomFund
            ' are not part of it. The timestamp goes through a current-culture string and back
            ' through CDate, which drops the sub-second part.
            WriteLog(ex.Message, ex.Source, CDate(DateTime.Now.ToString()), "SaveSWP_WEB ", Fund & "," & Acno & "," & Scheme & "," & Plan & "," & Optn & ",," & Acno & "," & Withdrawaltype & "," & Freq & "," & Trdate & "," & Stdt & "," & Enddt & "," & Noofwithdrawals & "," & Amount & "," & Branch & "," & Trtype & "," & Entby & "," & Ihno & "," & Refno & "," & Batchno & "," & Remarks & "," & Errno & "," & InvDistFlag)

            ' Failure still returns a DataSet, so callers must inspect its contents to tell an
            ' error from a normal result.
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Same call sequence as SaveSWP_WEB but without the schedule date and custom fund. It targets
    ''' KTRACK_SWPDataInsert_NET with the 21 parameters below.
    ''' </summary>
    Public Function SaveSWP(ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Optn As String, _
                        ByVal Acno As String, ByVal Withdrawaltype As String, ByVal Freq As String, ByVal Trdate As String, _
                        ByVal Stdt As String, ByVal Enddt As String, ByVal Noofwithdrawals As String, ByVal Amount As String, _
                        ByVal Branch As String, ByVal Trtype As String, ByVal Entby As String, ByVal Ihno As String, _
                        ByVal Refno As String, ByVal Batchno As String, ByVal Remarks As String, ByVal Errno As String, _
                        ByVal InvDistFlag As String) As DataSet Implements IGetData.SaveSWP
        Try
            Dim ec As New EncodingDecoding
            Dim ds As New DataSet

            Dim cmd As New SqlCommand
            Dim encodedConnection As String = ConfigurationManager.AppSettings("KBOLT").ToString
            Dim Myconstr As SqlConnection = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim da As New SqlDataAdapter("KTRACK_SWPDataInsert_NET", Myconstr)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' The parameter names, sizes and order match SaveSWP_WEB, so a change to a shared
            ' field usually needs to be made in both methods.
            da.SelectCommand.Parameters.Add("@i_fund", SqlDbType.VarChar, 150).Value = Fund
            da.SelectCommand.Parameters.Add("@i_scheme", SqlDbType.VarChar, 150).Value = Scheme
            da.SelectCommand.Parameters.Add("@i_plan", SqlDbType.VarChar, 150).Value = Plan
            da.SelectCommand.Parameters.Add("@i_option", SqlDbType.VarChar, 150).Value = Optn
            da.SelectCommand.Parameters.Add("@i_acno", SqlDbType.VarChar, 150).Value = Acno
            da.SelectCommand.Parameters.Add("@i_withdrawaltype", SqlDbType.VarChar, 150).Value = Withdrawaltype
            da.SelectCommand.Parameters.Add("@i_freq", SqlDbType.VarChar, 150).Value = Freq
            da.SelectCommand.Parameters.Add("@i_trdate", SqlDbType.VarChar, 150).Value = Trdate
            da.SelectCommand.Parameters.Add("@i_stdt", SqlDbType.VarChar, 150).Value = Stdt
            da.SelectCommand.Parameters.Add("@i_enddt", SqlDbType.VarChar, 150).Value = Enddt
            da.SelectCommand.Parameters.Add("@i_noofwithdrawals", SqlDbType.VarChar, 150).Value = Noofwithdrawals
            da.SelectCommand.Parameters.Add("@i_amount", SqlDbType.VarChar, 150).Value = Amount
            da.SelectCommand.Parameters.Add("@i_branch", SqlDbType.VarChar, 150).Value = Branch
            da.SelectCommand.Parameters.Add("@i_trtype", SqlDbType.VarChar, 150).Value = Trtype
            da.SelectCommand.Parameters.Add("@i_entby", SqlDbType.VarChar, 150).Value = Entby
            da.SelectCommand.Parameters.Add("@o_ihno", SqlDbType.VarChar, 150).Value = Ihno
            da.SelectCommand.Parameters.Add("@o_refno", SqlDbType.VarChar, 150).Value = Refno
            da.SelectCommand.Parameters.Add("@o_batchno", SqlDbType.VarChar, 150).Value = Batchno
            da.SelectCommand.Parameters.Add("@i_remarks", SqlDbType.VarChar, 150).Value = Remarks
            da.SelectCommand.Parameters.Add("@o_errno", SqlDbType.VarChar, 150).Value = Errno
            da.SelectCommand.Parameters.Add("@InvDistFlag", SqlDbType.VarChar, 2).Value = InvDistFlag

            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            Return ds

        Catch ex As Exception
            ' The log label "SaveSWP " separates these entries from the _WEB variant, which
            ' otherwise writes the same detail layout.
            WriteLog(ex.Message, ex.Source, CDate(DateTime.Now.ToString()), "SaveSWP ", Fund & "," & Acno & "," & Scheme & "," & Plan & "," & Optn & ",," & Acno & "," & Withdrawaltype & "," & Freq & "," & Trdate & "," & Stdt & "," & Enddt & "," & Noofwithdrawals & "," & Amount & "," & Branch & "," & Trtype & "," & Entby & "," & Ihno & "," & Refno & "," & Batchno & "," & Remarks & "," & Errno & "," & InvDistFlag)

            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Only Refno is sent to ktrack_getstp_swp_web, as VarChar(20). Fund is used only in the error
    ''' log.
    ''' </summary>
    Public Function ShowSTPSWPConfirmation(ByVal Fund As String, ByVal Refno As String) As DataSet Implements IGetData.ShowSTPSWPConfirmation
        Try
            Dim ec As New EncodingDecoding
            Dim ds As New DataSet

            Dim cmd As New SqlCommand
            Dim encodedConnection As String = ConfigurationManager.AppSettings("KBOLT").ToString
            Dim Myconstr As SqlConnection = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim da As New SqlDataAdapter("ktrack_getstp_swp_web", Myconstr)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' A reference number longer than 20 characters is cut before the lookup, so it may
            ' match a different record or none.
            da.SelectCommand.Parameters.Add("@refno", SqlDbType.VarChar, 20).Value = Refno

            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            Return ds

        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, CDate(DateTime.Now.ToString()), "ShowSTPSWPConfirmation ", Fund & "," & Refno)

            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Reads its connection from a separate appSettings entry rather than KBOLT, but decodes it
    ''' with the same KBCONSTR key. Reqno is not sent to the procedure and is used only to tag the
    ''' log entry and the error result.
    ''' </summary>
    Public Function GET_RedBankDetailsData(ByVal Reqno As String, _
                                           ByVal Fund As String, _
                                           ByVal Acno As String, _
                                           ByVal Trtype As String) As DataSet Implements IGetData.GET_RedBankDetailsData

        ' Declared outside Try because it is filled only in the Catch block, to record the
        ' parameters that were sent.
        Dim Req_str As String
        Try

            Dim ec As New EncodingDecoding
            Dim ds As New DataSet

            Dim cmd As New SqlCommand
            Dim encodedConnection As String = ConfigurationManager.AppSettings("KARVYMFS").ToString
            Dim Myconstr As SqlConnection = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim da As New SqlDataAdapter("ktrack_red_bankdetails", Myconstr)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Fund, Acno and Trtype are each limited to 20 characters.
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 20).Value = Fund
            da.SelectCommand.Parameters.Add("@acno", SqlDbType.VarChar, 20).Value = Acno
            da.SelectCommand.Parameters.Add("@trtype", SqlDbType.VarChar, 20).Value = Trtype


            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            Return ds

        Catch ex As Exception
            ' Records the call in name=value form. For example, Fund "A", Acno "1" and Trtype "R"
            ' give "@fund=A,@acno=1,@trtype=R".
            Req_str = "@fund=" & Fund & ",@acno=" & Acno & ",@trtype=" & Trtype
            ' Logs under the procedure name rather than the method name, and attaches Reqno so the
            ' entry can be matched to the request.
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, CDate(DateTime.Now.ToString()), "ktrack_red_bankdetails ", Req_str)
            ' The refno variant of the error DataSet receives Reqno, so the caller can tie the
            ' failure to its request.
            Return GetErrorcode_refno(100, "Error occured while processing the Request ", Reqno)
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Calls Ktrack_TrxnData_funds_V17 with the pan, user id, distribution flag and custom-fund
    ''' code. As in GET_RedBankDetailsData, Reqno is used only on the error path.
    ''' </summary>
    Public Function GET_TransactionFunds(ByVal Reqno As String, _
                                           ByVal pan As String, _
                                           ByVal Userid As String, _
                                           ByVal invdstflg As String, _
                                           ByVal customfund As String) As DataSet Implements IGetData.GET_TransactionFunds
        Dim req_tr As String
        Try


            Dim ec As New EncodingDecoding
            Dim ds As New DataSet

            Dim cmd As New SqlCommand
            Dim encodedConnection As String = ConfigurationManager.AppSettings("KBOLT").ToString
            Dim Myconstr As SqlConnection = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim da As New SqlDataAdapter("Ktrack_TrxnData_funds_V17", Myconstr)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' The sizes differ per field: pan 25, user id 50, and the two flags 5 each. Longer
            ' values are cut to these sizes.
            da.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 25).Value = pan
            da.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar, 50).Value = Userid
            da.SelectCommand.Parameters.Add("@i_invdstflg", SqlDbType.VarChar, 5).Value = invdstflg
            da.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 5).Value = customfund


            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            Return ds

        Catch ex As Exception
            ' Only pan goes into the log detail; Userid, invdstflg and customfund are left out.
            req_tr = "@pan=" & pan
            ' The label is the procedure name followed by a space, matching the style used in
            ' GET_RedBankDetailsData.
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, CDate(DateTime.Now.ToString()), "Ktrack_TrxnData_funds_V17 ", req_tr)
            Return GetErrorcode_refno(100, "Error occured while processing the Request ", Reqno)
        Finally

        End Try
    End Function


End Class
