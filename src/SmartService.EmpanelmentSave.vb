' Exposes two service operations, one that saves a full agent empanelment record and one that
' looks up a bank by IFSC or MICR code, and both run the same pipeline. The raw arguments are
' formatted into a request string and logged through obj.SmartService_InserLogRequest, which
' yields a KMR_Slno serial; Checkvalidadmin_imei then checks the admin credentials and device
' fields. Only when that check passes are the business arguments run through obj1.Decode and
' handed, together with the serial, to the matching obj method, whose DataSet is turned into JSON
' via ToDictionary and JavaScriptSerializer. Each exit that returns JSON logs a RES row against
' the same serial, flagged Y on success or N otherwise, and the N paths also call WriteLog.
' Intermediate values live in class-level fields such as methodname, responsestring, dsreq and
' response rather than locals, so within one call the steps must run in this order.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.Script.Serialization
Imports System.Runtime.Serialization.Json
Imports System.Web
Imports System.Math
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Newtonsoft.Json
Imports Microsoft.Reporting.WebForms
Imports Org.BouncyCastle.X509
Imports System.Net.Security
Imports System.Security.Cryptography.Pkcs
Imports System.Security.Cryptography.X509Certificates
Imports Org.BouncyCastle.Asn1.Pkcs
Imports Org.BouncyCastle.Pkcs
Imports Org.BouncyCastle.Asn1
Imports Microsoft.VisualBasic
Imports System
Imports System.Linq
Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Description
Imports System.ServiceModel.Web
Imports System.Web.UI.HtmlControls
Imports System.Web.Configuration
Imports ValneTia.General



Partial Public Class SmartService
    Implements ISmartService

