' Saves SIP cancellation requests through the KTRACK_SysCancellation_NET stored procedure, and
' reads cancellation and ihno details through two lookup procedures, returning each result as a
' DataSet. The two save methods fill a DataSet whose first table carries the status (Error_Code)
' and whose second carries the saved request. From that second table they take contact, agent, PAN
' and identifiers, build a confirmation link with encoded query values and generate a six-digit
' OTP. Both go to KTrack_GenerateOTP_URL and Ktrack_SaveLinkLog, and investor and distributor
' mails follow when the status is zero. Every method logs a failure and returns a dataset from
' GetErrorcode or GetErrorcode_refno instead of throwing.
Imports Microsoft.VisualBasic
Imports System
Imports System.Configuration
Imports System.Web
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data
Imports System.Math
Imports System.Net.Mail
Imports System.Web.Services
Imports System.ServiceModel
Imports System.Text
Imports System.Security.Cryptography
Imports System.Web.Script.Serialization
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Newtonsoft.Json
Imports System.Xml.Serialization
Imports System.Web.Script.Services
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security

Partial Public Class GetData


    ''' <summary>
    ''' Save variant with a fixed sender id for mails. On success it returns the procedure's DataSet
    ''' with its tables renamed to Dtinformation and DtData, whether or not mails were sent. If any
    ''' step throws, including the OTP, link-log or mail calls, it returns the GetErrorcode dataset
    ''' instead.
    ''' </summary>
    Public Function Fn_SIPCancelSave_22052020(ByVal Reqno As String, ByVal Fund As String, ByVal scheme As String, ByVal Toscheme As String, ByVal plan As String, ByVal [option] As String, ByVal acno As String, ByVal trdate As String, ByVal branch As String,
                              ByVal trtype As String, ByVal lname As String, ByVal entby As String, ByVal ihno As String, ByVal refno As String, ByVal batchno As String, ByVal rcpno As String, ByVal appldt As String, ByVal termdt As String, ByVal cycledtpart As String, ByVal cycleihno As String, ByVal amt As String, ByVal remarks As String, ByVal barcode As String, ByVal mobile As String, ByVal subTrType As String, ByVal chqtype As String, ByVal allotmentFlag As String,
                              ByVal dpid As String, ByVal clientid As String, ByVal cmlflag As String, ByVal disitributorid As String, ByVal subBrokerCode As String, ByVal todate As String, ByVal indistflag As String, ByVal customfund As String, ByVal errno As String) As DataSet
        ' Declared outside the Try so the Catch log line can include whatever was read before a
        ' failure; values not yet read stay Nothing and concatenate as empty text.
        Dim mobiles As String
        Dim emails As String
        Dim DD_AGENT, PAN As String
        Dim App_no As String = ""
        Try
            Dim Sqlcon As SqlConnection
            Dim Sqladapater As SqlDataAdapter
            Dim en As New EncodingDecoding
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            ' The connection string comes from the KBOLT app setting, decoded with the KBCONSTR
            ' key; Fill opens and closes the connection itself.
            Dim encodedConnection As String = ConfigurationManager.AppSettings("KBOLT").ToString()
            Sqlcon = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Sqladapater = New SqlDataAdapter("KTRACK_SysCancellation_NET", Sqlcon)
            Sqladapater.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Each VarChar size caps the text sent, since a parameter with a Size truncates longer
            ' string values, e.g. scheme is cut to 4 characters.
            Sqladapater.SelectCommand.Parameters.Add("@i_fund", SqlDbType.VarChar, 10).Value = Fund
            Sqladapater.SelectCommand.Parameters.Add("@i_scheme", SqlDbType.VarChar, 4).Value = scheme
            Sqladapater.SelectCommand.Parameters.Add("@i_Toscheme", SqlDbType.VarChar, 4).Value = Toscheme
            Sqladapater.SelectCommand.Parameters.Add("@i_plan", SqlDbType.VarChar, 4).Value = plan
            Sqladapater.SelectCommand.Parameters.Add("@i_option", SqlDbType.VarChar, 1).Value = [option]
            Sqladapater.SelectCommand.Parameters.Add("@i_acno", SqlDbType.VarChar, 15).Value = acno
            Sqladapater.SelectCommand.Parameters.Add("@i_trdate", SqlDbType.VarChar, 25).Value = trdate
            Sqladapater.SelectCommand.Parameters.Add("@i_branch", SqlDbType.VarChar, 8).Value = branch
            Sqladapater.SelectCommand.Parameters.Add("@i_trtype", SqlDbType.VarChar, 8).Value = trtype
            Sqladapater.SelectCommand.Parameters.Add("@i_lname", SqlDbType.VarChar, 80).Value = lname
            Sqladapater.SelectCommand.Parameters.Add("@i_entby", SqlDbType.VarChar, 40).Value = entby
            ' The @o_ parameters keep the default Input direction, so these values only go in and
            ' nothing is read back from them; saved identifiers are taken from the result tables
            ' instead.
            Sqladapater.SelectCommand.Parameters.Add("@o_ihno", SqlDbType.VarChar, 15).Value = ihno
            Sqladapater.SelectCommand.Parameters.Add("@o_refno", SqlDbType.VarChar, 15).Value = refno
            Sqladapater.SelectCommand.Parameters.Add("@o_batchno", SqlDbType.VarChar, 15).Value = batchno
            Sqladapater.SelectCommand.Parameters.Add("@i_rcpno", SqlDbType.VarChar, 20).Value = rcpno
            Sqladapater.SelectCommand.Parameters.Add("@i_appldt", SqlDbType.VarChar, 20).Value = appldt
            Sqladapater.SelectCommand.Parameters.Add("@i_termdt", SqlDbType.VarChar, 25).Value = termdt
            Sqladapater.SelectCommand.Parameters.Add("@i_cycledtpart", SqlDbType.VarChar, 2).Value = cycledtpart
            Sqladapater.SelectCommand.Parameters.Add("@i_cycleihno", SqlDbType.VarChar, 15).Value = cycleihno
            Sqladapater.SelectCommand.Parameters.Add("@i_amt", SqlDbType.VarChar, 15).Value = amt
            Sqladapater.SelectCommand.Parameters.Add("@i_remarks", SqlDbType.VarChar, 200).Value = remarks
            Sqladapater.SelectCommand.Parameters.Add("@i_mobile", SqlDbType.VarChar, 30).Value = mobile
            Sqladapater.SelectCommand.Parameters.Add("@i_chqtype", SqlDbType.VarChar, 4).Value = chqtype
            Sqladapater.SelectCommand.Parameters.Add("@i_disitributorid", SqlDbType.VarChar, 20).Value = disitributorid
            Sqladapater.SelectCommand.Parameters.Add("@InvDistFlag", SqlDbType.VarChar, 20).Value = indistflag
            Sqladapater.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 4).Value = customfund
            ' This parameter is SqlDbType.Int, so errno must convert to an integer when the
            ' command runs.
            Sqladapater.SelectCommand.Parameters.Add("@o_errno", SqlDbType.Int, 200).Value = errno
            ' The timeout is in seconds.
            Sqladapater.SelectCommand.CommandTimeout = 1000
            Sqladapater.Fill(ds)

            ' Two or more tables mean the procedure returned request data; a single table is
            ' treated as status only and is just renamed.
            If ds.Tables.Count > 1 Then

                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
                Dim remark As String = ""
                ' Each field is read from the first row of the second table only when its column
                ' exists; a missing column leaves the variable Nothing.
                If (ds.Tables(1).Columns.Contains("mobile")) Then
                    mobiles = ds.Tables(1).Rows(0)("mobile").ToString()
                End If
                If (ds.Tables(1).Columns.Contains("email")) Then
                    emails = ds.Tables(1).Rows(0)("email").ToString()
                End If
                If (ds.Tables(1).Columns.Contains("dd_agent")) Then
                    DD_AGENT = ds.Tables(1).Rows(0)("dd_agent").ToString()
                End If
                If (ds.Tables(1).Columns.Contains("PAN")) Then
                    PAN = ds.Tables(1).Rows(0)("PAN").ToString()
                End If

                ' Two fixed PAN values use the sipcancelurl setting, and all others get the
                ' SipCancellationConfirmation page under proceedurl. Only the first comparison
                ' uppercases PAN. ToUpper needs the PAN column to have been present, otherwise the
                ' step ends in the Catch.
                If PAN.ToUpper = "AAAPA0000A" Or PAN = "AAAPB0000B" Then
                    ' Each query value goes through EncodingDecoding.Encode, while InvDistFlag is
                    ' a fixed encoded literal. The ihno used here is still the argument passed in,
                    ' because it is replaced from the result only afterwards.
                    remark = ConfigurationManager.AppSettings("sipcancelurl") + "?Mob=" + en.Encode(trtype) + "&qparam=" + en.Encode(ihno) + "&InvDistFlag=QQ==" + "&Fund=" + en.Encode(Fund) + "&Agent=" + en.Encode(DD_AGENT) + "&Pan=" + en.Encode(PAN) + "&Folio=" + en.Encode(acno) + "&Uid=" + en.Encode(entby) + "&Mobile=" + en.Encode(mobiles) + "&Email=" + en.Encode(emails)
                Else
                    remark = ConfigurationManager.AppSettings("proceedurl") + "SipCancellationConfirmation.aspx?Mob=" + en.Encode(trtype) + "&qparam=" + en.Encode(ihno) + "&InvDistFlag=QQ==" + "&Fund=" + en.Encode(Fund) + "&Agent=" + en.Encode(DD_AGENT) + "&Pan=" + en.Encode(PAN) + "&Folio=" + en.Encode(acno) + "&Uid=" + en.Encode(entby) + "&Mobile=" + en.Encode(mobiles) + "&Email=" + en.Encode(emails)
                End If
                ' Four random bytes are read as a UInt32 and reduced modulo 999999 to the range
                ' 0..999998, then zero-padded to six digits. For example, 1000000 mod 999999 = 1,
                ' which gives 000001.
                Dim rng As New RNGCryptoServiceProvider
                Dim otpBytes(3) As Byte
                rng.GetBytes(otpBytes)
                Dim randomno As Integer = CInt(BitConverter.ToUInt32(otpBytes, 0) Mod 999999UI)
                Dim otp As String = randomno.ToString("D6")
                Dim ds1 As DataSet
                ' Passes the link and OTP to KTrack_GenerateOTP_URL along with the transaction
                ' type suffixed by C, so a type X is sent as XC.
                ds1 = KTrack_GenerateOTP_URL(Fund, acno, otp, mobiles, trtype, ihno, remark, trtype + "C", PAN, "")
                If ds.Tables.Count > 0 Then
                    ' App_no and the database ihno replace the defaults only when their columns
                    ' exist; both then feed the link log and the Catch log.
                    If ds.Tables(1).Columns.Contains("appno") Then
                        App_no = ds.Tables(1).Rows(0)("appno")
                    End If

                    If ds.Tables(1).Columns.Contains("ihno") Then
                        ihno = ds.Tables(1).Rows(0)("ihno")

                    End If
                End If
                ' Records the link as Initiated before any mail is sent, so the entry exists even
                ' if mailing later throws and the method drops to the Catch.
                Ktrack_SaveLinkLog(ihno, App_no, Fund, entby, remark, trtype, "", "Initiated", emails, "")
                ' Mails go out only when the status row's Error_Code equals "0". The whole DataSet
                ' is handed over so the mail methods can read its tables, and the sender id is the
                ' fixed usr00001.
                If ds.Tables(0).Rows(0)("Error_Code") = "0" Then
                    sendSipCancellation_InvMail_New(ds, "", "usr00001", remark, PAN, "", Fund, indistflag)
                    sendSipCancellation_DistMail_New(ds, "", "usr00001", "", PAN, "", indistflag)
                End If
            Else

                ' A status-only result still gets the Dtinformation name so callers can find it
                ' the same way as on the data path.
                ds.Tables(0).TableName = "Dtinformation"

            End If

            Return ds

        Catch ex As Exception
            ' The log reference joins Reqno and App_no, e.g. R1 and A9 give R1A9; before an app
            ' number is read it is Reqno alone.
            WriteLog_WithRef(Reqno + "" + App_no, ex.Message, ex.Source, DateTime.Now.ToString(), "Ktrack_Dist_SipCancellation", "Fund=" + Fund + ",Agent=" + DD_AGENT + ",Ihno=" + ihno + ",Trtype=" + trtype + ",Pan=" + PAN + "")
            ' Returns code 100 with the request number prefixed to the message, so the caller gets
            ' a DataSet rather than an exception.
            Return GetErrorcode(100, Reqno + "Error occured while processing the Request")
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Extended save that adds todate, to-plan, to-option and frequency parameters and reorders the
    ''' termination date for Android investor requests. It builds a mobile confirmation link, and
    ''' mails use entby as the sender. Unlike the older variant, tables are renamed only on the
    ''' Android path with InvDistFlag A.
    ''' </summary>
    Public Function Fn_SIPCancelSave(ByVal Reqno As String, ByVal Fund As String, ByVal scheme As String, ByVal Toscheme As String, ByVal plan As String, ByVal [option] As String, ByVal acno As String, ByVal trdate As String, ByVal branch As String,
                              ByVal trtype As String, ByVal lname As String, ByVal entby As String, ByVal ihno As String, ByVal refno As String, ByVal batchno As String, ByVal rcpno As String, ByVal appldt As String, ByVal termdt As String, ByVal cycledtpart As String, ByVal cycleihno As String, ByVal amt As String, ByVal remarks As String, ByVal barcode As String, ByVal mobile As String, ByVal subTrType As String, ByVal chqtype As String, ByVal allotmentFlag As String,
                              ByVal dpid As String, ByVal clientid As String, ByVal cmlflag As String, ByVal disitributorid As String, ByVal subBrokerCode As String, ByVal todate As String, ByVal indistflag As String, ByVal customfund As String, ByVal errno As String, ByVal ToPlan As String, ByVal ToOption As String, ByVal Frequency As String, ByVal os As String, ByVal requid As String, ByVal reqsource As String) As DataSet
        Dim mobiles As String
        Dim emails As String
        Dim DD_AGENT, PAN As String
        Dim trttype As String
        Dim App_no As String = ""
        Try
            Dim Sqlcon As SqlConnection
            Dim Sqladapater As SqlDataAdapter
            Dim en As New EncodingDecoding
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim encodedConnection As String = ConfigurationManager.AppSettings("KBOLT").ToString()
            Sqlcon = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Sqladapater = New SqlDataAdapter("KTRACK_SysCancellation_NET", Sqlcon)
            Sqladapater.SelectCommand.CommandType = CommandType.StoredProcedure
            Sqladapater.SelectCommand.Parameters.Add("@i_fund", SqlDbType.VarChar, 10).Value = Fund
            Sqladapater.SelectCommand.Parameters.Add("@i_scheme", SqlDbType.VarChar, 4).Value = scheme
            Sqladapater.SelectCommand.Parameters.Add("@i_Toscheme", SqlDbType.VarChar, 4).Value = Toscheme
            Sqladapater.SelectCommand.Parameters.Add("@i_plan", SqlDbType.VarChar, 4).Value = plan
            Sqladapater.SelectCommand.Parameters.Add("@i_option", SqlDbType.VarChar, 1).Value = [option]
            Sqladapater.SelectCommand.Parameters.Add("@i_acno", SqlDbType.VarChar, 15).Value = acno
            Sqladapater.SelectCommand.Parameters.Add("@i_trdate", SqlDbType.VarChar, 25).Value = trdate
            Sqladapater.SelectCommand.Parameters.Add("@i_branch", SqlDbType.VarChar, 8).Value = branch
            Sqladapater.SelectCommand.Parameters.Add("@i_trtype", SqlDbType.VarChar, 8).Value = trtype
            Sqladapater.SelectCommand.Parameters.Add("@i_lname", SqlDbType.VarChar, 80).Value = lname
            Sqladapater.SelectCommand.Parameters.Add("@i_entby", SqlDbType.VarChar, 40).Value = entby
            Sqladapater.SelectCommand.Parameters.Add("@o_ihno", SqlDbType.VarChar, 15).Value = ihno
            Sqladapater.SelectCommand.Parameters.Add("@o_refno", SqlDbType.VarChar, 15).Value = refno
            Sqladapater.SelectCommand.Parameters.Add("@o_batchno", SqlDbType.VarChar, 15).Value = batchno
            Sqladapater.SelectCommand.Parameters.Add("@i_rcpno", SqlDbType.VarChar, 20).Value = rcpno
            Sqladapater.SelectCommand.Parameters.Add("@i_appldt", SqlDbType.VarChar, 20).Value = appldt

            ' For Android with InvDistFlag A, the first two slash-separated parts of termdt are
            ' swapped, so AA/BB/CCCC becomes BB/AA/CCCC. A value with fewer than two slashes
            ' throws here and goes to the Catch.
            If os.ToUpper = "ANDROID" And indistflag.ToUpper = "A" Then
                Dim strings As String() = New String(4) {}
                strings(0) = termdt.Split(New Char() {"/"c})(1)
                strings(1) = "/"
                strings(2) = termdt.Split(New Char() {"/"c})(0)
                strings(3) = "/"
                strings(4) = termdt.Split(New Char() {"/"c})(2)
                termdt = String.Concat(strings)
                Sqladapater.SelectCommand.Parameters.Add("@i_termdt", SqlDbType.VarChar, 25).Value = termdt
            Else
                Sqladapater.SelectCommand.Parameters.Add("@i_termdt", SqlDbType.VarChar, 25).Value = termdt
            End If
            Sqladapater.SelectCommand.Parameters.Add("@i_cycledtpart", SqlDbType.VarChar, 2).Value = cycledtpart
            Sqladapater.SelectCommand.Parameters.Add("@i_cycleihno", SqlDbType.VarChar, 15).Value = cycleihno
            Sqladapater.SelectCommand.Parameters.Add("@i_amt", SqlDbType.VarChar, 15).Value = amt
            Sqladapater.SelectCommand.Parameters.Add("@i_remarks", SqlDbType.VarChar, 200).Value = remarks
            Sqladapater.SelectCommand.Parameters.Add("@i_mobile", SqlDbType.VarChar, 30).Value = mobile
            Sqladapater.SelectCommand.Parameters.Add("@i_chqtype", SqlDbType.VarChar, 4).Value = chqtype
            Sqladapater.SelectCommand.Parameters.Add("@i_todate", SqlDbType.VarChar, 30).Value = todate
            Sqladapater.SelectCommand.Parameters.Add("@i_disitributorid", SqlDbType.VarChar, 20).Value = disitributorid
            Sqladapater.SelectCommand.Parameters.Add("@InvDistFlag", SqlDbType.VarChar, 20).Value = indistflag
            Sqladapater.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 4).Value = customfund
            Sqladapater.SelectCommand.Parameters.Add("@o_errno", SqlDbType.Int, 200).Value = errno
            Sqladapater.SelectCommand.Parameters.Add("@i_toplan", SqlDbType.VarChar, 10).Value = ToPlan
            Sqladapater.SelectCommand.Parameters.Add("@i_tooption", SqlDbType.VarChar, 10).Value = ToOption
            Sqladapater.SelectCommand.Parameters.Add("@frequency", SqlDbType.VarChar, 25).Value = Frequency
            Sqladapater.SelectCommand.CommandTimeout = 1000
            Sqladapater.Fill(ds)

            If ds.Tables.Count > 1 Then
                ' Tables are renamed only on the Android/A path; other callers receive the
                ' adapter's default names, Table and Table1.
                If indistflag.ToUpper = "A" And os.ToUpper = "ANDROID" Then


                    ds.Tables(0).TableName = "Dtinformation"
                    ds.Tables(1).TableName = "DtData"
                End If
                Dim remark As String = ""
                If (ds.Tables(1).Columns.Contains("mobile")) Then
                    mobiles = ds.Tables(1).Rows(0)("mobile").ToString()
                End If
                If (ds.Tables(1).Columns.Contains("email")) Then
                    emails = ds.Tables(1).Rows(0)("email").ToString()
                End If
                If (ds.Tables(1).Columns.Contains("dd_agent")) Then
                    DD_AGENT = ds.Tables(1).Rows(0)("dd_agent").ToString()
                End If
                If (ds.Tables(1).Columns.Contains("PAN")) Then
                    PAN = ds.Tables(1).Rows(0)("PAN").ToString()
                End If
                ' trttype, the transaction type returned by the procedure, is what the link
                ' carries; the OTP call, link log and error logs still use the trtype argument.
                If (ds.Tables(1).Columns.Contains("trtype")) Then
                    trttype = ds.Tables(1).Rows(0)("trtype").ToString()
                End If


                ' Here ihno is replaced before the link is built, so the link carries the database
                ' ihno, unlike the older variant.
                If ds.Tables.Count > 0 Then
                    If ds.Tables(1).Columns.Contains("appno") Then
                        App_no = ds.Tables(1).Rows(0)("appno")
                    End If

                    If ds.Tables(1).Columns.Contains("ihno") Then
                        ihno = ds.Tables(1).Rows(0)("ihno")

                    End If

                End If


                ' The link points to mobilePurchaseConfirmation1.aspx under proceedurl and carries
                ' only type, ihno, the fixed flag and fund; agent, PAN, folio and contact details
                ' are not included.
                remark = ConfigurationManager.AppSettings("proceedurl") + "mobilePurchaseConfirmation1.aspx?Mob=" + en.Encode(trttype) + "&qparam=" + en.Encode(ihno) + "&InvDistFlag=QQ==" + "&Fund=" + en.Encode(Fund)

                Dim rng As New RNGCryptoServiceProvider
                Dim otpBytes(3) As Byte
                rng.GetBytes(otpBytes)
                Dim randomno As Integer = CInt(BitConverter.ToUInt32(otpBytes, 0) Mod 999999UI)
                Dim otp As String = randomno.ToString("D6")
                Dim ds1 As DataSet
                ' Same OTP call as the older variant, using the trtype argument suffixed by C
                ' rather than the returned trttype.
                ds1 = KTrack_GenerateOTP_URL(Fund, acno, otp, mobiles, trtype, ihno, remark, trtype + "C", PAN, "")

                Ktrack_SaveLinkLog(ihno, App_no, Fund, entby, remark, trtype, "", "Initiated", emails, "")

                ' The same zero-status rule as the older variant applies, but entby is passed as
                ' the sender id.
                If ds.Tables(0).Rows(0)("Error_Code") = "0" Then
                    sendSipCancellation_InvMail_New(ds, "", entby, remark, PAN, "", Fund, indistflag)
                    sendSipCancellation_DistMail_New(ds, "", entby, "", PAN, "", indistflag)

                End If
            Else
                ' A status-only result is renamed only on the Android/A path; otherwise the caller
                ' sees the default name Table.
                If indistflag.ToUpper = "A" And os.ToUpper = "ANDROID" Then


                    ds.Tables(0).TableName = "Dtinformation"


                End If
            End If

            Return ds

        Catch ex As Exception
            ' A failure is written both to the general log and to the reference log. os, requid
            ' and reqsource appear only in this log text and are not sent to the procedure.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "Fn_SIPCancelSave", "Fund=" + Fund + ",Agent=" + DD_AGENT + ",Ihno=" + ihno + ",Trtype=" + trtype + ",Pan=" + PAN + ",Os=" + os + ",requid=" + requid + ",reqsource=" + reqsource + "")
            WriteLog_WithRef(Reqno + "" + App_no, ex.Message, ex.Source, DateTime.Now.ToString(), "Ktrack_Dist_SipCancellation", "Fund=" + Fund + ",Agent=" + DD_AGENT + ",Ihno=" + ihno + ",Trtype=" + trtype + ",Pan=" + PAN + ",Os=" + os + ",requid=" + requid + ",reqsource=" + reqsource + "")
            Return GetErrorcode(100, Reqno + "Error occured while processing the Request")
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Looks up an ihno through Ktrack_GetIhnoDetails on the KBOLT database and returns the
    ''' procedure's tables unchanged, with default names.
    ''' </summary>
    Public Function Get_IhnoDetails(ByVal Reqno As String, ByVal Ihno As String, ByVal errno As String) As DataSet
        Try
            Dim Sqlcon As SqlConnection
            Dim Sqladapater As SqlDataAdapter
            Dim de As New EncodingDecoding
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim encodedConnection As String = ConfigurationManager.AppSettings("KBOLT").ToString()
            Sqlcon = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Sqladapater = New SqlDataAdapter("Ktrack_GetIhnoDetails", Sqlcon)
            Sqladapater.SelectCommand.CommandType = CommandType.StoredProcedure
            Sqladapater.SelectCommand.Parameters.Add("@ihno", SqlDbType.VarChar, 15).Value = Ihno
            ' errno must convert to an integer when the command runs, since this parameter is
            ' SqlDbType.Int.
            Sqladapater.SelectCommand.Parameters.Add("@errno", SqlDbType.Int).Value = errno
            Sqladapater.SelectCommand.CommandTimeout = 1000
            Sqladapater.Fill(ds)
            Return ds
        Catch ex As Exception
            Dim para As String = "@acno=" + Ihno + "@trtype= " + errno
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString(), "Ktrack_GetIhnoDetails ", para)
            ' Unlike the save methods, Reqno is passed to GetErrorcode_refno as a separate
            ' argument rather than prefixed to the message.
            Return GetErrorcode_refno(100, "Error occured while processing the Request ", Reqno)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Reads SIP cancellation reporting details for a folio and transaction type from a database
    ''' chosen per fund, and returns the tables unchanged.
    ''' </summary>
    Public Function Get_SIPCancellation(ByVal Fund As String, ByVal Reqno As String, ByVal Acno As String, ByVal Trtype As String) As DataSet
        Try
            Dim Sqlcon As SqlConnection
            Dim Sqladapater As SqlDataAdapter
            Dim de As New EncodingDecoding
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            ' The app setting key is the trimmed fund code, so each fund resolves to its own
            ' connection string, e.g. " F1 " reads key F1. A missing key makes ToString throw, and
            ' the Catch returns the error dataset.
            Dim encodedConnection As String = ConfigurationManager.AppSettings(Trim(Fund)).ToString()
            Sqlcon = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Sqladapater = New SqlDataAdapter("ktrack_SIPCancellationReportingdet", Sqlcon)
            Sqladapater.SelectCommand.CommandType = CommandType.StoredProcedure
            ' The untrimmed fund value is what the procedure receives, even though the trimmed one
            ' selected the connection.
            Sqladapater.SelectCommand.Parameters.Add("@fund ", SqlDbType.VarChar, 25).Value = Fund
            Sqladapater.SelectCommand.Parameters.Add("@acno", SqlDbType.VarChar, 25).Value = Acno
            Sqladapater.SelectCommand.Parameters.Add("@trtype ", SqlDbType.VarChar, 25).Value = Trtype
            Sqladapater.SelectCommand.CommandTimeout = 1000
            Sqladapater.Fill(ds)
            Return ds
        Catch ex As Exception
            Dim para As String = "@acno=" + Acno + "@trtype= " + Trtype
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString(), "ktrack_SIPCancellationReportingdet ", para)
            Return GetErrorcode_refno(100, "Error occured while processing the Request ", Reqno)
        Finally
        End Try
    End Function

End Class
