Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.IO
Imports System.Web
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json
Imports System.Data.OleDb
Imports System.Net.Mail
Imports System
Imports System.Security.Cryptography
Partial Public Class SmartService
    Implements ISmartService
    ''' <summary>
    ''' Builds service responses for password reset, portfolio investment lookup and SIP saving,
    ''' plus a helper that packs an error code, message and file data into a two-table DataSet. Each
    ''' service method logs its encoded arguments as a REQ row and validates the caller with
    ''' Checkvalidadmin_imei. It then calls one obj data method on decoded arguments, serializes the
    ''' result to JSON and logs a RES row, adding WriteLog on every non-success path. The methods
    ''' share class fields such as methodname, responsestring, encDataset and response, so each call
    ''' overwrites what the previous one left there.
    ''' </summary>
    Public Function PreparereturnDataSet(ByVal errcode As String, ByVal ermsg As String, ByVal EncryptionFlag As String, ByVal FileData As String) As DataSet
        'Retrun Dataset
        Dim ds As New DataSet
        ' The first table always holds exactly one status row, and the second holds one data row
        ' whose Fdata content depends on that status.
        Dim dt1 As New DataTable
        Dim dt2 As New DataTable
        dt1.Columns.Add("Error_code", GetType(String))
        dt1.Columns.Add("Error_Message", GetType(String))
        dt1.Columns.Add("EncryptionFlag", GetType(String))
        dt1.Rows.Add(errcode, ermsg, EncryptionFlag)
        dt2.Columns.Add("Fdata", GetType(String))
        dt2.Columns.Add("Fpath", GetType(String))
        ' The status table is added first, so it is Tables(0) and the data table is Tables(1).
        ds.Tables.Add(dt1)
        ds.Tables.Add(dt2)
        ' The code is read back from the row just added; "error_code" still finds the "Error_code"
        ' column because DataTable column lookup falls back to a case-insensitive match. For
        ' errcode "0" Fdata gets FileData; for errcode "1" it gets ermsg instead. Fpath is empty
        ' in both cases.
        If dt1.Rows(0).Item("error_code") <> "1" Then
            dt2.Rows.Add(FileData, "")
        Else
            dt2.Rows.Add(ermsg, "")
        End If
        Return ds
    End Function
    Public Function ResetPassword(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Userid As String, ByVal newPassword As String, ByVal oldpassword As String, ByVal ReqBy As String, ByVal modulename As String, ByVal customfund As String) As String Implements ISmartService.ResetPassword
        Dim OldPWD As String = String.Empty
        Dim NewPWD As String = String.Empty
        Dim reqDataset As New DataSet
        Try
            ' Decoding runs inside the Try but before the REQ log row exists. If any Decode
            ' throws, reqDataset is still the empty DataSet created above, so the Catch cannot
            ' read a KMR_Slno and returns the error JSON without logging it.
            Dim Add As String = obj1.Decode(Userid)
            Dim newpass As String = obj1.Decode(newPassword)
            Dim oldpass As String = obj1.Decode(oldpassword)
            Dim Reqbys As String = obj1.Decode(ReqBy)

            ' These settings are copied into the shared Userdata and pass fields; pass is the
            ' field PortfolioInvestmentDetails and SIPSave hand to TamperProofStringDecode.
            ' AppSettings yields Nothing for a missing key, so ToString throws and control moves
            ' to the Catch.
            Userdata = System.Configuration.ConfigurationManager.AppSettings("username").ToString()
            pass = System.Configuration.ConfigurationManager.AppSettings("password").ToString()
            ' The still-encoded values go to both the request log and the admin check, in the same
            ' order as the names listed in paramnames.
            Dim params As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, Userid, newPassword, oldpassword, ReqBy, modulename, customfund}
            ''User authentication
            Dim paramnames As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Userid, newPassword, oldpassword, ReqBy, modulename, customfund"
            'Response variable
            methodname = "ResetPassword"
            responsestring = Preparereqrespstring(methodname, params, paramnames)

            ' Unlike the other methods, this one keeps its REQ log result in the local reqDataset
            ' rather than the shared dsreq field. Its KMR_Slno is passed to every RES log call
            ' below.
            reqDataset = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            ' When Preparereqrespstring yields an empty string, none of the branches below run, so
            ' no validation, data call or response logging happens.
            If responsestring <> "" Then
                Dim dsadmin As DataSet = Checkvalidadmin_imei(params, paramnames)
                ' Validation passes only when the check returns code "500" with the message
                ' spelled exactly "Sucess". Any other pair is serialized back to the client as-is
                ' in the outer Else branch.
                If dsadmin.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And dsadmin.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' Only the user id and the new password must be non-empty; an empty old
                    ' password is still converted and passed on to the data layer.
                    If Add <> "" And newpass <> "" Then
                        ' Both passwords go through the same conversion, so GetResetpassworddata
                        ' receives converted values, never the decoded text.
                        NewPWD = GetConvertedLogin(newpass)
                        OldPWD = GetConvertedLogin(oldpass)
                        encDataset = obj.GetResetpassworddata(Add, NewPWD, OldPWD, Reqbys, obj1.Decode(customfund))

                        ' A result with fewer than two tables counts as failure even if table 0
                        ' reports success; the DataSet is still serialized and returned.
                        If encDataset.Tables.Count > 1 Then
                            ' Success means code "0" in the first row of table 0. It is logged
                            ' with flag "Y" and gets no WriteLog entry.
                            If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                                serialize = New JavaScriptSerializer
                                response = serialize.Serialize(ToDictionary(encDataset))
                                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, reqDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                                Return response
                            Else

                                ''Wite log file
                                serialize = New JavaScriptSerializer
                                response = serialize.Serialize(ToDictionary(encDataset))
                                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, reqDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                                ' WriteLog is keyed by the KMR_Slno of the RES row just inserted,
                                ' not by the request row's number.
                                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                                Return response
                            End If
                        Else
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, reqDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        ' Error 130 is built locally, so the data layer is never called when the
                        ' id or the new password is empty.
                        response = serialize.Serialize(ToDictionary(obj.GetErrorcode(130, "The Userid/newpassword is empty")))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, reqDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(dsadmin))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, reqDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' Any exception, including a missing table, row or column in a returned DataSet,
            ' becomes error Code0115 carrying the exception message.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, reqDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    Public Function PortfolioInvestmentDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Opt As String, ByVal Folio As String) As String Implements ISmartService.PortfolioInvestmentDetails
        Try
            ' The first five values are common to every method here and feed the admin check; the
            ' remaining five are the encoded lookup keys.
            Dim params As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Scheme, Plan, Opt, Folio}
            Dim paramnames As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Scheme, Plan, Opt, Folio"
            methodname = "PortfolioInvestmentDetails"
            responsestring = Preparereqrespstring(methodname, params, paramnames)
            ' The REQ row is stored in the shared dsreq field, which the RES log calls and the
            ' Catch read back to get its KMR_Slno.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            ''User authentication
            Dim constr As String = TamperProofStringDecode(pass, "KBCONSTR")
            If responsestring <> "" Then
                Dim dsadmin As DataSet = Checkvalidadmin_imei(params, paramnames)
                If dsadmin.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And dsadmin.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ''Checkvalid admin
                    encDataset = obj.GetPortfolioInvestmentDetails(obj1.Decode(Fund), obj1.Decode(Scheme), obj1.Decode(Plan), obj1.Decode(Opt), obj1.Decode(Folio))
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(dsadmin))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    Public Function SIPSave(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal i_id As String, ByVal i_fund As String, ByVal i_folio As String, ByVal i_assettype As String, ByVal i_SchemeCode As String, ByVal i_brokercode As String, ByVal i_subbroker As String, ByVal i_euinno As String, ByVal i_euinDeclaration As String, ByVal i_frequency As String, ByVal i_SIPday As String, ByVal i_NoofInstalment As String, ByVal i_SIPStartDate As String,
                              ByVal i_PerpetialSIP As String, ByVal i_SIPEndDate As String, ByVal i_ModeofPayment As String, ByVal i_BankName As String, ByVal i_EntBy As String, ByVal EntDt As String, ByVal o_ErrNo As String, ByVal o_ErrMsg As String, ByVal i_Amount As String, ByVal [Option] As String, ByVal i_InvDistFlag As String, ByVal SubARN As String, ByVal Scheduleddt As String, ByVal CustomFund As String, ByVal Umrn As String) As String Implements ISmartService.SIPSave


        Try
            Dim params As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, i_id, i_fund, i_folio, i_assettype, i_SchemeCode, i_brokercode, i_subbroker, i_euinno, i_euinDeclaration, i_frequency, i_SIPday, i_NoofInstalment, i_SIPStartDate,
                                      i_PerpetialSIP, i_SIPEndDate, i_ModeofPayment, i_BankName, i_EntBy, EntDt, o_ErrNo, o_ErrMsg, i_Amount, [Option], i_InvDistFlag, SubARN, Scheduleddt, CustomFund, Umrn}
            ' Both lists have 33 entries in the same order, but the logged names read Option and
            ' InvDistFlag where the parameters are [Option] and i_InvDistFlag.
            Dim paramnames As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, i_id, i_fund, i_folio, i_assettype, i_SchemeCode, i_brokercode, i_subbroker, i_euinno, i_euinDeclaration, i_frequency, i_SIPday, i_NoofInstalment, i_SIPStartDate, " _
                                         & "i_PerpetialSIP, i_SIPEndDate, i_ModeofPayment, i_BankName, i_EntBy, EntDt, o_ErrNo, o_ErrMsg, i_Amount, Option, InvDistFlag, SubARN, Scheduleddt, CustomFund, Umrn"
            'Response variable
            methodname = "KTRACK_SIPSave"
            ' Option is a keyword, so the parameter is bracketed. Logs show this method as
            ' "KTRACK_SIPSave". ToString throws if no Option value was sent, and that happens
            ' before the REQ log row is written.
            Dim Option2 As String = [Option].ToString()
            responsestring = Preparereqrespstring(methodname, params, paramnames)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            ''User authentication
            Dim constr As String = TamperProofStringDecode(pass, "KBCONSTR")
            If responsestring <> "" Then
                Dim dsadmin As DataSet = Checkvalidadmin_imei(params, paramnames)
                ' After a successful check, savedata_SIP receives the REQ row's KMR_Slno as its
                ' first argument, followed by every decoded field, including the decoded admin
                ' name and password.
                If dsadmin.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And dsadmin.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ''Checkvalid admin
                    encDataset = obj.savedata_SIP(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(Adminusername), obj1.Decode(Adminpassword), obj1.Decode(i_id), obj1.Decode(i_fund), obj1.Decode(i_folio), obj1.Decode(i_assettype), obj1.Decode(i_SchemeCode), obj1.Decode(i_brokercode), obj1.Decode(i_subbroker), obj1.Decode(i_euinno), obj1.Decode(i_euinDeclaration), obj1.Decode(i_frequency), obj1.Decode(i_SIPday), obj1.Decode(i_NoofInstalment), obj1.Decode(i_SIPStartDate),
                                          obj1.Decode(i_PerpetialSIP), obj1.Decode(i_SIPEndDate), obj1.Decode(i_ModeofPayment), obj1.Decode(i_BankName), obj1.Decode(i_EntBy), obj1.Decode(EntDt), obj1.Decode(o_ErrNo), obj1.Decode(o_ErrMsg), obj1.Decode(i_Amount), obj1.Decode(Option2), obj1.Decode(i_InvDistFlag), obj1.Decode(SubARN), obj1.Decode(Scheduleddt), obj1.Decode(CustomFund), obj1.Decode(Umrn))

                    ' This first block only does follow-up work for a saved SIP; the JSON reply is
                    ' chosen afterwards by a second check of the same conditions.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            Dim CustomOrderID As String
                            Dim r As New Random
                            ' Random.Next excludes its upper bound, so the value lies between 1000
                            ' and 99998. It is converted implicitly to String, and a new Random is
                            ' created on each call.
                            CustomOrderID = r.Next(1000, 99999)

                            Dim ID, pan, txnType, folio As String

                            If encDataset.Tables(1).Rows(0).Item("ID") Then
                                ID = encDataset.Tables(1).Rows(0).Item("ID")
                            End If
                            ' trtype and pan are copied only when non-empty; otherwise the
                            ' variables stay Nothing and are passed on that way.
                            If encDataset.Tables(1).Rows(0).Item("trtype").ToString <> "" Then
                                txnType = encDataset.Tables(1).Rows(0).Item("trtype")
                            End If
                            If encDataset.Tables(1).Rows(0).Item("pan").ToString <> "" Then
                                pan = encDataset.Tables(1).Rows(0).Item("pan")
                            End If
                            Dim PruchaseConfirmationurl As String
                            ' The alternate page is used only when the decoded InvDistFlag is "M"
                            ' in either case and the decoded CustomFund is exactly "117". For
                            ' example, "m" with "117" uses ProceedUrl_taltevia, while "M" with any
                            ' other fund falls to the proceedurl page. txnType and ID are
                            ' re-encoded for the query string, but InvDistFlag is appended as it
                            ' arrived.
                            If obj1.Decode(i_InvDistFlag).ToUpper = "M" And obj1.Decode(CustomFund) = "117" Then
                                PruchaseConfirmationurl = System.Configuration.ConfigurationManager.AppSettings("ProceedUrl_taltevia") + "?Mob=" + obj1.Encode(txnType) + "&qparam=" + obj1.Encode(ID) + "&InvDistFlag=" + i_InvDistFlag
                            Else
                                PruchaseConfirmationurl = System.Configuration.ConfigurationManager.AppSettings("proceedurl") + "MobilePurchaseConfirmation1.aspx?Mob=" + obj1.Encode(txnType) + "&qparam=" + obj1.Encode(ID)
                            End If
                            ' The folio variable is reused to hold the decoded InvDistFlag, not a
                            ' folio number, and the mail call receives it as its flag.
                            folio = obj1.Decode(i_InvDistFlag)
                            ' Mail goes out only for the flags A, W, G or M, compared
                            ' case-insensitively. Any other flag, including an empty one, skips
                            ' the mail and still gets the success reply below.
                            If folio.ToUpper = "A" Or folio.ToUpper = "W" Or folio.ToUpper = "G" Or folio.ToUpper = "M" Then
                                Dim dtspurchase As DataSet = obj.SentpurchasemailRed_distributor(encDataset, obj1.Decode(i_fund), obj1.Decode(i_folio), PruchaseConfirmationurl, CustomOrderID, txnType, folio, ID, pan, obj1.Decode(i_EntBy), obj1.Decode(CustomFund), obj1.Decode(OS))
                            End If
                        End If
                    End If

                    ' These are the same conditions as the block above, now used to choose which
                    ' JSON to return and how to log it.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            ''Databind into JSON
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else   ''Response when UserAuthentication Fails
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(dsadmin))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                ' Unlike the other Catch blocks, this one puts the exception message, source and
                ' stack trace in front of the KMR_Slno in WriteLog's first argument.
                WriteLog(ex.Message + " source " + ex.Source + "Stack OverFlow " + ex.StackTrace + respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
End Class
