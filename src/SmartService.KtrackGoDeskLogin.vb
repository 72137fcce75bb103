' Implements four ISmartService operations: a login check, a password match, the GetNCTKtrackgo
' call and a registration that forwards bank, amount and date fields to obj.Emandate_BilldeskData.
' All four follow the same pipeline. They pack the arguments into an array, log a request row with
' secret positions blanked by MaskForLog, and check the admin credentials and device through
' Checkvalidadmin_imei. They then call one business method on obj and serialize the returned
' DataSet to JSON with JavaScriptSerializer. The KMR_Slno key of the request row ties the later
' response row to it, and non-success outcomes also go through WriteLog. The methods work through
' class-level fields such as methodname, responsestring, encDataset, response and respDataset, so
' a call's intermediate values live in instance state.
Imports System.ServiceModel
Imports System.Data.SqlClient
Imports System.Web
Imports System.Security.Cryptography
Imports System.Web.HttpServerUtility
Imports System.Xml.Serialization
Imports Newtonsoft
Imports System.Data
Imports System.Web.Script.Serialization
Imports System.Data.OleDb
Imports System.Net.Mail
Imports Newtonsoft.Json

Imports System.Web.Configuration
Imports System.Configuration
Imports DotNetIntegrationKit
Imports componenet.blogic.parameter

Imports System.Security.Permissions
Imports System.Security
Imports System.Web.Services

