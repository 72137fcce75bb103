' Handles five service operations on the partial SmartService class: changing a password, fetching
' an online PIN, associating a folio, validating a broker code and reading an asset class, each
' returning a JSON string. Each method follows the same sequence: it builds an array of raw inputs
' with a matching list of their names, derives responsestring through Preparereqrespstring,
' records a "REQ" row with SmartService_InserLogRequest, gates the work on Checkvalidadmin_imei,
' decodes inputs through obj1.Decode, calls one data method on obj and serializes the DataSet via
' ToDictionary and JavaScriptSerializer. Every returning branch records a "RES" row tied to the
' request row's KMR_Slno, flagged "Y" or "N", and "N" branches also call WriteLog. Apart from
' AssociateFolio's locals, working values such as methodname, responsestring, encDataset, response
' and respDataset are class-level fields that these methods share.
Imports System.Configuration
Imports System.Web.Script.Serialization
Imports System.Web


Partial Public Class SmartService
    Implements ISmartService


    ''' <summary>
    ''' Returns the serialized result of obj.Getchangepassworddata, the validator's dataset, or an
    ''' error dataset; the response is flagged "Y" only when the data call yields more than one
    ''' table and the first row's Error_Code is "0".
    ''' </summary>
    Function GetChangePassword(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Userid As String, ByVal newPassword As String, ByVal oldpassword As String, ByVal ReqBy As String, ByVal ModuleName As String, ByVal CustomFund As String) As String Implements ISmartService.GetChangePassword
        Dim pass As String = String.Empty
        Dim passwrd As String = String.Empty
        Dim dsreq As New DataSet
        Dim userid_dec, pass_Dec, oldtxn_dec, reqby_dec As String
        Try
            Userdata = ConfigurationManager.AppSettings("username").ToString()
            pass = ConfigurationManager.AppSettings("password").ToString()
            ' The values array and the Finalvalues name list hold the same eleven parameters in
            ' the same order, and both go to Preparereqrespstring and Checkvalidadmin_imei, so a
            ' new parameter belongs at the same position in both.
            Dim HintValReqValues = {Adminusername, Adminpassword, IMEI, OS, APKVer, Userid, newPassword, oldpassword, ReqBy, ModuleName, CustomFund}
            Dim Finalvalues As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Userid, newPassword, oldpassword, ReqBy, ModuleName, CustomFund"
            methodname = "GetChangePassword"
            responsestring = Preparereqrespstring(methodname, HintValReqValues, Finalvalues)
            ' The request row returned here supplies KMR_Slno, which every later "RES" call passes
            ' back so the response row is linked to this request.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            ' Decoding happens before the admin check; of these decoded values only userid_dec and
            ' pass_Dec are tested for emptiness below, so an empty old password still reaches the
            ' data call.
            userid_dec = obj1.Decode(Userid)
            pass_Dec = obj1.Decode(newPassword)
            oldtxn_dec = obj1.Decode(oldpassword)
            reqby_dec = obj1.Decode(ReqBy)
            ' When responsestring is empty no branch runs and the function ends without a Return,
            ' so the caller receives Nothing and no "RES" row is written.
            If responsestring <> "" Then
                Dim ds1 As DataSet = Checkvalidadmin_imei(HintValReqValues, Finalvalues)
                ' The literal "Sucess" must match the validator's message exactly; for example
                ' Error_Code "500" with any other message goes to the Else branch. VB And does not
                ' short-circuit, so both cells are always read.
                If ds1.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And ds1.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then
                    If userid_dec <> "" And pass_Dec <> "" Then
                        ' Both the new and the old password pass through GetConvertedLogin before
                        ' the data call; the pass variable is reused here to carry the converted
                        ' old password.
                        passwrd = GetConvertedLogin(pass_Dec)
                        pass = GetConvertedLogin(oldtxn_dec)
                        encDataset = CType(obj.Getchangepassworddata(userid_dec, passwrd, pass, reqby_dec, obj1.Decode(CustomFund)), DataSet)
                        ' A result with a single table counts as a failure even if its Error_Code
                        ' is "0": for instance, one table with Error_Code "0" still takes the Else
                        ' branch, is flagged "N" and is written to WriteLog.
                        If encDataset.Tables.Count > 1 Then
                            If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then
                                serialize = New JavaScriptSerializer()
                                response = (serialize.Serialize(ToDictionary(encDataset)))
                                ' Success is only recorded in the request log; WriteLog is called
                                ' on "N" paths alone.
                                respDataset = (obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y"))
                                Return response
                            Else
                                serialize = New JavaScriptSerializer()
                                response = (serialize.Serialize(ToDictionary(encDataset)))
                                respDataset = (obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N"))
                                ' WriteLog takes the KMR_Slno of the response row just inserted,
                                ' not the request row, together with the response JSON, a
                                ' timestamp, the method name and the request string.
                                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                                Return response
                            End If
                        Else
                            serialize = New JavaScriptSerializer()
                            response = (serialize.Serialize(ToDictionary(encDataset)))
                            respDataset = (obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N"))
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        ' Error 130 is built through obj.GetErrorcode so the empty-input reply has
                        ' the same dictionary shape as a database result.
                        response = (serialize.Serialize(ToDictionary(obj.GetErrorcode(130, "The Userid/newpassword is empty"))))
                        respDataset = (obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N"))
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' On a failed admin/IMEI check, the validator's own dataset is serialized and
                    ' returned, so its Error_Code and Error_Message reach the caller unchanged.
                    response = (serialize.Serialize(ToDictionary(ds1)))
                    respDataset = (obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N"))
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' The exception message is placed in the response with Code0115, so any failure in
            ' decoding, data access or logging within the Try produces a JSON error instead of
            ' propagating.
            response = (serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message))))
            respDataset = (obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N"))
            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Looks up an online PIN from Userid, pan and relation after the admin/IMEI check; every data
    ''' result is flagged "Y" regardless of the Error_Code it carries.
    ''' </summary>
    Function GetOnlinePIN(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Userid As String, ByVal pan As String, ByVal mobile As String, ByVal relation As String) As String Implements ISmartService.GetOnlinePIN
        Dim pass As String = String.Empty
        Dim dsreq As New DataSet
        Dim Mobileno_dec, relationtype_dec As String
        Try
            Dim HintValReqValues = {Adminusername, Adminpassword, IMEI, OS, APKVer, Userid, pan, mobile, relation}
            Dim Finalvalues As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Userid, pan, mobile, relation"
            methodname = "GetOnlinePIN"
            responsestring = Preparereqrespstring(methodname, HintValReqValues, Finalvalues)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            ' Only mobile is decoded before the presence check, because the check below compares
            ' its decoded value while pan and Userid are compared in their raw form.
            Mobileno_dec = obj1.Decode(mobile)
            If responsestring <> "" Then
                Dim ds1 As DataSet = Checkvalidadmin_imei(HintValReqValues, Finalvalues)
                If ds1.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And ds1.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then
                    ' The request passes when pan is present and either mobile or Userid is; for
                    ' example pan set, mobile decoding to empty and Userid set passes, while pan
                    ' empty fails whatever the others hold.
                    If pan <> "" And (Mobileno_dec <> "" Or Userid <> "") Then
                        relationtype_dec = obj1.Decode(relation)
                        Dim useridvalue = obj1.Decode(Userid)
                        ' The mobile number takes part only in the presence check; the lookup
                        ' receives the decoded userid, pan and relation.
                        encDataset = CType(obj.GetinvOnlinePIN(useridvalue, obj1.Decode(pan), relationtype_dec), DataSet)
                        serialize = New JavaScriptSerializer()
                        response = (serialize.Serialize(ToDictionary(encDataset)))
                        respDataset = (obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y"))
                        Return response
                    Else
                        serialize = New JavaScriptSerializer()
                        ' Error 103 reports the missing pan or mobile/userid, logged as "N" and
                        ' written via WriteLog.
                        response = (serialize.Serialize(ToDictionary(obj.GetErrorcode(103, "The pan and mobile/userid is Empty"))))
                        respDataset = (obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N"))
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' The validator dataset is returned as is when the admin/IMEI check does not
                    ' report "500" with "Sucess".
                    response = (serialize.Serialize(ToDictionary(ds1)))
                    respDataset = (obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N"))
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Exceptions become a Code0115 error carrying ex.Message and are logged against the
            ' request row before returning.
            response = (serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message))))
            respDataset = (obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N"))
            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Links a folio using a reference number and OTP; unlike the other methods it creates its own
    ''' obj, obj1, serializer and response locals, while methodname, responsestring and respDataset
    ''' remain class fields.
    ''' </summary>
    Function AssociateFolio(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal refno As String, ByVal otp As String, ByVal modulename As String, ByVal customfund As String) As String Implements ISmartService.AssociateFolio
        ' These locals shadow the class-level obj and obj1 for the whole method, so every data,
        ' decode and error-code call here uses fresh instances.
        Dim obj As New GetData
        Dim obj1 As New EncodingDecoding
        Dim respstring As String = String.Empty
        Dim dsreq As DataSet
        Dim dsfolio As DataSet
        ' Starting as an empty DataSet means the Catch block can reference dataset even when the
        ' request log call never completed.
        Dim dataset As New DataSet
        Try
            Dim HintValReqValues = {Adminusername, Adminpassword, IMEI, OS, APKVer, refno, otp, modulename, customfund}
            Dim Finalvalues As String = "Adminusername, Adminpassword, IMEI, OS, APKVer,refno, otp, modulename, customfund"
            methodname = "AssociateFolio"
            responsestring = Preparereqrespstring(methodname, HintValReqValues, Finalvalues)
            ' The request row is kept in the local dataset, whose KMR_Slno links each later "RES"
            ' row to this request.
            dataset = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds1 As DataSet = Checkvalidadmin_imei(HintValReqValues, Finalvalues)
                If ds1.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And ds1.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then
                    Dim decOTP As String

                    ' Both refno and otp are tested in their raw form; decoding happens only after
                    ' both are known to be non-empty.
                    If refno <> "" And otp <> "" Then
                        Dim decrefno = obj1.Decode(refno)
                        decOTP = obj1.Decode(otp)
                        ' The data call receives decoded refno, OTP, module name and fund; its
                        ' dataset is returned without any Error_Code inspection.
                        dsfolio = obj.AssociateFoliono(decrefno, decOTP, obj1.Decode(modulename), obj1.Decode(customfund))
                        Dim serialize As New JavaScriptSerializer()
                        Dim response = (serialize.Serialize(ToDictionary(dsfolio)))
                        ' Any dataset returned by AssociateFoliono is logged with "Y" and skips
                        ' WriteLog.
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                        Return response
                    Else
                        Dim serialize As New JavaScriptSerializer()
                        ' Error 103 is returned when refno or otp is empty, and the reply is
                        ' flagged "N".
                        Dim response = (serialize.Serialize(ToDictionary(obj.GetErrorcode(103, "The Fundcode/emailid is Empty"))))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If

                Else
                    Dim serialize As New JavaScriptSerializer()
                    ' The validator's dataset is serialized directly as the reply when the
                    ' admin/IMEI check fails.
                    Dim response = (serialize.Serialize(ToDictionary(ds1)))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            Dim serialize As New JavaScriptSerializer()
            Dim response = (serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message))))
            ' If the request row was never stored, dataset has no tables and Tables(0) throws,
            ' which is why logging is wrapped separately from the Return.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Validates a fund, agent and sub-agent code set through obj.KTrack_ValidateBrokercode; like
    ''' GetChangePassword it needs more than one table and Error_Code "0" for a "Y" result.
    ''' </summary>
    Function ValidateBrokercode(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal AgentCd As String, ByVal SubAgentCd As String, ByVal ErrNo As String) As String Implements ISmartService.ValidateBrokercode
        Dim UserName As String
        Dim password As String
        Dim Constring As String
        Try
            Dim HintValReqValues = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, AgentCd, SubAgentCd, ErrNo}
            Dim Finalvalues As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, AgentCd, SubAgentCd, ErrNo"
            methodname = "ValidateBrokercode"
            responsestring = Preparereqrespstring(methodname, HintValReqValues, Finalvalues)
            ' dsreq here is the class-level field rather than a local, so it holds whichever
            ' request row was stored last.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            UserName = obj1.Decode(Adminusername)
            password = obj1.Decode(Adminpassword)
            Userdata = ConfigurationManager.AppSettings("username").ToString()
            pass = ConfigurationManager.AppSettings("password").ToString()
            Constring = TamperProofStringDecode(pass, "KBCONSTR")

            If responsestring <> "" Then
                Dim ds1 As DataSet = Checkvalidadmin_imei(HintValReqValues, Finalvalues)
                If ds1.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ds1.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' All four business inputs are decoded inline as arguments, so an empty input
                    ' is passed on to the data call without a prior check.
                    encDataset = obj.KTrack_ValidateBrokercode(obj1.Decode(Fund), obj1.Decode(AgentCd), obj1.Decode(SubAgentCd), obj1.Decode(ErrNo))
                    ' With one table or none the Else branch runs, flags "N" and serializes
                    ' whatever encDataset holds.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = (serialize.Serialize(ToDictionary(encDataset)))
                            respDataset = (obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y"))
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = (serialize.Serialize(ToDictionary(encDataset)))
                            respDataset = (obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N"))
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else

                        ' A result with too few tables is still returned to the caller, serialized
                        ' through ToDictionary, and recorded via WriteLog.
                        serialize = New JavaScriptSerializer()
                        response = (serialize.Serialize(ToDictionary(encDataset)))
                        respDataset = (obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N"))
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' When the validator does not report "500" with "Sucess", its dataset becomes
                    ' the reply.
                    response = (serialize.Serialize(ToDictionary(ds1)))
                    respDataset = (obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N"))
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception, including from decoding, the data call or the logging calls above,
            ' becomes a Code0115 error with ex.Message.
            response = (serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message))))
            respDataset = (obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N"))
            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Reads the asset class for a decoded fund and folio; unlike ValidateBrokercode, it inspects
    ''' the first row of the first table without checking the table count.
    ''' </summary>
    Function GetAssetclass(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Folio As String) As String Implements ISmartService.GetAssetclass
        Dim UserName As String
        Dim password As String
        Dim Constring As String
        Try
            Dim HintValReqValues = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Folio}
            Dim Finalvalues As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Folio"
            methodname = "GetAssetclass"
            responsestring = Preparereqrespstring(methodname, HintValReqValues, Finalvalues)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            UserName = obj1.Decode(Adminusername)
            password = obj1.Decode(Adminpassword)
            Userdata = ConfigurationManager.AppSettings("username").ToString()
            pass = ConfigurationManager.AppSettings("password").ToString()
            Constring = TamperProofStringDecode(pass, "KBCONSTR")

            If responsestring <> "" Then
                Dim ds1 As DataSet = Checkvalidadmin_imei(HintValReqValues, Finalvalues)
                If ds1.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ds1.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' Fund and Folio are decoded inline and passed straight to
                    ' obj.KTrack_GetAssetclass.
                    encDataset = obj.KTrack_GetAssetclass(obj1.Decode(Fund), obj1.Decode(Folio))
                    ' If the result has no table or no row, the lookup here throws and the Catch
                    ' block returns a Code0115 error instead.
                    If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then
                        serialize = New JavaScriptSerializer()
                        response = (serialize.Serialize(ToDictionary(encDataset)))
                        respDataset = (obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y"))
                        Return response
                    ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then
                        serialize = New JavaScriptSerializer()
                        response = (serialize.Serialize(ToDictionary(encDataset)))
                        respDataset = (obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N"))
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If

                Else
                    serialize = New JavaScriptSerializer()
                    ' The admin/IMEI validator's dataset is returned whenever its code and message
                    ' are not "500" and "Sucess".
                    response = (serialize.Serialize(ToDictionary(ds1)))
                    respDataset = (obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N"))
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' The exception message is returned under Code0115 and logged against the request row
            ' held in dsreq.
            response = (serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message))))
            respDataset = (obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N"))
            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Return response
        End Try
    End Function

End Class
