Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.Script.Services
Imports System.Web.Script.Serialization
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Math
Imports System.IO
Imports System.Xml.XPath
Imports System.Security.Cryptography
Imports System.Web.Hosting

Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Imports System.Transactions
Imports System.ServiceModel
Imports System.ServiceModel.Activation

Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' Checks the caller's admin credentials, then asks data.fnEmailOTP_New for an email OTP result
    ''' and returns it as JSON. The request is logged before any check, so rejected calls also get a
    ''' row. Every later outcome except an exception writes a response log row that carries that
    ''' request row's KMR_Slno, so the two rows can be matched. Only a result with at least two
    ''' tables and Error_Code "0" counts as success. All other results are still returned as JSON,
    ''' but they are logged with flag "N" and passed to WriteLog.
    ''' </summary>
    Public Function GetemailOtp_New(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal email As String, ByVal otp As String, ByVal modulename As String, ByVal customfund As String, ByVal mobile As String) As String Implements ISmartService.GetemailOtp_New

        Dim responsestring As String = Nothing
        Dim methodname As String = Nothing
        Dim response As String = Nothing
        Dim serialize As JavaScriptSerializer = Nothing
        Dim Decryptedfolio As String = Nothing

        Dim obj As New EncodingDecoding
        Dim data As New GetData
        Dim respDataSet_Iinv As New DataSet
        Dim flag As String = String.Empty
        Dim statuscheck As String = String.Empty
        Dim dataset As New DataSet

        Try
            'to validate the username and passord
            Userdata = ConfigurationManager.AppSettings("username").ToString
            ' Userdata and pass are class-level fields set again on every call. The configured
            ' password is stored encoded and goes through TamperProofStringDecode before the
            ' comparison below.
            pass = ConfigurationManager.AppSettings("password").ToString
            Dim password As String = TamperProofStringDecode(pass, "KBCONSTR")

            ' Both credentials arrive encoded and must pass through obj.Decode before they are
            ' compared. In Visual Basic a Nothing string compares equal to "", so a Nothing result
            ' counts as empty and leads to error 103.
            Dim Decryptedpassword As String = obj.Decode(Adminpassword)
            Dim DecryptedUsername As String = obj.Decode(Adminusername)
            'Add for THREAD PROC 10-3.0-AOP-055	Changes as on 24 APR 2019
            dataset = data.SmartService_InserLogRequest(Fundparam, "GetemailOtp," & Adminusername & "," _
                                                                & "****" & " iOS : " _
                                                                & OS & " APKVer : " _
                                                                & APKVer & " email : " _
                                                                & email & " otp : " _
                                                                & otp, "", "", "REQ", "Y")
            'Add Ends here
            '--if Admin user name and password is not empty condition
            If DecryptedUsername <> "" And Decryptedpassword <> "" Then
                '--if username and password are equal to the configured user credentials
                If DecryptedUsername.ToUpper = Userdata.ToUpper And Decryptedpassword = password Then
                    ' This point is reached only when the decoded username matches the configured
                    ' one ignoring case and the password matches exactly. email and otp are
                    ' URL-encoded before Decode, while modulename, customfund and mobile go to
                    ' Decode as received.
                    respDataSet_Iinv = data.fnEmailOTP_New(obj.Decode(System.Web.HttpUtility.UrlEncode(email)), obj.Decode(System.Web.HttpUtility.UrlEncode(otp)), obj.Decode(modulename), obj.Decode(customfund), obj.Decode(mobile))
                    ' A normal result needs at least two tables. Error_Code is read from the first
                    ' table's first row, so an empty first table throws and ends in the Catch with
                    ' Code0115.
                    If respDataSet_Iinv.Tables.Count > 1 Then
                        If respDataSet_Iinv.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(respDataSet_Iinv))
                            ' Success is logged with flag "Y" and, unlike the failure paths, is
                            ' not passed to WriteLog. The response text goes in the third
                            ' argument. The fourth argument links this row to the request row
                            ' through the KMR_Slno held in dataset. If the request log returned no
                            ' rows, this lookup throws.
                            respDataset = data.SmartService_InserLogRequest(Fundparam, "", _
                                                          "GetemailOtp " & response & "," _
                                                          & Adminusername & "," _
                                                           & "****" & " iOS : " _
                                                           & OS & " APKVer : " _
                                                           & APKVer & " email : " _
                                                           & email & " otp : " _
                                                           & otp, dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf Not respDataSet_Iinv.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(respDataSet_Iinv))
                            respDataset = data.SmartService_InserLogRequest(Fundparam, "", _
                                                          "GetemailOtp " & response & "," _
                                                          & Adminusername & "," _
                                                           & "****" & " iOS : " _
                                                           & OS & " APKVer : " _
                                                           & APKVer & " email : " _
                                                           & email & " otp : " _
                                                           & otp, _
                                                           dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, _
                                                            "RES", "N")
                            ' WriteLog is keyed by the response row's KMR_Slno from respDataset,
                            ' not the request row's. It receives OS, APKVer, email and otp
                            ' decoded, whereas the database log rows hold them as received.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, _
                                     response, _
                                     DateTime.Now.ToString, "GetemailOtp", " iOS : " & obj.Decode(OS) & " APKVer : " & obj.Decode(APKVer) & " email : " & obj.Decode(email) & " otp : " & obj.Decode(otp))
                            Return response
                        End If
                    Else
                        ' With fewer than two tables, whatever fnEmailOTP_New returned is still
                        ' serialized and returned, but it is logged as a failure.
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(respDataSet_Iinv))
                        respDataset = data.SmartService_InserLogRequest(Fundparam, "", _
                                                      "GetemailOtp " & response & "," _
                                                      & Adminusername & "," _
                                                       & "****" & " iOS : " _
                                                           & OS & " APKVer : " _
                                                           & APKVer & " email : " _
                                                           & email & " otp : " _
                                                           & otp, _
                                                           dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, _
                                                            "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, _
                                 response, _
                                 DateTime.Now.ToString, "GetemailOtp", " iOS : " & obj.Decode(OS) & " APKVer : " & obj.Decode(APKVer) & " email : " & obj.Decode(email) & " otp : " & obj.Decode(otp))
                        Return response
                    End If
                Else
                    'return error message for username and passwor wrong 
                    serialize = New JavaScriptSerializer
                    ' Error 101 means both decoded credentials were non-empty but did not match
                    ' the configured pair.
                    response = serialize.Serialize(ToDictionary(data.GetErrorcode(101, "Invalid Admin Login UserName/Password")))
                    respDataset = data.SmartService_InserLogRequest(Fundparam, "", _
                                                             "GetemailOtp " & response & "," _
                                                             & Adminusername & "," _
                                                           & "****" & " iOS : " _
                                                               & OS & " APKVer : " _
                                                               & APKVer & " email : " _
                                                               & email & " otp : " _
                                                               & otp, _
                                                               dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, _
                                                                "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, _
                                     response, _
                                     DateTime.Now.ToString, "GetemailOtp", " iOS : " & obj.Decode(OS) & " APKVer : " & obj.Decode(APKVer) & " email : " & obj.Decode(email) & " otp : " & obj.Decode(otp))
                    Return response
                End If
            Else
                'return error message for empty username and password
                serialize = New JavaScriptSerializer
                ' Error 103 means at least one decoded credential is empty.
                response = serialize.Serialize(ToDictionary(data.GetErrorcode(103, "The Login UserName/Password is Empty")))
                respDataset = data.SmartService_InserLogRequest(Fundparam, "", _
                                                         "GetemailOtp " & response & "," _
                                                        & Adminusername & "," _
                                                           & "****" & " iOS : " _
                                                               & OS & " APKVer : " _
                                                               & APKVer & " email : " _
                                                               & email & " otp : " _
                                                               & otp, _
                                                                dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, _
                                                                "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, _
                                     response, _
                                     DateTime.Now.ToString, "GetemailOtp", " iOS : " & obj.Decode(OS) & " APKVer : " & obj.Decode(APKVer) & " email : " & obj.Decode(email) & " otp : " & obj.Decode(otp))

                Return response
            End If

        Catch ex As Exception
            'Return error message
            serialize = New JavaScriptSerializer
            ' Exceptions are answered with error Code0115 and the exception message. No response
            ' log row or WriteLog entry is written on this path.
            response = serialize.Serialize(ToDictionary(data.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Return response
        End Try

    End Function

    ''' <summary>
    ''' Applies two XORs to each character's ANSI code, 84 and then 200, which together equal one
    ''' XOR with 156. Example: "A" has code 65, and 65 Xor 156 = 221, so Chr(221) is appended.
    ''' Because XOR undoes itself, passing the output back through this function restores the input
    ''' when each code round-trips through Chr and Asc. An empty or Nothing string gives "", since
    ''' Len then returns 0 and the loop does not run.
    ''' </summary>
    Public Function GetConvertedLogin(ByVal Value1 As String) As String
        Dim retvalue As String = String.Empty
        Dim n As Object
        Dim Result As Object = ""
        GetConvertedLogin = ""
        ' n and the intermediates are Object, so the loop counter, Xor and string concatenation
        ' are resolved at run time. Mid is 1-based, so the loop starts at 1.
        For n = 1 To Len(Value1)
            Dim myAsq As Object
            myAsq = Asc(Mid(Value1, n, 1))

            Dim myXorValue As Object
            myXorValue = myAsq Xor 84
            myXorValue = myXorValue Xor 200

            Result = Result + Chr(myXorValue)
        Next
        GetConvertedLogin = Result
    End Function


    ''' <summary>
    ''' Saves the uploaded bytes in the application's Uploadedfile folder and reports whether a file
    ''' was written. It returns False without writing when the name is empty, when the resolved path
    ''' leaves that folder or equals it, or when the extension is in Ktrackupload.blockedExts.
    ''' Exceptions raised while writing are rethrown to the caller.
    ''' </summary>
    Public Function UploadToTempFolder(ByVal pFileBytes() As Byte, ByVal pFileName As String) As Boolean Implements ISmartService.UploadToTempFolder

        Me.WriteLog("demomsg", "demomsg1", DateTime.Now.ToString, "demosmg3", "demomsg4")

        Dim fs As System.IO.FileStream = Nothing
        Dim objWrter As System.IO.StreamWriter
        Dim bSuccess As Boolean = False
        ' ApplicationPhysicalPath plus "\Uploadedfile\" may contain a doubled separator.
        ' GetFullPath below collapses it, so the base path and the target path compare in the same
        ' form.
        Dim pFilePath As String = HostingEnvironment.ApplicationPhysicalPath.ToString + "\Uploadedfile\"

        ' This append to demotest.txt runs before the Try and on every call. A failure to open or
        ' write that file throws before the upload is attempted, and the file grows by one line
        ' per call.
        objWrter = My.Computer.FileSystem.OpenTextFileWriter(HostingEnvironment.ApplicationPhysicalPath.ToString + "\Uploadedfile\demotest.txt", True)
        objWrter.WriteLine("Here is the first string.")
        objWrter.Close()

        Try
            If (Not String.IsNullOrEmpty(pFilePath)) Then

                If (Not String.IsNullOrEmpty(pFileName)) Then

                    ' The base folder is normalized and given a trailing separator so the prefix
                    ' test cannot match a sibling folder such as "Uploadedfile2".
                    Dim sBaseDir As String = Path.GetFullPath(pFilePath)
                    If Not sBaseDir.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
                        sBaseDir = sBaseDir & Path.DirectorySeparatorChar
                    End If
                    ' GetFullPath resolves ".." and "." segments in the supplied name, so the
                    ' containment test below works on the real target. Example: "..\web.config"
                    ' resolves to the application root, fails the StartsWith test, and the method
                    ' returns False.
                    Dim sSavePath As String = Path.GetFullPath(pFilePath & pFileName)

                    ' The target must meet three conditions. It must lie inside the base folder,
                    ' compared ignoring case. It must be longer than that folder, so a name such
                    ' as "." that resolves to the folder itself is rejected. Its lower-cased
                    ' extension must not be in the blocked list. Trailing dots and spaces are
                    ' trimmed first, so "run.exe." is checked as ".exe".
                    If sSavePath.StartsWith(sBaseDir, StringComparison.OrdinalIgnoreCase) AndAlso sSavePath.Length > sBaseDir.Length AndAlso Array.IndexOf(Ktrackupload.blockedExts, Path.GetExtension(sSavePath.TrimEnd("."c, " "c)).ToLowerInvariant()) < 0 Then
                        ' FileMode.Create replaces any existing file of the same name.
                        fs = New FileStream(sSavePath, FileMode.Create, FileAccess.ReadWrite)

                        Using fs
                            ' A Nothing pFileBytes throws here, leaving bSuccess False, and the
                            ' exception reaches the caller through the Catch. bSuccess becomes
                            ' True only after the whole array has been written.
                            fs.Write(pFileBytes, 0, pFileBytes.Length)
                            bSuccess = True
                        End Using
                    End If

                End If

            End If
        Catch ex As Exception
            Throw ex
        End Try

        Return bSuccess

    End Function

    ''' <summary>
    ''' Returns latest or historic NAV data as JSON after Checkvalidadmin_imei validates the admin
    ''' and device fields. Parameters are decoded with obj1.Decode before use, while ErrNo and
    ''' ErrMsg are passed on as received. Like the email OTP method, it logs the request first and
    ''' links every response log row to that row's KMR_Slno. Unlike it, the success path also calls
    ''' WriteLog.
    ''' </summary>
    Public Function GetNav(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String,
                           ByVal Schemecode As String, ByVal fundcode As String, ByVal emailid As String, ByVal navflag As String, ByVal fromdate As String, ByVal todate As String, ByVal noofdays As String, ByVal ReqBy As String,
                           ByVal Agent As String, ByVal Folio As String, ByVal LoginMode As String, ByVal ErrNo As String, ByVal ErrMsg As String) As String Implements ISmartService.GetNav
        ' The values array and the comma-separated name list are passed side by side to
        ' Preparereqrespstring and Checkvalidadmin_imei. A parameter added to one should be added
        ' to the other at the same position.
        Dim TotalNumber() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Schemecode, fundcode, emailid, navflag, fromdate, todate, noofdays, ReqBy, Agent, Folio, ErrNo, ErrMsg}
        Dim TotalName As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Schemecode, fundcode, emailid, navflag, fromdate, todate, noofdays, ReqBy, Agent, Folio, ErrNo, ErrMsg"
        Dim fromdates, todates As Date

        Dim statuscheck As String = String.Empty
        Dim dataset As New DataSet
        Try
            ' methodname, responsestring, serialize, response, respDataset and encDataset are not
            ' declared in this method, so these assignments write class-level fields.
            methodname = "GetNav"
            responsestring = Preparereqrespstring(methodname, TotalNumber, TotalName)

            ' The request row is written even when responsestring is empty. In that case nothing
            ' else runs, and the function reaches its end without a Return, giving Nothing.
            dataset = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then

                Dim validateDataset As DataSet = Checkvalidadmin_imei(TotalNumber, TotalName)
                ' Checkvalidadmin_imei signals success with Error_Code "500" together with
                ' Error_Message "Sucess", spelled exactly as here. Any other result is serialized
                ' and returned as the error.
                If validateDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And validateDataset.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' Both tests apply to the still-encoded values, so a value that later decodes
                    ' to "" passes here.
                    If fundcode <> "" And emailid <> "" Then
                        Dim fundcodes As String = obj1.Decode(fundcode)
                        Dim Schemecodes As String = obj1.Decode(Schemecode)
                        Dim fromdatenew As String = obj1.Decode(fromdate)
                        Dim todatenew As String = obj1.Decode(todate)
                        Dim emailids As String = obj1.Decode(emailid)
                        Dim reqbynew As String = obj1.Decode(ReqBy)
                        Dim Agentnew As String = obj1.Decode(Agent)
                        Dim noofdaysnew As String = obj1.Decode(noofdays)
                        Dim navflagnew As String = obj1.Decode(navflag)
                        Dim Foliodnew As String = obj1.Decode(Folio)
                        Dim LoginModenew As String = obj1.Decode(LoginMode)
                        ' When ReqBy decodes to "I", the folio is forced to "0" whatever the
                        ' caller sent.
                        If reqbynew.ToUpper = "I" Then
                            Foliodnew = "0"
                        End If
                        ' navflag "L" goes straight to obj.GetNav with no date or day checks. "H"
                        ' must first pass the date and day-count checks. Any other value gets
                        ' error 104.
                        If navflagnew.ToUpper = "L" Or navflagnew.ToUpper = "H" Then
                            If navflagnew.ToUpper = "H" Then
                                If fromdatenew.Trim <> "" And todatenew.Trim <> "" Then
                                    ' Only the Else branch acts: dates that IsDate cannot parse
                                    ' get error 114. That path logs the response row but does not
                                    ' call WriteLog.
                                    If IsDate(fromdatenew) And IsDate(todatenew) Then
                                    Else
                                        serialize = New JavaScriptSerializer
                                        response = serialize.Serialize(ToDictionary(obj.GetErrorcode(114, "Please enter valid date format")))
                                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", _
                                                                           responsestring, dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                                        Return response
                                    End If
                                    '--to date can't be greater than system date condition 
                                    todates = Convert.ToDateTime(todatenew.Trim)
                                    ' Formatting both dates as MM/dd/yyyy and parsing them back
                                    ' drops the time, so only calendar days are compared. A todate
                                    ' of today at 23:00 still passes, while tomorrow gives error
                                    ' 120. fromdate is not compared with todate.
                                    If Convert.ToDateTime(todates.ToString("MM/dd/yyyy")) <= Convert.ToDateTime(Date.Now.ToString("MM/dd/yyyy")) Then
                                    Else
                                        serialize = New JavaScriptSerializer
                                        response = serialize.Serialize(ToDictionary(obj.GetErrorcode(120, "To Date not greater than current date")))
                                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", _
                                                                           responsestring, dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                                        Return response
                                    End If
                                Else
                                    serialize = New JavaScriptSerializer
                                    ' Error 113 is returned when either date is blank after
                                    ' trimming.
                                    response = serialize.Serialize(ToDictionary(obj.GetErrorcode(113, "When Navflag is H fromdate and todate mandatory")))
                                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", _
                                                                       responsestring, dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                                    Return response
                                End If
                            End If

                            If navflagnew.ToUpper = "L" Then
                                encDataset = obj.GetNav(Schemecodes, fundcodes, emailids, navflagnew, fromdatenew, todatenew, noofdaysnew, reqbynew, Agentnew, Foliodnew, LoginModenew, ErrNo, ErrMsg)
                            ElseIf navflagnew.ToUpper = "H" Then
                                ' noofdaysnew is a string compared with the number 0, so Visual
                                ' Basic converts it at run time. "5" passes, "0" or "-2" gets
                                ' error 117, and non-numeric text throws and ends in the Catch
                                ' with Code0115.
                                If (noofdaysnew > 0) Then
                                    encDataset = obj.GetNav(Schemecodes, fundcodes, emailids, navflagnew, fromdatenew, todatenew, noofdaysnew, reqbynew, Agentnew, Foliodnew, LoginModenew, ErrNo, ErrMsg)
                                Else
                                    serialize = New JavaScriptSerializer
                                    response = serialize.Serialize(ToDictionary(obj.GetErrorcode(117, "Historic nav days must be greater than zero")))
                                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", _
                                                                        responsestring, dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                                    Return response
                                End If
                            End If

                            ' Success has the same rule as in the email OTP method: at least two
                            ' tables with Error_Code "0" in the first table's first row. It is
                            ' logged with "Y", and every other outcome is returned and logged with
                            ' "N".
                            If encDataset.Tables.Count > 1 Then
                                If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                                    serialize = New JavaScriptSerializer
                                    response = serialize.Serialize(ToDictionary(encDataset))
                                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", _
                                                              responsestring, dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                                    Return response
                                Else
                                    serialize = New JavaScriptSerializer
                                    response = serialize.Serialize(ToDictionary(encDataset))
                                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", _
                                                              responsestring, dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                                    Return response
                                End If
                            Else
                                serialize = New JavaScriptSerializer
                                response = serialize.Serialize(ToDictionary(encDataset))
                                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", _
                                                          responsestring, dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                                Return response
                            End If

                        Else
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(104, "Invalid NAV flag")))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", _
                                                              responsestring, dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        ' This branch is reached when the raw fundcode or emailid is empty.
                        response = serialize.Serialize(ToDictionary(obj.GetErrorcode(103, "The fundcode/navflag is empty")))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", _
                                                           responsestring, dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                        Return response
                    End If

                Else
                    serialize = New JavaScriptSerializer
                    ' The caller receives Checkvalidadmin_imei's own result unchanged.
                    response = serialize.Serialize(ToDictionary(validateDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", _
                                                       responsestring, dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' The exception may have come from the request log itself or from reading its row, in
            ' which case dataset has no KMR_Slno to read. The inner Try keeps that second failure
            ' from replacing the Code0115 response.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", _
                               responsestring, dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function

End Class
