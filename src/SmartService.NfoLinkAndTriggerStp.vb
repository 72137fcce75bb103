' Three service operations share one request pipeline: each packs its raw arguments with their
' names, turns them into a request string, logs that string as a REQ row, checks the admin
' credentials and device, then passes the decoded arguments to a data call keyed by the KMR_Slno
' of the logged request. The data call's DataSet is serialized to JSON through ToDictionary, and a
' RES row is logged against the same KMR_Slno, flagged Y on success and N otherwise, with failures
' also sent to WriteLog. SendNFOLink also hands a returned link to Generate_NFOLink before
' answering. State such as methodname, responsestring, dsreq and encDataset is held in members
' outside these methods rather than in locals, so each step reads what the previous step left
' there.
Imports Microsoft.Reporting.WebForms
Imports Microsoft.VisualBasic
Imports System.Web.Script.Serialization
Imports System.Data
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.ServiceModel.Channels
Imports System.ServiceModel
Imports Newtonsoft.Json
Imports System.ServiceModel.Web

Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' Validates the caller and asks for an NFO link for the decoded fund and scheme. When a link
    ''' comes back, it goes to Generate_NFOLink before the serialized DataSet is returned. Each
    ''' Return sends the JSON of whichever DataSet decided the outcome: the validation result, the
    ''' data result, or a 0115 error code.
    ''' </summary>
    Public Function SendNFOLink(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal fund As String, ByVal scheme As String, ByVal userid As String, ByVal invdistflag As String, ByVal arncode As String, ByVal subarn As String, ByVal subbroker As String, ByVal euinflag As String, ByVal euincode As String) As String Implements ISmartService.SendNFOLink
        Try
            Dim reqparam As String()
            Dim reqparamlist, Errormessage As String
            ' reqparam and reqparamlist must stay in the same order, one name per value, since
            ' both go to Preparereqrespstring and Checkvalidadmin_imei together; the values here
            ' are still as received, before Decode.
            reqparam = {Adminusername, Adminpassword, IMEI, OS, APKVer, fund, scheme, userid, invdistflag, arncode, subarn, subbroker, euinflag, euincode}
            reqparamlist = "Adminusername, Adminpassword, IMEI, OS, APKVer, fund, scheme, userid, invdistflag, arncode, subarn, subbroker, euinflag, euincode"
            methodname = "SendNFOLink"
            responsestring = Preparereqrespstring(methodname, reqparam, reqparamlist)
            ' The request is logged before validation so that every later response row, the error
            ' path included, can refer back to it through dsreq's KMR_Slno; the data call also
            ' takes that number as its first argument.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            ' When responsestring is empty, no branch runs and the function reaches End Function,
            ' so the caller gets Nothing, as VB returns for a String function without Return; the
            ' REQ row above has been written anyway.
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(reqparam, reqparamlist)
                ' Validation passes only when Error_Code is "500" and Error_Message is exactly
                ' "Sucess". For example, "500" with any other message takes the Else branch, which
                ' returns the validation DataSet itself. And evaluates both operands, so both
                ' columns must exist in row 0 or the catch takes over.
                If ds.Tables(0).Rows(0)("Error_Code").ToString = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' Each client value goes through obj1.Decode before use, and the logged
                    ' KMR_Slno goes first so the data call can tie its work to this request.
                    encDataset = obj.SendNFOLink(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, obj1.Decode(fund), obj1.Decode(scheme), obj1.Decode(userid), obj1.Decode(invdistflag), obj1.Decode(arncode), obj1.Decode(subarn), obj1.Decode(subbroker), obj1.Decode(euinflag), obj1.Decode(euincode))
                    ' The link and mail step runs only when the result has at least two tables and
                    ' Tables(0) reports Error_Code "0"; otherwise nfolink stays empty and
                    ' Generate_NFOLink is not called.
                    If encDataset.Tables.Count > 1 Then
                        Dim nfolink As String = ""
                        Dim nfomailID, transactionid, refno, mailsent, agentname, agentemail As String
                        ' On success the link comes from Tables(1) row 0, so a success result
                        ' without ID, refno or nfo_link columns throws into the catch.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            nfomailID = encDataset.Tables(1).Rows(0)("ID").ToString
                            refno = encDataset.Tables(1).Rows(0)("refno").ToString
                            nfolink = encDataset.Tables(1).Rows(0)("nfo_link").ToString
                        End If
                        If nfolink <> "" Then
                            Dim mailds As New DataSet
                            ' agentname and agentemail are optional columns of Tables(0); when
                            ' they are absent, the variables stay Nothing and are passed that way
                            ' to Generate_NFOLink.
                            If encDataset.Tables(0).Columns.Contains("agentname") Then
                                agentname = encDataset.Tables(0).Rows(0)("agentname").ToString
                            End If
                            If encDataset.Tables(0).Columns.Contains("agentemail") Then
                                agentemail = encDataset.Tables(0).Rows(0)("agentemail").ToString
                            End If
                            ' fund and invdistflag are replaced by their decoded values here.
                            ' reqparam still holds the received strings, and responsestring was
                            ' built from them earlier, so the logged request is unchanged.
                            fund = obj1.Decode(fund)
                            invdistflag = obj1.Decode(invdistflag)
                            ' This runs before the response is built, so an exception from
                            ' Generate_NFOLink replaces the data result with the 0115 error
                            ' response from the catch.
                            mailds = obj.Generate_NFOLink(fund, mailsent, agentname, agentemail, invdistflag, nfolink)
                        End If
                    End If
                    ' The response is chosen on its own terms, whether or not the mail step ran.
                    ' Two or more tables with Error_Code "0" log a RES row flagged Y without
                    ' WriteLog. Any other code, say "12", logs N and also calls WriteLog. A result
                    ' with fewer tables is treated as a failure.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' Tables(0) is not read on this path, so a one-table or empty result is
                        ' serialized as it is and cannot fail on a missing Error_Code column.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' The validation DataSet from Checkvalidadmin_imei becomes the response, so
                    ' the client sees its error code and message directly.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' Any exception in the steps above, including a missing table or column, ends here
            ' with a 0115 error code carrying ex.Message.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' This has its own Try because dsreq may not hold this request's row, for example
                ' when the request-log call itself failed; dsreq is not a local, so it keeps
                ' whatever it last held.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Validates the caller and returns the serialized result of fn_MyTriggertoschemes for the
    ''' decoded fund, assetclass and ftype. It follows the same request-log, validate, call and
    ''' response-log steps as SendNFOLink, without the mail step.
    ''' </summary>
    Public Function MyTriggertoschemes(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal fund As String, ByVal assetclass As String, ByVal ftype As String) As String Implements ISmartService.MyTriggertoschemes
        Try
            Dim count As Integer = 0
            Dim reqparam As String()
            Dim reqparamlist, Errormessage As String
            reqparam = {Adminusername, Adminpassword, IMEI, OS, APKVer, fund, assetclass, ftype}
            reqparamlist = "Adminusername, Adminpassword, IMEI, OS, APKVer,fund,assetclass,ftype"
            methodname = "MyTriggertoschemes"
            responsestring = Preparereqrespstring(methodname, reqparam, reqparamlist)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(reqparam, reqparamlist)
                If ds.Tables(0).Rows(0)("Error_Code").ToString = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' Only fund, assetclass and ftype reach the data call, decoded; the credential
                    ' and device values serve for logging and validation only.
                    encDataset = obj.fn_MyTriggertoschemes(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, obj1.Decode(fund), obj1.Decode(assetclass), obj1.Decode(ftype))
                    If encDataset.Tables.Count > 1 Then
                        ' EncryptionFlag is read into flag before the error check. Any result with
                        ' two or more tables must therefore carry that column in Tables(0), even
                        ' on failure, or the catch returns the 0115 error instead.
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString
                        ' The outcome rule matches SendNFOLink: "0" logs RES with Y and returns.
                        ' Any other code logs N, calls WriteLog and returns the same serialized
                        ' DataSet.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' A result with fewer than two tables is logged as a failure, whatever it
                        ' contains.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' As in SendNFOLink, the 0115 response is returned even if logging it fails.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Validates the caller, then passes the decoded source and target scheme fields, the ten
    ''' numbered indxfallper and indxfallamt pairs, the dates, the broker fields and Trtype to
    ''' KtrackTriggerDetails. It returns that call's serialized DataSet.
    ''' </summary>
    Public Function SaveMyTriggerSTPDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal fund As String, ByVal fscheme As String, ByVal fplan As String, ByVal foption As String, ByVal facno As String, ByVal tscheme As String, ByVal tplan As String, ByVal toption As String, ByVal tacno As String, ByVal indextype As String, ByVal entby As String, ByVal applrecdt As String, ByVal rcpno As String, ByVal trgihno As String, ByVal indxfallper1 As String, ByVal indxfallamt1 As String, ByVal indxfallper2 As String, ByVal indxfallamt2 As String, ByVal indxfallper3 As String, ByVal indxfallamt3 As String, ByVal indxfallper4 As String, ByVal indxfallamt4 As String, ByVal indxfallper5 As String, ByVal indxfallamt5 As String, ByVal indxfallper6 As String, ByVal indxfallamt6 As String, ByVal indxfallper7 As String, ByVal indxfallamt7 As String, ByVal indxfallper8 As String, ByVal indxfallamt8 As String, ByVal indxfallper9 As String, ByVal indxfallamt9 As String, ByVal indxfallper10 As String, ByVal indxfallamt10 As String, ByVal Effromdt As String, ByVal Eftodt As String, ByVal autostptype As String, ByVal agent As String, ByVal euin As String, ByVal subbroker As String, ByVal arnsubBrokerCode As String, ByVal branch As String, ByVal barcode As String, ByVal slno As String, ByVal NumofTimes As String, ByVal CancelReason As String, ByVal imagepath As String, ByVal Trtype As String) As String Implements ISmartService.SaveMyTriggerSTPDetails
        Try
            Dim reqparam As String()
            Dim reqparamlist, Errormessage As String
            ' All 53 arguments are logged and validated together. If a parameter is added, the
            ' value array and the name list must keep the same order and count.
            reqparam = {Adminusername, Adminpassword, IMEI, OS, APKVer, fund, fscheme, fplan, foption, facno, tscheme, tplan, toption, tacno, indextype, entby, applrecdt, rcpno, trgihno, indxfallper1, indxfallamt1, indxfallper2, indxfallamt2, indxfallper3, indxfallamt3, indxfallper4, indxfallamt4, indxfallper5, indxfallamt5, indxfallper6, indxfallamt6, indxfallper7, indxfallamt7, indxfallper8, indxfallamt8, indxfallper9, indxfallamt9, indxfallper10, indxfallamt10, Effromdt, Eftodt, autostptype, agent, euin, subbroker, arnsubBrokerCode, branch, barcode, slno, NumofTimes, CancelReason, imagepath, Trtype}
            reqparamlist = "Adminusername, Adminpassword, IMEI, OS, APKVer, fund, fscheme, fplan, foption, facno, tscheme, tplan, toption, tacno, indextype, entby, applrecdt, rcpno, trgihno, indxfallper1,indxfallamt1, indxfallper2, indxfallamt2,indxfallper3,indxfallamt3, indxfallper4, indxfallamt4,indxfallper5,indxfallamt5, indxfallper6,indxfallamt6, indxfallper7,indxfallamt7, indxfallper8,indxfallamt8, indxfallper9,indxfallamt9, indxfallper10,indxfallamt10, Effromdt, Eftodt, autostptype, agent, euin, subbroker, arnsubBrokerCode, branch, barcode, slno, NumofTimes, CancelReason, imagepath, Trtype"
            methodname = "SaveMyTriggerSTPDetails"
            responsestring = Preparereqrespstring(methodname, reqparam, reqparamlist)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(reqparam, reqparamlist)
                If ds.Tables(0).Rows(0)("Error_Code").ToString = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' The data call gets 49 decoded values after KMR_Slno. The decoded autostptype
                    ' is passed twice in a row, so every argument from agent onward sits one
                    ' position further along than a one-to-one mapping of the parameters would
                    ' place it.
                    encDataset = obj.KtrackTriggerDetails(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, obj1.Decode(fund), obj1.Decode(fscheme), obj1.Decode(fplan), obj1.Decode(foption), obj1.Decode(facno), obj1.Decode(tscheme), obj1.Decode(tplan), obj1.Decode(toption), obj1.Decode(tacno), obj1.Decode(indextype), obj1.Decode(entby), obj1.Decode(applrecdt), obj1.Decode(rcpno), obj1.Decode(trgihno), obj1.Decode(indxfallper1), obj1.Decode(indxfallamt1), obj1.Decode(indxfallper2), obj1.Decode(indxfallamt2), obj1.Decode(indxfallper3), obj1.Decode(indxfallamt3), obj1.Decode(indxfallper4), obj1.Decode(indxfallamt4), obj1.Decode(indxfallper5), obj1.Decode(indxfallamt5), obj1.Decode(indxfallper6), obj1.Decode(indxfallamt6), obj1.Decode(indxfallper7), obj1.Decode(indxfallamt7), obj1.Decode(indxfallper8), obj1.Decode(indxfallamt8), obj1.Decode(indxfallper9), obj1.Decode(indxfallamt9), obj1.Decode(indxfallper10), obj1.Decode(indxfallamt10), obj1.Decode(Effromdt), obj1.Decode(Eftodt), obj1.Decode(autostptype), obj1.Decode(autostptype), obj1.Decode(agent), obj1.Decode(euin), obj1.Decode(subbroker), obj1.Decode(arnsubBrokerCode), obj1.Decode(branch), obj1.Decode(barcode), obj1.Decode(slno), obj1.Decode(NumofTimes), obj1.Decode(CancelReason), obj1.Decode(imagepath), obj1.Decode(Trtype))
                    ' No EncryptionFlag is read here, unlike MyTriggertoschemes, so on the
                    ' two-table path only Error_Code in Tables(0) row 0 must exist before
                    ' serializing.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' Errors anywhere above, including an exception from any Decode call, produce the 0115
            ' response.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

End Class
