' Wraps stored procedures behind public methods of the GetData partial class: an app-version
' check, saving, listing and deleting minor records, registering an emailed capital-gains report
' request, validating an account or bank number against a fund database, and a contact lookup.
' Each method decodes a connection string from an appSettings key with TamperProofStringDecode and
' runs one procedure through a SqlDataAdapter. Most methods then rename the first result table
' Dtinformation and any second table DtData. Each method catches its own exceptions, most log them
' through WriteLog_WithRef, and all build an error result with GetErrorcode and code 100.
' fn_minordtls and fn_Capitalgainsbyemail work on the class-level dsgetdata field, and
' fn_minordtls also on the class-level con, so that state stays on the instance between calls.
Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.ServiceModel.Activation
Imports System.Data.SqlClient
Imports System.Data
Imports Newtonsoft.Json.Linq
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.IO.Compression
Imports System.Web.Script.Serialization


Partial Public Class GetData
    ''' <summary>
    ''' Calls ktrack_updateapkver_pk with the given version and returns one string from the first
    ''' row of the first result table. It reads the Errormsg column when a version was passed and
    ''' the Ver column when Version is empty. With no result tables it returns an empty string. A
    ''' table with no rows throws on Rows(0), and the Catch handles it.
    ''' </summary>
    Public Function VersionUpdate(ByVal Version As String) As String
        Try
            Dim dtversn As New DataSet
            Dim cmd As New SqlCommand
            Dim constr1, apkVersn As String
            constr1 = System.Configuration.ConfigurationManager.AppSettings("KARVYMFS").ToString
            Dim VersCon = New SqlConnection(TamperProofStringDecode(constr1, "KBCONSTR"))
            Dim VersAdp = New SqlDataAdapter("ktrack_updateapkver_pk", VersCon)
            VersAdp.SelectCommand.Parameters.Add("@ver", SqlDbType.VarChar, 10).Value = Version
            VersAdp.SelectCommand.CommandType = CommandType.StoredProcedure
            VersAdp.SelectCommand.CommandTimeout = 600
            ' Fill opens the connection itself when it is closed and closes it again afterwards,
            ' so no explicit Open is needed here or in the other adapters below.
            VersAdp.Fill(dtversn)
            apkVersn = ""
            If dtversn.Tables.Count > 0 Then
                If Version <> "" Then
                    apkVersn = dtversn.Tables(0).Rows(0).Item("Errormsg").ToString
                Else
                    apkVersn = dtversn.Tables(0).Rows(0).Item("Ver").ToString
                End If
            Else
            End If
            Return apkVersn
        Catch ex As Exception
            Dim para1 As String = "@ver=" + Version
            ' This Catch does not call WriteLog_WithRef; the caller only gets GetErrorcode's
            ' code-100 result as the string return value.
            Return GetErrorcode(100, "Error occured while processing the Request")
        End Try
    End Function
    ''' <summary>
    ''' Saves one minor's details through ktrack_minordetailssave on the KBOLT database and returns
    ''' the procedure's tables. The pan value is upper-cased and trimmed, while the other values go
    ''' through as given. The result is the class-level dsgetdata, which is replaced with a new
    ''' DataSet on each call.
    ''' </summary>
    Public Function fn_minordtls(ByVal pan As String, ByVal name As String, ByVal dob As String, ByVal foliocreatdt As String, ByVal gender As String, ByVal slno As String, ByVal customfund As String) As DataSet

        ' i_Reqno stays empty, so the log entry and the error text from this method carry no
        ' reference prefix.
        Dim i_Reqno As String = ""
        Try

            ' Splitting on '/' and rejoining parts 0, 1 and 2 in the same order keeps the layout
            ' and drops anything after a third slash, so "AA/BB/CCCC/x" becomes "AA/BB/CCCC". A
            ' value with fewer than two slashes throws IndexOutOfRangeException, and the Catch
            ' logs it.
            If dob <> "" Then
                dob = dob.Split("/")(0) + "/" + dob.Split("/")(1) + "/" + dob.Split("/")(2)
            End If
            If foliocreatdt <> "" Then
                ' Applies the same three-part reshaping as for dob, with the same failure on too
                ' few slashes.
                foliocreatdt = foliocreatdt.Split("/")(0) + "/" + foliocreatdt.Split("/")(1) + "/" + foliocreatdt.Split("/")(2)
            End If

            ' Assigns the class-level con, so the connection object outlives this call; the
            ' adapter opens and closes it during Fill.
            con = New SqlConnection(TamperProofStringDecode(ConfigurationManager.AppSettings("KBOLT").ToString(), "KBCONSTR"))
            dsgetdata = New DataSet
            Using dtsrec As New SqlDataAdapter("ktrack_minordetailssave", con)
                dtsrec.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 15).Direction = ParameterDirection.Input
                dtsrec.SelectCommand.Parameters("@pan").Value = pan.ToUpper().Trim()
                dtsrec.SelectCommand.Parameters.Add("@minorname", SqlDbType.VarChar, 100).Direction = ParameterDirection.Input
                dtsrec.SelectCommand.Parameters("@minorname").Value = name
                dtsrec.SelectCommand.Parameters.Add("@dob", SqlDbType.VarChar, 20).Direction = ParameterDirection.Input
                dtsrec.SelectCommand.Parameters("@dob").Value = dob
                dtsrec.SelectCommand.Parameters.Add("@foliocreationdate", SqlDbType.VarChar, 20).Direction = ParameterDirection.Input
                dtsrec.SelectCommand.Parameters("@foliocreationdate").Value = foliocreatdt
                dtsrec.SelectCommand.Parameters.Add("@gender", SqlDbType.VarChar, 30).Direction = ParameterDirection.Input
                dtsrec.SelectCommand.Parameters("@gender").Value = gender
                dtsrec.SelectCommand.Parameters.Add("@slno", SqlDbType.VarChar, 30).Direction = ParameterDirection.Input
                dtsrec.SelectCommand.Parameters("@slno").Value = slno
                dtsrec.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Direction = ParameterDirection.Input
                dtsrec.SelectCommand.Parameters("@customfund").Value = customfund
                dtsrec.SelectCommand.CommandType = CommandType.StoredProcedure
                dtsrec.SelectCommand.CommandTimeout = 600
                ' Fill adds to the class-level dsgetdata over the class-level con, both set above.
                dtsrec.Fill(dsgetdata)
                ' Follows the convention used throughout this class: the first table becomes
                ' Dtinformation, the second DtData, and any later tables keep their default names.
                ' If the procedure returns no table at all, Tables(0) in the Else branch throws
                ' and the Catch takes over.
                If dsgetdata.Tables.Count > 1 Then
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                    dsgetdata.Tables(1).TableName = "DtData"
                Else
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                End If
            End Using
            Return dsgetdata
        Catch ex As Exception

            ' Builds the parameter trace for WriteLog_WithRef, which records the procedure name
            ' rather than the method name.
            Dim para1 As String = "@pan=" + pan + ",@minorname=" + name + ",@dob=" + dob + ",@foliocreationdate=" + foliocreatdt + ",@gender=" + gender + "@slno=" + slno + "@customfund=" + customfund
            WriteLog_WithRef(i_Reqno, ex.Message, ex.Source, DateTime.Now.ToString, "ktrack_minordetailssave", para1)
            Return GetErrorcode(100, i_Reqno + "Error occured while processing the Request")

        Finally

        End Try
    End Function
    ''' <summary>
    ''' Registers a request for a capital-gains statement to be emailed. It first draws a reference
    ''' number from WB99_GetNextRefno_Cons. It then passes that number with the dates, PAN,
    ''' distributor codes, email, zip password and statement flag to Karvymfs_247SplReports_Insert
    ''' and returns that procedure's tables. Both steps use the MFDWEB connection string on separate
    ''' connections.
    ''' </summary>
    Public Function fn_Capitalgainsbyemail(EmailID As String, Password As String, frmdt As String, todt As String, trtype As String, PAN As String, distUid As String, distCode As String, stmtFlag As String, customfund As String) As DataSet
        Dim Reqno As String = ""

        Try
            Dim constr1 As String = Convert.ToString(System.Configuration.ConfigurationManager.AppSettings("MFDWEB"))
            Using dscon = New SqlConnection(TamperProofStringDecode(constr1, "KBCONSTR"))
                Using dacon = New SqlDataAdapter("WB99_GetNextRefno_Cons", dscon)
                    dacon.SelectCommand.CommandType = CommandType.StoredProcedure
                    dacon.SelectCommand.Parameters.Add("@Ref_type", SqlDbType.VarChar, 20).Value = "WBCAP"
                    dacon.SelectCommand.CommandTimeout = 1000
                    ' Fills the class-level dsgetdata, which must already hold a DataSet here, or
                    ' Fill throws into the Catch. Its tables are cleared and it is disposed right
                    ' after, and a fresh DataSet is assigned before the insert runs.
                    dacon.Fill(dsgetdata)
                    If dsgetdata.Tables(0).Rows.Count > 0 Then
                        ' The reference is "WBCAP" plus the trimmed trno of the first row, so a
                        ' trno of " 123 " gives "WBCAP123". With no rows Reqno stays empty, and
                        ' the insert still runs with an empty @refno.
                        Reqno = "WBCAP" + Trim(dsgetdata.Tables(0).Rows(0).Item("trno"))
                    End If
                End Using
                dsgetdata.Tables.Clear()
                dsgetdata.Dispose()
            End Using
            If frmdt <> "" Then
                ' Swaps the first two slash-separated parts, so "AA/BB/CCCC" becomes "BB/AA/CCCC"
                ' (day/month/year to month/day/year). The same happens to todt below. Fewer than
                ' three parts throws into the Catch.
                frmdt = frmdt.Split("/")(1) + "/" + frmdt.Split("/")(0) + "/" + frmdt.Split("/")(2)
            End If
            If todt <> "" Then
                todt = todt.Split("/")(1) + "/" + todt.Split("/")(0) + "/" + todt.Split("/")(2)
            End If

            Using Cursql_ins As New SqlConnection(TamperProofStringDecode(constr1, "KBCONSTR"))
                Using cmd = New SqlCommand("Karvymfs_247SplReports_Insert", Cursql_ins)
                    cmd.Parameters.Add("@fund", SqlDbType.VarChar, 75).Direction = ParameterDirection.Input
                    ' An empty customfund sends the literal KCAP. Otherwise the code is wrapped in
                    ' single quotes, so "ABC" is sent as "'ABC'".
                    If customfund = "" Then
                        cmd.Parameters("@fund").Value = "KCAP"
                    Else
                        cmd.Parameters("@fund").Value = "'" + customfund + "'"
                    End If

                    cmd.Parameters.Add("@stDt", SqlDbType.VarChar, 40).Direction = ParameterDirection.Input
                    cmd.Parameters("@stDt").Value = frmdt
                    cmd.Parameters.Add("@endDt", SqlDbType.VarChar, 40).Direction = ParameterDirection.Input
                    cmd.Parameters("@endDt").Value = todt
                    cmd.Parameters.Add("@reptype", SqlDbType.VarChar, 12).Direction = ParameterDirection.Input
                    cmd.Parameters("@reptype").Value = ""
                    ' Visual Basic treats Nothing as an empty string when comparing strings, so
                    ' both tests ask the same thing. A non-empty distUid is sent as given, and an
                    ' empty or Nothing value becomes "CAP". The distCode block below follows the
                    ' same rule.
                    If distUid <> "" Or distUid <> Nothing Then
                        cmd.Parameters.Add("@distUid", SqlDbType.VarChar, 30).Direction = ParameterDirection.Input
                        cmd.Parameters("@distUid").Value = distUid
                    Else
                        cmd.Parameters.Add("@distUid", SqlDbType.VarChar, 30).Direction = ParameterDirection.Input
                        cmd.Parameters("@distUid").Value = "CAP"
                    End If
                    If distCode <> "" Or distCode <> Nothing Then
                        cmd.Parameters.Add("@distCode", SqlDbType.VarChar, 30).Direction = ParameterDirection.Input
                        cmd.Parameters("@distCode").Value = distCode
                    Else
                        cmd.Parameters.Add("@distCode", SqlDbType.VarChar, 30).Direction = ParameterDirection.Input
                        cmd.Parameters("@distCode").Value = "CAP"
                    End If

                    cmd.Parameters.Add("@refno", SqlDbType.VarChar, 15).Direction = ParameterDirection.Input
                    cmd.Parameters("@refno").Value = Reqno

                    cmd.Parameters.Add("@Email", SqlDbType.VarChar, 200).Direction = ParameterDirection.Input
                    cmd.Parameters("@Email").Value = EmailID
                    cmd.Parameters.Add("@zippwd", SqlDbType.VarChar, 20).Direction = ParameterDirection.Input
                    cmd.Parameters("@zippwd").Value = Password
                    cmd.Parameters.Add("@reptypedesc", SqlDbType.VarChar, 20).Direction = ParameterDirection.Input
                    cmd.Parameters("@reptypedesc").Value = ""
                    cmd.Parameters.Add("@EncType", SqlDbType.VarChar, 20).Direction = ParameterDirection.Input
                    cmd.Parameters("@EncType").Value = ""
                    cmd.Parameters.Add("@reportno", SqlDbType.VarChar, 20).Direction = ParameterDirection.Input
                    cmd.Parameters("@reportno").Value = ""
                    cmd.Parameters.Add("@PAN", SqlDbType.VarChar, 25).Direction = ParameterDirection.Input
                    cmd.Parameters("@PAN").Value = PAN
                    ' trtype = "" yields a Boolean, Convert.ToString turns it into "True" or
                    ' "False", and the If converts that back. So an empty trtype sends "WBCAP",
                    ' and any other value is sent unchanged.
                    If Convert.ToString(trtype = "") Then
                        cmd.Parameters.Add("@trtype", SqlDbType.VarChar, 20).Direction = ParameterDirection.Input
                        cmd.Parameters("@trtype").Value = "WBCAP"
                    Else
                        cmd.Parameters.Add("@trtype", SqlDbType.VarChar, 20).Direction = ParameterDirection.Input
                        cmd.Parameters("@trtype").Value = trtype
                    End If
                    cmd.Parameters.Add("@i_detailed", SqlDbType.VarChar, 50).Direction = ParameterDirection.Input
                    cmd.Parameters("@i_detailed").Value = stmtFlag

                    cmd.CommandType = CommandType.StoredProcedure
                    cmd.CommandTimeout = 600
                    ' The adapter runs cmd as its select command and opens and closes Cursql_ins
                    ' around Fill.
                    Using da As New SqlDataAdapter(cmd)
                        dsgetdata = New DataSet
                        da.Fill(dsgetdata)

                        If dsgetdata.Tables.Count > 1 Then
                            dsgetdata.Tables(0).TableName = "Dtinformation"
                            If dsgetdata.Tables(0).Columns.Contains("Error_Code") Then
                                ' When the first row's Error_Code is "0", a third table is
                                ' appended with Error_Code "0" and a message that carries Reqno.
                                ' It goes after the existing tables, so renaming Tables(1) below
                                ' is unaffected. A first table that has the column but no rows
                                ' throws on Rows(0) and goes to the Catch.
                                If dsgetdata.Tables(0).Rows(0)("Error_Code") = "0" Then
                                    Dim DT As New DataTable
                                    DT.Columns.Add("Error_Code")
                                    DT.Columns.Add("Error_Message")
                                    Dim row As DataRow
                                    row = DT.NewRow()
                                    row("Error_Code") = "0"
                                    row("Error_Message") = "Your request for the report has been successfully registered with the reference number:" + Reqno
                                    DT.Rows.Add(row)
                                    dsgetdata.Tables.Add(DT)
                                End If
                            End If
                            dsgetdata.Tables(1).TableName = "DtData"
                        Else
                            dsgetdata.Tables(0).TableName = "Dtinformation"
                        End If
                    End Using
                End Using
            End Using
            Return dsgetdata
        Catch ex As Exception
            ' frmdt and todt appear in the trace in whatever form they had when the exception
            ' occurred, reordered or not.
            Dim para1 As String = "@i_Emailid=" + EmailID + ",@stDt=" + frmdt + ",@endDt=" + todt + ",@refno=" + Reqno
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString, "fn_Capitalgainsbyemail", para1)
            ' Reqno, if it was already drawn before the failure, prefixes the error text.
            Return GetErrorcode(100, Reqno + "Error occured while processing the Request")
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Deletes the minor record chosen by PAN and serial number through ktrack_Minordetails_delete
    ''' on KBOLT and returns the procedure's tables under the usual names. Reqno is used only to tag
    ''' the log entry and the error text.
    ''' </summary>
    Public Function MinorDeleteByValues(ByVal Reqno As String, ByVal pan As String, ByVal slno As String) As DataSet
        Try
            Dim dtfolionodtls As New DataSet
            Dim cmdfolionodtls As New SqlCommand
            Dim constr As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString
            Dim Cursql = New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            Dim actdep = New SqlDataAdapter("dbo.ktrack_Minordetails_delete", Cursql)
            actdep.SelectCommand.Parameters.Add("@pan ", SqlDbType.VarChar, 10).Value = pan
            ' @slno is typed Int while slno is a String. The value is converted when the command
            ' runs, so a non-numeric slno fails and lands in the Catch.
            actdep.SelectCommand.Parameters.Add("@slno", SqlDbType.Int, 20).Value = slno
            actdep.SelectCommand.CommandType = CommandType.StoredProcedure
            actdep.SelectCommand.CommandTimeout = 600
            actdep.Fill(dtfolionodtls)

            If dtfolionodtls.Tables.Count > 1 Then
                dtfolionodtls.Tables(0).TableName = "Dtinformation"
                dtfolionodtls.Tables(1).TableName = "DtData"
            Else
                dtfolionodtls.Tables(0).TableName = "Dtinformation"
            End If
            Return dtfolionodtls


        Catch ex As Exception
            Dim para1 As String = "@pan=" + pan + ",@slno=" + slno
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString, "dbo.ktrack_Minordetails_delete ", para1)
            Return GetErrorcode(100, Reqno + "Error occured while processing the Request")
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Runs ktrack_get_minordetailsbypan_V17 with pan and customfund on KBOLT and returns the minor
    ''' records under the Dtinformation/DtData names. Unlike fn_minordtls, pan is passed without
    ''' upper-casing or trimming.
    ''' </summary>
    Public Function GetMinordetailsbyPAN(ByVal Reqno As String, ByVal pan As String, ByVal customfund As String) As DataSet
        Try

            Dim dtfolionodtls As New DataSet
            Dim cmdfolionodtls As New SqlCommand
            Dim constr As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString

            Dim Cursql = New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            Dim actdep = New SqlDataAdapter("ktrack_get_minordetailsbypan_V17", Cursql)
            actdep.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 15).Value = pan
            actdep.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            actdep.SelectCommand.CommandType = CommandType.StoredProcedure
            actdep.SelectCommand.CommandTimeout = 600
            actdep.Fill(dtfolionodtls)

            If dtfolionodtls.Tables.Count > 1 Then
                dtfolionodtls.Tables(0).TableName = "Dtinformation"
                dtfolionodtls.Tables(1).TableName = "DtData"
            Else
                dtfolionodtls.Tables(0).TableName = "Dtinformation"
            End If
            Return dtfolionodtls


        Catch ex As Exception
            ' Only pan goes into the log trace; customfund is not recorded.
            Dim para1 As String = "@pan=" + pan
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString, "ktrack_get_minordetailsbypan_V17", para1)
            Return GetErrorcode(100, Reqno + "Error occured while processing the Request")
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Runs WB99_RMFPOM_NEWNFO_PANValidNEW with Acno against a fund database. The Fund argument is
    ''' itself the appSettings key of the connection string, so each fund needs its own entry. A
    ''' missing key makes ToString throw, and the Catch returns the code-100 error.
    ''' </summary>
    Public Function verifypanByValues(ByVal Reqno As String, ByVal Fund As String, ByVal Acno As String) As DataSet
        Try

            Dim dsgetdata = New DataSet
            Dim cmdgetdata = New SqlCommand
            ' The setting is a String compared with the Integer 1, so Visual Basic converts it to
            ' a number. "1" runs the query, any other number skips it, and a non-numeric value
            ' throws into the Catch.
            If System.Configuration.ConfigurationManager.AppSettings("providerMFDWEB").ToString = 1 Then
                Dim constr As String = System.Configuration.ConfigurationManager.AppSettings(Fund).ToString
                Dim cursql_consol = New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
                Dim actdep1 = New SqlDataAdapter("WB99_RMFPOM_NEWNFO_PANValidNEW", cursql_consol)
                actdep1.SelectCommand.Parameters.Add("@i_Acno ", SqlDbType.VarChar, 120).Value = Acno
                actdep1.SelectCommand.CommandType = CommandType.StoredProcedure
                actdep1.SelectCommand.CommandTimeout = 600
                actdep1.Fill(dsgetdata)
                If dsgetdata.Tables.Count > 1 Then
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                    dsgetdata.Tables(1).TableName = "DtData"
                Else
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                End If
                Return dsgetdata
            End If

        Catch ex As Exception
            ' This Catch builds the error result without calling WriteLog_WithRef.
            Return GetErrorcode(100, Reqno + "Error occured while processing the Request")
        End Try
        ' The dataset declared inside Try is out of scope here, so this returns a new empty
        ' dataset. That happens when providerMFDWEB is not 1.
        Return New DataSet
    End Function
    ''' <summary>
    ''' Follows the same flow as verifypanByValues against the same Fund-keyed connection and
    ''' providerMFDWEB switch. It runs wb99_RMFPOM_validateBankAccountNumber with both Acno and
    ''' bnkacno.
    ''' </summary>
    Public Function verifyAcnoByValues(ByVal Reqno As String, ByVal Fund As String, ByVal Acno As String, bnkacno As String) As DataSet
        Dim strsql As String
        Try

            Dim dsgetdata = New DataSet
            Dim cmdgetdata = New SqlCommand
            If System.Configuration.ConfigurationManager.AppSettings("providerMFDWEB").ToString = 1 Then
                Dim constr As String = System.Configuration.ConfigurationManager.AppSettings(Fund).ToString
                Dim cursql_consol = New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
                Dim actdep1 = New SqlDataAdapter("wb99_RMFPOM_validateBankAccountNumber", cursql_consol)
                actdep1.SelectCommand.Parameters.Add("@i_Acno ", SqlDbType.VarChar, 120).Value = Acno
                actdep1.SelectCommand.Parameters.Add("@bnkno ", SqlDbType.VarChar, 120).Value = bnkacno
                actdep1.SelectCommand.CommandType = CommandType.StoredProcedure
                actdep1.SelectCommand.CommandTimeout = 600
                actdep1.Fill(dsgetdata)
                If dsgetdata.Tables.Count > 1 Then
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                    dsgetdata.Tables(1).TableName = "DtData"
                Else
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                End If
                Return dsgetdata
            End If

        Catch ex As Exception
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString, "wb99_RMFPOM_validateBankAccountNumber", strsql)
            Return GetErrorcode(100, Reqno + "Error occured while processing the Request")
        End Try
        ' Reached only when providerMFDWEB is a number other than 1; the caller then gets a
        ' DataSet with no tables.
        Return New DataSet
    End Function
    ''' <summary>
    ''' Runs ktrack_getcontactdet with Invname on the KARVYMFS database and returns its tables under
    ''' the usual names. Reqno is used only to tag the log entry and the error text.
    ''' </summary>
    Public Function GetcontactDetails(ByVal Reqno As String, ByVal Fund As String, ByVal Invname As String) As DataSet
        Try

            Dim dsgetdata = New DataSet
            Dim cmdgetdata = New SqlCommand
            Dim constr As String = System.Configuration.ConfigurationManager.AppSettings("KARVYMFS").ToString
            Dim Cursql = New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            Dim actdep1 = New SqlDataAdapter("ktrack_getcontactdet", Cursql)
            actdep1.SelectCommand.Parameters.Add("@invname", SqlDbType.VarChar, 100).Value = Invname
            actdep1.SelectCommand.CommandType = CommandType.StoredProcedure
            actdep1.SelectCommand.CommandTimeout = 600
            actdep1.Fill(dsgetdata)
            If dsgetdata.Tables.Count > 1 Then
                dsgetdata.Tables(0).TableName = "Dtinformation"
                dsgetdata.Tables(1).TableName = "DtData"
            Else
                dsgetdata.Tables(0).TableName = "Dtinformation"
            End If
            Return dsgetdata

        Catch ex As Exception
            ' The log trace records Invname under the procedure's parameter name, and the
            ' procedure name is logged with a trailing space.
            Dim para1 As String = "@invname=" + Invname
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString, "ktrack_getcontactdet ", para1)
            Return GetErrorcode(100, Reqno + "Error occured while processing the Request")
        Finally

        End Try
    End Function
End Class
