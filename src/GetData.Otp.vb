' Looks up data and records one-time passwords through SQL Server stored procedures. Each method
' decodes a connection string from an application setting with TamperProofStringDecode, fills a
' DataSet through a SqlDataAdapter, and renames the result tables before returning them. The OTP
' methods may e-mail the PIN through fnEmailOTP_byfolio or fnEmailOTP_byfolio_CustomFund, then
' write an SMS log row whose wording depends on the module name and custom fund.
' KTrack_GenerateOTP_EmailOrMob pre-checks custom fund 176 and then routes through
' GenerateOTP_EmailOrMob_Customfund, which can hand off to GenerateOTP_EmailOrMobWithCommMod.
' Failures are logged through WriteLog_WithRef with the PIN masked and answered with
' GetErrorcode(100, ...), except in checkinvtoken, which returns a token string or Nothing.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Configuration
Imports System.Web
Imports System.Net.Mail
Imports System.Security.Cryptography.X509Certificates


Imports System
Imports System.Web.Script.Serialization
Imports System.Data.Common
Imports System.Data

Imports NORVANIX.JSONParser
Imports NORVANIX.JSONParser.WriteJson
Imports NORVANIX.JSONParser.ReadJson

Partial Public Class GetData
    ''' <summary>
    ''' Instance fields that persist between calls on one GetData object. Of the methods here, only
    ''' GenerateOTP_EmailOrMob_Customfund assigns them; the others declare locals with the same
    ''' names, which shadow these fields, so their work never touches them.
    ''' </summary>
    Dim dsgetdata As New DataSet
    Dim dagetdata As SqlDataAdapter
    Dim con As SqlConnection


#Region "fnGetRedGuideLoad_new "
    Public Function fnGetRedGuideLoad(ByVal Reqno As String, ByVal Text As String) As DataSet
        Try
            Dim Encdec As New EncodingDecoding
            Dim dsgetdata As New DataSet
            Dim cmdgetdata As New SqlCommand
            ' encodedConnection is not declared in this method, so this writes a variable of wider
            ' scope, not a local. If the KBOLT key is absent, AppSettings gives Nothing, ToString
            ' throws, and the Catch answers with code 100.
            encodedConnection = ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim con As New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            ' Fill opens a closed connection itself and closes it afterwards, so no explicit Open
            ' is needed.
            Dim dagetdata As New SqlDataAdapter("ktrack_red_guide_load", con)
            dagetdata.SelectCommand.CommandType = CommandType.StoredProcedure
            dagetdata.SelectCommand.Parameters.Add("@text", SqlDbType.VarChar).Value = Text
            ' CommandTimeout counts seconds, so 1000 allows about 16.7 minutes before the call
            ' fails.
            dagetdata.SelectCommand.CommandTimeout = 1000
            dagetdata.Fill(dsgetdata)
            ' Two or more result sets give Dtinformation and DtData, and a third keeps its default
            ' name Table2. A single set is named Dtinformation only. With no result set, Tables(0)
            ' throws, which the Catch turns into code 100.
            If dsgetdata.Tables.Count > 1 Then
                dsgetdata.Tables(0).TableName = "Dtinformation"
                dsgetdata.Tables(1).TableName = "DtData"
            Else
                dsgetdata.Tables(0).TableName = "Dtinformation"
            End If


            Return dsgetdata
        Catch ex As Exception
            Dim dataval As String = "@text=" + Text
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString(), "ktrack_red_guide_load", dataval)
            ' The request number is joined to the message with no separator, so Reqno "R1" yields
            ' "R1Error occured while processing the Request".
            Return GetErrorcode(100, Reqno + "Error occured while processing the Request")
        Finally
        End Try

    End Function


#End Region


#Region "KTrack_GenerateOTP_New (7/2017)"
    ''' <summary>
    ''' Sends an OTP for a folio. If Folio is non-empty, the PIN is first e-mailed to the address on
    ''' record, and then the SMS log row is written through KTrack_Mob_InsertSMSLog_V17. Amount
    ''' appears only in the SMS text, and pan only in the e-mail lookup.
    ''' </summary>
    Function KTrack_GenerateOTP_New(ByVal ReqNo As String, ByVal Fund As String, ByVal Folio As String, ByVal OtpPin As String, ByVal MobileNo As String, ByVal TranType As String, ByVal TranNo As String, ByVal Amount As String, ByVal pan As String, ByVal modulename As String, ByVal customfund As String) As DataSet
        Try

            ' The mail goes out before the SMS log is written, so a later database failure does
            ' not undo it. An exception raised by the lookup or the mail call goes straight to the
            ' Catch, and no SMS log row is written.
            If Folio <> "" Then
                Dim dsemail As DataSet
                dsemail = fn_getEmailbyFolio(Fund, Folio, pan)
                ' VB's And evaluates both sides, so a lookup that returns no tables throws at
                ' Tables(0). Only the first row's Email is used, an empty value sends nothing, and
                ' the mail call's result is discarded.
                If dsemail.Tables.Count > 0 And dsemail.Tables(0).Rows.Count > 0 Then
                    If dsemail.Tables(0).Rows(0)("Email").ToString() <> "" Then
                        fnEmailOTP_byfolio(dsemail.Tables(0).Rows(0)("Email").ToString(), OtpPin, "", "", modulename, customfund, "", "")
                    End If
                End If
            End If
            Dim Encdec As New EncodingDecoding
            Dim dsgetdata As New DataSet
            Dim cmdgetdata As New SqlCommand
            Dim encodedConnection As String
            encodedConnection = ConfigurationManager.AppSettings("MFDWEB").ToString()
            Dim con As New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim dagetdata As New SqlDataAdapter("KTrack_Mob_InsertSMSLog_V17", con)
            dagetdata.SelectCommand.CommandType = CommandType.StoredProcedure
            dagetdata.SelectCommand.Parameters.Add("@i_Folio", SqlDbType.VarChar, 150).Value = Folio
            dagetdata.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 150).Value = Fund
            dagetdata.SelectCommand.Parameters.Add("@i_TrNo", SqlDbType.VarChar, 150).Value = TranNo
            dagetdata.SelectCommand.Parameters.Add("@i_TrType", SqlDbType.VarChar, 150).Value = TranType
            ' @i_IHNo is sent as "0" in each SMS log call in this file.
            dagetdata.SelectCommand.Parameters.Add("@i_IHNo", SqlDbType.VarChar, 150).Value = "0"
            dagetdata.SelectCommand.Parameters.Add("@i_MobileNo", SqlDbType.VarChar, 150).Value = MobileNo
            dagetdata.SelectCommand.Parameters.Add("@i_OtpNo", SqlDbType.VarChar, 150).Value = OtpPin


            dagetdata.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = customfund

            ' ToUpper makes the module test case-insensitive, but a Nothing modulename throws
            ' here. DORVIMEX and SRMF need a non-empty customfund, and an empty modulename takes
            ' the default ending. Any other combination adds no @i_Msg parameter, so the procedure
            ' is called without one.
            If (modulename.ToUpper() = "DORVIMEX" And customfund <> "") Then
                ' Size 150 caps what is sent, because ADO.NET cuts a longer string to its first
                ' 150 characters. Long Amount, Fund or Folio values therefore lose the end of the
                ' message.
                dagetdata.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 150).Value = "Dear Investor, Your One Time " _
                               + "Password (OTP) is " + OtpPin + " for " _
                               + "authorizing redemption request for Rs." & Amount & " under Fund " & Fund & " " _
                               + "for folio " & Folio & " ."
            ElseIf (modulename.ToUpper() = "SRMF" And customfund <> "") Then
                dagetdata.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 150).Value = "Dear Investor, Your One Time " _
                               + "Password (OTP) is " + OtpPin + " for " _
                               + "authorizing redemption request for Rs." & Amount & " under Fund " & Fund & " " _
                               + "for folio " & Folio & " ."
            ElseIf (modulename.ToUpper() = "") Then
                ' This variant ends in " - NorvaNix." instead of " .", so its fixed wording is 124
                ' characters and leaves 26 for the variable parts.
                dagetdata.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 150).Value = "Dear Investor, Your One Time " _
                              + "Password (OTP) is " + OtpPin + " for " _
                              + "authorizing redemption request for Rs." & Amount & " under Fund " & Fund & " " _
                              + "for folio " & Folio & " - NorvaNix."
            End If
            dagetdata.SelectCommand.CommandTimeout = 1000
            dagetdata.Fill(dsgetdata)
            If dsgetdata.Tables.Count > 1 Then
                dsgetdata.Tables(0).TableName = "Dtinformation"
                dsgetdata.Tables(1).TableName = "DtData"
            Else
                dsgetdata.Tables(0).TableName = "Dtinformation"
            End If
            Return dsgetdata
        Catch ex As Exception
            ' The PIN is written as **** so it stays out of the log. Amount, pan and the module
            ' arguments are also left out of the logged data.
            Dim dataval As String = "@i_Folio=" + Folio + "@i_Fund=" + Fund + "@i_TrNo=" + TranNo + "@i_TrType=" + TranType + "@i_MobileNo=" + MobileNo + "@i_OtpNo=" + "****"
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString(), "KTrack_GenerateOTP_New", dataval)
            ' Assigning to the function name sets the return value, so callers receive the
            ' GetErrorcode data set rather than an exception.
            KTrack_GenerateOTP_New = GetErrorcode(100, ReqNo + "Error occured while processing the Request")
        Finally
        End Try
    End Function
