Imports DotNetIntegrationKit
Imports System.Net.Mail
Imports System
Imports System.Web
Imports System.Data
Imports System.Math
Imports System.Data.SqlClient
Imports System.Xml.XPath
Imports FTOMFSmartService
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Web.Script.Serialization
Partial Public Class SmartService
    Implements ISmartService


#Region " Dataset Value Fields "
#End Region
#Region "KTrackISKarvymfsTransactions"

    ''' <summary>
    ''' Reports a transaction's status. It logs the request, checks the admin login and device
    ''' through Checkvalidadmin_imei, then hands the decoded transaction fields to the backing
    ''' lookup along with the KMR_Slno of the logged request.
    ''' </summary>
    Public Function KtrackKarvymfsTransactionsStatus(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal i_TrType As String, ByVal i_Appno As String, ByVal i_PAN As String, ByVal i_Acno As String, ByVal i_Chqno As String, ByVal fund As String) As String Implements ISmartService.KtrackKarvymfsTransactionsStatus
        Try
            ' The order here must match the names in fields, because Preparereqrespstring and
            ' Checkvalidadmin_imei pair values with names by position. All eleven values, admin
            ' fields included, go into the logged request string.
            Dim param() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, i_TrType, i_Appno, i_PAN, i_Acno, i_Chqno, fund}
            Dim fields As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, i_TrType, i_Appno, i_PAN, i_Acno, i_Chqno, fund"
            methodname = "KtrackKarvymfsTransactionsStatus"
            responsestring = Preparereqrespstring(methodname, param, fields)
            ' Unlike the operations in the registration file, Fundparam is run through Decode
            ' before logging here. dsreq, responsestring, methodname and the other working values
            ' are not declared locally, so every operation on this instance overwrites the same
            ' fields.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            ' An empty request string skips every branch, and the function falls through with no
            ' Return, which gives Nothing.
            If (responsestring <> String.Empty) Then
                Dim dsadminimei As DataSet = Checkvalidadmin_imei(param, fields)
                ' And is used rather than AndAlso, so both cells are read even when the code check
                ' fails. Both must match exactly for the lookup to run.
                If (dsadminimei.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And dsadminimei.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess") Then
                    ' Only the transaction fields are decoded. The admin credentials are used only
                    ' by Checkvalidadmin_imei, in the form they were received.
                    encDataset = obj.KtrackKarvymfsTransactionsStatus(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(i_TrType), obj1.Decode(i_Appno), obj1.Decode(i_PAN), obj1.Decode(i_Acno), obj1.Decode(i_Chqno), obj1.Decode(fund))
                    ' A result with one table, or none, takes the failure path below. Two or more
                    ' tables are needed before the first table's Error_Code is read.
                    If (encDataset.Tables.Count > 1) Then
                        ' "0" in the first table means success. Anything else, including a blank
                        ' code, falls to the ElseIf.
                        If (encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0") Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The RES row stores responsestring, which is the logged request text,
                            ' not the serialized response. On success the response is returned
                            ' without being written to any log.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf (encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0") Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The ElseIf above is the exact opposite of the If, so one of the two
                            ' branches always returns. Failure rows are flagged "N", and the
                            ' response text reaches a log only through WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If

                    Else
                        ' The short result is serialized as it is, so the caller gets whatever the
                        ' lookup produced.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    ' The validation DataSet itself is returned, so the caller sees the code and
                    ' message from Checkvalidadmin_imei.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dsadminimei))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Code0115 with ex.Message wraps any failure in the common error shape. This includes
            ' a missing table or row in any of the reads above.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' The nested Try keeps a logging failure, such as a missing dsreq row, from replacing
            ' the error response.
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
#End Region
#Region "Decrypt String"
    ''' <summary>
    ''' Maps each character of input through a fixed XOR and returns the result. It runs none of the
    ''' request logging or admin checks that the other operations use.
    ''' </summary>
    Public Function DecryptString(ByVal input As String) As String Implements ISmartService.DecryptString
        Try

            Dim strDecrypt As String = String.Empty
            Dim i As Object
            Dim key_no As Object
            Dim key_no_char As Object
            Dim temp_no As Object
            Dim temp_no_char As String
            key_no_char = ""
            temp_no_char = ""
            ' Len of an empty or Nothing string is 0, so the loop is skipped and an empty string
            ' comes back. Mid is 1-based, so i runs from 1 to the length.
            For i = 1 To Len(input)
                ' Asc gives the character's code in the current ANSI code page, not its Unicode
                ' value.
                temp_no = Asc(Mid(input, i, 1))
                ' The two XORs combine into a single XOR with &H9C, since &H54 Xor &HC8 = &H9C.
                ' For example, "A" (65, &H41) becomes &HDD, which is 221. Because XOR undoes
                ' itself, passing the output back through this function restores the original
                ' text.
                key_no = temp_no Xor &H54
                key_no = key_no Xor &HC8
                ' key_no_char is an Object holding a String, so + joins text here rather than
                ' adding numbers.
                key_no_char = key_no_char + Chr(key_no)
            Next i
            strDecrypt = key_no_char
            Return strDecrypt

        Catch ex As Exception
            ' Unlike the other catches in this file, this one logs directly through obj.WriteLog.
            ' It passes the exception message and source with the raw input instead of a KMR_Slno.
            obj.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "DecryptString", input)
            ' The caller gets the value built by GetErrorcode with code 100 and a fixed message,
            ' never a partial result.
            Return obj.GetErrorcode(100, "Error occured while processing the Request")
        End Try
    End Function
#End Region


#Region " InvestorAppRating "
    ''' <summary>
    ''' Records an investor's rating and comment for the app. It follows the same sequence as the
    ''' status operation: log the request, validate, call the backing method, log the response. uid,
    ''' Rating and Comment are decoded before GetInvestorAppRating is called.
    ''' </summary>
    Public Function InvestorAppRating(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal uid As String, ByVal Rating As String, ByVal Comment As String) As String Implements ISmartService.InvestorAppRating
        Try
            Dim param() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, uid, Rating, Comment}
            Dim fields As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, uid,Rating,Comment"
            methodname = "InvestorAppRating"
            responsestring = Preparereqrespstring(methodname, param, fields)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If (responsestring <> String.Empty) Then
                Dim dsadminimei As DataSet = Checkvalidadmin_imei(param, fields)
                If (dsadminimei.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And dsadminimei.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess") Then
                    ' The request's KMR_Slno is passed first, linking the stored rating to its REQ
                    ' row.
                    encDataset = obj.GetInvestorAppRating(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(uid), obj1.Decode(Rating), obj1.Decode(Comment))
                    If (encDataset.Tables.Count > 1) Then

                        ' Success is read from the first table, as in
                        ' KtrackKarvymfsTransactionsStatus, not from the second table as in
                        ' EvsaVik.
                        If (encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0") Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf (encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0") Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If

                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else

                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dsadminimei))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Exceptions from any step, including reading a missing row of dsadminimei or
            ' encDataset, end up here with the same Code0115 shape.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
