' Runs three service operations through one shared pipeline. Each operation pairs its arguments
' with a name list and builds a request string with Preparereqrespstring. It logs that string as a
' "REQ" row, checks the admin and device credentials with Checkvalidadmin_imei, and then calls a
' data method on obj with arguments passed through obj1.Decode. The resulting DataSet is
' serialized to JSON through ToDictionary and JavaScriptSerializer and logged as a "RES" row
' flagged "Y" or "N" that points back to the request row's KMR_Slno. Working values such as
' responsestring, dsreq and encDataset are not declared in these methods, so each call overwrites
' members that the catch blocks later read.
Imports System.ServiceModel.Activation
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Text
Imports System.ServiceModel
Imports System.Web.Script.Serialization
Imports System.Runtime.CompilerServices
Imports System.Configuration
Imports Newtonsoft.Json

Partial Public Class SmartService
    Implements ISmartService


#Region "Updated Functions With LOG"
#Region "Variables"
#End Region
#Region "SIPPause"
    ''' <summary>
    ''' Returns JSON in one of three forms: the credential check's own failure data, the DataSet
    ''' from Fn_SIPPause, or error Code0115 built from an exception. When that DataSet has at least
    ''' two tables and Error_Code "0", row 0 of its second table also feeds a confirmation page
    ''' address and a mail before the response is built.
    ''' </summary>
    Public Function SIPPause(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal oldscheme As String, ByVal oldplan As String, ByVal newscheme As String, ByVal newplan As String, ByVal oldoption As String, ByVal newoption As String, ByVal acno As String,
                                 ByVal trdate As String, ByVal branch As String, ByVal trtype As String, ByVal lname As String, ByVal entby As String, ByVal ihno As String, ByVal refno As String, ByVal batchno As String, ByVal rcpno As String, ByVal appldt As String, ByVal termdt As String,
                                 ByVal cycledtpart As String, ByVal cycleihno As String, ByVal amt As String, ByVal remarks As String, ByVal barcode As String, ByVal slno As String, ByVal mobile As String, ByVal subTrType As String, ByVal allotmentFlag As String,
                                 ByVal dpid As String, ByVal clientid As String, ByVal cmlflag As String, ByVal distributorid As String, ByVal subBrokerCode As String, ByVal sipstdt As String, ByVal sipenddt As String, ByVal sipamt As String, ByVal sipfreq As String, ByVal chqtype As String, ByVal chqbank As String, ByVal noofinst As String, ByVal invdistflag As String, ByVal customfund As String) As String Implements ISmartService.SIPPause

        Dim validate As String
        Dim Ds As DataSet
        Dim purl As String
        ' Filled only from the result's Panno column and used only by the mail call, so it stays
        ' Nothing when that column is empty.
        Dim Pan As String
        ' Holds the decoded invdistflag, which chooses both the confirmation page address and
        ' whether a mail is sent.
        Dim transactiontype As String
        ' Filled from the result's trtype column, not from any payment field, and stays Nothing
        ' when that column is empty.
        Dim payment_id As String
        Try
            Dim requestValues() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, oldscheme, oldplan, newscheme, newplan, oldoption, newoption,
                                      acno, trdate, branch, trtype, lname, entby, ihno, refno, batchno, rcpno, appldt, termdt,
                                      cycledtpart, cycleihno, amt, remarks, barcode, mobile, subTrType, allotmentFlag,
                                      dpid, clientid, cmlflag, distributorid, subBrokerCode, sipstdt, sipenddt, sipamt, sipfreq, chqtype, chqbank,
                                      noofinst, invdistflag, customfund}
            ' The names are kept in the same order as the values in requestValues.
            validate = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, oldscheme, oldplan, newscheme, newplan, oldoption, newoption," &
                       "acno, trdate, branch, trtype, lname, entby, ihno, refno, batchno, rcpno, appldt, termdt," &
                       "cycledtpart, cycleihno, amt, remarks, barcode, mobile, subTrType, allotmentFlag," &
                       "dpid, clientid, cmlflag, distributorid, subBrokerCode, sipstdt, sipenddt," &
                       "sipamt,sipfreq,chqtype,chqbank,noofinst,invdistflag,customfund"
            Dim checkstatus As DataSet
            methodname = "SIPPause"
            ' Preparereqrespstring combines the method name, the values and the names. An empty
            ' result skips all processing, and because no branch then returns, the function ends
            ' with Nothing.
            responsestring = Preparereqrespstring(methodname, requestValues, validate)
            ' Row 0 of this log result supplies KMR_Slno, which keys the data call and every later
            ' "RES" log row for this request.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                'Checking admin Details
                checkstatus = Checkvalidadmin_imei(requestValues, validate)
                ' Success from the credential check means exactly Error_Code "500" together with
                ' Error_Message "Sucess", spelled as here. Any other pair is handed straight back
                ' to the caller as the response.
                If checkstatus.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And checkstatus.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' Every business argument is decoded before the data call, while the
                    ' credential fields keep their received form and serve only the check above.
                    ' The request row's KMR_Slno goes first, and slno is passed here even though
                    ' it is not in requestValues.
                    encDataset = obj.Fn_SIPPause(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(Fund), obj1.Decode(oldscheme), obj1.Decode(oldplan), obj1.Decode(newscheme), obj1.Decode(newplan), obj1.Decode(oldoption), obj1.Decode(newoption),
                                       obj1.Decode(acno), obj1.Decode(trdate), obj1.Decode(branch), obj1.Decode(trtype), obj1.Decode(lname), obj1.Decode(entby), obj1.Decode(ihno), obj1.Decode(refno), obj1.Decode(batchno), obj1.Decode(rcpno), obj1.Decode(appldt), obj1.Decode(termdt),
                                       obj1.Decode(cycledtpart), obj1.Decode(cycleihno), obj1.Decode(amt), obj1.Decode(remarks), obj1.Decode(barcode), obj1.Decode(slno), obj1.Decode(mobile), obj1.Decode(subTrType), obj1.Decode(allotmentFlag),
                                       obj1.Decode(dpid), obj1.Decode(clientid), obj1.Decode(cmlflag), obj1.Decode(distributorid), obj1.Decode(subBrokerCode), obj1.Decode(sipstdt), obj1.Decode(sipenddt), obj1.Decode(sipamt), obj1.Decode(sipfreq),
                                       obj1.Decode(chqtype), obj1.Decode(chqbank), obj1.Decode(noofinst), obj1.Decode(invdistflag), obj1.Decode(customfund))
                Else
                    ' On a failed check, the check's DataSet becomes the response, and the "RES"
                    ' row is flagged "N" and also written with WriteLog.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(Me.ToDictionary(checkstatus))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
                ' The address and mail steps need at least two tables and Error_Code "0" in the
                ' first one. Any other result goes straight to the response branches below.
                If encDataset.Tables.Count > 1 Then
                    If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then

                        ' Four random bytes are drawn to form a number that is passed to the mail
                        ' call.
                        Dim randno As New System.Security.Cryptography.RNGCryptoServiceProvider()
                        Dim rndbytes(3) As Byte
                        randno.GetBytes(rndbytes)
                        ' ToUInt32 reads the four bytes as one unsigned value, and the Mod keeps
                        ' the result between 1000 and 99998. For example, a value of 123456 Mod
                        ' 98999 gives 24457, and adding 1000 yields "25457".
                        Dim randomno As String = CStr(1000 + (BitConverter.ToUInt32(rndbytes, 0) Mod 98999UI))

                        ' refno is replaced only when the column is not empty.
                        If encDataset.Tables(1).Rows(0).Item("refno").ToString <> "" Then
                            refno = encDataset.Tables(1).Rows(0).Item("refno")
                        End If
                        If encDataset.Tables(1).Rows(0).Item("trtype").ToString <> "" Then
                            ' The trtype column becomes the Mob parameter of the address and is
                            ' also passed to the mail call.
                            payment_id = encDataset.Tables(1).Rows(0).Item("trtype")
                        End If
                        If encDataset.Tables(1).Rows(0).Item("Panno").ToString <> "" Then
                            Pan = encDataset.Tables(1).Rows(0).Item("Panno")
                        End If
                        If encDataset.Tables(1).Rows(0).Item("fund").ToString <> "" Then
                            ' A non-empty fund column replaces the caller's Fund for both the
                            ' address and the mail. Otherwise Fund keeps the argument as received.
                            Fund = encDataset.Tables(1).Rows(0).Item("fund")
                        End If
                        ' The comparisons below use ToUpper on this value, so the flag matches in
                        ' either case. The address, however, carries the received invdistflag,
                        ' only trimmed.
                        transactiontype = obj1.Decode(invdistflag)
                        ' Only flag M together with custom fund 117 uses the separate
                        ' ProceedUrl_taltevia setting, and that setting is used as the full page
                        ' address.
                        If transactiontype.ToUpper = "M" And obj1.Decode(customfund) = "117" Then
                            ' The customfund value is compared only after decoding. The query
                            ' string carries payment_id, refno and Fund encoded through
                            ' obj1.Encode.
                            purl = ConfigurationManager.AppSettings("ProceedUrl_taltevia") & "?Mob=" & obj1.Encode(payment_id) & "&qparam=" & obj1.Encode(refno) & "&invdistflag=" & invdistflag.Trim() & "&fund=" & obj1.Encode(Fund)


                        Else
                            ' The page name is appended directly to the proceedurl setting, so
                            ' that setting must end where the page path begins.
                            purl = ConfigurationManager.AppSettings("proceedurl") & "MobilePurchaseConfirmation1.aspx?Mob=" & obj1.Encode(payment_id) & "&qparam=" & obj1.Encode(refno) & "&invdistflag=" & invdistflag.Trim() & "&fund=" & obj1.Encode(Fund)

                        End If

                        ' Only flags A, W, G and M send a mail. Other flags skip this step but
                        ' still receive the same JSON response below.
                        If transactiontype.ToUpper = "A" Or transactiontype.ToUpper = "W" Or transactiontype.ToUpper = "G" Or transactiontype.ToUpper = "M" Then
                            ' The mail call gets the full result DataSet, the decoded acno and OS,
                            ' the built address and the random number. The entby and customfund
                            ' values are passed in their received form.
                            Ds = obj.SentpurchasemailRed_distributor(encDataset, Fund, obj1.Decode(acno), purl, randomno, payment_id, transactiontype, refno, Pan, entby, customfund, obj1.Decode(OS))
                        End If
                    End If
                End If
                ' The table count is checked again to choose the response, and in every branch the
                ' whole result DataSet is serialized.
                If encDataset.Tables.Count > 1 Then

                    If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(Me.ToDictionary(encDataset))
                        ' A success is logged with flag "Y" and, unlike the failure branches, is
                        ' not sent to WriteLog.
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                        Return response
                    ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                        ' A nonzero Error_Code still returns the serialized result. Its log row is
                        ' flagged "N", and WriteLog records it along with the request string.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(Me.ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' With one table or none, the result is still serialized as is and logged as a
                    ' failure.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(Me.ToDictionary(encDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception in the steps above becomes error Code0115 carrying the exception's
            ' message.
            response = serialize.Serialize(Me.ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' This block reads the shared dsreq and responsestring. If the exception came
                ' before this call assigned them, they hold whatever an earlier assignment left,
                ' and a failure here falls to the empty Catch.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
#End Region
#Region "GetTranslationData"
    ''' <summary>
    ''' Returns translation data as JSON. Only Userid, Type and Lang are decoded and passed to
    ''' Fn_GetGoogleTransalation, while Fund and CustomFund take part only in the credential check
    ''' and the log. There is no mail or address step, so the result is serialized directly after
    ''' the same table and Error_Code checks as SIPPause.
    ''' </summary>
    Public Function GetTranslationData(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Userid As String, ByVal Type As String, ByVal Lang As String, ByVal CustomFund As String) As String Implements ISmartService.GetTranslationData
        Dim validate As String
        ' A local DataSet is used instead of the shared dsreq, so the catch block logs against
        ' this call's request row. If the request log call itself fails, this stays an empty
        ' DataSet, and the logging inside the catch fails and is skipped.
        Dim requestLog As New DataSet
        Try
            Dim requestValues() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Userid, Type, Lang, CustomFund}
            validate = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Userid, Type, Lang, CustomFund"
            methodname = "GetTranslationData"
            Dim checkstatus As DataSet
            responsestring = Preparereqrespstring(methodname, requestValues, validate)
            requestLog = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                'Checking admin Details
                checkstatus = Checkvalidadmin_imei(requestValues, validate)
                ' The same "500" and "Sucess" pair is required here before the translation call is
                ' made.
                If checkstatus.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And checkstatus.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    encDataset = obj.Fn_GetGoogleTransalation(requestLog.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(Userid), obj1.Decode(Type), obj1.Decode(Lang))
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(Me.ToDictionary(checkstatus))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, requestLog.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
                ' At least two tables with Error_Code "0" gives a "Y" log row and no WriteLog.
                ' Every other shape is logged "N" and written with WriteLog.
                If encDataset.Tables.Count > 1 Then
                    If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(Me.ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, requestLog.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                        Return response
                    ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(Me.ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, requestLog.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(Me.ToDictionary(encDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, requestLog.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Exceptions map to Code0115 with the exception message, the same error code that the
            ' other two operations use.
            response = serialize.Serialize(Me.ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, requestLog.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
#End Region
#Region "GetSIPPauseDate"
    ''' <summary>
    ''' Returns SIP pause date data as JSON. Only the decoded Fund and ihno reach
    ''' Fn_Ktrack_sippausedate, while customfund takes part only in the credential check and the
    ''' log. The request is logged through the shared dsreq, as in SIPPause.
    ''' </summary>
    Public Function GetSIPPauseDate(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal ihno As String, ByVal customfund As String, ByVal uid As String) As String Implements ISmartService.GetSIPPauseDate

        Dim validate As String
        Dim tr_string As String
        Try
            Dim requestValues() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, ihno, customfund}
            validate = "Adminusername, Adminpassword, IMEI, OS, APKVer,Fund,ihno,customfund"
            Dim checkstatus As DataSet
            methodname = "GetSIPPauseDate"
            responsestring = Preparereqrespstring(methodname, requestValues, validate)
            ' The KMR_Slno in row 0 of this result keys the data call and each "RES" row written
            ' below.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            tr_string = TamperProofStringDecode(pass, "KBCONSTR")
            If responsestring <> "" Then
                'Checking admin Details
                checkstatus = Checkvalidadmin_imei(requestValues, validate)
                ' Only Error_Code "500" together with Error_Message "Sucess" lets the lookup run.
                ' Any other check result is returned unchanged.
                If checkstatus.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And checkstatus.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' The request row's KMR_Slno is passed first, followed by the decoded Fund and
                    ' ihno.
                    encDataset = obj.Fn_Ktrack_sippausedate(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(Fund), obj1.Decode(ihno))
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(Me.ToDictionary(checkstatus))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
                ' Success needs at least two tables and Error_Code "0" in the first. In every
                ' branch the result DataSet is serialized whole.
                If encDataset.Tables.Count > 1 Then
                    If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(Me.ToDictionary(encDataset))
                        ' A success is flagged "Y" and skips WriteLog.
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                        Return response
                    ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(Me.ToDictionary(encDataset))
                        ' A nonzero Error_Code is logged "N", and the serialized text is written
                        ' with WriteLog.
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' A result with fewer than two tables is still serialized and returned, but it
                    ' is logged as a failure.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(Me.ToDictionary(encDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' An exception anywhere above is reported as Code0115 with its message instead of
            ' escaping the service call.
            response = serialize.Serialize(Me.ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' The log row refers to the shared dsreq. When this call failed before assigning
                ' it, the KMR_Slno comes from whatever dsreq last held, or the lookup fails and is
                ' skipped.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                Me.WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
#End Region

#End Region

End Class
