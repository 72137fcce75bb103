Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Security.Cryptography
Imports System.Drawing.Bitmap
Imports System.ServiceModel.Web
Imports itextsharp

Partial Public Class SmartService
    Implements ISmartService


    ''' <summary>
    ''' Encodes the whole incoming string with EncodingDecoding.Encode and returns it prefixed with
    ''' its length, so an encoded result "abc" comes back as "3 data : abc". This method does no
    ''' request logging and no admin check.
    ''' </summary>
    Public Function Captureimage(ByVal base64img As String) As String Implements ISmartService.Captureimage
        Dim objDecode As New EncodingDecoding
        Dim encres As String = objDecode.Encode(base64img)
        
        ' Length is the character count of the encoded text, not of the input. The + operator
        ' joins it as text with the label and the data.
        Return encres.Length.ToString + " data : " + encres
    End Function
    ''' <summary>
    ''' Logs the request, validates the admin and device values, then passes the decoded PAN, UserId
    ''' and flags to obj.GET_TransactionFunds and returns the resulting DataSet as JSON. Backend
    ''' failures and exceptions also come back as JSON rather than being thrown.
    ''' </summary>
    Public Function GetFundslistByPAN(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal pan As String, ByVal UserId As String, ByVal invdstflg As String, ByVal customfund As String) As String Implements ISmartService.GetFundslistByPAN
        Try

            ' The array and the names string hold the same nine items in the same order. UserId is
            ' in neither, so it reaches GET_TransactionFunds but is not passed to
            ' Preparereqrespstring or Checkvalidadmin_imei.
            Dim parameterValues() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, pan, invdstflg, customfund}
            Dim parameters As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, pan, invdstflg,customfund"
            ' methodname, responsestring, dsreq, encDataset, respDataset, serialize and response
            ' are class-level rather than local. The catch block below therefore reads whatever
            ' the Try part last assigned to them.
            methodname = "GetFundslistByPAN"
            responsestring = Preparereqrespstring(methodname, parameterValues, parameters)

            ' The request is logged first with type "REQ" and flag "Y". Column KMR_Slno of row 0
            ' in the returned DataSet is the serial that the backend call and every later response
            ' log for this request use.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            ' When Preparereqrespstring yields an empty string, the whole If is skipped. The Try
            ' part has no Return on that path, so the function returns Nothing.
            If (Not responsestring = "") Then

                Dim dataset As DataSet = Checkvalidadmin_imei(parameterValues, parameters)
                ' Validation passes only on the pair Error_Code "500" and Error_Message "Sucess",
                ' spelled exactly as compared here. VB's And evaluates both sides, so row 0 must
                ' carry both columns even when the code differs.
                If dataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And dataset.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then

                    ' Each client value goes through obj1.Decode before reaching the backend. The
                    ' log and the validation above received the values as they arrived.
                    encDataset = obj.GET_TransactionFunds(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(pan), obj1.Decode(UserId), obj1.Decode(invdstflg), obj1.Decode(customfund))
                    ' Success needs a second table in the result; the status is always read from
                    ' row 0 of table 0.
                    If encDataset.Tables.Count > 1 Then

                        ' Error_Code "0" is the only success case. The response log gets flag "Y"
                        ' and WriteLog is not called.
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then

                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))

                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response

                        ElseIf Not encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            ' Every non-zero code lands here. The caller still gets the serialized
                            ' backend DataSet, logged with flag "N" and also passed to WriteLog.
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))

                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            ' WriteLog takes the serial from the response log's DataSet, not from
                            ' dsreq, together with the JSON, the current time as text, the method
                            ' name and the request string.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else

                        ' A result with fewer than two tables counts as a failure whatever its
                        ' Error_Code. It is serialized and logged exactly like a non-zero code.
                        serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))

                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If


                Else
                    ' On failed validation the caller receives the validation DataSet itself, and
                    ' the backend is never called.
                    serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If

            End If
        Catch ex As Exception

            ' Any exception, including a missing row or column in the lookups above, becomes the
            ' Code0115 error built from ex.Message.
            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' Logging is guarded separately because dsreq may not hold this call's row if the
            ' exception came before the request log was written. A failure while logging must not
            ' replace the error response.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
