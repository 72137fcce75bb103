' Runs stored procedures for user lookups and saves, distributor-added investors, notifications,
' instant-redemption checks and email/mobile lookups. Each function decodes a connection string
' from appSettings with TamperProofStringDecode and the key "KBCONSTR", fills a DataSet through a
' SqlDataAdapter and renames the first tables to Dtinformation and DtData. InstaRedemption_NEW and
' the two email/mobile lookups also add a one-row table with Error_Code "0", Error_Message
' "Success" and an empty EncryptionFlag. Exceptions become the result of GetErrorcode(100, ...);
' every function except InstaRedemption_NEW first logs the procedure name and its parameters
' through WriteLog_WithRef. The only state shared across calls is encodedConnection, which is set
' when a GetData instance is created and is used by fnGetEmailMobileData and fnGetEmailData.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web
Imports System.Web.Script.Serialization
Partial Public Class GetData
    ''' <summary>
    ''' Holds the encoded connection string that fnGetEmailMobileData and fnGetEmailData decode
    ''' (KBOLT, where the other change-request procedures run).
    ''' </summary>
    Dim encodedConnection As String = ConfigurationManager.AppSettings("KBOLT")

#Region "get person details migration"
    ''' <summary>
    ''' Only Userid reaches ktrack_getpersondet. Reqno only tags the log entry and the error text.
    ''' </summary>
    Public Function GetPersonDetails(ByVal Reqno As String, ByVal Fund As String, ByVal Userid As String) As DataSet
        Try
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim constr = ConfigurationManager.AppSettings("KARVYMFS").ToString()
            ' The connection is never opened here. Fill opens it for the call and closes it again
            ' because it starts closed.
            Dim con As New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            Dim da As New SqlDataAdapter("ktrack_getpersondet", con)
            da.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar, 100).Value = Userid
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' The timeout is in seconds, so a call can run for up to ten minutes before it throws
            ' and falls into the Catch block.
            da.SelectCommand.CommandTimeout = 600
            da.Fill(ds)
            ' Fill names its result sets Table, Table1, Table2 and so on. Only the first two are
            ' renamed, so a third result set keeps the name Table2. With one result set, that
            ' table alone becomes Dtinformation.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            Dim param = "@uid=" & Userid
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString(), "ktrack_getpersondet ", param)
            ' Reqno is joined to the message with no separator. For example, Reqno "R1" yields
            ' "R1Error occured while processing the Request".
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        Finally
        End Try
    End Function
#End Region
#Region "sp to check user acceptance for mfs and prisavo"
    ''' <summary>
    ''' Sends the user id and the acceptance flag to ktrack_user_migration_save and returns whatever
    ''' result sets it produces, named by the same rule as GetPersonDetails.
    ''' </summary>
    Public Function fn_Usermigrationsave(ByVal Reqno As String, ByVal Fund As String, ByVal Userid As String, ByVal Acceptanceflag As String) As DataSet
        Try
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim constr = ConfigurationManager.AppSettings("KARVYMFS").ToString()
            Dim con As New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            Dim da As New SqlDataAdapter("ktrack_user_migration_save", con)
            da.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar, 50).Value = Userid
            ' The declared size of 5 makes a longer flag go to the procedure cut to its first five
            ' characters. Likewise, @uid is capped at 50 characters here, not 100.
            da.SelectCommand.Parameters.Add("@uid_acceptance_flag", SqlDbType.VarChar, 5).Value = Acceptanceflag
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
            ' The log string records both inputs so the failing save can be traced by request
            ' number.
            Dim param = "@uid=" & Userid & " @uid_acceptance_flag " & Acceptanceflag
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString(), "ktrack_user_migration_save ", param)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        Finally
        End Try
    End Function
#End Region
#Region "Distributor Add Investor"
    ''' <summary>
    ''' Passes the investor's profile, credentials and distributor code to
    ''' Ktrack_Distributor_adduser. The string sizes below cap each value, so a 25-character
    ''' password reaches the procedure as its first 20 characters.
    ''' </summary>
    Public Function fn_DistributorAddUser(ByVal Reqno As String, ByVal Username As String, ByVal Fullname As String, ByVal Add1 As String, ByVal Add2 As String, ByVal City As String, ByVal Emailid As String, ByVal Password As String, ByVal tpin As String, ByVal distCode As String) As DataSet
        Try
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim constr = ConfigurationManager.AppSettings("KARVYMFS").ToString()
            Dim con As New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            Dim da As New SqlDataAdapter("Ktrack_Distributor_adduser", con)
            da.SelectCommand.Parameters.Add("@UserName", SqlDbType.VarChar, 40).Value = Username
            da.SelectCommand.Parameters.Add("@FullName", SqlDbType.VarChar, 80).Value = Fullname
            da.SelectCommand.Parameters.Add("@Add1", SqlDbType.VarChar, 100).Value = Add1
            da.SelectCommand.Parameters.Add("@Add2", SqlDbType.VarChar, 100).Value = Add2
            da.SelectCommand.Parameters.Add("@City", SqlDbType.VarChar, 50).Value = City
            da.SelectCommand.Parameters.Add("@Emailid", SqlDbType.VarChar, 255).Value = Emailid
            da.SelectCommand.Parameters.Add("@Password", SqlDbType.VarChar, 20).Value = Password
            da.SelectCommand.Parameters.Add("@tpin", SqlDbType.VarChar, 10).Value = tpin
            da.SelectCommand.Parameters.Add("@distCode", SqlDbType.VarChar, 10).Value = distCode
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
            ' Password and tpin are written as "****", so the log never holds the secrets
            ' themselves.
            Dim param = "@UserName=" & Username & ",@FullName=" & Fullname & ",@Add1=" & Add1 & "@Add2=" & Add2 & "@City=" & City & "@Emailid=" & Emailid & "@Password=" & "****" & "@tpin=" & "****"
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString(), "Ktrack_Distributor_adduser ", param)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Second step of the distributor flow: sends the user name, fund list, distributor code and
    ''' tpin to Ktrack_Distributor_adduserreg, and shapes the reply the same way as
    ''' fn_DistributorAddUser.
    ''' </summary>
    Public Function fn_DistributorAddUserReg(ByVal Reqno As String, ByVal Username As String, ByVal funds As String, ByVal distCode As String, ByVal tpin As String) As DataSet
        Try
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim constr = ConfigurationManager.AppSettings("KARVYMFS").ToString()
            Dim con As New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            Dim da As New SqlDataAdapter("Ktrack_Distributor_adduserreg", con)
            da.SelectCommand.Parameters.Add("@UserName ", SqlDbType.VarChar, 40).Value = Username
            ' The fund list is capped at 20 characters, so a longer list is truncated before the
            ' procedure sees it.
            da.SelectCommand.Parameters.Add("@funds", SqlDbType.VarChar, 20).Value = funds
            da.SelectCommand.Parameters.Add("@distCode", SqlDbType.VarChar, 20).Value = distCode
            da.SelectCommand.Parameters.Add("@tpin", SqlDbType.VarChar, 10).Value = tpin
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
            ' tpin is masked here in the same way as in fn_DistributorAddUser.
            Dim param = "@UserName=" & Username & ",@funds=" & funds & ",@distCode=" & distCode & "@tpin=" & "****"
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString(), "Ktrack_Distributor_adduserreg ", param)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Stores one notification through ktrack_Notifications_Save. It returns a String rather than a
    ''' DataSet, and it uses the same connection setting as encodedConnection because appSettings
    ''' keys are matched without regard to case.
    ''' </summary>
    Public Function Save_distnotofications(ByVal fund As String, ByVal notificationdt As String, ByVal trtype As String, ByVal msgheader As String, ByVal msg As String, ByVal entdt As String, ByVal userid As String, ByVal folio As String, ByVal refno As String, ByVal token As String, ByVal pan As String, ByVal url As String, os As String) As String
        Try
            Dim objEncode As New EncodingDecoding
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim constr = ConfigurationManager.AppSettings("kbolt").ToString()
            Dim con As New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            Dim da As New SqlDataAdapter("ktrack_Notifications_Save", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' No sizes are given for these parameters, so each length is taken from the value
            ' passed and nothing is truncated on this side.
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar).Value = fund
            da.SelectCommand.Parameters.Add("@date", SqlDbType.VarChar).Value = notificationdt
            da.SelectCommand.Parameters.Add("@trtype", SqlDbType.VarChar).Value = trtype
            da.SelectCommand.Parameters.Add("@msgheader", SqlDbType.VarChar).Value = msgheader
            da.SelectCommand.Parameters.Add("@msg", SqlDbType.VarChar).Value = msg
            da.SelectCommand.Parameters.Add("@entdt", SqlDbType.VarChar).Value = entdt
            da.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar).Value = userid
            da.SelectCommand.Parameters.Add("@acno", SqlDbType.VarChar).Value = folio
            da.SelectCommand.Parameters.Add("@ihno", SqlDbType.VarChar).Value = refno
            da.SelectCommand.Parameters.Add("@token", SqlDbType.VarChar).Value = token
            da.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar).Value = pan
            da.SelectCommand.Parameters.Add("@url", SqlDbType.VarChar).Value = url
            da.SelectCommand.Parameters.Add("@os", SqlDbType.VarChar).Value = os
            ' This call allows 1000 seconds, longer than the 600 used by the user and distributor
            ' procedures.
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
        Catch ex As Exception
            ' Every field except token is written to the log.
            Dim param = "@fund: " & fund & "notificationdt: " & notificationdt & "trtype" & trtype & "msgheader:" & msgheader & "msg:" & msg & "entdt:" & entdt & "userid:" & userid & "folio :" & folio & "REf Number:" & refno & "pan:" & pan & "url:" & url & "os:" & os
            ' There is no request number in this signature, so the log reference is an empty
            ' string and the error text carries no prefix.
            WriteLog_WithRef("", ex.Message, ex.Source, DateTime.Now.ToString(), "Save_distnotofications", param)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function

