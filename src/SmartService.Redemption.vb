Imports System
Imports System.Text
Imports System.Security.Cryptography
Imports System.Data
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports System.ServiceModel.Web

Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' Records a page visit through obj.SmartService_InsertPageLog and returns the result as JSON.
    ''' In this class part, Fundparam is passed to the log calls as it is, without obj1.Decode.
    ''' </summary>
    Public Function Pagelog(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Pagename As String, ByVal Userid As String, ByVal logDttime As String) As String Implements ISmartService.Pagelog
        Try
            Dim req() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Pagename, Userid, logDttime}
            Dim names As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Pagename, Userid, logDttime"
            methodname = "Pagelog"
            responsestring = Preparereqrespstring(methodname, req, names)
            ' The request row is written before validation, so rejected calls are logged too. Its
            ' KMR_Slno links the later response rows, but the page-log backend call does not
            ' receive it.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim val As DataSet = Checkvalidadmin_imei(req, names)
                If val.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And val.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' The decoded values go to the backend in the order fund, IMEI, OS, APK
                    ' version, user id and page name, which differs from the parameter order.
                    encDataset = obj.SmartService_InsertPageLog(obj1.Decode(Fund), obj1.Decode(IMEI), obj1.Decode(OS), obj1.Decode(APKVer), obj1.Decode(Userid), obj1.Decode(Pagename))
                    If encDataset.Tables.Count > 1 Then
                        ' flag is read from EncryptionFlag before Error_Code is checked. A reply
                        ' without that column throws here and ends in the Code0115 catch reply.
                        flag = encDataset.Tables(0).Rows(0).Item("EncryptionFlag").ToString
                        If (encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0") Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            ' Unlike the other methods here, the success path also calls WriteLog,
                            ' so successful page logs leave a WriteLog entry as well.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New System.Web.Script.Serialization.JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    'Method Failed due to incorrect admin authentication
                    serialize = New System.Web.Script.Serialization.JavaScriptSerializer
                    ' val, the validation DataSet, is returned to the client as it is, carrying
                    ' the check's own error code and message.
                    response = serialize.Serialize(ToDictionary(val))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New System.Web.Script.Serialization.JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Requests an OTP for a folio through obj.KTrack_GenerateOTP and returns the reply as JSON.
    ''' Logging, validation and the two-table success rule work as in Pagelog.
    ''' </summary>
    Public Function GenerateOTP(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Folio As String, ByVal OtpPin As String, ByVal MobileNo As String, ByVal TranType As String, ByVal pan As String, ByVal modulename As String, ByVal customfund As String) As String Implements ISmartService.GenerateOTP
        Try
            Dim req() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Folio, OtpPin, MobileNo, TranType, pan, modulename, customfund}
            Dim names As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Folio, OtpPin, MobileNo, TranType, pan, modulename, customfund"
            methodname = "GenerateOTP"

            responsestring = Preparereqrespstring(methodname, req, names)
            ' The request is logged before the admin check, so every OTP attempt with a non-empty
            ' request string leaves a "REQ" row.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim val As DataSet = Checkvalidadmin_imei(req, names)
                If val.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And val.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' A literal "400" is sent in the sixth position, between TranType and pan.
                    ' Unlike most calls here, no KMR_Slno from the request log is passed to this
                    ' backend method.
                    encDataset = obj.KTrack_GenerateOTP(obj1.Decode(Fund), obj1.Decode(Folio), obj1.Decode(OtpPin), obj1.Decode(MobileNo), obj1.Decode(TranType), "400", obj1.Decode(pan), obj1.Decode(modulename), obj1.Decode(customfund))
                    If encDataset.Tables.Count > 1 Then
                        ' EncryptionFlag is stored in the shared flag member before the status
                        ' check. Other code that reads flag sees the value from the latest call
                        ' that got this far.
                        flag = encDataset.Tables(0).Rows(0).Item("EncryptionFlag").ToString
                        If (encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0") Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            ' A successful OTP reply makes no WriteLog entry; only the "RES" row
                            ' flagged "Y" records it.
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New System.Web.Script.Serialization.JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    'Method Failed due to incorrect admin authentication
                    serialize = New System.Web.Script.Serialization.JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(val))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            'Method Failed due to an Exception
            serialize = New System.Web.Script.Serialization.JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))  'Method Failed due to an Exception 
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Saves a redemption transaction through obj.Savetransaction_red_NEW. When the save succeeds
    ''' and the distributor flag is A, W, G or M, it builds a proceed URL and a random number and
    ''' sends a distributor notification before serializing the reply.
    ''' </summary>
    Public Function Savetransaction_red(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal i_Fund As String, ByVal i_Scheme As String, ByVal i_Plan As String, ByVal i_Option As String, ByVal i_Acno As String, ByVal i_RedFlg As String, ByVal i_UntAmtFlg As String, ByVal i_UntAmtValue As String, ByVal i_Userid As String, ByVal i_Tpin As String, ByVal i_Mstatus As String, ByVal i_Fname As String, ByVal i_Mname As String, ByVal i_Lname As String, ByVal i_Cuttime As String, ByVal i_pangno As String, ByVal i_IP As String, ByVal i_bnkacname As String, ByVal i_bnkacno As String, ByVal i_bnkifsc As String, ByVal i_bnkacctype As String, ByVal i_bnkadd1 As String, ByVal i_bnkadd2 As String, ByVal i_bnkadd3 As String, ByVal i_bnkcity As String, ByVal i_bnkpin As String, ByVal i_micrcode As String, ByVal i_oldihno As String, ByVal i_InvDistFlag As String, ByVal o_ErrNo As String, ByVal i_multibankdet As String, ByVal ARNCode As String, ByVal InstaRedflag As String, ByVal Scheduleddt As String, ByVal CustomFund As String, ByVal ModuleName As String) As String Implements ISmartService.Savetransaction_red
        Dim countloop As Integer = 0
        Try
            ' The 41 encoded arguments are logged and validated in this order. Any change to the
            ' parameter list must be mirrored in names.
            Dim req() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, i_Fund, i_Scheme, i_Plan, i_Option, i_Acno, i_RedFlg, i_UntAmtFlg, i_UntAmtValue, i_Userid, i_Tpin, i_Mstatus, i_Fname, i_Mname, i_Lname, i_Cuttime, i_pangno, i_IP, i_bnkacname, i_bnkacno, i_bnkifsc, i_bnkacctype, i_bnkadd1, i_bnkadd2, i_bnkadd3, i_bnkcity, i_bnkpin, i_micrcode, i_oldihno, i_InvDistFlag, o_ErrNo, i_multibankdet, ARNCode, InstaRedflag, Scheduleddt, CustomFund, ModuleName}
            Dim names As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, i_Fund, i_Scheme, i_Plan, i_Option, i_Acno, i_RedFlg, i_UntAmtFlg, i_UntAmtValue, i_Userid, i_Tpin, i_Mstatus, i_Fname, i_Mname, i_Lname, i_Cuttime, i_pangno, i_IP, i_bnkacname, i_bnkacno, i_bnkifsc, i_bnkacctype, i_bnkadd1, i_bnkadd2, i_bnkadd3, i_bnkcity, i_bnkpin, i_micrcode, i_oldihno, i_InvDistFlag, o_ErrNo, i_multibankdet, ARNCode, InstaRedflag, Scheduleddt, CustomFund, ModuleName"
            methodname = "Savetransaction_red"
            responsestring = Preparereqrespstring(methodname, req, names)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim val As DataSet = Checkvalidadmin_imei(req, names)
                If val.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And val.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' The module name is compared after ToUpper, so any casing of the matching
                    ' name takes the URL-decoding branch.
                    Dim custmodulename As String = obj1.Decode(ModuleName)
                    If custmodulename.ToUpper() = "KARVYMFS" Then
                        ' For that module, the decoded multi-bank detail is also URL-decoded, so
                        ' for example "%2C" becomes ",". Because i_multibankdet is already decoded
                        ' here, the backend call below passes it without calling obj1.Decode
                        ' again.
                        i_multibankdet = System.Web.HttpUtility.UrlDecode(obj1.Decode(i_multibankdet))
                    Else
                        i_multibankdet = obj1.Decode(i_multibankdet)
                    End If
                    encDataset = obj.Savetransaction_red_NEW(obj1.Decode(i_Fund), obj1.Decode(i_Scheme), obj1.Decode(i_Plan), obj1.Decode(i_Option), obj1.Decode(i_Acno), obj1.Decode(i_RedFlg), obj1.Decode(i_UntAmtFlg), obj1.Decode(i_UntAmtValue), obj1.Decode(i_Userid), obj1.Decode(i_Tpin), obj1.Decode(i_Mstatus), obj1.Decode(i_Fname), obj1.Decode(i_Mname), obj1.Decode(i_Lname), obj1.Decode(i_Cuttime), obj1.Decode(i_pangno), obj1.Decode(i_IP), obj1.Decode(i_bnkacname), obj1.Decode(i_bnkacno), obj1.Decode(i_bnkifsc), obj1.Decode(i_bnkacctype), obj1.Decode(i_bnkadd1), obj1.Decode(i_bnkadd2), obj1.Decode(i_bnkadd3), obj1.Decode(i_bnkcity), obj1.Decode(i_bnkpin), obj1.Decode(i_micrcode), obj1.Decode(i_oldihno), obj1.Decode(i_InvDistFlag), obj1.Decode(o_ErrNo), i_multibankdet, obj1.Decode(ARNCode), obj1.Decode(InstaRedflag), obj1.Decode(Scheduleddt), obj1.Decode(CustomFund))
                    Dim brokerage As String = ""
                    Dim proceedurl As String = ""
                    ' This first check only drives the notification work. The reply is built by
                    ' the second, identical check below, so an exception during notification
                    ' replaces the whole reply with a Code0115 error even after the backend has
                    ' returned Error_Code "0".
                    If encDataset.Tables.Count > 1 Then
                        If (encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0") Then
                            ' brokerage is taken from the ID column of row 0 in the second table
                            ' and later passed to the notification call.
                            brokerage = encDataset.Tables(1).Rows(0).Item("ID").ToString
                            Dim InvDistflag As String = obj1.Decode(i_InvDistFlag)
                            Dim randomno As String
                            ' Four random bytes are read as a UInt32. Taking it Mod 98999 and
                            ' adding 1000 gives a value from 1000 to 99998; for example, 100000
                            ' Mod 98999 = 1001, and 1001 + 1000 = 2001. The result can therefore
                            ' be four or five digits.
                            Using rng As New RNGCryptoServiceProvider()
                                Dim randombytes(3) As Byte
                                rng.GetBytes(randombytes)
                                randomno = CStr(1000 + CInt(BitConverter.ToUInt32(randombytes, 0) Mod 98999UI))
                            End Using
                            Dim trtype As String = ""
                            ' trtype stays "" when the second table has no trtype column. If the
                            ' column exists but holds DBNull, CStr throws and the catch reply
                            ' follows.
                            If encDataset.Tables(1).Columns.Contains("trtype") Then
                                trtype = CStr(encDataset.Tables(1).Rows(0)("trtype"))
                            End If
                            ' Only flags A, W, G or M, in any case, build a proceed URL and call
                            ' SentpurchasemailRed_distributor. Any other value skips both steps,
                            ' and proceedurl stays "".
                            If InvDistflag.ToUpper() = "A" Or InvDistflag.ToUpper() = "W" Or InvDistflag.ToUpper() = "G" Or InvDistflag.ToUpper() = "M" Then
                                ' When the decoded CustomFund equals "117", the base URL comes
                                ' from the "ProceedUrl_taltevia" setting and the upper-cased flag
                                ' is appended encoded. Otherwise the "proceedurl" setting plus a
                                ' fixed page name is used, with no flag. In both cases Mob is
                                ' empty and qparam is the encoded refno.
                                If obj1.Decode(CustomFund) = "117" Then
                                    proceedurl = System.Configuration.ConfigurationManager.AppSettings("ProceedUrl_taltevia") + "?Mob=" + "&qparam=" + obj1.Encode(Convert.ToString(encDataset.Tables(1).Rows(0)("refno"))) + "&InvDistFlag=" + obj1.Encode(InvDistflag.ToUpper())
                                Else
                                    proceedurl = System.Configuration.ConfigurationManager.AppSettings("proceedurl") + "MobilePurchaseConfirmation1.aspx?Mob=" + "&qparam=" + obj1.Encode(Convert.ToString(encDataset.Tables(1).Rows(0)("refno")))
                                End If
                                ' The notification receives the whole backend DataSet along with
                                ' the URL, the random number, trtype, the flag, brokerage and the
                                ' decoded PAN, user id, CustomFund and OS.
                                Dim dataset As DataSet = obj.SentpurchasemailRed_distributor(encDataset, obj1.Decode(i_Fund), obj1.Decode(i_Acno), proceedurl, randomno, trtype, InvDistflag, brokerage, obj1.Decode(i_pangno), obj1.Decode(i_Userid), obj1.Decode(CustomFund), obj1.Decode(OS))
                            End If
                        End If
                    End If
                    If encDataset.Tables.Count > 1 Then
                        flag = encDataset.Tables(0).Rows(0).Item("EncryptionFlag").ToString
                        If (encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0") Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Here the "RES" row stores response, the serialized JSON, in the
                            ' position where the other methods pass responsestring. WriteLog below
                            ' still receives responsestring.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New System.Web.Script.Serialization.JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    'Method Failed due to incorrect admin authentication
                    serialize = New System.Web.Script.Serialization.JavaScriptSerializer
                    ' A failed admin or IMEI check skips the save and the notification, and
                    ' returns the validation DataSet as JSON.
                    response = serialize.Serialize(ToDictionary(val))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            'Method Failed due to an Exception
            serialize = New System.Web.Script.Serialization.JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))  'Method Failed due to an Exception 
            Try
                ' The catch also logs the JSON error text rather than the request string, matching
                ' the other response rows in this method.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
End Class
