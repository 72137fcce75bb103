Imports System
Imports System.Data
Imports System.Runtime.Serialization.Json
Imports System.Web
Imports System.ServiceModel.Activation
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Web
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.Security.Cryptography
Imports System.Net.Mail

Partial Public Class GetData
    ''' <summary>
    ''' Logs an OTP text message through the SMS-log procedure and, when a folio is given, first
    ''' emails the same OTP. The email goes through fn_getEmailbyFolio and fnEmailOTP_byfolio. The
    ''' text sent depends on modulename, and for three module names also on customfund being
    ''' non-empty. A Nothing modulename throws at ToUpper, and the Catch turns that into the error
    ''' DataSet.
    ''' </summary>
    Public Function KTrack_GenerateOTP(Fund As String, Folio As String, OtpPin As String, MobileNo As String, TranType As String, TranNo As String, pan As String, modulename As String, customfund As String) As DataSet
        Try
            Dim ds As DataSet
            Dim cmd As SqlCommand
            Dim con As SqlConnection
            Dim da As SqlDataAdapter
            Dim StrConnstr As String
            ' An email is attempted only when the lookup returns at least one table whose first
            ' row has a non-empty Email. Missing tables, rows or address skip the email silently
            ' and the SMS log still runs.
            If Folio <> "" Then
                Dim ds_folio As DataSet = fn_getEmailbyFolio(Fund, Folio, pan)
                If ds_folio.Tables.Count > 0 Then
                    If ds_folio.Tables(0).Rows.Count > 0 Then
                        If ds_folio.Tables(0).Rows(0)("Email").ToString <> "" Then
                            ' Only the address and OTP carry real values. modulename and
                            ' customfund are passed through, and every other argument is an empty
                            ' string.
                            Call fnEmailOTP_byfolio(ds_folio.Tables(0).Rows(0)("Email").ToString, OtpPin, "", "", modulename, customfund, "", "")
                        End If
                    End If
                End If

            End If
            Dim ed As New EncodingDecoding

            ds = New DataSet
            cmd = New SqlCommand
            ' The connection string is read from app settings and decoded with
            ' TamperProofStringDecode before use. A missing setting makes ToString throw, which
            ' lands in the Catch.
            StrConnstr = ConfigurationManager.AppSettings("MFDWEB").ToString
            con = New SqlConnection(TamperProofStringDecode(StrConnstr, "KBCONSTR"))
            da = New SqlDataAdapter("KTrack_Mob_InsertSMSLog_V17", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Each VarChar parameter has a declared size, so SqlParameter trims a longer value to
            ' that size when sending it. For example, a customfund of 12 characters reaches the
            ' procedure as its first 10.
            da.SelectCommand.Parameters.Add("@i_Folio", SqlDbType.VarChar, 150).Value = Folio
            da.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 150).Value = Fund
            da.SelectCommand.Parameters.Add("@i_TrNo", SqlDbType.VarChar, 150).Value = TranNo
            da.SelectCommand.Parameters.Add("@i_TrType", SqlDbType.VarChar, 150).Value = TranType
            da.SelectCommand.Parameters.Add("@i_IHNo", SqlDbType.VarChar, 150).Value = "0"
            da.SelectCommand.Parameters.Add("@i_MobileNo", SqlDbType.VarChar, 150).Value = MobileNo
            da.SelectCommand.Parameters.Add("@i_OtpNo", SqlDbType.VarChar, 150).Value = OtpPin
            da.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = customfund

            ' The message depends on modulename, compared case-insensitively. The first three
            ' branches also need customfund to be non-empty, and an empty modulename matches the
            ' last branch. Any other combination, such as "trust" with an empty customfund, adds
            ' no @i_Msg parameter at all.
            If modulename.ToUpper = "DORVIMEX" And customfund <> "" Then
                da.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 150).Value = "Dear Investor, Your One Time Password (OTP) is " & OtpPin & "."
            ElseIf modulename.ToUpper = "VELNEBEX" And customfund <> "" Then
                da.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 150).Value = "Dear Investor, Your One Time Password (OTP) is " & OtpPin & " ."
            ElseIf modulename.ToUpper = "TRUST" And customfund <> "" Then
                da.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 150).Value = "Dear Investor, Your One Time Password (OTP) is " & OtpPin & ". Rgds, Trust Mutual Fund."
            ElseIf modulename.ToUpper = "" Then
                da.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 150).Value = "Dear Investor, Your One Time Password (OTP) is " & OtpPin & " - NorvaNix."
            End If

            ' The timeout is in seconds, so 1000 lets the procedure run a little over 16 minutes
            ' before SqlClient gives up.
            da.SelectCommand.CommandTimeout = 1000
            ' Fill opens and closes the connection itself because it was not opened beforehand.
            ' Each result set returned by the procedure becomes one table.
            da.Fill(ds)
            ' With two or more result sets, the first is named Dtinformation and the second
            ' DtData, and any further tables keep their default names. With zero result sets,
            ' Tables(0) throws and the caller gets the error DataSet from the Catch.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            ' The log detail joins fund, folio, OTP, mobile and transaction type with commas, for
            ' example "F1,123,4567,9000000000,R".
            WriteLog(ex.Message, ex.Source, Date.Now.ToString(), "KTrack_GenerateOTP ", Fund & "," & Folio & "," & OtpPin & "," & MobileNo & "," & TranType)
            ' Callers always get a DataSet back. On failure it is whatever GetErrorcode builds for
            ' code 100 and this message, not the procedure's tables.
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Logs an SMS that carries a transaction link, and for some transaction types also the OTP,
    ''' through the same SMS-log procedure as KTrack_GenerateOTP. It sends no email. Distflag
    ''' decides the fund codes sent and the message wording.
    ''' </summary>
    Public Function KTrack_GenerateOTP_URL(Fund As String, Folio As String, OtpPin As String, MobileNo As String, TranType As String, TranNo As String, URL As String, transType_OTP As String, pan As String, Optional Distflag As String = "") As DataSet
        Try
            Dim ds As DataSet
            Dim cmd As SqlCommand
            Dim con As SqlConnection
            Dim da As SqlDataAdapter
            Dim StrConnstr As String
            ' VB string equality treats Nothing as "", so an empty or Nothing mobile number is
            ' sent as "0".
            If MobileNo = "" Or MobileNo = Nothing Then
                MobileNo = "0"
            End If
            Dim ed As New EncodingDecoding

            ds = New DataSet
            cmd = New SqlCommand
            StrConnstr = ConfigurationManager.AppSettings("MFDWEB").ToString
            con = New SqlConnection(TamperProofStringDecode(StrConnstr, "KBCONSTR"))
            da = New SqlDataAdapter("KTrack_Mob_InsertSMSLog_V17", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@i_Folio", SqlDbType.VarChar, 150).Value = Folio

            ' With Distflag "M", case-insensitive, the caller's Fund fills both @i_Fund and
            ' @i_customfund. With any other value, @i_Fund is the fixed code "LANRODEX" and
            ' @i_customfund is not sent.
            If Distflag.ToUpper = "M" Then
                da.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 150).Value = Fund
                da.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 150).Value = Fund
            Else
                da.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 150).Value = "LANRODEX"
            End If
            da.SelectCommand.Parameters.Add("@i_TrNo", SqlDbType.VarChar, 150).Value = TranNo
            da.SelectCommand.Parameters.Add("@i_TrType", SqlDbType.VarChar, 150).Value = TranType
            da.SelectCommand.Parameters.Add("@i_IHNo", SqlDbType.VarChar, 150).Value = "0"
            da.SelectCommand.Parameters.Add("@i_MobileNo", SqlDbType.VarChar, 150).Value = MobileNo
            da.SelectCommand.Parameters.Add("@i_OtpNo", SqlDbType.VarChar, 150).Value = OtpPin

            ' Every ampersand in the link is rewritten before it goes into the message. For
            ' example, "x?a=1&b=2" becomes "x?a=1%26amp;b=2".
            URL = URL.Replace("&", "%26amp;")
            ' The comparison is case-insensitive, so "p", "P", "add" and "ADD" all take the Else
            ' branch, whose messages carry only the link.
            If TranType.ToUpper <> "P" And TranType.ToUpper <> "ADD" Then 'if condition works for non-purchase
                ' Only the three cancellation codes are expanded into words. Any other
                ' transType_OTP value is put into the message exactly as given.
                If transType_OTP.ToUpper = "STPC" Then
                    transType_OTP = "STP Cancellation"
                ElseIf transType_OTP.ToUpper = "SWPC" Then
                    transType_OTP = "SWP Cancellation"
                ElseIf transType_OTP.ToUpper = "SIPC" Then
                    transType_OTP = "SIP Cancellation"
                End If
                ' Both "M" branches in this method produce the same link-only text, so with
                ' Distflag "M" the OTP never appears in the message.
                If Distflag.ToUpper = "M" Then
                    da.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 500).Value = "Dear Investor, Please Click here to Transact- " & URL & " - Taltevia MF"
                Else
                    ' This is the only message here that includes the OTP. For example, TranType
                    ' "R", transType_OTP "sipc" and OtpPin "1234" give "...(OTP) for SIP
                    ' Cancellation is 1234.Click to Transact- " followed by the rewritten link and
                    ' the closing text. The parameter size here is 500, unlike 150 in
                    ' KTrack_GenerateOTP, because the link lengthens the message.
                    da.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 500).Value = "Dear Investor, Your One Time Password (OTP) for " & transType_OTP & " is " & OtpPin & ".Click to Transact- " & URL & ". NorvaNix"
                End If
            Else
                If Distflag.ToUpper = "M" Then
                    da.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 500).Value = "Dear Investor, Please Click here to Transact- " & URL & " - Taltevia MF"
                Else
                    da.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 500).Value = "Dear Investor, Please Click here to Transact- " & URL & " - NorvaNix"
                End If
            End If
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            ' The table naming is the same as in KTrack_GenerateOTP, including the error path when
            ' no result set is returned.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            ' Failures are logged under the label "KTrack_GenerateOTP ", the same as the method
            ' above. Entries from the two methods can only be told apart by their detail values.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString(), "KTrack_GenerateOTP ", Fund & "," & Folio & "," & OtpPin & "," & MobileNo & "," & TranType)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Records a page visit from a client device through a page-log procedure. It returns the
    ''' procedure's tables without renaming them.
    ''' </summary>
    Public Function SmartService_InsertPageLog(Fund As String, IMEI As String, OS As String, APKVer As String, UserId As String, pagename As String) As DataSet

        ' con and da are declared outside the Try, unlike in the other methods, but they are only
        ' used inside it.
        Dim con As SqlConnection
        Dim da As SqlDataAdapter
        Try
            Dim ds As DataSet
            Dim cmd As SqlCommand
            ' OperationContext.Current is Nothing outside a WCF request, so the next line would
            ' throw and the Catch would return the error DataSet. This method therefore has to be
            ' called inside a service operation.
            Dim context As OperationContext = OperationContext.Current
            Dim MessageProperties As MessageProperties = context.IncomingMessageProperties
            Dim RemoteEndpoint As RemoteEndpointMessageProperty = MessageProperties(RemoteEndpointMessageProperty.Name)
            Dim originating_ip As String = RemoteEndpoint.Address
            Dim Port As Integer = RemoteEndpoint.Port

            ds = New DataSet
            cmd = New SqlCommand
            ' This method uses a different app setting from the OTP methods, so page logs go to
            ' whatever database that setting names.
            Dim Constr As String = ConfigurationManager.AppSettings("KARVYMFS").ToString
            con = New SqlConnection(TamperProofStringDecode(Constr, "KBCONSTR"))
            da = New SqlDataAdapter("Valnetia_Insertpagelog_V17_new", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@PL_Fund", SqlDbType.VarChar, 10).Value = Fund
            ' IMEI and OS are accepted up to 5000 characters, while fund and app version are cut
            ' at 10 and the user id at 40.
            da.SelectCommand.Parameters.Add("@PL_IMEI", SqlDbType.VarChar, 5000).Value = IMEI
            da.SelectCommand.Parameters.Add("@PL_OS", SqlDbType.VarChar, 5000).Value = OS
            da.SelectCommand.Parameters.Add("@PL_APKVER", SqlDbType.VarChar, 10).Value = APKVer
            da.SelectCommand.Parameters.Add("@PL_Userid", SqlDbType.VarChar, 40).Value = UserId
            da.SelectCommand.Parameters.Add("@PL_Pagename", SqlDbType.VarChar, 500).Value = pagename
            da.SelectCommand.CommandTimeout = 600
            da.Fill(ds)
            Return ds
        Catch ex As Exception
            ' The log detail is the fixed text "128" rather than the inputs, so failed calls
            ' cannot be told apart by parameters.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString(), "SmartService_InsertPageLog", "128")
            Return GetErrorcode(100, "Error occured while processing the Request")
        End Try

    End Function


    ''' <summary>
    ''' Returns the folios linked to a user id for one fund, using the same table naming as the
    ''' other readers.
    ''' </summary>
    Public Function KTrack_GetFoliobyUserid(i_fund As String, i_userid As String) As DataSet

        Try
            Dim ds As DataSet
            Dim cmd As SqlCommand
            Dim con As SqlConnection
            Dim da As SqlDataAdapter
            Dim Constr As String
            Dim ed As New EncodingDecoding
            ds = New DataSet
            cmd = New SqlCommand
            Constr = ConfigurationManager.AppSettings("KARVYMFS").ToString
            con = New SqlConnection(TamperProofStringDecode(Constr, "KBCONSTR"))
            da = New SqlDataAdapter("ktrack_getfolio", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 10).Value = i_fund
            da.SelectCommand.Parameters.Add("@userid", SqlDbType.VarChar, 100).Value = i_userid
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            ' Errors are logged under the label "KTrack_GetAgentNameV1 " with fund and user id
            ' joined by a comma. Search the log by that label, not by this method's name.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString(), "KTrack_GetAgentNameV1 ", i_fund & "," & i_userid)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Returns the schemes for one account number and transaction type in a fund.
    ''' </summary>
    Public Function KTrack_GetSchemebyAcno(i_fund As String, i_acno As String, i_trtype As String) As DataSet

        Try
            Dim ds As DataSet
            Dim cmd As SqlCommand
            Dim con As SqlConnection
            Dim da As SqlDataAdapter
            Dim Constr As String
            Dim ed As New EncodingDecoding
            ds = New DataSet
            cmd = New SqlCommand
            Constr = ConfigurationManager.AppSettings("KARVYMFS").ToString
            con = New SqlConnection(TamperProofStringDecode(Constr, "KBCONSTR"))
            da = New SqlDataAdapter("ktrack_getScheme_V17", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 10).Value = i_fund
            da.SelectCommand.Parameters.Add("@acno", SqlDbType.VarChar, 25).Value = i_acno
            ' The transaction type is declared as VarChar 5, so a longer code such as "ABCDEFG"
            ' reaches the procedure as "ABCDE".
            da.SelectCommand.Parameters.Add("@trtype", SqlDbType.VarChar, 5).Value = i_trtype
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, Date.Now.ToString(), "ktrack_getScheme ", i_fund & "," & i_acno & "," & i_trtype)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Returns the list of active funds. When a data table is present, it also adds an
    ''' EncryptionFlag of "N" to the information table.
    ''' </summary>
    Public Function GetActivefnds() As DataSet

        Try
            Dim ds As DataSet
            Dim cmd As SqlCommand
            Dim con As SqlConnection
            Dim da As SqlDataAdapter
            Dim Constr As String
            ds = New DataSet
            cmd = New SqlCommand
            ' The lower-case setting key still matches the "MFDWEB" entry read by the OTP methods,
            ' because app-settings keys are looked up without regard to case.
            Constr = ConfigurationManager.AppSettings("mfdweb").ToString
            con = New SqlConnection(TamperProofStringDecode(Constr, "KBCONSTR"))
            da = New SqlDataAdapter("ValneTia_GetActiveFunds", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.CommandTimeout = 600
            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ' The flag column is added and set only in the two-table case, and only on the
                ' first row. If Dtinformation comes back with no rows, Rows(0) throws and the
                ' caller gets the error DataSet instead of the fund list.
                ds.Tables(0).Columns.Add("EncryptionFlag", GetType(String))
                ds.Tables(0).Rows(0)("EncryptionFlag") = "N"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, Date.Now.ToString(), "GetActivefnds", "")
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Returns the branch list with the same information/data table layout and EncryptionFlag
    ''' handling as GetActivefnds.
    ''' </summary>
    Public Function GetBranchList() As DataSet
        Try
            Dim ds As DataSet
            Dim cmd As SqlCommand
            Dim con As SqlConnection
            Dim da As SqlDataAdapter
            Dim StrConnstr As String
            Dim ed As New EncodingDecoding
            ds = New DataSet
            cmd = New SqlCommand
            StrConnstr = ConfigurationManager.AppSettings("mfdweb").ToString
            con = New SqlConnection(TamperProofStringDecode(StrConnstr, "KBCONSTR"))
            da = New SqlDataAdapter("Branchlist_V17", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.CommandTimeout = 600
            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ' As in GetActivefnds, the single-table result gets no EncryptionFlag column.
                ' Callers reading that column must check that it exists.
                ds.Tables(0).Columns.Add("EncryptionFlag", GetType(String))
                ds.Tables(0).Rows(0)("EncryptionFlag") = "N"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, Date.Now.ToString(), "GetBranchList", "")
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Saves an investor's personal profile details through a stored procedure on the database
    ''' named by another app setting, and returns its result tables.
    ''' </summary>
    Public Function ProfilePersonalSave(Pan As String, Invname As String, DOB As String, Guardianname As String, Guardianpan As String, Gender As String, Emailid As String, Mobile As String, MOH As String, tokenno As String, customfund As String) As DataSet
        Try
            Dim ds As DataSet
            Dim cmd As SqlCommand
            Dim con As SqlConnection
            Dim da As SqlDataAdapter
            Dim StrConnstr As String
            ds = New DataSet
            cmd = New SqlCommand
            StrConnstr = ConfigurationManager.AppSettings("KBOLT").ToString
            con = New SqlConnection(TamperProofStringDecode(StrConnstr, "KBCONSTR"))
            da = New SqlDataAdapter("ktrack_profile_personaldetails_save_V17", con)
            da.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = Pan
            da.SelectCommand.Parameters.Add("@invname", SqlDbType.VarChar, 50).Value = Invname
            ' DOB arrives as a string but the parameter is DateTime, so the text is converted when
            ' the command runs. For example, "not a date" fails there and returns the error
            ' DataSet.
            da.SelectCommand.Parameters.Add("@dob", SqlDbType.DateTime).Value = DOB
            da.SelectCommand.Parameters.Add("@guardian_name", SqlDbType.VarChar, 50).Value = Guardianname
            da.SelectCommand.Parameters.Add("@gaurdian_pan", SqlDbType.VarChar, 10).Value = Guardianpan
            da.SelectCommand.Parameters.Add("@Gender", SqlDbType.VarChar, 10).Value = Gender
            da.SelectCommand.Parameters.Add("@Email_ID", SqlDbType.VarChar, 50).Value = Emailid
            da.SelectCommand.Parameters.Add("@Mobile", SqlDbType.VarChar, 15).Value = Mobile
            da.SelectCommand.Parameters.Add("@MOH", SqlDbType.VarChar, 50).Value = MOH
            ' The token allows up to 2000 characters, far more than any other field here.
            da.SelectCommand.Parameters.Add("@kpp_tokenno", SqlDbType.VarChar, 2000).Value = tokenno
            da.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            ' CommandType is set after the parameters are added. That works because only its value
            ' at Fill time matters.
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.CommandTimeout = 600
            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            ' The log label is "Reguser" and the inputs are concatenated with no separator. For
            ' example, PAN "ABCDE1234F" and name "X" log as "ABCDE1234FX...", so the field
            ' boundaries cannot be recovered from the log.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString(), "Reguser", Pan & Invname & DOB & Guardianname & Guardianpan & Gender & Emailid & Mobile & MOH)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Saves one nominee for a PAN. Slno is passed as a string, and its use is left to the
    ''' procedure.
    ''' </summary>
    Public Function ProfileNomineeSave(Pan As String, NomName As String, NomRelation As String, NomDOB As String, NomAddress1 As String, NomAddress2 As String, NomCity As String, NomState As String, NomPin As String, Slno As String, customfund As String) As DataSet
        Try
            Dim ds As DataSet
            Dim cmd As SqlCommand
            Dim con As SqlConnection
            Dim da As SqlDataAdapter
            Dim StrConnstr As String
            ds = New DataSet
            cmd = New SqlCommand
            StrConnstr = ConfigurationManager.AppSettings("KBOLT").ToString
            con = New SqlConnection(TamperProofStringDecode(StrConnstr, "KBCONSTR"))
            da = New SqlDataAdapter("ktrack_NomineeDetails_save_V17", con)
            da.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = Pan
            da.SelectCommand.Parameters.Add("@NomName", SqlDbType.VarChar, 50).Value = NomName
            da.SelectCommand.Parameters.Add("@NomRelation", SqlDbType.VarChar, 50).Value = NomRelation
            ' As with DOB in ProfilePersonalSave, the nominee's birth date string is converted to
            ' DateTime only when the command executes. Invalid text fails there and returns the
            ' error DataSet.
            da.SelectCommand.Parameters.Add("@NomDOB", SqlDbType.DateTime).Value = NomDOB
            da.SelectCommand.Parameters.Add("@NomAddress1", SqlDbType.VarChar, 50).Value = NomAddress1
            da.SelectCommand.Parameters.Add("@NomAddress2", SqlDbType.VarChar, 50).Value = NomAddress2
            da.SelectCommand.Parameters.Add("@NomCity", SqlDbType.VarChar, 50).Value = NomCity
            da.SelectCommand.Parameters.Add("@NomState", SqlDbType.VarChar, 50).Value = NomState
            ' The PIN is sent as text up to 10 characters, so leading zeros survive.
            da.SelectCommand.Parameters.Add("@NomPin", SqlDbType.VarChar, 10).Value = NomPin
            da.SelectCommand.Parameters.Add("@slno", SqlDbType.VarChar, 10).Value = Slno
            da.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.CommandTimeout = 600
            da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            ' Errors share the "Reguser" label with ProfilePersonalSave, and the nominee fields
            ' are concatenated without separators.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString(), "Reguser", Pan & NomName & NomRelation & NomDOB & NomAddress1 & NomAddress2 & NomCity & NomState & NomPin)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function
End Class