#End Region

#Region "KTrack_GenerateOTP_EmailOrMob"
    ''' <summary>
    ''' Chooses the delivery channel for an OTP. Custom fund 176 first runs a pre-check procedure,
    ''' and every other fund goes straight to GenerateOTP_EmailOrMob_Customfund. That method has no
    ''' handler of its own, so its exceptions end up in this Catch.
    ''' </summary>
    Function KTrack_GenerateOTP_EmailOrMob(ByVal ReqNo As String, ByVal Fund As String, ByVal OtpPin As String, ByVal MobileNo As String, ByVal Email As String, ByVal TranType As String, ByVal TranNo As String, ByVal Pan As String, ByVal commMod As String, ByVal modulename As String, ByVal customfund As String, ByVal ValidatePan As String) As DataSet
        Try
            Dim Encdec As New EncodingDecoding
            Dim dsgetdata2 As New DataSet
            Dim cmdgetdata As New SqlCommand
            Dim dsresdata As New DataSet
            Dim rescmd As New SqlCommand

            ' This is an exact string match, so "176" with spaces or leading zeros takes the
            ' normal path.
            If customfund = "176" Then
                Dim encodedConnection As String
                encodedConnection = ConfigurationManager.AppSettings("MFDWEB").ToString()
                Dim con2 As New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
                Dim dagetdata2 As New SqlDataAdapter("KTrack_Mob_InsertSMSLog_v17_elvonex", con2)
                dagetdata2.SelectCommand.CommandType = CommandType.StoredProcedure
                ' The mobile number is sized 12 here rather than 150 as in the SMS log calls, so a
                ' longer value is truncated for this check.
                dagetdata2.SelectCommand.Parameters.Add("@i_MobileNo", SqlDbType.VarChar, 12).Value = MobileNo
                dagetdata2.SelectCommand.Parameters.Add("@i_Email", SqlDbType.VarChar, 100).Value = Email
                dagetdata2.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = customfund
                dagetdata2.SelectCommand.Parameters.Add("@i_Pan", SqlDbType.VarChar, 100).Value = Pan
                dagetdata2.SelectCommand.Parameters.Add("@Validatepan", SqlDbType.VarChar, 100).Value = ValidatePan

                dagetdata2.SelectCommand.CommandTimeout = 1000
                dagetdata2.Fill(dsgetdata2)
                If dsgetdata2.Tables.Count > 1 Then
                    dsgetdata2.Tables(0).TableName = "Dtinformation"
                    dsgetdata2.Tables(1).TableName = "DtData"
                Else
                    dsgetdata2.Tables(0).TableName = "Dtinformation"
                End If

                ' Error_code "1" in the first row stops the flow and returns the pre-check result,
                ' so no mail or SMS is sent. Any other value continues to the normal send, and the
                ' pre-check result is dropped. A first table with no rows makes Rows(0) throw,
                ' which becomes code 100.
                If dsgetdata2.Tables(0).Rows(0)("Error_code") = "1" Then 'Elvonex
                    Return dsgetdata2
                Else
                    dsresdata = GenerateOTP_EmailOrMob_Customfund(ReqNo, commMod, Email, customfund, modulename, OtpPin, Fund, MobileNo, TranType, TranNo, Pan)
                    Return dsresdata
                End If
            Else

                dsresdata = GenerateOTP_EmailOrMob_Customfund(ReqNo, commMod, Email, customfund, modulename, OtpPin, Fund, MobileNo, TranType, TranNo, Pan)
                Return dsresdata

            End If


        Catch ex As Exception
            Dim dataval As String = "@i_Fund=" + Fund + "@i_TrNo=" + TranNo + "@i_TrType=" + TranType + "@i_MobileNo=" + MobileNo + "@i_OtpNo=" + "****"
            ' The entry is logged under the name KTrack_GenerateOTP_New, so failures from this
            ' method appear under that label.
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString(), "KTrack_GenerateOTP_New", dataval)
            KTrack_GenerateOTP_EmailOrMob = GetErrorcode(100, ReqNo + "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Routes on commMod: "E" e-mails, "M" writes the SMS log, "B" does both, and "" hands over to
    ''' GenerateOTP_EmailOrMobWithCommMod. "E" answers the mail's result, "M", "B" and "" the SMS
    ''' log's; other values return Nothing. There is no Try here, so exceptions surface in the
    ''' caller's Catch, which logs them and returns error code 100.
    ''' </summary>
    Public Function GenerateOTP_EmailOrMob_Customfund(ByVal Reqno As String, ByVal commMod As String, ByVal Email As String, ByVal Customfund As String, ByVal modulename As String, ByVal OtpPin As String, ByVal Fund As String, ByVal MobileNo As String, ByVal TranType As String, ByVal TranNo As String, ByVal Pan As String)

        ' ToUpper makes commMod case-insensitive, but a Nothing commMod throws here. An empty
        ' Email skips mailing without error.
        If commMod.ToUpper = "E" Or commMod.ToUpper = "B" Then
            If Email <> "" Then
                ' Order matters: the SRMF module is tested before custom fund 185. With module
                ' SRMF, fund 185 gets SRMF wording, and any other non-empty fund falls to the
                ' DORVIMEX wording.
                If Customfund <> "" And modulename.ToUpper = "SRMF" Then ''SRMF Customfund
                    dsgetdata = fnEmailOTP_byfolio_CustomFund(Email, OtpPin, "", "", "SRMF", Customfund)
                ElseIf Customfund <> "" And Customfund = "185" Then    ''Trust Mutual Fund Customfund
                    dsgetdata = fnEmailOTP_byfolio_CustomFund(Email, OtpPin, "", "", "TRUST", Customfund)
                ElseIf Customfund <> "" Then    ''DORVIMEX Customfund
                    dsgetdata = fnEmailOTP_byfolio_CustomFund(Email, OtpPin, "", "", "DORVIMEX", Customfund)
                ElseIf Customfund = "" Then
                    dsgetdata = fnEmailOTP_byfolio(Email, OtpPin, "", "", "", "", "", "")
                End If
            End If
        End If

        ' This branch assigns the class-level con, dagetdata and dsgetdata fields rather than
        ' locals. With "B", the mail result stored above is overwritten, and the SMS log result is
        ' returned.
        If commMod.ToUpper = "M" Or commMod.ToUpper = "B" Then
            Dim encodedConnection As String
            encodedConnection = ConfigurationManager.AppSettings("MFDWEB").ToString()
            con = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            dsgetdata = New DataSet
            dagetdata = New SqlDataAdapter("KTrack_Mob_InsertSMSLog_V17", con)
            dagetdata.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Folio, transaction number and transaction type are sent empty here even though
            ' TranType and TranNo are passed in. Those two are forwarded only when commMod is
            ' empty.
            dagetdata.SelectCommand.Parameters.Add("@i_Folio", SqlDbType.VarChar, 150).Value = ""
            dagetdata.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 150).Value = Fund
            dagetdata.SelectCommand.Parameters.Add("@i_TrNo", SqlDbType.VarChar, 150).Value = ""
            dagetdata.SelectCommand.Parameters.Add("@i_TrType", SqlDbType.VarChar, 150).Value = ""
            dagetdata.SelectCommand.Parameters.Add("@i_IHNo", SqlDbType.VarChar, 150).Value = "0"
            dagetdata.SelectCommand.Parameters.Add("@i_MobileNo", SqlDbType.VarChar, 150).Value = MobileNo
            dagetdata.SelectCommand.Parameters.Add("@i_OtpNo", SqlDbType.VarChar, 150).Value = OtpPin

            dagetdata.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = Customfund

            ' The wording comes from the modulename argument, not from the fund mapping used for
            ' mail. Custom fund 185 gets the Trust ending by SMS only when modulename is itself
            ' "TRUST", and an unmatched module sends no @i_Msg.
            If (modulename.ToUpper() = "DORVIMEX" And Customfund <> "") Then
                dagetdata.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 150).Value = "Dear Investor, Your One Time Password (OTP) is " & OtpPin & " ."
            ElseIf (modulename.ToUpper() = "SRMF" And Customfund <> "") Then
                dagetdata.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 150).Value = "Dear Investor, Your One Time Password (OTP) is " & OtpPin & " ."
            ElseIf (modulename.ToUpper() = "TRUST" And Customfund <> "") Then
                dagetdata.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 150).Value = "Dear Investor, Your One Time Password (OTP) is " & OtpPin & " - Rgds, Trust Mutual Fund."
            ElseIf (modulename.ToUpper() = "") Then
                dagetdata.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 150).Value = "Dear Investor, Your One Time Password (OTP) is " & OtpPin & " - NorvaNix."

            End If
            dagetdata.SelectCommand.CommandTimeout = 1000
            dagetdata.Fill(dsgetdata)
            If dsgetdata.Tables.Count > 1 Then
                dsgetdata.Tables(0).TableName = "Dtinformation"
                dsgetdata.Tables(1).TableName = "DtData"
            Else
                dsgetdata.Tables(0).TableName = "Dtinformation"
            End If
            Return dsgetdata

        ElseIf commMod = "" Then

            ' Reached only when commMod is exactly empty. The result is stored in the class-level
            ' dsgetdata field before it is returned, so it remains there for later calls on this
            ' instance.
            dsgetdata = GenerateOTP_EmailOrMobWithCommMod(Reqno, Fund, OtpPin, MobileNo, Email, TranType, TranNo, Pan, modulename, Customfund)

            Return dsgetdata


        Else
            ' Returns the class-level field as it stands. After an "E" send it holds the mail
            ' result; if no mail was sent, it holds whatever an earlier call, or the initial empty
            ' DataSet, left there.
            Return dsgetdata
        End If

    End Function

    ''' <summary>
    ''' E-mails the PIN when an address is given, passing TranType to the mail call, and then always
    ''' writes the SMS log, even when MobileNo is empty. This method declares its own locals, so,
    ''' unlike its caller, it leaves the class-level fields untouched.
    ''' </summary>
    Public Function GenerateOTP_EmailOrMobWithCommMod(ByVal ReqNo As String, ByVal Fund As String, ByVal OtpPin As String, ByVal MobileNo As String, ByVal Email As String, ByVal TranType As String, ByVal TranNo As String, ByVal Pan As String, ByVal modulename As String, ByVal customfund As String) As DataSet
        Try

            If Email <> "" Then
                ' The mail result is ignored. An exception from the mail call lands in the Catch
                ' before the SMS log is written.
                fnEmailOTP_byfolio(Email, OtpPin, TranType, "", modulename, customfund, "", "")
            End If
            Dim Encdec As New EncodingDecoding
            Dim dsgetdata As New DataSet
            Dim cmdgetdata As New SqlCommand
            Dim encodedConnection As String
            encodedConnection = ConfigurationManager.AppSettings("MFDWEB").ToString()
            Dim con As New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim dagetdata As New SqlDataAdapter("KTrack_Mob_InsertSMSLog_V17", con)
            dagetdata.SelectCommand.CommandType = CommandType.StoredProcedure
            dagetdata.SelectCommand.Parameters.Add("@i_Folio", SqlDbType.VarChar, 150).Value = ""
            dagetdata.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 150).Value = Fund
            dagetdata.SelectCommand.Parameters.Add("@i_TrNo", SqlDbType.VarChar, 150).Value = ""
            dagetdata.SelectCommand.Parameters.Add("@i_TrType", SqlDbType.VarChar, 150).Value = ""
            dagetdata.SelectCommand.Parameters.Add("@i_IHNo", SqlDbType.VarChar, 150).Value = "0"
            dagetdata.SelectCommand.Parameters.Add("@i_MobileNo", SqlDbType.VarChar, 150).Value = MobileNo
            dagetdata.SelectCommand.Parameters.Add("@i_OtpNo", SqlDbType.VarChar, 150).Value = OtpPin


            dagetdata.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = customfund

            ' The wording rules match the commMod "M" branch. DORVIMEX and SRMF share the plain
            ' text, TRUST and the empty module add their own endings, and any other module sends
            ' no @i_Msg.
            If (modulename.ToUpper() = "DORVIMEX" And customfund <> "") Then
                dagetdata.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 150).Value = "Dear Investor, Your One Time Password (OTP) is " & OtpPin & " ."
            ElseIf (modulename.ToUpper() = "SRMF" And customfund <> "") Then
                dagetdata.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 150).Value = "Dear Investor, Your One Time Password (OTP) is " & OtpPin & " ."
            ElseIf (modulename.ToUpper() = "TRUST" And customfund <> "") Then
                dagetdata.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 150).Value = "Dear Investor, Your One Time Password (OTP) is " & OtpPin & " - Rgds, Trust Mutual Fund."
            ElseIf (modulename.ToUpper() = "") Then
                dagetdata.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 150).Value = "Dear Investor, Your One Time Password (OTP) is " & OtpPin & " - NorvaNix."

            End If
            dagetdata.SelectCommand.CommandTimeout = 1000
            dagetdata.Fill(dsgetdata)
            If dsgetdata.Tables.Count > 1 Then
                dsgetdata.Tables(0).TableName = "Dtinformation"
                dsgetdata.Tables(1).TableName = "DtData"
            Else
                dsgetdata.Tables(0).TableName = "Dtinformation"
            End If

            Return dsgetdata
        Catch ex As Exception
            Dim dataval As String = "@i_Fund=" + Fund + "@i_TrNo=" + TranNo + "@i_TrType=" + TranType + "@i_MobileNo=" + MobileNo + "@i_OtpNo=" + "****"
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString(), "KTrack_GenerateOTP_New", dataval)
            GenerateOTP_EmailOrMobWithCommMod = GetErrorcode(100, ReqNo + "Error occured while processing the Request")
        Finally
        End Try
    End Function
