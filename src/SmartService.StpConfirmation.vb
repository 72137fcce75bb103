Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json
Imports System.ServiceModel.Web

Imports IdeaPayMBIntegrationKit

Imports System.ServiceModel
Imports System.Configuration
Imports System.Data.Sql

Partial Public Class SmartService
    Implements ISmartService
#Region "Global Variable Declaration"
#End Region
#Region "Request Methods"


    Public Function AddPurConfirmKOTM(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Appno As String, ByVal BankRefno As String, ByVal UpiOrderid As String) As String Implements ISmartService.AddPurConfirmKOTM
        Try
            ' The values and the name list on the next line are passed together to the request
            ' builder and the admin check, so keep both in the same order and with the same count
            ' when adding a field.
            Dim clientparam() As String = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Appno, BankRefno, UpiOrderid}
            Dim clientparam_names As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Appno, BankRefno,UpiOrderid"
            ' methodname is a class field shared by every method here. It is set before the
            ' request string is built and read again by each WriteLog call below.
            methodname = "AddPurConfirmKOTM"
            responsestring = Preparereqrespstring(methodname, clientparam, clientparam_names)
            ' The REQ row is written before any check. The KMR_Slno it returns ties every RES row
            ' written below to this request.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            ' When the prepared string is empty, no check, save or response log happens, and the
            ' function returns Nothing.
            If responsestring <> "" Then
                Dim dschk_utr_num As DataSet = Checkvalidadmin_imei(clientparam, clientparam_names)
                ' Both values must match exactly as the check returns them, including the spelling
                ' "Sucess". Any other pair goes back to the caller unchanged as the rejection.
                If dschk_utr_num.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And dschk_utr_num.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' Only these four values are decoded and saved. The credential and device
                    ' fields are used only by the check above.
                    encDataset = obj.fn_AddPurConfirmKotm(obj1.Decode(Fund), obj1.Decode(Appno), obj1.Decode(BankRefno), obj1.Decode(UpiOrderid))
                    ' A result with a single table is returned as a failure without reading
                    ' Error_Code. Only a result with several tables is inspected.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Success is logged with "Y" and skips WriteLog. This RES row stores
                            ' the prepared request string rather than the serialized response.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            ' WriteLog is keyed by the KMR_Slno of the RES row just written, not
                            ' the REQ row.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(dschk_utr_num))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' Any exception becomes error code 115 carrying the exception message.
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' Logging still needs dsreq, so it is wrapped separately. A failure while logging
            ' cannot replace the error response.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Saves a plan from decoded inputs and sends a confirmation mail for some InvDistFlag values.
    ''' It then returns the save result as JSON and logs the outcome against the REQ row.
    ''' </summary>
    Public Function SaveSTPconfirmationWeb(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String, ByVal Scheme As String, ByVal Plan As String, ByVal i_option As String, ByVal TargetSchPln As String, ByVal Distributor As String, ByVal Subbroker As String, ByVal Euin As String, ByVal Euinvalid As String, ByVal ToScheme As String, ByVal Toplan As String, ByVal Tooption As String, ByVal DividendOption As String, ByVal Freq As String, ByVal Trdate As String, ByVal Stdt As String, ByVal Enddt As String, ByVal NoofTransfer As String, ByVal Amount As String, ByVal Branch As String, ByVal Trtype As String, ByVal Entby As String, ByVal Ihno As String, ByVal Refno As String, ByVal Batchno As String, ByVal Remarks As String, ByVal Barcode As String, ByVal Errno As String, ByVal Sipcategory As String, ByVal Subarncode As String, ByVal Stpday As String, ByVal Stpoption As String, ByVal InvDistFlag As String, ByVal Scheduleddt As String, ByVal CustomFund As String) As String Implements ISmartService.SaveSTPconfirmationWeb
        Try
            Dim clientparam() As String = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno, Scheme, Plan, i_option, TargetSchPln, Distributor, Subbroker, Euin, Euinvalid, ToScheme, Toplan, Tooption, DividendOption, Freq, Trdate, Stdt, Enddt, NoofTransfer, Amount, Branch, Trtype, Entby, Ihno, Refno, Batchno, Remarks, Barcode, Errno, Sipcategory, Subarncode, Stpday, Stpoption, InvDistFlag, Scheduleddt, CustomFund}
            Dim clientparam_names As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno, Scheme, Plan, i_option, TargetSchPln, Distributor, Subbroker, Euin, Euinvalid, ToScheme, Toplan, Tooption, DividendOption, Freq, Trdate, Stdt, Enddt, NoofTransfer, Amount, Branch, Trtype, Entby, Ihno, Refno, Batchno, Remarks, Barcode, Errno, Sipcategory, Subarncode, Stpday, Stpoption, InvDistFlag, Scheduleddt, CustomFund"
            ' This method logs under the name "SaveSTP", the same name the SaveSTP method uses.
            methodname = "SaveSTP"
            responsestring = Preparereqrespstring(methodname, clientparam, clientparam_names)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim dschk_utr_num As DataSet = Checkvalidadmin_imei(clientparam, clientparam_names)
                If dschk_utr_num.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And dschk_utr_num.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' All fields except the credential and device fields are decoded and passed in
                    ' this order, including Scheduleddt and CustomFund.
                    encDataset = obj.SaveStpConfirmationweb(obj1.Decode(Fund), obj1.Decode(Acno), obj1.Decode(Scheme), obj1.Decode(Plan), obj1.Decode(i_option), obj1.Decode(TargetSchPln), obj1.Decode(Distributor), obj1.Decode(Subbroker), obj1.Decode(Euin), obj1.Decode(Euinvalid), obj1.Decode(ToScheme), obj1.Decode(Toplan), obj1.Decode(Tooption), obj1.Decode(DividendOption), obj1.Decode(Freq), obj1.Decode(Trdate), obj1.Decode(Stdt), obj1.Decode(Enddt), obj1.Decode(NoofTransfer), obj1.Decode(Amount), obj1.Decode(Branch), obj1.Decode(Trtype), obj1.Decode(Entby), obj1.Decode(Ihno), obj1.Decode(Refno), obj1.Decode(Batchno), obj1.Decode(Remarks), obj1.Decode(Barcode), obj1.Decode(Errno), obj1.Decode(Sipcategory), obj1.Decode(Subarncode), obj1.Decode(Stpday), obj1.Decode(Stpoption), obj1.Decode(InvDistFlag), obj1.Decode(Scheduleddt), obj1.Decode(CustomFund))
                    Dim InvDistFlagnew As String = ""
                    InvDistFlagnew = obj1.Decode(InvDistFlag)
                    ' The mail step runs for flags A, W, G and M, whatever the case. It runs
                    ' before Error_Code is read, so it also runs when the save reports an error in
                    ' a multi-table result.
                    If InvDistFlagnew.ToUpper = "A" Or InvDistFlagnew.ToUpper = "W" Or InvDistFlagnew.ToUpper = "G" Or InvDistFlagnew.ToUpper = "M" Then
                        Dim stpRefno As String = ""
                        If encDataset.Tables.Count > 1 Then
                            ' The link reference comes from row 0 of the second result table. It
                            ' stays empty when that table has no RefNo column.
                            If encDataset.Tables(1).Columns.Contains("RefNo") Then
                                stpRefno = encDataset.Tables(1).Rows(0)("RefNo").ToString
                            End If
                            Dim confirmationUrl As String, Trtypes As Object, encAmount As String
                            ' Trtype is decoded here and encoded again when it goes into the link.
                            Trtypes = obj1.Decode(Trtype)
                            confirmationUrl = ""
                            ' Random.Next excludes the upper bound, so the value falls in 9999 to
                            ' 99998. It is stored as text and goes only to the mail call.
                            encAmount = randm.Next(9999, 99999)
                            Dim emailwelcomekit As String = ""
                            Dim dswelcomelink As DataSet
                            ' Only flag M with decoded fund 117 takes this branch. No page name is
                            ' appended, so ProceedUrl_taltevia must hold a full page address.
                            ' InvDistFlag and Fund go into the link as received, without decoding
                            ' or trimming.
                            If (obj1.Decode(InvDistFlag).ToUpper = "M" And obj1.Decode(CustomFund) = "117") Then
                                confirmationUrl = ConfigurationManager.AppSettings("ProceedUrl_taltevia") + "?Mob=" + obj1.Encode(Trtypes) + "&qparam=" + obj1.Encode(stpRefno) + "&InvDistFlag=" + InvDistFlag + "&Fund=" + Fund
                            Else
                                ' This branch always writes the literal "QQ" as InvDistFlag. The
                                ' caller's flag is used only in the branch above.
                                confirmationUrl = ConfigurationManager.AppSettings("proceedurl") + "MobilePurchaseConfirmation1.aspx?Mob=" + obj1.Encode(Trtypes) + "&qparam=" + obj1.Encode(stpRefno) + "&InvDistFlag=QQ" + "&Fund=" + Fund
                            End If
                            ' emailwelcomekit is always empty when it is decoded and passed. Trim
                            ' removes spaces only from the ends of the link. The last argument is
                            ' the decoded OS.
                            dswelcomelink = obj.SentpurchasemailRed_distributor(encDataset, obj1.Decode(Fund), obj1.Decode(Acno), Trim(confirmationUrl), encAmount, obj1.Decode(Trtype), InvDistFlagnew, stpRefno, obj1.Decode(emailwelcomekit), obj1.Decode(Entby), obj1.Decode(CustomFund), obj1.Decode(OS))
                        End If
                    End If
                    ' The response is built only after the mail step, so an exception from mailing
                    ' reaches the catch block as error 115 even though the save has already run.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Unlike AddPurConfirmKOTM, the RES rows in this method store the
                            ' serialized response rather than the prepared request string.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' The check's own dataset is serialized and returned as the rejection.
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(dschk_utr_num))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' As above, any exception is returned as error code 115 with its message.
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' The inner Try keeps a logging failure from hiding the error response.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response

        End Try
    End Function
#End Region
End Class
