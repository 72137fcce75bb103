' Wraps several SQL Server stored procedures behind methods that each return a DataSet, with the
' same steps in every method. A connection string is read from AppSettings under a fixed or
' caller-supplied key and passed through TamperProofStringDecode. A SqlDataAdapter runs the
' procedure, and Fill opens and closes the connection itself. The first result table is renamed
' Dtinformation and the second DtData, so callers can find tables by name. Any exception is logged
' and swapped for the DataSet built by GetErrorcode(100, ...), so callers never see an exception,
' only that error set.
Imports System.Data

Imports System.Data.SqlClient
Imports System.Web.Services.Protocols
Imports System.Web.HttpContext
Imports System.Web
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Configuration
Imports System.Security.Cryptography
Imports System.Data.Common

Partial Public Class GetData

    ''' <summary>
    ''' Runs KTrack_GetAgentNameV2_V17 against the KBOLT database to check an agent and sub-agent
    ''' code for a fund. The database's answer is passed back unchanged apart from the table names.
    ''' </summary>
    Public Function KTrack_ValidateBrokercode(ByVal i_fund As String, ByVal i_AgentCd As String, ByVal i_SubAgentCd As String, ByVal o_ErrNo As String) As DataSet
        Try

            Dim Encode As New EncodingDecoding
            Dim dst As New DataSet
            Dim sqlcmd = New SqlCommand
            Dim con As SqlConnection
            Dim da As SqlDataAdapter
            ' AppSettings returns Nothing for a missing key, so ToString throws here and the catch
            ' returns the error DataSet.
            Dim constr = ConfigurationManager.AppSettings("KBOLT").ToString
            con = New SqlConnection(Me.TamperProofStringDecode(constr, "KBCONSTR"))

            ' Logs on entry, before any database work. The agent code and fund are joined with no
            ' separator, so "ARN1" and "K" log as "ARN1K".
            WriteLog("demo11PKG", "demo22PKG11", DateTime.Now.ToString, "KTrack_GetAgentNameV1 ", i_AgentCd & i_fund & "," & o_ErrNo)
            da = New SqlDataAdapter("KTrack_GetAgentNameV2_V17", con)
            da.SelectCommand.CommandType = Data.CommandType.StoredProcedure
            ' The size caps what is sent: ADO.NET truncates a longer string to 16 characters for
            ' VarChar, and to 4 for the fund and o_ErrNo parameters below.
            da.SelectCommand.Parameters.Add("@i_AgentCd", SqlDbType.VarChar, 16).Value = i_AgentCd
            da.SelectCommand.Parameters.Add("@i_SubAgentCd", SqlDbType.VarChar, 16).Value = i_SubAgentCd
            da.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 4).Value = i_fund
            ' o_ErrNo goes in as an ordinary input parameter. Its direction is never changed, so
            ' nothing is read back from it after Fill.
            da.SelectCommand.Parameters.Add("@o_ErrNo", SqlDbType.VarChar, 4).Value = o_ErrNo
            ' CommandTimeout is in seconds, so a slow procedure may hold the request for up to
            ' 1000 seconds.
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(dst)

            ' With two or more result sets, only the first two are named, and any further tables
            ' keep their default names.
            If dst.Tables.Count > 1 Then
                dst.Tables(0).TableName = "Dtinformation"
                dst.Tables(1).TableName = "DtData"
            Else
                ' If the procedure returns no result set, Tables(0) throws here, and the caller
                ' gets the error DataSet instead.
                dst.Tables(0).TableName = "Dtinformation"
            End If

            Return dst
            'código de retorno

        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "KTrack_GetAgentNameV1 ", i_AgentCd & "," & o_ErrNo)
            ' The same code 100 and message come back whatever the failure, whether a config key,
            ' a connection or a table shape; the cause is only in the log.
            Return Me.GetErrorcode(100, "Error occured while processing the Request")
            'código de retorno
        Finally

        End Try

    End Function


    ''' <summary>
    ''' Fetches asset class data for a fund and folio through KTRACK_GetAssetClassVer22_V17, using
    ''' the connection string stored under the QUERY key.
    ''' </summary>
    Public Function KTrack_GetAssetclass(ByVal i_Fund As String, ByVal i_folio As String) As DataSet

        Try
            Dim Encode As New EncodingDecoding
            Dim dst As New DataSet
            Dim sqlcmd = New SqlCommand
            Dim constr = ConfigurationManager.AppSettings("QUERY").ToString
            Dim con As New SqlConnection(Me.TamperProofStringDecode(constr, "KBCONSTR"))
            Dim da As SqlDataAdapter

            da = New SqlDataAdapter("KTRACK_GetAssetClassVer22_V17", con)
            da.SelectCommand.CommandType = Data.CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 150).Value = i_Fund
            da.SelectCommand.Parameters.Add("@folio", SqlDbType.VarChar, 150).Value = i_folio
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(dst)

            If dst.Tables.Count > 1 Then
                dst.Tables(0).TableName = "Dtinformation"
                dst.Tables(1).TableName = "DtData"
            Else
                dst.Tables(0).TableName = "Dtinformation"
            End If

            Return dst
            'código de retorno

        Catch ex As Exception
            ' The log label names a different operation from the procedure called, so search the
            ' log under that label when tracing failures of this method.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "KTrack_GetRegisteredBanks ", i_Fund)
            Return Me.GetErrorcode(100, "Error occured while processing the Request")
            'código de retorno
        Finally

        End Try

    End Function


    ''' <summary>
    ''' Lists schemes for a switch transaction through KTrack_PopulateSchemes_Switch_TranType_V17.
    ''' The scheme, plan and option filters are sent only when Field is given.
    ''' </summary>
    Public Function getOtherSchemesSwitch(category As String, fundCode As String, acno As String, trantype As String, schtype As String, divflag As String, Field As String, Scheme As String, Plan As String, opt As String) As DataSet
        Try

            Dim Encode As New EncodingDecoding
            Dim dst As New DataSet
            Dim sqlcmd = New SqlCommand
            ' The fund code doubles as the AppSettings key, so each fund can point at its own
            ' database. A fund with no entry fails here and yields the error DataSet.
            Dim constr = ConfigurationManager.AppSettings(fundCode).ToString
            Dim con As New SqlConnection(Me.TamperProofStringDecode(constr, "KBCONSTR"))
            Dim da As SqlDataAdapter

            da = New SqlDataAdapter("KTrack_PopulateSchemes_Switch_TranType_V17", con)
            da.SelectCommand.CommandType = Data.CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 150).Value = fundCode
            da.SelectCommand.Parameters.Add("@acno", SqlDbType.VarChar, 150).Value = acno
            da.SelectCommand.Parameters.Add("@category", SqlDbType.VarChar, 150).Value = category
            da.SelectCommand.Parameters.Add("@TranType", SqlDbType.VarChar, 150).Value = trantype
            da.SelectCommand.Parameters.Add("@Schtype", SqlDbType.VarChar, 150).Value = schtype
            ' Size 1 means only the first character of divflag reaches the procedure, so "YES" is
            ' sent as "Y".
            da.SelectCommand.Parameters.Add("@divflg", SqlDbType.VarChar, 1).Value = divflag
            ' In Visual Basic, Nothing <> "" is False, so a null Field also leaves out all four
            ' optional parameters. The procedure must then supply its own defaults for them.
            If Field <> "" Then
                da.SelectCommand.Parameters.Add("@field", SqlDbType.VarChar, 150).Value = Field
                da.SelectCommand.Parameters.Add("@scheme", SqlDbType.VarChar, 150).Value = Scheme
                da.SelectCommand.Parameters.Add("@plan", SqlDbType.VarChar, 150).Value = Plan
                ' Like @divflg, @option is sized 1, so only the first character of opt is sent.
                da.SelectCommand.Parameters.Add("@option", SqlDbType.VarChar, 1).Value = opt
            End If
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(dst)
            If dst.Tables.Count > 1 Then
                dst.Tables(0).TableName = "Dtinformation"
                dst.Tables(1).TableName = "DtData"
            Else
                dst.Tables(0).TableName = "Dtinformation"
            End If

            Return dst
            'código de retorno

        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "KTrack_PopulateSchemes_Switch ", category)
            Return Me.GetErrorcode(100, "Error occured while processing the Request")
            'código de retorno
        Finally

        End Try

    End Function


    ''' <summary>
    ''' Loads master data for new purchase registration from the KBOLT database. On a full result it
    ''' also marks the reply as encrypted and encodes the login mail ID before returning.
    ''' </summary>
    Public Function GetMasterData_Newpurchase(ByVal opt As String, ByVal fund As String, ByVal schemetype As String, ByVal plntype As String, ByVal customfund As String, ByVal scheme As String, ByVal plan As String, ByVal Requid As String) As DataSet
        Try
            Dim Encode As New EncodingDecoding
            Dim dst As New DataSet
            Dim sqlcmd = New SqlCommand
            Dim con As SqlConnection
            Dim da As SqlDataAdapter
            Dim constr As String = ""


            constr = ConfigurationManager.AppSettings("KBOLT").ToString
            con = New SqlConnection(Me.TamperProofStringDecode(constr, "KBCONSTR"))
            ' Unlike its neighbours, this call has a 600-second timeout.
            da = New SqlDataAdapter("ktrack_new_purchase_registration_masters_V17", con)

            da.SelectCommand.CommandType = Data.CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@option", SqlDbType.VarChar, 150).Value = opt
            da.SelectCommand.Parameters.Add("@FUND", SqlDbType.VarChar, 150).Value = fund
            da.SelectCommand.Parameters.Add("@Asset_Scheme_Type", SqlDbType.VarChar, 150).Value = schemetype
            da.SelectCommand.Parameters.Add("@PlnMode", SqlDbType.VarChar, 150).Value = plntype
            ' @i_customfund, @scheme and @plan are capped at 10 characters, so longer values are
            ' cut before they reach the procedure.
            da.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = customfund
            da.SelectCommand.Parameters.Add("@scheme", SqlDbType.VarChar, 10).Value = scheme
            da.SelectCommand.Parameters.Add("@plan", SqlDbType.VarChar, 10).Value = plan
            ' With no size given, ADO.NET takes the size from the value, so the whole Requid
            ' string is sent.
            da.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar).Value = Requid
            da.SelectCommand.CommandTimeout = 600
            da.Fill(dst)


            ' This branch assumes both tables have at least one row and that table 1 has a
            ' Login_MailID column. If either is missing, indexing throws and the error DataSet is
            ' returned.
            If dst.Tables.Count > 1 Then
                dst.Tables(0).TableName = "Dtinformation"
                ' The EncryptionFlag column is added on the client, and only the first row gets
                ' "Y"; any other rows in Dtinformation keep a null flag.
                dst.Tables(0).Columns.Add("EncryptionFlag", GetType(String))
                dst.Tables(0).Rows.Item(0).Item("EncryptionFlag") = "Y"
                dst.Tables(1).TableName = "DtData"
                ' Only the first row's mail ID is replaced with EncodingDecoding.Encode output.
                ' Later rows, if any, keep their plain value.
                dst.Tables(1).Rows.Item(0).Item("Login_MailID") = Encode.Encode(dst.Tables(1).Rows.Item(0).Item("Login_MailID").ToString)

            Else
                dst.Tables(0).TableName = "Dtinformation"
            End If
            Return dst

            'código de retorno
        Catch ex As Exception
            ' This failure path logs through WriteLog_WithRef with a fixed reference and the opt
            ' and fund values joined together.
            WriteLog_WithRef("33333", ex.Message, ex.Source, DateTime.Now.ToString, "GetUserData_New", opt & fund)
            Return Me.GetErrorcode(100, "Error occured while processing the Request")
            'código de retorno

        Finally


        End Try
    End Function

    ''' <summary>
    ''' Returns the investor profile for a fund and account number by running KTrack_GetProfile on
    ''' the KARVYMFS database.
    ''' </summary>
    Public Function GetProfile(ByVal fund As String, ByVal acno As String) As DataSet
        Try

            Dim Encode As New EncodingDecoding
            Dim dst As New DataSet
            Dim sqlcmd = New SqlCommand
            Dim constr = ConfigurationManager.AppSettings("KARVYMFS").ToString
            Dim con As New SqlConnection(Me.TamperProofStringDecode(constr, "KBCONSTR"))
            Dim da As SqlDataAdapter
            da = New SqlDataAdapter("KTrack_GetProfile", con)
            da.SelectCommand.CommandType = Data.CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar, 150).Value = fund
            da.SelectCommand.Parameters.Add("@Acno", SqlDbType.VarChar, 150).Value = acno
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(dst)

            If dst.Tables.Count > 1 Then
                dst.Tables(0).TableName = "Dtinformation"
                dst.Tables(1).TableName = "DtData"
            Else
                dst.Tables(0).TableName = "Dtinformation"
            End If

            Return dst
            'código de retorno

        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "GetInvDistFolio ", fund & "," & acno)
            Return Me.GetErrorcode(100, "Error occured while processing the Request")
            'código de retorno
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Asks KTrack_ValidateDateTime_V17 whether a transaction type and date with the given
    ''' timestamp is accepted for a scheme and plan. The connection is chosen by the fund code, as
    ''' in getOtherSchemesSwitch.
    ''' </summary>
    Public Function KTrack_ValidateDateTime(ByVal fund As String, ByVal scheme As String, ByVal plan As String, ByVal trtype As String, ByVal trdt As String, ByVal timestamp As String, ByVal o_ErrNo As String) As DataSet


        Try
            Dim Encode As New EncodingDecoding
            Dim dst As New DataSet
            Dim sqlcmd = New SqlCommand
            ' The AppSettings key is the fund code itself, so an unknown fund fails here before
            ' any query runs.
            Dim constr = ConfigurationManager.AppSettings(fund).ToString
            Dim con As New SqlConnection(Me.TamperProofStringDecode(constr, "KBCONSTR"))

            Dim da As SqlDataAdapter

            da = New SqlDataAdapter("KTrack_ValidateDateTime_V17", con)
            da.SelectCommand.CommandType = Data.CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 150).Value = fund
            da.SelectCommand.Parameters.Add("@scheme", SqlDbType.VarChar, 150).Value = scheme
            da.SelectCommand.Parameters.Add("@plan", SqlDbType.VarChar, 150).Value = plan
            da.SelectCommand.Parameters.Add("@trtype", SqlDbType.VarChar, 150).Value = trtype
            da.SelectCommand.Parameters.Add("@trdt", SqlDbType.VarChar, 150).Value = trdt
            da.SelectCommand.Parameters.Add("@timestamp", SqlDbType.VarChar, 150).Value = timestamp
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(dst)


            If dst.Tables.Count > 1 Then
                dst.Tables(0).TableName = "Dtinformation"
                dst.Tables(1).TableName = "DtData"
            Else
                dst.Tables(0).TableName = "Dtinformation"
            End If

            Return dst
            'código de retorno

        Catch ex As Exception
            ' Every argument, including o_ErrNo, is logged comma-separated so a failed check can
            ' be replayed from the log.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "KTrack_ValidateDateTime ", fund & "," & scheme & "," & plan & "," & trtype & "," & trdt & "," & timestamp & "," & o_ErrNo)
            Return Me.GetErrorcode(100, "Error occured while processing the Request")
            'código de retorno

        Finally

        End Try

    End Function

    ''' <summary>
    ''' Saves a temporary purchase or switch transaction in two steps. First it reads the investor
    ''' profile from KARVYMFS through KTrack_GetProfile_V17. Only if that profile is valid does it
    ''' call KTrack_Mob_PurSaveTempTran_V17 on KBOLT; otherwise it returns the profile reply
    ''' reshaped as the result.
    ''' </summary>
    Public Function KTrack_Mob_PurSaveTempTran(ByVal i_Fund As String, ByVal i_Scheme As String, ByVal i_Plan As String, ByVal i_Option As String, ByVal i_Acno As String, ByVal i_RedFlg As String, ByVal i_UntAmtFlg As String, ByVal i_UntAmtValue As String, ByVal i_Userid As String, ByVal i_InvDistFlag As String, ByVal i_Tfund As String, ByVal i_Tscheme As String, ByVal i_Tplan As String, ByVal i_Toption As String, ByVal i_Tacno As String, ByVal i_Agent As String, ByVal i_Mapinid As String, ByVal ARNCode As String, ByVal EUINFlag As String, ByVal Subbroker As String, ByVal SubbrokerArn As String, ByVal EuinCode As String, ByVal EuinValid As String, ByVal Otp As String, ByVal trtype As String, ByVal PanNo As String, ByVal Paymenttype As String, ByVal subarn As String, ByVal euindeclaration As String, ByVal BANKID As String, ByVal Name As String, ByVal Pan As String, ByVal IMEINO As String) As DataSet
        Try

            Dim Encode As New EncodingDecoding
            Dim dst As New DataSet
            Dim sqlcmd = New SqlCommand
            Dim con As SqlConnection
            Dim dap As SqlDataAdapter
            Dim da As SqlDataAdapter
            Dim ds As New DataSet
            Dim sqldataadapter As New SqlClient.SqlCommand
            Dim constr = ConfigurationManager.AppSettings("KARVYMFS").ToString
            Dim varmob As String
            Dim vername As String
            Dim varpan As String
            con = New SqlConnection(Me.TamperProofStringDecode(constr, "KBCONSTR"))
            dap = New SqlDataAdapter("KTrack_GetProfile_V17", con)
            dap.SelectCommand.CommandType = Data.CommandType.StoredProcedure
            dap.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar, 150).Value = i_Fund
            dap.SelectCommand.Parameters.Add("@Acno", SqlDbType.VarChar, 150).Value = i_Acno
            dap.SelectCommand.CommandTimeout = 1000
            dap.Fill(ds)
            ' VB's And evaluates every operand, so table 0 must have a row, and table 1 must exist
            ' with a row. If not, indexing throws and the catch returns the error DataSet. A
            ' profile missing the Error_Message column in table 1 fails the Contains test and goes
            ' to the Else branch.
            If ds.Tables.Count > 0 And ds.Tables(0).Rows(0)("Error_Message").ToString.ToUpper = "SUCCESS" And ds.Tables(1).Columns.Contains("Error_Message") And ds.Tables(1).Rows(0)("Error_Message").ToString.ToUpper <> "NO PROFILE DATA" Then
                ' The mobile, name and PAN are taken from the first profile row. Later rows are
                ' ignored.
                varmob = ds.Tables(1).Rows(0)("cm_mobile").ToString
                vername = ds.Tables(1).Rows(0)("cm_name").ToString
                varpan = ds.Tables(1).Rows(0)("cm_pangir").ToString
                Dim constr_ = ConfigurationManager.AppSettings("KBOLT").ToString
                ' The connection variable is reassigned to KBOLT, so the save runs against a
                ' different database from the profile lookup.
                con = New SqlConnection(Me.TamperProofStringDecode(constr_, "KBCONSTR"))
                da = New SqlDataAdapter("KTrack_Mob_PurSaveTempTran_V17", con)
                da.SelectCommand.CommandType = Data.CommandType.StoredProcedure
                da.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 150).Value = i_Fund
                da.SelectCommand.Parameters.Add("@i_Scheme", SqlDbType.VarChar, 150).Value = i_Scheme
                da.SelectCommand.Parameters.Add("@i_Plan", SqlDbType.VarChar, 150).Value = i_Plan
                da.SelectCommand.Parameters.Add("@i_Option", SqlDbType.VarChar, 150).Value = i_Option
                da.SelectCommand.Parameters.Add("@i_Acno", SqlDbType.VarChar, 150).Value = i_Acno
                da.SelectCommand.Parameters.Add("@i_RedFlg", SqlDbType.VarChar, 150).Value = i_RedFlg
                da.SelectCommand.Parameters.Add("@i_UntAmtFlg", SqlDbType.VarChar, 150).Value = i_UntAmtFlg
                da.SelectCommand.Parameters.Add("@i_UntAmtValue", SqlDbType.VarChar, 150).Value = i_UntAmtValue
                da.SelectCommand.Parameters.Add("@i_Userid", SqlDbType.VarChar, 150).Value = i_Userid
                da.SelectCommand.Parameters.Add("@i_InvDistFlag", SqlDbType.VarChar, 150).Value = i_InvDistFlag
                da.SelectCommand.Parameters.Add("@i_Tfund", SqlDbType.VarChar, 150).Value = i_Tfund
                da.SelectCommand.Parameters.Add("@i_Tscheme", SqlDbType.VarChar, 150).Value = i_Tscheme
                da.SelectCommand.Parameters.Add("@i_Tplan", SqlDbType.VarChar, 150).Value = i_Tplan
                da.SelectCommand.Parameters.Add("@i_Toption", SqlDbType.VarChar, 150).Value = i_Toption
                da.SelectCommand.Parameters.Add("@i_Tacno", SqlDbType.VarChar, 150).Value = i_Tacno
                da.SelectCommand.Parameters.Add("@i_Agent", SqlDbType.VarChar, 150).Value = i_Agent
                da.SelectCommand.Parameters.Add("@i_Mapinid", SqlDbType.VarChar, 150).Value = i_Mapinid
                da.SelectCommand.Parameters.Add("@ARNCode", SqlDbType.VarChar, 150).Value = ARNCode
                da.SelectCommand.Parameters.Add("@EUINFlag", SqlDbType.VarChar, 150).Value = EUINFlag
                da.SelectCommand.Parameters.Add("@Subbroker", SqlDbType.VarChar, 150).Value = Subbroker
                da.SelectCommand.Parameters.Add("@SubbrokerArn", SqlDbType.VarChar, 150).Value = SubbrokerArn
                da.SelectCommand.Parameters.Add("@EuinCode", SqlDbType.VarChar, 150).Value = EuinCode
                da.SelectCommand.Parameters.Add("@EuinValid", SqlDbType.VarChar, 150).Value = EuinValid
                da.SelectCommand.Parameters.Add("@Otp", SqlDbType.VarChar, 150).Value = Otp
                da.SelectCommand.Parameters.Add("@trtype", SqlDbType.VarChar, 150).Value = trtype
                ' @PanNo takes the PAN from the stored profile, not the PanNo argument. Likewise
                ' @Name below takes the profile name instead of the Name argument.
                da.SelectCommand.Parameters.Add("@PanNo", SqlDbType.VarChar, 150).Value = varpan
                da.SelectCommand.Parameters.Add("@Paymenttype", SqlDbType.VarChar, 150).Value = Paymenttype
                da.SelectCommand.Parameters.Add("@subarn", SqlDbType.VarChar, 150).Value = subarn
                da.SelectCommand.Parameters.Add("@euindeclaration", SqlDbType.VarChar, 150).Value = euindeclaration
                da.SelectCommand.Parameters.Add("@BANKID", SqlDbType.VarChar, 150).Value = BANKID
                ' The user id is sent twice, under @i_Userid and under @USERID.
                da.SelectCommand.Parameters.Add("@USERID", SqlDbType.VarChar, 150).Value = i_Userid
                da.SelectCommand.Parameters.Add("@Name", SqlDbType.VarChar, 150).Value = vername
                da.SelectCommand.Parameters.Add("@IMEINO", SqlDbType.VarChar, 150).Value = IMEINO
                da.SelectCommand.CommandTimeout = 1000
                da.Fill(dst)

                ' The save result gets the same table naming as the other methods, so callers read
                ' Dtinformation and DtData either way.
                If dst.Tables.Count > 1 Then
                    dst.Tables(0).TableName = "Dtinformation"
                    dst.Tables(1).TableName = "DtData"
                Else
                    dst.Tables(0).TableName = "Dtinformation"
                End If
            Else
                ' When the profile check fails, the profile reply itself becomes the result, so
                ' the caller sees the profile procedure's status in Dtinformation.
                dst = ds
                If dst.Tables.Count > 1 Then
                    dst.Tables(0).TableName = "Dtinformation"
                    ' An ID column is added so that a failed profile check has the same shape as a
                    ' save result. The profile's message is copied into it.
                    dst.Tables(1).Columns.Add("ID")
                    ' DataColumnCollection matches names without regard to case when no exact
                    ' match exists, so "id" finds the "ID" column just added. Only row 0 is
                    ' filled. If table 1 has no Error_Message column, this line throws and the
                    ' error DataSet is returned instead.
                    dst.Tables(1).Rows(0).Item("id") = dst.Tables(1).Rows(0).Item("Error_Message")
                    dst.Tables(1).TableName = "DtData"
                Else
                    dst.Tables(0).TableName = "Dtinformation"
                End If
            End If
            Return dst

            'código de retorno

        Catch ex As Exception
            ' The OTP is written as "****" so it never reaches the log. The caller's PanNo is
            ' logged, even though the profile PAN is what was sent.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "ktrack_mob_pursavetemptran ", i_Fund & "," & i_Scheme & "," & i_Plan & "," & i_Option & "," & i_Acno & "," & i_RedFlg & "," & i_UntAmtFlg & "," & i_UntAmtValue & "," & i_Userid & "," & i_InvDistFlag & "," & i_Tfund & "," & i_Tscheme & "," & i_Tplan & "," & i_Toption & "," & i_Tacno & "," & i_Agent & "," & i_Mapinid & "," & ARNCode & "," & EUINFlag & "," & Subbroker & "," & SubbrokerArn & "," & EuinCode & "," & EuinValid & "," & "****" & "," & trtype & "," & PanNo & "," & Paymenttype & "," & subarn & "," & euindeclaration & "," & BANKID)

            ' This message is lower-case, unlike the other methods, in case a caller compares the
            ' text exactly.
            Return Me.GetErrorcode(100, "error occured while processing the request")
            'código de retorno

        Finally

        End Try

    End Function

End Class
