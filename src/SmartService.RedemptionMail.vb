Imports System.ServiceModel.Activation
Imports System.Text
Imports System.Configuration
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' Takes every argument in encoded form and checks the admin login and device. It then saves a
    ''' switch, redemption or purchase according to the decoded trtype. For some switches it also
    ''' sends a mail with a confirmation link, and it answers with the saved dataset or the error
    ''' dataset serialized to JSON.
    ''' </summary>
    Public Function SentpurchasemailRed(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, i_Fund As String, i_Scheme As String, i_Plan As String, i_Option As String, i_Acno As String, i_RedFlg As String, i_UntAmtFlg As String, i_UntAmtValue As String, i_Userid As String, i_Tpin As String, i_Mstatus As String, i_oldihno As String, i_InvDistFlag As String, i_Tfund As String, i_Tscheme As String, i_Tplan As String, i_Toption As String, i_Tacno As String, i_Agent As String, i_Mapinid As String, i_entby As String, ARNCode As String, EUINFlag As String, Subbroker As String, SubbrokerArn As String, EuinCode As String, EuinValid As String, o_ErrNo As String, Otp As String, trtype As String, PanNo As String, Desci As String, IMEINO As String, Bankid As String, nom1 As String, nom2 As String, nom3 As String, nomper1 As String, nomper2 As String, nomper3 As String, upiid As String, paymenttype As String, sipfrequency As String, sipstartdt As String, sipenddt As String, sipamount As String, guardianname As String, guardianpan As String, InvestorName As String, InvestorDob As String, Mobile As String, Email As String, Scheduleddt As String, CustomFund As String, ModuleName As String, paymode As String, comboswitch As String, ria_code As String, joint1name As String, joint1pan As String, joint2name As String, joint2pan As String, smart_flag As String, joint1dob As String, joint2dob As String, pennydrop_flag As String, pennydrop_reason As String, pennydrop_ihno As String, noofinstallments As String) As String Implements ISmartService.SentpurchasemailRed
        Try
            Dim ParamList1 As String
            Dim Params1() As String
            ' Only the values named in ParamList1 are logged and checked; the nominee, UPI,
            ' payment type, SIP, investor name and investor date of birth arguments are not in
            ' this array, though the purchase call below still uses them.
            Params1 = {Adminusername, Adminpassword, IMEI, OS, APKVer, i_Fund, i_Scheme, i_Plan, i_Option, i_Acno, i_RedFlg, i_UntAmtFlg, i_UntAmtValue, i_Userid, i_Tpin, i_Mstatus, i_oldihno, i_InvDistFlag, i_Tfund, i_Tscheme, i_Tplan, i_Toption, i_Tacno, i_Agent, i_Mapinid, i_entby, ARNCode, EUINFlag, Subbroker, SubbrokerArn, EuinCode, EuinValid, o_ErrNo, Otp, trtype, PanNo, Desci, IMEINO, Bankid, guardianname, guardianpan, Mobile, Email, Scheduleddt, CustomFund, ModuleName, paymode, comboswitch, ria_code, joint1name, joint1pan, joint2name, joint2pan, smart_flag, joint1dob, joint2dob, pennydrop_flag, pennydrop_reason, pennydrop_ihno, noofinstallments}
            ' Each name here must stay at the same position as its value in Params1, since the two
            ' are paired when the request string is built.
            ParamList1 = "Adminusername, Adminpassword, IMEI, OS, APKVer, i_Fund, i_Scheme, i_Plan, i_Option, i_Acno, i_RedFlg, i_UntAmtFlg, i_UntAmtValue, i_Userid, i_Tpin, i_Mstatus, i_oldihno, i_InvDistFlag, i_Tfund, i_Tscheme, i_Tplan, i_Toption, i_Tacno, i_Agent, i_Mapinid, i_entby, ARNCode, EUINFlag, Subbroker, SubbrokerArn, EuinCode, EuinValid, o_ErrNo, Otp, trtype, PanNo, Desci, IMEINO, Bankid, guardianname, guardianpan, Mobile, Email, Scheduleddt, CustomFund, ModuleName, paymode, comboswitch, ria_code, joint1name, joint1pan, joint2name, joint2pan, smart_flag, joint1dob, joint2dob, pennydrop_flag ,pennydrop_reason ,pennydrop_ihno, noofinstallments"
            ' methodname is shared with the WriteLog calls below, so it must be set before any of
            ' them run.
            methodname = "SentpurchasemailRed"
            responsestring = Preparereqrespstring(methodname, Params1, ParamList1)
            ' The request is logged with flag "Y" before validation, so every later reply row can
            ' point back to this row's KMR_Slno.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            Dim dcheck As DataSet
            Dim iRet As String
            Dim Ttype As Object
            Dim noValue As String
            ' When the request string is empty no branch runs and the function ends without a
            ' Return, so the caller receives Nothing rather than JSON.
            If responsestring <> "" Then
                ' The admin, device and version values are passed still encoded, exactly as
                ' received.
                dcheck = Checkvalidadmin_imei(Params1, ParamList1)

                ' Both the code "500" and the message text "Sucess" must match exactly; any other
                ' result is sent back as the reply from the Else branch at the end.
                If dcheck.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dcheck.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then

                    ' The profile lookup runs on a new SmartService instance with the arguments as
                    ' received, before anything is decoded.
                    iRet = New SmartService().GetProfile(Adminusername, Adminpassword, IMEI, OS, APKVer, i_Fund, i_Acno)

                    Dim Module_name As String
                    ' For the WEBILE and BNPDIT modules, Bankid is URL-decoded after being
                    ' decoded. Any other module gets only the decode. The purchase call later
                    ' passes this Bankid without decoding it again.
                    Module_name = obj1.Decode(ModuleName)
                    If Module_name.ToUpper() = "WEBILE" Then
                        Bankid = System.Web.HttpUtility.UrlDecode(obj1.Decode(Bankid))
                    ElseIf Module_name.ToUpper() = "BNPDIT" Then
                        Bankid = System.Web.HttpUtility.UrlDecode(obj1.Decode(Bankid))
                    Else
                        Bankid = obj1.Decode(Bankid)
                    End If

                    ' Ttype holds the decoded trtype and picks the save call. A value other than
                    ' S, R or P matches no case, and the checks below then read whatever
                    ' encDataset already holds.
                    Ttype = obj1.Decode(trtype)
                    Dim ReturnStr As String = ""
                    Select Case Ttype

                        Case "S"
                            encDataset = obj.Savetransaction_Swt(obj1.Decode(i_Fund), obj1.Decode(i_Scheme), obj1.Decode(i_Plan), obj1.Decode(i_Option), obj1.Decode(i_Acno), obj1.Decode(i_RedFlg), obj1.Decode(i_UntAmtFlg), obj1.Decode(i_UntAmtValue), obj1.Decode(i_Userid), obj1.Decode(i_Tpin), obj1.Decode(i_Mstatus), "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", obj1.Decode(i_oldihno), obj1.Decode(i_InvDistFlag), obj1.Decode(i_Tfund), obj1.Decode(i_Tscheme), obj1.Decode(i_Tplan), obj1.Decode(i_Toption), obj1.Decode(i_Tacno), obj1.Decode(i_Agent), obj1.Decode(i_Mapinid), obj1.Decode(i_entby), obj1.Decode(ARNCode), obj1.Decode(EUINFlag), obj1.Decode(Subbroker), obj1.Decode(SubbrokerArn), obj1.Decode(EuinCode), obj1.Decode(EuinValid), obj1.Decode(o_ErrNo), obj1.Decode(IMEINO), obj1.Decode(Scheduleddt), obj1.Decode(CustomFund))
                            ' Switches and redemptions return their reference as REFNO in the
                            ' first row of the second table; this needs at least one row there.
                            If encDataset.Tables.Count > 1 Then ReturnStr = encDataset.Tables(1).Rows(0)("REFNO").ToString()
                        Case "R"
                            ' Redemption fills many slots with empty strings and puts the decoded
                            ' IMEINO among them, so argument order matters when this call changes.
                            encDataset = obj.Savetransaction_red(obj1.Decode(i_Fund), obj1.Decode(i_Scheme), obj1.Decode(i_Plan), obj1.Decode(i_Option), obj1.Decode(i_Acno), obj1.Decode(i_RedFlg), obj1.Decode(i_UntAmtFlg), obj1.Decode(i_UntAmtValue), obj1.Decode(i_Userid), obj1.Decode(i_Tpin), obj1.Decode(i_Mstatus), "", "", "", "", "", obj1.Decode(IMEINO), "", "", "", "", "", "", "", "", "", "", obj1.Decode(i_oldihno), obj1.Decode(i_InvDistFlag), obj1.Decode(o_ErrNo), obj1.Decode(Scheduleddt), obj1.Decode(CustomFund))
                            If encDataset.Tables.Count > 1 Then ReturnStr = encDataset.Tables(1).Rows(0)("REFNO").ToString()
                        Case "P"
                            ' Purchase passes ARNCode and PanNo twice each and takes ID from the
                            ' second table as its reference instead of REFNO.
                            encDataset = obj.KTrack_Mob_PurSaveTempTran_New(obj1.Decode(i_Fund), obj1.Decode(i_Scheme), obj1.Decode(i_Plan), obj1.Decode(i_Option), obj1.Decode(i_Acno), obj1.Decode(i_RedFlg), obj1.Decode(i_UntAmtFlg), obj1.Decode(i_UntAmtValue), obj1.Decode(i_Userid), obj1.Decode(i_InvDistFlag), obj1.Decode(i_Tfund), obj1.Decode(i_Tscheme), obj1.Decode(i_Tplan), obj1.Decode(i_Toption), obj1.Decode(i_Tacno), obj1.Decode(i_Agent), obj1.Decode(i_Mapinid), obj1.Decode(ARNCode), obj1.Decode(EUINFlag), obj1.Decode(Subbroker), obj1.Decode(SubbrokerArn), obj1.Decode(EuinCode), obj1.Decode(EuinValid), obj1.Decode(Otp), obj1.Decode(trtype), obj1.Decode(PanNo), obj1.Decode(paymenttype), obj1.Decode(ARNCode), obj1.Decode(Desci), (Bankid), obj1.Decode(noValue), obj1.Decode(PanNo), obj1.Decode(IMEINO), obj1.Decode(nom1), obj1.Decode(nom2), obj1.Decode(nom3), obj1.Decode(nomper1), obj1.Decode(nomper2), obj1.Decode(nomper3), obj1.Decode(upiid), obj1.Decode(sipfrequency), obj1.Decode(sipstartdt), obj1.Decode(sipenddt), obj1.Decode(sipamount), obj1.Decode(guardianname), obj1.Decode(guardianpan), obj1.Decode(InvestorName), obj1.Decode(InvestorDob), obj1.Decode(Mobile), obj1.Decode(Email), obj1.Decode(Scheduleddt), obj1.Decode(CustomFund), obj1.Decode(paymode), obj1.Decode(comboswitch), obj1.Decode(ria_code), obj1.Decode(joint1name), obj1.Decode(joint1pan), obj1.Decode(joint2name), obj1.Decode(joint2pan), obj1.Decode(smart_flag), obj1.Decode(joint1dob), obj1.Decode(joint2dob), obj1.Decode(pennydrop_flag), obj1.Decode(pennydrop_reason), obj1.Decode(pennydrop_ihno), obj1.Decode(noofinstallments))
                            If encDataset.Tables.Count > 1 Then ReturnStr = encDataset.Tables(1).Rows(0)("ID").ToString()
                    End Select
                    ' Desci is decoded and split on "~", and its second part picks the mail route.
                    ' For example, "x~A" gives Funtds "A", while a value without "~" leaves Funtds
                    ' empty and skips the mail.
                    Dim arrUserData As String() = obj1.Decode(Desci).Split("~")
                    Dim Funtds As String = ""
                    If arrUserData.Length > 1 Then
                        Funtds = arrUserData(1)
                    End If
                    ' As with the other service methods, a result with fewer than two tables goes
                    ' to the failure branch below.
                    If encDataset.Tables.Count > 1 Then
                        Dim formid As String
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then

                            ' Mail is sent only for switches whose Funtds is A, W, G or M,
                            ' compared without case. Redemptions and purchases go straight to the
                            ' reply.
                            If Ttype = "S" And (Funtds.ToUpper() = "A" Or Funtds.ToUpper() = "W" Or Funtds.ToUpper() = "G" Or Funtds.ToUpper() = "M") Then
                                If Funtds.ToUpper() = "M" Then
                                    ' Route M builds its link from the ProceedUrl_taltevia
                                    ' setting. The type and reference are re-encoded, while
                                    ' i_InvDistFlag is appended as received.
                                    formid = ConfigurationManager.AppSettings("ProceedUrl_taltevia") + "?Mob=" + obj1.Encode(Ttype) + "&qparam=" + obj1.Encode(ReturnStr) + "&InvDistFlag=" + i_InvDistFlag
                                ElseIf Funtds.ToUpper() = "A" Or Funtds.ToUpper() = "W" Or Funtds.ToUpper() = "G" Then
                                    ' Routes A, W and G append the confirmation page name to the
                                    ' proceedurl setting and use the same query fields as route M.
                                    formid = ConfigurationSettings.AppSettings("proceedurl") + "MobilePurchaseConfirmation1.aspx?Mob=" + obj1.Encode(Ttype) + "&qparam=" + obj1.Encode(ReturnStr) + "&InvDistFlag=" + i_InvDistFlag
                                End If

                                ' A new OTP is made only when the decoded distributor flag is A,
                                ' the decoded OS is iOS and no OTP was supplied. Otherwise the
                                ' supplied OTP is decoded and used.
                                If obj1.Decode(i_InvDistFlag).ToString().ToUpper = "A" And obj1.Decode(OS).ToString().ToUpper() = "IOS" And obj1.Decode(Otp).ToString() = "" Then
                                    ' The array bound 3 gives four bytes, which is the size
                                    ' BitConverter.ToUInt32 reads.
                                    Dim otpBytes(3) As Byte
                                    Using rng As New System.Security.Cryptography.RNGCryptoServiceProvider()
                                        rng.GetBytes(otpBytes)
                                    End Using
                                    ' The random UInt32 is reduced mod 98999 and shifted by 1000,
                                    ' giving a value from 1000 to 99998. For example, 100000 mod
                                    ' 98999 is 1001, which gives an OTP of 2001.
                                    Otp = CStr(1000 + CInt(BitConverter.ToUInt32(otpBytes, 0) Mod 98999UI))
                                Else
                                    Otp = obj1.Decode(Otp)
                                End If

                                Dim dsMail As DataSet
                                ' The mail call receives the saved dataset with the link, OTP,
                                ' route and reference, plus the decoded fund, account, PAN, entry
                                ' user, custom fund and OS.
                                dsMail = obj.SentpurchasemailRed_distributor(encDataset, obj1.Decode(i_Fund), obj1.Decode(i_Acno), formid, Otp, obj1.Decode(trtype), Funtds, ReturnStr, obj1.Decode(PanNo), obj1.Decode(i_entby), obj1.Decode(CustomFund), obj1.Decode(OS))
                            End If

                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' On success the reply text itself is stored with flag "Y" and no log
                            ' file entry is written. The failure paths instead store the request
                            ' string.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        End If

                        ' A non-zero Error_Code is returned to the caller as is. The reply is
                        ' recorded with flag "N" and also written to the log file.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If

                    Else
                        ' A result with fewer than two tables is serialized and returned as the
                        ' reply, with the same logging as the error-code path.
                        serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                        Return response

                    End If
                Else
                    ' A failed admin or device check returns the check dataset itself, not a
                    ' transaction result.
                    serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dcheck))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                    Return response

                End If
            End If
        Catch ex As Exception
            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
            ' Any exception is answered as error 115 carrying the exception text.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' Logging is wrapped separately, because it reads dsreq and can fail on its own if the
            ' request row was never written.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

End Class