#Region "28th API SIPCancelSave"
    ''' <summary>
    ''' Saves a SIP cancellation through obj.Fn_SIPCancelSave using the same log, validate, call and
    ''' log sequence as GetFundslistByPAN. It also writes an extra status "P" record through
    ''' SmartService_InserLogRequest_New before choosing the JSON response.
    ''' </summary>
    Public Function SIPCancelSave(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal scheme As String, ByVal Toscheme As String, ByVal plan As String, ByVal [option] As String, ByVal acno As String, ByVal trdate As String, ByVal branch As String, ByVal trtype As String, ByVal lname As String, ByVal entby As String, ByVal ihno As String, ByVal refno As String, ByVal batchno As String, ByVal rcpno As String, ByVal appldt As String, ByVal termdt As String, ByVal cycledtpart As String, ByVal cycleihno As String, ByVal amt As String, ByVal remarks As String, ByVal barcode As String, ByVal mobile As String, ByVal subTrType As String, ByVal chqtype As String, ByVal allotmentFlag As String, ByVal dpid As String, ByVal clientid As String, ByVal cmlflag As String, ByVal disitributorid As String, ByVal subBrokerCode As String, ByVal todate As String, ByVal invdistflag As String, ByVal customfund As String, ByVal errno As String, ByVal ToPlan As String, ByVal ToOption As String, ByVal Frequency As String, ByVal requid As String, ByVal reqsource As String) As String Implements ISmartService.SIPCancelSave
        Try

            ' The array and the names string both list all 45 parameters in signature order. A new
            ' parameter goes into both at the same position, and into the Fn_SIPCancelSave call if
            ' the backend needs it.
            Dim parameterValues() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, scheme, Toscheme, plan, [option], acno, trdate, branch, trtype, lname, entby, ihno, refno, batchno, rcpno, appldt, termdt, cycledtpart, cycleihno, amt, remarks, barcode, mobile, subTrType, chqtype, allotmentFlag, dpid, clientid, cmlflag, disitributorid, subBrokerCode, todate, invdistflag, customfund, errno, ToPlan, ToOption, Frequency, requid, reqsource}
            Dim parameters As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, scheme, Toscheme, plan, [option], acno, trdate, branch, trtype, lname, entby, ihno, refno, batchno, rcpno, appldt, termdt, cycledtpart, cycleihno, amt, remarks, barcode, mobile, subTrType, chqtype, allotmentFlag, dpid, clientid, cmlflag, disitributorid, subBrokerCode, todate, invdistflag, customfund, errno, ToPlan, ToOption, Frequency, requid, reqsource"
            methodname = "SIPCancelSave"
            responsestring = Preparereqrespstring(methodname, parameterValues, parameters)

            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            If (Not responsestring = "") Then

                Dim dataset As DataSet = Checkvalidadmin_imei(parameterValues, parameters)
                If dataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And dataset.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then

                    ' The backend gets the request serial and every business value decoded. Of the
                    ' admin and device values only OS is passed, placed after Frequency rather
                    ' than in its signature position.
                    encDataset = obj.Fn_SIPCancelSave(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(scheme), obj1.Decode(Toscheme), obj1.Decode(plan), obj1.Decode([option]), obj1.Decode(acno), obj1.Decode(trdate), obj1.Decode(branch), obj1.Decode(trtype), obj1.Decode(lname), obj1.Decode(entby), obj1.Decode(ihno), obj1.Decode(refno), obj1.Decode(batchno), obj1.Decode(rcpno), obj1.Decode(appldt), obj1.Decode(termdt), obj1.Decode(cycledtpart), obj1.Decode(cycleihno), obj1.Decode(amt), obj1.Decode(remarks), obj1.Decode(barcode), obj1.Decode(mobile), obj1.Decode(subTrType), obj1.Decode(chqtype), obj1.Decode(allotmentFlag), obj1.Decode(dpid), obj1.Decode(clientid), obj1.Decode(cmlflag), obj1.Decode(disitributorid), obj1.Decode(subBrokerCode), obj1.Decode(todate), obj1.Decode(invdistflag), obj1.Decode(customfund), obj1.Decode(errno), obj1.Decode(ToPlan), obj1.Decode(ToOption), obj1.Decode(Frequency), obj1.Decode(OS), obj1.Decode(requid), obj1.Decode(reqsource))
                    ' Which "P" record is written depends on the table count. With a result table
                    ' the application number comes from table 1; otherwise the decoded refno fills
                    ' both reference slots.
                    If encDataset.Tables.Count > 1 Then

                        ' With a result table, the "P" record is written only when table 1 has an
                        ' email column. Row 0 of table 1 must exist, or the lookups below throw
                        ' and the catch returns Code0115.
                        If encDataset.Tables(1).Columns.Contains("email") = True Then
                            Dim investorEmail As String = ""

                            If encDataset.Tables(1).Columns.Contains("email") = True Then
                                investorEmail = encDataset.Tables(1).Rows(0).Item("email").ToString

                            End If

                            ' The remarks are pipe-joined. With a decoded trtype of "X" and an
                            ' empty email, the text is "Trtype : X|Email : |Method:
                            ' SIPCancelSaveMethod".
                            Dim Remarks1 As String = "Trtype : " + obj1.Decode(trtype) + "|Email : " + investorEmail + "|" + "Method: SIPCancelSaveMethod"
                            ' Status "P" is logged under the request serial with appno from table
                            ' 1 and the decoded refno. The request string goes in the second
                            ' argument, the slot the "REQ" log uses, whereas the response logs put
                            ' it third.
                            obj.SmartService_InserLogRequest_New(Fundparam, responsestring, "", dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "P", encDataset.Tables(1).Rows(0).Item("appno").ToString(), obj1.Decode(refno), Remarks1)

                        End If
                    Else
                        ' Without a result table, the same record is written with the decoded
                        ' refno in place of an application number and the fixed remark "log".
                        obj.SmartService_InserLogRequest_New(Fundparam, responsestring, "", dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "P", obj1.Decode(refno), obj1.Decode(refno), "log")
                    End If

                    ' The table count is tested again to choose the response; the "P" logging
                    ' above leaves encDataset unchanged.
                    If encDataset.Tables.Count > 1 Then

                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then

                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))

                            ' Only this path logs flag "Y"; the others below log the failure flag
                            ' and call WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response

                        ElseIf Not encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))

                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else

                        serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))

                        ' The column is named "kmr_slno" here. DataRow lookups ignore case when no
                        ' other column differs only by case, so it matches KMR_Slno. The type and
                        ' flag strings are sent lowercase as "res" and "n", unlike the other
                        ' branches.
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("kmr_slno").ToString(), "res", "n")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("kmr_slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    ' On validation failure neither Fn_SIPCancelSave nor the "P" logging runs.
                    serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If

        Catch ex As Exception
            ' Exceptions from anywhere in the save, including the "P" logging, come back as
            ' Code0115 with the exception message.
            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
#End Region
#Region "29th API GetIhnoDetails"

    ''' <summary>
    ''' Passes the decoded Ihno and errno with the request serial to obj.Get_IhnoDetails. It follows
    ''' the same request log, admin check, backend call and response log sequence, answering every
    ''' outcome as JSON.
    ''' </summary>
    Public Function GetIhnoDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Ihno As String, ByVal errno As String) As String Implements ISmartService.GetIhnoDetails
        Try

            ' Eight values, matched one to one by the eight names in the string below.
            Dim parameterValues() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Ihno, errno}
            Dim parameters As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Ihno, errno"
            methodname = "GetIhnoDetails"
            responsestring = Preparereqrespstring(methodname, parameterValues, parameters)

            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            If (Not responsestring = "") Then

                Dim dataset As DataSet = Checkvalidadmin_imei(parameterValues, parameters)
                ' Anything other than "500" with "Sucess" returns the validation result without
                ' calling Get_IhnoDetails.
                If dataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And dataset.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then

                    encDataset = obj.Get_IhnoDetails(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(Ihno), obj1.Decode(errno))
                    ' Success needs both a second table and Error_Code "0" in table 0. Every other
                    ' shape is answered with the same serialized DataSet but logged "N" and passed
                    ' to WriteLog.
                    If encDataset.Tables.Count > 1 Then

                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then

                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))

                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response

                        ElseIf Not encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))

                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else

                        ' A single-table result is returned as-is, which lets the status table's
                        ' own error reach the caller.
                        serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))

                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If

        Catch ex As Exception
            ' The error JSON is built before logging is attempted, so it is returned even if both
            ' log calls fail.
            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