#End Region
#Region "InstaRedemption"
    ''' <summary>
    ''' Checks a folio for instant redemption. The fund code picks the connection, the procedure and
    ''' the parameter names. The reply is reshaped so callers always find an EligibleAmt column and
    ''' a success row first.
    ''' </summary>
    Public Function InstaRedemption_NEW(ByVal Fund As String, ByVal FolioNo As String, ByVal EligibleFlag As String, ByVal Output As String, ByVal scheme As String, ByVal pln As String) As DataSet
        Try
            ' A missing scheme or plan is sent as an empty string.
            If scheme = Nothing Then
                scheme = ""
            End If
            If pln = Nothing Then
                pln = ""
            End If
            Dim objEncode As New EncodingDecoding
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            ' The fund code is itself the appSettings key, so each fund needs its own encoded
            ' connection entry. A missing key makes ToString throw, and the call returns the
            ' generic error.
            Dim constr = ConfigurationManager.AppSettings(Fund).ToString()
            Dim con As New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            Dim da As SqlDataAdapter
            ' Fund "128" has its own procedure. Every other fund calls Validate_InstaRedemption.
            If Fund = "128" Then
                da = New SqlDataAdapter("Karvymfs_Rentenor_CommonServices_Validate_InstaRedemption_v1", con)
            Else
                da = New SqlDataAdapter("Validate_InstaRedemption", con)
            End If
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar, 4).Value = Fund
            da.SelectCommand.Parameters.Add("@FolioNo", SqlDbType.VarChar, 15).Value = FolioNo
            ' The two fund groups expect differently named parameters: @scheme/@pln versus
            ' @Scheme/@Plan. Each value is capped at two characters. Any fund outside both lists
            ' sends only @Fund and @FolioNo.
            If Fund = "108" Or Fund = "128" Then
                da.SelectCommand.Parameters.Add("@scheme", SqlDbType.VarChar, 2).Value = scheme
                da.SelectCommand.Parameters.Add("@pln", SqlDbType.VarChar, 2).Value = pln
            ElseIf Fund = "118" Or Fund = "129" Or Fund = "102" Or Fund = "176" Then
                da.SelectCommand.Parameters.Add("@Scheme", SqlDbType.VarChar, 2).Value = scheme
                da.SelectCommand.Parameters.Add("@Plan", SqlDbType.VarChar, 2).Value = pln
            End If
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            ' Adds BalAmount when the procedure did not return it, so the copy below always has a
            ' source column. A newly added column holds DBNull in existing rows.
            If Not ds.Tables(0).Columns.Contains("BalAmount") Then
                ds.Tables(0).Columns.Add("BalAmount")
            End If
            ' When EligibleAmt is absent, it is filled from the first row's BalAmount. For
            ' example, BalAmount 5000 gives EligibleAmt "5000". If BalAmount was itself just
            ' added, DBNull converts to an empty string.
            If Not ds.Tables(0).Columns.Contains("EligibleAmt") Then
                ds.Tables(0).Columns.Add("EligibleAmt")
                ds.Tables(0).Rows(0)("EligibleAmt") = ds.Tables(0).Rows(0)("BalAmount").ToString
            End If
            ' For fund "128", EligibleAmount from the procedure overrides EligibleAmt, even when
            ' EligibleAmt was returned directly.
            If Fund = "128" And ds.Tables(0).Columns.Contains("EligibleAmount") Then
                ds.Tables(0).Rows(0)("EligibleAmt") = ds.Tables(0).Rows(0)("EligibleAmount").ToString
            End If
            ' The reply is built fresh: the success table is added first and the procedure's
            ' tables are merged after it. Dtinformation is therefore the status row and DtData the
            ' procedure data, the reverse of the order in the email lookups below.
            Dim DsFinal As New DataSet
            If ds.Tables.Count > 0 Then
                Dim dt As New DataTable
                dt.Columns.Add("Error_Code")
                dt.Columns.Add("Error_Message")
                dt.Columns.Add("EncryptionFlag")

                Dim dr As DataRow = dt.NewRow()
                dr("Error_Code") = "0"
                dr("Error_Message") = "Success"
                dr("EncryptionFlag") = ""
                dt.Rows.Add(dr)
                DsFinal.Tables.Add(dt)
                DsFinal.Merge(ds)
                DsFinal.Tables(0).TableName = "Dtinformation"
                DsFinal.Tables(1).TableName = "DtData"
            Else
                DsFinal.Tables(0).TableName = "Dtinformation"
            End If
            Return DsFinal
        Catch ex As Exception
            ' This path writes no log entry, and its error text has no request number prefix.
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function
#End Region
#Region "get pan,email,mobile details"
    ''' <summary>
    ''' Looks up contact details for a PAN through ktrack_NCT_email_getmobile on the
    ''' encodedConnection database. The success table is appended after the procedure's result sets
    ''' rather than placed first.
    ''' </summary>
    Public Function fnGetEmailMobileData(ByVal Reqno As String, ByVal Pan As String, ByVal paramType As String, ByVal updateflag As String) As DataSet
        Try
            Dim objEncode As New EncodingDecoding
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            ' This uses the instance field rather than reading appSettings on each call, so every
            ' call on one GetData object shares the same encoded string.
            Dim con As New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim da As New SqlDataAdapter("ktrack_NCT_email_getmobile", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@Pan", SqlDbType.VarChar, 25).Value = Pan
            da.SelectCommand.Parameters.Add("@ParamType", SqlDbType.VarChar, 25).Value = paramType
            da.SelectCommand.Parameters.Add("@updateflag", SqlDbType.VarChar, 25).Value = updateflag
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            ' The status table is added last, so the renaming below depends on how many sets the
            ' procedure returned. With one result set, that set becomes Dtinformation and the
            ' status row becomes DtData. With two, the procedure's sets take both names and the
            ' status table stays third.
            If ds.Tables.Count > 0 Then
                Dim dt As New DataTable
                dt.Columns.Add("Error_Code")
                dt.Columns.Add("Error_Message")
                dt.Columns.Add("EncryptionFlag")

                Dim dr As DataRow = dt.NewRow()
                dr("Error_Code") = "0"
                dr("Error_Message") = "Success"
                dr("EncryptionFlag") = ""
                dt.Rows.Add(dr)
                ds.Tables.Add(dt)
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds

        Catch ex As Exception
            ' Only Pan and ParamType are logged; updateflag is not.
            Dim param = "@Pan=" & Pan & ",@ParamType=" & paramType
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString(), "ktrack_NCT_email_getmobile", param)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        Finally
        End Try
    End Function
