Imports System.Net.Mail
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Web.Security.AntiXss
Imports System.Data.OleDb
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports System.Web
Imports System.Web.Mail

Partial Public Class GetData
    ''' <summary>
    ''' Saves a redemption through the KTrack_RedSave_v1_V17 procedure on the KBOLT connection. The
    ''' transaction date does not come from the caller. It is first fetched from
    ''' KTrack_ValidateDateTime for the current date and time, then sent with the other inputs. Any
    ''' exception, including a missing table or setting, is caught and replaced by the DataSet from
    ''' GetErrorcode with code 100, so callers must inspect the returned tables rather than catch
    ''' errors.
    ''' </summary>
    Public Function Savetransaction_red(ByVal i_Fund As String, ByVal i_Scheme As String, ByVal i_Plan As String, ByVal i_Option As String, ByVal i_Acno As String, ByVal i_RedFlg As String, ByVal i_UntAmtFlg As String, ByVal i_UntAmtValue As String, ByVal i_Userid As String, ByVal i_Tpin As String, ByVal i_Mstatus As String, ByVal i_Fname As String, ByVal i_Mname As String, ByVal i_Lname As String, ByVal i_Cuttime As String, ByVal i_pangno As String, ByVal i_IP As String, ByVal i_bnkacname As String, ByVal i_bnkacno As String, ByVal i_bnkifsc As String, ByVal i_bnkacctype As String, ByVal i_bnkadd1 As String, ByVal i_bnkadd2 As String, ByVal i_bnkadd3 As String, ByVal i_bnkcity As String, ByVal i_bnkpin As String, ByVal i_micrcode As String, ByVal i_oldihno As String, ByVal i_InvDistFlag As String, ByVal o_ErrNo As String, ByVal Scheduleddt As String, ByVal customfund As String) As DataSet
        ' Declared outside the Try so the parameter list can use it; it stays unset when the
        ' validation returns no row.
        Dim TrnDate As String
        Try
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim Objdl As New EncodingDecoding

            ' A missing KBOLT setting makes ToString throw, which ends in the code 100 result.
            Dim encodedConnection As String = ConfigurationManager.AppSettings("KBOLT").ToString
            Dim kbcon As SqlConnection = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            ' Fill on this adapter runs the stored procedure. The connection is never opened here
            ' because Fill opens and closes a closed connection itself.
            Dim kbda As New SqlDataAdapter("KTrack_RedSave_v1_V17", kbcon)
            kbda.SelectCommand.CommandType = CommandType.StoredProcedure

            Dim ds1 As New DataSet

            ' Builds an HHmm string with two-digit padding; for example, 9:05 gives "09" & "05" =
            ' "0905".
            Dim curTime As String = String.Format("{0:0#}", Now.Hour) & String.Format("{0:0#}", Now.Minute)
            Dim curDate As String = Format(Now.Date, "MM/dd/yyyy").ToString

            ' The validation is asked about a "RED" transaction at the server's current local
            ' time, not a time from the caller, and its second table carries the effective
            ' TranDate. o_ErrNo is passed through as given.
            ds1 = KTrack_ValidateDateTime(i_Fund, i_Scheme, i_Plan, "RED", curDate, curTime, o_ErrNo)
            ' Reading Tables(1) assumes the validation returned at least two tables; fewer throw
            ' and yield error code 100.
            If ds1.Tables(1).Rows.Count > 0 Then
                TrnDate = ds1.Tables(1).Rows(0).Item("TranDate").ToString
                ' A non-empty TranDate is reparsed with CDate under the current culture and
                ' rewritten as MM/dd/yyyy. Text that CDate cannot read throws and ends in error
                ' code 100.
                If TrnDate <> "" And ds1.Tables(1).Rows(0).Item("TranDate").ToString.Split("/"c).Length >= 0 Then
                    TrnDate = CDate(ds1.Tables(1).Rows(0).Item("TranDate").ToString).ToString("MM/dd/yyyy")
                End If
            End If

            ' Every input is sent as VarChar sized 150, so longer strings are truncated to 150
            ' characters rather than rejected.
            kbda.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 150).Value = i_Fund
            kbda.SelectCommand.Parameters.Add("@i_Scheme", SqlDbType.VarChar, 150).Value = i_Scheme
            kbda.SelectCommand.Parameters.Add("@i_Plan", SqlDbType.VarChar, 150).Value = i_Plan
            kbda.SelectCommand.Parameters.Add("@i_Option", SqlDbType.VarChar, 150).Value = i_Option
            kbda.SelectCommand.Parameters.Add("@i_Acno", SqlDbType.VarChar, 150).Value = i_Acno
            kbda.SelectCommand.Parameters.Add("@i_RedFlg", SqlDbType.VarChar, 150).Value = i_RedFlg
            kbda.SelectCommand.Parameters.Add("@i_UntAmtFlg", SqlDbType.VarChar, 150).Value = i_UntAmtFlg
            kbda.SelectCommand.Parameters.Add("@i_UntAmtValue", SqlDbType.VarChar, 150).Value = i_UntAmtValue
            kbda.SelectCommand.Parameters.Add("@i_Userid", SqlDbType.VarChar, 150).Value = i_Userid
            kbda.SelectCommand.Parameters.Add("@i_Tpin", SqlDbType.VarChar, 150).Value = i_Tpin
            kbda.SelectCommand.Parameters.Add("@i_Mstatus", SqlDbType.VarChar, 150).Value = i_Mstatus
            kbda.SelectCommand.Parameters.Add("@i_Fname", SqlDbType.VarChar, 150).Value = i_Fname
            kbda.SelectCommand.Parameters.Add("@i_Mname", SqlDbType.VarChar, 150).Value = i_Mname
            kbda.SelectCommand.Parameters.Add("@i_Lname", SqlDbType.VarChar, 150).Value = i_Lname
            kbda.SelectCommand.Parameters.Add("@i_Cuttime", SqlDbType.VarChar, 150).Value = i_Cuttime
            kbda.SelectCommand.Parameters.Add("@i_pangno", SqlDbType.VarChar, 150).Value = i_pangno
            kbda.SelectCommand.Parameters.Add("@i_IP", SqlDbType.VarChar, 150).Value = i_IP

            ' The validated date goes here, not any caller value; if the validation found no row,
            ' the unset TrnDate is what is assigned.
            kbda.SelectCommand.Parameters.Add("@i_TrnDate", SqlDbType.VarChar, 150).Value = TrnDate

            kbda.SelectCommand.Parameters.Add("@i_bnkacname", SqlDbType.VarChar, 150).Value = i_bnkacname
            kbda.SelectCommand.Parameters.Add("@i_bnkacno", SqlDbType.VarChar, 150).Value = i_bnkacno
            kbda.SelectCommand.Parameters.Add("@i_bnkifsc", SqlDbType.VarChar, 150).Value = i_bnkifsc
            kbda.SelectCommand.Parameters.Add("@i_bnkacctype", SqlDbType.VarChar, 150).Value = i_bnkacctype
            kbda.SelectCommand.Parameters.Add("@i_bnkadd1", SqlDbType.VarChar, 150).Value = i_bnkadd1
            kbda.SelectCommand.Parameters.Add("@i_bnkadd2", SqlDbType.VarChar, 150).Value = i_bnkadd2
            kbda.SelectCommand.Parameters.Add("@i_bnkadd3", SqlDbType.VarChar, 150).Value = i_bnkadd3
            kbda.SelectCommand.Parameters.Add("@i_bnkcity", SqlDbType.VarChar, 150).Value = i_bnkcity
            kbda.SelectCommand.Parameters.Add("@i_bnkpin", SqlDbType.VarChar, 150).Value = i_bnkpin
            kbda.SelectCommand.Parameters.Add("@i_micrcode", SqlDbType.VarChar, 150).Value = i_micrcode
            kbda.SelectCommand.Parameters.Add("@i_oldihno", SqlDbType.VarChar, 150).Value = i_oldihno
            kbda.SelectCommand.Parameters.Add("@InvDistFlag", SqlDbType.VarChar, 150).Value = i_InvDistFlag
            ' Added with the default Input direction, so anything the procedure writes to @o_ErrNo
            ' is not read back.
            kbda.SelectCommand.Parameters.Add("@o_ErrNo", SqlDbType.VarChar, 150).Value = o_ErrNo
            ' No size is given, so the parameter size follows the length of the value.
            kbda.SelectCommand.Parameters.Add("@Schedule_Date", SqlDbType.VarChar).Value = Scheduleddt
            ' Sized 10, so a longer custom fund value is cut to ten characters when sent.
            kbda.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = customfund
            ' The timeout is in seconds, so a slow save can hold the caller for about sixteen and
            ' a half minutes (1000 / 60).
            kbda.SelectCommand.CommandTimeout = 1000
            kbda.Fill(ds)
            ' Callers find tables by these names. If the procedure returns no tables, Tables(0)
            ' throws and the error result is returned instead.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            ' The exception is dropped without being logged, unlike in SentpurchasemailRed.
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Follows the same flow and stored procedure as Savetransaction_red, adding multi-bank
    ''' details, an ARN code and an instant-redemption flag as extra parameters. Both methods call
    ''' KTrack_RedSave_v1_V17, so a change to that procedure's parameters touches both lists.
    ''' </summary>
    Public Function Savetransaction_red_NEW(ByVal i_Fund As String, ByVal i_Scheme As String, ByVal i_Plan As String, ByVal i_Option As String, ByVal i_Acno As String, ByVal i_RedFlg As String, ByVal i_UntAmtFlg As String, ByVal i_UntAmtValue As String, ByVal i_Userid As String, ByVal i_Tpin As String, ByVal i_Mstatus As String, ByVal i_Fname As String, ByVal i_Mname As String, ByVal i_Lname As String, ByVal i_Cuttime As String, ByVal i_pangno As String, ByVal i_IP As String, ByVal i_bnkacname As String, ByVal i_bnkacno As String, ByVal i_bnkifsc As String, ByVal i_bnkacctype As String, ByVal i_bnkadd1 As String, ByVal i_bnkadd2 As String, ByVal i_bnkadd3 As String, ByVal i_bnkcity As String, ByVal i_bnkpin As String, ByVal i_micrcode As String, ByVal i_oldihno As String, ByVal i_InvDistFlag As String, ByVal o_ErrNo As String, ByVal i_multibankdet As String, ByVal ARNCode As String, ByVal InstaRedflag As String, ByVal Scheduleddt As String, ByVal CustomFund As String) As DataSet
        Dim TrnDate As String
        Try
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim Objdl As New EncodingDecoding

            Dim encodedConnection As String = ConfigurationManager.AppSettings("KBOLT").ToString
            Dim kbcon As SqlConnection = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim kbda As New SqlDataAdapter("KTrack_RedSave_v1_V17", kbcon)
            kbda.SelectCommand.CommandType = CommandType.StoredProcedure

            Dim ds1 As New DataSet

            Dim curTime As String = String.Format("{0:0#}", Now.Hour) & String.Format("{0:0#}", Now.Minute)
            Dim curDate As String = Format(Now.Date, "MM/dd/yyyy").ToString

            ' As in Savetransaction_red, the date sent to the save comes from this validation.
            ' Fewer than two returned tables ends in error code 100.
            ds1 = KTrack_ValidateDateTime(i_Fund, i_Scheme, i_Plan, "RED", curDate, curTime, o_ErrNo)
            If ds1.Tables(1).Rows.Count > 0 Then
                TrnDate = ds1.Tables(1).Rows(0).Item("TranDate").ToString
                If TrnDate <> "" And ds1.Tables(1).Rows(0).Item("TranDate").ToString.Split("/"c).Length >= 0 Then
                    TrnDate = CDate(ds1.Tables(1).Rows(0).Item("TranDate").ToString).ToString("MM/dd/yyyy")
                End If
            End If

            kbda.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 150).Value = i_Fund
            kbda.SelectCommand.Parameters.Add("@i_Scheme", SqlDbType.VarChar, 150).Value = i_Scheme
            kbda.SelectCommand.Parameters.Add("@i_Plan", SqlDbType.VarChar, 150).Value = i_Plan
            kbda.SelectCommand.Parameters.Add("@i_Option", SqlDbType.VarChar, 150).Value = i_Option
            kbda.SelectCommand.Parameters.Add("@i_Acno", SqlDbType.VarChar, 150).Value = i_Acno
            kbda.SelectCommand.Parameters.Add("@i_RedFlg", SqlDbType.VarChar, 150).Value = i_RedFlg
            kbda.SelectCommand.Parameters.Add("@i_UntAmtFlg", SqlDbType.VarChar, 150).Value = i_UntAmtFlg
            kbda.SelectCommand.Parameters.Add("@i_UntAmtValue", SqlDbType.VarChar, 150).Value = i_UntAmtValue
            kbda.SelectCommand.Parameters.Add("@i_Userid", SqlDbType.VarChar, 150).Value = i_Userid
            kbda.SelectCommand.Parameters.Add("@i_Tpin", SqlDbType.VarChar, 150).Value = i_Tpin
            kbda.SelectCommand.Parameters.Add("@i_Mstatus", SqlDbType.VarChar, 150).Value = i_Mstatus
            kbda.SelectCommand.Parameters.Add("@i_Fname", SqlDbType.VarChar, 150).Value = i_Fname
            kbda.SelectCommand.Parameters.Add("@i_Mname", SqlDbType.VarChar, 150).Value = i_Mname
            kbda.SelectCommand.Parameters.Add("@i_Lname", SqlDbType.VarChar, 150).Value = i_Lname
            kbda.SelectCommand.Parameters.Add("@i_Cuttime", SqlDbType.VarChar, 150).Value = i_Cuttime
            kbda.SelectCommand.Parameters.Add("@i_pangno", SqlDbType.VarChar, 150).Value = i_pangno
            kbda.SelectCommand.Parameters.Add("@i_IP", SqlDbType.VarChar, 150).Value = i_IP

            kbda.SelectCommand.Parameters.Add("@i_TrnDate", SqlDbType.VarChar, 150).Value = TrnDate

            kbda.SelectCommand.Parameters.Add("@i_bnkacname", SqlDbType.VarChar, 150).Value = i_bnkacname
            kbda.SelectCommand.Parameters.Add("@i_bnkacno", SqlDbType.VarChar, 150).Value = i_bnkacno
            kbda.SelectCommand.Parameters.Add("@i_bnkifsc", SqlDbType.VarChar, 150).Value = i_bnkifsc
            kbda.SelectCommand.Parameters.Add("@i_bnkacctype", SqlDbType.VarChar, 150).Value = i_bnkacctype
            kbda.SelectCommand.Parameters.Add("@i_bnkadd1", SqlDbType.VarChar, 150).Value = i_bnkadd1
            kbda.SelectCommand.Parameters.Add("@i_bnkadd2", SqlDbType.VarChar, 150).Value = i_bnkadd2
            kbda.SelectCommand.Parameters.Add("@i_bnkadd3", SqlDbType.VarChar, 150).Value = i_bnkadd3
            kbda.SelectCommand.Parameters.Add("@i_bnkcity", SqlDbType.VarChar, 150).Value = i_bnkcity
            kbda.SelectCommand.Parameters.Add("@i_bnkpin", SqlDbType.VarChar, 150).Value = i_bnkpin
            kbda.SelectCommand.Parameters.Add("@i_micrcode", SqlDbType.VarChar, 150).Value = i_micrcode
            kbda.SelectCommand.Parameters.Add("@i_oldihno", SqlDbType.VarChar, 150).Value = i_oldihno
            kbda.SelectCommand.Parameters.Add("@InvDistFlag", SqlDbType.VarChar, 150).Value = i_InvDistFlag
            kbda.SelectCommand.Parameters.Add("@o_ErrNo", SqlDbType.VarChar, 150).Value = o_ErrNo
            ' Up to 350 characters of multi-bank detail are sent; longer text is truncated.
            kbda.SelectCommand.Parameters.Add("@multibankdet", SqlDbType.VarChar, 350).Value = i_multibankdet
            kbda.SelectCommand.Parameters.Add("@i_ARNCode", SqlDbType.VarChar, 30).Value = ARNCode
            ' Size 1, so only the first character of InstaRedflag reaches the procedure.
            kbda.SelectCommand.Parameters.Add("@instaredflg", SqlDbType.VarChar, 1).Value = InstaRedflag
            ' Unlike in Savetransaction_red, the schedule date is capped at 100 characters.
            kbda.SelectCommand.Parameters.Add("@Schedule_Date", SqlDbType.VarChar, 100).Value = Scheduleddt
            kbda.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = CustomFund
            kbda.SelectCommand.CommandTimeout = 1000
            kbda.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            ' As above, the exception is not logged before the error result is built.
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Loads the investor profile by fund, account and PAN, mails purchase details for user type
    ''' "D" and sends an OTP to the profile's mobile. The early returns hand back the raw profile
    ''' with unnamed tables. Only a run that reaches the end renames the tables to Dtinformation and
    ''' DtData.
    ''' </summary>
    Public Function SentpurchasemailRed(ByVal fund As String, ByVal acno As String, ByVal Url As String, ByVal Otp As String, ByVal TranType As String, ByVal UserType As String, ByVal TranNo As String, ByVal PAn As String) As DataSet
        Try
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim Objdl As New EncodingDecoding
            ' The profile comes from the KARVYMFS setting, a different connection from the KBOLT
            ' one the save methods use, though it is decoded with the same key name.
            Dim encodedConnection As String = ConfigurationManager.AppSettings("KARVYMFS").ToString
            Dim kbcon As SqlConnection = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim kbda As New SqlDataAdapter("KTrack_GetProfile_V17", kbcon)
            kbda.SelectCommand.CommandType = CommandType.StoredProcedure
            kbda.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar, 150).Value = fund
            kbda.SelectCommand.Parameters.Add("@Acno", SqlDbType.VarChar, 150).Value = acno
            ' PAN is capped at 15 characters; longer values are truncated.
            kbda.SelectCommand.Parameters.Add("@PAN", SqlDbType.VarChar, 15).Value = PAn
            kbda.SelectCommand.CommandTimeout = 1000
            kbda.Fill(ds)
            Dim Mobile As String = ""
            ' The mobile is read from the first row of the second table. When that table has no
            ' cm_mobile column, the profile is returned with no mail and no OTP.
            If ds.Tables(1).Columns.Contains("cm_mobile") Then
                ' A cm_mobile column with no rows throws here, which is logged and returned as
                ' error code 100.
                Mobile = ds.Tables(1).Rows(0)("cm_mobile").ToString
            Else
                Return ds
            End If

            ' The purchase mail goes out before the mobile check, so a "D" user whose profile has
            ' an empty mobile still gets the mail.
            If UserType = "D" Then
                PrepareMail_Purchase(ds, "", "pk12354", Url)
            End If

            ' An empty mobile skips the OTP and returns early, leaving the tables unnamed.
            If Mobile <> "" Then
                Dim dsotp As DataSet
                ' The OTP result is not inspected, so the profile is returned the same way
                ' whatever the OTP call gives back.
                dsotp = KTrack_GenerateOTP("LANRODEX", acno, Otp, Mobile, TranType, TranNo, PAn, "", "")
            Else
                Return ds
            End If
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            ' The log entry records this method's name, with fund and account as context, before
            ' the caller gets code 100.
            Me.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "SentpurchasemailRed ", fund & "," & acno)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function

End Class
