Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Web.UI.WebControls
Imports System.Web.UI.MasterPage
Imports System.Data
Imports System.Data.OleDb
Imports System.Net.Mail
Imports System.ServiceModel
Imports System.Web
Imports System.ServiceModel.Web
Imports System.ServiceModel.Activation
Imports System.Web.Script.Serialization
Imports System.Web.Mail
Imports Newtonsoft.Json
Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' Registers an account-statement mail-back request through the Mob_AcstMailbackReg stored
    ''' procedure and answers with a fixed message. Unlike the logged methods, it writes no request
    ''' or reply log and runs no admin or IMEI check. Every input except the two dates is decoded
    ''' and passed straight to the procedure. The reply table uses the column names ErrorCode and
    ''' Message, not Error_Code and Error_Message.
    ''' </summary>
    Public Function AccountFolioInsertData(ByVal fund As String, ByVal arncode As String, ByVal acno As String, ByVal email As String, ByVal pswd As String, ByVal fdt As String, ByVal tdt As String, ByVal detailed As String, ByVal flag As String) As String Implements ISmartService.AccountFolioInsertData
        Dim strcon As String = ""
        Dim Msg As String = ""
        Dim DsInsert As New DataSet()
        Dim dtable As New DataSet()
        Dim msgvalue As New DataSet()
        Try
            ' Both dates are decoded and then parsed by Convert.ToDateTime using the server's
            ' current culture. Text that does not parse throws before any database work, so the
            ' caller gets the ErrorCode 100 reply.
            Dim fromdate As Date = Convert.ToDateTime(obj1.Decode(fdt))
            Dim todate As Date = Convert.ToDateTime(obj1.Decode(tdt))
            ' The connection string comes from the KBOLT app setting and is decoded by
            ' TamperProofStringDecode with KBCONSTR as its second argument. A missing setting
            ' makes ToString throw, and the call ends in the Catch.
            Dim encodedConnection As String = System.Configuration.ConfigurationSettings.AppSettings("KBOLT").ToString()
            strcon = TamperProofStringDecode(encodedConnection, "KBCONSTR")
            ' Using closes the connection on every exit, including the Return inside the block and
            ' any exception thrown after Open.
            Using con As New SqlConnection(strcon)
            Dim sdp As New SqlDataAdapter()
            Dim cmd As New SqlCommand()
            cmd.Connection = con
            cmd.CommandText = "Mob_AcstMailbackReg"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.AddWithValue("@fund", obj1.Decode(fund))
            cmd.Parameters.AddWithValue("@arncode", obj1.Decode(arncode))
            cmd.Parameters.AddWithValue("@acno", obj1.Decode(acno))
            cmd.Parameters.AddWithValue("@emailid", obj1.Decode(email))
            cmd.Parameters.AddWithValue("@password", obj1.Decode(pswd))
            cmd.Parameters.AddWithValue("@fromdate", fromdate)
            cmd.Parameters.AddWithValue("@todate", todate)
            cmd.Parameters.AddWithValue("@detailed", obj1.Decode(detailed))
            cmd.Parameters.AddWithValue("@flag", obj1.Decode(flag))
            ' CommandTimeout is in seconds, so the procedure may run for up to 1000 seconds (1000
            ' / 60 ≈ 16.7 minutes) before SqlCommand gives up and the Catch takes over.
            cmd.CommandTimeout = 1000
            Dim dsDetails As New SqlDataAdapter()
            con.Open()
            sdp.SelectCommand = cmd
            ' Fill runs the procedure and puts its result sets into dtable. The reply below does
            ' not depend on dtable, so a run that gets past Fill answers ErrorCode "0" with the
            ' fixed message.
            sdp.Fill(dtable)
            ' The reply is built by hand as a single table named Table, with two string columns
            ' and one row. ToDictionary then turns msgvalue into the JSON shape the client reads.
            Dim dtbl As DataTable = msgvalue.Tables.Add("Table")
            Dim column As New DataColumn("ErrorCode")
            column.DataType = Type.GetType("System.String")
            dtbl.Columns.Add(column)
            Dim column1 As New DataColumn("Message")
            column1.DataType = Type.GetType("System.String")
            dtbl.Columns.Add(column1)
            Dim dw1 As DataRow = dtbl.NewRow()
            dw1("Message") = "Your Account satement will be sent to your mail id"
            dw1("ErrorCode") = "0"
            dtbl.Rows.Add(dw1)
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(msgvalue))
            Return response
            End Using
        Catch ex As Exception
            ' The Catch builds the same one-row table with ErrorCode "100" and a fixed message.
            ' The exception text is not sent back, unlike the code 115 replies elsewhere in the
            ' class.
            Dim dtbl As DataTable = msgvalue.Tables.Add("Table")
            Dim column As New DataColumn("ErrorCode")
            column.DataType = Type.GetType("System.String")
            dtbl.Columns.Add(column)
            Dim column1 As New DataColumn("Message")
            column1.DataType = Type.GetType("System.String")
            dtbl.Columns.Add(column1)
            Dim dw1 As DataRow = dtbl.NewRow()
            dw1("Message") = "An Error Occured While Processing Your Request"
            dw1("ErrorCode") = "100"
            dtbl.Rows.Add(dw1)
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(msgvalue))
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Returns the e-mail details held for an account number, as JSON from the getEmailID
    ''' procedure. It writes no log and runs no admin check, and neither argument is decoded. Fund
    ''' names the app setting that holds the encoded connection string, and acno goes to the
    ''' procedure as received.
    ''' </summary>
    Public Function RegMailID(ByVal Fund As String, ByVal acno As String) As String Implements ISmartService.RegMailID
        Dim DsInsert As New DataSet()
        Dim dtable As New DataSet()
        Dim strcon As String = ""
        Try
            ' A Fund value with no matching app setting gives Nothing here. Calling ToString on it
            ' throws, so the caller gets the code 115 reply carrying that exception's message.
            Dim encodedConnection As String = System.Configuration.ConfigurationManager.AppSettings(Fund).ToString()

            strcon = TamperProofStringDecode(encodedConnection, "KBCONSTR")
            Using con As New SqlConnection(strcon)
            Dim sdp As New SqlDataAdapter()
            Dim cmd As New SqlCommand()
            Dim ds As New DataSet()
            cmd.Connection = con
            cmd.CommandText = "getEmailID"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.AddWithValue("@acno", acno)
            cmd.CommandTimeout = 1000
            Dim dsDetails As New SqlDataAdapter()
            con.Open()
            ' ExecuteNonQuery runs getEmailID once and Fill runs it again. Only the result sets of
            ' the Fill run reach ds and the reply.
            cmd.ExecuteNonQuery()
            sdp.SelectCommand = cmd
            ' Fill leaves the already open connection open, and the Using block closes it after
            ' Return. The tables the procedure returns are serialised without change.
            sdp.Fill(ds)
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(ds))
            Return response
            End Using
        Catch ex As Exception
            ' Any failure, whether in configuration, in decoding the connection string or in SQL,
            ' becomes a code 115 reply built by GetErrorcode with the exception message. Nothing
            ' is logged on this path.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Returns notifications for a distributor PAN. It logs the request, checks the admin login and
    ''' device through Checkvalidadmin_imei, and calls fngetnotifications_dist with the request's
    ''' KMR_Slno and the decoded PAN. It then logs the reply and returns the lookup DataSet as JSON.
    ''' Fundparam goes to every log call undecoded.
    ''' </summary>
    Public Function GetNotifications_Distributor(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Pan As String) As String Implements ISmartService.GetNotifications_Distributor
        Try
            ' prm(5) declares indices 0 to 5, which is six slots. Each slot must line up with the
            ' name at the same position in parameters, because Preparereqrespstring and
            ' Checkvalidadmin_imei both receive the pair.
            Dim prm(5) As String
            prm(0) = Adminusername
            prm(1) = Adminpassword
            prm(2) = IMEI
            prm(3) = OS
            prm(4) = APKVer
            prm(5) = Pan
            Dim parameters As String = "Adminusername, Adminpassword, IMEI, OS, APKVer,Pan"
            ' methodname, responsestring, dsreq, encDataset, serialize and response are class
            ' members, not locals. The Catch reads whatever values they hold, so these assignments
            ' must come before any step that can throw if the error log is to refer to this
            ' request.
            methodname = "GetNotifications_Distributor"

            responsestring = Preparereqrespstring(methodname, prm, parameters)
            ' The request row is written before validation, so rejected calls still get a
            ' KMR_Slno. That number keys the lookup and each reply log below.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            ' With an empty request string, no branch runs and the function reaches End Function
            ' without a Return. VB then returns Nothing for the String result, and no reply is
            ' logged.
            If responsestring <> "" Then

                Dim ds1 As DataSet = Checkvalidadmin_imei(prm, parameters)
                ' VB evaluates both sides of And. Only the exact pair "500" and "Sucess" lets the
                ' lookup run; for any other pair, ds1 itself is returned to the caller.
                If ds1.Tables(0).Rows(0)("Error_Code").ToString = "500" And ds1.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' Only the PAN is decoded, for the lookup. The login fields reach
                    ' Checkvalidadmin_imei as received.
                    encDataset = obj.fngetnotifications_dist(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Pan))
                    ' A result with only one table is answered and logged as a failure without its
                    ' Error_Code being read. With two or more tables, row 0 of table 0 must exist
                    ' and carry an Error_Code column.
                    If encDataset.Tables.Count > 1 Then
                        ' "0" counts as success and is logged with "Y" and no WriteLog. Every
                        ' other code is logged with "N" and also passed to WriteLog under the
                        ' reply row's KMR_Slno.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' This reply log stores responsestring, the request text, and not the
                            ' JSON reply, which differs from GenerateDistLinks.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    ' The client receives ds1 as it stands, so the error code and message set by
                    ' Checkvalidadmin_imei become the reply.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds1))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response

                End If

            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' Failures while logging here, such as dsreq having no row to read, are swallowed so
            ' that they cannot replace the code 115 reply built above.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response

        End Try
    End Function
    ''' <summary>
    ''' Returns brokerage details for a fund, a requester and an agent through GetBrokerageDetails
    ''' in obj. It uses the same log, admin-check, lookup and reply steps as
    ''' GetNotifications_Distributor. Fund, ReqBy and Agent are decoded only for the lookup; the
    ''' admin check and request string see them as received.
    ''' </summary>
    Public Function GetBrokerageDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal ReqBy As String, ByVal Agent As String) As String Implements ISmartService.GetBrokerageDetails
        Try
            ' prm(7) gives eight slots, indices 0 to 7, matching the eight names in parameters in
            ' order.
            Dim prm(7) As String
            prm(0) = Adminusername
            prm(1) = Adminpassword
            prm(2) = IMEI
            prm(3) = OS
            prm(4) = APKVer
            prm(5) = Fund
            prm(6) = ReqBy
            prm(7) = Agent
            Dim parameters As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, ReqBy, Agent"
            methodname = "GetBrokerageDetails"

            responsestring = Preparereqrespstring(methodname, prm, parameters)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then

                Dim ds1 As DataSet = Checkvalidadmin_imei(prm, parameters)
                If ds1.Tables(0).Rows(0)("Error_Code").ToString = "500" And ds1.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' The KMR_Slno from the request log is passed first, followed by the three
                    ' decoded inputs in the order Fund, ReqBy, Agent.
                    encDataset = obj.GetBrokerageDetails(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(ReqBy), obj1.Decode(Agent))
                    If encDataset.Tables.Count > 1 Then
                        ' EncryptionFlag is read before Error_Code is checked, so table 0 must
                        ' have that column. If it is missing, the indexer throws and the call ends
                        ' in the code 115 reply even when Error_Code is "0". The value is stored
                        ' in the member flag.
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString()
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds1))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response

                End If

            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response

        End Try
    End Function
    ''' <summary>
    ''' Returns the status of mail-back requests for a user and agent from a given date, through
    ''' GetMailBackRequestStatus in obj. It uses the same logged, admin-checked flow as the other
    ''' distributor methods in this class.
    ''' </summary>
    Public Function GetMailBackRequestStatus(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVER As String, ByVal UserId As String, ByVal Agent As String, ByVal FromDate As String) As String Implements ISmartService.GetMailBackRequestStatus
        Try
            ' prm(7) holds eight values, indices 0 to 7, in the same order as the names listed in
            ' parameters.
            Dim prm(7) As String
            prm(0) = Adminusername
            prm(1) = Adminpassword
            prm(2) = IMEI
            prm(3) = OS
            prm(4) = APKVER
            prm(5) = UserId
            prm(6) = Agent
            prm(7) = FromDate

            Dim parameters As String = "Adminusername, Adminpassword, IMEI, OS, APKVER, UserId, Agent, FromDate"
            methodname = "GetMailBackRequestStatus"

            responsestring = Preparereqrespstring(methodname, prm, parameters)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then

                Dim ds1 As DataSet = Checkvalidadmin_imei(prm, parameters)
                If ds1.Tables(0).Rows(0)("Error_Code").ToString = "500" And ds1.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' FromDate is decoded but stays a string here. Unlike the dates in
                    ' AccountFolioInsertData, it is not converted with Convert.ToDateTime before
                    ' the call.
                    encDataset = obj.GetMailBackRequestStatus(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(UserId), obj1.Decode(Agent), obj1.Decode(FromDate))
                    If encDataset.Tables.Count > 1 Then
                        ' As in GetBrokerageDetails, table 0 must carry an EncryptionFlag column
                        ' before the Error_Code branch is reached.
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString()
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' A failed admin check returns ds1 unchanged and is logged with "N" under the
                    ' request's KMR_Slno.
                    response = serialize.Serialize(ToDictionary(ds1))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response

                End If

            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response

        End Try
    End Function
    ''' <summary>
    ''' Sends a notification serial number and a flag to fngetnotificationFlag_update_dist, both
    ''' decoded. It uses the same request log, admin check, reply log and JSON reply as the other
    ''' distributor methods.
    ''' </summary>
    Public Function NotificationUpdateRead_Distributor(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal SlNo As String, ByVal Flag As String) As String Implements ISmartService.NotificationUpdateRead_Distributor
        Try
            ' prm(6) holds seven values, indices 0 to 6. Adding an input means extending both the
            ' array and the parameters text at the same position.
            Dim prm(6) As String
            prm(0) = Adminusername
            prm(1) = Adminpassword
            prm(2) = IMEI
            prm(3) = OS
            prm(4) = APKVer
            prm(5) = SlNo
            ' VB names ignore case, so the parameter Flag hides the member flag inside this
            ' method. An assignment to flag here would change the argument, not the member.
            prm(6) = Flag
            Dim parameters As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, SlNo, Flag"
            methodname = "NotificationUpdateRead_Distributor"

            responsestring = Preparereqrespstring(methodname, prm, parameters)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then

                Dim ds1 As DataSet = Checkvalidadmin_imei(prm, parameters)
                If ds1.Tables(0).Rows(0)("Error_Code").ToString = "500" And ds1.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' SlNo and Flag are decoded only for the update call. The request string and
                    ' admin check receive them as they arrived.
                    encDataset = obj.fngetnotificationFlag_update_dist(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(SlNo), obj1.Decode(Flag))
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds1))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response

                End If

            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' The code 115 reply carries the exception message, and the logs below use the
            ' responsestring and dsreq values held at the time of the failure.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response

        End Try
    End Function

End Class
