' Serves four operations: branch address lookup, complaint registration, KYC fund code lookup and
' a PAN check against KRA, all with one request pattern. Each operation packs its inputs into arr
' and params and turns them into responsestring with Preparereqrespstring. It logs that as a REQ
' row and only then checks the admin credentials and IMEI with Checkvalidadmin_imei. Inputs are
' decoded with obj1.Decode before the data calls on obj, and the resulting DataSet is serialized
' to JSON through ToDictionary and JavaScriptSerializer. Paths that return a response try to write
' a RES row tied to the request's KMR_Slno, flagged Y on success and N otherwise, and the N paths
' also call WriteLog. The working values (methodname, responsestring, dsreq, encDataset,
' serialize, response, respDataset) are assigned but not declared in these methods, so they live
' outside each call.
Imports System.ServiceModel
Imports System.Data
Imports System.Web.Script.Serialization
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.Reporting.WebForms
Imports System.Xml

Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' Returns the branch data for an encoded city and an encoded latitude and longitude. The
    ''' result is the JSON of whatever DataSet obj.GetBranchAddress produces, or of the admin check
    ''' or error code when an earlier step fails.
    ''' </summary>
    Public Function GetBranchAddress(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal i_City As String, ByVal latde As String, ByVal longtde As String) As String Implements ISmartService.GetBranchAddress


        Dim arr() As String
        Dim params As String
        Dim resp As String
        Dim dsAdminCheck As DataSet

        Try
            ' arr holds the values and params names them in the same order, and both go to
            ' Preparereqrespstring and Checkvalidadmin_imei. latde and longtde are not in arr, so
            ' they appear in neither the logged request nor the admin check.
            arr = {Adminusername, Adminpassword, IMEI, OS, APKVer, i_City}
            params = "Adminusername, Adminpassword, IMEI, OS, APKVer, i_City"
            methodname = "GetBranchAddress"
            responsestring = Preparereqrespstring(methodname, arr, params)

            ' The request row is written with flag Y before any validation, so rejected calls
            ' still leave a REQ row. The KMR_Slno in the first row of dsreq is what later RES rows
            ' point back to.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            resp = TamperProofStringDecode(pass, "KBCONSTR")

            ' When responsestring is empty no branch runs, the function reaches End Function and
            ' returns Nothing, and no RES row is written.
            If responsestring <> "" Then
                dsAdminCheck = Checkvalidadmin_imei(arr, params)

                ' The admin check passes only when Error_Code is "500" and Error_Message is
                ' exactly "Sucess". VB's And evaluates both operands, so both columns are read
                ' even when the code differs.
                If dsAdminCheck.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And dsAdminCheck.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then
                    ' Latitude and longitude are decoded and then parsed with Convert.ToDecimal
                    ' under the current culture. For example, "12.97" becomes 12.97 where the
                    ' decimal separator is a period. Text that does not parse throws, and the
                    ' catch answers with Code0115.
                    encDataset = obj.GetBranchAddress(obj1.Decode(i_City), Convert.ToDecimal(obj1.Decode(latde)), Convert.ToDecimal(obj1.Decode(longtde)))

                    ' A usable result has at least two tables, with a status row first. With one
                    ' table or none, the else branch serializes the DataSet unchanged and logs it
                    ' with N. If the first table has no rows, Rows(0) throws and the catch handles
                    ' it.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then

                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' A success writes only the RES row, flag Y, linked to the request's
                            ' KMR_Slno. WriteLog is not called on this path.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")


                            Return (response)

                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then

                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' A non-zero Error_Code still returns the data layer's DataSet as
                            ' JSON, but the RES row is flagged N.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            ' WriteLog receives the KMR_Slno of the RES row just inserted, not the
                            ' request's, and a timestamp formatted by the current culture.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return (response)

                        End If
                    Else
                        ' The DataSet has fewer than two tables, so no status row is read and the
                        ' response is logged as a failure.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return (response)
                    End If
                Else
                    ' A rejected admin check returns the contents of dsAdminCheck itself, so the
                    ' caller sees that check's code and message.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dsAdminCheck))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return (response)
                End If
            End If


        Catch ex As Exception

            serialize = New JavaScriptSerializer()
            ' The exception's message is placed in the Code0115 response, so the caller receives
            ' the exception text.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' The response is logged only when the request-log insert for this call ran and
            ' returned a row with KMR_Slno.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return (response)
        End Try

    End Function


    ''' <summary>
    ''' Records a complaint from twelve encoded fields and returns the JSON of the DataSet
    ''' obj.GetComplaint produces. Validation, logging and status handling follow the same steps as
    ''' GetBranchAddress.
    ''' </summary>
    Public Function GetComplaint(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal i_Fund As String, ByVal i_AcNo As String, ByVal i_AppNo As String, ByVal i_ChqNo As String, ByVal i_InvName As String, ByVal i_EmailID As String, ByVal i_QrySub As String, ByVal i_TrnDate As String, ByVal i_Comments As String, ByVal i_Selqry As String, ByVal i_ReqBy As String, ByVal i_Agent As String) As String Implements ISmartService.GetComplaint

        Dim arr() As String
        Dim params As String
        Dim resp As String
        Dim dsAdminCheck As DataSet

        Dim d_fund, d_acno, d_appno, d_chqno, d_invname, d_emailid, d_qrysub, d_trndate, d_comments, d_agent, d_reqby, d_selqry As String

        Try
            ' All seventeen inputs, credentials included, go into the logged request string and
            ' the admin check.
            arr = {Adminusername, Adminpassword, IMEI, OS, APKVer, i_Fund, i_AcNo, i_AppNo, i_ChqNo, i_InvName, i_EmailID, i_QrySub, i_TrnDate, i_Comments, i_Selqry, i_ReqBy, i_Agent}
            params = "Adminusername, Adminpassword, IMEI, OS, APKVer, i_Fund, i_AcNo, i_AppNo, i_ChqNo, i_InvName, i_EmailID, i_QrySub, i_TrnDate, i_Comments,i_Selqry, i_ReqBy, i_Agent"
            methodname = "GetComplaint"
            responsestring = Preparereqrespstring(methodname, arr, params)

            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            resp = TamperProofStringDecode(pass, "KBCONSTR")

            If responsestring <> "" Then
                dsAdminCheck = Checkvalidadmin_imei(arr, params)

                If dsAdminCheck.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And dsAdminCheck.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then

                    ' Each field is decoded on its own line. A value that fails to decode throws
                    ' before obj.GetComplaint runs, and the catch returns Code0115.
                    d_fund = obj1.Decode(i_Fund)
                    d_acno = obj1.Decode(i_AcNo)
                    d_appno = obj1.Decode(i_AppNo)
                    d_chqno = obj1.Decode(i_ChqNo)
                    d_invname = obj1.Decode(i_InvName)
                    d_emailid = obj1.Decode(i_EmailID)
                    d_qrysub = obj1.Decode(i_QrySub)
                    d_trndate = obj1.Decode(i_TrnDate)
                    d_comments = obj1.Decode(i_Comments)
                    d_selqry = obj1.Decode(i_Selqry)
                    d_agent = obj1.Decode(i_Agent)
                    d_reqby = obj1.Decode(i_ReqBy)

                    ' Agent is passed before reqby here, which is the reverse of this method's own
                    ' parameter order. Any change must keep this list matched to
                    ' obj.GetComplaint's signature.
                    encDataset = obj.GetComplaint(d_fund, d_acno, d_appno, d_chqno, d_invname, d_emailid, d_qrysub, d_trndate, d_comments, d_selqry, d_agent, d_reqby)
                    ' The same rule applies as for branch lookup: two or more tables are needed
                    ' before the first row's Error_Code decides between flag Y and flag N.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then

                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Success writes only the Y RES row; the failure branches below add
                            ' WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")


                            Return (response)

                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then

                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return (response)

                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return (response)
                    End If
                Else
                    ' A rejected admin check sends back dsAdminCheck, so complaint data is never
                    ' decoded or stored for that call.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dsAdminCheck))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return (response)
                End If
            End If

        Catch ex As Exception

            serialize = New JavaScriptSerializer()
            ' The error response carries ex.Message, and the nested Try keeps a failed log insert
            ' from replacing it.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return (response)
        End Try


    End Function


    ''' <summary>
    ''' Looks up KYC fund codes for one encoded fund and returns the JSON of obj.fnGetkycFundCode's
    ''' DataSet, with the same logging and status rules as the other operations.
    ''' </summary>
    Public Function GetkycFundCode(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal fund As String) As String Implements ISmartService.GetkycFundCode

        Dim arr() As String
        Dim params As String
        Dim resp As String
        Dim dsAdminCheck As DataSet

        Try


            arr = {Adminusername, Adminpassword, IMEI, OS, APKVer, fund}
            params = "Adminusername, Adminpassword, IMEI, OS, APKVer, fund"
            methodname = "GetkycFundCode"
            responsestring = Preparereqrespstring(methodname, arr, params)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            resp = TamperProofStringDecode(pass, "KBCONSTR")

            If responsestring <> "" Then
                dsAdminCheck = Checkvalidadmin_imei(arr, params)


                If dsAdminCheck.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And dsAdminCheck.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then
                    ' Only the fund is decoded; the credentials and device fields are used solely
                    ' for logging and the admin check.
                    encDataset = obj.fnGetkycFundCode(obj1.Decode(fund))

                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then

                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Flag Y marks the RES row as a success, linked to the request's
                            ' KMR_Slno.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")

                            Return (response)

                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then

                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return (response)

                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return (response)
                    End If
                Else
                    ' A rejected admin check returns dsAdminCheck and skips the fund lookup.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dsAdminCheck))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return (response)
                End If
            End If
        Catch ex As Exception

            serialize = New JavaScriptSerializer()
            ' Any exception, whether from decoding, the data call or a missing column, ends in
            ' this Code0115 response.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return (response)

        End Try

    End Function

    ''' <summary>
    ''' Checks a PAN in two stages. First obj.Primarypancheck screens the request; if it passes, the
    ''' PAN is searched through the KRA client and the status found is passed to obj.GetkraStatus.
    ''' The DataSet from the last stage that ran is returned as JSON.
    ''' </summary>
    Public Function ChkpanexistsinKRA_bkp02092021(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Userid As String, ByVal i_pan As String, ByVal Customfund As String, ByVal Modulename As String) As String Implements ISmartService.ChkpanexistsinKRA_bkp02092021

        Dim arr() As String
        Dim params As String
        Dim resp As String
        Dim dsAdminCheck As DataSet
        Dim objKRACheck As ValneTia.CheckKRA.CheckKRA
        Dim uc As ValneTia.CheckKRA.UserCredential
        Dim resultxml As String
        Dim strKRAStatus As String
        Dim strResponse As String
        Dim strKRANAme As String
        Dim strPanNo As String
        Dim sPrevkraStatus As String

        Try

            ' Modulename is not in arr, so it is missing from the logged request and the admin
            ' check, though it is decoded and passed to Primarypancheck.
            arr = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Userid, i_pan, Customfund}
            params = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Userid, i_pan, Customfund"
            ' Log rows for this operation carry the name ChkpanexistsinKRA rather than the
            ' function's own name.
            methodname = "ChkpanexistsinKRA"
            responsestring = Preparereqrespstring(methodname, arr, params)


            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            resp = TamperProofStringDecode(pass, "KBCONSTR")

            If responsestring <> "" Then
                dsAdminCheck = Checkvalidadmin_imei(arr, params)


                If dsAdminCheck.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And dsAdminCheck.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then

                    ' The KRA client and its credential object are built before Primarypancheck
                    ' runs, so they exist even when that check stops the flow.
                    objKRACheck = New ValneTia.CheckKRA.CheckKRA()
                    uc = New ValneTia.CheckKRA.UserCredential()
                    Dim ds As DataSet = New DataSet
                    ' These start empty so that an unregistered PAN, or a result with no rows,
                    ' reaches GetkraStatus with an empty status.
                    strKRAStatus = ""
                    strResponse = ""
                    strKRANAme = ""
                    strPanNo = ""
                    sPrevkraStatus = ""


                    uc.Username = "<KRA_SERVICE_USERNAME>"
                    uc.Password = "<KRA_SERVICE_PASSWORD>"
                    objKRACheck.UserCredentialValue = uc
                    ' The primary check gets decoded fund, PAN, user id, custom fund and module
                    ' name. Its DataSet decides whether the KRA search happens.
                    encDataset = obj.Primarypancheck(obj1.Decode(Fund), obj1.Decode(i_pan), obj1.Decode(Userid), obj1.Decode(Customfund), obj1.Decode(Modulename))

                    If encDataset.Tables.Count > 1 Then
                        ' The KRA search runs only when Error_Code is "0" and Error_Message is
                        ' exactly "Success". Otherwise the Primarypancheck DataSet goes straight
                        ' to the status handling below. With Error_Code "0" and any other message,
                        ' it is returned with flag Y.
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" And encDataset.Tables(0).Rows(0).Item("Error_Message").ToString() = "Success" Then
                            ' SinglePanSearch is given the decoded PAN and returns a string that
                            ' is either a fixed not-registered message or XML.
                            resultxml = objKRACheck.SinglePanSearch(obj1.Decode(i_pan), "<KRA_SEARCH_USER>", "<KRA_SEARCH_PASSCODE>")

                            ' Only this exact text is treated as not registered; any other text is
                            ' parsed as XML.
                            If resultxml <> "Pan Number Not Registered With Any KRA" Then
                                sPrevkraStatus = resultxml.ToString
                                Dim xmldoc As XmlDocument = New XmlDocument()
                                ' LoadXml throws on text that is not well-formed XML, and the
                                ' outer catch turns that into Code0115.
                                xmldoc.LoadXml(resultxml)

                                ' ReadXml infers tables from the XML structure, so Tables(0) is
                                ' the first inferred table. The KRA and Status columns must exist
                                ' there, or the reads below throw.
                                ds.ReadXml(New XmlNodeReader(xmldoc))


                                ' Only the first row is read. When the first table is empty, the
                                ' status stays empty.
                                If ds.Tables(0).Rows.Count > 0 Then

                                    strKRANAme = ds.Tables(0).Rows(0)("KRA").ToString()
                                    strKRAStatus = ds.Tables(0).Rows(0)("Status").ToString()
                                End If

                            Else

                                If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then

                                    serialize = New JavaScriptSerializer()
                                    response = serialize.Serialize(ToDictionary(encDataset))
                                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                                    Return (response)

                                End If
                            End If

                            ' A PAN with no KRA registration reaches here with strKRAStatus
                            ' still empty, so GetkraStatus gets an empty status. Fund and
                            ' the PAN are both decoded.
                            encDataset = obj.GetkraStatus(strKRAStatus, obj1.Decode(Fund), obj1.Decode(i_pan))

                        End If
                    End If


                    ' This checks whichever DataSet was last assigned: GetkraStatus's when the
                    ' search ran, otherwise Primarypancheck's. For example, if Primarypancheck
                    ' returns "0"/"Success", the XML has Status in its first row, and GetkraStatus
                    ' returns two tables with Error_Code "0", the RES row is flagged Y.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then

                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")

                            Return (response)

                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then

                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return (response)

                        End If
                    Else
                        ' Fewer than two tables from either stage lands here and is logged as a
                        ' failure.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return (response)
                    End If
                Else
                    ' A rejected admin check returns before any KRA client call is made.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dsAdminCheck))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return (response)
                End If
            End If


        Catch ex As Exception

            serialize = New JavaScriptSerializer()
            ' XML, decoding and data errors from both stages all return Code0115 with the
            ' exception text.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return (response)
        End Try

    End Function
End Class
