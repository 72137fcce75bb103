' Runs stored procedures for investor profile, nominee, communication-detail, profile-image,
' notification, folio-by-mobile, NAV graph and exit-load requests, and returns their results as
' DataSets. Each method reads an app setting, passes it through TamperProofStringDecode to get a
' connection string, binds typed parameters to a SqlDataAdapter and fills a DataSet. Most methods
' first add an empty "Dtinformation" table with Error_Code and Error_Message columns. After the
' fill they record success or error in that table and rename the first result table "Dtdata". Any
' exception is written through WriteLog, and the method returns the DataSet from GetErrorcode(100,
' ...) in place of a result.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Data
Imports System.Text
Imports Newtonsoft.Json
Imports System.Configuration
Imports System.Web.UI
Imports System.Web.UI.WebControls
Partial Public Class GetData
    ''' <summary>
    ''' Saves one nominee for a PAN through ktrack_NomineeDetails_save_V17 on the KBOLT connection
    ''' and returns the procedure's result sets without adding a status table. Fund is used only in
    ''' the log line.
    ''' </summary>
    Public Function ProfileNomeneeADataSave(ByVal Fund As String, ByVal PAN As String, ByVal NomName As String, ByVal NomRelation As String, ByVal NomDOB As String, ByVal NomAdd As String, ByVal NomCity As String, ByVal NomState As String, ByVal NomCountry As String, ByVal NomPIN As String, ByVal Slno As String, ByVal customfund As String, ByVal guardianpan As String, ByVal guardianname As String) As DataSet
        Try
            Dim EncodeDecode As New EncodingDecoding
            Dim Ds As New DataSet
            Dim cmd As New SqlCommand()
            Dim KBOLT As String = ConfigurationManager.AppSettings("KBOLT").ToString()
            ' TamperProofStringDecode turns the stored setting into the connection string. If the
            ' key is missing, ToString on Nothing throws and the catch path returns the error
            ' DataSet.
            Dim con As New SqlConnection(TamperProofStringDecode(KBOLT, "KBCONSTR"))
            Dim da As New SqlDataAdapter("ktrack_NomineeDetails_save_V17", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' VarChar sizes cap what is sent: a PAN longer than 10 characters is cut to 10 by the
            ' parameter size, not rejected.
            da.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = PAN
            da.SelectCommand.Parameters.Add("@NomName", SqlDbType.VarChar, 50).Value = NomName
            da.SelectCommand.Parameters.Add("@NomRelation", SqlDbType.VarChar, 50).Value = NomRelation
            da.SelectCommand.Parameters.Add("@NomDOB", SqlDbType.VarChar, 50).Value = NomDOB
            da.SelectCommand.Parameters.Add("@NomAddress", SqlDbType.VarChar, 500).Value = NomAdd
            da.SelectCommand.Parameters.Add("@NomCity", SqlDbType.VarChar, 50).Value = NomCity
            da.SelectCommand.Parameters.Add("@NomState", SqlDbType.VarChar, 50).Value = NomState
            da.SelectCommand.Parameters.Add("@NomCountry", SqlDbType.VarChar, 50).Value = NomCountry
            da.SelectCommand.Parameters.Add("@NomPin", SqlDbType.VarChar, 10).Value = NomPIN
            da.SelectCommand.Parameters.Add("@slno", SqlDbType.VarChar, 10).Value = Slno
            da.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            da.SelectCommand.Parameters.Add("@GuardianPan", SqlDbType.VarChar, 20).Value = guardianpan
            da.SelectCommand.Parameters.Add("@GuardianName", SqlDbType.VarChar, 100).Value = guardianname
            da.SelectCommand.CommandTimeout = 1000
            ' Fill opens the closed connection, reads every result set into Ds as Table, Table1
            ' and so on, and closes the connection again.
            da.Fill(Ds)
            Return Ds
        Catch ex As Exception
            ' Logs the inputs joined with commas so the failing call can be rebuilt. Slno and
            ' customfund are not in this list.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "ktrack_NomineeDetails_save", Fund & "," & PAN & "," & NomName & "," & NomRelation & "," & NomDOB & "," & NomAdd & "," & NomCity & "," & NomState & "," & NomCountry & "," & NomPIN & "," & guardianname & "," & guardianpan)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Gets NAV graph data for a fund, scheme and plan. The connection string comes from the app
    ''' setting whose key is the trimmed fund code, so each fund can use its own database.
    ''' </summary>
    Public Function fnGetNavGraph(ByVal Fund As String, ByVal scheme As String, ByVal plan As String, ByVal flag As String) As DataSet
        Try
            Dim EncodeDecode As New EncodingDecoding
            Dim Ds As New DataSet
            Dim cmd As New SqlCommand()
            ' Trim only affects the lookup key. The untrimmed Fund is still sent as @fund, so "
            ' ABC" finds setting "ABC" but the procedure receives " ABC".
            Dim KARVYMFS As String = ConfigurationManager.AppSettings(Trim(Fund)).ToString()
            Dim con As New SqlConnection(TamperProofStringDecode(KARVYMFS, "KBCONSTR"))
            Dim da As New SqlDataAdapter("ktrack_navgraph_V17", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 6).Value = Fund
            da.SelectCommand.Parameters.Add("@scheme", SqlDbType.VarChar, 6).Value = scheme
            da.SelectCommand.Parameters.Add("@plan", SqlDbType.VarChar, 6).Value = plan
            da.SelectCommand.Parameters.Add("@flag", SqlDbType.VarChar, 2).Value = flag
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(Ds)
            Return Ds
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "ktrack_navgraph", Fund & "," & scheme & "," & plan)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Calculates exit load through ExitLoadCalculator. It converts the transaction date, adds a
    ''' status table and makes sure the result has a LoadAmount column, so callers always find that
    ''' column in Dtdata.
    ''' </summary>
    Public Function fncExitloadcalculate(ByVal Fund As String, ByVal scheme As String, ByVal plan As String, ByVal acno As String, ByVal units As String, ByVal amount As String, ByVal trdt As String, ByVal ttrtype As String) As DataSet
        Try
            Dim EncodeDecode As New EncodingDecoding
            Dim Ds As New DataSet
            Dim cmd As New SqlCommand()
            ' Swaps the first two slash-separated parts of the date. For example, "05/11/2020"
            ' becomes "11/05/2020", which turns day/month/year into month/day/year before the
            ' DateTime parameter parses it. A non-empty date with fewer than three parts throws on
            ' the index and ends in the catch path.
            If ((trdt <> "") And (trdt.Split("/").Length >= 0)) Then
                trdt = trdt.Split("/")(1) + "/" + trdt.Split("/")(0) + "/" + trdt.Split("/")(2)
            End If
            ' The status table is added before Fill, so it is table 0 and any procedure result
            ' starts at table 1.
            Dim errDt As New DataTable("Dtinformation")
            errDt.Columns.Add(New DataColumn("Error_Code", GetType(String)))
            errDt.Columns.Add(New DataColumn("Error_Message", GetType(String)))
            Ds.Tables.Add(errDt)
            Dim KARVYMFS As String = ConfigurationManager.AppSettings(Trim(Fund)).ToString()
            Dim con As New SqlConnection(TamperProofStringDecode(KARVYMFS, "KBCONSTR"))
            Dim da As New SqlDataAdapter("ExitLoadCalculator", con)

            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 6).Value = Fund
            da.SelectCommand.Parameters.Add("@scheme", SqlDbType.VarChar, 6).Value = scheme
            da.SelectCommand.Parameters.Add("@plan", SqlDbType.VarChar, 6).Value = plan
            da.SelectCommand.Parameters.Add("@acno", SqlDbType.VarChar, 15).Value = acno
            ' The string units and amount values are converted to Float when the command runs. A
            ' non-numeric string makes Fill throw, and the catch path returns the error DataSet.
            da.SelectCommand.Parameters.Add("@units", SqlDbType.Float, 2).Value = units
            da.SelectCommand.Parameters.Add("@Amount", SqlDbType.Float, 2).Value = amount
            da.SelectCommand.Parameters.Add("@trdt", SqlDbType.DateTime, 2).Value = trdt
            da.SelectCommand.Parameters.Add("@ttrtype", SqlDbType.VarChar, 2).Value = ttrtype
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(Ds)
            ' More than one table means the procedure returned at least one result set after the
            ' status table.
            If Ds.Tables.Count > 1 Then
                Ds.Tables(0).Rows.Add("0", "Success")

                Ds.Tables(1).TableName = "Dtdata"
                ' When the procedure gives no LoadAmount column, one is added and the first row is
                ' set to "0". If that result table has no rows, Rows(0) throws and the catch path
                ' runs.
                If Not Ds.Tables(1).Columns.Contains("LoadAmount") Then
                    Ds.Tables(1).Columns.Add("LoadAmount")

                    Ds.Tables(1).Rows(0)("LoadAmount") = "0"
                End If
            Else
                ' No result set came back. The status table gets a single row with code "1", and
                ' the next line sets the same code again on that row.
                Ds.Tables(0).Rows.Add("1", "Error")
                Ds.Tables(0).Rows(0)("Error_Code") = "1"
            End If
            Return Ds
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "ktrack_fncExitloadcalculate", Fund & "," & scheme & "," & plan & "," & acno & "," & units & "," & amount & "," & trdt & "," & ttrtype)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Returns the profile completion data for a user ID from ktrack_profile_percentage_V17,
    ''' wrapped in the Dtinformation/Dtdata pair. The lowercase "kbolt" key works here because
    ''' AppSettings lookups ignore case.
    ''' </summary>
    Public Function fnProfilepercentage(ByVal userId As String) As DataSet
        Try
            Dim EncodeDecode As New EncodingDecoding
            Dim Ds As New DataSet
            Dim cmd As New SqlCommand()
            Dim errDt As New DataTable("Dtinformation")
            errDt.Columns.Add(New DataColumn("Error_Code", GetType(String)))
            errDt.Columns.Add(New DataColumn("Error_Message", GetType(String)))
            Ds.Tables.Add(errDt)
            Dim KBOLT As String = ConfigurationManager.AppSettings("kbolt").ToString()
            Dim con As New SqlConnection(TamperProofStringDecode(KBOLT, "KBCONSTR"))
            Dim da As New SqlDataAdapter("ktrack_profile_percentage_V17", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@userid", SqlDbType.VarChar, 70).Value = userId
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(Ds)
            ' Success means the procedure returned at least one table. Only the first returned
            ' table is renamed Dtdata; any further tables keep their default names.
            If Ds.Tables.Count > 1 Then
                Ds.Tables(0).Rows.Add("0", "Success")
                Ds.Tables(1).TableName = "Dtdata"
            Else
                Ds.Tables(0).Rows.Add("1", "Error")
                Ds.Tables(0).Rows(0)("Error_Code") = "1"
            End If
            Return Ds
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "fnProfilepercentage", userId)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Reads communication details for a PAN, filtered by the custom fund code and ri_flg, and
    ''' returns them as Dtdata under a Dtinformation status row.
    ''' </summary>
    Public Function fnpancommunicatedtls(ByVal pan As String, ByVal customfund As String, ByVal ri_flg As String) As DataSet
        Try
            Dim EncodeDecode As New EncodingDecoding
            Dim Ds As New DataSet
            Dim cmd As New SqlCommand()
            Dim errDt As New DataTable("Dtinformation")
            errDt.Columns.Add(New DataColumn("Error_Code", GetType(String)))
            errDt.Columns.Add(New DataColumn("Error_Message", GetType(String)))
            Ds.Tables.Add(errDt)
            Dim KBOLT As String = ConfigurationManager.AppSettings("kbolt").ToString()
            Dim con As New SqlConnection(TamperProofStringDecode(KBOLT, "KBCONSTR"))
            Dim da As New SqlDataAdapter("ktrack_get_communicationdetails_bypan_V17", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' @pan is bound here with size 70, while the save method below binds it with size 10.
            da.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 70).Value = pan
            da.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            da.SelectCommand.Parameters.Add("@ri_flg", SqlDbType.VarChar, 10).Value = ri_flg
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(Ds)
            If Ds.Tables.Count > 1 Then
                Ds.Tables(0).Rows.Add("0", "Success")
                Ds.Tables(1).TableName = "Dtdata"
            Else
                Ds.Tables(0).Rows.Add("1", "Error")
                Ds.Tables(0).Rows(0)("Error_Code") = "1"
            End If
            Return Ds
        Catch ex As Exception
            ' Only the PAN is logged, not customfund or ri_flg.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "fnpancommunicatedtls", pan)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Saves email, phone and address for a PAN through ktrack_communicationdetails_save. It
    ''' reports success only if the procedure returns a result set; a save that returns no rows
    ''' still comes back with code "1".
    ''' </summary>
    Public Function fnsavepancommunicatedtls(ByVal pan As String, ByVal email As String, ByVal phone As String, ByVal address As String, ByVal customfund As String, ByVal Ri_flg As String) As DataSet
        Try
            Dim EncodeDecode As New EncodingDecoding
            Dim Ds As New DataSet
            Dim cmd As New SqlCommand()
            Dim errDt As New DataTable("Dtinformation")
            errDt.Columns.Add(New DataColumn("Error_Code", GetType(String)))
            errDt.Columns.Add(New DataColumn("Error_Message", GetType(String)))
            Ds.Tables.Add(errDt)
            Dim KBOLT As String = ConfigurationManager.AppSettings("kbolt").ToString()
            Dim con As New SqlConnection(TamperProofStringDecode(KBOLT, "KBCONSTR"))
            Dim da As New SqlDataAdapter("ktrack_communicationdetails_save", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = pan
            da.SelectCommand.Parameters.Add("@email", SqlDbType.VarChar, 70).Value = email
            da.SelectCommand.Parameters.Add("@phone", SqlDbType.VarChar, 20).Value = phone
            ' The address is cut to 150 characters by the parameter size.
            da.SelectCommand.Parameters.Add("@add", SqlDbType.VarChar, 150).Value = address
            da.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            da.SelectCommand.Parameters.Add("@ri_flg", SqlDbType.VarChar, 10).Value = Ri_flg
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(Ds)
            If Ds.Tables.Count > 1 Then
                Ds.Tables(0).Rows.Add("0", "Success")
                Ds.Tables(1).TableName = "Dtdata"
            Else
                Ds.Tables(0).Rows.Add("1", "Error")
                Ds.Tables(0).Rows(0)("Error_Code") = "1"
            End If
            Return Ds
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "fnsavepancommunicatedtls", pan)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Stores a profile image for a PAN. The image string is turned into its ASCII bytes and sent
    ''' as an Image parameter, so the stored bytes are the characters of the string itself, not a
    ''' decoded binary.
    ''' </summary>
    Public Function fnsaveprofileimage(ByVal pan As String, ByVal image As String) As DataSet
        Try
            Dim Bytes() As Byte
            ' Encoding.ASCII replaces each non-ASCII character with "?", so the string must
            ' already be ASCII text for the bytes to match it.
            Bytes = System.Text.Encoding.ASCII.GetBytes(image)
            Dim strm As New MemoryStream(Bytes)
            Dim br As New BinaryReader(strm)
            ' Reads the whole stream back, giving an array with the same bytes as Bytes. Its
            ' length is limited to Int32 by Convert.ToInt32.
            Dim var() As Byte = br.ReadBytes(Convert.ToInt32(strm.Length))

            Dim EncodeDecode As New EncodingDecoding
            Dim Ds As New DataSet
            Dim cmd As New SqlCommand()
            Dim errDt As New DataTable("Dtinformation")
            errDt.Columns.Add(New DataColumn("Error_Code", GetType(String)))
            errDt.Columns.Add(New DataColumn("Error_Message", GetType(String)))
            Ds.Tables.Add(errDt)
            Dim KBOLT As String = ConfigurationManager.AppSettings("kbolt").ToString()
            Dim con As New SqlConnection(TamperProofStringDecode(KBOLT, "KBCONSTR"))
            Dim da As New SqlDataAdapter("ktrack_image_save", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = pan
            ' The Image type is given no size, so the full byte array is sent.
            da.SelectCommand.Parameters.Add("@image", SqlDbType.Image).Value = var

            da.SelectCommand.CommandTimeout = 1000
            da.Fill(Ds)
            If Ds.Tables.Count > 1 Then
                Ds.Tables(0).Rows.Add("0", "Success")
                Ds.Tables(1).TableName = "Dtdata"
            Else
                Ds.Tables(0).Rows.Add("1", "Error")
                Ds.Tables(0).Rows(0)("Error_Code") = "1"
            End If
            Return Ds
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "fnsaveprofileimage", pan)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Returns notifications for a user ID. Unlike the methods above, no status table is added, so
    ''' on success table 0 is the procedure's first result and table 1 is renamed Dtdata.
    ''' </summary>
    Public Function fngetnotifications(ByVal uid As String) As DataSet
        Try
            Dim EncodeDecode As New EncodingDecoding
            Dim Ds As New DataSet
            Dim cmd As New SqlCommand()
            Dim KBOLT As String = ConfigurationManager.AppSettings("kbolt").ToString()
            Dim con As New SqlConnection(TamperProofStringDecode(KBOLT, "KBCONSTR"))
            Dim da As New SqlDataAdapter("KTRACK_getNotifications", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar, 50).Value = uid
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(Ds)
            ' Success here needs at least two procedure result sets, because there is no added
            ' status table in front of them.
            If Ds.Tables.Count > 1 Then
                Ds.Tables(1).TableName = "Dtdata"
            Else
                ' On failure, the row is added to the procedure's own first table. That table
                ' needs at least two columns that accept these values, and one of them must be
                ' named Error_Code. If no table came back at all, Tables(0) throws and the catch
                ' path returns the error DataSet.
                Ds.Tables(0).Rows.Add("1", "Error")
                Ds.Tables(0).Rows(0)("Error_Code") = "1"
            End If
            Return Ds
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "fngetnotifications", uid)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Looks up folios linked to a mobile number and PIN for a user. It always uses the KARVYMFS
    ''' setting; Fund is not sent to the procedure and appears only in the log line.
    ''' </summary>
    Public Function fnFoliowithmobile(ByVal Fund As String, ByVal Useid As String, ByVal Mobile As String, ByVal Pin As String, ByVal customfund As String) As DataSet
        Try
            Dim EncodeDecode As New EncodingDecoding
            Dim Ds As New DataSet
            Dim cmd As New SqlCommand()
            Dim KARVYMFS As String = ConfigurationManager.AppSettings("KARVYMFS").ToString()
            Dim con As New SqlConnection(TamperProofStringDecode(KARVYMFS, "KBCONSTR"))
            Dim da As New SqlDataAdapter("Ktrack_Smartservice_foliowithmobile_v17", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@i_Userid", SqlDbType.VarChar, 50).Value = Useid
            da.SelectCommand.Parameters.Add("@i_mobile", SqlDbType.VarChar, 10).Value = Mobile
            da.SelectCommand.Parameters.Add("@i_pin", SqlDbType.VarChar, 10).Value = Pin
            da.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            da.SelectCommand.CommandTimeout = 1000
            ' Returns the procedure's tables as they come, with no status table or renaming, so
            ' callers must know its raw result shape.
            da.Fill(Ds)
            Return Ds
        Catch ex As Exception
            ' The mobile number and PIN are logged in plain text along with the other inputs.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "fnFoliowithmobile", Fund & "," & Useid & "," & Mobile & "," &
                     Pin & "," & customfund)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try

    End Function

End Class
