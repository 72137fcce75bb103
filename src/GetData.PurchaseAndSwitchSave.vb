' Saves mobile purchase and switch requests as pending transactions by calling SQL Server stored
' procedures and returning their result sets. For the purchase path, the investor profile is
' fetched first from one database; only when it reports success is the request sent to the save
' procedure on a second database. For the switch path, the current date and time are first checked
' through the date-time validation method, and the transaction date it returns is passed on. Both
' paths name the first returned table "Dtinformation" and the second "DtData". On any exception
' they return the shared error set built by GetErrorcode with code 100.
Imports System.ServiceModel.Activation
Imports System.Web.Configuration
Imports System.Configuration
Imports Microsoft.Reporting.WebForms
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports System.Web
Imports System.Net.Mail
Imports System.ServiceModel.Web
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Partial Public Class GetData
    Implements IGetData
    ''' <summary>
    ''' Returns the result set of the temporary-transaction save procedure, or the profile result
    ''' when the profile check fails. Every argument is sent as a VarChar string, so the stored
    ''' procedure does all type conversion and validation.
    ''' </summary>
    Public Function KTrack_Mob_PurSaveTempTran_New(ByVal i_Fund As String, ByVal i_Scheme As String, ByVal i_Plan As String, ByVal i_Option As String, ByVal i_Acno As String, ByVal i_RedFlg As String, ByVal i_UntAmtFlg As String, ByVal i_UntAmtValue As String, ByVal i_Userid As String, ByVal i_InvDistFlag As String, ByVal i_Tfund As String, ByVal i_Tscheme As String, ByVal i_Tplan As String, ByVal i_Toption As String, ByVal i_Tacno As String, ByVal i_Agent As String, ByVal i_Mapinid As String, ByVal ARNCode As String, ByVal EUINFlag As String, ByVal Subbroker As String, ByVal SubbrokerArn As String, ByVal EuinCode As String, ByVal EuinValid As String, ByVal Otp As String, ByVal trtype As String, ByVal PanNo As String, ByVal Paymenttype As String, ByVal subarn As String, ByVal euindeclaration As String, ByVal BANKID As String, ByVal Name As String, ByVal Pan As String, ByVal IMEINO As String, ByVal nom1 As String, ByVal nom2 As String, ByVal nom3 As String, ByVal nomper1 As String, ByVal nomper2 As String, ByVal nomper3 As String, ByVal upino As String, ByVal sipfrequency As String, ByVal sipstartdt As String, ByVal sipenddt As String, ByVal sipamount As String, ByVal guardianname As String, ByVal guardianpan As String, ByVal InvestorName As String, ByVal InvestorDob As String, ByVal mobile As String, ByVal email As String, ByVal Scheduleddt As String, ByVal CustomFund As String, ByVal paymode As String, ByVal comboswitch As String, ByVal ria_code As String,
ByVal joint1name As String, ByVal joint1pan As String, ByVal joint2name As String, ByVal joint2pan As String, ByVal smart_flag As String, ByVal joint1dob As String, ByVal joint2dob As String, ByVal pennydrop_flag As String, ByVal pennydrop_reason As String, ByVal pennydrop_ihno As String, ByVal noofinstallments As String) As DataSet Implements IGetData.KTrack_Mob_PurSaveTempTran_New
        ' An empty SIP amount becomes "0", so the save procedure always gets a value it can read
        ' as a number. Other empty strings are passed through unchanged.
        If sipamount = "" Then
            sipamount = "0"
        End If
        Try
            Dim En As New EncodingDecoding
            Dim DTTemp As New DataSet
            Dim cmd As New SqlCommand

            Dim con As SqlConnection
            Dim da As SqlDataAdapter
            Dim Dtpro As New DataSet
            cmd = New SqlCommand
            Dim constr As String = ConfigurationManager.AppSettings("KARVYMFS").ToString
            con = New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            ' The profile is read by fund, account number and PAN. Table 0 carries the overall
            ' status and table 1 carries the profile row.
            da = New SqlDataAdapter("KTrack_GetProfile_V17", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar, 150).Value = i_Fund
            da.SelectCommand.Parameters.Add("@Acno", SqlDbType.VarChar, 150).Value = i_Acno
            da.SelectCommand.Parameters.Add("@PAN", SqlDbType.VarChar, 150).Value = PanNo
            ' CommandTimeout is in seconds, so each call may run for up to 1000 seconds before
            ' SqlClient throws and the catch block handles it.
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(Dtpro)
            ' The save runs only when all of these hold: table 0 reports "SUCCESS", table 1 has an
            ' Error_Message column, and that column is not "NO PROFILE DATA". ToUpper makes the
            ' text checks case-insensitive, so "Success" also passes.
            If Dtpro.Tables.Count > 0 And Dtpro.Tables(0).Rows(0)("Error_Message").ToString.ToUpper = "SUCCESS" And (Dtpro.Tables(1).Columns.Contains("Error_Message")) And (Not Dtpro.Tables(1).Rows(0)("Error_Message").ToString.ToUpper = "NO PROFILE DATA") Then
                Dim mobile_no As String = Dtpro.Tables(1).Rows(0)("cm_mobile").ToString()
                Dim cm_name As String = Dtpro.Tables(1).Rows(0)("cm_name").ToString()
                Dim Pan_no As String = Dtpro.Tables(1).Rows(0)("cm_pangir").ToString()
                ' The PAN on the profile (cm_pangir) takes priority. The caller's Pan is used only
                ' when the profile has none. For example, if the profile PAN is "" and Pan is
                ' "X1", then "X1" is sent.
                If Pan_no = "" Then Pan_no = Pan
                ' For distributor flags A, W or G, compared case-insensitively, the caller's Pan
                ' always replaces the profile PAN, even when the profile has one.
                If i_InvDistFlag.ToUpper = "A" Or i_InvDistFlag.ToUpper = "W" Or i_InvDistFlag.ToUpper = "G" Then Pan_no = Pan
                Dim constrkb As String = ConfigurationManager.AppSettings("KBOLT").ToString
                ' The save goes to a separate database whose connection string is decoded with the
                ' same key as the profile lookup.
                Dim conkb As New SqlConnection(TamperProofStringDecode(constrkb, "KBCONSTR"))
                Dim dakb As New SqlDataAdapter("KTrack_Mob_PurSaveTempTran_V17", conkb)
                dakb.SelectCommand.CommandType = CommandType.StoredProcedure
                dakb.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 150).Value = i_Fund
                dakb.SelectCommand.Parameters.Add("@i_Scheme", SqlDbType.VarChar, 150).Value = i_Scheme
                dakb.SelectCommand.Parameters.Add("@i_Plan", SqlDbType.VarChar, 150).Value = i_Plan
                dakb.SelectCommand.Parameters.Add("@i_Option", SqlDbType.VarChar, 150).Value = i_Option
                dakb.SelectCommand.Parameters.Add("@i_Acno", SqlDbType.VarChar, 150).Value = i_Acno
                dakb.SelectCommand.Parameters.Add("@i_RedFlg", SqlDbType.VarChar, 150).Value = i_RedFlg
                dakb.SelectCommand.Parameters.Add("@i_UntAmtFlg", SqlDbType.VarChar, 150).Value = i_UntAmtFlg
                dakb.SelectCommand.Parameters.Add("@i_UntAmtValue", SqlDbType.VarChar, 150).Value = i_UntAmtValue
                dakb.SelectCommand.Parameters.Add("@i_Userid", SqlDbType.VarChar, 150).Value = i_Userid
                dakb.SelectCommand.Parameters.Add("@i_InvDistFlag", SqlDbType.VarChar, 150).Value = i_InvDistFlag
                dakb.SelectCommand.Parameters.Add("@i_Tfund", SqlDbType.VarChar, 150).Value = i_Tfund
                dakb.SelectCommand.Parameters.Add("@i_Tscheme", SqlDbType.VarChar, 150).Value = i_Tscheme
                dakb.SelectCommand.Parameters.Add("@i_Tplan", SqlDbType.VarChar, 150).Value = i_Tplan
                dakb.SelectCommand.Parameters.Add("@i_Toption", SqlDbType.VarChar, 150).Value = i_Toption
                dakb.SelectCommand.Parameters.Add("@i_Tacno", SqlDbType.VarChar, 150).Value = i_Tacno
                dakb.SelectCommand.Parameters.Add("@i_Agent", SqlDbType.VarChar, 150).Value = i_Agent
                dakb.SelectCommand.Parameters.Add("@i_Mapinid", SqlDbType.VarChar, 150).Value = i_Mapinid
                dakb.SelectCommand.Parameters.Add("@ARNCode", SqlDbType.VarChar, 150).Value = ARNCode
                dakb.SelectCommand.Parameters.Add("@EUINFlag", SqlDbType.VarChar, 150).Value = EUINFlag
                dakb.SelectCommand.Parameters.Add("@Subbroker", SqlDbType.VarChar, 150).Value = Subbroker
                dakb.SelectCommand.Parameters.Add("@SubbrokerArn", SqlDbType.VarChar, 150).Value = SubbrokerArn
                dakb.SelectCommand.Parameters.Add("@EuinCode", SqlDbType.VarChar, 150).Value = EuinCode
                dakb.SelectCommand.Parameters.Add("@EuinValid", SqlDbType.VarChar, 150).Value = EuinValid
                dakb.SelectCommand.Parameters.Add("@Otp", SqlDbType.VarChar, 150).Value = Otp
                dakb.SelectCommand.Parameters.Add("@trtype", SqlDbType.VarChar, 150).Value = trtype
                dakb.SelectCommand.Parameters.Add("@PanNo", SqlDbType.VarChar, 150).Value = Pan_no
                dakb.SelectCommand.Parameters.Add("@Paymenttype", SqlDbType.VarChar, 150).Value = Paymenttype
                dakb.SelectCommand.Parameters.Add("@subarn", SqlDbType.VarChar, 150).Value = subarn
                dakb.SelectCommand.Parameters.Add("@euindeclaration", SqlDbType.VarChar, 150).Value = euindeclaration
                dakb.SelectCommand.Parameters.Add("@BANKID", SqlDbType.VarChar, 150).Value = BANKID
                ' The user id is sent twice, as @i_Userid and as @USERID.
                dakb.SelectCommand.Parameters.Add("@USERID", SqlDbType.VarChar, 150).Value = i_Userid
                ' @Name is filled from InvestorName. The Name argument is not sent to this
                ' procedure.
                dakb.SelectCommand.Parameters.Add("@Name", SqlDbType.VarChar, 150).Value = InvestorName
                dakb.SelectCommand.Parameters.Add("@IMEINO", SqlDbType.VarChar, 150).Value = IMEINO
                ' Parameters from here on have explicit sizes smaller than 150. SqlClient cuts
                ' longer input strings to the declared size before sending, so a nominee name
                ' longer than 100 characters reaches the procedure cut to 100.
                dakb.SelectCommand.Parameters.Add("@nom1", SqlDbType.VarChar, 100).Value = nom1
                dakb.SelectCommand.Parameters.Add("@nom2", SqlDbType.VarChar, 100).Value = nom2
                dakb.SelectCommand.Parameters.Add("@nom3", SqlDbType.VarChar, 100).Value = nom3
                dakb.SelectCommand.Parameters.Add("@nomper1", SqlDbType.VarChar, 100).Value = nomper1
                dakb.SelectCommand.Parameters.Add("@nomper2", SqlDbType.VarChar, 100).Value = nomper2
                dakb.SelectCommand.Parameters.Add("@nomper3", SqlDbType.VarChar, 100).Value = nomper3
                dakb.SelectCommand.Parameters.Add("@UPIno", SqlDbType.VarChar, 100).Value = upino
                dakb.SelectCommand.Parameters.Add("@sip_freq", SqlDbType.VarChar, 50).Value = sipfrequency
                dakb.SelectCommand.Parameters.Add("@sip_strtdate", SqlDbType.VarChar, 150).Value = sipstartdt
                dakb.SelectCommand.Parameters.Add("@sip_enddt", SqlDbType.VarChar, 100).Value = sipenddt
                dakb.SelectCommand.Parameters.Add("@sip_amt", SqlDbType.VarChar, 100).Value = sipamount
                dakb.SelectCommand.Parameters.Add("@guard_pan", SqlDbType.VarChar, 25).Value = guardianpan
                dakb.SelectCommand.Parameters.Add("@guard_name", SqlDbType.VarChar, 100).Value = guardianname
                dakb.SelectCommand.Parameters.Add("@invdob", SqlDbType.VarChar, 100).Value = InvestorDob
                dakb.SelectCommand.Parameters.Add("@email", SqlDbType.VarChar, 100).Value = email
                dakb.SelectCommand.Parameters.Add("@mobile", SqlDbType.VarChar, 25).Value = mobile
                dakb.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = CustomFund
                dakb.SelectCommand.Parameters.Add("@Schedule_Date", SqlDbType.VarChar, 100).Value = Scheduleddt
                dakb.SelectCommand.Parameters.Add("@paymode", SqlDbType.VarChar, 100).Value = paymode
                ' @combo_switch is declared with size 1, so only the first character of
                ' comboswitch is sent.
                dakb.SelectCommand.Parameters.Add("@combo_switch", SqlDbType.VarChar, 1).Value = comboswitch
                dakb.SelectCommand.Parameters.Add("@ria_code", SqlDbType.VarChar, 50).Value = ria_code
                dakb.SelectCommand.Parameters.Add("@joint1_name", SqlDbType.VarChar, 100).Value = joint1name
                dakb.SelectCommand.Parameters.Add("@joint1_pan", SqlDbType.VarChar, 30).Value = joint1pan
                dakb.SelectCommand.Parameters.Add("@joint2_name", SqlDbType.VarChar, 100).Value = joint2name
                dakb.SelectCommand.Parameters.Add("@joint2_pan", SqlDbType.VarChar, 30).Value = joint2pan
                dakb.SelectCommand.Parameters.Add("@smart_flag", SqlDbType.VarChar, 5).Value = smart_flag
                ' No size is set for the joint holder dates of birth, so SqlClient infers each
                ' size from the string's own length.
                dakb.SelectCommand.Parameters.Add("@joint1_dob", SqlDbType.VarChar).Value = joint1dob
                dakb.SelectCommand.Parameters.Add("@joint2_dob", SqlDbType.VarChar).Value = joint2dob
                dakb.SelectCommand.Parameters.Add("@pennydrop_flag", SqlDbType.VarChar, 10).Value = pennydrop_flag
                dakb.SelectCommand.Parameters.Add("@pennydrop_reason", SqlDbType.VarChar, 500).Value = pennydrop_reason
                dakb.SelectCommand.Parameters.Add("@pennydrop_ihno", SqlDbType.VarChar, 25).Value = pennydrop_ihno
                ' The parameter name "@Noofinsatllments" must match the stored procedure's
                ' declaration exactly as spelled, or the call fails.
                dakb.SelectCommand.Parameters.Add("@Noofinsatllments", SqlDbType.VarChar, 5).Value = noofinstallments
                dakb.SelectCommand.CommandTimeout = 1000
                ' Fill opens and closes the connection itself, and adds one DataTable to DTTemp
                ' for each result set the procedure returns.
                dakb.Fill(DTTemp)
                ' Callers look up tables by these names. A single result set is named only
                ' "Dtinformation", so callers must check for "DtData" before reading it.
                If DTTemp.Tables.Count > 1 Then
                    DTTemp.Tables(0).TableName = "Dtinformation"
                    DTTemp.Tables(1).TableName = "DtData"
                Else
                    DTTemp.Tables(0).TableName = "Dtinformation"
                End If
            Else
                ' When the profile check fails, the profile result itself is returned, so the
                ' caller sees the failure status from the profile procedure.
                DTTemp = Dtpro
                If DTTemp.Tables.Count > 1 Then
                    DTTemp.Tables(0).TableName = "Dtinformation"
                    ' An "ID" column is added to the profile's second table, and its Error_Message
                    ' is copied into that column. Callers that read ID from "DtData" after a save
                    ' then get the failure text, such as "NO PROFILE DATA".
                    DTTemp.Tables(1).Columns.Add("ID")
                    DTTemp.Tables(1).Rows(0)("id") = DTTemp.Tables(1).Rows(0)("Error_Message")
                    DTTemp.Tables(1).TableName = "DtData"
                Else
                    DTTemp.Tables(0).TableName = "Dtinformation"
                End If
            End If

            Return DTTemp
        Catch ex As Exception
            ' The exception is logged together with the main request fields joined by commas. The
            ' OTP is written as "****" so it never reaches the log. Nominee, SIP and contact
            ' fields are left out of the logged text.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "KTrack_Mob_PurSaveTempTran_V17", i_Fund & "," & i_Scheme & "," & i_Plan & "," & i_Option & "," & i_Acno & "," & i_RedFlg & "," & i_UntAmtFlg & "," & i_UntAmtValue & "," & i_Userid & "," & i_InvDistFlag & "," & i_Tfund & "," & i_Tscheme & "," & i_Tplan & "," & i_Toption & "," & i_Tacno & "," & i_Agent & "," & i_Mapinid & "," & ARNCode & "," & EUINFlag & "," & Subbroker & "," & SubbrokerArn & "," & EuinCode & "," & EuinValid & "," & "****" & "," & trtype & "," & PanNo & "," & Paymenttype & "," & subarn & "," & euindeclaration & "," & BANKID & "," & guardianpan & "," & guardianname)

            ' Any failure, from a profile lookup, a save, or a missing table or row, ends here
            ' with error code 100.
            Return GetErrorcode(100, "error occured while processing the request")
        End Try
    End Function
    ''' <summary>
    ''' Saves a switch request through the switch-save procedure, after getting a transaction date
    ''' for the "SWI" type. Unlike the purchase path, there is no profile check, and nothing is
    ''' logged when it fails.
    ''' </summary>
    Public Function Savetransaction_Swt(ByVal i_Fund As String, ByVal i_Scheme As String, ByVal i_Plan As String, ByVal i_Option As String, ByVal i_Acno As String, ByVal i_RedFlg As String, ByVal i_UntAmtFlg As String, ByVal i_UntAmtValue As String, ByVal i_Userid As String, ByVal i_Tpin As String, ByVal i_Mstatus As String, ByVal i_Fname As String, ByVal i_Mname As String, ByVal i_Lname As String, ByVal i_Cuttime As String, ByVal i_pangno As String, ByVal i_IP As String, ByVal i_bnkacname As String,
                                    ByVal i_bnkacno As String, ByVal i_bnkifsc As String, ByVal i_bnkacctype As String, ByVal i_bnkadd1 As String, ByVal i_bnkadd2 As String, ByVal i_bnkadd3 As String, ByVal i_bnkcity As String, ByVal i_bnkpin As String, ByVal i_micrcode As String, ByVal i_oldihno As String, ByVal i_InvDistFlag As String, ByVal i_Tfund As String, ByVal i_Tscheme As String, ByVal i_Tplan As String, ByVal i_Toption As String, ByVal i_Tacno As String, ByVal i_Agent As String, ByVal i_Mapinid As String, ByVal i_entby As String, ByVal EUINNo As String, ByVal EUINFlag As String, ByVal Subbroker As String, ByVal SubbrokerArn As String, ByVal EuinCode As String, ByVal EuinValid As String, ByVal o_ErrNo As String, ByVal IMEINO As String, ByVal Scheduleddt As String, ByVal CustomFund As String) As DataSet
        Try
            Dim En As New EncodingDecoding
            Dim DTTemp As New DataSet
            Dim cmd As New SqlCommand
            Dim tran_date As String

            ' The switch goes to the same database as the purchase save, and its connection string
            ' is decoded with the same key.
            Dim constrkb As String = ConfigurationManager.AppSettings("KBOLT").ToString
            Dim conkb As New SqlConnection(TamperProofStringDecode(constrkb, "KBCONSTR"))
            Dim dakb As New SqlDataAdapter("KTrack_SwitchSave_v1_PK_V17", conkb)
            dakb.SelectCommand.CommandType = CommandType.StoredProcedure
            Dim td1 As New DataSet
            ' The current time is built as a four-digit HHmm string. Each part is padded with a
            ' leading zero by "{0:0#}", so 9:05 becomes "09" and "05", giving "0905".
            Dim sttime As String = String.Format("{0:0#}", Now.Hour) & String.Format("{0:0#}", Now.Minute)
            ' Today's date is formatted as MM/dd/yyyy for the validation call. The time of day is
            ' passed separately in sttime.
            Dim At_Date = Format(Now.Date, "MM/dd/yyyy").ToString()
            td1 = KTrack_ValidateDateTime(i_Fund, i_Scheme, i_Plan, "SWI", At_Date, sttime, o_ErrNo)
            ' tran_date is set only when table 1 has at least one row, and it is taken from that
            ' first row.
            If td1.Tables(1).Rows.Count > 0 Then
                tran_date = td1.Tables(1).Rows(0)("TranDate").ToString
                If Not tran_date = "" And tran_date.Split("/").Length >= 0 Then
                    ' CDate parses the returned TranDate using the server's current culture, and
                    ' the result is re-formatted as MM/dd/yyyy. If the text cannot be parsed, the
                    ' exception goes to the catch block and the error set is returned.
                    tran_date = CDate(td1.Tables(1).Rows(0)("TranDate").ToString).ToString("MM/dd/yyyy")
                End If
            End If
            dakb.SelectCommand.Parameters.Add("@i_Ffund", SqlDbType.VarChar, 150).Value = i_Fund
            dakb.SelectCommand.Parameters.Add("@i_Fscheme", SqlDbType.VarChar, 150).Value = i_Scheme
            dakb.SelectCommand.Parameters.Add("@i_Fplan", SqlDbType.VarChar, 150).Value = i_Plan
            dakb.SelectCommand.Parameters.Add("@i_Foption", SqlDbType.VarChar, 150).Value = i_Option
            dakb.SelectCommand.Parameters.Add("@i_Facno", SqlDbType.VarChar, 150).Value = i_Acno
            dakb.SelectCommand.Parameters.Add("@i_RedFlg", SqlDbType.VarChar, 150).Value = i_RedFlg
            dakb.SelectCommand.Parameters.Add("@i_UntAmtFlg", SqlDbType.VarChar, 150).Value = i_UntAmtFlg
            dakb.SelectCommand.Parameters.Add("@i_UntAmtValue", SqlDbType.VarChar, 150).Value = i_UntAmtValue
            dakb.SelectCommand.Parameters.Add("@i_Userid", SqlDbType.VarChar, 150).Value = i_Userid
            dakb.SelectCommand.Parameters.Add("@i_Tpin", SqlDbType.VarChar, 150).Value = i_Tpin
            dakb.SelectCommand.Parameters.Add("@i_Mstatus", SqlDbType.VarChar, 150).Value = i_Mstatus
            dakb.SelectCommand.Parameters.Add("@i_Fname", SqlDbType.VarChar, 150).Value = i_Fname
            dakb.SelectCommand.Parameters.Add("@i_Mname", SqlDbType.VarChar, 150).Value = i_Mname
            dakb.SelectCommand.Parameters.Add("@i_Lname", SqlDbType.VarChar, 150).Value = i_Lname
            dakb.SelectCommand.Parameters.Add("@i_pangno", SqlDbType.VarChar, 150).Value = i_pangno
            ' The switch is saved under the transaction date worked out by the validation step,
            ' not under today's date.
            dakb.SelectCommand.Parameters.Add("@i_TrnDate", SqlDbType.VarChar, 150).Value = tran_date
            dakb.SelectCommand.Parameters.Add("@i_oldihno", SqlDbType.VarChar, 150).Value = i_oldihno
            dakb.SelectCommand.Parameters.Add("@InvDistFlag", SqlDbType.VarChar, 150).Value = i_InvDistFlag
            dakb.SelectCommand.Parameters.Add("@o_ErrNo", SqlDbType.VarChar, 150).Value = o_ErrNo
            dakb.SelectCommand.Parameters.Add("@i_Tfund", SqlDbType.VarChar, 150).Value = i_Tfund
            dakb.SelectCommand.Parameters.Add("@i_Tscheme", SqlDbType.VarChar, 150).Value = i_Tscheme
            dakb.SelectCommand.Parameters.Add("@i_Tplan", SqlDbType.VarChar, 150).Value = i_Tplan
            dakb.SelectCommand.Parameters.Add("@i_Toption", SqlDbType.VarChar, 150).Value = i_Toption
            dakb.SelectCommand.Parameters.Add("@i_Tacno", SqlDbType.VarChar, 150).Value = i_Tacno
            dakb.SelectCommand.Parameters.Add("@i_Agent", SqlDbType.VarChar, 150).Value = i_Agent
            dakb.SelectCommand.Parameters.Add("@i_Mapinid", SqlDbType.VarChar, 150).Value = i_Mapinid
            dakb.SelectCommand.Parameters.Add("@i_entby", SqlDbType.VarChar, 150).Value = i_entby
            dakb.SelectCommand.Parameters.Add("@EUINNo", SqlDbType.VarChar, 150).Value = EUINNo
            dakb.SelectCommand.Parameters.Add("@EUINFlag", SqlDbType.VarChar, 150).Value = EUINFlag
            dakb.SelectCommand.Parameters.Add("@Subbroker", SqlDbType.VarChar, 150).Value = Subbroker
            dakb.SelectCommand.Parameters.Add("@SubbrokerArn", SqlDbType.VarChar, 150).Value = SubbrokerArn
            dakb.SelectCommand.Parameters.Add("@EuinCode", SqlDbType.VarChar, 150).Value = EuinCode
            dakb.SelectCommand.Parameters.Add("@EuinValid", SqlDbType.VarChar, 150).Value = EuinValid
            dakb.SelectCommand.Parameters.Add("@IMEINO", SqlDbType.VarChar, 150).Value = IMEINO
            dakb.SelectCommand.Parameters.Add("@Schedule_Date", SqlDbType.VarChar, 100).Value = Scheduleddt
            ' @i_customfund keeps at most 10 characters, the same as in the purchase save.
            dakb.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = CustomFund
            dakb.SelectCommand.CommandTimeout = 1000
            ' Fill manages the connection itself. The procedure's result sets become DTTemp's
            ' tables in the order they are returned.
            dakb.Fill(DTTemp)
            ' The tables are renamed the same way as in the purchase path, so one client parser
            ' can read both responses.
            If DTTemp.Tables.Count > 1 Then
                DTTemp.Tables(0).TableName = "Dtinformation"
                DTTemp.Tables(1).TableName = "DtData"
            Else
                DTTemp.Tables(0).TableName = "Dtinformation"
            End If
            Return DTTemp
        Catch ex As Exception
            ' The exception is not logged here. The caller gets the same code-100 error set as the
            ' purchase path, with only the capitalization of the message text different.
            Return GetErrorcode(100, "Error occured while processing the Request")
        End Try
    End Function
End Class
