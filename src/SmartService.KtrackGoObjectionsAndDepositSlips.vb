Imports System.ServiceModel.Activation
Imports System.Web
Imports System.Web.Hosting
Imports System.Web.Script.Serialization
Imports System.IO
Imports System.Net.Mail
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports DotNetIntegrationKit
Imports System.Security.Cryptography
Imports System.Configuration
Imports System.Xml.Serialization
Imports System.Data.OleDb
Imports Microsoft.Reporting.WebForms
Imports XlFileFormat = Microsoft.Office.Interop.Excel.XlFileFormat
Imports Excel = Microsoft.Office.Interop.Excel
Imports Excel_Workbook = Microsoft.Office.Interop.Excel.Workbook
Imports Excel_Worksheet = Microsoft.Office.Interop.Excel.Worksheet
Imports System.Web.Mail
Imports System.Web.Mail.MailMessage
Imports System.Web.HttpContext
Imports System.ServiceModel.Web
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.Xml.Serialization.XmlSerializer
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization.Json.DataContractJsonSerializer
Imports itextsharp.text
Imports itextsharp.text.pdf

Partial Public Class SmartService
    Implements ISmartService
    ''' <summary>
    ''' Logs the request, validates the admin through Checkvalidadmin_imei, and fetches rows from
    ''' obj.Objection_Ktrackgo for a fund, date range, branch and InvStatus. It returns those rows
    ''' as JSON. When the decoded BtnFlag is "E", it also writes every returned table to an Excel
    ''' workbook saved under the ObjectionKtrackGoFolderPath setting, or swaps the result for a
    ''' "File Not Found" dataset when nothing came back.
    ''' </summary>
    Public Function Objection_Ktrackgo(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Trdate As String, ByVal Todate As String, ByVal Branch As String, ByVal InvStatus As String, ByVal BtnFlag As String) As String Implements ISmartService.Objection_Ktrackgo
        Try
            ' An upper bound of 10 gives eleven slots, indexes 0 to 10, one for each parameter in
            ' ToFields order.
            Dim ToArray(10) As String
            Dim ToFields As String
            ToArray(0) = Adminusername : ToArray(1) = Adminpassword : ToArray(2) = IMEI : ToArray(3) = OS : ToArray(4) = APKVer : ToArray(5) = Fund : ToArray(6) = Trdate : ToArray(7) = Todate : ToArray(8) = Branch : ToArray(9) = InvStatus : ToArray(10) = BtnFlag
            ToFields = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Trdate, Todate, Branch, InvStatus, BtnFlag"
            methodname = "Objection_Ktrackgo" : responsestring = Preparereqrespstring(methodname, ToArray, ToFields)
            ' The KMR_Slno of this request log row ties the objection query and every response log
            ' row to this request.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If (responsestring <> "") Then
                Dim checkuser As DataSet = Checkvalidadmin_imei(ToArray, ToFields)
                ' Only the exact pair "500" and "Sucess" in the first row counts as a valid admin.
                ' Anything else is returned as the validation dataset.
                If (checkuser.Tables(0).Rows(0)("Error_Code").ToString() = "500" And checkuser.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess") Then
                    ' BtnFlag is not passed on. It only decides below whether an Excel file is
                    ' produced.
                    encDataset = obj.Objection_Ktrackgo(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(Trdate), obj1.Decode(Todate), obj1.Decode(Branch), obj1.Decode(InvStatus))
                    ' For any other flag value the export is skipped and encDataset goes straight
                    ' to the response checks.
                    If obj1.Decode(BtnFlag) = "E" Then
                        If (encDataset.Tables.Count > 0) Then
                            ' Only the first table is checked for rows. An empty first table
                            ' replaces the result with "File Not Found" even if later tables have
                            ' rows.
                            If encDataset.Tables(0).Rows.Count > 0 Then
                                Dim ihno As String
                                ' ihno stays Nothing when the column is missing. A DBNull value
                                ' fails the implicit conversion to String and ends in the Code0115
                                ' response.
                                If encDataset.Tables(0).Columns.Contains("Ihno") Then
                                    ihno = encDataset.Tables(0).Rows(0)("Ihno")
                                End If
                                Dim app As Excel.Application
                                Dim wb As Excel_Workbook
                                Dim ws As Excel_Worksheet
                                Dim xpath As String
                                Dim rowIndex, colIndex As Integer
                                Dim dt As DataTable
                                Dim Today As String
                                ' The Excel instance is created before the inner Try, so a failure
                                ' to start it goes straight to the outer Catch and never reaches
                                ' Quit.
                                app = New Excel.Application
                                Try
                                    wb = app.Workbooks.Add
                                    ' Each table becomes its own sheet named after the table. Row
                                    ' 1 holds the column names and data starts at row 2. Worksheet
                                    ' columns count from 1, while DataTable columns count from 0.
                                    For Each dt In encDataset.Tables
                                        ws = wb.Sheets.Add()
                                        ws.Name = dt.TableName
                                        For colIndex = 1 To dt.Columns.Count
                                            ws.Cells(1, colIndex) = dt.Columns(colIndex - 1).ColumnName
                                        Next
                                        For rowIndex = 0 To dt.Rows.Count - 1
                                            For colIndex = 0 To dt.Columns.Count - 1
                                                ' For example, the value in data row 0, column 0
                                                ' lands in cell (2, 1), just under its header.
                                                ws.Cells(rowIndex + 2, colIndex + 1) = dt.Rows(rowIndex).ItemArray(colIndex).ToString
                                            Next
                                        Next
                                    Next
                                    ' HHmmss is a six-digit time of day, so 14:05:09 gives
                                    ' "140509". It is used only when no Ihno value is available.
                                    Today = Now.ToString("HHmmss")
                                    ' In Visual Basic an empty string compares equal to Nothing
                                    ' here, so an empty Ihno also falls back to the time-based
                                    ' name.
                                    If (ihno <> Nothing) Then
                                        ' With decoded Fund "abc" and Ihno "1234" the name is
                                        ' "ABC_1234.xlsx". Without Ihno, at 14:05:09, it would be
                                        ' "ABC_140509.xlsx".
                                        xpath = obj1.Decode(Fund).ToUpper() + "_" + ihno + ".xlsx"
                                    Else
                                        xpath = obj1.Decode(Fund).ToUpper + "_" + Today + ".xlsx"
                                    End If
                                    ' A name containing any character that is invalid in file
                                    ' names stops the export with ArgumentException, which the
                                    ' outer Catch reports as Code0115.
                                    If xpath.IndexOfAny(System.IO.Path.GetInvalidFileNameChars()) >= 0 Then
                                        Throw New ArgumentException("Invalid export file name.")
                                    End If
                                    ' The folder setting is joined directly to the name, so it
                                    ' must end with a path separator for the file to land inside
                                    ' that folder.
                                    If (System.IO.File.Exists(ConfigurationManager.AppSettings.Item("ObjectionKtrackGoFolderPath") + xpath) = False) Then
                                        ' File.Create returns an open stream. Dispose closes it at
                                        ' once, so the empty file is not held open when SaveCopyAs
                                        ' writes to the same path.
                                        System.IO.File.Create(ConfigurationManager.AppSettings.Item("ObjectionKtrackGoFolderPath") + xpath).Dispose()
                                    Else
                                        ' An existing file with the same name, such as a second
                                        ' export for the same Ihno, is deleted and recreated empty
                                        ' before the workbook is saved over it.
                                        System.IO.File.Delete(ConfigurationManager.AppSettings.Item("ObjectionKtrackGoFolderPath") + xpath)
                                        System.IO.File.Create(ConfigurationManager.AppSettings.Item("ObjectionKtrackGoFolderPath") + xpath).Dispose()
                                    End If
                                    ' SaveCopyAs writes to the path without giving the open
                                    ' workbook that file name, so the workbook can still be closed
                                    ' unsaved below.
                                    wb.SaveCopyAs(ConfigurationManager.AppSettings.Item("ObjectionKtrackGoFolderPath") + xpath)
                                Finally
                                    ' wb is Nothing if Workbooks.Add failed, hence the check.
                                    ' Close(False) discards the workbook in memory, and Quit ends
                                    ' the Excel instance whether or not the save succeeded.
                                    If wb IsNot Nothing Then wb.Close(False)
                                    app.Quit()
                                End Try
                            Else
                                ' The replacement dataset carries code "1" and message "File Not
                                ' Found". It then goes through the same table-count and Error_Code
                                ' checks as any other result.
                                encDataset = PreparereturnDataSet("1", "File Not Found", "N", "File Not Found")
                            End If
                        Else
                            encDataset = PreparereturnDataSet("1", "File Not Found", "N", "File Not Found")
                        End If
                    End If
                    ' The export leaves encDataset unchanged, so the JSON returned holds the same
                    ' tables that were written to the workbook.
                    If (encDataset.Tables.Count > 1) Then
                        ' Error_Code "0" in the first table is the only outcome logged as "Y"
                        ' without a WriteLog entry.
                        If (encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0") Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Non-zero codes, including the "1" from a missing file, are logged as
                            ' "N" and written with the response serial.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, Date.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' A result with fewer than two tables is always treated as a failure.
                        serialize = New System.Web.Script.Serialization.JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, Date.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New System.Web.Script.Serialization.JavaScriptSerializer
                    ' The client receives the rejection from Checkvalidadmin_imei, and no
                    ' objection data is fetched.
                    response = serialize.Serialize(ToDictionary(checkuser))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, Date.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New System.Web.Script.Serialization.JavaScriptSerializer
            ' Errors from Excel, the file system or the data call all end here as a Code0115
            ' message built from ex.Message.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, Date.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Fetches deposit slip data for a fund, Trdate, branch and RefNo from obj.DepositSlip_Ktrackgo
    ''' after request logging and admin validation. It returns the dataset as JSON and logs each
    ''' response, with "Y" only for Error_Code "0". Unlike Objection_Ktrackgo, it produces no file.
    ''' </summary>
    Public Function DepositSlip_Ktrackgo(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Trdate As String, ByVal Branch As String, ByVal RefNo As String) As String Implements ISmartService.DepositSlip_Ktrackgo
        Try
            ' An upper bound of 8 gives nine slots for the nine parameters, in ToFields order.
            Dim ToArray(8) As String
            Dim ToFields As String
            ToArray(0) = Adminusername : ToArray(1) = Adminpassword : ToArray(2) = IMEI : ToArray(3) = OS : ToArray(4) = APKVer : ToArray(5) = Fund : ToArray(6) = Trdate : ToArray(7) = Branch : ToArray(8) = RefNo
            ToFields = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Trdate, Branch, RefNo"
            methodname = "DepositSlip_Ktrackgo" : responsestring = Preparereqrespstring(methodname, ToArray, ToFields)
            ' An empty responsestring skips all processing, and the function returns Nothing.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If (responsestring <> "") Then
                Dim checkuser As DataSet = Checkvalidadmin_imei(ToArray, ToFields)
                ' Both the code and the message in the first validation row must match exactly.
                If (checkuser.Tables(0).Rows(0)("Error_Code").ToString() = "500" And checkuser.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess") Then
                    ' Fund, Trdate, Branch and RefNo are decoded and passed with the request
                    ' serial from dsreq.
                    encDataset = obj.DepositSlip_Ktrackgo(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(Trdate), obj1.Decode(Branch), obj1.Decode(RefNo))
                    ' Two or more tables are needed before Error_Code is examined. Otherwise the
                    ' result is logged as a failure.
                    If (encDataset.Tables.Count > 1) Then
                        If (encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0") Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf (encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0") Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            ' WriteLog records the returned JSON against the response log serial.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, Date.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New System.Web.Script.Serialization.JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, Date.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New System.Web.Script.Serialization.JavaScriptSerializer
                    ' Rejected admin or device details come back as the validation dataset itself.
                    response = serialize.Serialize(ToDictionary(checkuser))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, Date.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New System.Web.Script.Serialization.JavaScriptSerializer
            ' Any exception, including one from a missing KMR_Slno, produces this Code0115
            ' response.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, Date.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Follows the same flow as DepositSlip_Ktrackgo with an extra email argument, which is decoded
    ''' and passed last to obj.DepositSlip_Ktrackgo_test. The result is returned as JSON, with the
    ''' same request and response logging.
    ''' </summary>
    Public Function DepositSlip_Ktrackgo_Test(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Trdate As String, ByVal Branch As String, ByVal RefNo As String, ByVal email As String) As String Implements ISmartService.DepositSlip_Ktrackgo_Test
        Try
            ' An upper bound of 9 gives ten slots, the last one holding email.
            Dim ToArray(9) As String
            Dim ToFields As String
            ToArray(0) = Adminusername : ToArray(1) = Adminpassword : ToArray(2) = IMEI : ToArray(3) = OS : ToArray(4) = APKVer : ToArray(5) = Fund : ToArray(6) = Trdate : ToArray(7) = Branch : ToArray(8) = RefNo : ToArray(9) = email
            ToFields = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Trdate, Branch, RefNo, email"
            ' email is among the values given to Preparereqrespstring, along with the other nine
            ' parameters.
            methodname = "DepositSlip_Ktrackgo_Test" : responsestring = Preparereqrespstring(methodname, ToArray, ToFields)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If (responsestring <> "") Then
                Dim checkuser As DataSet = Checkvalidadmin_imei(ToArray, ToFields)
                If (checkuser.Tables(0).Rows(0)("Error_Code").ToString() = "500" And checkuser.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess") Then
                    ' The request serial comes first, followed by the five decoded fields in the
                    ' same order as in DepositSlip_Ktrackgo plus email.
                    encDataset = obj.DepositSlip_Ktrackgo_test(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(Trdate), obj1.Decode(Branch), obj1.Decode(RefNo), obj1.Decode(email))
                    ' As in the other methods, fewer than two tables means the result is logged as
                    ' a failure without checking Error_Code.
                    If (encDataset.Tables.Count > 1) Then
                        If (encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0") Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Only Error_Code "0" reaches this "Y" log row.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf (encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0") Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, Date.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New System.Web.Script.Serialization.JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, Date.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New System.Web.Script.Serialization.JavaScriptSerializer
                    ' The admin check's own dataset is returned when validation fails.
                    response = serialize.Serialize(ToDictionary(checkuser))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, Date.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New System.Web.Script.Serialization.JavaScriptSerializer
            ' The same Code0115 fallback applies if the call or any row lookup throws.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, Date.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
End Class
