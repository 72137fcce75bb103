' Saves the four sections of an investor profile: personal details, nominee, bank and FATCA data,
' through four service methods that follow one request pipeline. Each method builds the request
' text from its arguments and logs it as a REQ row. It then checks the admin credentials and
' device with Checkvalidadmin_imei, decodes the profile fields with obj1.Decode and passes them to
' the matching save call on obj. The returned DataSet, or the validation DataSet when the check
' fails, goes through ToDictionary and is serialized to JSON as the return value. Responses are
' logged as RES rows tied to the request row's KMR_Slno, and failures also go to WriteLog.
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Net.Mail

Partial Public Class SmartService
    Implements ISmartService

#Region "Intialization"

#End Region

#Region "Investor Services"

#Region "Profile Services"

#Region "Personal Details"
    ''' <summary>
    ''' Saves the personal details section. Only PAN through Customfund reach ProfilePersonalSave,
    ''' each decoded first; the admin credentials, IMEI, OS and APK version are used only for
    ''' validation and logging.
    ''' </summary>
    Public Function ProfileSavePersonalData(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal PAN As String, ByVal Invname As String, ByVal DOB As String, ByVal GuardianName As String, ByVal GaurdianPAN As String, ByVal Gender As String, ByVal EmailID As String, ByVal Mobile As String, ByVal MOH As String, ByVal tokenno As String, ByVal Customfund As String) As String Implements ISmartService.ProfileSavePersonalData
        Try
            ' This array and the name list on the next line are passed side by side to
            ' Preparereqrespstring and Checkvalidadmin_imei, and they name the same fields in the
            ' same order; keep them aligned when adding or removing an argument.
            Dim reqparam As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, PAN, Invname, DOB, GuardianName, GaurdianPAN, Gender, EmailID, Mobile, MOH, tokenno, Customfund}
            Dim reqchkapproute As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, PAN, Invname, DOB, GuardianName, GaurdianPAN, Gender, EmailID, Mobile, MOH,tokenno, Customfund"
            methodname = "ProfileSavePersonalData"
            ' responsestring is stored in the request log now. It is passed again to every
            ' response log and WriteLog call, including those in the catch block, which reads it
            ' as this line left it.
            responsestring = Preparereqrespstring(methodname, reqparam, reqchkapproute)
            ' The request row must be written before any response row, because dsreq supplies the
            ' KMR_Slno that every later RES row uses to point back to this request. If this call
            ' throws, dsreq is not updated, and the catch block either logs against whatever dsreq
            ' then holds or falls into its inner Catch.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            Dim conStr As String = TamperProofStringDecode(pass, "KBCONSTR")
            ' Everything below runs only when the request text is not empty.
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(reqparam, reqchkapproute)
                ' Validation passes only when row 0 of the first table has Error_Code "500"
                ' together with Error_Message "Sucess", spelled exactly so. For example, code 500
                ' with any other message counts as a rejection and falls to the outer Else. And
                ' evaluates both sides, so a missing column throws and ends in the catch block.
                If ds.Tables(0).Rows(0)("Error_Code").ToString = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' Each field is decoded on its own before the save; encDataset keeps the
                    ' save's result, and the checks below read it to choose the outcome.
                    encDataset = obj.ProfilePersonalSave(obj1.Decode(PAN), obj1.Decode(Invname), obj1.Decode(DOB), obj1.Decode(GuardianName), obj1.Decode(GaurdianPAN), obj1.Decode(Gender), obj1.Decode(EmailID), obj1.Decode(Mobile), obj1.Decode(MOH), obj1.Decode(tokenno), obj1.Decode(Customfund))
                    ' A result with more than one table is read as a normal save answer whose
                    ' first table holds the status row. With one table or none, the Else branch
                    ' returns it as a failure without reading any status. For example, a
                    ' single-table result with Error_Code "0" is still logged with "N".
                    If encDataset.Tables.Count > 1 Then
                        ' Error_Code "0" means the save succeeded. The RES row is flagged "Y", and
                        ' unlike every failure path, nothing is written through WriteLog.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The response log receives the request text and the request row's
                            ' KMR_Slno, not the serialized JSON. The JSON itself is recorded only
                            ' by WriteLog on the failure paths.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            ' WriteLog receives the KMR_Slno of the RES row just written, so the
                            ' detailed entry can be matched to that response row.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, (DateTime.Now).ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' The save's result is serialized as it stands, whatever tables it holds.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, (DateTime.Now).ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' When the credential or device check is rejected, the save is never called.
                    ' The validation DataSet is returned instead, so the caller sees the
                    ' validation error.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, (DateTime.Now).ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' Any exception becomes error code 115 carrying the exception message, and it is
            ' logged the same way as other failures. This path reads dsreq, so it logs only when
            ' the request row was logged.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, (DateTime.Now).ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
#End Region

#Region "Nominee"
    ''' <summary>
    ''' Saves one nominee entry through the same steps as the personal details method. Slno is
    ''' decoded and passed to ProfileNomineeSave together with the nominee's name, relation, birth
    ''' date and address fields.
    ''' </summary>
    Public Function ProfileSaveNomineeData(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal PAN As String, ByVal NomName As String, ByVal NomRelation As String, ByVal NomDOB As String, ByVal NomAddress1 As String, ByVal NomAddress2 As String, ByVal NomCity As String, _
                                           ByVal NomState As String, ByVal NomPin As String, ByVal Slno As String, ByVal Customfund As String) As String Implements ISmartService.ProfileSaveNomineeData
        Try
            ' Keep this array and the name list below aligned when adding or removing a nominee
            ' field.
            Dim reqparam As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, PAN, NomName, NomRelation, NomDOB, NomAddress1, NomAddress2, NomCity, NomState, NomPin, Slno, Customfund}
            Dim reqchkapproute As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, PAN, NomName, NomRelation, NomDOB, NomAddress1, NomAddress2, NomCity, NomState, NomPin, Slno, Customfund"
            methodname = "ProfileSaveNomineeData"
            responsestring = Preparereqrespstring(methodname, reqparam, reqchkapproute)
            ' The request row is written first so that dsreq can give its KMR_Slno to the response
            ' rows below.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            Dim conStr As String = TamperProofStringDecode(pass, "KBCONSTR")
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(reqparam, reqchkapproute)
                ' Same exact match as in the other methods: code "500" together with message
                ' "Sucess".
                If ds.Tables(0).Rows(0)("Error_Code").ToString = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' Nine nominee fields plus PAN, Slno and Customfund are decoded here; the
                    ' admin and device arguments are not passed on.
                    encDataset = obj.ProfileNomineeSave(obj1.Decode(PAN), obj1.Decode(NomName), obj1.Decode(NomRelation), obj1.Decode(NomDOB), obj1.Decode(NomAddress1), obj1.Decode(NomAddress2), obj1.Decode(NomCity), _
                                                         obj1.Decode(NomState), obj1.Decode(NomPin), obj1.Decode(Slno), obj1.Decode(Customfund))
                    ' Same rule as the personal details method: with more than one table, the
                    ' first table's Error_Code decides between success and failure.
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
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, (DateTime.Now).ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' A result with one table or none is returned and logged as a failure.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, (DateTime.Now).ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' A rejected check returns the validation DataSet and writes no nominee data.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, (DateTime.Now).ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Exceptions are answered with error code 115 and the exception message, and are
            ' logged only when dsreq still allows it.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, (DateTime.Now).ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