#Region "Global Variables"
#End Region
#Region "Public Functions/Webmethods"

    ''' <summary>
    ''' Takes every field as a separate encoded string and returns a JSON string. The first five
    ''' arguments are used only for validation and logging, while agentcode through customfund are
    ''' decoded and saved. A new field has to be added to the signature, the param array, the
    ''' paramname list and the decoded argument list.
    ''' </summary>
    Public Function SaveAllDetails_Empanelment(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal agentcode As String, ByVal passedon As String, ByVal validupto As String, ByVal name As String, ByVal email As String, ByVal commadd As String, ByVal add2 As String, ByVal add3 As String, ByVal agent_state As String, ByVal agent_city As String, ByVal agent_pin As String, ByVal telno1 As String, ByVal telno2 As String, ByVal mobile As String, ByVal fax As String, ByVal agent_status As String, ByVal dtofKYDletter As String, ByVal bnk_name As String, ByVal branch As String, ByVal bnk_city As String, ByVal bnk_micr As String, ByVal bnk_accno As String, ByVal bnk_ifsc As String, ByVal bnk_acctype As String, ByVal pan As String, ByVal corporatePAN As String, ByVal dob As String, ByVal dateofIncorporation As String, ByVal educ_qualification As String, ByVal noofinvestors As String, ByVal cumulativetodate As String, ByVal lstoneyr As String, ByVal brkupAmountEquity As String, ByVal brkupAmountDebt As String, ByVal expectedBusinessCurrentFY As String, ByVal insurance As String, ByVal insuranceValue As String, ByVal fixedDeposit As String, ByVal fixedDepositVal As String, ByVal IPOs As String, ByVal IPOsVal As String, ByVal bonds As String, ByVal bondsVal As String, ByVal others As String, ByVal othersVal As String, ByVal distDueDiligenceA As String, ByVal distDueDiligenceB As String, ByVal distDueDiligenceC As String, ByVal AwardsAchievements As String, ByVal nominee_name As String, ByVal nomineedobifminor As String, ByVal relationship As String, ByVal guardianNameIfMinor As String, ByVal nominee_add As String, ByVal nominee_state As String, ByVal nominee_city As String, ByVal nominee_pin As String, ByVal termsAndConditionAccept As String, ByVal KYDLetter As String, ByVal gender As String, ByVal ServiceTaxNo As String, ByVal panpdf As String, ByVal BSESTAR As String, ByVal NSEMFSS As String, ByVal NSENMFII As String, ByVal ofcArea As String, ByVal noofcomputers As String, ByVal noofbranches As String, ByVal noofemployees As String, ByVal geographicalAreas As String, ByVal fundHouses As String, ByVal experience As String, ByVal totalnoofInvestors As String, ByVal totalnoofSubbrokers As String, ByVal equityAUM As String, ByVal debtAUM As String, ByVal totalAUM As String, ByVal experienceinBusiness As String, ByVal multiplepointpresence1 As String, ByVal multiplepointpresence2 As String, ByVal multiplepointpresence3 As String, ByVal multiplepointpresence4 As String, ByVal bnk_pincode As String, ByVal bnk_state As String, ByVal teleno4 As String, ByVal remarks As String, ByVal euin As String, ByVal amcbranch As String, ByVal rmname As String, ByVal customfund As String) As String Implements ISmartService.SaveAllDetails_Empanelment
        Try

            ' Holds the values still encoded, exactly as received; this array, not the decoded
            ' values, is what gets logged and validated.
            Dim param As String() = {adminusername, adminpassword, imei, os, apkver, agentcode, passedon, validupto, name, email, commadd, add2, add3, agent_state, agent_city, agent_pin, telno1, telno2, mobile, fax, agent_status, dtofKYDletter, bnk_name, branch, bnk_city, bnk_micr, bnk_accno, bnk_ifsc, bnk_acctype, pan, corporatePAN, dob, dateofIncorporation, educ_qualification, noofinvestors, cumulativetodate, lstoneyr, brkupAmountEquity, brkupAmountDebt, expectedBusinessCurrentFY, insurance, insuranceValue, fixedDeposit, fixedDepositVal, IPOs, IPOsVal, bonds, bondsVal, others, othersVal, distDueDiligenceA, distDueDiligenceB, distDueDiligenceC, AwardsAchievements, nominee_name, nomineedobifminor, relationship, guardianNameIfMinor, nominee_add, nominee_state, nominee_city, nominee_pin, termsAndConditionAccept, KYDLetter, gender, ServiceTaxNo, panpdf, BSESTAR, NSEMFSS, NSENMFII, ofcArea, noofcomputers, noofbranches, noofemployees, geographicalAreas, fundHouses, experience, totalnoofInvestors, totalnoofSubbrokers, equityAUM, debtAUM, totalAUM, experienceinBusiness, multiplepointpresence1, multiplepointpresence2, multiplepointpresence3, multiplepointpresence4, bnk_pincode, bnk_state, teleno4, remarks, euin, amcbranch, rmname, customfund}
            ' The names appear in the same order as the values in param, so a field added to one
            ' list goes in the matching position in the other.
            Dim paramname As String = "adminusername, adminpassword, imei, os, apkver, agentcode, passedon, validupto, name, email, commadd, add2, add3,agent_state, agent_city, agent_pin, telno1, telno2, mobile, fax, agent_status, dtofKYDletter, bnk_name, branch,bnk_city, bnk_micr, bnk_accno, bnk_ifsc, bnk_acctype, pan, corporatePAN, dob, dateofIncorporation, educ_qualification,noofinvestors, cumulativetodate, lstoneyr, brkupAmountEquity, brkupAmountDebt, expectedBusinessCurrentFY,insurance, insuranceValue, fixedDeposit, fixedDepositVal, IPOs, IPOsVal, bonds, bondsVal, others,othersVal, distDueDiligenceA, distDueDiligenceB, distDueDiligenceC, AwardsAchievements, nominee_name,nomineedobifminor, relationship, guardianNameIfMinor, nominee_add, nominee_state, nominee_city, nominee_pin, termsAndConditionAccept, KYDLetter,gender, ServiceTaxNo, panpdf, BSESTAR, NSEMFSS, NSENMFII, ofcArea, noofcomputers, noofbranches, noofemployees, geographicalAreas,fundHouses, experience, totalnoofInvestors, totalnoofSubbrokers, equityAUM, debtAUM, totalAUM, experienceinBusiness, multiplepointpresence1, multiplepointpresence2, multiplepointpresence3, multiplepointpresence4,bnk_pincode, bnk_state, teleno4, remarks, euin, amcbranch, rmname, customfund"
            ' methodname is a class-level field that WriteLog reads later, so it is set before any
            ' logging happens.
            methodname = "SaveAllDetails_Empanelment"
            ' Builds the request text from the names and values; an empty result skips the whole
            ' body at the If below.
            responsestring = Preparereqrespstring(methodname, param, paramname)

            ' The request is logged first, flagged REQ and Y, so the row it returns supplies the
            ' KMR_Slno serial that the save call and every response log use to tie back to this
            ' request.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            ' When responsestring is empty, no branch below runs and no Return is reached, so the
            ' function ends and returns Nothing instead of a JSON string.
            If responsestring <> "" Then
                Dim checkDataset As DataSet
                ' Validation receives the whole encoded param array plus the names, so it sees the
                ' admin credentials, imei, os and apkver, which the save call itself never gets.
                checkDataset = Checkvalidadmin_imei(param, paramname)
                ' A pass is recognised only by the exact pair Error_Code 500 and Error_Message
                ' Sucess, spelled as the check returns it. Any other pair, for example 500 with a
                ' different message, takes the Else branch. And evaluates both sides, so a first
                ' table with no rows throws and ends in the Catch.
                If checkDataset.Tables(0).Rows(0)("Error_Code").ToString = "500" And checkDataset.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' Each business field is decoded with obj1.Decode and converted with CStr
                    ' before the save; the first argument is the request serial from dsreq, not a
                    ' caller value.
                    encDataset = obj.SaveAllDetails_Empanelment(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, CStr(obj1.Decode(agentcode)), CStr(obj1.Decode(passedon)), CStr(obj1.Decode(validupto)), CStr(obj1.Decode(name)), CStr(obj1.Decode(email)), CStr(obj1.Decode(commadd)), CStr(obj1.Decode(add2)), CStr(obj1.Decode(add3)), CStr(obj1.Decode(agent_state)), CStr(obj1.Decode(agent_city)), CStr(obj1.Decode(agent_pin)), CStr(obj1.Decode(telno1)), CStr(obj1.Decode(telno2)), CStr(obj1.Decode(mobile)), CStr(obj1.Decode(fax)), CStr(obj1.Decode(agent_status)), CStr(obj1.Decode(dtofKYDletter)), CStr(obj1.Decode(bnk_name)), CStr(obj1.Decode(branch)), CStr(obj1.Decode(bnk_city)), CStr(obj1.Decode(bnk_micr)), CStr(obj1.Decode(bnk_accno)), CStr(obj1.Decode(bnk_ifsc)), CStr(obj1.Decode(bnk_acctype)), CStr(obj1.Decode(pan)), CStr(obj1.Decode(corporatePAN)), CStr(obj1.Decode(dob)), CStr(obj1.Decode(dateofIncorporation)), CStr(obj1.Decode(educ_qualification)), CStr(obj1.Decode(noofinvestors)), CStr(obj1.Decode(cumulativetodate)), CStr(obj1.Decode(lstoneyr)), CStr(obj1.Decode(brkupAmountEquity)), CStr(obj1.Decode(brkupAmountDebt)), CStr(obj1.Decode(expectedBusinessCurrentFY)), CStr(obj1.Decode(insurance)), CStr(obj1.Decode(insuranceValue)), CStr(obj1.Decode(fixedDeposit)), CStr(obj1.Decode(fixedDepositVal)), CStr(obj1.Decode(IPOs)), CStr(obj1.Decode(IPOsVal)), CStr(obj1.Decode(bonds)), CStr(obj1.Decode(bondsVal)), CStr(obj1.Decode(others)), CStr(obj1.Decode(othersVal)), CStr(obj1.Decode(distDueDiligenceA)), CStr(obj1.Decode(distDueDiligenceB)), CStr(obj1.Decode(distDueDiligenceC)), CStr(obj1.Decode(AwardsAchievements)), CStr(obj1.Decode(nominee_name)), CStr(obj1.Decode(nomineedobifminor)), CStr(obj1.Decode(relationship)), CStr(obj1.Decode(guardianNameIfMinor)), CStr(obj1.Decode(nominee_add)), CStr(obj1.Decode(nominee_state)), CStr(obj1.Decode(nominee_city)), CStr(obj1.Decode(nominee_pin)), CStr(obj1.Decode(termsAndConditionAccept)), CStr(obj1.Decode(KYDLetter)), CStr(obj1.Decode(gender)), CStr(obj1.Decode(ServiceTaxNo)), CStr(obj1.Decode(panpdf)), CStr(obj1.Decode(BSESTAR)), CStr(obj1.Decode(NSEMFSS)), CStr(obj1.Decode(NSENMFII)), CStr(obj1.Decode(ofcArea)), CStr(obj1.Decode(noofcomputers)), CStr(obj1.Decode(noofbranches)), CStr(obj1.Decode(noofemployees)), CStr(obj1.Decode(geographicalAreas)), CStr(obj1.Decode(fundHouses)), CStr(obj1.Decode(experience)), CStr(obj1.Decode(totalnoofInvestors)), CStr(obj1.Decode(totalnoofSubbrokers)), CStr(obj1.Decode(equityAUM)), CStr(obj1.Decode(debtAUM)), CStr(obj1.Decode(totalAUM)), CStr(obj1.Decode(experienceinBusiness)), CStr(obj1.Decode(multiplepointpresence1)), CStr(obj1.Decode(multiplepointpresence2)), CStr(obj1.Decode(multiplepointpresence3)), CStr(obj1.Decode(multiplepointpresence4)), CStr(obj1.Decode(bnk_pincode)), CStr(obj1.Decode(bnk_state)), CStr(obj1.Decode(teleno4)), CStr(obj1.Decode(remarks)), CStr(obj1.Decode(euin)), CStr(obj1.Decode(amcbranch)), CStr(obj1.Decode(rmname)), CStr(obj1.Decode(customfund)))

                    ' A result with more than one table is read as a full result whose first table
                    ' carries the status; a single-table result goes straight to the failure
                    ' branch without its Error_Code being read.
                    If encDataset.Tables.Count > 1 Then
                        ' Error_Code 0 in the first row means success; the ElseIf below is its
                        ' exact complement, so one of the two branches always returns.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            ' The whole DataSet goes through ToDictionary before serialization, so
                            ' the caller receives every table the save returned, not only the
                            ' status row.
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Success is logged with flag Y against the request serial and, unlike
                            ' the other exits, is not passed to WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            ' WriteLog takes the serial from the response log row.
                            ' CDate(Date.Now.ToString) round-trips the current time through text,
                            ' which leaves it with no fraction of a second.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, CDate(Date.Now.ToString), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        ' Same logging as the error-code branch, but here the JSON comes from a
                        ' result with one table or none.
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, CDate(Date.Now.ToString), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' On failed validation the check DataSet itself becomes the response, so the
                    ' caller sees the validation code and message and the save is never attempted.
                    response = serialize.Serialize(ToDictionary(checkDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, CDate(Date.Now.ToString), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception in the body, including a missing row in dsreq, checkDataset or
            ' encDataset, becomes a Code0115 error DataSet carrying the exception message,
            ' serialized the same way as a normal response.
            response = serialize.Serialize(ToDictionary(CType(obj.GetErrorcode(Errorcode.Code0115, ex.Message), DataSet)))
            ' This reads dsreq, so it logs only when the request log call returned a row.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, CDate(Date.Now.ToString), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Runs the same pipeline as the save for a lookup with two inputs. Both ifsc and micr are
    ''' decoded and passed on as they are, so either may be empty when the caller sends only one
    ''' code.
    ''' </summary>
    Public Function GetBankByIFSCorMICR(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal ifsc As String, ByVal micr As String) As String Implements ISmartService.GetBankByIFSCorMICR
        Try
            ' The values are still encoded here and must stay in the same order as the names on
            ' the next line.
            Dim param As String() = {adminusername, adminpassword, imei, os, apkver, ifsc, micr}
            Dim paramname As String = "adminusername, adminpassword, imei, os, apkver, ifsc, micr"
            methodname = "GetBankByIFSCorMICR"
            ' An empty request string skips the whole body, and the function then returns Nothing,
            ' as in the save method.
            responsestring = Preparereqrespstring(methodname, param, paramname)

            ' Logged before validation, so even a rejected lookup gets a KMR_Slno and a REQ row.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim checkDataset As DataSet
                checkDataset = Checkvalidadmin_imei(param, paramname)
                ' Uses the same pass rule as the save: Error_Code 500 together with the exact
                ' message Sucess.
                If checkDataset.Tables(0).Rows(0)("Error_Code").ToString = "500" And checkDataset.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' Only the two lookup codes reach the data call, decoded, alongside the
                    ' request serial; the admin and device fields stop at validation.
                    encDataset = obj.GetBankByIFSCorMICR(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, CStr(obj1.Decode(ifsc)), CStr(obj1.Decode(micr)))
                    ' As in the save, more than one table is needed before the first row's
                    ' Error_Code is read; otherwise the result is logged with N and returned as
                    ' is.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' A successful lookup is logged with Y and returned without a WriteLog
                            ' entry.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' A non-zero Error_Code is still serialized in full, so the caller
                            ' receives the error tables the lookup produced.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, CDate(Date.Now.ToString), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, CDate(Date.Now.ToString), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' A failed check returns the validation DataSet, so no lookup is run for an
                    ' invalid admin or device.
                    response = serialize.Serialize(ToDictionary(checkDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, CDate(Date.Now.ToString), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception becomes the Code0115 error carrying the exception message, in the same
            ' JSON shape as other responses.
            response = serialize.Serialize(ToDictionary(CType(obj.GetErrorcode(Errorcode.Code0115, ex.Message), DataSet)))
            ' The nested Try keeps a logging failure, such as dsreq having no row, from replacing
            ' the error response.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, CDate(Date.Now.ToString), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function



#End Region

End Class
