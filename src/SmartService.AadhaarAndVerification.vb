' Exposes four ISmartService operations. Each takes encoded parameters, checks an admin username
' and password, calls a GetData routine and answers with JSON built by passing the returned
' DataSet through ToDictionary and JavaScriptSerializer. Credentials are compared with the
' AppSettings username and with a password run through TamperProofStringDecode, except in
' ValidateAdharid, which hands the check to Checkvalidadmin_imei. Row 0 of table 0 carries the
' status fields such as Error_Code or EncryptionFlag, and a result with more than one table is
' treated as carrying data. ValidateAdharid and KTRACK_Newpurchasesave_New11_New log each request
' and later update or pair it with the response by its KMR_Slno.
Imports System.Web.Script.Serialization
Imports System.Web
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports DotNetIntegrationKit
Imports System.Net.WebRequestMethods
Partial Public Class SmartService
    Implements ISmartService

#Region "Ktrack"

    ''' <summary>
    ''' Validates a Uid for a fund, agent code and transaction after an admin and IMEI check,
    ''' returning the JSON of whichever DataSet decided the outcome. It works through class-level
    ''' fields (obj, obj1, response, serialize, dsreq, encDataset, respDataset, methodname,
    ''' responsestring) rather than locals, so their values stay set after the call returns.
    ''' </summary>
    Public Function ValidateAdharid(Adminusername As String, _
                                    Adminpassword As String, _
                                    IMEI As String, _
                                    OS As String, _
                                    APKVer As String, _
                                    Fund As String, _
                                    Agentcode As String, _
                                    Tranid As String, _
                                    Uid As String) As String Implements ISmartService.ValidateAdharid
        Try

            ' The array holds the argument values, not their names; fieldName lists the names in
            ' the same order, so position pairs them when both go to Preparereqrespstring and
            ' Checkvalidadmin_imei.
            Dim methodParamNames() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Agentcode, Tranid, Uid}
            Dim fieldName As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Agentcode, Tranid, Uid"
            methodname = "ValidateAdharid"
            responsestring = Preparereqrespstring(methodname, methodParamNames, fieldName)
            ' The REQ row written here supplies the KMR_Slno that every RES row in this method
            ' points back to, so this insert must happen before any response is logged.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            Dim tmppass As String = TamperProofStringDecode(pass, "KBCONSTR")
            ' Everything below runs only when Preparereqrespstring gave a non-empty string.
            If responsestring <> "" Then
                ' Only Error_Code "500" together with Error_Message "Sucess", compared letter for
                ' letter, lets the Uid lookup run; any other status is returned as the JSON of
                ' this status DataSet and logged with flag N.
                Dim ds As DataSet = Checkvalidadmin_imei(methodParamNames, fieldName)
                If ((ds.Tables(0).Rows(0).Item("Error_Code").ToString = "500")) And ((ds.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess")) Then
                    ' Each encoded argument is decoded before the lookup, and the result lands in
                    ' the class-level encDataset.
                    encDataset = obj.Ktrack_validateadhar(obj1.Decode(Fund), obj1.Decode(Agentcode), obj1.Decode(Tranid), obj1.Decode(Uid))
                    ' A single-table result is a status-only answer: it is returned as JSON,
                    ' logged with flag N and also written through WriteLog.
                    If encDataset.Tables.Count > 1 Then
                        ' With data present, Error_Code "0" is logged with flag Y and no WriteLog
                        ' entry; any other code is logged with flag N and written through WriteLog
                        ' as well.
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The RES row carries responsestring, the prepared request text, and
                            ' refers to the REQ row by its KMR_Slno.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            ' WriteLog receives the slno of the RES row just written, the JSON
                            ' response, the current time as text, the method name and the request
                            ' string.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' Any exception, including one from a missing table or row in the datasets above,
            ' becomes error Code0115 carrying the exception text.
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' dsreq may hold no row when the failure came before or during the REQ insert.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function


    ''' <summary>
    ''' Saves a new purchase record built from the decoded inputs, logging the encoded arguments
    ''' first and updating that log row with the JSON response before returning.
    ''' </summary>
    Public Function KTRACK_Newpurchasesave_New11_New(ByVal Adminusername As String, _
                                         ByVal Adminpassword As String, _
                                          ByVal i_id As String, _
                                         ByVal i_tab As String, _
                                         ByVal i_pan As String, _
                                         ByVal i_fund As String, _
                                         ByVal i_name As String, _
                                         ByVal i_dob As String, _
                                         ByVal i_gender As String, _
                                         ByVal i_mobile As String, _
                                         ByVal i_moh As String, _
                                         ByVal i_incometype As String, _
                                         ByVal i_income As String, _
                                         ByVal i_occupation As String, _
                                         ByVal i_pep As String, _
                                         ByVal i_anyinfo As String, _
                                         ByVal i_taxstatus As String, _
                                         ByVal i_birthcountry As String, _
                                         ByVal i_citizenship As String, _
                                          ByVal i_nri As String, _
                                         ByVal i_ifsccode As String, _
                                         ByVal i_micrcode As String, _
                                         ByVal i_bankname As String, _
                                         ByVal i_bankacno As String, _
                                         ByVal i_bankbranchname As String, _
                                         ByVal i_accounttype As String, _
                                         ByVal i_assettype As String, _
                                         ByVal i_Schemetype As String, _
                                         ByVal i_Scheme As String, _
                                         ByVal i_plan As String, _
                                         ByVal i_minamount As String, _
                                         ByVal i_brokercode As String, _
                                         ByVal i_sbbroker As String, _
                                         ByVal i_euinno As String, _
                                         ByVal i_amount As String, _
                                         ByVal i_paymode As String, _
                                         ByVal i_entdate As String, _
                                         ByVal i_entby As String, _
                                         ByVal i_otp As String, _
                                         ByVal o_ErrNo As String, _
                                         ByVal o_ErrMsg As String, _
                                         ByVal i_trtype As String, _
                                         ByVal i_option As String, _
                                         ByVal i_euindec As String, _
                                         ByVal i_email As String, _
                                         ByVal i_Adharid As String, _
                                         ByVal i_adharrefno As String, _
                                         ByVal i_gpanno As String, _
                                         ByVal i_gname As String, _
                                         ByVal i_invtaxstatus As String) As String Implements ISmartService.KTRACK_Newpurchasesave_New11_New
        Dim response As String
        Dim obj As New GetData
        Dim obj1 As New EncodingDecoding
        Dim decodedUsername As String
        Dim decodedPassword As String
        Dim a As String = String.Empty
        Dim ds As New DataSet
        Dim encryptionflag As String = String.Empty
        Dim dataset As New DataSet
        Dim serialize As JavaScriptSerializer
        Try
            ' The log text is the comma-joined arguments as received, still encoded; it is written
            ' before the credentials are checked, so rejected logins are logged too.
            dataset = obj.getInserlogrequest("savedata_Newpurchase_New ," + i_id + "," + _
            i_tab + "," + i_pan + "," + i_fund + "," + i_name + "," + i_dob + "," + i_gender + "," + i_mobile + "," + i_moh + "," + i_incometype + "," + i_income + "," + i_occupation + "," + _
              i_pep + "," + i_anyinfo + "," + i_taxstatus + "," + i_birthcountry + "," + i_citizenship + "," + i_nri + "," + i_ifsccode + "," + i_micrcode + "," + i_bankname + "," + i_bankacno + "," + i_entby + "," + i_bankbranchname + "," + i_accounttype + "," + i_assettype + "," + i_Scheme + "," + i_plan + "," + i_minamount + "," + i_brokercode + "," + i_sbbroker + "," + i_euinno + "," + i_amount + "," + i_paymode + "," + i_entdate + "," + i_entdate + "," + o_ErrNo + "," + o_ErrMsg + "," + i_email + "," + i_adharrefno + "," + i_gpanno + "," + i_gname + "," + i_adharrefno)

            ' The emptiness test on the If below looks at the encoded arguments, while the
            ' comparison uses these decoded values.
            decodedUsername = obj1.Decode(Adminusername)
            decodedPassword = obj1.Decode(Adminpassword)
            ' A missing AppSettings key gives Nothing, so ToString throws and the Catch answers
            ' Code0115.
            Userdata = System.Configuration.ConfigurationManager.AppSettings("username").ToString
            pass = System.Configuration.ConfigurationManager.AppSettings("password").ToString
            ' The configured password is passed through TamperProofStringDecode before comparison,
            ' so AppSettings holds it in that encoded form.
            Dim tmppass As String = TamperProofStringDecode(pass, "KBCONSTR")
            If Adminusername <> "" And Adminpassword <> "" Then

                ' The username is compared after ToUpper, so a difference only in letter case
                ' still matches; the password must match exactly.
                If decodedUsername.ToUpper() = Userdata.ToUpper() And decodedPassword = tmppass Then
                    ' Every argument is decoded except i_adharrefno, which is passed as received.
                    ds = obj.savedata_Newpurchase_New11_New(obj1.Decode(Adminusername), obj1.Decode(Adminpassword), obj1.Decode(i_id), obj1.Decode(i_tab), obj1.Decode(i_pan), obj1.Decode(i_fund), obj1.Decode(i_name), obj1.Decode(i_dob), obj1.Decode(i_gender), obj1.Decode(i_mobile), obj1.Decode(i_moh), obj1.Decode(i_incometype), obj1.Decode(i_income), obj1.Decode(i_occupation), _
                        obj1.Decode(i_pep), obj1.Decode(i_anyinfo), obj1.Decode(i_taxstatus), obj1.Decode(i_birthcountry), obj1.Decode(i_citizenship), obj1.Decode(i_nri), obj1.Decode(i_ifsccode), obj1.Decode(i_micrcode), obj1.Decode(i_bankname), obj1.Decode(i_bankacno), obj1.Decode(i_bankbranchname), obj1.Decode(i_accounttype), obj1.Decode(i_assettype), obj1.Decode(i_Schemetype), obj1.Decode(i_Scheme), obj1.Decode(i_plan), obj1.Decode(i_minamount), obj1.Decode(i_brokercode), obj1.Decode(i_sbbroker), _
                        obj1.Decode(i_euinno), obj1.Decode(i_amount), obj1.Decode(i_paymode), obj1.Decode(i_entdate), obj1.Decode(i_entby), obj1.Decode(i_otp), obj1.Decode(o_ErrNo), obj1.Decode(o_ErrMsg), obj1.Decode(i_trtype), obj1.Decode(i_option), obj1.Decode(i_euindec), obj1.Decode(i_email), obj1.Decode(i_Adharid), i_adharrefno, obj1.Decode(i_gpanno), obj1.Decode(i_gname), obj1.Decode(i_invtaxstatus))
                    ' More than one table means the routine returned data; table 0 row 0 then
                    ' carries EncryptionFlag.
                    If ds.Tables.Count > 1 Then
                        encryptionflag = ds.Tables(0).Rows(0).Item("EncryptionFlag").ToString
                        ' Flag Y returns the plain JSON and also records it through
                        ' getresponseLogData; flag N returns the JSON run through obj1.Encode,
                        ' while the log row keeps the unencoded JSON.
                        If encryptionflag = "Y" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(ds))
                            obj.getresponseLogData("savedata_Newpurchase_New,", response)
                            obj.getUpdatelogrequest(dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response)
                            Return response
                        ElseIf encryptionflag = "N" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(ds))
                            a = obj1.Encode(response)
                            obj.getUpdatelogrequest(dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response)
                            Return a
                        End If
                    Else
                        ' A single-table result is returned as plain JSON without checking any
                        ' flag.
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(ds))
                        obj.getUpdatelogrequest(dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    ' Code 101 when both credentials are present but do not match the configured
                    ' pair.
                    response = serialize.Serialize(ToDictionary(obj.GetErrorcode(101, "Invalid Admin Login UserName/Password")))
                    obj.getUpdatelogrequest(dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response)
                    Return response
                End If
            Else

                serialize = New JavaScriptSerializer
                ' Code 102 when either encoded credential is an empty string.
                response = serialize.Serialize(ToDictionary(obj.GetErrorcode(102, "The Admin  Login UserName/Password is Empty")))
                obj.getUpdatelogrequest(dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response)
                Return response

            End If
        Catch ex As Exception
            ' The log row from getInserlogrequest may be missing if that first call itself failed.
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                obj.getUpdatelogrequest(dataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function


    ''' <summary>
    ''' Updates a mobile verification for a fund and reference id after the admin check, without
    ''' writing any request log.
    ''' </summary>
    Public Function KtrackMobilevarification(ByVal Adminusername As String, _
                                          ByVal Adminpassword As String, _
                                          ByVal Fund As String, _
                                          ByVal Refid As String) As String Implements ISmartService.KtrackMobilevarification

        Dim obj As New GetData
        Dim obj1 As New EncodingDecoding
        Dim AdminUID As String
        Dim Adminpwd As String
        Dim ds As New DataSet
        Dim encryptionflag As String = String.Empty
        Dim dataset As New DataSet
        Dim response As String
        Dim serialize As JavaScriptSerializer
        Try
            Userdata = System.Configuration.ConfigurationManager.AppSettings("username").ToString
            pass = System.Configuration.ConfigurationManager.AppSettings("password").ToString
            Dim TmpPass As String = TamperProofStringDecode(pass, "KBCONSTR")
            Adminpwd = obj1.Decode(Adminpassword)
            AdminUID = obj1.Decode(Adminusername)
            ' Here emptiness is tested on the decoded credentials, and an empty one yields code
            ' 103 rather than 102.
            If AdminUID <> "" And Adminpwd <> "" Then
                If AdminUID.ToUpper = Userdata.ToUpper() And Adminpwd = TmpPass Then
                    ' Fund and Refid are decoded before UpdatekMobilevarification runs.
                    ds = obj.UpdatekMobilevarification(obj1.Decode(Fund), obj1.Decode(Refid))
                    If ds.Tables.Count > 1 Then
                        encryptionflag = ds.Tables(0).Rows(0).Item("EncryptionFlag").ToString
                        ' Flag handling matches the purchase save: Y returns plain JSON and N
                        ' returns it passed through obj1.Encode, with no log update here.
                        If encryptionflag = "Y" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(ds))
                            Return response
                        ElseIf encryptionflag = "N" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(ds))
                            Dim A As String = obj1.Encode(response)
                            Return A
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(ds))
                        Return response
                    End If
                Else

                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(obj.GetErrorcode(101, "Invalid Admin Login UserName/Password")))
                    Return response
                End If
            Else
                serialize = New JavaScriptSerializer
                response = serialize.Serialize(ToDictionary(obj.GetErrorcode(103, "The Login UserName/Password is Empty")))
                Return response
            End If
        Catch ex As Exception
            ' Failures return Code0115 with the exception message, and nothing is logged.
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Calls fninvestorVarifiedstatus__rtnKycstatus with the fund, reference number, mobile and
    ''' decoded email after the admin check, using early returns for the credential failures.
    ''' </summary>
    Public Function Ktrack_sentmail(ByVal Adminusername As String, _
                                    ByVal Adminpassword As String, _
                                    ByVal fund As String, _
                                    ByVal refno As String, _
                                    ByVal mobile As String, _
                                    ByVal email As String) As String Implements ISmartService.Ktrack_sentmail
        Dim email1 As String = Nothing

        Dim a As String = Nothing
        Dim a1 As String = Nothing
        Dim msg As String = Nothing
        Dim obj1 As New EncodingDecoding
        Dim obj As New GetData
        Dim dataset1 As New DataSet
        Dim encryptionflag As String = String.Empty
        Dim ds As New DataSet
        Dim response, rowcount, responser As String
        Dim serialize As JavaScriptSerializer

        Try
            Userdata = System.Configuration.ConfigurationManager.AppSettings("username").ToString
            pass = System.Configuration.ConfigurationManager.AppSettings("password").ToString
            ' The email is decoded before the credentials are checked, so if decoding it throws,
            ' the answer is Code0115 even for a bad login.
            email1 = obj1.Decode(email)
            Dim tmppass As String = TamperProofStringDecode(pass, "KBCONSTR")
            Dim Adminpassword1 As String = obj1.Decode(Adminpassword)
            Dim Adminusername1 As String = obj1.Decode(Adminusername)
            ' An empty decoded username or password returns code 103 before any comparison.
            If Adminusername1 = "" Or Adminpassword1 = "" Then
                serialize = New JavaScriptSerializer
                rowcount = serialize.Serialize(ToDictionary(obj.GetErrorcode(103, "The Login UserName/Password is Empty")))
                Return rowcount
            End If
            ' Same match as the other methods: the username equals the configuration after
            ' ToUpper, the password exactly.
            If Not (Adminusername1.ToUpper() = Userdata.ToUpper() And Adminpassword1 = tmppass) Then
                serialize = New JavaScriptSerializer
                rowcount = serialize.Serialize(ToDictionary(obj.GetErrorcode(101, "Invalid Admin Login UserName/Password")))
                Return rowcount
            End If
            ' refno and mobile are passed as received; only fund and email are decoded.
            dataset1 = obj.fninvestorVarifiedstatus__rtnKycstatus(obj1.Decode(fund), refno, mobile, email1)
            If dataset1.Tables.Count > 1 Then
                encryptionflag = dataset1.Tables(0).Rows(0).Item("EncryptionFlag").ToString
                If encryptionflag = "Y" Then
                    serialize = New JavaScriptSerializer
                    rowcount = serialize.Serialize(ToDictionary(dataset1))
                    ' Under flag Y, the log update is keyed by the Error_code of row 0 in the
                    ' table named Dtinformation, so the result must contain that table with a row,
                    ' or the Catch answers Code0115.
                    obj.getUpdatelogrequest(dataset1.Tables("Dtinformation").Rows(0).Item("Error_code").ToString, rowcount)
                    Return rowcount
                ElseIf encryptionflag = "N" Then
                    ' Flag N returns plain JSON here rather than an encoded string, and no log is
                    ' updated.
                    serialize = New JavaScriptSerializer
                    rowcount = serialize.Serialize(ToDictionary(dataset1))
                    Return rowcount
                End If
            Else

                ' A single-table result is answered with the status it carries.
                serialize = New JavaScriptSerializer
                rowcount = serialize.Serialize(ToDictionary(dataset1))
                Return rowcount
            End If
        Catch ex As Exception
            ' Any failure, including a missing Dtinformation table, returns Code0115 with the
            ' exception text and is not logged.
            serialize = New JavaScriptSerializer
            rowcount = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Return rowcount
        End Try
    End Function
#End Region
End Class
