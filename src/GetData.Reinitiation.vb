' Reinitiates a pending transaction and sends the investor and distributor authorisation messages
' for it. Ktrack_ReinitiateTransaction runs a stored procedure for the fund and ihno. When a
' second result table comes back, it creates a random OTP, builds a proceed link from the
' transaction type, and passes the result set to Distributor_AuthorisationMails. That method loads
' the profile for the account and PAN, takes the reference, order number, email and agent fields
' from row 0 of the transaction table, then runs the log save, mail preparation and OTP URL calls
' in order. Both public methods catch any exception, log it, and return GetErrorcode's dataset
' instead.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web
Imports System.Text
Imports Newtonsoft
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports System.Data.OleDb
Imports System.Web.Mail
Imports prisavoMF.MFSBackOfficeAdminService
Imports Newtonsoft.Json
Imports ValneTia.Response
Imports System.Web.Script.Serialization
Partial Public Class GetData


    ''' <summary>
    ''' The trtype argument is replaced by the value the query returns. Reqno travels on as the
    ''' Entby value for the mails.
    ''' </summary>
    Public Function Ktrack_ReinitiateTransaction(ByVal Reqno As String, ByVal fund As String, ByVal trtype As String, ByVal ihno As String, ByVal Invdistflag As String, ByVal Customfund As String) As DataSet

        Try

            Dim Dsdisterrinfo As DataSet
            Dim qparam As String
            Dim url As String
            Dim ENTBY As String

            Dim Otp As String
            Dim PAN As String
            Dim txn_no As String

            Dim encdec As New EncodingDecoding
            Dim ds As New DataSet
            Dim cmd As New SqlClient.SqlCommand
            Dim KARVYMFS As String = ConfigurationManager.AppSettings("kbolt").ToString

            Dim con As New SqlConnection(TamperProofStringDecode(KARVYMFS, "KBCONSTR"))
            Dim da As New SqlDataAdapter("ktrack_dist_reinitiatetransaction", con)

            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 50).Value = fund
            da.SelectCommand.Parameters.Add("@i_ihno", SqlDbType.VarChar, 50).Value = ihno
            da.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 50).Value = Customfund

            ' The timeout is in seconds, so the procedure may run up to 1000 seconds before Fill
            ' throws.
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)

            ' Mails go out only when a second table exists. Row 0 of that table is read directly,
            ' so an empty table throws and the catch returns the error dataset.
            If (ds.Tables.Count > 1) Then
                ' With 9999 and 99999 the range is 90000, so the OTP falls between 9999 and 99998.
                ' It is implicitly turned into a string.
                Otp = GetSecureRandom(9999, 99999)
                trtype = ds.Tables(1).Rows(0)("trtype")
                PAN = Convert.ToString(ds.Tables(1).Rows(0)("PAN"))
                txn_no = ihno
                ' P, S and ISIP build the same link: encoded type as Mob, encoded REFNO as qparam,
                ' and an encoded "M" flag.
                If trtype.ToUpper = "P" Then

                    qparam = (ConfigurationManager.AppSettings("ProceedUrl_taltevia") & "?Mob=") + encdec.Encode(trtype) + "&qparam=" + encdec.Encode(Convert.ToString(ds.Tables(1).Rows(0)("REFNO"))) + "&InvDistFlag=" + encdec.Encode("M")

                End If
                If trtype.ToUpper = "S" Then
                    qparam = (ConfigurationManager.AppSettings("ProceedUrl_taltevia") & "?Mob=") + encdec.Encode(trtype) + "&qparam=" + encdec.Encode(Convert.ToString(ds.Tables(1).Rows(0)("REFNO"))) + "&InvDistFlag=" + encdec.Encode("M")

                End If
                ' For R, Mob is left empty and only REFNO and the flag are encoded.
                If trtype.ToUpper = "R" Then
                    qparam = (ConfigurationManager.AppSettings("ProceedUrl_taltevia") & "?Mob=" & "&qparam=") + encdec.Encode(Convert.ToString(ds.Tables(1).Rows(0)("REFNO"))) + "&InvDistFlag=" + encdec.Encode("M")

                End If
                If trtype.ToUpper = "ISIP" Then
                    qparam = (ConfigurationManager.AppSettings("ProceedUrl_taltevia") & "?Mob=") + encdec.Encode(trtype) + "&qparam=" + encdec.Encode(Convert.ToString(ds.Tables(1).Rows(0)("REFNO"))) + "&InvDistFlag=" + encdec.Encode("M")

                End If
                ' STP and SWP key the link on IHNO rather than REFNO and add an encoded Fund
                ' parameter.
                If trtype.ToUpper = "STP" Then
                    qparam = (ConfigurationManager.AppSettings("ProceedUrl_taltevia") & "?Mob=") + encdec.Encode(trtype) + "&qparam=" + encdec.Encode(Convert.ToString(ds.Tables(1).Rows(0)("IHNO"))) + "&InvDistFlag=" + encdec.Encode("M") + "&Fund=" + encdec.Encode("117")

                End If
                If trtype.ToUpper = "SWP" Then
                    qparam = (ConfigurationManager.AppSettings("ProceedUrl_taltevia") & "?Mob=") + encdec.Encode(trtype) + "&qparam=" + encdec.Encode(Convert.ToString(ds.Tables(1).Rows(0)("IHNO"))) + "&InvDistFlag=" + encdec.Encode("M") + "&Fund=" + encdec.Encode("117")

                End If
                ' If no branch matched, qparam is Nothing and is passed on as the link. This
                ' method's return value is discarded, so the caller always gets the procedure's
                ' own dataset.
                Distributor_AuthorisationMails(ds, fund, Convert.ToString(ds.Tables(1).Rows(0)("acno")), qparam, Otp, trtype, Invdistflag, txn_no, PAN, Reqno, Nothing, "")

            End If

            Return ds
        Catch ex As Exception
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString, "Ktrack_ReinitiateTransaction", "fund=" & fund & "ihno=" & ihno & "trtype=" & trtype)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        End Try

    End Function

    ''' <summary>
    ''' Fills four cryptographic random bytes, reads them as an unsigned 32-bit value, and adds its
    ''' remainder by the range to minValue. Results run from minValue to maxValue minus one. The
    ''' subtraction is done in Long so a wide span cannot overflow Int32.
    ''' </summary>
    Private Shared Function GetSecureRandom(ByVal minValue As Integer, ByVal maxValue As Integer) As Integer
        Dim bytes(3) As Byte
        Using rng As New RNGCryptoServiceProvider()
            rng.GetBytes(bytes)
        End Using
        Dim range As Long = CLng(maxValue) - minValue
        ' An empty or inverted range returns minValue rather than dividing by zero.
        If range <= 0 Then
            Return minValue
        End If
        Return CInt(minValue + (BitConverter.ToUInt32(bytes, 0) Mod range))
    End Function

    ''' <summary>
    ''' Dstraninfo must hold the transaction row in table 1, row 0. The profile dataset it loads is
    ''' what it returns, with its tables renamed.
    ''' </summary>
    Public Function Distributor_AuthorisationMails(ByVal Dstraninfo As DataSet, ByVal fund As String, ByVal acno As String, ByVal Url As String, ByVal Otp As String, ByVal TranType As String, ByVal UserType As String, ByVal TranNo As String, ByVal PAn As String, ByVal Entby As String, ByVal Customfund As String, Optional ByVal Os As String = "") As DataSet

        Try
            Dim encdec As New EncodingDecoding
            Dim Ds As New DataSet
            Dim Cmd As New SqlClient.SqlCommand
            ' Uses a different app setting from the reinitiation query, decoded with the same key.
            Dim KARVYMFS As String = ConfigurationManager.AppSettings("KARVYMFS").ToString
            Dim Con As New SqlConnection(TamperProofStringDecode(KARVYMFS, "KBCONSTR"))
            Dim dda As New SqlDataAdapter("KTrack_GetProfile_V17", Con)

            dda.SelectCommand.CommandType = CommandType.StoredProcedure
            dda.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar, 150).Value = fund
            dda.SelectCommand.Parameters.Add("@Acno", SqlDbType.VarChar, 150).Value = acno
            dda.SelectCommand.Parameters.Add("@PAN", SqlDbType.VarChar, 15).Value = PAn

            dda.SelectCommand.CommandTimeout = 1000
            dda.Fill(Ds)
            Dim mobile As String = ""
            ' Without a cm_mobile column in the profile, the profile is returned untouched and no
            ' log, mail or OTP step runs.
            If Ds.Tables(1).Columns.Contains("cm_mobile") Then
                mobile = Ds.Tables(1).Rows(0)("cm_mobile").ToString
            Else
                Return Ds
            End If

            'Taltevia starts

            Dim sendTo As String
            Dim strEmailTemplate As String
            Dim CompanyName As String
            Dim refno As String
            Dim email As String
            Dim OrderNo As String
            Dim agentname, agentemail, agentcompany, agentmobile, arncode, Reasoncode, Reason As String
            ' refno1 is the default reference. ISIP transactions override it with refno when that
            ' column exists.
            If (Dstraninfo.Tables(1).Columns.Contains("refno1")) Then
                refno = Dstraninfo.Tables(1).Rows(0)("refno1")
            End If
            If TranType.ToUpper = "ISIP" Then
                If (Dstraninfo.Tables(1).Columns.Contains("refno")) Then
                    refno = Dstraninfo.Tables(1).Rows(0)("refno")
                End If
            End If
            ' The order number comes from dd_appno, except for S and REDEMPTION, where REFNO takes
            ' precedence.
            If (Dstraninfo.Tables(1).Columns.Contains("dd_appno")) Then
                OrderNo = Dstraninfo.Tables(1).Rows(0)("dd_appno")
            End If
            If TranType.ToUpper = "S" Or TranType.ToUpper = "REDEMPTION" Then
                If (Dstraninfo.Tables(1).Columns.Contains("REFNO")) Then
                    OrderNo = Dstraninfo.Tables(1).Rows(0)("REFNO")
                End If
            End If
            ' dd_email wins over email. If neither yields text, the profile's cm_email is used. VB
            ' treats a Nothing string as equal to "", so a missing column also falls through.
            If (Dstraninfo.Tables(1).Columns.Contains("email")) Then
                email = Dstraninfo.Tables(1).Rows(0)("email")
            End If
            If (Dstraninfo.Tables(1).Columns.Contains("dd_email")) Then
                email = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_email"))
            End If
            If email = "" Then
                If Ds.Tables(1).Columns.Contains("cm_email") Then
                    email = Ds.Tables(1).Rows(0)("cm_email").ToString
                End If
            End If

            ' A missing reference is stored as "0" before the log save.
            If refno = Nothing Or refno = "" Then
                refno = "0"
            End If

            ktrack_DIT_txncnfmlink_log_save_taltevia(fund, refno, UserType, Url, email, Entby, OrderNo, Customfund)

            Dim OTP_Url As DataSet

            ' The investor message gets both datasets, the proceed link, PAN, Os, the user type
            ' and the OTP.
            PrepareMail_TalteviaDIT_Inv_Reinitiate(Dstraninfo, Ds, "", "pk12354", Url, PAn, Os, UserType, Otp)
            If (Dstraninfo.Tables(1).Columns.Contains("dd_Distributor")) Then

                arncode = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_Distributor")).ToUpper()
            End If

            If (Dstraninfo.Tables(1).Columns.Contains("arncode")) Then

                arncode = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("arncode")).ToUpper()
            End If

            If (Dstraninfo.Tables(1).Columns.Contains("dd_entby")) Then

                Entby = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_entby")).ToString()
            End If
            ' The distributor message is prepared only when both agent columns are present. It
            ' receives an empty link and no OTP.
            If (Dstraninfo.Tables(1).Columns.Contains("agentname") And Dstraninfo.Tables(1).Columns.Contains("agentemail")) Then

                PrepareMail_TalteviaDIT_Dist_reinitiate(Dstraninfo, Ds, "", "pk12354", "", PAn, UserType)

            End If
            Dim trantype1 As String = ""
            ' The stored trtype, upper-cased, is passed alongside the caller's TranType. It is
            ' empty when the column is absent.
            If (Dstraninfo.Tables(1).Columns.Contains("trtype")) Then

                trantype1 = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("trtype")).ToUpper()

            End If
            ' The mobile number passed here comes from the profile, not from the transaction row.
            OTP_Url = KTrack_GenerateOTP_URL(fund, acno, Otp, mobile, TranType, TranNo, Url, trantype1, PAn, UserType)

            ' Renames the profile tables so callers can look them up by name.
            If (Ds.Tables.Count > 1) Then

                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "DtData"
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If
            Return Ds


        Catch ex As Exception
            ' Failures are logged with fund and account number, and the standard error dataset is
            ' returned.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "SentpurchasemailRed ", fund & "," & acno)
            Return GetErrorcode(100, "Error occured while processing the Request")
        End Try


    End Function

End Class
