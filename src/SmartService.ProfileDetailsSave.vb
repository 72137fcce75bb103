Imports System.ServiceModel.Activation
Imports System.Web
Imports System.Web.UI
Imports DotNetIntegrationKit
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' Returns the folios for a PAN as JSON. The raw arguments become one request text that is
    ''' logged as a "REQ" row, the admin credentials and device are checked, and only then are the
    ''' fund, PAN, custom fund and module values decoded and passed on. Every exit, including the
    ''' exception path, serializes a DataSet through ToDictionary and logs a "RES" row linked to the
    ''' request row's KMR_Slno.
    ''' </summary>
    Public Function GetFoliosByPan(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String, ByVal Customfund As String, ByVal ModuleName As String) As String Implements ISmartService.GetFoliosByPan

        Try
            ' Both paramlist and paramname go unchanged to Preparereqrespstring and to
            ' Checkvalidadmin_imei. The names in paramname follow the order of paramlist, so a new
            ' parameter is added to both lines at the same position.
            Dim paramlist As String() = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN, Customfund, ModuleName}
            Dim paramname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN, Customfund, ModuleName"
            ' methodname is not declared in this method. It is set before any database call
            ' because WriteLog in every failure branch and in the catch block reads it.
            methodname = "GetFoliosByPan"
            responsestring = Preparereqrespstring(methodname, paramlist, paramname)
            ' The "REQ" row is inserted before the empty-string test, so even a call that returns
            ' nothing leaves a request record. Only this row's KMR_Slno is used as the link for
            ' the "RES" rows below.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ")
            ' When Preparereqrespstring returns an empty string, no branch below runs and
            ' execution reaches End Function. The caller then receives Nothing and no "RES" row is
            ' written.
            If responsestring <> "" Then
                Dim checkAdminimei As DataSet
                checkAdminimei = Checkvalidadmin_imei(paramlist, paramname)
                ' "And" evaluates both comparisons, so Error_Message is read even when Error_Code
                ' is not "500". Both are exact string matches: a result of "500" whose message is
                ' spelled "Success" fails this test and is returned as a rejection. An empty first
                ' table throws on Rows(0) and ends in the catch block.
                If checkAdminimei.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And checkAdminimei.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' Only the four business values are decoded. The admin, device and version
                    ' arguments serve logging and validation alone. The first argument is the
                    ' request row's KMR_Slno, passed as read and not decoded.
                    encDataset = obj.GetFoliosByPan(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, obj1.Decode(Fund), obj1.Decode(PAN), obj1.Decode(Customfund), obj1.Decode(ModuleName))
                    ' Error_Code is examined only when the result has at least two tables. A
                    ' one-table result goes to the Else branch and is logged with flag "N", even
                    ' when its first row says "0".
                    If (encDataset.Tables.Count > 1) Then
                        ' This test and the ElseIf below are exact complements. One of them always
                        ' runs, so the inner If never falls through without returning.
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The success path passes no Response_Flag, which leaves the logging
                            ' method's default in place, and skips WriteLog. The third argument is
                            ' the request text again, not the serialized reply.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES")
                            Return response
                        ElseIf Not encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", Response_Flag:="N")
                            ' WriteLog receives the KMR_Slno of the new "RES" row, not the request
                            ' row. It also gets the JSON reply, the current time as text, the
                            ' method name and the request text.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else

                        ' A one-table result is still returned to the caller, serialized exactly
                        ' like a full result.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", Response_Flag:="N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' No lookup was attempted, so the validation DataSet itself is serialized. The
                    ' caller sees its Error_Code and message.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(checkAdminimei))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", Response_Flag:="N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception in the Try body becomes Code0115 with the exception message. This
            ' includes a missing table or row in any result read above.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' dsreq and respDataset each need a first row holding KMR_Slno here. Without one,
                ' the lookup throws into the inner Catch and WriteLog is skipped.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", Response_Flag:="N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function

    ''' <summary>
    ''' Saves an investor's personal details and returns the save result as JSON. It uses the same
    ''' log, validate, decode and respond sequence as GetFoliosByPan, except that the save call
    ''' receives no KMR_Slno from the request row.
    ''' </summary>
    Public Function SavePersonalDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal pan As String, ByVal fund As String, ByVal aadharno As String, ByVal invname As String, ByVal dob As String, ByVal Gender As String, ByVal place As String, ByVal country As String, ByVal occupation As String, ByVal tokenno As String, ByVal UserId As String, ByVal Customfund As String, ByVal Ri_flg As String) As String Implements ISmartService.SavePersonalDetails

        Try
            ' Eighteen raw values are kept here. The first five identify the admin and device and
            ' are never decoded or saved.
            Dim paramlist As String() = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, pan, fund, aadharno, invname, dob, Gender, place, country, occupation, tokenno, UserId, Customfund, Ri_flg}
            Dim paramname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, pan, fund, aadharno, invname, dob, Gender, place, country, occupation, tokenno, UserId, Customfund,Ri_flg"
            methodname = "SavePersonalDetails"
            responsestring = Preparereqrespstring(methodname, paramlist, paramname)
            ' Rejected or failing calls also keep this "REQ" row. That is because the insert
            ' happens before validation.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ")
            If responsestring <> "" Then
                Dim checkAdminimei As DataSet
                checkAdminimei = Checkvalidadmin_imei(paramlist, paramname)
                ' Only the exact pair "500" and "Sucess" lets the save run. Any other code or
                ' wording returns the validation result unchanged.
                If checkAdminimei.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And checkAdminimei.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' The thirteen decoded values reach ProfilePesonalDataSave in the same order
                    ' they hold in paramlist after the first five, from pan through Ri_flg. They
                    ' stay strings, and no format check such as one on dob happens here.
                    encDataset = obj.ProfilePesonalDataSave(obj1.Decode(pan), obj1.Decode(fund), obj1.Decode(aadharno), obj1.Decode(invname), obj1.Decode(dob), obj1.Decode(Gender), obj1.Decode(place), obj1.Decode(country), obj1.Decode(occupation), obj1.Decode(tokenno), obj1.Decode(UserId), obj1.Decode(Customfund), obj1.Decode(Ri_flg))
                    ' Example: a save result with two tables whose first row has Error_Code "0" is
                    ' logged without a flag and returned. The same row in a single-table result is
                    ' logged with "N" and also written through WriteLog.
                    If (encDataset.Tables.Count > 1) Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES")
                            Return response
                        ElseIf Not encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", Response_Flag:="N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else

                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", Response_Flag:="N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' Returning checkAdminimei rather than encDataset matters: encDataset was not
                    ' assigned in this call, because the save never ran.
                    response = serialize.Serialize(ToDictionary(checkAdminimei))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", Response_Flag:="N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' The exception message travels in the reply to the caller as well as into the log.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", Response_Flag:="N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function

    ''' <summary>
    ''' Saves bank details for a PAN and returns the result as JSON. The steps are the same as in
    ''' SavePersonalDetails. The extra values Cheque, PennydropStatus and ChequePath are passed
    ''' through decoded like the others.
    ''' </summary>
    Public Function SaveBankDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String, ByVal IFSC As String, ByVal MICR As String, ByVal BankName As String, ByVal BankACNo As String, ByVal BranchName As String, ByVal Accounttype As String, ByVal bankadd As String, ByVal Slno As String, ByVal Customfund As String, ByVal Cheque As String, ByVal PennydropStatus As String, ByVal ChequePath As String) As String Implements ISmartService.SaveBankDetails

        Try
            ' Nineteen raw values are listed here. The positions in paramlist and paramname must
            ' correspond for the request text and the validation call.
            Dim paramlist As String() = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN, IFSC, MICR, BankName, BankACNo, BranchName, Accounttype, bankadd, Slno, Customfund, Cheque, PennydropStatus, ChequePath}
            Dim paramname As String = " Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN, IFSC, MICR, BankName, BankACNo, BranchName, Accounttype, bankadd, Slno, Customfund, Cheque, PennydropStatus, ChequePath"
            methodname = "SaveBankDetails"
            responsestring = Preparereqrespstring(methodname, paramlist, paramname)
            ' The request row is logged before validation, so rejected bank updates are recorded
            ' too.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ")
            If responsestring <> "" Then
                Dim checkAdminimei As DataSet
                checkAdminimei = Checkvalidadmin_imei(paramlist, paramname)
                ' Same exact-match validation as the other methods. A missing Error_Code or
                ' Error_Message column throws here and takes the catch path.
                If checkAdminimei.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And checkAdminimei.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' Fourteen values are decoded, starting with Fund then PAN, the same order as
                    ' in paramlist. The arguments are positional strings, so swapping two of them,
                    ' such as IFSC and MICR, would go unnoticed in this method.
                    encDataset = obj.ProfileBankDataSave(obj1.Decode(Fund), obj1.Decode(PAN), obj1.Decode(IFSC), obj1.Decode(MICR), obj1.Decode(BankName), obj1.Decode(BankACNo), obj1.Decode(BranchName), obj1.Decode(Accounttype), obj1.Decode(bankadd), obj1.Decode(Slno), obj1.Decode(Customfund), obj1.Decode(Cheque), obj1.Decode(PennydropStatus), obj1.Decode(ChequePath))
                    If (encDataset.Tables.Count > 1) Then
                        ' Only Error_Code "0" in the first row of a multi-table result counts as a
                        ' saved bank record.
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES")
                            Return response
                        ElseIf Not encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' A refused save still returns the save result, so the caller receives
                            ' whatever message its first table carries.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", Response_Flag:="N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                            Return response
                        End If

                    Else

                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        ' A result with one table is treated as a failure regardless of its
                        ' contents.
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", Response_Flag:="N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' On rejection, the bank fields are neither decoded nor saved.
                    response = serialize.Serialize(ToDictionary(checkAdminimei))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", Response_Flag:="N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Errors from decoding or saving end here with the same code as in the other methods.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", Response_Flag:="N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function

    ''' <summary>
    ''' Saves FATCA tax-residency details for a PAN and returns the result as JSON. It follows the
    ''' same request logging, validation, decoding and response logging as the other methods, with
    ''' twenty-one business values after the five admin and device values.
    ''' </summary>
    Public Function SaveFATCADetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String, ByVal GrossAnnIncome As String, ByVal SourceOfWealth As String, ByVal Networth As String, ByVal NetworthDate As String, ByVal PEP As String, ByVal TaxResidentofanyCountry As String, ByVal CountryofTaxResident As String, ByVal TaxPayerIdentificationNumber As String, ByVal IdentificationType As String, ByVal Customfund As String, ByVal Nationality As String, ByVal CountryofBirth As String, ByVal CountryofTaxStatus As String, ByVal TaxId As String, ByVal City As String, ByVal PIN As String, ByVal State As String, ByVal Country As String, ByVal Address As String) As String Implements ISmartService.SaveFATCADetails

        Try
            ' Twenty-six values are listed here. The names in paramname must stay aligned with
            ' them one to one.
            Dim paramlist As String() = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN, GrossAnnIncome, SourceOfWealth, Networth, NetworthDate, PEP, TaxResidentofanyCountry, CountryofTaxResident, TaxPayerIdentificationNumber, IdentificationType, Customfund, Nationality, CountryofBirth, CountryofTaxStatus, TaxId, City, PIN, State, Country, Address}
            Dim paramname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN, GrossAnnIncome, SourceOfWealth, Networth, NetworthDate, PEP, TaxResidentofanyCountry, CountryofTaxResident, TaxPayerIdentificationNumber, IdentificationType, Customfund, Nationality, CountryofBirth, CountryofTaxStatus, TaxId, City, PIN, State, Country, Address"
            methodname = "SaveFATCADetails"
            responsestring = Preparereqrespstring(methodname, paramlist, paramname)
            ' All later "RES" rows link back to this row's KMR_Slno.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ")
            If responsestring <> "" Then
                Dim checkAdminimei As DataSet
                checkAdminimei = Checkvalidadmin_imei(paramlist, paramname)
                ' A rejected check leaves every FATCA field undecoded and unsaved.
                If checkAdminimei.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And checkAdminimei.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' Twenty-one values are decoded in paramlist order, from Fund through Address.
                    ' Amounts such as GrossAnnIncome and Networth, and NetworthDate, remain
                    ' strings, with no parsing in this method.
                    encDataset = obj.ProfileFATCADataSave(obj1.Decode(Fund), obj1.Decode(PAN), obj1.Decode(GrossAnnIncome), obj1.Decode(SourceOfWealth), obj1.Decode(Networth), obj1.Decode(NetworthDate), obj1.Decode(PEP), obj1.Decode(TaxResidentofanyCountry), obj1.Decode(CountryofTaxResident), obj1.Decode(TaxPayerIdentificationNumber), obj1.Decode(IdentificationType), obj1.Decode(Customfund), obj1.Decode(Nationality), obj1.Decode(CountryofBirth), obj1.Decode(CountryofTaxStatus), obj1.Decode(TaxId), obj1.Decode(City), obj1.Decode(PIN), obj1.Decode(State), obj1.Decode(Country), obj1.Decode(Address))
                    If (encDataset.Tables.Count > 1) Then
                        ' Example: Error_Code "0" in a two-table result takes this branch and is
                        ' logged without a flag. Error_Code "1" takes the ElseIf and is logged
                        ' with "N".
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES")
                            Return response
                        ElseIf Not encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The "N" flag and WriteLog together mark this refused save in both
                            ' logs.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", Response_Flag:="N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                            Return response
                        End If

                    Else

                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        ' A one-table result is logged as a failure even when its first row
                        ' reports success.
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", Response_Flag:="N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(checkAdminimei))
                    ' The validation outcome is logged under this method's name, read from
                    ' methodname.
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", Response_Flag:="N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Exceptions anywhere in the Try body end here, including one thrown by logging
            ' itself.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", Response_Flag:="N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            ' The Code0115 reply is returned whether or not the logging above succeeded.
            Return response
        End Try

    End Function

End Class
