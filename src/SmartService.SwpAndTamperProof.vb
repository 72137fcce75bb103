Imports System.ServiceModel.Activation
Imports System.ServiceModel
Imports System.Text
Imports System.Web
Imports System.Security.Cryptography
Imports System.Web.Script.Serialization


Partial Public Class SmartService
    Implements ISmartService
    ''' <summary>
    ''' Saves an SWP request. The request is logged first, then the admin login and device fields
    ''' are checked, then the 21 business fields are decoded and handed to SaveSWP. Whatever DataSet
    ''' comes back is returned to the caller as JSON. Every path that returns a response also writes
    ''' a response log row tied to the request row. Failures additionally go through WriteLog.
    ''' </summary>
    Public Function SWPDetailsSave(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String,
                                   ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Optn As String, ByVal Acno As String,
                                   ByVal Withdrawaltype As String, ByVal Freq As String, ByVal Trdate As String, ByVal Stdt As String, ByVal Enddt As String,
                                   ByVal Noofwithdrawals As String, ByVal Amount As String, ByVal Branch As String, ByVal Trtype As String,
                                   ByVal Entby As String, ByVal Ihno As String, ByVal Refno As String, ByVal Batchno As String, ByVal Remarks As String,
                                   ByVal Errno As String, ByVal InvDistFlag As String) As String Implements ISmartService.SWPDetailsSave
        Try
            ' Req_param and Security_Parameters must list the same 26 fields in the same order,
            ' because Preparereqrespstring and Checkvalidadmin_imei receive both. Adding or moving
            ' a parameter means editing both lists together.
            Dim Req_param, Security_Parameters() As String
            Req_param = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Scheme, Plan, Optn, Acno, Withdrawaltype, Freq, Trdate, Stdt, Enddt, Noofwithdrawals, Amount, Branch, Trtype, Entby, Ihno, Refno, Batchno, Remarks, Errno, InvDistFlag"
            Security_Parameters = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Scheme, Plan, Optn, Acno, Withdrawaltype, Freq,
                                   Trdate, Stdt, Enddt, Noofwithdrawals, Amount, Branch, Trtype, Entby, Ihno, Refno, Batchno, Remarks, Errno, InvDistFlag}
            ' This label goes into the request string and every WriteLog entry for this operation.
            ' It is not required to match the method's own name.
            methodname = "SWPDetailsSaves"
            ' An empty result skips the whole body below, so only the request log row gets
            ' written.
            responsestring = Preparereqrespstring(methodname, Security_Parameters, Req_param)
            ' The request row is written before any check, so rejected calls are logged too. Its
            ' KMR_Slno links each later response row back to this request.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                ' The login and device fields are checked as received. Only the business fields
                ' are decoded, and only after this check passes.
                Dim ds = Checkvalidadmin_imei(Security_Parameters, Req_param)
                ' Both the code "500" and the exact text "Sucess" must match. Because this uses
                ' And rather than AndAlso, both columns are always read. If Tables(0) has no rows,
                ' the read throws and the call ends in the error 115 response.
                If ds.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' The decoded values are passed positionally. Swapping two of them silently
                    ' changes what SaveSWP stores. Unlike GetRedemptionBankDeatils, no request
                    ' KMR_Slno is passed here.
                    encDataset = obj.SaveSWP(obj1.Decode(Fund), obj1.Decode(Scheme), obj1.Decode(Plan), obj1.Decode(Optn),
                                             obj1.Decode(Acno), obj1.Decode(Withdrawaltype), obj1.Decode(Freq), obj1.Decode(Trdate),
                                             obj1.Decode(Stdt), obj1.Decode(Enddt), obj1.Decode(Noofwithdrawals), obj1.Decode(Amount),
                                             obj1.Decode(Branch), obj1.Decode(Trtype), obj1.Decode(Entby), obj1.Decode(Ihno),
                                             obj1.Decode(Refno), obj1.Decode(Batchno), obj1.Decode(Remarks), obj1.Decode(Errno), obj1.Decode(InvDistFlag))

                    ' Error_Code is read from the result only when it has more than one table. A
                    ' single-table result is serialized unchanged and logged as a failure.
                    If encDataset.Tables.Count > 1 Then
                        ' Only Error_Code "0" counts as success. It is logged with "Y" and, unlike
                        ' every failure path, gets no WriteLog entry.
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer

                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return (response)
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer

                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Failure rows are logged with "N". WriteLog is then keyed by the
                            ' response row's own KMR_Slno, not the request row's.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)

                            Return (response)
                        End If
                    Else
                        ' A single-table DataSet from SaveSWP reaches the caller as it stands,
                        ' with no success or failure decision made here.
                        serialize = New JavaScriptSerializer

                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)

                        Return (response)
                    End If
                Else
                    ' On a failed login check, the check's own DataSet is the response, so the
                    ' caller sees its Error_Code and Error_Message.
                    serialize = New JavaScriptSerializer

                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)

                    Return (response)
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer

            ' Any exception is turned into error code 115 carrying the exception message, and
            ' serialized like any other response.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' dsreq, responsestring and methodname are fields, not locals, so they hold this
            ' call's values only once they are assigned above. If the request log failed, this
            ' logging can throw too. The inner Catch keeps that from hiding the error response.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try

            Return response
        End Try
    End Function
    ''' <summary>
    ''' Returns confirmation data for an STP or SWP request. It follows the same log, check, decode,
    ''' serialize and log sequence as SWPDetailsSave, decoding only Fund and Refno.
    ''' </summary>
    Public Function ShowSTPSWPConfirmation(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String,
            ByVal Fund As String, ByVal Refno As String) As String Implements ISmartService.ShowSTPSWPConfirmation
        Try
            Dim Req_param, Security_Parameters() As String
            Req_param = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Refno"
            Security_Parameters = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Refno}
            methodname = "ShowSTPSWPConfirmation"
            responsestring = Preparereqrespstring(methodname, Security_Parameters, Req_param)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds = Checkvalidadmin_imei(Security_Parameters, Req_param)
                If ds.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' Only Fund and Refno are decoded and passed. The login and device fields are
                    ' used for the check alone.
                    encDataset = obj.ShowSTPSWPConfirmation(obj1.Decode(Fund), obj1.Decode(Refno))
                    ' The same rule applies here: the status is read only from a result with more
                    ' than one table. A single-table result is returned as it stands and logged
                    ' with "N".
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer

                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return (response)
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer

                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)

                            Return (response)
                        End If
                    Else
                        serialize = New JavaScriptSerializer

                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)

                        Return (response)
                    End If
                Else
                    serialize = New JavaScriptSerializer

                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)

                    Return (response)
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer

            ' The exception message travels to the caller inside the error 115 response.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try

            Return response
        End Try
    End Function
    ''' <summary>
    ''' Checks a token of the form Base64(payload)-Base64(MAC) and, if the MAC matches, returns the
    ''' payload as plain text. The MAC key is derived from the decoded key exactly as in
    ''' Ktrack_TamperProofStringEncode, so a token verifies only with the same key text. A bad
    ''' format, bad Base64 or a MAC mismatch all end in the error 115 JSON response.
    ''' </summary>
    Public Function Ktrack_TamperProofStringDecode(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal value As String, ByVal key As String) As String Implements ISmartService.Ktrack_TamperProofStringDecode
        Try
            Dim Req_param, Security_Parameters() As String
            Req_param = "Adminusername, Adminpassword, IMEI, OS, APKVer, value, key"
            Security_Parameters = {Adminusername, Adminpassword, IMEI, OS, APKVer, value, key}
            methodname = "Ktrack_TamperProofStringDecode"
            responsestring = Preparereqrespstring(methodname, Security_Parameters, Req_param)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds = Checkvalidadmin_imei(Security_Parameters, Req_param)
                If ds.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    Dim response1 As String = ""
                    Dim response2 As String = ""
                    Dim response3 As String = ""
                    ' MD5 yields 16 bytes, which MACTripleDES takes as a two-part TripleDES key.
                    ' The resulting MAC is 8 bytes long.
                    Dim hmac As MACTripleDES = New MACTripleDES()
                    Dim md5Crypto As MD5CryptoServiceProvider = New MD5CryptoServiceProvider()
                    hmac.Key = md5Crypto.ComputeHash(System.Text.Encoding.UTF8.GetBytes(obj1.Decode(key)))
                    ' The token itself arrives encoded and is decoded before it is split.
                    response3 = obj1.Decode(value)
                    ' The Base64 alphabet has no "-", so a token built by the encode method splits
                    ' into exactly two parts. Any other count is rejected.
                    Dim parts() As String = response3.Split("-"c)
                    If parts.Length <> 2 Then
                        ' Both rejections throw the same message, so the caller cannot tell a
                        ' malformed token from a wrong MAC.
                        Throw New CryptographicException("Invalid tamper-proof string.")
                    End If
                    ' FromBase64String throws a FormatException on text that is not valid Base64.
                    ' That exception lands in the Catch below, like the explicit rejections.
                    Dim payload As Byte() = System.Convert.FromBase64String(parts(0))
                    ' The MAC is recomputed over the decoded payload bytes, not over the Base64
                    ' text. This matches how the encode method computes it.
                    Dim expectedMac As Byte() = hmac.ComputeHash(payload)
                    Dim actualMac As Byte() = System.Convert.FromBase64String(parts(1))
                    ' Both MACs are compared with MacBytesEqual. Any difference in length or
                    ' content rejects the token before the payload is used.
                    If Not MacBytesEqual(expectedMac, actualMac) Then
                        Throw New CryptographicException("Invalid tamper-proof string.")
                    End If
                    ' The payload is returned as raw UTF-8 text, not as JSON. The success path
                    ' writes no response log row.
                    response1 = System.Text.Encoding.UTF8.GetString(payload)
                    response = response1.ToString
                    Return (response)
                Else
                    serialize = New JavaScriptSerializer

                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)

                    Return (response)
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer

            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try

            Return response
        End Try
    End Function
    ''' <summary>
    ''' Builds the token that Ktrack_TamperProofStringDecode verifies: Base64 of the decoded value's
    ''' UTF-8 bytes, a "-", then Base64 of the MACTripleDES MAC over those same bytes. The key is
    ''' the MD5 hash of the decoded key text.
    ''' </summary>
    Public Function Ktrack_TamperProofStringEncode(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal value As String, ByVal key As String) As String Implements ISmartService.Ktrack_TamperProofStringEncode
        Try
            Dim Req_param, Security_Parameters() As String
            Req_param = "Adminusername, Adminpassword, IMEI, OS, APKVer, value, key"
            Security_Parameters = {Adminusername, Adminpassword, IMEI, OS, APKVer, value, key}
            methodname = "Ktrack_TamperProofStringEncode"
            responsestring = Preparereqrespstring(methodname, Security_Parameters, Req_param)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            ' This call runs before the login check. Any exception it throws ends the request with
            ' the error 115 response.
            TamperProofStringDecode(obj1.Decode(value), obj1.Decode(key))
            If responsestring <> "" Then
                Dim ds = Checkvalidadmin_imei(Security_Parameters, Req_param)
                If ds.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    Dim hmac As MACTripleDES = New MACTripleDES()
                    Dim md5Crypto As MD5CryptoServiceProvider = New MD5CryptoServiceProvider()
                    ' Changing this key derivation would make tokens from here fail in the decode
                    ' method unless both change together.
                    hmac.Key = md5Crypto.ComputeHash(System.Text.Encoding.UTF8.GetBytes(obj1.Decode(key)))
                    ' For example, value "abc" gives payload "YWJj", and the 8-byte MAC gives a
                    ' 12-character Base64 string ending in "=". The token is "YWJj-" followed by
                    ' those 12 characters. It is returned as plain text, not JSON, with no
                    ' response log row.
                    response = System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(obj1.Decode(value))) + "-" + System.Convert.ToBase64String(hmac.ComputeHash(System.Text.Encoding.UTF8.GetBytes(obj1.Decode(value))))
                    Return (response)
                Else
                    serialize = New JavaScriptSerializer

                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)

                    Return (response)
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer

            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try

            Return response
        End Try
    End Function
    ''' <summary>
    ''' Returns the bank details used for a redemption. It uses the same log, check, decode and
    ''' serialize flow as the other operations. The logged label is "RedBankDeatils".
    ''' </summary>
    Public Function GetRedemptionBankDeatils(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, Acno As String, Trtype As String) As String Implements ISmartService.GetRedemptionBankDeatils
        Try
            Dim Req_param, Security_Parameters() As String
            Req_param = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno, Trtype"
            Security_Parameters = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno, Trtype}
            methodname = "RedBankDeatils"
            responsestring = Preparereqrespstring(methodname, Security_Parameters, Req_param)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds = Checkvalidadmin_imei(Security_Parameters, Req_param)
                If ds.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' The request log row's KMR_Slno goes first, ahead of the decoded Fund, Acno
                    ' and Trtype, which links the data layer's work to this request.
                    encDataset = obj.GET_RedBankDetailsData(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(Fund), obj1.Decode(Acno), obj1.Decode(Trtype))
                    ' The status is read only when the result has more than one table. A
                    ' single-table result is returned unchanged and logged with "N".
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer

                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return (response)
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer

                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)

                            Return (response)
                        End If
                    Else
                        serialize = New JavaScriptSerializer

                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)

                        Return (response)
                    End If
                Else
                    serialize = New JavaScriptSerializer

                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)

                    Return (response)
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer

            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try

            Return response
        End Try
    End Function
    ''' <summary>
    ''' Compares two MACs byte by byte. A missing array or a length mismatch returns False before
    ''' the loop runs.
    ''' </summary>
    Private Shared Function MacBytesEqual(ByVal a As Byte(), ByVal b As Byte()) As Boolean
        If a Is Nothing OrElse b Is Nothing OrElse a.Length <> b.Length Then
            Return False
        End If
        ' Every byte pair is XORed and ORed into diff, so the loop always runs the full length,
        ' wherever the first difference is. For example, {1,2} against {1,3} gives 0 then 1, so
        ' diff is 1 and the result is False.
        Dim diff As Integer = 0
        For i As Integer = 0 To a.Length - 1
            diff = diff Or (CInt(a(i)) Xor CInt(b(i)))
        Next
        Return diff = 0
    End Function
    ''' <summary>
    ''' Ignores str and returns the raw query string of the current HTTP request.
    ''' HttpContext.Current is set under WCF only when ASP.NET compatibility is enabled. Otherwise
    ''' it is Nothing and this line throws.
    ''' </summary>
    Public Function ImageSave_test(ByVal str As String) As String Implements ISmartService.ImageSave_test
        Return HttpContext.Current.Request.QueryString.ToString()
    End Function
End Class
