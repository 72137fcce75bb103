Imports System.ServiceModel.Activation
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Configuration
Imports System.Security.Cryptography
Imports System.Data
Imports System.Web.Services
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports Microsoft.Reporting.WebForms
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json
Partial Public Class SmartService
    Implements ISmartService

#Region "Declaration"

    ''' <summary>
    ''' Mobile fund-transaction service endpoints that check the caller, call the backend, turn the
    ''' resulting DataSet into a JSON string and log each request and response. Both public
    ''' functions follow the same order: pack the arguments into parallel values and keys, build a
    ''' request string, log it as "REQ", check the admin credentials and IMEI, then call the backend
    ''' and log the outcome as "RES" with flag "Y" or "N". PurchaseSaveAllTransaction first calls
    ''' GetProfile on a new instance, then saves a switch, redemption or purchase by type, builds a
    ''' confirmation link and sends a mail. The declared fields hold per-call state that each
    ''' function overwrites at its start, so each call relies on them being set again before use.
    ''' </summary>
    Private responsestring, methodname, response As String
    ''' <summary>
    ''' Recreated before every Serialize call; it serializes the dictionary that ToDictionary builds
    ''' from a DataSet.
    ''' </summary>
    Private serialize As JavaScriptSerializer


#End Region


    ''' <summary>
    ''' Saves one transaction of the type given in trtype and returns the backend result, or the
    ''' validation or exception error, as JSON.
    ''' </summary>
    Function PurchaseSaveAllTransaction(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, i_Fund As String, i_Scheme As String, i_Plan As String, i_Option As String, i_Acno As String, i_RedFlg As String, i_UntAmtFlg As String, i_UntAmtValue As String, i_Userid As String, i_Tpin As String, i_Mstatus As String, i_oldihno As String, i_InvDistFlag As String, i_Tfund As String, i_Tscheme As String, i_Tplan As String, i_Toption As String, i_Tacno As String, i_Agent As String, i_Mapinid As String, i_entby As String, ARNCode As String, EUINFlag As String, Subbroker As String, SubbrokerArn As String, EuinCode As String, EuinValid As String, o_ErrNo As String, Otp As String, trtype As String, PanNo As String, Desci As String, IMEINO As String, Bankid As String, Scheduleddt As String, CustomFund As String) As String Implements ISmartService.PurchaseSaveAllTransaction
        Try
            Dim TransId As String
            Dim dschk As DataSet
            Dim Referncid As String
            Dim dsmail As DataSet
            Dim token As String
            Dim type As Object
            ' The order here must match the order of names in keys, since both go together to
            ' Preparereqrespstring and Checkvalidadmin_imei.
            Dim values As String() = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, i_Fund, i_Scheme, i_Plan, i_Option, i_Acno, i_RedFlg, i_UntAmtFlg, i_UntAmtValue, i_Userid, i_Tpin, i_Mstatus, i_oldihno, i_InvDistFlag, i_Tfund, _
                                                   i_Tscheme, i_Tplan, i_Toption, i_Tacno, i_Agent, i_Mapinid, i_entby, ARNCode, EUINFlag, Subbroker, SubbrokerArn, EuinCode, EuinValid, o_ErrNo, Otp, trtype, PanNo, Desci, IMEINO, Bankid, Scheduleddt, CustomFund}
            ' Names are comma-separated with uneven spacing, so any parsing of this list must
            ' tolerate spaces around the commas.
            Dim keys As String = "Adminusername, Adminpassword,IMEI, OS, APKVer,i_Fund, i_Scheme, i_Plan, i_Option, i_Acno, i_RedFlg," & _
                                                                                "i_UntAmtFlg, i_UntAmtValue, i_Userid, i_Tpin, i_Mstatus," & _
                                                                                "i_oldihno, i_InvDistFlag, i_Tfund," & _
                                                                                "i_Tscheme, i_Tplan, i_Toption, i_Tacno, i_Agent, i_Mapinid," & _
                                                                                "i_entby, ARNCode, EUINFlag, Subbroker, SubbrokerArn, EuinCode," & _
                                                                                "EuinValid, o_ErrNo, Otp, trtype, PanNo, Desci, IMEINO, Bankid, Scheduleddt, CustomFund"
            ' Set before the request string is built so that the log entries and WriteLog carry
            ' this method's name.
            methodname = "PurchaseSaveAllTransaction"

            responsestring = Preparereqrespstring(methodname, values, keys)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            ' If the request string comes back empty, none of the branches run and the function
            ' ends without an explicit Return, so it returns Nothing.
            If responsestring <> "" Then
                dschk = Checkvalidadmin_imei(values, keys)
                ' Validation passes only when Error_Code is exactly "500" and Error_Message is
                ' exactly "Sucess", as spelled; And evaluates both sides, so row 0 must hold both
                ' columns.
                If dschk.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And dschk.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' Runs on a separate instance, which has its own copies of the fields declared
                    ' here, so this method's methodname and responsestring keep their values.
                    token = New SmartService().GetProfile(Adminusername, Adminpassword, IMEI, OS, APKVer, i_Fund, i_Acno)

                    Dim otppre As String
                    ' Each incoming argument is passed through obj1.Decode before use; trtype
                    ' selects the save path below.
                    type = obj1.Decode(trtype)
                    TransId = ""
                    ' Only "S", "R" and "P" are handled; for any other value no save call is made
                    ' here and TransId stays empty.
                    If type = "S" Then
                        encDataset = obj.Savetransaction_Swt(obj1.Decode(i_Fund), obj1.Decode(i_Scheme), obj1.Decode(i_Plan), obj1.Decode(i_Option), obj1.Decode(i_Acno), obj1.Decode(i_RedFlg), obj1.Decode(i_UntAmtFlg), obj1.Decode(i_UntAmtValue), obj1.Decode(i_Userid), obj1.Decode(i_Tpin), obj1.Decode(i_Mstatus), "", "", "", "", "", "", "",
                                                "", "", "", "", "", "", "", "", "", obj1.Decode(i_oldihno), obj1.Decode(i_InvDistFlag), obj1.Decode(i_Tfund), obj1.Decode(i_Tscheme), obj1.Decode(i_Tplan), obj1.Decode(i_Toption), obj1.Decode(i_Tacno), obj1.Decode(i_Agent),
                                                obj1.Decode(i_Mapinid), obj1.Decode(i_entby), obj1.Decode(ARNCode), obj1.Decode(EUINFlag), obj1.Decode(Subbroker), obj1.Decode(SubbrokerArn), obj1.Decode(EuinCode), obj1.Decode(EuinValid),
                                                obj1.Decode(o_ErrNo), obj1.Decode(IMEINO), obj1.Decode(Scheduleddt), obj1.Decode(CustomFund))
                        ' Switch and redemption results carry the reference in table 1 as REFNO,
                        ' so table 1 must have at least one row.
                        TransId = encDataset.Tables(1).Rows(0).Item("REFNO").ToString
                    ElseIf type = "R" Then
                        ' Redemption takes no target-scheme fields, and IMEINO goes in a different
                        ' position than in the switch call.
                        encDataset = obj.Savetransaction_red(obj1.Decode(i_Fund), obj1.Decode(i_Scheme), obj1.Decode(i_Plan), obj1.Decode(i_Option), obj1.Decode(i_Acno), obj1.Decode(i_RedFlg), obj1.Decode(i_UntAmtFlg), obj1.Decode(i_UntAmtValue), obj1.Decode(i_Userid), obj1.Decode(i_Tpin), obj1.Decode(i_Mstatus), "", "", "", "", "", obj1.Decode(IMEINO), "",
                                                "", "", "", "", "", "", "", "", "", obj1.Decode(i_oldihno), obj1.Decode(i_InvDistFlag), obj1.Decode(o_ErrNo), obj1.Decode(Scheduleddt), obj1.Decode(CustomFund))
                        TransId = encDataset.Tables(1).Rows(0).Item("REFNO").ToString
                    ElseIf type = "P" Then
                        ' Purchase passes the literal "DCB" and sends ARNCode and PanNo twice, in
                        ' the positions the backend procedure expects.
                        encDataset = obj.KTrack_Mob_PurSaveTempTran(obj1.Decode(i_Fund), obj1.Decode(i_Scheme), obj1.Decode(i_Plan), obj1.Decode(i_Option), obj1.Decode(i_Acno), obj1.Decode(i_RedFlg), obj1.Decode(i_UntAmtFlg), obj1.Decode(i_UntAmtValue), obj1.Decode(i_Userid), obj1.Decode(i_InvDistFlag), obj1.Decode(i_Tfund), obj1.Decode(i_Tscheme), obj1.Decode(i_Tplan), obj1.Decode(i_Toption), obj1.Decode(i_Tacno), obj1.Decode(i_Agent),
                                                obj1.Decode(i_Mapinid), obj1.Decode(ARNCode), obj1.Decode(EUINFlag), obj1.Decode(Subbroker), obj1.Decode(SubbrokerArn), obj1.Decode(EuinCode), obj1.Decode(EuinValid), obj1.Decode(Otp), obj1.Decode(trtype), obj1.Decode(PanNo), "DCB", obj1.Decode(ARNCode), obj1.Decode(Desci), obj1.Decode(Bankid), obj1.Decode(Referncid), obj1.Decode(PanNo), obj1.Decode(IMEINO))


                        ' Purchase results name the key column ID instead of REFNO.
                        TransId = encDataset.Tables(1).Rows(0).Item("ID").ToString
                    End If
                    ' The confirmation link is the configured "proceedurl" base plus the page
                    ' name, with the type and TransId each encoded again for the query string.
                    otppre = ConfigurationManager.AppSettings("proceedurl") + "MobilePurchaseConfirmation1.aspx?Mob=" + obj1.Encode(type) + "&qparam=" + obj1.Encode(TransId)
                    ' The decoded description is split on "~" and only the second part is kept;
                    ' for example, "X~Y~Z" gives "Y", while "X" alone gives an empty string.
                    Dim Desarr() As String = obj1.Decode(Desci).Split("~")
                    Dim strdes As String = ""
                    If Desarr.Length > 1 Then
                        strdes = Desarr(1)
                    End If


                    ' The mail call runs for every handled type before the save result is checked,
                    ' so it is sent even when the save reports an error.
                    dsmail = obj.SentpurchasemailRed(obj1.Decode(i_Fund), obj1.Decode(i_Acno), otppre, obj1.Decode(Otp), obj1.Decode(trtype), strdes, TransId, obj1.Decode(PanNo))
                    ' A single-table result is treated as a failure and serialized as is, with the
                    ' "N" flag.
                    If encDataset.Tables.Count > 1 Then
                        ' Error_Code "0" means success. This branch logs the response with "Y"
                        ' and, unlike the error branches, does not call WriteLog.
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))

                            ' KMR_Slno from the request log row ties this response entry to its
                            ' "REQ" entry.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")

                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))

                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")

                            ' WriteLog takes the slot number from the response log row, not the
                            ' request row.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)

                            Return response
                        End If

                    Else
                        ' Used when the backend result has one table or fewer.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))

                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")

                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)

                        Return response
                    End If
                Else

                    ' Validation failed, so the validation DataSet itself becomes the JSON reply
                    ' to the caller.
                    serialize = New JavaScriptSerializer()

                    response = serialize.Serialize(ToDictionary(dschk))

                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")


                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)

                    Return response
                End If
            End If
        Catch ex As Exception

            ' Any exception in the steps above, including a missing table, row or column, ends
            ' here.
            serialize = New JavaScriptSerializer()

            ' The reply is built from error code Code0115 and the exception message.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))

            ' The log write is wrapped so that a failure here, such as dsreq never being set, does
            ' not stop the error reply.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try

            ' Uses whatever respDataset holds at this point, since the inner Try may have left it
            ' unchanged.
            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)

            Return response
        End Try

    End Function