#End Region

#Region "Bank"

    ''' <summary>
    ''' Saves bank details. IFSC, MICR, bank name, account number, branch, account type and address
    ''' are decoded and passed with PAN, Slno and Customfund to ProfileBankSave.
    ''' </summary>
    Public Function ProfileSaveBankData(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal PAN As String, ByVal IFSC As String, ByVal MICR As String, ByVal BankName As String, ByVal BankAcNo As String, ByVal Branchname As String, ByVal Accounttype As String, ByVal BankAdd As String, ByVal Slno As String, ByVal Customfund As String) As String Implements ISmartService.ProfileSaveBankData
        Try
            ' The values in this array and the names in reqchkapproute are read together by
            ' validation and request logging, so they must list the same fields in the same order.
            Dim reqparam As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, PAN, IFSC, MICR, BankName, BankAcNo, Branchname, Accounttype, Slno, Customfund}
            Dim reqchkapproute As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, PAN, IFSC, MICR, BankName, BankAcNo, Branchname, Accounttype, Slno, Customfund"
            methodname = "ProfileSaveBankData"
            responsestring = Preparereqrespstring(methodname, reqparam, reqchkapproute)
            ' Writes the request row that the response rows below refer to through KMR_Slno.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            Dim conStr As String = TamperProofStringDecode(pass, "KBCONSTR")
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(reqparam, reqchkapproute)
                ' Both the "500" code and the "Sucess" message must match before the bank save
                ' runs.
                If ds.Tables(0).Rows(0)("Error_Code").ToString = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' Every bank field is decoded separately; BankAdd goes to the save between
                    ' Accounttype and Slno.
                    encDataset = obj.ProfileBankSave(obj1.Decode(PAN), obj1.Decode(IFSC), obj1.Decode(MICR), obj1.Decode(BankName), obj1.Decode(BankAcNo), obj1.Decode(Branchname), obj1.Decode(Accounttype), obj1.Decode(BankAdd), obj1.Decode(Slno), obj1.Decode(Customfund))
                    ' More than one table means a status row is present in the first table;
                    ' otherwise the result is treated as a failure.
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
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, (DateTime.Now).ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' The save's result is returned as is and logged with "N" plus a WriteLog
                        ' entry.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, (DateTime.Now).ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' Returns the validation DataSet without saving any bank data.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, (DateTime.Now).ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Exceptions are turned into error code 115 with the exception message, as in the
            ' other methods.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, (DateTime.Now).ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
