' Calls SQL Server stored procedures to save nominee details, load a distributor dashboard, list
' NFO schemes and create NFO links, returning each result as a DataSet. Each database method
' follows the same pattern: it reads an encoded connection string from appSettings, passes it
' through TamperProofStringDecode with the key name KBCONSTR, and fills a DataSet through a
' SqlDataAdapter set to StoredProcedure. It then names the first table Dtinformation and a second
' table, if there is one, DtData. Exceptions raised inside the Try blocks are logged with the
' request number and the parameters sent, and the caller gets the DataSet built by GetErrorcode
' with code 100 instead of an exception. SendNFOLink chains into UpdateNFOLink, which stores the
' URL that SendNFOLink builds and supplies the result SendNFOLink returns.
Imports System.Web
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Object
Imports System.Security.Cryptography
Imports System.ServiceModel.Description

Partial Public Class GetData


    ''' <summary>
    ''' Saves up to three nominees for one fund and account through
    ''' ktrack_Nct_NomineeDetails_Save_V17. Each nominee block carries name, relation, three address
    ''' lines, city, state, country, pin, date of birth, PAN, guardian name and PAN, a percentage
    ''' and a type, followed by three primary flags. No field is checked here apart from the
    ''' percentages, so any other checks are left to the procedure.
    ''' </summary>
    Public Function NCTNomineeSave(ReqNo As String, ByVal fund As String, ByVal acno As String, ByVal pan As String, _
                                ByVal Nomname As String, ByVal NomRelation As String, ByVal NomAdd1 As String, ByVal NomAdd2 As String, _
                                ByVal NomAdd3 As String, ByVal NomCity As String, ByVal NomState As String, ByVal NomDOB As String, _
                                ByVal NomCountry As String, ByVal NomPin As String, ByVal Slno As String, _
                                ByVal GuardianPan As String, ByVal GuardianName As String, ByVal Nomper As String, ByVal type As String, _
                                ByVal nom2name As String, ByVal nom2relation As String, ByVal nom2add1 As String, ByVal nom2add2 As String, _
                                ByVal nom2add3 As String, ByVal nom2city As String, ByVal nom2state As String, ByVal nom2country As String, _
                                ByVal nom2pin As String, ByVal nom2dob As String, ByVal nom2pan As String, ByVal nom2guardianname As String, _
                                ByVal nom2guardianpan As String, ByVal nom2per As String, ByVal type2 As String,
                                ByVal nom3name As String, ByVal nom3relation As String, ByVal nom3add1 As String, ByVal nom3add2 As String, _
                                 ByVal nom3add3 As String, ByVal nom3city As String, ByVal nom3state As String, ByVal nom3country As String, _
                                  ByVal nom3pin As String, ByVal nom3dob As String, ByVal nom3pan As String, ByVal nom3guardianname As String, _
                                  ByVal nom3guardianpan As String, ByVal nom3per As String, ByVal type3 As String, ByVal primaryflag1 As String, ByVal primaryflag2 As String, _
                                  ByVal primaryflag3 As String) As DataSet
        Try
            Dim conn As SqlConnection
            Dim sdainfo As SqlDataAdapter
            Dim dtinfo As DataSet
            ' Converts the percentage text to an Integer: "" becomes 0 and "40" becomes 40. Text
            ' that cannot convert, such as "forty", throws a cast exception here before any
            ' database work and goes to the Catch.
            Dim nomineeper As Integer = If(Nomper = "", 0, Nomper)
            Dim nominee2per As Integer = If(nom2per = "", 0, nom2per)
            Dim nominee3per As Integer = If(nom3per = "", 0, nom3per)
            Dim encdec As New EncodingDecoding()
            Dim encodedConnection As String
            dtinfo = New DataSet
            Dim sdacmd As New SqlCommand
            ' Uses the rmftest setting rather than the KBOLT setting used by the other methods in
            ' this file, so nominee saves can go to a different database.
            encodedConnection = ConfigurationManager.AppSettings("rmftest").ToString()
            conn = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            sdainfo = New SqlDataAdapter("ktrack_Nct_NomineeDetails_Save_V17", conn)
            sdainfo.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Where a size is given, ADO.NET sends at most that many characters of a longer
            ' string. For example, an 11-character pan is sent as its first 10 characters.
            ' Parameters without a size take their length from the value.
            sdainfo.SelectCommand.Parameters.Add("@Nct_fund", SqlDbType.VarChar, 4).Value = fund
            sdainfo.SelectCommand.Parameters.Add("@Nct_acno", SqlDbType.VarChar).Value = acno
            sdainfo.SelectCommand.Parameters.Add("@Nct_Pan", SqlDbType.VarChar, 10).Value = pan
            sdainfo.SelectCommand.Parameters.Add("@Nct_NomName", SqlDbType.VarChar, 50).Value = Nomname
            sdainfo.SelectCommand.Parameters.Add("@Nct_NomRelation", SqlDbType.VarChar, 50).Value = NomRelation
            sdainfo.SelectCommand.Parameters.Add("@Nct_NomAdd1", SqlDbType.VarChar, 500).Value = NomAdd1
            sdainfo.SelectCommand.Parameters.Add("@Nct_NomAdd2", SqlDbType.VarChar, 500).Value = NomAdd2
            sdainfo.SelectCommand.Parameters.Add("@Nct_NomAdd3", SqlDbType.VarChar, 500).Value = NomAdd3
            sdainfo.SelectCommand.Parameters.Add("@Nct_NomCity", SqlDbType.VarChar, 50).Value = NomCity
            sdainfo.SelectCommand.Parameters.Add("@Nct_NomState", SqlDbType.VarChar, 50).Value = NomState
            sdainfo.SelectCommand.Parameters.Add("@Nct_NomDOB", SqlDbType.VarChar).Value = NomDOB
            sdainfo.SelectCommand.Parameters.Add("@Nct_NomCountry", SqlDbType.VarChar, 50).Value = NomCountry
            sdainfo.SelectCommand.Parameters.Add("@Nct_NomPin", SqlDbType.VarChar, 10).Value = NomPin
            sdainfo.SelectCommand.Parameters.Add("@Nct_slno", SqlDbType.VarChar).Value = Slno
            sdainfo.SelectCommand.Parameters.Add("@Nct_GuardianPan", SqlDbType.VarChar, 20).Value = GuardianPan
            sdainfo.SelectCommand.Parameters.Add("@Nct_GuardianName", SqlDbType.VarChar, 100).Value = GuardianName
            ' The converted Integer goes into a VarChar parameter, so the procedure receives its
            ' text form, for example 40 as "40" and an empty input as "0".
            sdainfo.SelectCommand.Parameters.Add("@Nct_NomPer", SqlDbType.VarChar).Value = nomineeper
            sdainfo.SelectCommand.Parameters.Add("@Nct_type", SqlDbType.VarChar, 10).Value = type
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom2Name", SqlDbType.VarChar, 50).Value = nom2name
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom2Relation", SqlDbType.VarChar, 50).Value = nom2relation
            ' The address lines of nominees two and three are limited to 100 characters, while the
            ' first nominee's address lines allow 500.
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom2Add1", SqlDbType.VarChar, 100).Value = nom2add1
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom2Add2", SqlDbType.VarChar, 100).Value = nom2add2
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom2Add3", SqlDbType.VarChar, 100).Value = nom2add3
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom2City", SqlDbType.VarChar, 50).Value = nom2city
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom2State", SqlDbType.VarChar, 50).Value = nom2state
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom2Country", SqlDbType.VarChar, 50).Value = nom2country
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom2Pin", SqlDbType.VarChar, 10).Value = nom2pin
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom2dob", SqlDbType.VarChar).Value = nom2dob
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom2Pan", SqlDbType.VarChar, 12).Value = nom2pan
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom2GuardianName", SqlDbType.VarChar, 100).Value = nom2guardianname
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom2GuardianPan", SqlDbType.VarChar, 12).Value = nom2guardianpan
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom2Per", SqlDbType.VarChar).Value = nominee2per
            sdainfo.SelectCommand.Parameters.Add("@Nct_type2", SqlDbType.VarChar, 10).Value = type2
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom3Name", SqlDbType.VarChar, 50).Value = nom3name
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom3Relation", SqlDbType.VarChar, 50).Value = nom3relation
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom3Add1", SqlDbType.VarChar, 100).Value = nom3add1
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom3Add2", SqlDbType.VarChar, 100).Value = nom3add2
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom3Add3", SqlDbType.VarChar, 100).Value = nom3add3
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom3City", SqlDbType.VarChar, 50).Value = nom3city
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom3State", SqlDbType.VarChar, 50).Value = nom3state
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom3Country", SqlDbType.VarChar, 50).Value = nom3country
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom3Pin", SqlDbType.VarChar, 10).Value = nom3pin
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom3dob", SqlDbType.VarChar).Value = nom3dob
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom3Pan", SqlDbType.VarChar, 12).Value = nom3pan
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom3GuardianName", SqlDbType.VarChar, 100).Value = nom3guardianname
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom3GuardianPan", SqlDbType.VarChar, 12).Value = nom3guardianpan
            sdainfo.SelectCommand.Parameters.Add("@Nct_Nom3Per", SqlDbType.VarChar).Value = nominee3per
            sdainfo.SelectCommand.Parameters.Add("@Nct_type3", SqlDbType.VarChar, 10).Value = type3
            ' Each primary flag is sent as at most one character, one per nominee in the order 1,
            ' 2, 3.
            sdainfo.SelectCommand.Parameters.Add("@Nct_PrimaryFlg", SqlDbType.VarChar, 1).Value = primaryflag1
            sdainfo.SelectCommand.Parameters.Add("@Nct_PrimaryFlg2", SqlDbType.VarChar, 1).Value = primaryflag2
            sdainfo.SelectCommand.Parameters.Add("@Nct_PrimaryFlg3", SqlDbType.VarChar, 1).Value = primaryflag3
            ' CommandTimeout is in seconds, so the save may run for up to 1000 seconds before the
            ' call fails into the Catch.
            sdainfo.SelectCommand.CommandTimeout = 1000
            ' Fill opens the closed connection itself and closes it again when it finishes. One
            ' table is added per result set the procedure returns.
            sdainfo.Fill(dtinfo)
            ' Callers look up results by the names Dtinformation and DtData. If the procedure
            ' returns no result set, Tables(0) throws and the method returns the error DataSet
            ' from the Catch.
            If (dtinfo.Tables.Count > 1) Then
                dtinfo.Tables(0).TableName = "Dtinformation"
                dtinfo.Tables(1).TableName = "DtData"
            Else
                dtinfo.Tables(0).TableName = "Dtinformation"
            End If
            Return dtinfo

        Catch ex As Exception
            ' Joins the nominee-two values by commas only, without parameter names, in the same
            ' order as the parameters, so the log entry stays one string.
            Dim agenom2 As String = nom2name & "," & nom2relation & "," & nom2add1 & "," & nom2add2 & "," & nom2add3 & "," & nom2city & "," & nom2state & "," & nom2country & "," & nom2pin & "," & _
                                       nom2dob & "," & nom2pan & "," & nom2guardianname & "," & nom2guardianpan & "," & nom2per & "," & type2

            Dim agenom3 As String = nom3name & "," & nom3relation & "," & nom3add1 & "," & nom3add2 & "," & nom3add3 & "," & nom3city & "," & nom3state & "," & nom3country & "," & nom3pin & "," & _
                                           nom3dob & "," & nom3pan & "," & nom3guardianname & "," & nom3guardianpan & "," & nom3per & "," & type3

            Dim strdata As String
            ' Logs the raw Nomper text rather than the converted Integer, so a failed percentage
            ' conversion shows the exact text that caused it.
            strdata = "@Nct_fund=" & fund & ",@Nct_acno=" & acno & ",@Nct_Pan=" & pan & ",@Nct_NomName=" & Nomname & _
                      ",@Nct_NomRelation=" & NomRelation & ",@Nct_NomAdd1=" & NomAdd1 & ",@Nct_NomAdd2=" & NomAdd2 & ",@Nct_NomAdd3=" & NomAdd3 & ",@Nct_NomCity=" & NomCity & ",@Nct_NomState=" & NomState & _
               ",@Nct_NomDOB=" & NomDOB & ",@Nct_NomCountry=" & NomCountry & ",@Nct_NomPin=" & NomPin & ",@Nct_Slno=" & Slno & _
               ",@Nct_GuardianPan=" & GuardianPan & ",@Nct_GuardianName=" & GuardianName & ",@Nct_Nomper=" & Nomper & ",@Nct_type=" & type & "," & agenom2 & "," & agenom3
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "ktrack_Nct_NomineeDetails_Save_V17", strdata)
            ' The request number is joined to the message with no separator, so ReqNo "R1" gives
            ' "R1Error occured while processing the Request".
            Return (GetErrorcode(100, ReqNo & "Error occured while processing the Request"))
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Loads dashboard data for one agent code and custom fund from Ktrack_Dist_Dashboard_KB on the
    ''' KBOLT connection.
    ''' </summary>
    Public Function KtrackgoDashboard(ByVal ReqNo As String, agentcode As String, customfund As String) As DataSet
        Try
            Dim conn As SqlConnection
            Dim sdainfo As SqlDataAdapter
            Dim dtinfo As DataSet
            Dim encdec As New EncodingDecoding()

            Dim encodedConnection As String
            dtinfo = New DataSet
            Dim sdacmd As New SqlCommand
            encodedConnection = ConfigurationManager.AppSettings("KBOLT").ToString()
            conn = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            sdainfo = New SqlDataAdapter("Ktrack_Dist_Dashboard_KB", conn)
            sdainfo.SelectCommand.Parameters.Add("@agentcode", SqlDbType.VarChar, 20).Value = agentcode
            sdainfo.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = customfund
            ' CommandType can be set after the parameters are added, because it only matters when
            ' Fill runs the command.
            sdainfo.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Allows up to 600 seconds for the dashboard procedure.
            sdainfo.SelectCommand.CommandTimeout = 600
            sdainfo.Fill(dtinfo)
            If (dtinfo.Tables.Count > 1) Then
                dtinfo.Tables(0).TableName = "Dtinformation"
                dtinfo.Tables(1).TableName = "DtData"
            Else
                dtinfo.Tables(0).TableName = "Dtinformation"
            End If
            Return dtinfo

        Catch ex As Exception
            Dim strdata As String
            strdata = "@agentcode=" & agentcode & ",@customfund=" & customfund
            ' Only the two inputs are logged. Unlike NCTNomineeSave, the returned error message
            ' does not include ReqNo.
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "Ktrack_Dist_Dashboard_KB ", strdata)
            Return (GetErrorcode(100, "Error occured while processing the Request"))
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Returns the NFO schemes for a fund and custom fund from ktrack_nfo_schemes on the KBOLT
    ''' connection.
    ''' </summary>
    Public Function GetNFOSchemes(ByVal ReqNo As String, ByVal fund As String, customfund As String) As DataSet

        Try
            Dim conn As SqlConnection
            Dim sdainfo As SqlDataAdapter
            Dim dtinfo As DataSet
            Dim encdec As New EncodingDecoding()
            Dim encodedConnection As String
            dtinfo = New DataSet
            Dim sdacmd As New SqlCommand
            encodedConnection = ConfigurationManager.AppSettings("KBOLT").ToString()
            conn = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            sdainfo = New SqlDataAdapter("ktrack_nfo_schemes", conn)
            sdainfo.SelectCommand.CommandType = CommandType.StoredProcedure
            sdainfo.SelectCommand.CommandType = CommandType.StoredProcedure
            sdainfo.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 10).Value = fund
            sdainfo.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            ' Allows up to 1000 seconds for the scheme listing.
            sdainfo.SelectCommand.CommandTimeout = 1000
            sdainfo.Fill(dtinfo)
            If (dtinfo.Tables.Count > 1) Then
                dtinfo.Tables(0).TableName = "Dtinformation"
                dtinfo.Tables(1).TableName = "DtData"
            Else
                dtinfo.Tables(0).TableName = "Dtinformation"
            End If
            Return dtinfo
        Catch ex As Exception
            ' Passes an empty parameter string, so the log records the error but not the fund or
            ' custom fund that were requested.
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString(), "ktrack_nfo_schemes", "")
            Return (GetErrorcode(100, "Error occured while processing the Request"))
        Finally
        End Try

    End Function


    ''' <summary>
    ''' Registers an NFO link request through KTrack_NFOLink. On success it builds a URL from the
    ''' new record's ID and stores it with UpdateNFOLink. The DataSet returned is UpdateNFOLink's
    ''' result when the procedure succeeds, and KTrack_NFOLink's own tables otherwise.
    ''' </summary>
    Public Function SendNFOLink(ReqNo As String, fund As String, scheme As String, userid As String, invdistflag As String, arncode As String, _
                                subarn As String, subbroker As String, euinflag As String, euincode As String) As DataSet
        Try
            Dim conn As SqlConnection
            Dim sdainfo As SqlDataAdapter
            Dim dtinfo As DataSet
            Dim subargnnew As String = If(subarn = "", "", subarn)
            Dim subbrok As String = If(subbroker = "", "", subbroker)
            Dim encdec As New EncodingDecoding()
            dtinfo = New DataSet
            Dim sdacmd As New SqlCommand
            Dim encodedConnection As String = ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim nfoLink As String

            conn = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            sdainfo = New SqlDataAdapter("KTrack_NFOLink", conn)
            sdainfo.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 30).Value = fund
            sdainfo.SelectCommand.Parameters.Add("@scheme", SqlDbType.VarChar, 30).Value = scheme
            sdainfo.SelectCommand.Parameters.Add("@i_Userid", SqlDbType.VarChar, 100).Value = userid
            sdainfo.SelectCommand.Parameters.Add("@i_InvDistFlag", SqlDbType.VarChar, 30).Value = invdistflag
            sdainfo.SelectCommand.Parameters.Add("@ARNCode", SqlDbType.VarChar, 30).Value = arncode
            ' subarn is sent as received. It allows 200 characters, while the other text
            ' parameters here allow 30.
            sdainfo.SelectCommand.Parameters.Add("@subarn", SqlDbType.VarChar, 200).Value = subarn
            sdainfo.SelectCommand.Parameters.Add("@Subbroker", SqlDbType.VarChar, 30).Value = subbroker
            sdainfo.SelectCommand.Parameters.Add("@EUINFlag", SqlDbType.VarChar, 30).Value = euinflag
            sdainfo.SelectCommand.Parameters.Add("@EuinCode", SqlDbType.VarChar, 30).Value = euincode
            sdainfo.SelectCommand.CommandType = CommandType.StoredProcedure
            sdainfo.SelectCommand.CommandTimeout = 600
            sdainfo.Fill(dtinfo)
            nfoLink = ""
            ' Success is signalled by an Error_Code of "0" in the first row of the first table. If
            ' that table has no rows, Rows(0) throws and the Catch returns the error DataSet.
            If dtinfo.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                ' On success, the second table's first row must hold the ID column used in the
                ' link. If that row is missing, the call fails into the Catch.
                Dim ID As String = dtinfo.Tables(1).Rows(0)("ID").ToString()
                Dim refno As String = dtinfo.Tables(1).Rows(0)("refno").ToString()
                ' The NFOlink setting is used as the URL prefix, followed directly by "Mob=", so
                ' any "?" or "&" must be at the end of that setting. Each query value goes through
                ' encdec.Encode. For ID "57" the link is the prefix + "Mob=" + Encode("NFO") +
                ' "&qparam=" + Encode("57") + "&InvDistflag=" + Encode(invdistflag).
                nfoLink = System.Configuration.ConfigurationManager.AppSettings("NFOlink").ToString() + "Mob=" + encdec.Encode("NFO") + "&qparam=" + encdec.Encode(ID) + "&InvDistflag=" + encdec.Encode(invdistflag)
                ' Replaces the KTrack_NFOLink tables with UpdateNFOLink's result. UpdateNFOLink
                ' handles its own exceptions, so a failure there comes back as its error DataSet
                ' rather than reaching this Catch.
                dtinfo = UpdateNFOLink(ReqNo, fund, ID, nfoLink)
            End If

            ' The tables are named after the replacement, so they are named whichever DataSet is
            ' returned. UpdateNFOLink has already named its own tables, and renaming them here
            ' sets the same names again.
            If dtinfo.Tables.Count > 1 Then
                dtinfo.Tables(0).TableName = "Dtinformation"
                dtinfo.Tables(1).TableName = "DtData"
            Else
                dtinfo.Tables(0).TableName = "Dtinformation"
            End If
            Return dtinfo
        Catch ex As Exception
            Dim slink As String
            slink = "fund=" & fund & ",scheme=" & scheme & ",userid=" & userid & ",invdistflag=" & invdistflag & _
                ",arncode=" & arncode & ",subarn=" & subarn & ",subbroker=" & subbroker & ",euinflag=" & euinflag & ",euincode=" & euincode
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "KTrack_NFOLink", slink)
            Return (GetErrorcode(100, "Error occured while processing the Request"))
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Stores a generated link against an ID through ktrack_get_nfolink and returns that
    ''' procedure's tables. fund is only used in the error log.
    ''' </summary>
    Public Function UpdateNFOLink(ReqNo As String, fund As String, id As String, link As String) As DataSet
        Try
            Dim conn As SqlConnection
            Dim sdainfo As SqlDataAdapter
            Dim dtinfo As DataSet
            Dim encdec As New EncodingDecoding()

            Dim encodedConnection As String
            dtinfo = New DataSet
            Dim sdacmd As New SqlCommand
            encodedConnection = ConfigurationManager.AppSettings("KBOLT").ToString()
            conn = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            sdainfo = New SqlDataAdapter("ktrack_get_nfolink", conn)
            sdainfo.SelectCommand.Parameters.Add("@id", SqlDbType.VarChar, 30).Value = id
            ' No size is given, so the parameter length follows the length of the built URL,
            ' however long.
            sdainfo.SelectCommand.Parameters.Add("@link", SqlDbType.VarChar).Value = link
            sdainfo.SelectCommand.CommandType = CommandType.StoredProcedure
            sdainfo.SelectCommand.CommandTimeout = 600
            sdainfo.Fill(dtinfo)
            If (dtinfo.Tables.Count > 1) Then
                dtinfo.Tables(0).TableName = "Dtinformation"
                dtinfo.Tables(1).TableName = "DtData"
            Else
                dtinfo.Tables(0).TableName = "Dtinformation"
            End If
            Return dtinfo
        Catch ex As Exception
            Dim slink As String
            slink = "fund=" & fund & ",id=" & id & ",url=" & link
            ' Logs under the procedure name KTrack_NFOLink, the same name SendNFOLink uses.
            ' Entries from both methods therefore share one name and are told apart by the id and
            ' url fields.
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "KTrack_NFOLink", slink)
            Return (GetErrorcode(100, "Error occured while processing the Request"))
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Calls fnSendNFOlink with an already built URL, but only when an agent email is given. No
    ''' database call happens here. mobile is only used when logging a failure.
    ''' </summary>
    Public Function Generate_NFOLink(ByVal fund As String, ByVal mobile As String, ByVal agentname As String, ByVal agentemail As String, ByVal invdistflag As String, ByVal url As String) As DataSet
        Try
            ' With an empty agentemail, fnSendNFOlink is skipped and the method goes straight to
            ' its return.
            If (agentemail <> "") Then
                Call fnSendNFOlink(fund, agentname, agentemail, invdistflag, url)
            End If
            ' Returns the dsgetdata member whether or not fnSendNFOlink was called, so this result
            ' does not show whether anything was sent.
            Return dsgetdata
        Catch ex As Exception
            ' Uses WriteLog instead of WriteLog_WithRef because this method takes no request
            ' number. The log records mobile, agent email and URL, separated by commas.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "Generate_NFOLink", mobile & "," & agentemail & "," & url)
            Return (GetErrorcode(100, "Error occured while processing the Request"))

        Finally
        End Try
    End Function
End Class
