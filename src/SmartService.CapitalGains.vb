Imports System.Data
Imports System.Data.SqlClient
Imports System.Text
Imports System.Security.Cryptography
Imports DotNetIntegrationKit
Imports System.Web.Script.Serialization
Imports System.IO



Imports System.Net.Mail
Imports System.Configuration
Imports BSE


Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

Imports System.Runtime.InteropServices.Marshal
Imports System.Web
Imports COLCommon.ServiceReference1
Imports System.ServiceModel
Imports System.Data.OleDb
Imports Microsoft.Reporting.WebForms
Imports System.Web.Services
Imports itextsharp.text
Imports itextsharp.text.pdf
Imports System.Data.Common
Imports NCSdl


Partial Public Class SmartService
    Implements ISmartService


    ''' <summary>
    ''' Runs the capital-gains-by-folio request end to end. It looks up the folio's email and takes
    ''' a reference number for the fund. It registers each scheme of the folio under that reference,
    ''' asks the statement service for a PDF built from those rows, saves and mails the PDF, then
    ''' records the request and returns the JSON form of the record's DataSet. The handled failure
    ''' paths return a one-row table with ErrorCode "100" and a message instead.
    ''' </summary>
    Public Function InsertCapitalGainsByFolio(ByVal Fund As String, ByVal Folio As String, ByVal FromDate As String, ByVal ToDate As String, ByVal Password As String) As String Implements ISmartService.InsertCapitalGainsByFolio
        Dim email As String
        Dim capital As String = ""
        Dim capitalbase64 As String = ""
        Dim rtnid As String = ""
        Dim user As String
        Dim error1 As Boolean
        Dim ds As New DataSet
        Dim dt As New DataSet
        Dim ds1 As New DataSet
        Dim ds2 As New DataSet
        Dim ds3 As New DataSet
        Dim refno, refnot As String
        Dim refs As String = ""
        Dim ds4 As New DataSet
        Dim capitalGains As New CapitalGainsByFolio1
        Dim statementService As New Capitalgain.AccountStatementService.AccountStatementService
        ' A timeout of -1 removes the client-side time limit on calls made through this statement
        ' service proxy.
        statementService.Timeout = -1
        Dim UTCDateTime As DateTime = System.DateTime.Now
        ' Local time, day first, passed to insertdata together with the recorded request.
        Dim strdatetime As String = UTCDateTime.ToString("dd-MM-yyyy HH:mm:ss")

        ' The first two slash-separated parts are swapped and joined with hyphens, so "A/B/C"
        ' becomes "B-A-C" and the third part is kept as is. This runs before the Try block, so a
        ' value with fewer than two slashes throws IndexOutOfRangeException to the caller instead
        ' of producing the JSON error.
        Dim fromdateTemp As String = (FromDate).Split("/")(1) + "-" + (FromDate).Split("/")(0) + "-" + (FromDate).Split("/")(2)
        Dim todateTemp As String = (ToDate).Split("/")(1) + "-" + (ToDate).Split("/")(0) + "-" + (ToDate).Split("/")(2)
        Dim fdate As String = fromdateTemp
        Dim tdate As String = todateTemp
        Dim fundCode As String = Fund
        Dim folioNo As String = Folio
        Dim pswd As String = Password
        Dim pswdate As String = ""
        Dim error11 As Boolean = False
        Dim rtnfield As String = ""
        Dim rtnvalue As String = ""

        Try
            ' The email lookup goes through the CapitalGainsByFolio1 helper, not this class's
            ' GetMailID. Only the first row is read. With no rows, the empty-email check is
            ' skipped and email stays unassigned for the mail step.
            ds = capitalGains.GetMailID(fundCode, folioNo)
            If ds.Tables(0).Rows.Count > 0 Then
                email = ds.Tables(0).Rows(0).Item("email")
                ' An empty registered email stops the request before any reference number is taken
                ' or any scheme row is inserted.
                If ds.Tables(0).Rows(0).Item("email") = "" Then
                    ' Error payloads are a DataSet holding one table named "Table", with string
                    ' columns ErrorCode and Message and a single row. ToDictionary turns it into
                    ' the structure the JavaScriptSerializer writes out. serialize and response
                    ' are not declared in this method, so they are class members.
                    Dim table As DataTable = dt.Tables.Add("Table")
                    Dim codeColumn As DataColumn = New DataColumn("ErrorCode")
                    codeColumn.DataType = Type.GetType("System.String")
                    table.Columns.Add(codeColumn)

                    Dim messageColumn As DataColumn = New DataColumn("Message")
                    messageColumn.DataType = Type.GetType("System.String")
                    table.Columns.Add(messageColumn)

                    Dim row1 As DataRow = table.NewRow()
                    row1("Message") = "Email id is not registered with us"
                    row1("ErrorCode") = "100"
                    table.Rows.Add(row1)
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dt))
                    Return response

                End If
            End If

            ' The reference number comes from the first row. The same refno links every insertacst
            ' row below to the PDF request that reads them.
            ds1 = capitalGains.refno(fundCode)

            If ds1.Tables(0).Rows.Count > 0 Then
                refno = ds1.Tables(0).Rows(0).Item("Refno")
            End If

            ds2 = capitalGains.retrieveschme(fundCode, Folio)
            If ds2.Tables(0).Rows.Count > 0 Then
                Dim counte As Integer = 0
                Dim schno As String
                Dim plnn As String
                Dim opn As String
                ' Each scheme row of the folio is registered separately with its scheme, plan,
                ' option and the converted date range. A DBNull option is sent as an empty string,
                ' while Scheme and pln are read directly. Each insert result replaces ds3 and is
                ' not examined.
                For counte = 0 To ds2.Tables(0).Rows.Count - 1 Step 1
                    schno = ds2.Tables(0).Rows(counte).Item("Scheme")
                    plnn = ds2.Tables(0).Rows(counte).Item("pln")
                    If Not IsDBNull(ds2.Tables(0).Rows(counte).Item("opt")) Then
                        opn = ds2.Tables(0).Rows(counte).Item("opt")
                    Else
                        opn = ""
                    End If
                    ds3 = capitalGains.insertacst(fundCode, Folio, schno, plnn, opn, refno, fdate, tdate)
                Next
            End If

            Dim pdfBytes As Byte()
            ' The statement is requested by fund and by the refno shared with the inserted scheme
            ' rows, with the caller's password passed through. A Nothing result is answered with
            ' the "No data found" error rather than an exception.
            pdfBytes = statementService.Print_CapitalGainStatement_SOAformat(fundCode, refno, 1, True, "PDF", pswd)

            If pdfBytes IsNot Nothing Then
                Dim startnum As Integer
                startnum = Rnd(1) * 10000
                Dim pdfpath As String = ""
                ' The folder setting is joined to "Capitalgains" with no separator, so it must end
                ' with a backslash; a setting ending in \pdf\ gives ...\pdf\Capitalgains. A
                ' missing setting makes ToString throw, which is caught below as a generic error.
                Dim pdfFolder As String = ConfigurationManager.AppSettings("pdfCapitalgainpath").ToString()
                If Not Directory.Exists(pdfFolder + "Capitalgains") Then
                    Directory.CreateDirectory(pdfFolder + "Capitalgains")
                End If
                ' The file name carries day, month, four-digit year, hours, minutes, seconds and
                ' six fraction digits. Two requests therefore share a path only within the same
                ' fraction of a second, and a file already at that path is deleted before the new
                ' bytes are written.
                pdfpath = pdfFolder + "Capitalgains\" & "Capitalgains" & Format(Now, "ddMMyyyyHHmmssffffff") & ".pdf"
                If File.Exists(pdfpath) Then
                    File.Delete(pdfpath)
                End If
                Dim fs As New FileStream(pdfpath, FileMode.Create)
                fs.Write(pdfBytes, 0, pdfBytes.Length)
                fs.Close()
                Dim pathParts As String()
                ' The web-relative link is built from the last backslash-separated segment under
                ' the Capitalgains folder, giving Capitalgains/Capitalgains<stamp>.pdf.
                pathParts = Split(pdfpath, "\")
                Dim lastIndex As Integer
                Dim link1, link As String
                lastIndex = UBound(pathParts)
                link = "Capitalgains" + "/" + pathParts(lastIndex)

                ' The mail helper receives the saved file path with the fund, folio, error1, email
                ' and rtnid. rtnid starts empty and is handed on to insertdata right after this
                ' call.
                dt = capitalGains.SendMail(pdfpath, Fund, Folio, error1, email, rtnid)
                ' The request is recorded with type "CAPITAL GAINS" and flag "C". Its returned
                ' DataSet replaces the mail result in dt, so the caller's JSON reflects the
                ' insertdata output.
                ds4 = capitalGains.insertdata("CAPITAL GAINS", fundCode, Folio, fdate, tdate, pswd, strdatetime, rtnid, "C")
                dt = ds4
                serialize = New JavaScriptSerializer()
                response = serialize.Serialize(ToDictionary(dt))

                serialize = New JavaScriptSerializer()
                response = serialize.Serialize(ToDictionary(dt))
                Return response
            Else

                Dim table As DataTable = dt.Tables.Add("Table")
                Dim codeColumn As DataColumn = New DataColumn("ErrorCode")
                codeColumn.DataType = Type.GetType("System.String")
                table.Columns.Add(codeColumn)

                Dim messageColumn As DataColumn = New DataColumn("Message")
                messageColumn.DataType = Type.GetType("System.String")
                table.Columns.Add(messageColumn)

                Dim row1 As DataRow = table.NewRow()
                row1("Message") = "No data found for the selected criteria"
                row1("ErrorCode") = "100"
                table.Rows.Add(row1)
                serialize = New JavaScriptSerializer()
                response = serialize.Serialize(ToDictionary(dt))
                Return response
            End If
        Catch ex As Exception
            ' Any exception inside the Try, from the database, web service, file system or mail
            ' step, is reduced to this flag. The caller gets the generic message without the
            ' exception detail.
            error1 = True
        End Try

        If error1 = True Then

            Dim table As DataTable = dt.Tables.Add("Table")
            Dim codeColumn As DataColumn = New DataColumn("ErrorCode")
            codeColumn.DataType = Type.GetType("System.String")
            table.Columns.Add(codeColumn)

            Dim messageColumn As DataColumn = New DataColumn("Message")
            messageColumn.DataType = Type.GetType("System.String")
            table.Columns.Add(messageColumn)

            Dim row1 As DataRow = table.NewRow()
            row1("Message") = "An Error Occured While Processing Your Request"
            row1("ErrorCode") = "100"
            table.Rows.Add(row1)
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(dt))
            Return response
        Else

        End If
    End Function


    ''' <summary>
    ''' Runs WB99_GetNextRefno_Cons with the given Ref_type on the MFDWEB database and returns
    ''' whatever rows the procedure selects. Exceptions are rethrown to the caller.
    ''' </summary>
    Public Function Insertcapitalgainsbyemailid(ByVal Ref_type As String) As DataSet Implements ISmartService.Insertcapitalgainsbyemailid
        Dim Reader As SqlDataReader
        Dim list As ArrayList = New ArrayList()

        Try
            list = New ArrayList()
            Dim ds As New DataSet
            Dim MFDWEB As String

            MFDWEB = System.Configuration.ConfigurationSettings.AppSettings("MFDWEB").ToString()

            ' The configured value is passed through TamperProofStringDecode with the "KBCONSTR"
            ' argument before it is used as the connection string. Each MFDWEB connection in this
            ' file is opened the same way.
            Dim constr As String = TamperProofStringDecode(MFDWEB, "KBCONSTR")
            Using con1 As New SqlConnection(constr)

            Dim cmd1 As New SqlCommand()
            cmd1.Connection = con1
            cmd1.CommandText = "WB99_GetNextRefno_Cons"
            cmd1.CommandType = CommandType.StoredProcedure
            cmd1.Parameters.AddWithValue("@Ref_type", Ref_type)
            ' CommandTimeout is in seconds, so the procedure may run about 16 minutes before the
            ' client gives up.
            cmd1.CommandTimeout = 1000
            Dim da1 As New SqlDataAdapter()
            con1.Open()
            da1.SelectCommand = cmd1

            ' The connection is already open, so Fill leaves it open; the Using block closes it
            ' when Return leaves the block.
            da1.Fill(ds)
            Return ds
            End Using
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Stores one special-report request through Karvymfs_247SplReports_Insert, passing all
    ''' thirteen values as given, then sends the acknowledgement mail to Email. The mail goes out
    ''' only after the insert has run. If the mail fails, the exception reaches the caller after the
    ''' row is already written, and the DataSet is not returned.
    ''' </summary>
    Public Function splrpt(ByVal fund As String, ByVal stDt As String, ByVal endDt As String, ByVal reptype As String, ByVal distUid As String, ByVal distCode As String, ByVal refno As String, ByVal Email As String, ByVal zippwd As String, ByVal reptypedesc As String, ByVal EncType As String, ByVal reportno As String, ByVal trtype As String) As DataSet Implements ISmartService.splrpt

        Dim Reader As SqlDataReader
        Dim Arrlst As ArrayList = New ArrayList()

        Try
            Arrlst = New ArrayList()
            Dim ds As New DataSet
            Dim MFDWEB As String

            MFDWEB = System.Configuration.ConfigurationSettings.AppSettings("MFDWEB").ToString()

            Dim constr As String = TamperProofStringDecode(MFDWEB, "KBCONSTR")
            Using con As New SqlConnection(constr)

            Dim cmd As New SqlCommand()
            cmd.Connection = con
            cmd.CommandText = "Karvymfs_247SplReports_Insert"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.AddWithValue("@fund", fund)
            cmd.Parameters.AddWithValue("@stDt", stDt)
            cmd.Parameters.AddWithValue("@endDt", endDt)
            cmd.Parameters.AddWithValue("@reptype", reptype)
            cmd.Parameters.AddWithValue("@distUid", distUid)
            cmd.Parameters.AddWithValue("@distCode", distCode)
            cmd.Parameters.AddWithValue("@refno", refno)
            cmd.Parameters.AddWithValue("@Email", Email)
            cmd.Parameters.AddWithValue("@zippwd", zippwd)
            cmd.Parameters.AddWithValue("@reptypedesc", reptypedesc)
            cmd.Parameters.AddWithValue("@EncType", EncType)
            cmd.Parameters.AddWithValue("@reportno", reportno)
            cmd.Parameters.AddWithValue("@trtype", trtype)
            cmd.CommandTimeout = 1000
            Dim da As New SqlDataAdapter()
            con.Open()
            da.SelectCommand = cmd
            da.Fill(ds)
            sendmail(Email)
            Return ds
            End Using
        Catch ex As Exception
            Throw ex
        End Try

    End Function


    Public Function GetMailID(ByVal Fund As String, ByVal acno As String) As DataSet Implements ISmartService.GetMailID

        Dim ds As New DataSet
        Try
            ' The app setting key is the Fund value itself, so each fund needs its own connection
            ' string entry. A missing key makes ToString throw a NullReferenceException, which is
            ' rethrown.
            Dim consg As String = ConfigurationManager.AppSettings(Fund).ToString()
            Dim constr As String = TamperProofStringDecode(consg, "KBCONSTR")
            Using con As New SqlConnection(constr)

            Dim cmd As New SqlCommand()
            cmd.Connection = con
            cmd.CommandText = "getEmailID"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.AddWithValue("@acno", acno)
            cmd.CommandTimeout = 1000
            Dim da As New SqlDataAdapter()
            con.Open()
            ' getEmailID is executed twice: once by ExecuteNonQuery, whose result is dropped, and
            ' again by Fill, which supplies the returned rows.
            cmd.ExecuteNonQuery()
            da.SelectCommand = cmd

            da.Fill(ds)

            Return ds
            End Using
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Registers a mailback statement request through Mob_AcstMailbackReg on the connection from
    ''' the "mfdweb1" setting, which is a different key from MFDWEB. acno, fdt and tdt are typed as
    ''' Double and DateTime, so AddWithValue sends them as numeric and date parameters rather than
    ''' strings.
    ''' </summary>
    Public Function InsertMailBackSOARequesteAccountFolioInsertData(ByVal fund As String, ByVal arncode As String, acno As Double, ByVal email As String, ByVal pswd As String, ByVal fdt As DateTime, ByVal tdt As DateTime, ByVal detailed As String, ByVal flag As String) As DataSet Implements ISmartService.InsertMailBackSOARequesteAccountFolioInsertData
        Dim rtnstatus As String = ""
        Dim rtnid As String = ""
        Dim ds As New DataSet

        Try
            Dim consg As String = System.Configuration.ConfigurationSettings.AppSettings("mfdweb1").ToString()
            Dim constr As String = TamperProofStringDecode(consg, "KBCONSTR")
            Using con As New SqlConnection(constr)

            Dim cmd As New SqlCommand()
            cmd.Connection = con
            cmd.CommandText = "Mob_AcstMailbackReg"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.AddWithValue("@fund", fund)
            cmd.Parameters.AddWithValue("@arncode", arncode)
            cmd.Parameters.AddWithValue("@acno", acno)
            cmd.Parameters.AddWithValue("@emailid", email)
            cmd.Parameters.AddWithValue("@password", pswd)
            cmd.Parameters.AddWithValue("@fromdate", fdt)
            cmd.Parameters.AddWithValue("@todate", tdt)
            cmd.Parameters.AddWithValue("@detailed", detailed)
            cmd.Parameters.AddWithValue("@flag", flag)
            cmd.CommandTimeout = 1000
            Dim da As New SqlDataAdapter()
            con.Open()
            da.SelectCommand = cmd
            da.Fill(ds)
            Return ds
            End Using
        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Sends a fixed HTML acknowledgement to one address over SMTP through the CDO.Message COM
    ''' object. Server, port, sending mode, authentication mode and credentials are read from app
    ''' settings. The function never assigns a return value, so callers receive Nothing and learn of
    ''' a failure only through the rethrown exception.
    ''' </summary>
    Public Function sendmail(ByVal Email As String) As DataSet Implements ISmartService.sendmail
        Try
            Dim conn As SqlConnection
            Dim MFDWEB As String
            MFDWEB = System.Configuration.ConfigurationSettings.AppSettings("MFDWEB").ToString()
            Dim constr As String = TamperProofStringDecode(MFDWEB, "KBCONSTR")
            conn = New SqlConnection(constr)
            Dim msg As String

            Dim smtpServer As String
            Dim authUser As String
            Dim smptServerPort As String
            Dim sendusing As String
            Dim smtpauthenticate As String
            Dim authPass As String

            smtpServer = System.Configuration.ConfigurationManager.AppSettings("Server").ToString()
            authUser = System.Configuration.ConfigurationManager.AppSettings("UserName").ToString()
            authPass = System.Configuration.ConfigurationManager.AppSettings("Password").ToString()
            smptServerPort = System.Configuration.ConfigurationManager.AppSettings("smtpserverport").ToString()
            sendusing = System.Configuration.ConfigurationManager.AppSettings("sendusing").ToString()
            smtpauthenticate = System.Configuration.ConfigurationManager.AppSettings("smtpauthenticate").ToString()

            Dim sb As New StringBuilder
            sb.Append("<table width='85%'><tr><td><b>Dear Investor,<b></td></tr>")
            sb.Append("<tr><td>&nbsp;</td></tr>")
            sb.Append("<tr><td><br></td></tr>")
            ' The body tells the investor that capital gains statements requested by email id or
            ' PAN are sent as one email per fund.
            sb.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'> Thank You for your request. Please be informed that CGS by Email id/PAN will be triggered fund wise. For example if you have investments in 10 different mutual funds then 10 different emails at fund level will be triggered to you.</td></tr>")
            sb.Append("<tr><td>&nbsp;</td></tr>")
            sb.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'>Best Regards,</td></tr>")
            sb.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'><b>KFintech</b></td></tr>")
            sb.Append("<tr><td>&nbsp;</td></tr>")
            sb.Append("<tr><td>&nbsp;</td></tr>")
            sb.Append("<tr><td>&nbsp;</td></tr>")
            sb.Append("</table></body></html>")

            ' CreateObject binds late, so CDO must be registered on the host, and every member
            ' used below is resolved at run time.
            Dim cdoMessage As Object = CreateObject("CDO.Message")

            ''''''' Here we specify that we will use a remote SMTP server to send our mail
            ''''''' This is the generic way to send a mail using CDO
            With cdoMessage.Configuration.Fields
                ' The configuration fields are keyed by the CDO schema URIs and take effect only
                ' once Update is called.
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = smtpServer
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = smptServerPort
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendusing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = smtpauthenticate
                '--------If smtp server does not need authentication comment below lines.
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = authUser
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = authPass
                .Update()
            End With
            '----Setting Header Information
            With cdoMessage.Fields
                ' This custom header carries a fixed prefix followed by the recipient address.
                .Item("urn:schemas:mailheader:X-APIHEADER") = "Kfinkart_sendmail_All_123456_" & Email
                .Update()
            End With
            ''''''' Here we assign the properties of the e-mail message
            cdoMessage.From = "CustomerCare@prisavo.com"
            ' Trim removes surrounding spaces from the address; no other check is made on it here.
            cdoMessage.To = Trim(Email)
            cdoMessage.subject = "Acknowledgement for Capital Gains statement"
            cdoMessage.htmlBody = sb.ToString()
            '''''' Here we will send the mail
            cdoMessage.Send()
            cdoMessage = Nothing
        Catch Exp As Exception
            Throw Exp
        End Try

    End Function

End Class
