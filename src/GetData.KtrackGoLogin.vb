Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.Sql
Imports System.Configuration
Imports System.Security.Cryptography
Imports System.Math
Imports System.Web.HttpContext
Imports System.Web.UI.Page
Imports System.Net.Mail
Imports System.Xml.Serialization
Imports System.Data.SqlClient.SqlConnection
Imports System.Web.Script.Serialization
Imports System.Web.Script
Imports System.Dynamic
Imports System.Web.Mail.SmtpMail
Imports System.Web.Mail
Imports Newtonsoft.Json
Imports System.Net.Mail.MailMessage
Partial Public Class GetData


    ''' <summary>
    ''' Wraps database stored procedures and remote account statement services for the methods of
    ''' the partial GetData class. Each method reads a connection string from app settings, keyed
    ''' either by the fund code or by a fixed key, and decodes it with TamperProofStringDecode and
    ''' "KBCONSTR". It then runs one stored procedure through a SqlDataAdapter, whose Fill opens and
    ''' closes the connection itself. The lookup methods rename the first two result tables to
    ''' Dtinformation and DtData, and on any exception they log through WriteLog_WithRef and return
    ''' the DataSet from GetErrorcode. InsertAcst_Ktrackgo works in steps: it reserves a reference
    ''' number, inserts one row per scheme/plan pair under it, then asks a fund-specific service for
    ''' the statement bytes, returning Nothing on failure. No state is kept between calls, so the
    ''' methods can be called in any order.
    ''' </summary>
    Public Function InsertAcst_Ktrackgo(ByVal ReqNo As String, ByVal Fund As String, ByVal Acno As String, ByVal Sch As String, ByVal Pln As String, ByVal Opt As String, ByVal Userid As String, ByVal Fromdate As String, ByVal Todate As String, ByVal Remarks As String, ByVal Detailed As String, ByVal Refno As String, ByVal Requestedby As String, ByVal IdProof As String, ByVal IdproofSubmitted As String, ByVal Source As String, ByVal Macid As String, ByVal Macip As String, ByVal Branch As String, ByVal Language As String, ByVal Soatype As String, ByVal mailback As String) As Byte()
        Try

            Dim s() As String
            Dim Refn As Integer = 0
            Dim Count As Integer = 0
            Dim P() As String
            Dim b() As Byte
            Dim oStatus As Boolean
            Dim fdate As String = ""


            ' Count drives the insert loop and is taken from Sch alone. An empty Sch still gives
            ' Count 1, with s(0) as the empty string.
            Count = Sch.Split(",").Count()
            s = Sch.Split(New Char() {CChar(",")})

            ' Plans pair with schemes by position, so Pln must have at least as many
            ' comma-separated entries as Sch. Otherwise P(index) throws inside the loop, and the
            ' catch returns Nothing after the earlier rows are already inserted.
            P = Pln.Split(New Char() {CChar(",")})

                Dim enc = New EncodingDecoding()
                Dim ds As New DataSet
                Dim dsAB As New DataSet
                Dim cmd As New SqlCommand
                Dim con As SqlConnection
                Dim da As SqlDataAdapter
                ' The app setting key is the trimmed fund code, but the untrimmed Fund is what
                ' goes to the procedure parameters and the fund branches below. A missing key
                ' makes ToString throw, which lands in the catch.
                Dim constr As String = ConfigurationManager.AppSettings(Trim(Fund)).ToString()
                con = New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
                da = New SqlDataAdapter("Ktrack_AcstRefnoGeneration", con)
                da.SelectCommand.CommandType = CommandType.StoredProcedure
                ' RefNo is sent as 0; the new reference number is read from the first row of the
                ' returned result, not from this parameter.
                da.SelectCommand.Parameters.Add("@RefNo", SqlDbType.VarChar, 5).Value = 0
                da.SelectCommand.CommandTimeout = 1000
                da.Fill(dsAB)
                If dsAB.Tables.Count > 0 And dsAB.Tables(0).Rows.Count > 0 Then
                    ' If the procedure returns no row, Refn stays 0, and both the inserts and the
                    ' print call use 0.
                    Refn = Convert.ToInt32(dsAB.Tables(0).Rows(0)("RefNo").ToString())
                End If

            ' Example: Sch "01,02" with Pln "A,B" runs two inserts, (01, A) and (02, B). Both
            ' share the same Refn, Fund, Acno, dates and request details.
            For index As Integer = 0 To Count - 1
                ' A fresh adapter is built each pass so the parameter list does not collect
                ' duplicates. Every Fill writes into the same ds, whose contents are not used
                ' afterwards.
                da = New SqlDataAdapter("KTRACK_InsertAcst_kboltGo", con)
                da.SelectCommand.CommandType = CommandType.StoredProcedure
                da.SelectCommand.CommandTimeout = 1000
                da.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 4).Value = Fund
                da.SelectCommand.Parameters.Add("@i_Acno", SqlDbType.VarChar, 20).Value = Acno
                da.SelectCommand.Parameters.Add("@i_Sch", SqlDbType.VarChar, 2).Value = s(index)
                da.SelectCommand.Parameters.Add("@i_Pln", SqlDbType.VarChar, 2).Value = P(index)
                da.SelectCommand.Parameters.Add("@i_Opt", SqlDbType.VarChar, 2).Value = Opt
                da.SelectCommand.Parameters.Add("@i_User", SqlDbType.VarChar, 50).Value = Userid
                da.SelectCommand.Parameters.Add("@i_Fromdt", SqlDbType.VarChar).Value = Fromdate
                da.SelectCommand.Parameters.Add("@i_Todt", SqlDbType.VarChar).Value = Todate
                da.SelectCommand.Parameters.Add("@i_Remarks", SqlDbType.VarChar, 40).Value = Remarks
                da.SelectCommand.Parameters.Add("@i_Detailed", SqlDbType.VarChar, 1).Value = Detailed
                ' The reserved reference number goes here, not the caller's Refno argument, which
                ' only appears in the error log.
                da.SelectCommand.Parameters.Add("@i_Refno", SqlDbType.VarChar).Value = Refn
                da.SelectCommand.Parameters.Add("@i_RequestedBy", SqlDbType.VarChar, 20).Value = Requestedby
                da.SelectCommand.Parameters.Add("@I_IdProof", SqlDbType.VarChar, 20).Value = IdProof
                da.SelectCommand.Parameters.Add("@i_idproofSubmitted", SqlDbType.VarChar, 50).Value = IdproofSubmitted
                da.SelectCommand.Parameters.Add("@i_Source", SqlDbType.VarChar, 30).Value = Source
                da.SelectCommand.Parameters.Add("@i_MacId", SqlDbType.VarChar, 100).Value = Macid
                da.SelectCommand.Parameters.Add("@i_MacIp", SqlDbType.VarChar, 30).Value = Macip
                da.SelectCommand.Parameters.Add("@i_branch", SqlDbType.VarChar, 30).Value = Branch
                da.SelectCommand.Parameters.Add("@i_language", SqlDbType.VarChar, 30).Value = Language
                da.SelectCommand.Parameters.Add("@i_soatype", SqlDbType.VarChar, 30).Value = Soatype
                da.SelectCommand.CommandTimeout = 1000
                da.Fill(ds)
            Next

                Dim acstobj As New AcstWebReference.AccountStatementService
                Dim statementobj As New WelraVex.Service
                Dim Peerlessobj As New WelraVex.Service
                Dim ABsl As New UTIWebReference.AccountStatementService
                Dim sbiobj As New SOAArabicservice.AccountStatementService
                Dim Cams As New AccountStatementService.AccountStatementService
                Dim accountstatement222 As New accountstatement222.AccountStatementService
                Dim Mfsoa As New Solderelmfsoa.AccountStatementService
                Dim serviceLang As Boolean = False
                Dim Status As Boolean = True
                ' Only the from-date reaches the statement services; Todate is stored by the
                ' inserts but never passed to a print call.
                fdate = Fromdate
                Dim echoMobileNo As Boolean = True

                ' The branches pick a service client and argument set by exact fund code, so a
                ' code with stray spaces falls through to the final Else. Every branch passes the
                ' Refn that tagged the inserted rows.
                If Fund = "128" Or Fund = "103" Then
                    b = accountstatement222.Print_AccountStatement(Fund & "", Refn, fdate, 1, Userid & "", Branch & "", "N", echoMobileNo, False, 2, Status,
                                                        String.Empty, String.Empty, String.Empty)
                ElseIf Fund = "122" Then
                    ' This branch alone passes serviceLang, which stays False, as its last
                    ' argument, and it also passes Acno.
                    b = sbiobj.ARABIC_PrintAccountStatement(Fund & "", Acno, Refn, fdate, 1, Userid & "", Branch & "", 1, "N", serviceLang)

                ElseIf (Fund = "166" Or Fund = "117" Or Fund = "118" Or Fund = "125" Or Fund = "129" Or Fund = "102" Or Fund = "120" Or Fund = "135" Or Fund = "129") Or (Fund = "176") Or (Fund = "178") Then
                    b = Mfsoa.Print_AccountStatement(Fund & "", Refn, fdate, Solderelmfsoa.StatementFrom.KBOLT, Userid & "", Branch & "", "N", True, False, Solderelmfsoa.LangType.English, False,
                                                               String.Empty, String.Empty, String.Empty)
                ElseIf Fund = "108" Then
                    Dim fmt As Integer = 2
                    ' Same client and arguments as the first branch, except the format argument is
                    ' 2 instead of 1.
                    b = accountstatement222.Print_AccountStatement(Fund & "", Refn, fdate, fmt, Userid & "", Branch & "", "N", echoMobileNo, False, 2, Status,
                                                    String.Empty, String.Empty, String.Empty)
                ElseIf (Fund = "127") Or (Fund = "107") Or (Fund = "101") Or (Fund = "116") Or (Fund = "123") Or (Fund = "130") Then
                    b = Mfsoa.Print_AccountStatement(Fund & "", Refn, fdate, Solderelmfsoa.StatementFrom.KBOLT, Userid & "", Branch & "", "N", echoMobileNo, False, Solderelmfsoa.LangType.English, False,
                                                           String.Empty, String.Empty, String.Empty)
                ElseIf Fund = "RMF" Then
                    b = Cams.Print_AccountStatement(Fund & "", Refn, fdate, 1, Userid & "", Branch & "", "N", echoMobileNo, False, 2, Status,
                                                    String.Empty, String.Empty, String.Empty)
                ElseIf Fund = "105" Or Fund = "109" Then
                    ' Differs from the fund 104 branch and the default branch in passing "P"
                    ' instead of "N", and 1 as the numeric argument.
                    b = acstobj.PrintAccountStatement(Fund & "", Acno, Refn, fdate, 1, Userid & "", Branch & "", 1, "P", echoMobileNo)
                ElseIf Fund = "104" Then
                    ' The numeric argument is passed as the string "1" here and is converted to
                    ' the parameter's type.
                    b = acstobj.PrintAccountStatement(Fund & "", Acno, Refn, fdate, 1, Userid & "", Branch & "", "1", "N", echoMobileNo)

                ElseIf Fund = "152" Then
                    b = Mfsoa.Print_AccountStatement(Fund & "", Refn, fdate, Solderelmfsoa.StatementFrom.KBOLT, Userid & "", Branch & "", "N", echoMobileNo, False, Solderelmfsoa.LangType.English, False,
                                                           String.Empty, String.Empty, String.Empty)
                Else
                    ' Any fund code not matched above goes to this client, with 6 as the numeric
                    ' argument.
                    b = acstobj.PrintAccountStatement(Fund & "", Acno, Refn, fdate, 1, Userid & "", Branch & "", 6, "N", echoMobileNo)
                End If

            ' The caller receives the raw bytes from the chosen service as they come back.
            Return b

        Catch ex As Exception
            ' Builds a query-string-style record of the inputs for the log. This record does not
            ' include the reserved Refn or mailback.
            Dim MethodParameterValues As String = "Fund=" + Fund & "&Acno=" & Acno & "&Sch=" & Sch & "&pln=" & Pln & "&Opt=" & Opt & "&User=" & Userid & "&Fromdt=" + Fromdate +
                               "&Todt=" & Todate & "&Remarks=" & Remarks & "&Detailed=" & Detailed & "&Refno=" & Refno & "&RequestedBy=" & Requestedby & "&IdProof=" & IdProof &
                               "&Idproofsubmitted=" & IdproofSubmitted & "&Source=" & Source & "&Macid=" & Macid & "&Macip=" & Macip & "&Branch=" & Branch & "&Language=" & Language & "&Soatype=" & Soatype

            ' The log label is the insert procedure's name whichever step failed, so the message
            ' text is what tells the failing step apart.
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, Date.Now.ToString(), "KTRACK_InsertAcst_kboltGo", MethodParameterValues)
            ' On any failure the caller receives Nothing instead of bytes, so it has to check for
            ' Nothing before using the result.
            Return Nothing
        Finally

        End Try
    End Function

    Public Function Login_mobile_Ktrackgo(ByVal ReqNo As String, ByVal fund As String, ByVal userid As String, ByVal pswd As String, ByVal tpin As String, ByVal sessionid As String, ByVal ipadd As String, ByVal errno As String) As DataSet
        Try
            Dim enc = New EncodingDecoding()
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim con As SqlConnection
            Dim da As SqlDataAdapter
            ' The login check always uses the fixed KBOLT setting, whatever fund code is passed.
            Dim constr As String = ConfigurationManager.AppSettings("KBOLT").ToString()

            con = New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            da = New SqlDataAdapter("KTRACK_LoginValidate_mobile", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure

            da.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 10).Value = fund
            da.SelectCommand.Parameters.Add("@i_UserID", SqlDbType.VarChar, 40).Value = userid
            da.SelectCommand.Parameters.Add("@i_Password", SqlDbType.VarChar, 40).Value = pswd
            da.SelectCommand.Parameters.Add("@i_tpin", SqlDbType.VarChar, 30).Value = tpin
            da.SelectCommand.Parameters.Add("@i_sessionid", SqlDbType.VarChar, 100).Value = sessionid
            da.SelectCommand.Parameters.Add("@i_IPAddress", SqlDbType.VarChar, 15).Value = ipadd
            ' Although the name marks it as an output, it is added with the default input
            ' direction. Only the result sets are read back.
            da.SelectCommand.Parameters.Add("@o_ErrNo", SqlDbType.VarChar, 15).Value = errno
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            ' Only the first two tables are renamed; any further tables keep the adapter's default
            ' names. A call that returns no table makes Tables(0) throw, which leads to the error
            ' DataSet.
            If ds.Tables.Count > 1 Then

                ds.Tables(0).TableName() = "Dtinformation"
                ds.Tables(1).TableName() = "DtData"
            Else
                ds.Tables(0).TableName() = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            ' The password and TPIN are written as "****" so credentials never reach the log.
            Dim MethodParameterValues As String = "Fund=" + fund & "&Userid=" & userid & "&Password=" & "****" & "&TPin=" & "****" & "&SessionId=" & sessionid & "&Ipadd=" & ipadd & "&ErrNo=" & errno
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString(), "KTRACK_LoginValidate_mobile", MethodParameterValues)
            ' ReqNo is joined to the message with no separator, so the caller can match the
            ' failure to its request.
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally

        End Try
    End Function

    Public Function ValidAcnoCheck_Ktrackgo(ByVal ReqNo As String, ByVal fund As String, ByVal acno As String) As DataSet
        Try
            Dim enc = New EncodingDecoding()
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim con As SqlConnection
            Dim da As SqlDataAdapter
            ' The database used depends on the fund code, so each fund code needs its own app
            ' setting key.
            Dim constr As String = ConfigurationManager.AppSettings(fund).ToString()

            con = New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            da = New SqlDataAdapter("KTRACK_ValidAcnoCheck", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure

            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 4).Value = fund
            ' The length of acno is not fixed, so it follows the value passed in.
            da.SelectCommand.Parameters.Add("@acno", SqlDbType.VarChar).Value = acno
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName() = "Dtinformation"
                ds.Tables(1).TableName() = "DtData"
            Else
                ds.Tables(0).TableName() = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            Dim MethodParameterValues As String = "Fund=" + fund & "&Acno=" & acno
            ' Logs under the login procedure's label, not this method's procedure name.
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString(), "KTRACK_LoginValidate_mobile", MethodParameterValues)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally

        End Try
    End Function

    Public Function Getmobilenobyfolio_Ktrackgo(ByVal ReqNo As String, ByVal fund As String, ByVal acno As String) As DataSet
        Try
            Dim enc = New EncodingDecoding()
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim con As SqlConnection
            Dim da As SqlDataAdapter
            ' Connection chosen by fund code, as in the account check above.
            Dim constr As String = ConfigurationManager.AppSettings(fund).ToString()

            con = New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            da = New SqlDataAdapter("KTRACK_Getmobilenobyfolio", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure

            da.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 4).Value = fund
            da.SelectCommand.Parameters.Add("@i_Acno", SqlDbType.VarChar).Value = acno
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName() = "Dtinformation"
                ds.Tables(1).TableName() = "DtData"
            Else
                ds.Tables(0).TableName() = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            Dim MethodParameterValues As String = "Fund=" + fund & "&Acno=" & acno
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString(), "KTRACK_Getmobilenobyfolio", MethodParameterValues)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally

        End Try
    End Function

    Public Function Ktrack_registration_Customfund(ByVal ReqNo As String, ByVal userid As String, ByVal customfund As String) As DataSet
        Try
            Dim enc = New EncodingDecoding()
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim con As SqlConnection
            Dim da As SqlDataAdapter
            ' Uses a fixed setting key, so registration always hits the same database whatever the
            ' user's fund.
            Dim constr As String = ConfigurationManager.AppSettings("KARVYMFS").ToString()

            con = New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            da = New SqlDataAdapter("Ktrack_registration_Customfund", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure

            da.SelectCommand.Parameters.Add("@Uid", SqlDbType.VarChar, 100).Value = userid
            ' A custom fund value longer than 10 characters is cut to the declared size when sent.
            da.SelectCommand.Parameters.Add("@Customfund", SqlDbType.VarChar, 10).Value = customfund
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName() = "Dtinformation"
                ds.Tables(1).TableName() = "DtData"
            Else
                ds.Tables(0).TableName() = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            Dim MethodParameterValues As String = "UserId=" + userid & "&Customfund=" & customfund
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString(), "Ktrack_registration_Customfund", MethodParameterValues)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally

        End Try
    End Function

    Public Function GetProfileDataViaPan(ByVal ReqNo As String, ByVal fund As String, ByVal pan As String, ByVal acno As String, ByVal userid As String, ByVal customfund As String) As DataSet
        Try
            ' VB string equality treats Nothing as "", so both an empty and a missing acno are
            ' sent as "0". Example: acno "" sends @Acno = "0", and acno "12345" is sent unchanged.
            Dim F As String = If(acno = "", "0", acno)
            Dim enc = New EncodingDecoding()
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim con As SqlConnection
            Dim da As SqlDataAdapter
            ' A fixed setting key again, so the fund code only reaches the procedure as a
            ' parameter, not as a database choice.
            Dim constr As String = ConfigurationManager.AppSettings("KARVYMFS").ToString()
            con = New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))

            ' Only fund, acno and pan reach the procedure; userid and customfund serve only the
            ' error log.
            da = New SqlDataAdapter("KTrack_GetProfile_V17", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar, 5).Value = fund
            da.SelectCommand.Parameters.Add("@Acno", SqlDbType.VarChar).Value = F
            da.SelectCommand.Parameters.Add("@PAN", SqlDbType.VarChar, 25).Value = pan
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName() = "Dtinformation"
                ds.Tables(1).TableName() = "DtData"
            Else
                ds.Tables(0).TableName() = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            Dim MethodParameterValues As String = "UserId=" + userid & "&Customfund=" & customfund & "&fund=" & fund & "&acno=" & acno & "&pan=" & pan
            ' The log label joins the procedure and method names so this caller can be told apart
            ' from other users of the same procedure.
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString(), "KTrack_GetProfile_V17:GetProfileDataViaPan", MethodParameterValues)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally

        End Try
    End Function

    Public Function GetSchemes_Ktrackgo(ByVal ReqNo As String, ByVal fund As String, ByVal acno As String, ByVal pan As String) As DataSet
        Try
            Dim enc = New EncodingDecoding()
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim con As SqlConnection
            Dim da As SqlDataAdapter
            ' The database is chosen by fund code, then the same code is passed as @fund.
            Dim constr As String = ConfigurationManager.AppSettings(fund).ToString()

            con = New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            da = New SqlDataAdapter("ktrackgo_PANFolio", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 4).Value = fund
            ' acno is declared up to 255 characters here, while the other methods leave acno at
            ' the value's own length.
            da.SelectCommand.Parameters.Add("@acno", SqlDbType.VarChar, 255).Value = acno
            da.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 15).Value = pan
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName() = "Dtinformation"
                ds.Tables(1).TableName() = "DtData"
            Else
                ds.Tables(0).TableName() = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            Dim MethodParameterValues As String = "fund=" + fund & "&acno=" & acno & "&pan=" & pan
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString(), "ktrackgo_PANFolio", MethodParameterValues)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally

        End Try
    End Function

End Class
