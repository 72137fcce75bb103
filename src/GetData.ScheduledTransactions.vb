Imports System.Web
Imports System.Web.Services
Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.Data.SqlClient
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Text
Imports System.Security.Cryptography
Imports System.Configuration
Imports System.Web.Mail
Imports System.Net
Imports System.Net.Mail
Imports System.Web.HttpContext
Imports ValneTia.apiservice
Imports ValneTia.validations
Imports ValneTia.eWorldAPI

Partial Public Class GetData


    Public Function sendeKYCMail(ByVal Reqno As String, ByVal InvName As String, ByVal InvEmail As String, ByVal InvPan As String, ByVal InvMobile As String, ByVal DistName As String, ByVal DistUserId As String, ByVal Url As String, ByVal ArnCode As String, ByVal InvDistFlag As String, ByVal customfund As String) As DataSet
        Try
            Dim ds As New DataSet

            ds = New DataSet
            Dim ds1 As DataSet
            Dim ds2 As New DataSet

            ' Both mail calls always run. A failure in the investor mail does not stop the
            ' distributor mail from being attempted.
            ds = eKYCMail_Investor(Reqno, InvName, InvEmail, InvPan, InvMobile, Url, InvDistFlag, customfund)
            ds1 = eKYCMail_Dist(Reqno, InvName, InvEmail, InvPan, InvMobile, DistName, DistUserId, Url, ArnCode, InvDistFlag, customfund)
            Dim dt As New DataTable
            dt.Columns.Add("Error_Code")
            dt.Columns.Add("Error_Message")
            dt.Columns.Add("EncryptionFlag")
            ' Both first tables must have an Error_Code column. If either lacks it, ds2 stays an
            ' empty DataSet, the Tables(0) access below throws, and the caller gets code 100.
            If ds.Tables(0).Columns.Contains("Error_Code") And ds1.Tables(0).Columns.Contains("Error_Code") Then
                ' Rows(0) assumes each first table has at least one row. An empty table throws
                ' into the outer catch.
                If ds.Tables(0).Rows(0)("Error_Code") = "0" And ds1.Tables(0).Rows(0)("Error_Code") = "0" Then
                    ' A failure while building the success row is only logged here. ds2 may then
                    ' hold no table, so the naming below throws and the outer catch returns code
                    ' 100.
                    Try
                        Dim dr1 As DataRow = dt.NewRow
                        dr1("Error_Code") = "0"
                        dr1("Error_Message") = "Email sent successfully"
                        dr1("EncryptionFlag") = "Y"
                        dt.Rows.Add(dr1)
                        ds2.Tables.Add(dt)
                    Catch ex As Exception
                        Dim Body As String = "InvName=" & InvName & ",invemail=" & InvEmail & ",invpan=" & InvPan & ",invmobile=" & InvMobile & "distname=" & DistName & ",distuserid=" & DistUserId & ",url=" & Url & ",arncode=" & ArnCode
                        WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString, "eKYCMailSend", Body)
                    End Try
                Else
                    ' When at least one side failed, a non-zero investor result is returned. The
                    ' distributor result is returned only when the investor reported "0". For
                    ' example, investor "5" and distributor "7" returns the investor set.
                    If ds.Tables(0).Rows(0)("Error_Code") <> "0" Then
                        ds2 = ds
                    Else
                        ds2 = ds1
                    End If
                End If
            End If

            ' Renaming follows the same Dtinformation/DtData rule as the other calls, so a
            ' forwarded mail result with two tables keeps its second table reachable as DtData.
            ds2.Tables(0).TableName = "Dtinformation"
            If ds2.Tables.Count > 1 Then
                ds2.Tables(0).TableName = "Dtinformation"
                ds2.Tables(1).TableName = "DtData"
            Else
                ds2.Tables(0).TableName = "Dtinformation"
            End If

            ' A log entry with message and source "1" and an empty body is written on every return
            ' that does not throw. Successful sends therefore also appear in the log under the
            ' request number.
            WriteLog_WithRef(Reqno, "1", "1", DateTime.Now.ToString, "eKYCMailSend", "")
            Return ds2

        Catch ex As Exception
            Dim Body As String = "InvName=" & InvName & ",invemail=" & InvEmail & ",invpan=" & InvPan & ",invmobile=" & InvMobile & "distname=" & DistName & ",distuserid=" & DistUserId & ",url=" & Url & ",arncode=" & ArnCode
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString, "eKYCMailSend", Body)
            Return GetErrorcode(100, Reqno + "Error occured while processing the Request")
        End Try
    End Function

    ''' <summary>
    ''' Reads portfolio and mail-back details for a PAN over the "MFDWEB" connection and returns the
    ''' procedure's tables under the usual names.
    ''' </summary>
    Public Function NetWorthPortfolio(ByVal ReqNo As String, ByVal funds As String, ByVal pan As String, ByVal pswd As String, ByVal myIp As String, ByVal pagetype As String, ByVal emailid As String, ByVal fromdate As String, ByVal todate As String) As DataSet
        Try
            Dim objEncode As New EncodingDecoding
            Dim ds As New DataSet
            Dim cmd As SqlCommand = New SqlCommand
            Dim KBConstr_Base_temp As String = ConfigurationManager.AppSettings("MFDWEB").ToString()
            Dim KBCon As SqlConnection = New SqlConnection(TamperProofStringDecode(KBConstr_Base_temp, "KBCONSTR"))
            Dim custList As New SqlDataAdapter("SET_Mailback_PortfolioDetailsnew", KBCon)
            custList.SelectCommand.CommandType = CommandType.StoredProcedure
            ' No size is given for @Fund, so SqlClient takes the size from the value. A long fund
            ' list is not cut, unlike the sized parameters below.
            custList.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar).Value = funds
            custList.SelectCommand.Parameters.Add("@PAN", SqlDbType.VarChar, 100).Value = pan
            custList.SelectCommand.Parameters.Add("@Emailid", SqlDbType.VarChar, 250).Value = emailid
            ' The password parameter holds at most 32 characters, so longer text is cut to that
            ' length before it reaches the procedure.
            custList.SelectCommand.Parameters.Add("@Password", SqlDbType.VarChar, 32).Value = pswd
            custList.SelectCommand.Parameters.Add("@IPAddress", SqlDbType.VarChar, 100).Value = myIp
            custList.SelectCommand.Parameters.Add("@PageType", SqlDbType.VarChar, 100).Value = pagetype
            custList.SelectCommand.Parameters.Add("@fromdate", SqlDbType.VarChar, 100).Value = fromdate
            custList.SelectCommand.Parameters.Add("@todate", SqlDbType.VarChar, 100).Value = todate
            custList.SelectCommand.CommandTimeout = 1000
            custList.Fill(ds)

            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If

            Return ds
        Catch ex As Exception
            ' The password is written as "****" so it does not reach the log. Every other argument
            ' is logged as given.
            Dim Body As String = "funds=" & funds & ",pan=" & pan & ",emailid=" & emailid & ",password=" & "****" & ",ip=" & myIp & ",pagetype=" & pagetype & ",fromdate=" & fromdate & ",todate=" & todate
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "NetWorthPortfolio", Body)
            Return GetErrorcode(100, ReqNo + "Error occured while processing the Request")
        End Try
    End Function
    ''' <summary>
    ''' Lists frequent mail-back requests for one user id over the "MFDWEB" connection. The user id
    ''' is capped at 60 characters.
    ''' </summary>
    Public Function Frequent_mailback_request(ByVal ReqNo As String, ByVal userid As String) As DataSet
        Try
            Dim objEncode As New EncodingDecoding
            Dim ds As New DataSet
            Dim cmd As SqlCommand = New SqlCommand
            Dim KBConstr_Base_temp As String = System.Configuration.ConfigurationManager.AppSettings("MFDWEB").ToString()
            Dim KBCon As SqlConnection = New SqlConnection(TamperProofStringDecode(KBConstr_Base_temp, "KBCONSTR"))
            Dim custList As New SqlDataAdapter("ktrack_frequent_mailback_request", KBCon)
            custList.SelectCommand.CommandType = CommandType.StoredProcedure
            custList.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar, 60).Value = userid
            custList.SelectCommand.CommandTimeout = 1000
            custList.Fill(ds)

            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If

            Return ds
        Catch ex As Exception
            Dim Body As String = "UserId=" & userid
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "NetWorthPortfolio", Body)
            Return GetErrorcode(100, ReqNo + "Error occured while processing the Request")
        End Try
    End Function
    ''' <summary>
    ''' Lists the scheduled transactions of one user over the "KBOLT" connection. If the procedure
    ''' returns no table at all, the naming step throws and code 100 comes back.
    ''' </summary>
    Public Function Ktrack_ScheduledTransactions(ByVal ReqNo As String, ByVal userid As String) As DataSet
        Try
            Dim objEncode As New EncodingDecoding
            Dim ds As New DataSet
            Dim cmd As SqlCommand = New SqlCommand
            Dim KBConstr_Base_temp As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim KBCon As SqlConnection = New SqlConnection(TamperProofStringDecode(KBConstr_Base_temp, "KBCONSTR"))
            Dim custList As New SqlDataAdapter("ktrack_Schedule_tran_list", KBCon)
            custList.SelectCommand.CommandType = CommandType.StoredProcedure
            custList.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar, 100).Value = userid
            custList.SelectCommand.CommandTimeout = 1000
            custList.Fill(ds)

            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If

            Return ds
        Catch ex As Exception
            Dim Body As String = "UserId=" & userid
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "Ktrack_ScheduledTransactions", Body)
            Return GetErrorcode(100, ReqNo + "Error occured while processing the Request")
        End Try
    End Function
    ''' <summary>
    ''' Sends changes to one scheduled transaction to ktrack_Schedule_tran_modify. Every value
    ''' travels as text, and the procedure decides how to read it.
    ''' </summary>
    Public Function Ktrack_UpdateScheduledTransactions(ByVal ReqNo As String, ByVal userid As String, ByVal Fund As String, ByVal Ihno As String, ByVal Amount As String, ByVal PayMode As String, ByVal Frequency As String, ByVal CycleDay As String, ByVal Inst_Paymode As String, ByVal STPSWP_type As String, ByVal sipsrtdt As String, ByVal sipenddt As String, ByVal noofinstallments As String) As DataSet
        Try
            ' An empty or Nothing amount becomes "0", because VB compares Nothing as equal to an
            ' empty string. The logged body below then shows "0" as well.
            If Amount = "" Then
                Amount = "0"
            End If
            ' The installment count gets the same default, so a caller who leaves it blank sends
            ' "0" rather than an empty string.
            If noofinstallments = "" Then
                noofinstallments = "0"
            End If
            Dim objEncode As New EncodingDecoding
            Dim ds As New DataSet
            Dim cmd As SqlCommand = New SqlCommand
            Dim KBConstr_Base_temp As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim KBCon As SqlConnection = New SqlConnection(TamperProofStringDecode(KBConstr_Base_temp, "KBCONSTR"))
            Dim custList As New SqlDataAdapter("ktrack_Schedule_tran_modify", KBCon)
            custList.SelectCommand.CommandType = CommandType.StoredProcedure
            custList.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar, 100).Value = userid
            custList.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 10).Value = Fund
            ' @ihno and @amount have no size, so their length follows the value instead of being
            ' capped.
            custList.SelectCommand.Parameters.Add("@ihno", SqlDbType.VarChar).Value = Ihno
            custList.SelectCommand.Parameters.Add("@amount", SqlDbType.VarChar).Value = Amount
            custList.SelectCommand.Parameters.Add("@paymode", SqlDbType.VarChar, 25).Value = PayMode
            custList.SelectCommand.Parameters.Add("@frequency", SqlDbType.VarChar, 25).Value = Frequency
            ' The cycle day is capped at two characters, so "05" passes whole while "105" is cut
            ' to "10".
            custList.SelectCommand.Parameters.Add("@cycleday", SqlDbType.VarChar, 2).Value = CycleDay
            custList.SelectCommand.Parameters.Add("@inst_paymentmode", SqlDbType.VarChar, 25).Value = Inst_Paymode
            custList.SelectCommand.Parameters.Add("@STPSWP_type", SqlDbType.VarChar, 50).Value = STPSWP_type
            custList.SelectCommand.Parameters.Add("@Sipstartdate", SqlDbType.VarChar, 50).Value = sipsrtdt
            custList.SelectCommand.Parameters.Add("@Sipenddate", SqlDbType.VarChar, 50).Value = sipenddt
            custList.SelectCommand.Parameters.Add("@Noofinst", SqlDbType.VarChar, 50).Value = noofinstallments
            custList.SelectCommand.CommandTimeout = 1000
            custList.Fill(ds)

            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If

            Return ds
        Catch ex As Exception
            Dim Body As String = "UserId=" & userid & ",fund=" & Fund & ",ihno=" & Ihno & ",amount=" & Amount & ",paymode=" & PayMode & ",frequency=" & Frequency & ",cycleday=" & CycleDay & ",inst_paymode=" & Inst_Paymode & ",stpswp_type=" & STPSWP_type & ",sipsrtdt=" & sipsrtdt & ",sipenddt=" & sipenddt & ",noofinstallments=" & noofinstallments
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "Ktrack_UpdateScheduledTransactions", Body)
            Return GetErrorcode(100, ReqNo + "Error occured while processing the Request")
        End Try
    End Function

    ''' <summary>
    ''' Records a SIP cancellation. When the procedure returns a second table, it builds a
    ''' confirmation link, stores a six-digit code with that link and, on Error_Code "0", mails the
    ''' investor and the distributor. folio and uid are not sent to the procedure and appear only in
    ''' the link.
    ''' </summary>
    Public Function Ktrack_Dist_SipCancellation(ByVal ReqNo As String, ByVal Fund As String, ByVal Agent As String, ByVal Ihno As String, ByVal Trtype As String, ByVal Pan As String, ByVal folio As String, ByVal uid As String, ByVal invdistflag As String) As DataSet
        Try
            Dim objEncode As New EncodingDecoding
            Dim ds As New DataSet
            Dim cmd As SqlCommand = New SqlCommand
            Dim KBConstr_Base_temp As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim KBCon As SqlConnection = New SqlConnection(TamperProofStringDecode(KBConstr_Base_temp, "KBCONSTR"))
            Dim custList As New SqlDataAdapter("Ktrack_Dist_SipCancellation", KBCon)
            custList.SelectCommand.CommandType = CommandType.StoredProcedure
            custList.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar, 10).Value = Fund
            custList.SelectCommand.Parameters.Add("@Agent", SqlDbType.VarChar, 20).Value = Agent
            custList.SelectCommand.Parameters.Add("@Ihno", SqlDbType.VarChar, 20).Value = Ihno
            custList.SelectCommand.Parameters.Add("@Trtype", SqlDbType.VarChar, 10).Value = Trtype
            custList.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 15).Value = Pan
            custList.SelectCommand.CommandTimeout = 1000
            custList.Fill(ds)


            ' Everything below reads Rows(0) of the second table, so that table must have at least
            ' one row or the call ends with code 100.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"

                Dim ProccedUrl As String = ""
                Dim invemail As String
                Dim invmobile As String
                ' Mobile and email come from the result, not from the caller. A missing column
                ' leaves the value Nothing when it goes into the link.
                If ds.Tables(1).Columns.Contains("mobile") Then
                    invmobile = ds.Tables(1).Rows(0)("mobile").ToString
                End If

                If ds.Tables(1).Columns.Contains("email") Then
                    invemail = ds.Tables(1).Rows(0)("email").ToString
                End If

                ' Flag "M", in any letter case, builds the link on the two taltevia settings. Any
                ' other flag uses sipcancelurl or proceedurl.
                If invdistflag.ToUpper = "M" Then
                    ' The two listed PAN values get the bare cancel URL plus query values. Every
                    ' other PAN gets the base URL plus SipCancellationConfirmation.aspx.
                    If Pan.ToUpper = "AAAPZ0000A" Or Pan = "AAAPZ1111B" Then
                        ' Only this branch encodes the caller's flag into InvDistFlag. The other
                        ' three branches send a fixed literal.
                        ProccedUrl = System.Configuration.ConfigurationManager.AppSettings("sipcancelurl_taltevia") & "?Mob=" + objEncode.Encode(Trtype) & "&qparam=" & objEncode.Encode(Ihno) & "&InvDistFlag=" + objEncode.Encode(invdistflag) + "&Fund=" & objEncode.Encode(Fund) + "&Agent=" & objEncode.Encode(Agent) + "&Pan=" & objEncode.Encode(Pan) + "&Folio=" & objEncode.Encode(folio) + "&Uid=" & objEncode.Encode(uid) + "&Mobile=" & objEncode.Encode(invmobile) + "&Email=" & objEncode.Encode(invemail)
                    Else
                        ProccedUrl = System.Configuration.ConfigurationManager.AppSettings("ProceedUrl_taltevia") & "SipCancellationConfirmation.aspx?Mob=" + objEncode.Encode(Trtype) & "&qparam=" & objEncode.Encode(Ihno) & "&InvDistFlag=QQ==" + "&Fund=" & objEncode.Encode(Fund) + "&Agent=" & objEncode.Encode(Agent) + "&Pan=" & objEncode.Encode(Pan) + "&Folio=" & objEncode.Encode(folio) + "&Uid=" & objEncode.Encode(uid) + "&Mobile=" & objEncode.Encode(invmobile) + "&Email=" & objEncode.Encode(invemail)
                    End If
                Else
                    If Pan.ToUpper = "AAAPZ0000A" Or Pan = "AAAPZ1111B" Then
                        ProccedUrl = System.Configuration.ConfigurationManager.AppSettings("sipcancelurl") & "?Mob=" + objEncode.Encode(Trtype) & "&qparam=" & objEncode.Encode(Ihno) & "&InvDistFlag=QQ==" + "&Fund=" & objEncode.Encode(Fund) + "&Agent=" & objEncode.Encode(Agent) + "&Pan=" & objEncode.Encode(Pan) + "&Folio=" & objEncode.Encode(folio) + "&Uid=" & objEncode.Encode(uid) + "&Mobile=" & objEncode.Encode(invmobile) + "&Email=" & objEncode.Encode(invemail)
                    Else
                        ProccedUrl = System.Configuration.ConfigurationManager.AppSettings("proceedurl") & "SipCancellationConfirmation.aspx?Mob=" + objEncode.Encode(Trtype) & "&qparam=" & objEncode.Encode(Ihno) & "&InvDistFlag=QQ==" + "&Fund=" & objEncode.Encode(Fund) + "&Agent=" & objEncode.Encode(Agent) + "&Pan=" & objEncode.Encode(Pan) + "&Folio=" & objEncode.Encode(folio) + "&Uid=" & objEncode.Encode(uid) + "&Mobile=" & objEncode.Encode(invmobile) + "&Email=" & objEncode.Encode(invemail)
                    End If

                End If

                ' otpBytes(3) declares an upper bound of 3, so the array holds the four bytes that
                ' ToUInt32 reads.
                Dim otpBytes(3) As Byte
                Using rng As New RNGCryptoServiceProvider
                    rng.GetBytes(otpBytes)
                End Using
                ' Four bytes give 0..4294967295. Mod 999999 narrows that to 0..999998, which fits
                ' CInt, and D6 pads with zeros, so 815 becomes "000815".
                Dim otpcode = CInt(BitConverter.ToUInt32(otpBytes, 0) Mod 999999UI)
                Dim strOTP = otpcode.ToString("D6")
                ' The code is stored against the caller's trtype with "C" appended, together with
                ' the link and the caller's flag. The returned DataSet is not read.
                Dim ds_sipincancel = KTrack_GenerateOTP_URL(Fund, folio, strOTP, invmobile, Trtype, Ihno, ProccedUrl, Trtype + "C", Pan, invdistflag)

                ' The code is stored before this check, so it is saved even when Error_Code is not
                ' "0". Only the two mails depend on it, and both receive the encoded agent as
                ' their user argument.
                If ds.Tables(0).Rows(0)("Error_Code") = "0" Then
                    sendSipCancellation_InvMail_New(ds, "", objEncode.Encode(Agent), ProccedUrl, Pan, "", Fund, invdistflag)
                    sendSipCancellation_DistMail_New(ds, "", objEncode.Encode(Agent), "", Pan, "", invdistflag)
                End If
            Else
                ' With a single result table, no link, code or mail is produced, and only the
                ' first table is renamed.
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            ' The log body carries fund, agent, ihno, trtype and PAN. Folio, uid and the flag are
            ' left out.
            Dim Body As String = "Fund=" & Fund & ",Agent=" & Agent & ",Ihno=" & Ihno & ",Trtype=" & Trtype & ",Pan=" & Pan
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "Ktrack_Dist_SipCancellation", Body)
            Return GetErrorcode(100, ReqNo + "Error occured while processing the Request")
        End Try
    End Function


End Class