Imports iTextSharp.text
Imports iTextSharp.text.html
Imports iTextSharp.text.pdf
Imports ValneTia.SmartService



Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' Returns a JSON string in every path. On a successful admin check and a business result with
    ''' more than one table and Error_Code "0", it logs the response row with flag "Y" and skips
    ''' WriteLog. Every other outcome, including exceptions, is logged with flag "N" and passed to
    ''' WriteLog before returning.
    ''' </summary>
    Function ValidateLogin_Ktrackgo(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, usertype As String, tpin As String, sessionid As String, Ipadd As String, Userid As String, password As String) As String Implements ISmartService.ValidateLogin_Ktrackgo
        Dim Pan As String = String.Empty
        Dim Checkpan As String = String.Empty
        ' ds starts as an empty DataSet with no tables. If the request-logging call below throws
        ' before assigning it, ds.Tables(0) in the catch block throws too, and the inner Try
        ' absorbs that.
        Dim ds As New DataSet
        Try

            ' If either AppSettings key is absent, the lookup yields Nothing and ToString throws.
            ' The outer catch then turns that into a Code0115 error response.
            Userdata = System.Configuration.ConfigurationManager.AppSettings("username").ToString()
            pass = System.Configuration.ConfigurationManager.AppSettings("password").ToString()

            ' The array order must match the labels in desparameters and the indices given to
            ' MaskForLog. It differs from the method's own argument order: Userid sits at index 6,
            ' usertype at 7 and password at 8.
            Dim parameters() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Userid, usertype, password, tpin, sessionid, Ipadd}
            Dim desparameters As String = "Adminusername, Adminpassword, IMEI, OS, APKVer,Fund, Userid, usertype, password, tpin, sessionid, Ipadd"
            methodname = "ValidateLogin_Ktrackgo"

            ' Built from the unmasked values and used only for the emptiness test below. The
            ' masked version is what gets stored.
            Dim requeststring As String = Preparereqrespstring(methodname, parameters, desparameters)
            ' Indices 1, 8 and 9 are Adminpassword, password and tpin. For example,
            ' {"adm","secret",...,"pw","1234",...} is logged with those three slots as empty
            ' strings, while parameters itself keeps the real values for Checkvalidadmin_imei.
            responsestring = Preparereqrespstring(methodname, MaskForLog(parameters, 1, 8, 9), desparameters)

            ' Writes the "REQ" row. Row 0 of the returned table supplies KMR_Slno, which every
            ' response row below reuses to link back to this request.
            ds = obj.SmartService_InserLogRequest(fundparam, responsestring, "", "", "REQ", "Y")

            ' On the path where the request string is empty, encDataset is not assigned in this
            ' method before being serialized.
            If Not requeststring = "" Then

                Dim dsadmin As DataSet = Checkvalidadmin_imei(parameters, desparameters)
                ' The admin check counts as passed only when Error_Code is the string "500" and
                ' Error_Message is exactly "Sucess". Because And evaluates both sides, a table
                ' with no rows throws here and ends in the catch block.
                If dsadmin.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And dsadmin.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then

                    ' The arguments go to the business call as received, with no obj1.Decode step,
                    ' unlike GetNCTKtrackgo and enachregdbilldesk.
                    encDataset = obj.Fn_Ktrack_Loginvalidate_Ktrackgo(Fund, Userid, usertype, password, tpin, sessionid, Ipadd)

                    ' A result with a single table is treated as failure even if its Error_Code is
                    ' "0". Success needs at least two tables plus code "0" in the first one.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then

                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))

                            ' The response row here records responsestring, which is the masked
                            ' request text, rather than the JSON response.
                            respDataset = obj.SmartService_InserLogRequest(fundparam, "", responsestring, ds.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        Else
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))

                            respDataset = obj.SmartService_InserLogRequest(fundparam, "", responsestring, ds.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            ' WriteLog is keyed by the KMR_Slno of the newly inserted response
                            ' row, not the request row.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else

                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))

                        respDataset = obj.SmartService_InserLogRequest(fundparam, "", responsestring, ds.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response

                    End If
                Else

                    serialize = New JavaScriptSerializer
                    ' When the admin check fails, the caller gets a fixed code 130 error built by
                    ' obj.GetErrorcode, and the contents of dsadmin are not returned.
                    response = serialize.Serialize(ToDictionary(obj.GetErrorcode(130, "The Userid/newpassword is empty")))
                    respDataset = obj.SmartService_InserLogRequest(fundparam, "", responsestring, ds.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response

                End If
            Else
                serialize = New JavaScriptSerializer
                response = serialize.Serialize(ToDictionary(encDataset))
                respDataset = obj.SmartService_InserLogRequest(fundparam, "", responsestring, ds.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                Return response
            End If


        Catch ex As Exception
            ' Converts any exception message into a Code0115 error response. This includes a
            ' missing table or row in any DataSet read above.
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' Logging can itself fail, for example when ds has no tables. The nested Try makes
            ' sure the error JSON is still returned in that case.
            Try
                respDataset = obj.SmartService_InserLogRequest(fundparam, "", responsestring, ds.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Runs the same pipeline as ValidateLogin_Ktrackgo but calls obj.Fn_IsPasswordmatch_Ktrackgo
    ''' with fund, branch, password and errno. Its admin-failure, single-table and exception paths
    ''' behave the same way.
    ''' </summary>
    Function IsPasswordmatch_Ktrackgo(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, fund As String, branch As String, password As String, errno As String) As String Implements ISmartService.IsPasswordmatch_Ktrackgo
        Dim Pan As String = String.Empty
        Dim Checkpan As String = String.Empty
        Dim ds As New DataSet
        Try

            Userdata = System.Configuration.ConfigurationManager.AppSettings("username").ToString()
            pass = System.Configuration.ConfigurationManager.AppSettings("password").ToString()

            ' Nine values. Index 7 is password and index 8 is errno, and the MaskForLog indices
            ' below depend on this order.
            Dim parameters() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, fund, branch, password, errno}
            Dim desparameters As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, fund,branch,password,errno"
            methodname = "IsPasswordmatch_Ktrackgo"

            Dim requeststring As String = Preparereqrespstring(methodname, parameters, desparameters)
            ' Blanks index 1 (Adminpassword) and index 7 (password). Fund, branch and errno are
            ' logged as received.
            responsestring = Preparereqrespstring(methodname, MaskForLog(parameters, 1, 7), desparameters)

            ds = obj.SmartService_InserLogRequest(fundparam, responsestring, "", "", "REQ", "Y")

            If Not requeststring = "" Then

                Dim dsadmin As DataSet = Checkvalidadmin_imei(parameters, desparameters)
                If dsadmin.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And dsadmin.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then

                    ' As in the login method, the arguments are passed without obj1.Decode.
                    encDataset = obj.Fn_IsPasswordmatch_Ktrackgo(fund, branch, password, errno)
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then

                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' On success no WriteLog call is made. Only the "RES" row with flag
                            ' "Y" is stored, carrying the masked request text.
                            respDataset = obj.SmartService_InserLogRequest(fundparam, "", responsestring, ds.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        Else
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(fundparam, "", responsestring, ds.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else

                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(fundparam, "", responsestring, ds.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response

                    End If
                Else
                    serialize = New JavaScriptSerializer
                    ' Gives the same code 130 error as the login method whenever
                    ' Checkvalidadmin_imei does not report "500"/"Sucess".
                    response = serialize.Serialize(ToDictionary(obj.GetErrorcode(130, "The Userid/newpassword is empty")))
                    respDataset = obj.SmartService_InserLogRequest(fundparam, "", responsestring, ds.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response

                End If
            Else
                ' Reached only when the request string is empty. It serializes the current value
                ' of the encDataset field.
                serialize = New JavaScriptSerializer
                response = serialize.Serialize(ToDictionary(encDataset))
                respDataset = obj.SmartService_InserLogRequest(fundparam, "", responsestring, ds.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                Return response
            End If


        Catch ex As Exception
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' Uses the local ds captured at request logging. If that DataSet is still empty,
                ' the inner catch swallows the failure.
                respDataset = obj.SmartService_InserLogRequest(fundparam, "", responsestring, ds.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Unlike the two methods above, it stores the request row in the dsreq field and passes its
    ''' KMR_Slno to the business call. It logs the JSON response itself in the response row and,
    ''' when the admin check fails, returns the serialized dsadmin result.
    ''' </summary>
    Function GetNCTKtrackgo(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, fund As String, ByVal requid As String, ByVal reqsource As String) As String Implements ISmartService.GetNCTKtrackgo
        Try
            ' Only the six common values go into the array, so requid and reqsource are neither
            ' logged nor passed to Checkvalidadmin_imei.
            Dim parameters() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, fund}
            Dim desparameters As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, fund"
            methodname = "GetNCT_Ktrackgo"
            Dim requeststring As String = Preparereqrespstring(methodname, parameters, desparameters)
            ' With only index 1 hidden, Adminpassword is the sole blanked value.
            responsestring = Preparereqrespstring(methodname, MaskForLog(parameters, 1), desparameters)
            ' dsreq is a class field rather than a local. The catch block reads it to find the
            ' request key.
            dsreq = obj.SmartService_InserLogRequest(fundparam, responsestring, "", "", "REQ", "Y")
            If Not requeststring = "" Then
                Dim dsadmin As DataSet = Checkvalidadmin_imei(parameters, desparameters)
                If dsadmin.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And dsadmin.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' Passes the request row's KMR_Slno and the fund after obj1.Decode. The admin
                    ' and device values are used only for the admin check.
                    encDataset = obj.fn_GetNCTKtrackgo(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(fund))
                    If encDataset.Tables.Count > 1 Then
                        ' The two branches below cover both outcomes of the Error_Code test, with
                        ' "0" going to the success branch.
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))

                            ' Here the response row stores the serialized JSON response, whereas
                            ' the first two methods store the masked request string.
                            respDataset = obj.SmartService_InserLogRequest(fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response

                    End If
                Else
                    serialize = New JavaScriptSerializer
                    ' Returns the admin-check DataSet itself as JSON, so the caller sees whatever
                    ' error code and message Checkvalidadmin_imei produced.
                    response = serialize.Serialize(ToDictionary(dsadmin))
                    respDataset = obj.SmartService_InserLogRequest(fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' Reads KMR_Slno from the dsreq field. The inner catch keeps a logging failure
                ' from replacing the Code0115 response.
                respDataset = obj.SmartService_InserLogRequest(fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Follows the same flow as GetNCTKtrackgo. It hands the request key and 23 decoded business
    ''' fields to obj.Emandate_BilldeskData and returns the serialized result.
    ''' </summary>
    Function enachregdbilldesk(adminusername As String, adminpassword As String, imei As String, os As String, apkver As String, fund As String, name As String, email As String, contact As String, bank_code As String, bank_acno As String, bank_ifsc As String, userid As String, pan As String, txnamount As String, startdate As String, enddate As String, siamount As String, InvDistFlag As String, arncode As String, modulename As String, requid As String, reqsource As String, branch As String, customfund As String, acno As String, frequency As String, BankName As String) As String Implements ISmartService.enachregdbilldesk
        Try
            ' Holds 28 values in the order of desparameters. The five admin and device values come
            ' first, and Checkvalidadmin_imei reads the array in that order.
            Dim parameters() As String = {adminusername, adminpassword, imei, os, apkver, fund, name, email, contact, bank_code, bank_acno, bank_ifsc, userid, pan, txnamount, startdate, enddate, siamount, InvDistFlag, arncode, modulename, requid, reqsource, branch, customfund, acno, frequency, BankName}
            Dim desparameters As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Name, Email, Contact, Bank_Code, Bank_Acno, Bank_ifsc, UserId, Pan, TxnAmount, StartDate, EndDate, siamount, InvDistFlag, arncode, modulename, requid, reqsource, branch, customfund, acno, frequency, BankName"
            methodname = "enachregdbilldesk"
            Dim requeststring As String = Preparereqrespstring(methodname, parameters, desparameters)
            ' Only index 1 (adminpassword) is blanked, so the other 27 values appear in the
            ' request log as received.
            responsestring = Preparereqrespstring(methodname, MaskForLog(parameters, 1), desparameters)
            dsreq = obj.SmartService_InserLogRequest(fundparam, responsestring, "", "", "REQ", "Y")
            If Not requeststring = "" Then

                Dim dsadmin As DataSet = Checkvalidadmin_imei(parameters, desparameters)
                If dsadmin.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And dsadmin.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' Arguments are matched by position. Every business field goes through
                    ' obj1.Decode, so reordering them here or in the parameter list changes which
                    ' value lands in which column.
                    encDataset = obj.Emandate_BilldeskData(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(fund), obj1.Decode(name), obj1.Decode(email), obj1.Decode(contact), obj1.Decode(bank_code), obj1.Decode(bank_acno), obj1.Decode(bank_ifsc), obj1.Decode(userid), obj1.Decode(pan), obj1.Decode(txnamount), obj1.Decode(startdate), obj1.Decode(enddate), obj1.Decode(siamount), obj1.Decode(InvDistFlag), obj1.Decode(arncode), obj1.Decode(modulename), obj1.Decode(requid), obj1.Decode(reqsource), obj1.Decode(branch), obj1.Decode(customfund), obj1.Decode(acno), obj1.Decode(frequency), obj1.Decode(BankName))

                    ' Uses the same success rule as the other methods: more than one table plus
                    ' Error_Code "0" in the first.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response

                    End If
                Else
                    serialize = New JavaScriptSerializer
                    ' Serializes dsadmin unchanged, as GetNCTKtrackgo does, instead of a fixed
                    ' error code.
                    response = serialize.Serialize(ToDictionary(dsadmin))
                    respDataset = obj.SmartService_InserLogRequest(fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' If request logging never set dsreq here, this reads whatever the field already
                ' holds. Any failure is absorbed by the inner catch.
                respDataset = obj.SmartService_InserLogRequest(fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Returns a copy of values with each listed index replaced by an empty string, and leaves the
    ''' input array untouched. An empty hidden list returns a plain copy. A repeated index simply
    ''' blanks the same slot again. An index at or beyond values.Length throws
    ''' IndexOutOfRangeException, which each caller's Try turns into a Code0115 response.
    ''' </summary>
    Private Shared Function MaskForLog(values() As String, ParamArray hidden() As Integer) As String()
        ' Clone gives a new array holding the same string references. Because strings are
        ' immutable, writing String.Empty into the copy cannot change the caller's array, which is
        ' still needed with its real values for the admin check and business call.
        Dim copy() As String = CType(values.Clone(), String())
        For Each i As Integer In hidden
            copy(i) = String.Empty
        Next
        Return copy
    End Function
End Class