#End Region

#Region "fngetnotifications_dist"

    ''' <summary>
    ''' Fetches distributor notifications for a PAN. Only the second table is renamed, to Dtdata,
    ''' and the first keeps its default name, Table.
    ''' </summary>
    Function fngetnotifications_dist(ByVal Reqno As String, ByVal Pan As String) As DataSet
        Try
            Dim Encdec As New EncodingDecoding
            Dim dsinvtransdata As New DataSet
            Dim cmdinvtransdata As New SqlCommand
            Dim encodedConnection As String
            encodedConnection = ConfigurationManager.AppSettings("kbolt").ToString()
            Dim con As New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim dainvtransdata As New SqlDataAdapter("KTRACK_getNotifications_Destributor", con)
            dainvtransdata.SelectCommand.CommandType = CommandType.StoredProcedure
            dainvtransdata.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 50).Value = Pan
            dainvtransdata.SelectCommand.CommandTimeout = 1000
            dainvtransdata.Fill(dsinvtransdata)
            ' With only one result set, the row ("1","Error") is appended to table 0, and
            ' Error_Code on row 0 is set to "1". Table 0 must then have at least two columns,
            ' including Error_Code, or the call throws into the Catch. If table 0 already held a
            ' row, the appended row sits at index 1 and the flag lands on the existing row 0.
            If dsinvtransdata.Tables.Count > 1 Then
                dsinvtransdata.Tables(1).TableName = "Dtdata"
            Else
                dsinvtransdata.Tables(0).Rows.Add("1", "Error")
                dsinvtransdata.Tables(0).Rows(0)("Error_Code") = "1"
            End If
            Return dsinvtransdata

        Catch ex As Exception
            Dim dataval As String = "@pan=" + Pan
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString(), "KTRACK_getNotifications_Destributor", dataval)
            fngetnotifications_dist = GetErrorcode(100, Reqno + "Error occured while processing the Request")
        Finally
        End Try
    End Function


