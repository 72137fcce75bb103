' Both methods are service operations that save a standing instruction: SaveSTP saves a transfer
' plan and SWPDetailsSave_WEB saves a withdrawal plan, and each returns the outcome as a JSON
' string. Each call writes a request log row, checks the admin and device details through
' Checkvalidadmin_imei, and decodes every business argument with obj1.Decode before handing it to
' the obj save routine. For some investor or distributor flags it then builds a confirmation page
' address and calls SentpurchasemailRed_distributor. The members methodname, responsestring,
' dsreq, encDataset, respDataset, response and serialize are not declared in these methods, so
' both methods share them. Each call sets them at its start, and its Catch block reads them back.
Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography
Imports System.Data
Imports System.Configuration
Imports System.Data.SqlClient
Imports Financial
Imports System.Net.Mail
Imports System.Web.Services
Imports System.Web.Script.Services
Imports ValneTia.MyClassJson

Partial Public Class SmartService
    Implements ISmartService


    ''' <summary>
    ''' Every argument arrives in encoded form. The admin, device and version arguments feed only
    ''' the logging and the validity check, and the rest are decoded one by one into obj.SaveStp.
    ''' </summary>
    Public Function SaveSTP(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String, ByVal Scheme As String, ByVal Plan As String, ByVal i_option As String, ByVal TargetSchPln As String, ByVal Distributor As String, ByVal Subbroker As String, ByVal Euin As String, ByVal Euinvalid As String, ByVal ToScheme As String, ByVal Toplan As String, ByVal Tooption As String, ByVal DividendOption As String, ByVal Freq As String, ByVal Trdate As String, ByVal Stdt As String, ByVal Enddt As String, ByVal NoofTransfer As String, ByVal Amount As String, ByVal Branch As String, ByVal Trtype As String, ByVal Entby As String, ByVal Ihno As String, ByVal Refno As String, ByVal Batchno As String, ByVal Remarks As String, ByVal Barcode As String, ByVal Errno As String, ByVal Sipcategory As String, ByVal Subarncode As String, ByVal Stpday As String, ByVal Stpoption As String, ByVal InvDistFlag As String, ByVal Customfund As String) As String Implements ISmartService.SaveSTP
        Try
            ' Preparereqrespstring receives this array and the name list below, which hold the
            ' same 40 entries in the same order. A parameter added to one of them must be added at
            ' the same position in the other.
            Dim reqparam = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno, Scheme, Plan, i_option, TargetSchPln, Distributor, Subbroker, Euin, Euinvalid, ToScheme, Toplan, Tooption, DividendOption, Freq, Trdate, Stdt, Enddt, NoofTransfer, Amount, Branch, Trtype, Entby, Ihno, Refno, Batchno, Remarks, Barcode, Errno, Sipcategory, Subarncode, Stpday, Stpoption, InvDistFlag, Customfund}
            Dim reqparamwithoutname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno, Scheme, Plan, i_option, TargetSchPln, Distributor, Subbroker, Euin, Euinvalid, ToScheme, Toplan, Tooption, DividendOption, Freq, Trdate, Stdt, Enddt, NoofTransfer, Amount, Branch, Trtype, Entby, Ihno, Refno, Batchno, Remarks, Barcode, Errno, Sipcategory, Subarncode, Stpday, Stpoption,InvDistFlag,Customfund"
            methodname = "SaveSTP"
            responsestring = Preparereqrespstring(methodname, reqparam, reqparamwithoutname)
            ' The first row of dsreq holds KMR_Slno. Every later response log passes that value
            ' back, so the response row is paired with this request row.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            ' When Preparereqrespstring returns an empty string, no branch below runs and the
            ' function ends without a Return, so the caller receives Nothing.
            If responsestring <> "" Then
                Dim dschk As DataSet
                dschk = Checkvalidadmin_imei(reqparam, reqparamwithoutname)
                ' Validation passes only when both columns match: Error_Code must be "500" and
                ' Error_Message must be the exact text "Sucess". VB's And evaluates both sides, so
                ' both columns are read even when the first test fails.
                If (dschk.Tables(0).Rows(0)("Error_Code").ToString() = "500") And (dschk.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess") Then

                    encDataset = obj.SaveStp(obj1.Decode(Fund), obj1.Decode(Acno), obj1.Decode(Scheme), obj1.Decode(Plan), obj1.Decode(i_option), obj1.Decode(TargetSchPln), obj1.Decode(Distributor), obj1.Decode(Subbroker), obj1.Decode(Euin), obj1.Decode(Euinvalid), obj1.Decode(ToScheme), obj1.Decode(Toplan), obj1.Decode(Tooption), obj1.Decode(DividendOption), obj1.Decode(Freq), obj1.Decode(Trdate), obj1.Decode(Stdt), obj1.Decode(Enddt), obj1.Decode(NoofTransfer), obj1.Decode(Amount), obj1.Decode(Branch), obj1.Decode(Trtype), obj1.Decode(Entby), obj1.Decode(Ihno), obj1.Decode(Refno), obj1.Decode(Batchno), obj1.Decode(Remarks), obj1.Decode(Barcode), obj1.Decode(Errno), obj1.Decode(Sipcategory), obj1.Decode(Subarncode), obj1.Decode(Stpday), obj1.Decode(Stpoption), obj1.Decode(InvDistFlag))
                    ' A save counts as complete only when the result holds more than one table. A
                    ' result with a single table goes to the Else branch below and is returned
                    ' unchanged.
                    If encDataset.Tables.Count > 1 Then
                        ' Error_Code "0" in the first table marks success. The ElseIf below tests
                        ' the exact opposite, so one of the two branches always returns.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then


                            Dim sbtinvest As String = ""
                            sbtinvest = obj1.Decode(InvDistFlag)
                            Dim dw3 = New DataSet()
                            Dim procedurl As String = ""
                            Dim qparam, localIhno As String
                            ' qparam is drawn from randm.Next(9999, 99999) and passed to the mail
                            ' routine as a value of its own. The confirmation address carries the
                            ' encoded Refno as its qparam, not this number.
                            qparam = randm.Next(9999, 99999).ToString()
                            localIhno = ""
                            ' The proceedurl setting is followed directly by the page name, so it
                            ' must end with a path separator. For example, a setting of ".../app/"
                            ' yields ".../app/MobilePurchaseConfirmation1.aspx?Mob=...".
                            ' InvDistFlag and Fund are appended in the encoded form they arrived
                            ' in.
                            procedurl = ConfigurationManager.AppSettings("proceedurl") + "MobilePurchaseConfirmation1.aspx?Mob=" + obj1.Encode(Trtype) + "&qparam=" + obj1.Encode(Refno) + "&InvDistFlag=" + InvDistFlag + "&Fund=" + Fund
                            ' The decoded flag is compared in upper case, so "a" and "w" also send
                            ' the distributor mail. Any other flag skips the mail and still
                            ' returns the same success response.
                            If sbtinvest.ToUpper = "A" Or sbtinvest.ToUpper = "W" Then
                                dw3 = obj.SentpurchasemailRed_distributor(encDataset, obj1.Decode(Fund), obj1.Decode(Acno), procedurl, qparam, obj1.Decode(Trtype), sbtinvest, obj1.Decode(Refno), obj1.Decode(localIhno), obj1.Decode(Entby), obj1.Decode(Fund), obj1.Decode(OS))

                            End If
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' A successful save writes its response log row with "Y" and does not
                            ' call WriteLog. Only the failure paths below log with "N" and also
                            ' write through WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response

                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), (methodname), (responsestring))
                            Return response
                        End If
                    Else
                        ' This branch covers a result with one table or none. The error details
                        ' come from whatever obj.SaveStp placed in that result.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), (methodname), (responsestring))
                        Return response
                    End If
                Else
                    ' The response here is the validation result dschk, not a save result, so the
                    ' caller sees the error code produced by Checkvalidadmin_imei.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dschk))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), (methodname), (responsestring))
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception is returned as error code 115 carrying the exception message. This
            ' path still reads dsreq, so it is logged only when the request log row was written.
            response = serialize.Serialize(ToDictionary((obj.GetErrorcode(Errorcode.Code0115, ex.Message))))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), (methodname), (responsestring))
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Follows the same request log, validation, save and response log sequence as SaveSTP. The one
    ''' difference is that the mail step here runs before the Error_Code check.
    ''' </summary>
    Public Function SWPDetailsSave_WEB(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Optn As String, ByVal Acno As String, ByVal Withdrawaltype As String, ByVal Freq As String, ByVal Trdate As String, ByVal Stdt As String, ByVal Enddt As String, ByVal Noofwithdrawals As String, ByVal Amount As String, ByVal Branch As String, ByVal Trtype As String, ByVal Entby As String, ByVal Ihno As String, ByVal Refno As String, ByVal Batchno As String, ByVal Remarks As String, ByVal Errno As String, ByVal InvDistFlag As String, ByVal Scheduleddt As String, ByVal CustomFund As String) As String Implements ISmartService.SWPDetailsSave_WEB
        Try
            Dim reqparam = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Scheme, Plan, Optn, Acno, Withdrawaltype, Freq, Trdate, Stdt, Enddt, Noofwithdrawals, Amount, Branch, Trtype, Entby, Ihno, Refno, Batchno, Remarks, Errno, InvDistFlag, Scheduleddt, CustomFund}
            Dim reqparamwithoutname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Scheme, Plan, Optn, Acno, Withdrawaltype, Freq, Trdate, Stdt, Enddt, Noofwithdrawals, Amount, Branch, Trtype, Entby, Ihno, Refno, Batchno, Remarks, Errno, InvDistFlag, Scheduleddt, CustomFund"
            methodname = "SWPDetailsSave_WEB"
            responsestring = Preparereqrespstring(methodname, reqparam, reqparamwithoutname)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim dschk As DataSet
                dschk = Checkvalidadmin_imei(reqparam, reqparamwithoutname)
                If (dschk.Tables(0).Rows(0)("Error_Code").ToString() = "500") And (dschk.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess") Then

                    ' CustomFund is decoded and passed to obj.SaveSWP_WEB along with the other
                    ' business fields. The admin and device arguments again serve only the logging
                    ' and the validity check.
                    encDataset = obj.SaveSWP_WEB(obj1.Decode(Fund), obj1.Decode(Scheme), obj1.Decode(Plan), obj1.Decode(Optn), obj1.Decode(Acno), obj1.Decode(Withdrawaltype), obj1.Decode(Freq), obj1.Decode(Trdate), obj1.Decode(Stdt), obj1.Decode(Enddt), obj1.Decode(Noofwithdrawals), obj1.Decode(Amount), obj1.Decode(Branch), obj1.Decode(Trtype), obj1.Decode(Entby), obj1.Decode(Ihno), obj1.Decode(Refno), obj1.Decode(Batchno), obj1.Decode(Remarks), obj1.Decode(Errno), obj1.Decode(InvDistFlag), obj1.Decode(Scheduleddt), obj1.Decode(CustomFund))

                    Dim i_qparam As String = ""
                    Dim dsinvdist As String = ""
                    dsinvdist = obj1.Decode(InvDistFlag)
                    ' Four flags, A, W, G and M, compared in upper case, trigger the mail step.
                    ' The step depends only on the flag and the table count, so it also runs when
                    ' the first table reports a nonzero Error_Code.
                    If dsinvdist.ToUpper = "A" Or dsinvdist.ToUpper = "W" Or dsinvdist.ToUpper = "G" Or dsinvdist.ToUpper = "M" Then
                        Dim kfintrxntype = obj1.Decode(Trtype)
                        If encDataset.Tables.Count > 1 Then

                            ' The reference number comes from the second table's RefNo column.
                            ' When that column is absent, i_qparam stays empty and the address
                            ' carries an encoded empty value. When the column exists but the table
                            ' has no rows, Rows(0) throws and the call ends in the error 115 path.
                            If encDataset.Tables(1).Columns.Contains("RefNo") Then
                                i_qparam = encDataset.Tables(1).Rows(0)("RefNo").ToString()
                            End If

                            Dim procedurl As String = ""
                            Dim qparam, localIhno As String
                            qparam = randm.Next(9999, 99999).ToString()
                            localIhno = ""

                            ' Only fund 117 with flag M uses the ProceedUrl_taltevia setting. No
                            ' page name is appended to it, so that setting must hold the full page
                            ' address. For example, a base of ".../Confirm.aspx" becomes
                            ' ".../Confirm.aspx?Mob=...".
                            If obj1.Decode(CustomFund) = "117" And dsinvdist.ToUpper = "M" Then
                                procedurl = ConfigurationManager.AppSettings("ProceedUrl_taltevia") + "?Mob=" + obj1.Encode(kfintrxntype) + "&qparam=" + obj1.Encode(i_qparam) + "&InvDistFlag=" + InvDistFlag.Trim() + "&Fund=" + Fund.Trim()
                            Else
                                ' This address follows the same pattern as in SaveSTP. Here qparam
                                ' carries the saved RefNo rather than the incoming Refno, and
                                ' InvDistFlag and Fund are trimmed before they are appended.
                                procedurl = ConfigurationManager.AppSettings("proceedurl") + "MobilePurchaseConfirmation1.aspx?Mob=" + obj1.Encode(kfintrxntype) + "&qparam=" + obj1.Encode(i_qparam) + "&InvDistFlag=" + InvDistFlag.Trim() + "&Fund=" + Fund.Trim()
                            End If
                            ' Unlike SaveSTP, this call passes the decoded CustomFund and an empty
                            ' string in the last two positions, and it passes i_qparam and
                            ' localIhno without decoding them.
                            Dim dw3 = obj.SentpurchasemailRed_distributor(encDataset, obj1.Decode(Fund), obj1.Decode(Acno), procedurl, qparam, obj1.Decode(Trtype), dsinvdist, i_qparam, localIhno, obj1.Decode(Entby), obj1.Decode(CustomFund), "")
                        End If
                    End If
                    ' The response is chosen exactly as in SaveSTP. Success needs more than one
                    ' table and an Error_Code of "0", is logged with "Y" and skips WriteLog.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response

                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then

                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), (methodname), (responsestring))
                            Return response
                        End If
                    Else

                        ' A result with one table or none is returned as produced by
                        ' obj.SaveSWP_WEB, logged with "N" and written through WriteLog.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), (methodname), (responsestring))
                        Return response
                    End If
                Else
                    ' A failed admin or device check returns dschk itself. In that case nothing
                    ' was saved and no mail step ran.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dschk))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), (methodname), (responsestring))
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Like SaveSTP, every exception becomes error code 115 with the exception message. The
            ' nested Try lets the response go out even when dsreq was never filled in this call.
            response = serialize.Serialize(ToDictionary((obj.GetErrorcode(Errorcode.Code0115, ex.Message))))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), (methodname), (responsestring))
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

End Class
