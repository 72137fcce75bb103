Imports System.ServiceModel.Activation
Imports System.Web.Services
Imports System.Security.Cryptography
Imports System.Web.Script.Serialization
Imports itextsharp.text
Imports itextsharp.text.pdf
Imports itextsharp.text.html
Imports Newtonsoft

Partial Public Class SmartService
    Implements ISmartService
    ''' <summary>
    ''' Checks the caller's credentials and device details, then updates the primary PAN for a user
    ''' and fund. The procedure's result set is returned as a JSON string. Every exit writes a RES
    ''' log row linked to the REQ row created at the start. Only the success path skips WriteLog.
    ''' </summary>
    Public Function PrimaryPANUpdate(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal PAN As String, ByVal Userid As String, Customfund As String) As String Implements ISmartService.PrimaryPANUpdate
        Try

            ' Inputvalues and parameter must list the same values in the same order, because
            ' Preparereqrespstring and Checkvalidadmin_imei receive both and pair each value with
            ' its name by position.
            Dim Inputvalues() = {Adminusername, Adminpassword, IMEI, OS, APKVer, PAN, Userid, Customfund}
            Dim parameter As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, PAN, Userid, Customfund"
            ' methodname, responsestring, dsreq, encDataset, respDataset, serialize and response
            ' are not declared in this method. Each call overwrites them, and the Catch block
            ' reads whatever they hold when the exception occurs.
            methodname = "PrimaryPANUpdate"

            responsestring = Preparereqrespstring(methodname, Inputvalues, parameter)

            ' This REQ log row is flagged "Y". Every later path reads KMR_Slno from its first row
            ' to link the RES row, so this call must run before any response is logged.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            Dim constr = TamperProofStringDecode(pass, "KBCONSTR")

            ' When responsestring is empty, nothing inside the Try assigns the function's result.
            ' The method then returns Nothing and writes no RES log row.
            If responsestring <> "" Then
                Dim validatevaldt As DataSet = Checkvalidadmin_imei(Inputvalues, parameter)
                ' Validation passes only when Error_Code is "500" and Error_Message is exactly
                ' "Sucess". Any other pair sends the validation DataSet itself back to the caller
                ' through the Else branch below.
                If validatevaldt.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And validatevaldt.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then

                    ' Arguments arrive encoded and are decoded by obj1.Decode just before the data
                    ' call. Adminusername, Adminpassword, IMEI, OS and APKVer are used only for
                    ' validation and the request string.
                    encDataset = obj.UpdatePrimaryPAN(obj1.Decode(PAN), obj1.Decode(Userid), obj1.Decode(Customfund))

                    ' Error_Code is checked only when more than one table comes back. With two
                    ' tables and Error_Code "0", the RES row is logged "Y" and WriteLog is
                    ' skipped. A single table is logged "N" and written to WriteLog whatever its
                    ' code.
                    If encDataset.Tables.Count > 1 Then

                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Here the third argument is responsestring, the request text, not the
                            ' serialized response.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            PrimaryPANUpdate = response
                            Exit Function
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                            ' WriteLog receives the KMR_Slno of the RES row just inserted, not the
                            ' REQ row, along with the JSON response and the request text.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                            PrimaryPANUpdate = response
                            Exit Function
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                        PrimaryPANUpdate = response
                        Exit Function
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(validatevaldt))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                    PrimaryPANUpdate = response
                    Exit Function
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception becomes a single error entry built from Errorcode.Code0115 and the
            ' exception message, including one thrown by validation, decoding or the data call.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' dsreq can be Nothing or empty if the failure happened before or during the REQ
            ' insert. That is why the logging steps have their own handler.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            PrimaryPANUpdate = response
        End Try
    End Function
    ''' <summary>
    ''' Uses the same validation, logging and response flow as PrimaryPANUpdate. It returns purchase
    ''' confirmation data for a transaction type, reference number and module as JSON.
    ''' </summary>
    Public Function ShowpurchaseconfirmationData(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Trtype As String, ByVal Refno As String, ByVal ModuleName As String) As String Implements ISmartService.ShowpurchaseconfirmationData
        Try

            ' Values are paired with names by position in Preparereqrespstring and
            ' Checkvalidadmin_imei. A new argument must therefore go at the same index in both
            ' lines.
            Dim Inputvalues() = {Adminusername, Adminpassword, IMEI, OS, APKVer, Trtype, Refno, ModuleName}
            Dim parameter As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Trtype, Refno, ModuleName"
            methodname = "ShowpurchaseconfirmationData"

            responsestring = Preparereqrespstring(methodname, Inputvalues, parameter)

            ' The REQ row is written before validation, so rejected calls are also recorded.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            Dim constr = TamperProofStringDecode(pass, "KBCONSTR")

            If responsestring <> "" Then
                Dim validatevaldt As DataSet = Checkvalidadmin_imei(Inputvalues, parameter)
                ' This is the same "500"/"Sucess" gate as in the other methods. A failed check
                ' returns the serialized validation DataSet instead of query data.
                If validatevaldt.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And validatevaldt.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then

                    ' Only Trtype, Refno and ModuleName are decoded and passed to the query.
                    encDataset = obj.Getpurchaseconfirmationdata(obj1.Decode(Trtype), obj1.Decode(Refno), obj1.Decode(ModuleName))

                    ' A result with fewer than two tables is treated as a failure. It is logged
                    ' "N" without Error_Code being read.
                    If encDataset.Tables.Count > 1 Then

                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            ShowpurchaseconfirmationData = response
                            Exit Function
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                            ShowpurchaseconfirmationData = response
                            Exit Function
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                        ShowpurchaseconfirmationData = response
                        Exit Function
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(validatevaldt))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                    ShowpurchaseconfirmationData = response
                    Exit Function
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' The caller gets the same Code0115 error shape whether the failure came from
            ' validation, decoding, the query or serialization.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' If this insert or WriteLog throws, the inner handler discards that exception and
                ' the error JSON is still returned.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            ShowpurchaseconfirmationData = response
        End Try
    End Function
    ''' <summary>
    ''' Checks the caller and then saves a transaction record with its payment details through
    ''' SaveDTR_WEB. The details are the order id, the umrn and the NEFT fields. The result tables
    ''' come back as JSON, and the logging and branching follow the other methods.
    ''' </summary>
    Public Function SaveDTRWeb(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Trtype As String, ByVal Refno As String, ByVal PaymentType As String, ByVal Bankid As String, ByVal OrderId As String, customfund As String, ModuleName As String, ByVal umrn As String, ByVal neft_utrno As String, ByVal neft_amt As String, ByVal neft_date As String, ByVal neft_bnkname_sch As String, ByVal neft_invaccno As String, ByVal neft_invifsc As String, ByVal neft_bnkname As String) As String Implements ISmartService.SaveDTRWeb
        Try

            ' Fund, PaymentType and Bankid are decoded and sent to SaveDTR_WEB but are not in
            ' Inputvalues. They therefore appear in neither the logged request string nor the
            ' validation input.
            Dim Inputvalues() = {Adminusername, Adminpassword, IMEI, OS, APKVer, Trtype, Refno, OrderId, customfund, ModuleName, umrn, neft_utrno, neft_amt, neft_date, neft_bnkname_sch, neft_invaccno, neft_invifsc, neft_bnkname}
            Dim parameter As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Trtype, Refno, OrderId, customfund, ModuleName, umrn, neft_utrno, neft_amt, neft_date, neft_bnkname_sch, neft_invaccno, neft_invifsc, neft_bnkname"
            methodname = "SaveDTRWeb"

            responsestring = Preparereqrespstring(methodname, Inputvalues, parameter)

            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            Dim constr = TamperProofStringDecode(pass, "KBCONSTR")

            If responsestring <> "" Then
                Dim validatevaldt As DataSet = Checkvalidadmin_imei(Inputvalues, parameter)
                ' Validation must succeed before any argument is decoded or saved. A rejected call
                ' returns the validation DataSet and changes nothing through SaveDTR_WEB.
                If validatevaldt.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And validatevaldt.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then

                    ' Seventeen arguments are decoded in the order SaveDTR_WEB expects, and OS is
                    ' among them. An exception from any Decode call or from the save itself ends
                    ' in the Catch block.
                    encDataset = obj.SaveDTR_WEB(obj1.Decode(Trtype), obj1.Decode(Refno), obj1.Decode(Fund), obj1.Decode(PaymentType), obj1.Decode(Bankid), obj1.Decode(OrderId), obj1.Decode(OS), obj1.Decode(customfund), obj1.Decode(ModuleName), obj1.Decode(umrn), obj1.Decode(neft_utrno), obj1.Decode(neft_amt), obj1.Decode(neft_date), obj1.Decode(neft_bnkname_sch), obj1.Decode(neft_invaccno), obj1.Decode(neft_invifsc), obj1.Decode(neft_bnkname))


                    ' Two or more tables with Error_Code "0" is the only outcome logged "Y". Every
                    ' other shape is logged "N" and also written to WriteLog.
                    If encDataset.Tables.Count > 1 Then

                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Unlike the other methods, the RES row here stores the serialized
                            ' response rather than responsestring. WriteLog below still receives
                            ' the request text as its last argument.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            SaveDTRWeb = response
                            Exit Function
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                            ' The KMR_Slno passed to WriteLog comes from respDataset, so the RES
                            ' insert must return at least one row, or this line throws into the
                            ' Catch block.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                            SaveDTRWeb = response
                            Exit Function
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                        SaveDTRWeb = response
                        Exit Function
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(validatevaldt))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                    SaveDTRWeb = response
                    Exit Function
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' The error path also stores the serialized error JSON, not the request text, in the
            ' RES row.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            SaveDTRWeb = response
        End Try
    End Function
    Public Function testredirect() As String Implements ISmartService.testredirect

    End Function




    ''' <summary>
    ''' Checks the caller, then fetches transaction data for a fund, user id, PAN, flag and account
    ''' number. All result tables are returned together as one JSON string.
    ''' </summary>
    Public Function GetTrxnDatabyFund(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Uid As String, ByVal PAN As String, ByVal InvdDistFlag As String, ByVal AcNo As String) As String Implements ISmartService.GetTrxnDatabyFund
        Try

            Dim Inputvalues() = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Uid, PAN, InvdDistFlag, AcNo}
            Dim parameter As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Uid, PAN, InvdDistFlag, AcNo"
            methodname = "GetTrxnDatabyFund"

            responsestring = Preparereqrespstring(methodname, Inputvalues, parameter)

            ' The KMR_Slno of this REQ row is also the first argument to GetTxndataByFund. The
            ' request log therefore feeds the query itself, not only the later RES row.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            Dim constr = TamperProofStringDecode(pass, "KBCONSTR")

            If responsestring <> "" Then
                Dim validatevaldt As DataSet = Checkvalidadmin_imei(Inputvalues, parameter)
                ' Fund is in Inputvalues here, so unlike ShowpurchaseconfirmationData it is part
                ' of both the logged request and the validation input.
                If validatevaldt.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And validatevaldt.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then

                    ' If the REQ insert returned no rows, reading KMR_Slno here throws. The Catch
                    ' block then returns a Code0115 error without the query ever running.
                    encDataset = obj.GetTxndataByFund(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(Uid), obj1.Decode(PAN), obj1.Decode(InvdDistFlag), obj1.Decode(AcNo))


                    If encDataset.Tables.Count > 1 Then

                        ' A successful result is logged "Y" with responsestring and skips
                        ' WriteLog. The full JSON reaches only the caller, not the RES row.
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            GetTrxnDatabyFund = response
                            Exit Function
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                            GetTrxnDatabyFund = response
                            Exit Function
                        End If
                    Else
                        ' A single result table is reported as a failure even when its own
                        ' Error_Code is "0".
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                        GetTrxnDatabyFund = response
                        Exit Function
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(validatevaldt))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                    GetTrxnDatabyFund = response
                    Exit Function
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' The exception message is placed into the error DataSet, so it reaches the client
            ' inside the JSON response.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' The RES row reuses the request's KMR_Slno when dsreq has it. Otherwise the inner
                ' handler swallows the failure and the error JSON is still returned.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            GetTrxnDatabyFund = response
        End Try
    End Function


End Class
