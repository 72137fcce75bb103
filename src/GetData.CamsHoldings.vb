' Runs the data calls behind a mobile investor service, plus sending a one-time password by email.
' Each data method reads an encoded connection string from AppSettings, decodes it with
' EncodingDecoding.TamperProofStringDecode under the key "KBCONSTR" and runs a stored procedure
' through a SqlDataAdapter. It then renames the result tables to names callers look for, such as
' Dtinformation and DtData, and adds an EncryptionFlag column. The decoded string passes through
' the class-level encodedConnection field, which fnGetCAMSAccountStatementData reads without
' setting. So that method depends on which connection another method stored there earlier. On any
' exception, every method logs through WriteLog_WithRef and returns the DataSet from GetErrorcode
' with code 100.
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.Mail
Imports System.Configuration
Imports System.Data.SqlClient
Imports PrisavoMfsSmartInvestService
Partial Public Class GetData

    ''' <summary>
    ''' Sends the OTP as an HTML email through the late-bound CDO.Message COM object, then returns a
    ''' fixed success DataSet. The module name and custom fund pick the signature, sender address
    ''' and subject.
    ''' </summary>
    Public Function Sendeotpviaemail(ByVal reqno As String, ByVal emailid As String, ByVal OTP As String, ByVal modulename As String, ByVal customfund As String) As DataSet
        Try

            ' Runs before the customfund check, so it is called even when customfund is empty.
            Dim CustomfundDesc = GetCustomFundDesc(customfund)

            ' Each setting is dereferenced with ToString, so a missing key throws
            ' NullReferenceException and the method returns the error DataSet instead of sending.
            Dim Server As String = System.Configuration.ConfigurationManager.AppSettings("Server").ToString()
            Dim strFrom As String = System.Configuration.ConfigurationManager.AppSettings("smtpUserName").ToString()
            Dim strFromPwd As String = System.Configuration.ConfigurationManager.AppSettings("smtpPassword").ToString()
            Dim smtpserverport As String = System.Configuration.ConfigurationManager.AppSettings("smtpserverport").ToString()
            Dim sendusing As String = System.Configuration.ConfigurationManager.AppSettings("sendusing").ToString()
            Dim smtpauthenticate As String = System.Configuration.ConfigurationManager.AppSettings("smtpauthenticate").ToString()

            Dim strbody As New Text.StringBuilder
            strbody.Append("<table width='85%'><tr><td><b>" & "Dear Investor," & "<b></td></tr>")
            strbody.Append("<tr><td>&nbsp;</td></tr>")
            strbody.Append("<tr><td><br></td></tr>")
            strbody.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'>" & "Your One Time Password is " & OTP & "  " & "</td></tr>")
            strbody.Append("<tr><td>&nbsp;</td></tr>")
            strbody.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'>" & "Best Regards," & "</td></tr>")

            ' VB's And evaluates both sides, so a Nothing modulename throws here even when
            ' customfund is empty, and the Catch path handles it. A custom fund with either module
            ' name signs with the fund description and a timestamp.
            If customfund <> "" And modulename.ToUpper = "DORVIMEX" Then
                strbody.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'>" & "<b>" & CustomfundDesc & "</b></td></tr>")
                strbody.Append("<tr><td>" & "<P>" & "<small>" & "<small>" & "<i>" & "Sent from " & CustomfundDesc & " at: " & Now.ToString() & "</i></td></tr>")
            ElseIf customfund <> "" And modulename.ToUpper = "VELNEBEX" Then
                strbody.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'>" & "<b>" & CustomfundDesc & "</b></td></tr>")
                strbody.Append("<tr><td>" & "<P>" & "<small>" & "<small>" & "<i>" & "Sent from " & CustomfundDesc & " at: " & Now.ToString() & "</i></td></tr>")
            ElseIf modulename.ToUpper = "" Then
                strbody.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'>" & "<b>" & "LanroDexKart" & "</b></td></tr>")
                strbody.Append("<tr><td>" & "<P>" & "<small>" & "<small>" & "<i>" & "Sent from Mobile APP LanroDexKart at: " & Now.ToString() & "</i></td></tr>")
            End If

            strbody.Append("<tr><td>" & "<br>" & "<hr />" & "<i>" & "Risk Factors : Please be aware that there is a risk that statements requested via email can be intercepted by hackers while en-route to your mailbox, or seen by unauthorised individuals if your inbox security is inadequate." & "</i></td></tr>")

            strbody.Append("</table>" & "</body>" & "</html>")

            ' CreateObject gives an Object, so the members below are resolved at run time, and a
            ' misspelt member fails only when the mail is sent.
            Dim objEmail As Object = CreateObject("CDO.Message")
            With objEmail.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = Server
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = smtpserverport
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendusing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = smtpauthenticate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = strFrom
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = strFromPwd
                ' Update commits the transport settings to the message configuration; without it
                ' the settings above are not applied.
                .Update()
            End With

            With objEmail.Fields
                ' Sets a custom header made of fixed text and the OTP, joined by underscores.
                .Item("urn:schemas:mailheader:X-APIHEADER") = "KFinkart" & "_" & OTP & "_" & "All" & "_" & "123456" & "_" & OTP
                .Update()
            End With

            ' Repeats the branch choice made for the body, so the sender and subject match the
            ' signature. A module name that matched no branch leaves From and subject unset.
            If customfund <> "" And modulename.ToUpper = "DORVIMEX" Then
                With objEmail
                    .From = Convert.ToString(System.Configuration.ConfigurationManager.AppSettings("CustomfundEmailId"))
                    .subject = CustomfundDesc + " One Time Password"

                End With
            ElseIf customfund <> "" And modulename.ToUpper = "VELNEBEX" Then
                With objEmail
                    .From = Convert.ToString(System.Configuration.ConfigurationManager.AppSettings("ElvonexEmailId"))
                    .subject = CustomfundDesc + " One Time Password"

                End With
            ElseIf modulename.ToUpper = "" Then
                With objEmail
                    .From = Convert.ToString(System.Configuration.ConfigurationManager.AppSettings("frmEmailid"))
                    .subject = "LanroDexKart One Time Password"
                End With
            End If
            With objEmail
                .To = emailid
                .htmlBody = Convert.ToString(strbody)
                .Send()
            End With


            ' Drops the COM reference so the object can be released. The message has already been
            ' sent by this point.
            objEmail = Nothing


            Dim Ds As New DataSet
            Dim Dtcheck As New DataTable
            Dim Dtinformation As New DataTable

            Dtcheck.Columns.Add("Error_Code", GetType(Integer))
            Dtcheck.Columns.Add("Error_Message", GetType(String))
            Dtcheck.Columns.Add("EncryptionFlag", GetType(String))

            ' Builds the status row returned to the caller. The integer column accepts the string
            ' "0" by converting it.
            Dtcheck.Rows.Add("0", "Success", "Y")
            Dtinformation.Columns.Add("COL1", GetType(String))


            Ds.Tables.Add(Dtcheck)
            Ds.Tables.Add(Dtinformation)


            ' Ds always holds two tables here, so the first branch runs. The status table becomes
            ' Dtinformation and the empty COL1 table becomes DtData.
            If Ds.Tables.Count > 1 Then
                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "DtData"
            Else
                Ds.Tables(0).TableName = "Dtinformation"

            End If


            Return Ds


        Catch ex As Exception
            Dim Strparms1 As String
            ' The log line keeps the email address but writes asterisks in place of the OTP.
            Strparms1 = "@emailid=" & emailid & "@OTP=" & "****"
            WriteLog_WithRef(reqno, ex.Message, ex.Source, Date.Now.ToString(), "Sendeotpviaemail", Strparms1)

            Return GetErrorcode(100, reqno & "Error occured while processing the Request")
        Finally

        End Try


    End Function

    ''' <summary>
    ''' Loads caption rows for a fund, scheme and plan from the RMF database. The first result table
    ''' becomes Dtinformation, flagged "Y", and the second becomes DtData.
    ''' </summary>
    Public Function fnGetLoadCaptionMaster(ByVal Reqno As String, ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String) As DataSet

        Try

            Dim utility As New EncodingDecoding()

            Dim Ds As New DataSet
            Dim cmdReq As New SqlCommand
            ' Writes the shared field, which a later fnGetCAMSAccountStatementData call may then
            ' use.
            encodedConnection = System.Configuration.ConfigurationManager.AppSettings("RMF").ToString()
            Dim ReqConn = New SqlConnection(utility.TamperProofStringDecode(encodedConnection, "KBCONSTR"))

            Dim ReqAdp As New SqlDataAdapter("ktrack_LoadCaptionMaster", ReqConn)


            ReqAdp.SelectCommand.CommandType = CommandType.StoredProcedure
            ReqAdp.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar).Value = Fund
            ReqAdp.SelectCommand.Parameters.Add("@scheme", SqlDbType.VarChar).Value = Scheme
            ReqAdp.SelectCommand.Parameters.Add("@pln", SqlDbType.VarChar).Value = Plan

            ' The string "1000" is converted to an Integer, giving a 1000-second timeout.
            ReqAdp.SelectCommand.CommandTimeout = "1000"

            ReqAdp.Fill(Ds)
            If Ds.Tables.Count > 0 Then
                Ds.Tables(0).TableName = "Dtinformation"
                ' The flag is set only on the first row, so the procedure must return at least one
                ' row in its first table.
                Ds.Tables(0).Columns.Add("EncryptionFlag", GetType(String))
                Ds.Tables(0).Rows(0)("EncryptionFlag") = "Y"
                ' Assumes the procedure returns a second result set.
                Ds.Tables(1).TableName = "DtData"
            Else
                Ds.Tables(0).TableName = "Dtinformation"

            End If

            Return Ds
        Catch ex As Exception
            Dim Strparms1 As String = "@fund=" & Fund & "@scheme=" & Scheme & "@pln" & Plan
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString(), "ktrack_consolidated_portfolio", Strparms1)
            Return GetErrorcode("100", Reqno & "Error occured while processing the Request")

        Finally

        End Try
    End Function

    ''' <summary>
    ''' Registers a distributor mail-back report request through a stored procedure on the mfdweb
    ''' database. It returns either a success envelope carrying the reference number or the
    ''' procedure's own first table, both flagged "N".
    ''' </summary>
    Public Function GetDistMailbackrequest(ByVal Reqno As String, ByVal iReportNumber As String, ByVal iFund As String, ByVal iFromDate As String, ByVal iToDate As String, ByVal iAgent As String, ByVal iZipPwd As String, ByVal iEmail As String, ByVal iUserId As String, ByVal i_ReqBy As String, ByVal i_LogInFlag As String, ByVal Reporttype As String) As DataSet
        Try

            If iFromDate <> "" Then

                ' Swaps the first two slash-separated parts, so input "a/b/c" becomes "b/a/c",
                ' turning day/month/year into month/day/year. An empty date is passed unchanged.
                iFromDate = iFromDate.Split("/")(1) + "/" + iFromDate.Split("/")(0) + "/" + iFromDate.Split("/")(2)

            End If
            If iToDate <> "" Then

                iToDate = iToDate.Split("/")(1) + "/" + iToDate.Split("/")(0) + "/" + iToDate.Split("/")(2)

            End If
            Dim utility As New EncodingDecoding()

            Dim Ds As DataSet
            Dim cmdReq As New SqlCommand
            encodedConnection = System.Configuration.ConfigurationManager.AppSettings("mfdweb").ToString()
            Dim ReqConn = New SqlConnection(utility.TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim ReqAdp As New SqlDataAdapter("ValneTia_MobileRequestsVer13", ReqConn)

            ReqAdp.SelectCommand.CommandType = CommandType.StoredProcedure

            ReqAdp.SelectCommand.Parameters.Add("@iReportNo", SqlDbType.VarChar, 150).Value = iReportNumber
            ReqAdp.SelectCommand.Parameters.Add("@iFund", SqlDbType.VarChar, 150).Value = iFund
            ReqAdp.SelectCommand.Parameters.Add("@iFromDate", SqlDbType.VarChar, 150).Value = iFromDate
            ReqAdp.SelectCommand.Parameters.Add("@iToDate", SqlDbType.VarChar, 150).Value = iToDate
            ReqAdp.SelectCommand.Parameters.Add("@iAgent", SqlDbType.VarChar, 150).Value = iAgent
            ReqAdp.SelectCommand.Parameters.Add("@iZipPwd", SqlDbType.VarChar, 150).Value = iZipPwd
            ReqAdp.SelectCommand.Parameters.Add("@iEmail", SqlDbType.VarChar, 150).Value = iEmail
            ReqAdp.SelectCommand.Parameters.Add("@iUserId", SqlDbType.VarChar, 150).Value = iUserId
            ' Report type is capped at 10 characters; the other text parameters allow up to 150.
            ReqAdp.SelectCommand.Parameters.Add("@reptype", SqlDbType.VarChar, 10).Value = Reporttype
            ReqAdp.SelectCommand.CommandTimeout = 600
            Ds = New DataSet
            ReqAdp.Fill(Ds)
            Dim DsReturn As New DataSet
            ' The presence of a Refno column in the first result table marks a successful
            ' registration; any other shape is treated as a message from the procedure.
            If Ds.Tables(0).Columns.Contains("Refno") Then
                Dim Dtinformation As New DataTable("Dtinformation")
                Dtinformation.Rows.Add()
                DsReturn.Tables.Add(Dtinformation)
                Dim DtData As New DataTable("DtData")
                DtData.Rows.Add()
                DsReturn.Tables.Add(DtData)

                DsReturn.Tables(0).TableName = "Dtinformation"
                DsReturn.Tables(0).Columns.Add("EncryptionFlag", GetType(String))
                DsReturn.Tables(0).Rows(0)("EncryptionFlag") = "N"
                DsReturn.Tables(0).Columns.Add("Error_Code", GetType(String))
                DsReturn.Tables(0).Rows(0)("Error_Code") = "0"
                DsReturn.Tables(0).Columns.Add("Error_Message", GetType(String))
                DsReturn.Tables(0).Rows(0)("Error_Message") = "Your Request Is successfully Registered."

                DsReturn.Tables(1).TableName = "DtData"
                DsReturn.Tables(1).Columns.Add("Refno", GetType(String))
                ' Takes the first cell of the first row, not the Refno column by name. The
                ' procedure must therefore return the reference in its first column.
                DsReturn.Tables(1).Rows(0)("Refno") = Ds.Tables(0).Rows(0)(0).ToString()
            Else
                ' The procedure's first table is returned as Dtinformation, with its own columns,
                ' and flagged "N". Any further tables keep their default names.
                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(0).Columns.Add("EncryptionFlag", GetType(String))
                Ds.Tables(0).Rows(0)("EncryptionFlag") = "N"

                DsReturn = Ds
            End If
            Return DsReturn

        Catch ex As Exception
            ' Logs every parameter except the zip password, which is written as asterisks.
            Dim Strparms1 As String = "@iReportNo=" & iReportNumber & "@iFund=" & iFund & "@iFromDate" & iFromDate & "@iToDate" & iToDate & "@iAgent" & iAgent & "@iZipPwd" & "****" & "@iEmail" & iEmail & "@iUserId" & iUserId & "@reptype" & Reporttype
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString(), "ktrack_consolidated_portfolio", Strparms1)
            Return GetErrorcode("100", Reqno & "Error occured while processing the Request")
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Looks up the email addresses held for a PAN in the KARVYMFS database. It names the first two
    ''' result tables the same way as fnGetLoadCaptionMaster.
    ''' </summary>
    Public Function fnGetCAMSMultipleEmails(ByVal Reqno As String, ByVal Pan As String) As DataSet

        Try

            Dim utility As New EncodingDecoding()

            Dim Ds As New DataSet
            Dim cmdReq As New SqlCommand
            encodedConnection = System.Configuration.ConfigurationManager.AppSettings("KARVYMFS").ToString()
            Dim ReqConn = New SqlConnection(utility.TamperProofStringDecode(encodedConnection, "KBCONSTR"))

            Dim ReqAdp As New SqlDataAdapter("ktrack_get_email_bypan", ReqConn)


            ReqAdp.SelectCommand.CommandType = CommandType.StoredProcedure
            ReqAdp.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar).Value = Pan
            ReqAdp.SelectCommand.CommandTimeout = "1000"

            ReqAdp.Fill(Ds)
            If Ds.Tables.Count > 0 Then
                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(0).Columns.Add("EncryptionFlag", GetType(String))
                Ds.Tables(0).Rows(0)("EncryptionFlag") = "Y"
                Ds.Tables(1).TableName = "DtData"
            Else
                Ds.Tables(0).TableName = "Dtinformation"

            End If

            Return Ds
        Catch ex As Exception
            Dim Strparms1 As String = "@pan=" & Pan
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString(), "ktrack_get_email_bypan", Strparms1)
            Return GetErrorcode("100", Reqno & "Error occured while processing the Request")

        Finally

        End Try
    End Function

    ''' <summary>
    ''' Passes an XML parameter string to a portfolio procedure on the KBOLT database and returns
    ''' all of its result sets. A success status table is added after them.
    ''' </summary>
    Public Function fnGetCAMSPortFolio(ByVal Reqno As String, ByVal xmlstr As String) As DataSet
        Try

            Dim utility As New EncodingDecoding()

            Dim Ds As New DataSet
            Dim cmdReq As New SqlCommand
            encodedConnection = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()


            Dim ReqConn = New SqlConnection(utility.TamperProofStringDecode(encodedConnection, "KBCONSTR"))

            Dim ReqAdp As New SqlDataAdapter("ktrack_cams_data", ReqConn)

            ReqAdp.SelectCommand.CommandType = CommandType.StoredProcedure

            ' The whole XML string goes in one unsized VarChar parameter; the procedure parses it.
            ReqAdp.SelectCommand.Parameters.Add("@params", SqlDbType.VarChar).Value = xmlstr
            ReqAdp.SelectCommand.CommandTimeout = "1000"

            ReqAdp.Fill(Ds)


            ' Added after Fill, so Dtinformation comes last in this DataSet, while the procedure's
            ' tables keep the adapter's default names. Its columns are untyped, so they default to
            ' String.
            Dim Dtinformation As New DataTable()
            Dtinformation.Columns.Add("Error_Code")
            Dtinformation.Columns.Add("Error_Message")
            Dtinformation.Columns.Add("EncryptionFlag", GetType(String))

            Dim drCheck = Dtinformation.NewRow()
            drCheck("Error_Code") = "0"
            drCheck("Error_Message") = "Success"
            drCheck("EncryptionFlag") = "Y"

            Dtinformation.Rows.Add(drCheck)
            Ds.Tables.Add(Dtinformation)
            Dtinformation.TableName = "Dtinformation"

            Return Ds
        Catch ex As Exception
            Dim Strparms1 As String = "@xmlStr=" & xmlstr
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString(), "ktrack_cams_data", Strparms1)
            Return GetErrorcode("100", Reqno & "Error occured while processing the Request")

        Finally

        End Try
    End Function

    ''' <summary>
    ''' Fetches a consolidated portfolio for a PAN and user over a date range. It names five result
    ''' tables: status, consolidated, folio, scheme and transaction data.
    ''' </summary>
    Public Function fnGetCAMSAccountStatementData(ByVal Reqno As String, ByVal Pan As String, ByVal UserId As String, ByVal FromDate As String, ByVal ToDate As String) As DataSet
        Try

            Dim utility As New EncodingDecoding()

            Dim Ds As New DataSet

            Dim cmdReq As New SqlCommand
            ' encodedConnection is not assigned in this method. It uses whatever connection string
            ' the class-level field holds from an earlier call.
            Dim ReqConn = New SqlConnection(utility.TamperProofStringDecode(encodedConnection, "KBCONSTR"))

            Dim ReqAdp As New SqlDataAdapter("ktrack_consolidated_portfolio", ReqConn)


            ReqAdp.SelectCommand.CommandType = CommandType.StoredProcedure
            ReqAdp.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar).Value = Pan
            ReqAdp.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar).Value = UserId
            ' Dates go to the procedure as given, without the day/month swap used in
            ' GetDistMailbackrequest.
            ReqAdp.SelectCommand.Parameters.Add("@Fromdate", SqlDbType.VarChar).Value = FromDate
            ReqAdp.SelectCommand.Parameters.Add("@Todate", SqlDbType.VarChar).Value = ToDate
            ReqAdp.SelectCommand.CommandTimeout = "1000"

            ReqAdp.Fill(Ds)
            ' Renaming by index assumes the procedure returns at least five result sets, in this
            ' fixed order.
            If Ds.Tables.Count > 0 Then
                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "ConsolidatedData"
                Ds.Tables(2).TableName = "FolioData"
                Ds.Tables(3).TableName = "SchemeData"
                Ds.Tables(4).TableName = "TrnxData"


            Else
                Ds.Tables(0).TableName = "Dtinformation"

            End If

            Return Ds
        Catch ex As Exception
            ' The log line records the PAN, user id and both dates as passed.
            Dim Strparms1 As String = "@pan=" & Pan & "@uid=" & UserId & "@Fromdate=" & FromDate.ToString() & "@Todate=" & ToDate.ToString()
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString(), "ktrack_consolidated_portfolio", Strparms1)
            Return GetErrorcode("100", Reqno & "Error occured while processing the Request")
        Finally

        End Try
    End Function


End Class
