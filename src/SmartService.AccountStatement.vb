' Handles two service calls, account statements and ARN lookups, and both run the same request
' cycle. Each call packs its arguments and their names into a request string, logs it as a REQ
' row, and keeps that row's KMR_Slno so every later RES entry points back to it. After
' Checkvalidadmin_imei accepts the caller, the other arguments go through obj1.Decode and then to
' a backend call on obj, which returns a DataSet whose first table holds Error_Code and
' Error_Message. The final dataset is passed through ToDictionary and serialized to JSON, and
' failures are also written with WriteLog. The methods do not declare methodname, responsestring,
' response, serialize, encDataset or respDataset, so those values live outside them and are shared
' by the class's members.
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports System.Security.Policy
Imports System.Diagnostics.Eventing.Reader
Imports System.Web.Mail
Imports System.Web.Services.Protocols
Imports System.Net.Mail
Imports System.ServiceModel.Description
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Math
Imports System.Globalization.CultureInfo
Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.Security.Cryptography
Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' Every Return gives back a JSON string. The decoded Soaflag must trim to exactly A, C or O,
    ''' and it picks one of three nearly identical branches that differ only in whether the PAN is
    ''' decoded and in the error code for a missing email. Rejections before the backend call carry
    ''' codes 107, 108, 109, 110 and 112. The validation dataset or the backend dataset is returned
    ''' unchanged apart from serialization.
    ''' </summary>
    Public Function GetAccountStatement(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, ReqBy As String, FUND As String, Emailid As String, Folio As String, Pan As String, Soapwd As String, Soaflag As String, Broker As String, Brokermail As String, Userid As String, LogInFlag As String, FromDate As String, ToDate As String, StmtFlag As String) As String Implements ISmartService.GetAccountStatement
        ' Pan_No starts empty and is set only in the C and O branches, so the A branch always
        ' sends an empty PAN to getAccountstatement.
        Dim Pan_No As String = String.Empty
        Dim Ad_Password1 As String
        Dim Fund_Code As String
        Dim Folio_No As String
        Dim Broker_Code As String
        Dim Broker_Email As String
        Dim User_Id As String
        Dim Req_by As String
        Dim Login_flag As String
        Dim dataset As New DataSet
        Try
            ' ArrParam and ParamNames are always passed together to Preparereqrespstring and
            ' Checkvalidadmin_imei. When you add an argument, add it to both lists in the same
            ' position.
            Dim ArrParam() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, ReqBy, FUND, Emailid, Folio, Pan, Soapwd, Soaflag, Broker, Brokermail, Userid, LogInFlag, FromDate, ToDate, StmtFlag}
            Dim ParamNames As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, ReqBy, FUND, Emailid, Folio, Pan, Soapwd, Soaflag, Broker, Brokermail, Userid, LogInFlag, FromDate, ToDate, StmtFlag" 'Param Name should be seperated with comma

            ' methodname must be set before any call that can throw, because WriteLog reads it in
            ' both the normal failure paths and the Catch handler.
            methodname = "GetAccountStatement"
            responsestring = Preparereqrespstring(methodname, ArrParam, ParamNames)
            ' The REQ row is written before any validation, so rejected calls are logged too. The
            ' KMR_Slno in row 0 of this result is the key that every RES entry below reuses.
            dataset = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            ' When the prepared string is empty, none of the branches run and execution reaches
            ' End Function with no Return. The caller then gets Nothing, and no RES row is
            ' written.
            If responsestring <> "" Then
                Dim checkapiadmin As DataSet = Checkvalidadmin_imei(ArrParam, ParamNames)
                ' The caller is accepted only when Error_Code is "500" and the message equals that
                ' exact literal. Any other pair sends the validation dataset back as it is. Row 0
                ' must exist, or the read throws into the Catch handler.
                If checkapiadmin.Tables(0).Rows(0)("Error_Code").ToString() = "500" And checkapiadmin.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then

                    ' Only the encoded Soapwd is tested for emptiness here. Each branch decodes it
                    ' later, so a value that decodes to an empty string still passes this test.
                    If Soapwd <> "" Then
                        ' Ad_Password1 holds the decoded Soaflag, not a password, and its trimmed
                        ' value picks the branch. The untrimmed value is what reaches
                        ' getAccountstatement, so a decoded " C " selects the C branch but is
                        ' passed with its spaces.
                        Ad_Password1 = obj1.Decode(Soaflag)
                        Fund_Code = obj1.Decode(FUND)
                        Folio_No = obj1.Decode(Folio)
                        Broker_Code = obj1.Decode(Broker)
                        Broker_Email = obj1.Decode(Brokermail)
                        User_Id = obj1.Decode(Userid)
                        Req_by = obj1.Decode(ReqBy)
                        Login_flag = obj1.Decode(LogInFlag)

                        ' An empty decoded flag gets code 109. A non-empty flag that is not A, C
                        ' or O gets code 110.
                        If Ad_Password1 <> "" Then
                            ' The comparisons are case-sensitive. A decoded "c" trims to "c",
                            ' matches none of the three letters, and is rejected with 110.
                            If Ad_Password1.Trim() = "A" Or Ad_Password1.Trim() = "C" Or Ad_Password1.Trim() = "O" Then


                                ' The A branch does not decode Pan, so the statement request goes
                                ' out with Pan_No still empty.
                                If Ad_Password1.Trim() = "A" Then
                                    Dim Emailid1 As String
                                    Dim Soapwd1 As String
                                    ' The encoded Emailid is tested before it is decoded, the same
                                    ' way Soapwd is tested above.
                                    If Emailid <> "" Then
                                        Emailid1 = obj1.Decode(Emailid)
                                        Soapwd1 = obj1.Decode(Soapwd)


                                        ' FromDate, ToDate and StmtFlag are decoded inline in the
                                        ' argument list. The fourteen arguments are positional, so
                                        ' their order must match getAccountstatement's parameter
                                        ' list exactly.
                                        encDataset = obj.getAccountstatement(Emailid1, Soapwd1, Ad_Password1, Pan_No, Fund_Code, Folio_No, Broker_Code, Broker_Email, User_Id, Req_by, Login_flag, obj1.Decode(FromDate), obj1.Decode(ToDate), obj1.Decode(StmtFlag))

                                        ' Count > 0 only guarantees that a table exists. The
                                        ' Rows(0) read below still throws into the Catch handler
                                        ' if that table has no rows.
                                        If encDataset.Tables.Count > 0 Then
                                            ' Error_Code "0" marks success. Success is logged with
                                            ' flag Y and, unlike every failure path, is not passed
                                            ' to WriteLog.
                                            If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                                                serialize = New JavaScriptSerializer()
                                                response = serialize.Serialize(ToDictionary(encDataset))
                                                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                                                Return response
                                            ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                                                serialize = New JavaScriptSerializer()
                                                response = serialize.Serialize(ToDictionary(encDataset))
                                                ' Failures are logged with flag N and linked to the
                                                ' request through its KMR_Slno. WriteLog then uses
                                                ' the KMR_Slno of the new RES row in respDataset,
                                                ' not the request's.
                                                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                                                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                                                Return response
                                            End If
                                        Else
                                            ' A dataset with no tables is still serialized and
                                            ' returned, and it is logged as a failure. The caller
                                            ' gets whatever ToDictionary produces for an empty
                                            ' dataset.
                                            serialize = New JavaScriptSerializer()
                                            response = serialize.Serialize(ToDictionary(encDataset))
                                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                                            Return response
                                        End If

                                    Else
                                        serialize = New JavaScriptSerializer()

                                        ' Both the A and C branches use code 107 for a missing
                                        ' email. The O branch uses 108.
                                        response = serialize.Serialize(ToDictionary(obj.GetErrorcode(107, "The Emailid is mandatory")))
                                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                                        Return response
                                    End If
                                ElseIf Ad_Password1.Trim() = "C" Then
                                    Dim Emailid2 As String
                                    Dim Soapwd2 As String
                                    If Emailid <> "" Then
                                        Emailid2 = obj1.Decode(Emailid)
                                        Soapwd2 = obj1.Decode(Soapwd)
                                        ' Pan is decoded without an emptiness check, so any PAN
                                        ' requirement is left to getAccountstatement.
                                        Pan_No = obj1.Decode(Pan)


                                        ' Ad_Password1 is passed as the third argument, which
                                        ' tells the backend which statement mode was chosen.
                                        encDataset = obj.getAccountstatement(Emailid2, Soapwd2, Ad_Password1, Pan_No, Fund_Code, Folio_No, Broker_Code, Broker_Email, User_Id, Req_by, Login_flag, obj1.Decode(FromDate), obj1.Decode(ToDate), obj1.Decode(StmtFlag))

                                        If encDataset.Tables.Count > 0 Then
                                            If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                                                serialize = New JavaScriptSerializer()
                                                response = serialize.Serialize(ToDictionary(encDataset))
                                                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                                                Return response
                                            ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                                                serialize = New JavaScriptSerializer()
                                                response = serialize.Serialize(ToDictionary(encDataset))
                                                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                                                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                                                Return response
                                            End If
                                        Else
                                            serialize = New JavaScriptSerializer()
                                            response = serialize.Serialize(ToDictionary(encDataset))
                                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                                            Return response
                                        End If
                                    Else
                                        serialize = New JavaScriptSerializer()
                                        response = serialize.Serialize(ToDictionary(obj.GetErrorcode(107, "The Emailid is mandatory")))
                                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                                        Return response
                                    End If
                                ElseIf Ad_Password1.Trim() = "O" Then
                                    Dim Emailid3 As String
                                    Dim Soapwd3 As String
                                    If Emailid <> "" Then
                                        Emailid3 = obj1.Decode(Emailid)
                                        Soapwd3 = obj1.Decode(Soapwd)
                                        ' As in the C branch, the PAN is decoded here, and an
                                        ' empty result is passed through without a check.
                                        Pan_No = obj1.Decode(Pan)

                                        encDataset = obj.getAccountstatement(Emailid3, Soapwd3, Ad_Password1, Pan_No, Fund_Code, Folio_No, Broker_Code, Broker_Email, User_Id, Req_by, Login_flag, obj1.Decode(FromDate), obj1.Decode(ToDate), obj1.Decode(StmtFlag))

                                        If encDataset.Tables.Count > 0 Then
                                            If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                                                serialize = New JavaScriptSerializer()
                                                response = serialize.Serialize(ToDictionary(encDataset))
                                                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                                                Return response
                                            ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                                                serialize = New JavaScriptSerializer()
                                                response = serialize.Serialize(ToDictionary(encDataset))
                                                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                                                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                                                Return response
                                            End If
                                        Else
                                            serialize = New JavaScriptSerializer()
                                            response = serialize.Serialize(ToDictionary(encDataset))
                                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                                            Return response
                                        End If
                                    Else
                                        serialize = New JavaScriptSerializer()
                                        response = serialize.Serialize(ToDictionary(obj.GetErrorcode(108, "The Emailid is mandatory ")))
                                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                                        Return response
                                    End If
                                End If
                            Else
                                serialize = New JavaScriptSerializer()
                                ' Code 110 is reached for any non-empty decoded flag whose trimmed
                                ' value is not A, C or O. For example, "X" and "a" both end here.
                                response = serialize.Serialize(ToDictionary(obj.GetErrorcode(110, "Invalid soaflag ")))
                                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                                Return response
                            End If
                        Else
                            serialize = New JavaScriptSerializer()
                            ' Code 109 means Soaflag decoded to an empty string. This is checked
                            ' only after Soapwd was found to be present.
                            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(109, "The SoaFlag is Empty")))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        ' Code 112 is checked first among the argument errors. When Soapwd is
                        ' empty, no other argument is decoded at all.
                        response = serialize.Serialize(ToDictionary(obj.GetErrorcode(112, "The password is mandatory")))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' The validation result is serialized directly, so the caller sees the
                    ' Error_Code and Error_Message that Checkvalidadmin_imei produced.
                    response = serialize.Serialize(ToDictionary(checkapiadmin))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If

        Catch ex As Exception
            ' This handler reads KMR_Slno from the request log row, so it logs only when the request
            ' was logged before the failure. The exception message goes back to the caller
            ' under code 115.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try


    End Function

    ''' <summary>
    ''' Applies the same logging and admin check as GetAccountStatement, then sends the decoded Arn,
    ''' SubArn and Fund straight to obj.arnSearch with no flag branching. A result is treated as
    ''' success only when it has at least two tables and the first reports Error_Code "0".
    ''' </summary>
    Public Function ArnSearch(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Arn As String, SubArn As String, Fund As String) As String Implements ISmartService.ArnSearch
        Dim resetpassword As String = String.Empty
        Dim dataset As New DataSet
        Try
            ' Keep this array and ParamNames in the same order, as in GetAccountStatement. Only
            ' Arn, SubArn and Fund are decoded later, and the rest are used only for validation
            ' and logging.
            Dim ArrParam() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Arn, SubArn, Fund}
            Dim ParamNames As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Arn, SubArn, Fund" 'Param Name should be seperated with comma

            methodname = "ArnSearch"
            responsestring = Preparereqrespstring(methodname, ArrParam, ParamNames)
            ' The REQ row's KMR_Slno is read twice below. It is sent to the backend and also used
            ' as the link key for the RES entries, so this call must come before obj.arnSearch.
            dataset = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim checkapiadmin As DataSet = Checkvalidadmin_imei(ArrParam, ParamNames)
                ' The same success rule as GetAccountStatement applies: code "500" together with
                ' the exact success message literal.
                If checkapiadmin.Tables(0).Rows(0)("Error_Code").ToString() = "500" And checkapiadmin.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' The request log key goes to the backend as the first argument, ahead of the
                    ' three decoded search values.
                    encDataset = obj.arnSearch(dataset.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Arn), obj1.Decode(SubArn), obj1.Decode(Fund))
                    ' This check needs more than one table, which is stricter than
                    ' GetAccountStatement's Count > 0. For example, a result with a single table
                    ' reporting Error_Code "0" skips the success branch and is logged as a failure
                    ' with flag N.
                    If encDataset.Tables.Count > 1 Then
                        ' The first table is read as the status table, so its row 0 must carry
                        ' Error_Code. Any other table is returned as part of the serialized
                        ' response.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' A non-zero code still returns the full dataset to the caller. Only
                            ' the log flag changes to N, and WriteLog records the response.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        ' Results with zero or one table are serialized as they are, so the caller
                        ' still receives any status row the backend produced.
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' A rejected admin or device check returns the validation dataset itself, the
                    ' same as in GetAccountStatement.
                    response = serialize.Serialize(ToDictionary(checkapiadmin))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' The exception message is returned under Code0115. If the REQ row was never written,
            ' reading KMR_Slno fails inside the inner Try and only the logging is skipped.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dataset.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

End Class