#End Region
#Region " KTrack taltevia EB amt validation "
    ''' <summary>
    ''' Checks an amount against a PAN through ktrack_talteviaEB_amt_validation. The public name has
    ''' an underscore between taltevia and EB that the backing method lacks, so a text search for
    ''' one name will not find the other.
    ''' </summary>
    Public Function ktrack_taltevia_EB_amt_validation(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal pan As String, ByVal amt As String) As String Implements ISmartService.ktrack_taltevia_EB_amt_validation
        Try
            ' pan and amt are logged and validated along with the admin fields. amt travels as
            ' text and is only decoded; no numeric check is made here.
            Dim param() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, pan, amt}
            Dim fields As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, pan,amt"
            methodname = "ktrack_taltevia_EB_amt_validation"
            responsestring = Preparereqrespstring(methodname, param, fields)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If (responsestring <> String.Empty) Then
                Dim dsadminimei As DataSet = Checkvalidadmin_imei(param, fields)
                If (dsadminimei.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And dsadminimei.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess") Then
                    ' Only pan and amt are decoded. The KMR_Slno links this check to its logged
                    ' request.
                    encDataset = obj.ktrack_talteviaEB_amt_validation(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(pan), obj1.Decode(amt))
                    ' The same two-table rule applies: a one-table result is returned as a failure
                    ' even if it holds data.
                    If (encDataset.Tables.Count > 1) Then
                        If (encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0") Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf (encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0") Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If

                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else

                    ' A rejected login or device returns the validation result, not an empty
                    ' amount check.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dsadminimei))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' ex.Message is placed in the returned JSON, so any exception text reaches the caller.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
#End Region

#Region "GetEnachBankByFolio"

    ''' <summary>
    ''' Looks up bank details by folio from fund, PAN and account number. Unlike the three
    ''' operations above, it passes Fundparam undecoded and stores the serialized response in each
    ''' RES row.
    ''' </summary>
    Public Function GetEnachBankByFolio(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal fund As String, ByVal pan As String, ByVal acno As String) As String Implements ISmartService.GetEnachBankByFolio
        Try
            Dim param() As String = {adminusername, adminpassword, imei, os, apkver, fund, pan, acno}
            Dim fields As String = "adminusername, adminpassword, imei, os, apkver, fund, pan, acno"
            methodname = "GetEnachBankByFolio"
            responsestring = Preparereqrespstring(methodname, param, fields)
            ' Fundparam goes in as received here, while the other operations in this file decode
            ' it first.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If (responsestring <> String.Empty) Then
                Dim dsadminimei As DataSet = Checkvalidadmin_imei(param, fields)
                If (dsadminimei.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And dsadminimei.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess") Then
                    ' Only fund, pan and acno are decoded before the lookup. The admin fields are
                    ' used solely for validation.
                    encDataset = obj.GetEnachBankByFolio(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(fund), obj1.Decode(pan), obj1.Decode(acno))
                    If (encDataset.Tables.Count > 1) Then
                        ' As in the other operations in this file, the first table's Error_Code
                        ' decides between the "Y" and "N" log flags.
                        If (encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0") Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Here the RES row stores response, so a successful reply is kept in
                            ' the log, unlike the earlier operations in this file.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf (encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0") Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If

                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    ' The caller receives the validation DataSet's code and message; the lookup is
                    ' never called on this path.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dsadminimei))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' The error JSON itself is logged here, not the request text. Any failure while
                ' logging is absorbed, so the error response is still returned.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
#End Region

End Class