#End Region
#Region "get email & mobile details"
    ''' <summary>
    ''' Sends a PAN with new and old contact values to ktrack_NCT_email on the encodedConnection
    ''' database. The reply is shaped exactly as in fnGetEmailMobileData, with the status table
    ''' appended last.
    ''' </summary>
    Public Function fnGetEmailData(ByVal Reqno As String, ByVal Pan As String, ByVal Email As String, ByVal Mobile As String, ByVal Paramtype As String, ByVal old_mobile As String, ByVal updateflag As String) As DataSet
        Try
            Dim objEncode As New EncodingDecoding
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim con As New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim da As New SqlDataAdapter("ktrack_NCT_email", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@Pan ", SqlDbType.VarChar, 25).Value = Pan
            da.SelectCommand.Parameters.Add("@Email ", SqlDbType.VarChar, 80).Value = Email
            ' Mobile is capped at 20 characters, while old_mobile below allows 50, so the same
            ' number can be cut on one parameter and not the other.
            da.SelectCommand.Parameters.Add("@Mobile ", SqlDbType.VarChar, 20).Value = Mobile
            da.SelectCommand.Parameters.Add("@ParamType", SqlDbType.VarChar, 50).Value = Paramtype
            da.SelectCommand.Parameters.Add("@old_mobile", SqlDbType.VarChar, 50).Value = old_mobile
            da.SelectCommand.Parameters.Add("@updateflag", SqlDbType.VarChar, 50).Value = updateflag
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            If ds.Tables.Count > 0 Then
                Dim dt As New DataTable
                dt.Columns.Add("Error_Code")
                dt.Columns.Add("Error_Message")
                dt.Columns.Add("EncryptionFlag")

                Dim dr As DataRow = dt.NewRow()
                dr("Error_Code") = "0"
                dr("Error_Message") = "Success"
                dr("EncryptionFlag") = ""
                dt.Rows.Add(dr)
                ds.Tables.Add(dt)
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds

        Catch ex As Exception
            ' Only the PAN goes to the log, so the email and mobile values of a failed call are
            ' not recorded.
            Dim param = "@Pan=" & Pan
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString(), "ktrack_NCT_email", param)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        Finally
        End Try
    End Function
#End Region

End Class