#End Region

#Region "FATCA"
    ''' <summary>
    ''' Saves FATCA details: birth place and country, gross income, net worth and its date,
    ''' occupation, PEP, source of wealth, and tax residency with its identification number and
    ''' type. Unlike the nominee and bank methods, it takes no Slno.
    ''' </summary>
    Public Function ProfileSaveFATCAData(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal PAN As String, ByVal AddType As String, ByVal PlaceOfBirth As String, ByVal CountryOfBirth As String, ByVal GrossIncome As String, ByVal NetWorth As String, ByVal NetWorthDate As String, ByVal Occupation As String, ByVal PEP As String, ByVal SourceOfWealth As String, ByVal TaxResidentCountry As String, ByVal TaxPayerIdentificationNumber As String, ByVal IdentificationType As String, ByVal Customfund As String) As String Implements ISmartService.ProfileSaveFATCAData
        Try
            ' Keep this array and the name list below in the same order; both are used for
            ' validation and request logging.
            Dim reqparam As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, PAN, AddType, PlaceOfBirth, CountryOfBirth, GrossIncome, NetWorth, NetWorthDate, Occupation, PEP, SourceOfWealth, TaxResidentCountry, TaxPayerIdentificationNumber, IdentificationType, Customfund}
            Dim reqchkapproute As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, PAN, AddType, PlaceOfBirth, CountryOfBirth, GrossIncome, NetWorth, NetWorthDate, Occupation, PEP, SourceOfWealth, TaxResidentCountry, TaxPayerIdentificationNumber, IdentificationType, Customfund"
            methodname = "ProfileSaveFATCAData"
            responsestring = Preparereqrespstring(methodname, reqparam, reqchkapproute)
            ' The request row must exist before the response rows, which point back to it through
            ' KMR_Slno.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            Dim conStr As String = TamperProofStringDecode(pass, "KBCONSTR")
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(reqparam, reqchkapproute)
                If ds.Tables(0).Rows(0)("Error_Code").ToString = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' Fourteen values are decoded and passed to ProfileFATCASave; the five admin
                    ' and device arguments stop at validation.
                    encDataset = obj.ProfileFATCASave(obj1.Decode(PAN), obj1.Decode(AddType), obj1.Decode(PlaceOfBirth), obj1.Decode(CountryOfBirth), obj1.Decode(GrossIncome), obj1.Decode(NetWorth), obj1.Decode(NetWorthDate), obj1.Decode(Occupation), obj1.Decode(PEP), obj1.Decode(SourceOfWealth), obj1.Decode(TaxResidentCountry), obj1.Decode(TaxPayerIdentificationNumber), obj1.Decode(IdentificationType), obj1.Decode(Customfund))
                    ' A status row is read only when the result has more than one table; a single
                    ' table or none takes the failure branch.
                    If encDataset.Tables.Count > 1 Then
                        ' Error_Code "0" is the only success code; it gets a "Y" response row and
                        ' no WriteLog entry.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, (DateTime.Now).ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' The result is returned unchanged and logged as a failure.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, (DateTime.Now).ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' A rejected check returns the validation DataSet and skips the FATCA save.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, (DateTime.Now).ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Exceptions become error code 115 carrying the exception message; logging is
            ' attempted, but the response is returned either way.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, (DateTime.Now).ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

#End Region

#End Region

#End Region

End Class