#Region "Get Profile DB"
    ''' <summary>
    ''' Returns the profile DataSet for a fund and account as JSON, following the same check and
    ''' logging steps as the transaction method.
    ''' </summary>
    Function GetProfile(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, Acno As String) As String Implements ISmartService.GetProfile
        Try

            Dim dschk As DataSet

            ' Fund and Acno stay encoded in this array; only the backend call below decodes them.
            Dim values As String() = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno}
            Dim keys As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno"
            methodname = "GetProfile"

            responsestring = Preparereqrespstring(methodname, values, keys)
            ' The request is logged before validation, so rejected calls also leave a "REQ" entry.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                dschk = Checkvalidadmin_imei(values, keys)
                ' Same rule as the transaction method: exactly "500" and "Sucess".
                If dschk.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And dschk.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' Only Fund and Acno go to the backend; the admin and device values serve only
                    ' for validation.
                    encDataset = obj.GetProfile(obj1.Decode(Fund), obj1.Decode(Acno))

                    ' A profile result must have more than one table to be treated as a normal
                    ' reply.
                    If encDataset.Tables.Count > 1 Then
                        ' EncryptionFlag is read from row 0 of table 0 before the error code is
                        ' checked, so that column must exist even in error results.
                        flag = encDataset.Tables(0).Rows(0).Item("EncryptionFlag").ToString
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then

                            serialize = New JavaScriptSerializer()

                            response = serialize.Serialize(ToDictionary(encDataset))

                            ' Success is logged with "Y".
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")

                            ' Unlike the transaction method, the success path here also calls
                            ' WriteLog.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)

                            Return response

                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then

                            ' Any non-zero Error_Code still returns the backend DataSet, logged
                            ' with "N".
                            serialize = New JavaScriptSerializer()

                            response = serialize.Serialize(ToDictionary(encDataset))

                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")


                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)

                            Return response
                        End If
                    Else

                        ' A result of one table or fewer is returned as is, without reading
                        ' EncryptionFlag.
                        serialize = New JavaScriptSerializer()

                        response = serialize.Serialize(ToDictionary(encDataset))

                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")


                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)

                        Return response
                    End If


                Else

                    ' Validation failed, so the validation result is returned and the profile is
                    ' not fetched.
                    serialize = New JavaScriptSerializer()

                    response = serialize.Serialize(ToDictionary(dschk))

                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")


                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)

                    Return response
                End If
            End If
        Catch ex As Exception
            ' Error handling mirrors the transaction method, with the same Code0115 reply.
            serialize = New JavaScriptSerializer()

            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))

            ' A logging failure is ignored so the error reply is still returned.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try


            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)

            Return response
        End Try

    End Function
#End Region

End Class