#End Region

#Region "checkinvtoken"


    ''' <summary>
    ''' Looks up a token for a PAN through KTRACK_Primarypancheck and returns it as a string. It
    ''' returns Nothing when no token row comes back or any step fails, and it never returns an
    ''' error data set.
    ''' </summary>
    Public Function checkinvtoken(pan As String) As String
        Dim token As String
        Try
            Dim Encdec As New EncodingDecoding

            Dim dsinvtransdata As New DataSet
            Dim cmdinvtransdata As New SqlCommand
            Dim encodedConnection As String


            ' This uses a different connection setting from the other methods, decoded with the
            ' same KBCONSTR key.
            encodedConnection = ConfigurationManager.AppSettings("karvymfs").ToString()
            Dim con As New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))

            Dim dainvtransdata As New SqlDataAdapter("KTRACK_Primarypancheck", con)
            dainvtransdata.SelectCommand.CommandType = CommandType.StoredProcedure
            dainvtransdata.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 50).Value = pan
            dainvtransdata.SelectCommand.CommandTimeout = 1000
            dainvtransdata.Fill(dsinvtransdata)

            If dsinvtransdata.Tables.Count > 1 Then
                dsinvtransdata.Tables(1).TableName = "Dtdata"

                If dsinvtransdata.Tables(1).Rows.Count > 0 Then

                    ' Only row 0 of the second table is read. Assigning the column value to a
                    ' String needs a late conversion, so a DBNull token throws, and the Catch
                    ' returns Nothing.
                    token = dsinvtransdata.Tables(1).Rows(0)("token")

                End If
            Else
                dsinvtransdata.Tables(0).Rows.Add("1", "Error")
                dsinvtransdata.Tables(0).Rows(0)("Error_Code") = "1"
            End If

            ' token stays Nothing unless a second table with at least one row came back.
            Return token

        Catch ex As Exception
            ' Only the PAN is recorded as data for this failure.
            Dim dataval As String = "@pan=" + pan

            WriteLog_WithRef(token, ex.Message, ex.Source, DateTime.Now.ToString(), "KTRACK_Primarypancheck", dataval)
            checkinvtoken = Nothing
        Finally
        End Try
    End Function

#End Region

End Class
