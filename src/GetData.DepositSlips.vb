' Renders bank deposit-slip reports from a remote SQL Server Reporting Services server as Excel
' bytes, writes them under the application's Ktrackgo_DepositSlip folder and returns a one-row
' DataSet whose Path column points at the result. It also runs two stored procedures that return
' transaction-confirmation and SIP-cancellation data. Every rendering method passes the file name
' it builds through DepositSlipFilePath before writing. Each public method catches any exception,
' logs it with its inputs and returns the result of GetErrorcode or GetErrorcode_refno instead of
' throwing.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Configuration
Imports System.Web
Imports System.Web.Hosting
Imports System.IO
Imports System.Math
Imports System.Web.Services
Imports Microsoft.Office.Core
Imports System.Web.Mail.SmtpMail
Imports System.Web.Mail.MailMessage
Imports System.Net
Imports System.Net.Mail
Imports Microsoft.Reporting.WebForms
Imports System.Threading.Tasks.Task
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices.Marshal
Imports System.Net.NetworkCredential
Imports Newtonsoft.Json          ' https://www.nuget.org/packages/Newtonsoft.Json/  
Imports Newtonsoft.Json.JsonConvert


Partial Public Class GetData

    ''' <summary>
    ''' Turns a bare file name into a full path inside the Ktrackgo_DepositSlip folder under the
    ''' application root, and throws ArgumentException for any name that would land elsewhere. The
    ''' callers' Catch blocks turn that exception into error code 100.
    ''' </summary>
    Private Function DepositSlipFilePath(fileName As String) As String
        ' GetFullPath normalises the folder, and the trailing separator keeps the later prefix
        ' test from also matching a sibling folder such as "Ktrackgo_DepositSlipX".
        Dim baseDir As String = System.IO.Path.GetFullPath(HostingEnvironment.ApplicationPhysicalPath.ToString & "Ktrackgo_DepositSlip\")
        ' The invalid file-name characters include both directory separators, so a name such as
        ' "a\b.xls" or "../x.xls" is rejected here before any path is built.
        If fileName.IndexOfAny(System.IO.Path.GetInvalidFileNameChars()) >= 0 Then
            Throw New ArgumentException("Invalid file name.")
        End If
        Dim fullPath As String = System.IO.Path.GetFullPath(baseDir & fileName)
        ' Catches names with no invalid characters that still resolve outside the folder: ".."
        ' resolves to the application root, which does not start with baseDir.
        If Not fullPath.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase) Then
            Throw New ArgumentException("Invalid file name.")
        End If
        Return fullPath
    End Function



    ''' <summary>
    ''' Renders one deposit-slip report chosen by fund, saves it as an .xls file and returns the
    ''' configured KtrackGoDepositSlip prefix joined to the file name. ReqNo is not read, and branch
    ''' appears only in the error log.
    ''' </summary>
    Public Function DepositSlip_Ktrackgo(ReqNo As String, fund As String, trdate As String, branch As String, refno As String) As DataSet
        Try
            Dim objnc As New System.Net.CredentialCache
            Dim bytes() As Byte
            objnc.Add(New System.Uri("http://10.41.27.36:83/ReportServer"), "NTLM", New System.Net.NetworkCredential("<report-user>", "<report-password>", "corp.example"))
            ' Swaps the first two slash-separated fields, so "a/b/c" becomes "b/a/c". Any fields
            ' after the third are dropped, and fewer than three fields throw
            ' IndexOutOfRangeException, which ends in error code 100.
            trdate = Split(trdate, "/")(1) + "/" + Split(trdate, "/")(0) + "/" + Split(trdate, "/")(2)

            Dim trxnchqtype As String = "HDFC BANK"
            Dim parentfolder As String = ConfigurationManager.AppSettings("SSRSReportsFolder").ToString()
            ' SimplePageHeaders makes the Excel renderer place page headers in the worksheet
            ' header section rather than in cells.
            Dim devInfo As String = "<DeviceInfo><SimplePageHeaders>True</SimplePageHeaders></DeviceInfo>"
            ' These locals only receive Render's out values, and none of them is read afterwards.
            Dim extension As String = ""
            Dim mimeType1 As String = ""
            Dim encoding1 As String = ""

            Dim streamIds1 As String() = Nothing
            Dim warnings1() As Microsoft.Reporting.WebForms.Warning = Nothing

            Dim reportViewer As New Microsoft.Reporting.WebForms.ReportViewer
            reportViewer.ProcessingMode = ProcessingMode.Remote
            ' The server address comes from the ReportServerUrl setting, and authentication comes
            ' from MyReportServerCredentials.
            reportViewer.ServerReport.ReportServerCredentials = New MyReportServerCredentials
            reportViewer.ServerReport.ReportServerUrl = New Uri(ConfigurationManager.AppSettings("ReportServerUrl"))
            ' In VB a Nothing string equals "", so Nothing and empty funds skip the trim and reach
            ' the report unchanged.
            If fund <> "" Then
                fund = fund.Trim.ToUpper()
            End If
            ' The comparison runs after trimming, so " 152 " selects the Axis report. Any other
            ' value, empty included, selects the HDFC report.
            If fund = "152" Then
                reportViewer.ServerReport.ReportPath = String.Format("/{0}/{1}", parentfolder, "Kbolt Go - Axis Bank Hard Copy")
            Else
                reportViewer.ServerReport.ReportPath = String.Format("/{0}/{1}", parentfolder, "HDFC Bank Hard Copy")
            End If

            Dim repparam As ReportParameter = Nothing
            Dim repparamarr As List(Of ReportParameter) = New List(Of ReportParameter)()
            repparam = New ReportParameter("fund", fund)
            repparamarr.Add(repparam)
            repparam = New ReportParameter("trdate", trdate)
            repparamarr.Add(repparam)
            repparam = New ReportParameter("userref", refno)
            repparamarr.Add(repparam)
            ' The report parameter always receives the literal "##", whatever the value of the
            ' local trxnchqtype.
            repparam = New ReportParameter("trxnchqtype", "##")
            repparamarr.Add(repparam)
            ' All four parameters are sent in one call. A name the report does not define makes
            ' the server throw, which ends in error code 100.
            reportViewer.ServerReport.SetParameters(repparamarr)

            bytes = reportViewer.ServerReport.Render("Excel", devInfo, extension, mimeType1, encoding1, streamIds1, warnings1)
            ' The name is the fund followed by a 14-digit timestamp to the second. Two calls for
            ' the same fund within one second produce the same name, and the later call deletes
            ' and replaces the earlier file.
            Dim pdf_file_path As String = DepositSlipFilePath(Trim(fund) & Format(Now, "ddMMyyyyHHmmss") & ".xls")
            If System.IO.File.Exists(pdf_file_path) Then
                System.IO.File.Delete(pdf_file_path)
            End If

            Dim stream As New FileStream(pdf_file_path, FileMode.Create)
            stream.Write(bytes, 0, bytes.Length)
            stream.Close()
            Dim arrFileName() As String = Split(pdf_file_path, "\")
            ' The last segment is the bare file name. It is appended to the KtrackGoDepositSlip
            ' setting with no separator added, so the setting must end with its own.
            Dim str_File_Name() As String = Split(pdf_file_path, IO.Path.DirectorySeparatorChar)


            Dim Path As String = ConfigurationManager.AppSettings("KtrackGoDepositSlip") & str_File_Name(UBound(str_File_Name))


            ' A success result is one row with Error_Code "0", in the same column layout the
            ' caller gets from the report path.
            Dim ds As New DataSet
            Dim dt As New DataTable()
            dt.Columns.Add("Error_Code")
            dt.Columns.Add("Error_Message")
            dt.Columns.Add("Path")

            Dim newRow As DataRow
            newRow = dt.NewRow()
            newRow("Error_Code") = "0"
            newRow("Error_Message") = "Success"
            newRow("Path") = Path

            dt.Rows.Add(newRow)
            ds.Tables.Add(dt)
            ' Only one table is added above, so the Else branch is the one that runs here.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds

        Catch ex As Exception
            ' trdate has already been swapped if the failure came after that step, so the logged
            ' date may differ from the one the caller passed.
            WriteLog(ex.Message, ex.Source, DateAndTime.Now.ToString, "DepositSlip_Ktrackgo ", fund + "," + trdate + "," + branch + "," + refno)
            Return GetErrorcode(100, "Error occured while processing the Request")
        End Try
    End Function


    ''' <summary>
    ''' Renders both the Axis and HDFC reports with the same parameters, whatever the fund, and
    ''' merges their sheets into one workbook through Excel automation. It saves that workbook and
    ''' returns its full local file path rather than a KtrackGoDepositSlip-prefixed one. email is
    ''' not read.
    ''' </summary>
    Public Function DepositSlip_Ktrackgo_test(ReqNo As String, fund As String, trdate As String, branch As String, refno As String, email As String) As DataSet
        Try
            Dim objnc As New System.Net.CredentialCache
            Dim bytes() As Byte
            Dim bytes1() As Byte
            objnc.Add(New System.Uri("http://10.41.27.36:83/ReportServer"), "NTLM", New System.Net.NetworkCredential("<report-user>", "<report-password>", "corp.example"))
            trdate = Split(trdate, "/")(1) + "/" + Split(trdate, "/")(0) + "/" + Split(trdate, "/")(2)

            Dim trxnchqtype As String = "HDFC BANK"
            Dim parentfolder As String = ConfigurationManager.AppSettings("SSRSReportsFolder").ToString()
            Dim devInfo As String = "<DeviceInfo><SimplePageHeaders>True</SimplePageHeaders></DeviceInfo>"
            Dim extension As String = ""
            Dim mimeType1 As String = ""
            Dim encoding1 As String = ""

            Dim streamIds1 As String() = Nothing
            Dim warnings1() As Microsoft.Reporting.WebForms.Warning = Nothing

            Dim reportViewer As New Microsoft.Reporting.WebForms.ReportViewer
            reportViewer.ProcessingMode = ProcessingMode.Remote
            reportViewer.ServerReport.ReportServerCredentials = New MyReportServerCredentials
            reportViewer.ServerReport.ReportServerUrl = New Uri(ConfigurationManager.AppSettings("ReportServerUrl"))

            Dim reportViewer1 As New Microsoft.Reporting.WebForms.ReportViewer
            reportViewer1.ProcessingMode = ProcessingMode.Remote
            reportViewer1.ServerReport.ReportServerCredentials = New MyReportServerCredentials
            reportViewer1.ServerReport.ReportServerUrl = New Uri(ConfigurationManager.AppSettings("ReportServerUrl"))

            If fund <> "" Then
                fund = fund.Trim.ToUpper()
            End If
            ' Both report paths are fixed here, so unlike DepositSlip_Ktrackgo the fund value does
            ' not choose a report.
            reportViewer.ServerReport.ReportPath = String.Format("/{0}/{1}", parentfolder, "Kbolt Go - Axis Bank Hard Copy")
            reportViewer1.ServerReport.ReportPath = String.Format("/{0}/{1}", parentfolder, "HDFC Bank Hard Copy")


            Dim repparam As ReportParameter = Nothing
            Dim repparamarr As List(Of ReportParameter) = New List(Of ReportParameter)()
            repparam = New ReportParameter("fund", fund)
            repparamarr.Add(repparam)
            repparam = New ReportParameter("trdate", trdate)
            repparamarr.Add(repparam)
            repparam = New ReportParameter("userref", refno)
            repparamarr.Add(repparam)
            repparam = New ReportParameter("trxnchqtype", "##")
            repparamarr.Add(repparam)
            reportViewer.ServerReport.SetParameters(repparamarr)
            ' The same parameter list goes to both servers' reports, so both must define the same
            ' four parameter names.
            reportViewer1.ServerReport.SetParameters(repparamarr)

            bytes = reportViewer.ServerReport.Render("Excel", devInfo, extension, mimeType1, encoding1, streamIds1, warnings1)
            ' The second Render overwrites the out values from the first, and neither set is read.
            bytes1 = reportViewer1.ServerReport.Render("Excel", devInfo, extension, mimeType1, encoding1, streamIds1, warnings1)

            ' One timestamp is shared by all three file names, so the two intermediate files and
            ' the merged file differ only by "Axis", "HDFC" or the refno.
            Dim val = Format(Now, "ddMMyyyyHHmmss")
            Dim pdf_file_pathaxis As String = DepositSlipFilePath(Trim(fund) & "Axis" & val & ".xls")
            Dim pdf_file_pathhdfc As String = DepositSlipFilePath(Trim(fund) & "HDFC" & val & ".xls")
            If System.IO.File.Exists(pdf_file_pathaxis) Then
                System.IO.File.Delete(pdf_file_pathaxis)
            End If
            ' The Axis stream is opened before the HDFC file is checked, so both files are held
            ' open together until the Close calls below.
            Dim stream As New FileStream(pdf_file_pathaxis, FileMode.Create)
            If System.IO.File.Exists(pdf_file_pathhdfc) Then
                System.IO.File.Delete(pdf_file_pathhdfc)
            End If
            Dim stream1 As New FileStream(pdf_file_pathhdfc, FileMode.Create)
            stream.Write(bytes, 0, bytes.Length)
            stream1.Write(bytes1, 0, bytes1.Length)
            stream.Close()
            stream1.Close()
            Dim str_File_Name() As String = Split(pdf_file_pathaxis, IO.Path.DirectorySeparatorChar)
            Dim str_File_Name1() As String = Split(pdf_file_pathhdfc, IO.Path.DirectorySeparatorChar)
            Dim Pathaxis As String = ConfigurationManager.AppSettings("KtrackGoDepositSlip") & str_File_Name(UBound(str_File_Name))
            Dim pathhdfc As String = ConfigurationManager.AppSettings("KtrackGoDepositSlip") & str_File_Name1(UBound(str_File_Name1))

            ' Starts an Excel instance through COM interop, which needs Excel installed on the
            ' machine running this code.
            Dim xlapp As New Excel.Application
            Dim xlwkbooksaxis, xlwkbookshdfc As Excel.Workbook
            Dim pdf_file_path_final As String
            Try
            xlapp.Visible = True
            ' Workbooks.Add with a path creates a new workbook using that file as a template. In a
            ' fresh instance the Axis copy becomes Workbooks(1) and the HDFC copy Workbooks(2).
            xlwkbooksaxis = xlapp.Workbooks.Add(pdf_file_pathaxis)
            xlwkbookshdfc = xlapp.Workbooks.Add(pdf_file_pathhdfc)

            ' Copies every sheet of every workbook after the first into workbook 1, each one
            ' placed before its current first sheet. With HDFC sheets H1 and H2 and Axis sheet A1,
            ' the result is H2, H1, A1, so multiple sheets come out in reverse order.
            For wb As Integer = 2 To xlapp.Workbooks.Count
                For ws As Integer = 1 To xlapp.Workbooks(wb).Worksheets.Count
                    Dim xlsh As Excel.Worksheet = xlapp.Workbooks(wb).Worksheets(ws)
                    xlsh.Copy(xlapp.Workbooks(1).Worksheets(1))
                Next
            Next
            ' refno becomes part of the file name, so a refno containing "/" or "\" fails the name
            ' check and the request ends in error code 100.
            pdf_file_path_final = DepositSlipFilePath(Trim(fund) & refno & val & ".xls")
            ' SaveCopyAs writes workbook 1 to the new path and leaves the in-memory workbook open
            ' and unsaved, so the Close calls below decide its fate.
            xlapp.Workbooks(1).SaveCopyAs(pdf_file_path_final)
            Finally
                ' Also when a step above throws, so that no Excel instance is left running.
                If xlwkbooksaxis IsNot Nothing Then xlwkbooksaxis.Close(0)
                ' Close(0) closes without saving, so the template-based workbooks are discarded
                ' rather than written back.
                If xlwkbookshdfc IsNot Nothing Then xlwkbookshdfc.Close(0)
                xlapp.Quit()
            End Try

            ' Runs after Excel has closed its workbooks, so only the merged file is left in the
            ' folder.
            If System.IO.File.Exists(pdf_file_pathaxis) Then
                System.IO.File.Delete(pdf_file_pathaxis)
            End If
            If System.IO.File.Exists(pdf_file_pathhdfc) Then
                System.IO.File.Delete(pdf_file_pathhdfc)
            End If


            Dim ds As New DataSet
            Dim dt As New DataTable()
            dt.Columns.Add("Error_Code")
            dt.Columns.Add("Error_Message")
            dt.Columns.Add("Path")

            Dim newRow As DataRow
            newRow = dt.NewRow()
            newRow("Error_Code") = "0"
            newRow("Error_Message") = "Success"
            ' This is the local path produced by DepositSlipFilePath. Pathaxis and pathhdfc are
            ' built above but not returned.
            newRow("Path") = pdf_file_path_final

            dt.Rows.Add(newRow)
            ds.Tables.Add(dt)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds

        Catch ex As Exception
            ' The log label is the same text DepositSlip_Ktrackgo uses, so entries from the two
            ' methods cannot be told apart by it.
            WriteLog(ex.Message, ex.Source, DateAndTime.Now.ToString, "DepositSlip_Ktrackgo ", fund + "," + trdate + "," + branch + "," + refno)
            ' The error message is prefixed with ReqNo, unlike the other methods in this file.
            Return GetErrorcode(100, ReqNo.ToString() + " : Error occured while processing the Request")
        End Try
    End Function


    ''' <summary>
    ''' Same flow as DepositSlip_Ktrackgo: one report chosen by fund, saved as .xls and returned as
    ''' a prefixed path. The differences are that the report server address is fixed in code and the
    ''' path is split on a literal backslash.
    ''' </summary>
    Public Function DepositSlip_Ktrackgo_backup261122020(ReqNo As String, fund As String, trdate As String, branch As String, refno As String) As DataSet
        Try
            Dim objnc As New System.Net.CredentialCache
            Dim bytes() As Byte
            objnc.Add(New System.Uri("http://192.168.14.45/reportserver"), "NTLM", New System.Net.NetworkCredential("<report-user>", "<report-password>", "legacy.example"))
            trdate = Split(trdate, "/")(1) + "/" + Split(trdate, "/")(0) + "/" + Split(trdate, "/")(2)

            Dim trxnchqtype As String = "HDFC BANK"
            Dim parentfolder As String = ConfigurationManager.AppSettings("SSRSReportsFolder").ToString()
            Dim devInfo As String = "<DeviceInfo><SimplePageHeaders>True</SimplePageHeaders></DeviceInfo>"
            Dim extension As String = ""
            Dim mimeType1 As String = ""
            Dim encoding1 As String = ""

            Dim streamIds1 As String() = Nothing
            Dim warnings1() As Microsoft.Reporting.WebForms.Warning = Nothing

            Dim reportViewer As New Microsoft.Reporting.WebForms.ReportViewer
            reportViewer.ProcessingMode = ProcessingMode.Remote
            reportViewer.ServerReport.ReportServerCredentials = New MyReportServerCredentials
            ' Uses a fixed report server address in place of the ReportServerUrl setting read by
            ' the other two methods.
            reportViewer.ServerReport.ReportServerUrl = New Uri("http://192.168.15.122/ReportServer")
            If fund <> "" Then
                fund = fund.Trim.ToUpper()
            End If
            If fund = "152" Then
                reportViewer.ServerReport.ReportPath = String.Format("/{0}/{1}", parentfolder, "Kbolt Go - Axis Bank Hard Copy")
            Else
                reportViewer.ServerReport.ReportPath = String.Format("/{0}/{1}", parentfolder, "HDFC Bank Hard Copy")
            End If

            Dim repparam As ReportParameter = Nothing
            Dim repparamarr As List(Of ReportParameter) = New List(Of ReportParameter)()
            repparam = New ReportParameter("fund", fund)
            repparamarr.Add(repparam)
            repparam = New ReportParameter("trdate", trdate)
            repparamarr.Add(repparam)
            repparam = New ReportParameter("userref", refno)
            repparamarr.Add(repparam)
            repparam = New ReportParameter("trxnchqtype", "##")
            repparamarr.Add(repparam)
            reportViewer.ServerReport.SetParameters(repparamarr)

            bytes = reportViewer.ServerReport.Render("Excel", devInfo, extension, mimeType1, encoding1, streamIds1, warnings1)
            Dim pdf_file_path As String = DepositSlipFilePath(Trim(fund) & Format(Now, "ddMMyyyyHHmmss") & ".xls")
            If System.IO.File.Exists(pdf_file_path) Then
                System.IO.File.Delete(pdf_file_path)
            End If

            Dim stream As New FileStream(pdf_file_path, FileMode.Create)
            stream.Write(bytes, 0, bytes.Length)
            stream.Close()
            Dim arrFileName() As String = Split(pdf_file_path, "\")
            ' Splitting on a literal "\" gives the same last segment as the DirectorySeparatorChar
            ' split on Windows.
            Dim str_File_Name() As String = Split(pdf_file_path, "\")


            Dim Path As String = ConfigurationManager.AppSettings("KtrackGoDepositSlip") & str_File_Name(UBound(str_File_Name))


            Dim ds As New DataSet
            Dim dt As New DataTable()
            dt.Columns.Add("Error_Code")
            dt.Columns.Add("Error_Message")
            dt.Columns.Add("Path")

            Dim newRow As DataRow
            newRow = dt.NewRow()
            newRow("Error_Code") = "0"
            newRow("Error_Message") = "Success"
            newRow("Path") = Path

            dt.Rows.Add(newRow)
            ds.Tables.Add(dt)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds

        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateAndTime.Now.ToString, "DepositSlip_Ktrackgo ", fund + "," + trdate + "," + branch + "," + refno)
            Return GetErrorcode(100, "Error occured while processing the Request")
        End Try
    End Function

    '===========================================================================
    'TRANSCATIONCONFIRMATION
    '===========================================================================

    Public Function Gettrxnconfirmationdata(ByVal trtype As String, refno As String, paymenttype As String, bankid As String, upi_orderid As String, UserId As String, Fund As String) As DataSet
        ' Runs the Ktrack_Txndata_schedule_v17 procedure on the connection string from the KBOLT
        ' setting, after passing it through TamperProofStringDecode with key "KBCONSTR".
        Try
            Dim Encode As New EncodingDecoding
            Dim ds As New DataSet
            Dim cmd As New SqlClient.SqlCommand
            Dim FBFConString As String = ConfigurationManager.AppSettings("KBOLT").ToString
            Dim con As New SqlClient.SqlConnection(Encode.TamperProofStringDecode(FBFConString, "KBCONSTR"))
            ' Fill opens the closed connection itself and closes it again when it finishes, so no
            ' explicit Open or Close is needed.
            Dim da As New SqlClient.SqlDataAdapter("Ktrack_Txndata_schedule_v17", con)

            da.SelectCommand.CommandType = CommandType.StoredProcedure

            ' SqlClient trims a VarChar value to the declared size when sending, so, for example,
            ' a refno longer than 20 characters reaches the procedure cut to 20.
            da.SelectCommand.Parameters.Add("@i_trtype", SqlDbType.VarChar, 20).Value = trtype
            da.SelectCommand.Parameters.Add("@i_refno", SqlDbType.VarChar, 20).Value = refno
            da.SelectCommand.Parameters.Add("@Paymenttype", SqlDbType.VarChar, 30).Value = paymenttype
            da.SelectCommand.Parameters.Add("@BANKID", SqlDbType.VarChar, 200).Value = bankid
            da.SelectCommand.Parameters.Add("@upi_orderid", SqlDbType.VarChar, 100).Value = upi_orderid
            da.SelectCommand.Parameters.Add("@Uid", SqlDbType.VarChar, 100).Value = UserId
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 10).Value = Fund

            ' CommandTimeout is in seconds, so a call can wait up to 1000 seconds before failing.
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            ' If the procedure returns no result set, ds.Tables(0) throws, and the request ends in
            ' error code 100.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateAndTime.Now.ToString, "Gettrxnconfirmationdata ", trtype + "," + refno + "," + paymenttype + "," + bankid + "," + upi_orderid)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Chooses the database per request: the trimmed fund value is itself the appSettings key whose
    ''' encoded connection string is used.
    ''' </summary>
    Public Function Fn_SipCancelationReport(Reqno As String, Fund As String, acno As String, trtype As String) As DataSet
        Try
            Dim Encode As New EncodingDecoding
            Dim ds As New DataSet
            Dim cmd As New SqlClient.SqlCommand

            ' An unknown fund makes AppSettings return Nothing, and ToString on it throws
            ' NullReferenceException, which ends in the Catch with error 100.
            Dim FBFConString As String = ConfigurationManager.AppSettings(Trim(Fund)).ToString
            Dim con As New SqlClient.SqlConnection(Encode.TamperProofStringDecode(FBFConString, "KBCONSTR"))
            Dim da As New SqlClient.SqlDataAdapter("Ktrack_SIPCancellationReportingdet_Revised", con)

            da.SelectCommand.CommandType = CommandType.StoredProcedure

            ' Only the first three characters of fund are sent. The untrimmed fund is passed even
            ' though the trimmed one chose the connection.
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 3).Value = Fund
            da.SelectCommand.Parameters.Add("@acno", SqlDbType.VarChar, 15).Value = acno
            da.SelectCommand.Parameters.Add("@trtype", SqlDbType.VarChar, 10).Value = trtype

            da.SelectCommand.CommandTimeout = 1000
            ' Tables are not renamed here, so the caller sees the adapter's default names "Table",
            ' "Table1" and so on, not "Dtinformation".
            da.Fill(ds)

            Return ds
        Catch ex As Exception
            ' The log entry is labelled with the stored procedure name and carries Reqno, while
            ' the error result also carries Reqno through GetErrorcode_refno.
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateAndTime.Now.ToString, "Ktrack_SIPCancellationReportingdet_Revised", "")
            Return GetErrorcode_refno(100, "Error occured while processing the Request ", Reqno)
        Finally

        End Try

    End Function


End Class
