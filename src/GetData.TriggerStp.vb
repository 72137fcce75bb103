' Two data-access methods that each run one SQL Server stored procedure through a SqlDataAdapter
' and return its result sets as a DataSet, naming the first table "Dtinformation" and the second
' "DtData". Each call builds its own connection from an encoded app setting passed to
' TamperProofStringDecode with "KBCONSTR", so the methods share no state and need no call order.
' The first normalises blank trigger inputs and strips "%" from the fall percentages before
' binding; the second binds folio lookup filters. On any exception both log the request number,
' procedure name and a joined parameter string through WriteLog_WithRef and return the DataSet
' cast from GetErrorcode(100, ...) instead of rethrowing.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Web.Mail
Imports System.Configuration
Imports System.Web.HttpServerUtility
Imports System.Web.UI
Imports System.Web
Imports System.Security.Cryptography



Partial Public Class GetData

    ''' <summary>
    ''' Sends one trigger request to ktrack_triggerdetails_save_powerstp. It first replaces blank
    ''' values with "0", then cuts each fall percentage at its first "%", and then binds the inputs
    ''' as VarChar parameters. Callers always get a DataSet back: the procedure's result sets on
    ''' success, or the error reply from the Catch block.
    ''' </summary>
    Public Function KtrackTriggerDetails(ByVal ReqNo As String, ByVal fund As String, ByVal fscheme As String, ByVal fplan As String, ByVal foption As String, ByVal facno As String, ByVal tscheme As String, ByVal tplan As String, ByVal toption As String, ByVal tacno As String, _
                      ByVal indextype As String, ByVal entby As String, ByVal applrecdt As String, ByVal rcpno As String, ByVal trgihno As String, ByVal indxfallper1 As String, ByVal indxfallamt1 As String, ByVal indxfallper2 As String, ByVal indxfallamt2 As String, ByVal indxfallper3 As String, ByVal indxfallamt3 As String, ByVal indxfallper4 As String, ByVal indxfallamt4 As String, ByVal indxfallper5 As String, ByVal indxfallamt5 As String, ByVal indxfallper6 As String, ByVal indxfallamt6 As String, ByVal indxfallper7 As String, ByVal indxfallamt7 As String, ByVal indxfallper8 As String, ByVal indxfallamt8 As String, ByVal indxfallper9 As String, ByVal indxfallamt9 As String, ByVal indxfallper10 As String, ByVal indxfallamt10 As String, ByVal Effromdt As String, ByVal Eftodt As String, ByVal autostptype As String, ByVal autostptype1 As String, ByVal agent As String, ByVal euin As String, ByVal subbroker As String, ByVal arnsubBrokerCode As String, ByVal branch As String, ByVal barcode As String, ByVal slno As String, ByVal NumofTimes As String, ByVal CancelReason As String, ByVal imagepath As String, ByVal Trtype As String) As DataSet
        Try

            ' Because the string parameter receives the Integer 0, it is stored as the text "0".
            ' VB string equality treats Nothing as equal to "", so a Nothing argument is replaced
            ' too, while a value of only spaces such as " " is kept unchanged.
            If trgihno = "" Then
                trgihno = 0
            End If

            ' Each of the ten percent/amount pairs is defaulted the same way, so the Split calls
            ' below never run on Nothing and the procedure gets "0" rather than an empty value for
            ' an unused level.
            If indxfallper1 = "" Then
                indxfallper1 = 0
            End If

            If indxfallamt1 = "" Then
                indxfallamt1 = 0
            End If

            If indxfallper2 = "" Then
                indxfallper2 = 0
            End If

            If indxfallamt2 = "" Then
                indxfallamt2 = 0
            End If


            If indxfallper3 = "" Then
                indxfallper3 = 0
            End If

            If indxfallamt3 = "" Then
                indxfallamt3 = 0
            End If

            If indxfallper4 = "" Then
                indxfallper4 = 0
            End If

            If indxfallamt4 = "" Then
                indxfallamt4 = 0
            End If


            If indxfallper5 = "" Then
                indxfallper5 = 0
            End If

            If indxfallamt5 = "" Then
                indxfallamt5 = 0
            End If

            If indxfallper6 = "" Then
                indxfallper6 = 0
            End If

            If indxfallamt6 = "" Then
                indxfallamt6 = 0
            End If

            If indxfallper7 = "" Then
                indxfallper7 = 0
            End If

            If indxfallamt7 = "" Then
                indxfallamt7 = 0
            End If

            If indxfallper8 = "" Then
                indxfallper8 = 0
            End If

            If indxfallamt8 = "" Then
                indxfallamt8 = 0
            End If

            If indxfallper9 = "" Then
                indxfallper9 = 0
            End If

            If indxfallamt9 = "" Then
                indxfallamt9 = 0
            End If


            If indxfallper10 = "" Then
                indxfallper10 = 0
            End If

            If indxfallamt10 = "" Then
                indxfallamt10 = 0
            End If


            ' Keeps only the text before the first "%". For example, "12.5%" becomes "12.5", and
            ' "12.5" with no sign stays as it is. The comparison with 0 converts the text to a
            ' number, so a non-numeric value such as "abc%" throws and ends in the error reply. A
            ' zero value such as "0%" is trimmed in the same way.
            If indxfallper1.Split("%")(0) <> 0 OrElse indxfallper1.Split("%")(0) = 0 Then
                indxfallper1 = indxfallper1.Split("%")(0)
            End If

            ' Levels 2 to 10 are trimmed the same way in order, so a non-numeric value at one
            ' level leaves the later levels untrimmed when the Catch logs them. Amounts get no
            ' trimming and reach the procedure as given.
            If indxfallper2.Split("%")(0) <> 0 OrElse indxfallper2.Split("%")(0) = 0 Then
                indxfallper2 = indxfallper2.Split("%")(0)
            End If

            If indxfallper3.Split("%")(0) <> 0 OrElse indxfallper3.Split("%")(0) = 0 Then
                indxfallper3 = indxfallper3.Split("%")(0)
            End If


            If indxfallper4.Split("%")(0) <> 0 OrElse indxfallper4.Split("%")(0) = 0 Then
                indxfallper4 = indxfallper4.Split("%")(0)
            End If

            If indxfallper5.Split("%")(0) <> 0 OrElse indxfallper5.Split("%")(0) = 0 Then
                indxfallper5 = indxfallper5.Split("%")(0)
            End If

            If indxfallper6.Split("%")(0) <> 0 OrElse indxfallper6.Split("%")(0) = 0 Then
                indxfallper6 = indxfallper6.Split("%")(0)
            End If

            If indxfallper7.Split("%")(0) <> 0 OrElse indxfallper7.Split("%")(0) = 0 Then
                indxfallper7 = indxfallper7.Split("%")(0)
            End If

            If indxfallper8.Split("%")(0) <> 0 OrElse indxfallper8.Split("%")(0) = 0 Then
                indxfallper8 = indxfallper8.Split("%")(0)
            End If

            If indxfallper9.Split("%")(0) <> 0 OrElse indxfallper9.Split("%")(0) = 0 Then
                indxfallper9 = indxfallper9.Split("%")(0)
            End If

            If indxfallper10.Split("%")(0) <> 0 OrElse indxfallper10.Split("%")(0) = 0 Then
                indxfallper10 = indxfallper10.Split("%")(0)
            End If


            Dim savekt As New DataSet
            Dim CmParameters As New SqlCommand
            ' The setting key is fixed for this method, unlike GetSchemeDetailsByFolio, which
            ' picks the key by fund. If "KBOLT" is missing, calling ToString on Nothing throws and
            ' the Catch returns the error reply.
            Dim encodedConnection As String = ConfigurationManager.AppSettings("KBOLT").ToString
            ' The connection is only constructed here and is never opened explicitly; Fill below
            ' opens it and closes it again.
            Dim Con As New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim savekt1 As New SqlDataAdapter("ktrack_triggerdetails_save_powerstp", Con)

            savekt1.SelectCommand.CommandType = CommandType.StoredProcedure
            ' The sizes cap what is sent: a fund longer than 10 characters, or any later value
            ' longer than 25, is cut to that length rather than rejected.
            savekt1.SelectCommand.Parameters.Add("@i_fund", SqlDbType.VarChar, 10).Value = fund
            savekt1.SelectCommand.Parameters.Add("@i_fscheme", SqlDbType.VarChar, 25).Value = fscheme
            savekt1.SelectCommand.Parameters.Add("@i_fplan", SqlDbType.VarChar, 25).Value = fplan
            savekt1.SelectCommand.Parameters.Add("@i_foption", SqlDbType.VarChar, 25).Value = foption
            savekt1.SelectCommand.Parameters.Add("@i_facno", SqlDbType.VarChar, 25).Value = facno
            savekt1.SelectCommand.Parameters.Add("@i_tscheme", SqlDbType.VarChar, 25).Value = tscheme
            savekt1.SelectCommand.Parameters.Add("@i_tplan", SqlDbType.VarChar, 25).Value = tplan
            savekt1.SelectCommand.Parameters.Add("@i_toption", SqlDbType.VarChar, 25).Value = toption
            savekt1.SelectCommand.Parameters.Add("@i_tacno", SqlDbType.VarChar, 25).Value = tacno



            savekt1.SelectCommand.Parameters.Add("@i_indextype", SqlDbType.VarChar, 25).Value = indextype
            savekt1.SelectCommand.Parameters.Add("@i_entby", SqlDbType.VarChar, 25).Value = entby
            savekt1.SelectCommand.Parameters.Add("@i_applrecdt", SqlDbType.VarChar, 25).Value = applrecdt
            savekt1.SelectCommand.Parameters.Add("@i_rcpno", SqlDbType.VarChar, 25).Value = rcpno
            ' A blank trigger number reaches the procedure as the text "0" because of the
            ' defaulting above, not as an empty string.
            savekt1.SelectCommand.Parameters.Add("@i_trgihno", SqlDbType.VarChar, 25).Value = trgihno
            ' Percentages arrive here without the "%" sign, so "12.5%" is sent as "12.5".
            savekt1.SelectCommand.Parameters.Add("@i_indxfallper1", SqlDbType.VarChar, 25).Value = indxfallper1
            savekt1.SelectCommand.Parameters.Add("@i_indxfallamt1", SqlDbType.VarChar, 25).Value = indxfallamt1
            savekt1.SelectCommand.Parameters.Add("@i_indxfallper2", SqlDbType.VarChar, 25).Value = indxfallper2
            savekt1.SelectCommand.Parameters.Add("@i_indxfallamt2", SqlDbType.VarChar, 25).Value = indxfallamt2
            savekt1.SelectCommand.Parameters.Add("@i_indxfallper3", SqlDbType.VarChar, 25).Value = indxfallper3
            savekt1.SelectCommand.Parameters.Add("@i_indxfallamt3", SqlDbType.VarChar, 25).Value = indxfallamt3
            savekt1.SelectCommand.Parameters.Add("@i_indxfallper4", SqlDbType.VarChar, 25).Value = indxfallper4
            savekt1.SelectCommand.Parameters.Add("@i_indxfallamt4", SqlDbType.VarChar, 25).Value = indxfallamt4
            savekt1.SelectCommand.Parameters.Add("@i_indxfallper5", SqlDbType.VarChar, 25).Value = indxfallper5
            savekt1.SelectCommand.Parameters.Add("@i_indxfallamt5", SqlDbType.VarChar, 25).Value = indxfallamt5
            savekt1.SelectCommand.Parameters.Add("@i_indxfallper6", SqlDbType.VarChar, 25).Value = indxfallper6
            savekt1.SelectCommand.Parameters.Add("@i_indxfallamt6", SqlDbType.VarChar, 25).Value = indxfallamt6
            savekt1.SelectCommand.Parameters.Add("@i_indxfallper7", SqlDbType.VarChar, 25).Value = indxfallper7
            savekt1.SelectCommand.Parameters.Add("@i_indxfallamt7", SqlDbType.VarChar, 25).Value = indxfallamt7
            savekt1.SelectCommand.Parameters.Add("@i_indxfallper8", SqlDbType.VarChar, 25).Value = indxfallper8
            savekt1.SelectCommand.Parameters.Add("@i_indxfallamt8", SqlDbType.VarChar, 25).Value = indxfallamt8
            savekt1.SelectCommand.Parameters.Add("@i_indxfallper9", SqlDbType.VarChar, 25).Value = indxfallper9
            savekt1.SelectCommand.Parameters.Add("@i_indxfallamt9", SqlDbType.VarChar, 25).Value = indxfallamt9
            savekt1.SelectCommand.Parameters.Add("@i_indxfallper10", SqlDbType.VarChar, 25).Value = indxfallper10
            savekt1.SelectCommand.Parameters.Add("@i_indxfallamt10", SqlDbType.VarChar, 25).Value = indxfallamt10
            savekt1.SelectCommand.Parameters.Add("@i_Effromdt", SqlDbType.VarChar, 25).Value = Effromdt
            savekt1.SelectCommand.Parameters.Add("@i_Eftodt", SqlDbType.VarChar, 25).Value = Eftodt
            savekt1.SelectCommand.Parameters.Add("@i_autostptype", SqlDbType.VarChar, 25).Value = autostptype
            savekt1.SelectCommand.Parameters.Add("@i_agent", SqlDbType.VarChar, 25).Value = agent
            savekt1.SelectCommand.Parameters.Add("@i_euin", SqlDbType.VarChar, 25).Value = euin
            savekt1.SelectCommand.Parameters.Add("@i_subbroker", SqlDbType.VarChar, 25).Value = subbroker
            savekt1.SelectCommand.Parameters.Add("@i_arnsubBrokerCode", SqlDbType.VarChar, 25).Value = arnsubBrokerCode
            savekt1.SelectCommand.Parameters.Add("@i_branch", SqlDbType.VarChar, 25).Value = branch
            savekt1.SelectCommand.Parameters.Add("@i_barcode", SqlDbType.VarChar, 25).Value = barcode
            savekt1.SelectCommand.Parameters.Add("@i_slno", SqlDbType.VarChar, 25).Value = slno
            savekt1.SelectCommand.Parameters.Add("@i_NumofTimes", SqlDbType.VarChar, 25).Value = NumofTimes
            savekt1.SelectCommand.Parameters.Add("@i_CancelReason", SqlDbType.VarChar, 25).Value = CancelReason
            savekt1.SelectCommand.Parameters.Add("@i_imagepath", SqlDbType.VarChar, 25).Value = imagepath
            savekt1.SelectCommand.Parameters.Add("@i_Trtype", SqlDbType.VarChar, 25).Value = Trtype

            ' The timeout is in seconds, so 1000 allows about 16.7 minutes, against the SqlCommand
            ' default of 30 seconds.
            savekt1.SelectCommand.CommandTimeout = 1000
            ' Fill opens the closed connection, runs the procedure, adds one DataTable per result
            ' set and closes the connection again.
            savekt1.Fill(savekt)
            ' With two or more result sets, the first two are renamed and any further ones keep
            ' the default names Fill gives, such as "Table2". If the procedure returns no result
            ' set, Tables(0) throws and the Catch returns the error reply.
            If savekt.Tables.Count > 1 Then
                savekt.Tables(0).TableName = "Dtinformation"
                savekt.Tables(1).TableName = "DtData"
            Else
                savekt.Tables(0).TableName = "Dtinformation"
            End If
            Return savekt

        Catch ex As Exception
            ' The values are read at failure time, so steps already done show up in the log. For
            ' example, if the third percentage is "abc%", levels 1 and 2 appear trimmed (for
            ' example "12.5"), blanks appear as "0", and levels 3 to 10 keep their raw text.
            Dim details As String = "fund=" & fund & ",fscheme=" & fscheme & ",fplan=" & fplan & ",foption=" & foption & ",facno=" & facno & ",tscheme=" & tscheme & ",tplan=" & tplan & ",toption=" & toption & ",tacno=" & tacno & ",indextype=" & indextype & ",entby=" & entby & ",applrecdt=" & applrecdt & ",rcpno=" & rcpno & ",trgihno=" & trgihno _
            & ",indxfallper1=" & indxfallper1 & ",indxfallper2=" & indxfallper2 & ",indxfallper3=" & indxfallper3 & ",indxfallper4=" & indxfallper4 & ",indxfallper5=" & indxfallper5 & ",indxfallper6=" & indxfallper6 _
            & ",indxfallper7=" & indxfallper7 & ",indxfallper8=" & indxfallper8 & ",indxfallper9=" & indxfallper9 & ",indxfallper10=" & indxfallper10 _
            & ",Effromdt=" & Effromdt & ",Eftodt=" & Eftodt & ",autostptype=" & autostptype & ",agent=" & agent & ",euin=" & euin _
            & ",subbroker=" & subbroker & ",arnsubBrokerCode=" & arnsubBrokerCode & ",branch=" & branch & ",barcode=" & barcode _
            & ",slno=" & slno & ",NumofTimes=" & NumofTimes & ",CancelReason=" & CancelReason & ",imagepath=" & imagepath & ",Trtype=" & Trtype _
            & ",indxfallamt1=" & indxfallamt1 & ",indxfallamt2=" & indxfallamt2 & ",indxfallamt3=" & indxfallamt3 & ",indxfallamt4=" & indxfallamt4 & ",indxfallamt5=" & indxfallamt5 & ",indxfallamt6=" & indxfallamt6 _
            & ",indxfallamt7=" & indxfallamt7 & ",indxfallamt8=" & indxfallamt8 & ",indxfallamt9=" & indxfallamt9 & ",indxfallamt10=" & indxfallamt10
            ' The procedure name and the joined parameter string go with the request number, so a
            ' log entry can be matched to the call that failed.
            Me.WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "ktrack_triggerdetails_save_powerstp", details)
            ' ReqNo is joined to the message with no separator, so ReqNo "R1" gives "R1Error
            ' occured while processing the Request". The exception is not rethrown, so callers
            ' must check the returned DataSet rather than catch.
            Return CType(GetErrorcode(100, ReqNo & "Error occured while processing the Request"), DataSet)
        End Try

    End Function

    ''' <summary>
    ''' Runs ktrack_GetSchemeDetailsByFolio for one folio. The database is chosen by the fund code
    ''' itself, and the filters are bound unchanged with no defaulting or trimming. The return shape
    ''' and error handling match KtrackTriggerDetails.
    ''' </summary>
    Public Function GetSchemeDetailsByFolio(ByVal ReqNo As String, ByVal fund As String, ByVal acno As String, ByVal trtype As String, ByVal branch As String, ByVal assetclass As String, ByVal planmode As String, ByVal plandivtype As String, ByVal errno As String) As DataSet
        Try
            Dim savekt1 As SqlDataAdapter
            Dim ED As New EncodingDecoding
            Dim BseSchemeMasterInfo As New DataSet
            Dim CmParameters As New SqlCommand
            Dim Con As SqlConnection
            ' The fund code is the app-setting key, so each fund can point at its own database. An
            ' unknown fund gives Nothing, ToString throws, and the Catch returns the error reply.
            Dim encodedConnection As String = System.Configuration.ConfigurationManager.AppSettings(fund).ToString

            Con = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            savekt1 = New SqlDataAdapter("ktrack_GetSchemeDetailsByFolio", Con)

            savekt1.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Fixed sizes truncate longer inputs: fund keeps 4 characters, acno 16 and branch 5,
            ' so a 17-character acno is sent as its first 16.
            savekt1.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 4).Value = fund
            savekt1.SelectCommand.Parameters.Add("@acno", SqlDbType.VarChar, 16).Value = acno
            savekt1.SelectCommand.Parameters.Add("@trtype", SqlDbType.VarChar, 10).Value = trtype
            savekt1.SelectCommand.Parameters.Add("@branch", SqlDbType.VarChar, 5).Value = branch
            savekt1.SelectCommand.Parameters.Add("@AssetClass", SqlDbType.VarChar, 10).Value = assetclass
            savekt1.SelectCommand.Parameters.Add("@PlanMode", SqlDbType.VarChar, 10).Value = planmode
            savekt1.SelectCommand.Parameters.Add("@PlanDivType", SqlDbType.VarChar, 10).Value = plandivtype
            ' With no size given, the parameter size is taken from the length of the value that is
            ' assigned.
            savekt1.SelectCommand.Parameters.Add("@errno", SqlDbType.VarChar).Value = errno

            ' Same 1000-second limit as the save call, since Fill waits for the procedure to
            ' finish.
            savekt1.SelectCommand.CommandTimeout = 1000
            savekt1.Fill(BseSchemeMasterInfo)
            ' Same naming rule as above. Zero result sets make Tables(0) throw, and the Catch
            ' returns the error reply instead.
            If BseSchemeMasterInfo.Tables.Count > 1 Then
                BseSchemeMasterInfo.Tables(0).TableName = "Dtinformation"
                BseSchemeMasterInfo.Tables(1).TableName = "DtData"
            Else
                BseSchemeMasterInfo.Tables(0).TableName = "Dtinformation"
            End If
            Return BseSchemeMasterInfo

        Catch ex As Exception
            ' All eight filter values are logged as passed, because this method changes none of
            ' them before the call.
            Dim details As String = "Fund=" & fund & ",acno=" & acno & ",Trtype=" & trtype & ",branch=" & branch & ",Assetclass=" & assetclass & ",Planmode=" & planmode & ",Plandivtype=" & plandivtype & ",Errno=" & errno
            Me.WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "ktrack_GetSchemeDetailsByFolio", details)
            ' Same error reply format as the save method, with ReqNo prefixed directly to the
            ' message.
            Return CType(GetErrorcode(100, ReqNo & "Error occured while processing the Request"), DataSet)
        Finally

        End Try
    End Function


End Class