#End Region
#Region "30th API SIPCancellationReport"
    ''' <summary>
    ''' Passes the decoded Fund, acno and trtype to obj.Fn_SipCancelationReport and returns its
    ''' DataSet as JSON. Validation and logging follow the same flow as the other methods here.
    ''' </summary>
    Public Function SIPCancellationReport(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal acno As String, ByVal trtype As String) As String Implements ISmartService.SIPCancellationReport
        Try
            Dim parameterValues() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, acno, trtype}
            ' The names after Fund are comma-joined without spaces here, while the other methods
            ' put a space after each comma.
            Dim parameters As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund,acno,trtype"
            methodname = "SIPCancellationReport"
            responsestring = Preparereqrespstring(methodname, parameterValues, parameters)

            ' The request log is written before validation, so even calls that fail validation
            ' receive a serial.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            If (Not responsestring = "") Then

                Dim dataset As DataSet = Checkvalidadmin_imei(parameterValues, parameters)
                If dataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And dataset.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then

                    ' The report call uses only the request serial and the three decoded values;
                    ' the admin and device values go no further than validation.
                    encDataset = obj.Fn_SipCancelationReport(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(acno), obj1.Decode(trtype))
                    If encDataset.Tables.Count > 1 Then

                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then

                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))

                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response

                        ElseIf Not encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))

                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else

                        ' With fewer than two tables, Error_Code is not examined; the result is
                        ' logged "N" and returned.
                        serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))

                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If

            End If
        Catch ex As Exception
            ' A missing row in dsreq or respDataset during this logging throws again, and the
            ' inner Catch absorbs it.
            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
#End Region

End Class
