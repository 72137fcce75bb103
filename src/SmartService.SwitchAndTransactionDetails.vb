' Two service operations handle mobile fund-transaction requests: one saves a switch, redemption
' or purchase and mails a confirmation link, and the other looks up transaction details. Both run
' the same sequence: pack the raw arguments into a request string, log it as "REQ", check admin
' credentials and device through Checkvalidadmin_imei, decode each argument with obj1.Decode, call
' a data-layer method on obj, and serialize the resulting DataSet to JSON. Each response log is a
' "RES" row tied to the request's KMR_Slno in dsreq, flagged "Y" on success and "N" otherwise, and
' failures are also passed to WriteLog. Working values such as methodname, responsestring, dsreq,
' encDataset and response are not declared in these methods, so their values live outside each
' call and are shared with other members of the partial class.
Imports System.Security.Cryptography
Imports System.Web.Script.Serialization
Imports System.Web.Hosting
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Configuration
Imports System.ServiceModel.Web
Imports System.Data
Imports System.Data.SqlClient
Imports ExcelDataReader
Imports System.Net.Mail
Imports System.Web.Mail
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Xml.Serialization


Partial Public Class SmartService

    Implements ISmartService

    ''' <summary>
    ''' The decoded trtype picks the save call: "S" goes to Savetransaction_Swt, "R" to
    ''' Savetransaction_red and "P" to KTrack_Mob_PurSaveTempTran. Each call receives the decoded
    ''' inputs by position, with blank strings filling the slots it does not use. A result that has
    ''' a second table and Error_Code "0" in its first table counts as saved, and only then is the
    ''' confirmation mail sent before the DataSet is returned as JSON.
    ''' </summary>
    Public Function SentpurchasemailRed_SaveRedSwt(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal i_Fund As String, ByVal i_Scheme As String, ByVal i_Plan As String, ByVal i_Option As String, ByVal i_Acno As String, ByVal i_RedFlg As String, ByVal i_UntAmtFlg As String, ByVal i_UntAmtValue As String, ByVal i_Userid As String, ByVal i_Tpin As String, ByVal i_Mstatus As String, ByVal i_oldihno As String, ByVal i_InvDistFlag As String, ByVal i_Tfund As String, ByVal i_Tscheme As String, ByVal i_Tplan As String, ByVal i_Toption As String, ByVal i_Tacno As String, ByVal i_Agent As String, ByVal i_Mapinid As String, ByVal i_entby As String, ByVal ARNCode As String, ByVal EUINFlag As String, ByVal Subbroker As String, ByVal SubbrokerArn As String, ByVal EuinCode As String, ByVal EuinValid As String, ByVal o_ErrNo As String, ByVal Otp As String, ByVal trtype As String, ByVal PanNo As String, ByVal Desci As String, ByVal IMEINO As String, ByVal Bankid As String, ByVal Scheduleddt As String, ByVal CustomFund As String) As String Implements ISmartService.SentpurchasemailRed_SaveRedSwt
        Try
            Dim respStatus As String
            Dim reqstatus As String()

            ' The values follow the order of the names listed in respStatus, and both are passed
            ' together to Preparereqrespstring and Checkvalidadmin_imei.
            reqstatus = {Adminusername, Adminpassword, IMEI, OS, APKVer, i_Fund, i_Scheme, i_Plan, i_Option, i_Acno, i_RedFlg, i_UntAmtFlg, i_UntAmtValue, i_Userid, i_Tpin, i_Mstatus, i_oldihno, i_InvDistFlag, i_Tfund, i_Tscheme, i_Tplan, i_Toption, i_Tacno, i_Agent, i_Mapinid, i_entby, ARNCode, EUINFlag, Subbroker, SubbrokerArn, EuinCode, EuinValid, o_ErrNo, Otp, trtype, PanNo, Desci, IMEINO, Bankid, Scheduleddt, CustomFund}
            respStatus = "{Adminusername, Adminpassword, IMEI, OS, APKVer, i_Fund, i_Scheme, i_Plan, i_Option, i_Acno, i_RedFlg, i_UntAmtFlg, i_UntAmtValue, i_Userid, i_Tpin, i_Mstatus, i_oldihno, i_InvDistFlag, i_Tfund, i_Tscheme, i_Tplan, i_Toption, i_Tacno, i_Agent, i_Mapinid, i_entby, ARNCode, EUINFlag, Subbroker, SubbrokerArn, EuinCode, EuinValid, o_ErrNo, Otp, trtype, PanNo, Desci, IMEINO, Bankid, Scheduleddt, CustomFund"
            methodname = "SentpurchasemailRed_SaveRedSwt"

            responsestring = Preparereqrespstring(methodname, reqstatus, respStatus)
            ' This request row's KMR_Slno, read back from dsreq, links every later response row to
            ' this call.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            ' When the prepared string is empty, no branch runs and the function reaches End
            ' Function without a Return, so VB returns Nothing.
            If responsestring <> "" Then
                Dim o As DataSet
                Dim transDB As DataSet
                Dim trantype As Object
                Dim refno As String
                Dim Link As String
                Dim investorName As String

                o = Checkvalidadmin_imei(reqstatus, respStatus)

                ' Validation passes only when the first row carries Error_Code "500" together with
                ' the message "Sucess", spelled exactly as shown. Any other result is serialized
                ' back to the caller in the Else branch.
                If o.Tables(0).Rows(0)("Error_Code").ToString = "500" And o.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then


                    ' trtype arrives encoded like every other argument. The decoded value is
                    ' compared with single letters, so any value other than S, R or P runs none of
                    ' the save calls.
                    trantype = obj1.Decode(trtype)
                    refno = ""
                    If trantype = "S" Then
                        encDataset = obj.Savetransaction_Swt(obj1.Decode(i_Fund), obj1.Decode(i_Scheme), obj1.Decode(i_Plan), obj1.Decode(i_Option), obj1.Decode(i_Acno), obj1.Decode(i_RedFlg), obj1.Decode(i_UntAmtFlg), obj1.Decode(i_UntAmtValue), obj1.Decode(i_Userid), obj1.Decode(i_Tpin), obj1.Decode(i_Mstatus), "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", obj1.Decode(i_oldihno), obj1.Decode(i_InvDistFlag), obj1.Decode(i_Tfund), obj1.Decode(i_Tscheme), obj1.Decode(i_Tplan), obj1.Decode(i_Toption), obj1.Decode(i_Tacno), obj1.Decode(i_Agent), obj1.Decode(i_Mapinid), obj1.Decode(i_entby), obj1.Decode(ARNCode), obj1.Decode(EUINFlag), obj1.Decode(Subbroker), obj1.Decode(SubbrokerArn), obj1.Decode(EuinCode), obj1.Decode(EuinValid), obj1.Decode(o_ErrNo), obj1.Decode(IMEINO), obj1.Decode(Scheduleddt), obj1.Decode(CustomFund))
                    ElseIf trantype = "R" Then
                        encDataset = obj.Savetransaction_red(obj1.Decode(i_Fund), obj1.Decode(i_Scheme), obj1.Decode(i_Plan), obj1.Decode(i_Option), obj1.Decode(i_Acno), obj1.Decode(i_RedFlg), obj1.Decode(i_UntAmtFlg), obj1.Decode(i_UntAmtValue), obj1.Decode(i_Userid), obj1.Decode(i_Tpin), obj1.Decode(i_Mstatus), "", "", "", "", "", obj1.Decode(IMEINO), "", "", "", "", "", "", "", "", "", "", obj1.Decode(i_oldihno), obj1.Decode(i_InvDistFlag), obj1.Decode(o_ErrNo), obj1.Decode(Scheduleddt), obj1.Decode(CustomFund))
                        ' A redemption takes its reference number from the REFNO column of the
                        ' second table, and only when that table exists.
                        If encDataset.Tables.Count > 1 Then refno = encDataset.Tables(1).Rows(0)("REFNO").ToString()

                    ElseIf trantype = "P" Then
                        ' The purchase call passes the literal "DCB" and uses decoded ARNCode and
                        ' PanNo in two positions each.
                        encDataset = obj.KTrack_Mob_PurSaveTempTran(obj1.Decode(i_Fund), obj1.Decode(i_Scheme), obj1.Decode(i_Plan), obj1.Decode(i_Option), obj1.Decode(i_Acno), obj1.Decode(i_RedFlg), obj1.Decode(i_UntAmtFlg), obj1.Decode(i_UntAmtValue), obj1.Decode(i_Userid), obj1.Decode(i_InvDistFlag), obj1.Decode(i_Tfund), obj1.Decode(i_Tscheme), obj1.Decode(i_Tplan), obj1.Decode(i_Toption), obj1.Decode(i_Tacno), obj1.Decode(i_Agent), obj1.Decode(i_Mapinid), obj1.Decode(ARNCode), obj1.Decode(EUINFlag), obj1.Decode(Subbroker), obj1.Decode(SubbrokerArn), obj1.Decode(EuinCode), obj1.Decode(EuinValid), obj1.Decode(Otp), obj1.Decode(trtype), obj1.Decode(PanNo), "DCB", obj1.Decode(ARNCode), obj1.Decode(Desci), obj1.Decode(Bankid), obj1.Decode(investorName), obj1.Decode(PanNo), obj1.Decode(IMEINO))
                        ' A purchase takes its reference from the ID column instead of REFNO.
                        If encDataset.Tables.Count > 1 Then refno = encDataset.Tables(1).Rows(0)("ID").ToString()

                    End If

                    ' A result with only one table counts as a failure and falls to the Else
                    ' branch, which logs it with flag "N".
                    If encDataset.Tables.Count > 1 Then

                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then

                            ' For every transaction kind, refno is read again here from REFNO and
                            ' replaces any value taken above. An empty value skips the mail but
                            ' still returns success.
                            refno = encDataset.Tables(1).Rows(0)("REFNO").ToString()
                            If refno <> "" Then
                                ' Both query values are re-encoded with obj1.Encode. For example,
                                ' with trantype "R" and refno "123", the link is the proceedurl
                                ' setting followed by "MobilePurchaseConfirmation1.aspx?Mob=",
                                ' then Encode("R"), then "&qparam=", then Encode("123").
                                Link = ConfigurationManager.AppSettings("proceedurl") + "MobilePurchaseConfirmation1.aspx?Mob=" + obj1.Encode(trantype) + "&qparam=" + obj1.Encode(refno)
                                ' Desci decodes to "~"-separated text whose second part is used as
                                ' the bank name. "X~Some Bank" gives bnkname "Some Bank", while
                                ' text without "~" splits into one element and leaves bnkname
                                ' empty.
                                Dim DesciSPLIT As String() = obj1.Decode(Desci).Split("~")
                                Dim bnkname As String = ""
                                If (DesciSPLIT.Length > 1) Then
                                    bnkname = DesciSPLIT(1)
                                End If
                                ' The mail call receives the decoded fund, account, OTP, type and
                                ' PAN together with the link, bank name and reference number built
                                ' above.
                                transDB = obj.SentpurchasemailRed(obj1.Decode(i_Fund), obj1.Decode(i_Acno), Link, obj1.Decode(Otp), obj1.Decode(trtype), bnkname, refno, obj1.Decode(PanNo))
                            End If
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The success row reuses the request's KMR_Slno with flag "Y". Unlike
                            ' the failure paths, success is not passed to WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            ' WriteLog receives the new response row's KMR_Slno, the JSON, the
                            ' current time, the method name and the request string.
                            ' CDate(DateTime.Now.ToString) converts through culture-formatted
                            ' text, so the logged time holds only what that text format keeps.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, CDate(DateTime.Now.ToString), methodname, responsestring)
                            Return response
                        End If

                    Else

                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        ' A result without a second table is still serialized whole, so the caller
                        ' sees whatever error columns its first table carries.
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, CDate(DateTime.Now.ToString), methodname, responsestring)
                        Return response

                    End If

                Else
                    ' The validation DataSet itself is serialized here, so the caller receives its
                    ' Error_Code and Error_Message instead of a transaction result.
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(o))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, CDate(DateTime.Now.ToString), methodname, responsestring)
                    Return response
                End If

            End If
        Catch ex As Exception

            serialize = New JavaScriptSerializer
            ' Any exception in the steps above becomes an Errorcode.Code0115 result carrying the
            ' exception's message, built by GetErrorcode and serialized like a normal DataSet.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' If the exception came before dsreq was assigned in this call, reading its first
                ' row throws here and control passes to the empty Catch.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, CDate(DateTime.Now.ToString), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function
    ''' <summary>
    ''' Decodes the date, fund, type, folio and PAN, then passes them to obj.GetTransactionDetails.
    ''' Unlike the save operation, it sends no mail and only returns the JSON form of the lookup
    ''' result.
    ''' </summary>
    Public Function GetTransactionDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal iTranDate As String, ByVal Fund As String, ByVal TransactionType As String, ByVal Folio As String, ByVal Pan As String) As String Implements ISmartService.GetTransactionDetails
        Try
            Dim respStatus As String
            Dim reqstatus As String()

            ' The values follow the order of the names listed in respStatus on the next line.
            reqstatus = {Adminusername, Adminpassword, IMEI, OS, APKVer, iTranDate, Fund, TransactionType, Folio, Pan}
            respStatus = "Adminusername, Adminpassword, IMEI, OS, APKVer, iTranDate, Fund, TransactionType, Folio, Pan"
            methodname = "GetTransactionDetails"

            responsestring = Preparereqrespstring(methodname, reqstatus, respStatus)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            ' The connection string is decoded from pass under the "KBCONSTR" label through
            ' TamperProofStringDecode.
            Dim constr As String = TamperProofStringDecode(pass, "KBCONSTR")

            If responsestring <> "" Then
                Dim o As DataSet
                Dim fund_des As String
                Dim trantype As String
                Dim folio_no As String
                Dim pan_no As String


                o = Checkvalidadmin_imei(reqstatus, respStatus)


                ' Uses the same rule as the save operation: Error_Code "500" with the message
                ' "Sucess" in the first row.
                If o.Tables(0).Rows(0)("Error_Code").ToString = "500" And o.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    fund_des = obj1.Decode(Fund)
                    trantype = obj1.Decode(TransactionType)

                    folio_no = obj1.Decode(Folio)
                    pan_no = obj1.Decode(Pan)

                    ' Only the transaction date is decoded inline. The other four filters were
                    ' decoded into locals just above.
                    encDataset = obj.GetTransactionDetails(obj1.Decode(iTranDate), fund_des, trantype, folio_no, pan_no)

                    ' A lookup result needs at least two tables to count as success. Error_Code in
                    ' the first table's first row then decides between flag "Y" and flag "N".
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then

                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' A successful lookup is logged with flag "Y" and, as in the save
                            ' operation, is not passed to WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then

                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, CDate(DateTime.Now.ToString), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, CDate(DateTime.Now.ToString), methodname, responsestring)
                        Return response

                    End If
                Else
                    serialize = New JavaScriptSerializer
                    ' Returns the credential or device check result unchanged, logged as a failed
                    ' response.
                    response = serialize.Serialize(ToDictionary(o))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, CDate(DateTime.Now.ToString), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' Exceptions here map to the same Code0115 result as in the save operation, so callers
            ' see one error shape for both operations.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, CDate(DateTime.Now.ToString), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

End Class
