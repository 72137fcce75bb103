' Provides database lookups and a WhatsApp send check for the GetData partial class. Each query
' method reads an encoded connection string from appSettings, decodes it with
' TamperProofStringDecode, runs one stored procedure through a SqlDataAdapter, renames the result
' tables to Dtinformation and DtData, and returns the DataSet. Seven methods use a fixed settings
' key (KARVYMFS or KBOLT), while the cost and PAN folio lookups use the fund code itself as the
' key. checkWhatsappMessage chains CheckResponse_whatsapp, checkConsent and WhatsappMessageSend to
' decide whether a template is sent, and reports the result as a one-row table. Every method
' catches its own exceptions, logs them through WriteLog_WithRef and returns GetErrorcode(100,
' ...) instead of throwing.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.Common
Imports System.IO
Imports System.Security.Cryptography
Imports System.Configuration
Imports System.Web
Imports System.Xml.Serialization
Imports System.Net.Mail
Imports System.Web.Mail
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Math
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports Microsoft.Reporting.WebForms
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Web.Script.Serialization


Partial Public Class GetData


#Region "Whatsapp Consent And Templates "
    ''' <summary>
    ''' Decides whether a WhatsApp template goes to mobno and returns a DataSet describing the
    ''' outcome. With whatsappflag "W" in any case, the message is sent without checking consent;
    ''' otherwise the stored opt flags and the live consent reply must both allow it. The caller
    ''' gets one of four results: a DtMessageResponse row (status, code, message), a
    ''' DtConsentResponse row when consent is not TRUE, the lookup's own DataSet when its columns
    ''' are missing, or the code 100 error set if anything throws. The remaining parameters are
    ''' passed unchanged to WhatsappMessageSend.
    ''' </summary>
    Public Function checkWhatsappMessage(Reqno As String, mobno As String, msgtype As String, source As String, tmpltname As String, locale As String, policy As String, invdistflg As String, entdt As String, ihno As String, amt As String, apiheader As String, fund As String, trtype As String, folio As String, scheme As String, toscheme As String, untamtflag As String, umrno As String, bankname As String, urn As String, whatsappflag As String) As DataSet
        Try
            ' Each of the three names gets its own new DataSet. DScheckResponse is replaced by the
            ' lookup result on the next line, dsOptin carries the message outcome and objDataset
            ' carries the consent outcome.
            Dim objDataset, dsOptin, DScheckResponse As New DataSet
            Dim dr As DataRow
            Dim drConsent As DataRow
            ' The stored opt lookup runs before the flag test, so it also happens on the direct
            ' "W" path, where its result is never read. A database failure inside it comes back as
            ' an error DataSet, not an exception.
            DScheckResponse = CheckResponse_whatsapp(mobno)
            Dim responseconsent As String = ""
            Dim messageJsonReturn As String
            Dim outJsonMessage As JObject
            Dim Rawdata As JObject

            Dim dtConsentResponse As DataTable
            Dim dtMessageResponse As DataTable


            ' One table serves every message-outcome return; dr is created here and filled by
            ' whichever branch finishes.
            dtMessageResponse = New DataTable()
            dtMessageResponse.Columns.Add("response_Status")
            dtMessageResponse.Columns.Add("response_Code")
            dtMessageResponse.Columns.Add("response_Message")
            dr = dtMessageResponse.NewRow

            messageJsonReturn = ""

            ' Direct-send path that skips all consent checks. For example, "w" becomes "W" and
            ' sends at once, while "N" or "" falls through to the opt checks; a Nothing flag
            ' throws in ToUpper and ends in the catch.
            If whatsappflag.ToUpper() = "W" Then
                messageJsonReturn = WhatsappMessageSend(Reqno, mobno, msgtype, source, tmpltname, locale, policy, invdistflg, entdt, ihno, amt, apiheader, fund, trtype, folio, scheme, toscheme, untamtflag, umrno, bankname, urn) 'Send Message via message gateway
                ' Under Visual Basic string comparison Nothing equals "", so this test passes only
                ' for a non-empty gateway reply; an empty reply is reported as not opted.
                If messageJsonReturn <> "" Or messageJsonReturn <> Nothing Then
                    ' The gateway reply must be valid JSON; a parse error goes to the catch and
                    ' yields code 100.
                    outJsonMessage = JObject.Parse(messageJsonReturn)
                    dr("response_Status") = outJsonMessage.Root("status")

                    ' On "failure" the code and text come from the nested error object. Any other
                    ' status leaves response_Code empty and copies the top-level message.
                    If outJsonMessage.Root("status") = "failure" Then
                        dr("response_Code") = outJsonMessage.Root("error")("code")
                        dr("response_Message") = outJsonMessage.Root("error")("message")
                    Else
                        dr("response_Message") = outJsonMessage.Root("message")
                    End If
                    dtMessageResponse.Rows.Add(dr)
                    ' dsOptin has no tables yet, so the added table is index 0 and can be renamed
                    ' by position.
                    dsOptin.Tables.Add(dtMessageResponse)
                    dsOptin.Tables(0).TableName = "DtMessageResponse"
                    Return dsOptin
                Else
                    ' Code "1" with this text is the shared not-opted answer. It is also used when
                    ' a send after consent returns nothing and when the stored flags are not both
                    ' Y.
                    dr("response_Status") = "failure"
                    dr("response_Code") = "1"
                    dr("response_Message") = "Whatsapp is not opted"
                    dtMessageResponse.Rows.Add(dr)
                    dsOptin.Tables.Add(dtMessageResponse)
                    dsOptin.Tables(0).TableName = "DtMessageResponse"
                    Return dsOptin
                End If
            End If

            ' Both columns must exist in the first result table. If either is missing, the lookup's
            ' own answer (its error code) is returned.
            If DScheckResponse.Tables(0).Columns.Contains("opt") = True And DScheckResponse.Tables(0).Columns.Contains("Netcoreopt") = True Then

                ' Only the first row is read, and both flags must be exactly "Y" (case-sensitive).
                ' An empty first table makes Rows(0) throw, which ends in the catch with code 100.
                If DScheckResponse.Tables(0).Rows(0)("opt").ToString() = "Y" And DScheckResponse.Tables(0).Rows(0)("Netcoreopt").ToString() = "Y" Then

                    ' checkConsent is called only after the stored flags pass. Its reply must
                    ' parse as JSON with a status and either an error object or data.wa_optin.
                    responseconsent = checkConsent(mobno)


                    Rawdata = JObject.Parse(responseconsent)
                    ' Error_Code mirrors the consent status: "1" for a failure reply, "0"
                    ' otherwise.
                    dtConsentResponse = New DataTable()
                    dtConsentResponse.Columns.Add("Error_Code")
                    dtConsentResponse.Columns.Add("response_Status")
                    dtConsentResponse.Columns.Add("response_Code")
                    dtConsentResponse.Columns.Add("response_optinStatus")

                    ' Only a number whose consent reads TRUE is sent the message; any other gets the
                    ' consent table below without a send.
                    Dim optedIn As Boolean = Rawdata.Root("status") <> "failure" AndAlso Rawdata.Root("data")("wa_optin").ToString().ToUpper() = "TRUE"
                    ' The AndAlso in optedIn stops data.wa_optin being read on a failure reply,
                    ' where the fields read are in the error object instead. When the send runs,
                    ' its reply stays in messageJsonReturn and is parsed further down.
                    If optedIn Then messageJsonReturn = WhatsappMessageSend(Reqno, mobno, msgtype, source, tmpltname, locale, policy, invdistflg, entdt, ihno, amt, apiheader, fund, trtype, folio, scheme, toscheme, untamtflag, umrno, bankname, urn) 'Send Message via message gateway

                    ' This branch runs in two cases: consent was not given, so it can be reported,
                    ' or a send returned a non-empty reply. An opted-in number whose send came
                    ' back empty goes to the Else branch and gets the not-opted answer. Example:
                    ' wa_optin "false" gives optedIn False, so the consent row is built and
                    ' returned without any send.
                    If messageJsonReturn <> "" Or messageJsonReturn <> Nothing Or Not optedIn Then
                        drConsent = dtConsentResponse.NewRow

                        drConsent("response_Status") = Rawdata.Root("status")


                        ' A failed consent reply puts the service's error message in
                        ' response_optinStatus, so the TRUE test below fails and the consent table
                        ' is returned.
                        If Rawdata.Root("status") = "failure" Then
                            drConsent("response_Code") = Rawdata.Root("error")("code")
                            drConsent("response_optinStatus") = Rawdata.Root("error")("message")
                            drConsent("Error_Code") = "1"
                        Else
                            drConsent("response_optinStatus") = Rawdata.Root("data")("wa_optin")
                            drConsent("Error_Code") = "0"
                        End If

                        dtConsentResponse.Rows.Add(drConsent)
                        ' objDataset has no tables yet, which makes this table index 0 for the
                        ' checks that follow.
                        objDataset.Tables.Add(dtConsentResponse)
                        objDataset.Tables(0).TableName = "DtConsentResponse"

                        If objDataset.Tables(0).Columns.Contains("response_optinStatus") = True Then

                            ' The stored value is compared after ToUpper, so "true" and "True"
                            ' both match. A match here implies optedIn was True, so
                            ' messageJsonReturn holds the non-empty send reply parsed next.
                            If objDataset.Tables(0).Rows(0)("response_optinStatus").ToString().ToUpper() = "TRUE" Then
                                'Send message request
                                outJsonMessage = JObject.Parse(messageJsonReturn)
                                dr("response_Status") = outJsonMessage.Root("status")

                                If outJsonMessage.Root("status") = "failure" Then
                                    dr("response_Code") = outJsonMessage.Root("error")("code")
                                    dr("response_Message") = outJsonMessage.Root("error")("message")
                                Else
                                    dr("response_Message") = outJsonMessage.Root("message")
                                End If
                                ' The consent table built above is not part of this result; only
                                ' the message outcome is returned.
                                dtMessageResponse.Rows.Add(dr)
                                dsOptin.Tables.Add(dtMessageResponse)
                                dsOptin.Tables(0).TableName = "DtMessageResponse"
                                Return dsOptin
                            Else
                                ' Consent did not read TRUE, so the caller gets DtConsentResponse.
                                ' Its Error_Code separates a failed consent call ("1") from an
                                ' explicit non-TRUE answer ("0").
                                Return objDataset
                            End If

                        End If

                    Else
                        ' Reached when consent was TRUE but the gateway returned an empty reply.
                        dr("response_Status") = "failure"
                        dr("response_Code") = "1"
                        dr("response_Message") = "Whatsapp is not opted"
                        dtMessageResponse.Rows.Add(dr)
                        dsOptin.Tables.Add(dtMessageResponse)
                        dsOptin.Tables(0).TableName = "DtMessageResponse"
                        Return dsOptin
                    End If

                Else
                    ' The stored flags are not both "Y", so neither a consent call nor a send is
                    ' made.
                    dr("response_Status") = "failure"
                    dr("response_Code") = "1"
                    dr("response_Message") = "Whatsapp is not opted"
                    dtMessageResponse.Rows.Add(dr)
                    dsOptin.Tables.Add(dtMessageResponse)
                    dsOptin.Tables(0).TableName = "DtMessageResponse"
                    Return dsOptin
                End If

            Else
                Return DScheckResponse
            End If


        Catch ex As Exception
            Dim str As String
            ' Only the mobile number is logged as the reference; the other inputs are not
            ' recorded.
            str = String.Concat("mobNo=", mobno)
            WriteLog_WithRef("checkWhatsappMessage", ex.Message, ex.Source, DateTime.Now.ToString, "checkWhatsappMessage", str)
            ' The caller receives the same error code, 100, that the query methods below pass to
            ' GetErrorcode.
            Return GetErrorcode(100, "checkWhatsappMessageError occured while processing the Request")

        End Try
    End Function

    ''' <summary>
    ''' Runs Ktrack_WhatsappResponse for one mobile number against the KARVYMFS database.
    ''' checkWhatsappMessage reads columns opt and Netcoreopt from the first table of this result. A
    ''' missing settings key makes ToString on Nothing throw, which the catch turns into the error
    ''' set.
    ''' </summary>
    Public Function CheckResponse_whatsapp(ByVal mobNo As String) As DataSet
        Try
            'Encode.
            Dim objEncode As EncodingDecoding = New EncodingDecoding

            ' Create instance of data set
            Dim objGetAMCCount As New DataSet

            ' Create sql server command
            Dim objOLEDBCmd As New SqlClient.SqlCommand

            'Create instance of connection and command object
            Dim strKBCONSTR As String

            'Read Encrypted Database connection Sting from Configuration file 
            strKBCONSTR = ConfigurationManager.AppSettings("KARVYMFS").ToString

            'Create connection object
            Dim objConnection As SqlConnection = New SqlConnection(TamperProofStringDecode(strKBCONSTR, "KBCONSTR"))
            ' Create data adapter
            Dim objOLEBDBAdapter As SqlDataAdapter = New SqlDataAdapter("Ktrack_WhatsappResponse", objConnection)

            ' Set command type to store procedure
            objOLEBDBAdapter.SelectCommand.CommandType = CommandType.StoredProcedure

            'Add select command parameter

            objOLEBDBAdapter.SelectCommand.Parameters.Add("@Mobile", SqlDbType.VarChar, 15).Value = mobNo
            ' The 1000-second timeout covers the procedure run by Fill. Fill opens the connection
            ' and closes it again, so no explicit Open or Close is needed.
            objOLEBDBAdapter.SelectCommand.CommandTimeout = 1000
            ' Fill dataset.
            objOLEBDBAdapter.Fill(objGetAMCCount)
            ' When the procedure returns two or more result sets, the first two are renamed and
            ' any later ones keep their default names. With zero result sets, Tables(0) in the
            ' Else branch throws and the catch returns the error set.
            If objGetAMCCount.Tables.Count > 1 Then

                objGetAMCCount.Tables(0).TableName = "Dtinformation"
                objGetAMCCount.Tables(1).TableName = "DtData"

            Else

                objGetAMCCount.Tables(0).TableName = "Dtinformation"

            End If

            Return objGetAMCCount

        Catch ex As Exception

            ' The log entry is tagged ktrack_whatsapp_optinout_save and carries the mobile number
            ' as its reference.
            WriteLog_WithRef("CheckResponse_whatsapp", ex.Message, ex.Source, DateTime.Now.ToString, "ktrack_whatsapp_optinout_save", "mobNo=" & mobNo)

            Return GetErrorcode(100, "CheckResponse_whatsappError occured while processing the Request")
        Finally
        End Try
    End Function

#End Region


    ''' <summary>
    ''' Looks up an agent by fund and agent code through Ktrack_AgentName on the KBOLT database.
    ''' ReqNo only tags the log entry and prefixes the error message.
    ''' </summary>
    Public Function GetAgentName(ByVal ReqNo As String, ByVal fund As String, ByVal agentcode As String) As DataSet
        Try
            'Encode.
            Dim objEncode As EncodingDecoding = New EncodingDecoding

            ' Create instance of data set
            Dim objGetAMCCount As New DataSet

            ' Create sql server command
            Dim objOLEDBCmd As New SqlClient.SqlCommand

            'Create instance of connection and command object
            Dim strKBCONSTR As String

            'Read Encrypted Database connection Sting from Configuration file 
            strKBCONSTR = ConfigurationManager.AppSettings("KBOLT").ToString

            'Create connection object
            Dim objConnection As SqlConnection = New SqlConnection(TamperProofStringDecode(strKBCONSTR, "KBCONSTR"))
            ' Create data adapter
            Dim objOLEBDBAdapter As SqlDataAdapter = New SqlDataAdapter("Ktrack_AgentName", objConnection)

            ' Set command type to store procedure
            objOLEBDBAdapter.SelectCommand.CommandType = CommandType.StoredProcedure

            'Add select command parameter
            objOLEBDBAdapter.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar, 50).Value = fund
            objOLEBDBAdapter.SelectCommand.Parameters.Add("@Agentcode", SqlDbType.VarChar, 50).Value = agentcode
            objOLEBDBAdapter.SelectCommand.CommandTimeout = 1000
            ' Fill dataset.
            objOLEBDBAdapter.Fill(objGetAMCCount)
            ' Same naming rule as CheckResponse_whatsapp: the first result set becomes
            ' Dtinformation and the second DtData.
            If objGetAMCCount.Tables.Count > 1 Then

                objGetAMCCount.Tables(0).TableName = "Dtinformation"
                objGetAMCCount.Tables(1).TableName = "DtData"

            Else

                objGetAMCCount.Tables(0).TableName = "Dtinformation"

            End If

            Return objGetAMCCount

        Catch ex As Exception

            ' The error text is ReqNo followed directly by a fixed message. For example, ReqNo
            ' "R1" gives "R1Error occured while processing the Request" with no separator.
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "ktrack_whatsapp_optinout_save", "Fund=" & fund & ",AgentCode=" & agentcode)

            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Checks a PAN against a custom fund through ktrack_valid_pan on the KARVYMFS database.
    ''' modulename and userid are not sent to the procedure; they appear only in the error log
    ''' reference.
    ''' </summary>
    Public Function validatePan(ByVal ReqNo As String, ByVal pan As String, ByVal customfund As String, ByVal modulename As String, ByVal userid As String) As DataSet
        Try
            'Encode.
            Dim objEncode As EncodingDecoding = New EncodingDecoding

            ' Create instance of data set
            Dim objGetAMCCount As New DataSet

            ' Create sql server command
            Dim objOLEDBCmd As New SqlClient.SqlCommand

            'Create instance of connection and command object
            Dim strKBCONSTR As String

            'Read Encrypted Database connection Sting from Configuration file 
            strKBCONSTR = ConfigurationManager.AppSettings("KARVYMFS").ToString

            'Create connection object
            Dim objConnection As SqlConnection = New SqlConnection(TamperProofStringDecode(strKBCONSTR, "KBCONSTR"))
            ' Create data adapter
            Dim objOLEBDBAdapter As SqlDataAdapter = New SqlDataAdapter("ktrack_valid_pan", objConnection)

            ' Set command type to store procedure
            objOLEBDBAdapter.SelectCommand.CommandType = CommandType.StoredProcedure

            'Add select command parameter
            objOLEBDBAdapter.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = pan
            ' @pan and @customfund are both VarChar(10), so SqlClient sends at most ten characters
            ' of each.
            objOLEBDBAdapter.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            objOLEBDBAdapter.SelectCommand.CommandTimeout = 1000
            ' Fill dataset.
            objOLEBDBAdapter.Fill(objGetAMCCount)
            ' The table naming matches the other lookups, so callers can read Dtinformation
            ' whatever the number of result sets.
            If objGetAMCCount.Tables.Count > 1 Then

                objGetAMCCount.Tables(0).TableName = "Dtinformation"
                objGetAMCCount.Tables(1).TableName = "DtData"

            Else

                objGetAMCCount.Tables(0).TableName = "Dtinformation"

            End If

            Return objGetAMCCount

        Catch ex As Exception

            ' The reference is built in query-string form,
            ' "Pan=...&Customfund=...&Modulename=...&Userid=...", so every input can be traced in
            ' the log.
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "ktrack_valid_pan", "Pan=" & pan & "&Customfund=" & customfund & "&Modulename=" & modulename & "&Userid=" & userid)

            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Validates a user by PAN, fund, folio and bank through ktrack_valid_pan_folio_bank on
    ''' KARVYMFS. As in validatePan, modulename and userid reach only the log.
    ''' </summary>
    Public Function validateuserbyPanFolioBank(ByVal ReqNo As String, ByVal pan As String, ByVal fund As String, ByVal folio As String, ByVal bank As String, ByVal customfund As String, ByVal modulename As String, ByVal userid As String) As DataSet
        Try
            'Encode.
            Dim objEncode As EncodingDecoding = New EncodingDecoding

            ' Create instance of data set
            Dim objGetAMCCount As New DataSet

            ' Create sql server command
            Dim objOLEDBCmd As New SqlClient.SqlCommand

            'Create instance of connection and command object
            Dim strKBCONSTR As String

            'Read Encrypted Database connection Sting from Configuration file 
            strKBCONSTR = ConfigurationManager.AppSettings("KARVYMFS").ToString

            'Create connection object
            Dim objConnection As SqlConnection = New SqlConnection(TamperProofStringDecode(strKBCONSTR, "KBCONSTR"))
            ' Create data adapter
            Dim objOLEBDBAdapter As SqlDataAdapter = New SqlDataAdapter("ktrack_valid_pan_folio_bank", objConnection)

            ' Set command type to store procedure
            objOLEBDBAdapter.SelectCommand.CommandType = CommandType.StoredProcedure

            'Add select command parameter
            objOLEBDBAdapter.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = pan
            objOLEBDBAdapter.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 10).Value = fund
            ' The folio is capped at 28 characters and the bank name at 100, while PAN, fund and
            ' custom fund are capped at 10.
            objOLEBDBAdapter.SelectCommand.Parameters.Add("@folio", SqlDbType.VarChar, 28).Value = folio
            objOLEBDBAdapter.SelectCommand.Parameters.Add("@bank", SqlDbType.VarChar, 100).Value = bank
            objOLEBDBAdapter.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            objOLEBDBAdapter.SelectCommand.CommandTimeout = 1000
            ' Fill dataset.
            objOLEBDBAdapter.Fill(objGetAMCCount)
            ' With a single result set only Dtinformation exists, so callers must not assume
            ' DtData is present.
            If objGetAMCCount.Tables.Count > 1 Then

                objGetAMCCount.Tables(0).TableName = "Dtinformation"
                objGetAMCCount.Tables(1).TableName = "DtData"

            Else

                objGetAMCCount.Tables(0).TableName = "Dtinformation"

            End If

            Return objGetAMCCount

        Catch ex As Exception

            ' All seven inputs are written to the log reference, joined with ampersands.
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "ktrack_valid_pan_folio_bank", "Pan=" & pan & "&Fund=" & fund & "&Folio=" & folio & "&Bank=" & bank & "&customfund=" & customfund & "&Modulename=" & modulename & "&Userid=" & userid)

            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Loads the dashboard for a user list and a frequency through Ktrack_Dashboard_KTRACKGO on the
    ''' KBOLT database.
    ''' </summary>
    Public Function Dashboard_Krackgo(ByVal ReqNo As String, ByVal frequency As String, ByVal userid As String) As DataSet
        Try
            'Encode.
            Dim objEncode As EncodingDecoding = New EncodingDecoding

            ' Create instance of data set
            Dim objGetAMCCount As New DataSet

            ' Create sql server command
            Dim objOLEDBCmd As New SqlClient.SqlCommand

            'Create instance of connection and command object
            Dim strKBCONSTR As String

            'Read Encrypted Database connection Sting from Configuration file 
            strKBCONSTR = ConfigurationManager.AppSettings("KBOLT").ToString

            'Create connection object
            Dim objConnection As SqlConnection = New SqlConnection(TamperProofStringDecode(strKBCONSTR, "KBCONSTR"))
            ' Create data adapter
            Dim objOLEBDBAdapter As SqlDataAdapter = New SqlDataAdapter("Ktrack_Dashboard_KTRACKGO", objConnection)

            ' Set command type to store procedure
            objOLEBDBAdapter.SelectCommand.CommandType = CommandType.StoredProcedure

            'Add select command parameter
            objOLEBDBAdapter.SelectCommand.Parameters.Add("@Frequency", SqlDbType.VarChar, 1).Value = frequency.ToUpper()
            ' The frequency set just above is upper-cased before sending; for example, "m" goes
            ' out as "M". Only one character fits its VarChar(1) size, and a Nothing frequency
            ' throws in ToUpper and ends in the catch. @uid accepts up to 5000 characters.
            objOLEBDBAdapter.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar, 5000).Value = userid
            objOLEBDBAdapter.SelectCommand.CommandTimeout = 1000
            ' Fill dataset.
            objOLEBDBAdapter.Fill(objGetAMCCount)
            ' Result tables are renamed as in the other lookups.
            If objGetAMCCount.Tables.Count > 1 Then

                objGetAMCCount.Tables(0).TableName = "Dtinformation"
                objGetAMCCount.Tables(1).TableName = "DtData"

            Else

                objGetAMCCount.Tables(0).TableName = "Dtinformation"

            End If

            Return objGetAMCCount

        Catch ex As Exception

            ' The log tag is Ktrack_Dashboard_Kboltgo, with frequency and user id as the
            ' reference.
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "Ktrack_Dashboard_Kboltgo", "Frequency=" & frequency & "&Userid=" & userid)

            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function
    Public Function Dashboard_Krackgo_new(ByVal ReqNo As String, ByVal fund As String, ByVal trdate As String, ByVal branch As String, ByVal requid As String, ByVal reqsource As String, ByVal Frequency As String) As DataSet
        Try
            'Encode.
            Dim objEncode As EncodingDecoding = New EncodingDecoding

            ' Create instance of data set
            Dim objGetAMCCount As New DataSet

            ' Create sql server command
            Dim objOLEDBCmd As New SqlClient.SqlCommand

            'Create instance of connection and command object
            Dim strKBCONSTR As String

            'Read Encrypted Database connection Sting from Configuration file 
            strKBCONSTR = ConfigurationManager.AppSettings("KBOLT").ToString

            'Create connection object
            Dim objConnection As SqlConnection = New SqlConnection(TamperProofStringDecode(strKBCONSTR, "KBCONSTR"))
            ' Create data adapter
            Dim objOLEBDBAdapter As SqlDataAdapter = New SqlDataAdapter("Ktrack_Dist_Dashboard_Kboltgo", objConnection)

            ' Set command type to store procedure
            objOLEBDBAdapter.SelectCommand.CommandType = CommandType.StoredProcedure

            'Add select command parameter
            objOLEBDBAdapter.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 5).Value = fund
            ' @trdate has no declared size, so SqlClient sizes it from the value. The date goes
            ' through as text in whatever format the caller supplies.
            objOLEBDBAdapter.SelectCommand.Parameters.Add("@trdate", SqlDbType.VarChar).Value = trdate
            objOLEBDBAdapter.SelectCommand.Parameters.Add("@branch", SqlDbType.VarChar, 20).Value = branch
            objOLEBDBAdapter.SelectCommand.Parameters.Add("@userid", SqlDbType.VarChar, 100).Value = requid
            ' Unlike Dashboard_Krackgo, Frequency is passed as given, without upper-casing.
            objOLEBDBAdapter.SelectCommand.Parameters.Add("@frequency", SqlDbType.VarChar, 100).Value = Frequency
            objOLEBDBAdapter.SelectCommand.CommandTimeout = 1000
            ' Fill dataset.
            objOLEBDBAdapter.Fill(objGetAMCCount)
            If objGetAMCCount.Tables.Count > 1 Then

                objGetAMCCount.Tables(0).TableName = "Dtinformation"
                objGetAMCCount.Tables(1).TableName = "DtData"

            Else

                objGetAMCCount.Tables(0).TableName = "Dtinformation"

            End If

            Return objGetAMCCount

        Catch ex As Exception

            ' The log reference records fund, date, branch and user id, but not the frequency.
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "Ktrack_Dist_Dashboard_Kboltgo", "fund=" & fund & "&trdate=" & trdate & "&branch=" & branch & "&userid=" & requid)

            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Runs ktrack_ComputeCost_Acl for one account of a fund as of a date. The fund code doubles as
    ''' the appSettings key, so each fund resolves to its own connection string. A fund with no
    ''' matching key makes ToString on Nothing throw, and the catch logs it and returns code 100.
    ''' </summary>
    Public Function ComputeCost_Acl_Ktrackgo(ByVal ReqNo As String, ByVal Fund As String, ByVal Acno As String, ByVal DateVal As String) As DataSet
        Try
            'Encode.
            Dim objEncode As EncodingDecoding = New EncodingDecoding

            ' Create instance of data set
            Dim objGetAMCCount As New DataSet

            ' Create sql server command
            Dim objOLEDBCmd As New SqlClient.SqlCommand

            'Create instance of connection and command object
            Dim strKBCONSTR As String

            'Read Encrypted Database connection Sting from Configuration file 
            strKBCONSTR = ConfigurationManager.AppSettings(Fund).ToString

            'Create connection object
            Dim objConnection As SqlConnection = New SqlConnection(TamperProofStringDecode(strKBCONSTR, "KBCONSTR"))
            ' Create data adapter
            Dim objOLEBDBAdapter As SqlDataAdapter = New SqlDataAdapter("ktrack_ComputeCost_Acl", objConnection)

            ' Set command type to store procedure
            objOLEBDBAdapter.SelectCommand.CommandType = CommandType.StoredProcedure

            'Add select command parameter
            objOLEBDBAdapter.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 4).Value = Fund
            ' @i_Fund, just above, is VarChar(4); the account number and date are unsized and sent
            ' as text.
            objOLEBDBAdapter.SelectCommand.Parameters.Add("@i_Acno", SqlDbType.VarChar).Value = Acno
            objOLEBDBAdapter.SelectCommand.Parameters.Add("@i_Date", SqlDbType.VarChar).Value = DateVal
            objOLEBDBAdapter.SelectCommand.CommandTimeout = 1000
            ' Fill dataset.
            objOLEBDBAdapter.Fill(objGetAMCCount)
            ' Result tables are renamed as in the other lookups.
            If objGetAMCCount.Tables.Count > 1 Then

                objGetAMCCount.Tables(0).TableName = "Dtinformation"
                objGetAMCCount.Tables(1).TableName = "DtData"

            Else

                objGetAMCCount.Tables(0).TableName = "Dtinformation"

            End If

            Return objGetAMCCount

        Catch ex As Exception

            ' Fund, account and date are all kept in the log reference.
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "ktrack_ComputeCost_Acl", "Fund=" & Fund & "&Acno=" & Acno & "&DateVal=" & DateVal)

            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Lists folios for a PAN within a fund and branch through Ktrack_PanNoQry_Kboltgo. Like
    ''' ComputeCost_Acl_Ktrackgo, it picks the connection string by fund code and fails the same way
    ''' when that key is missing.
    ''' </summary>
    Public Function PANFolio_Ktrackgo(ByVal ReqNo As String, ByVal Fund As String, ByVal Branch As String, ByVal Pan As String) As DataSet
        Try
            'Encode.
            Dim objEncode As EncodingDecoding = New EncodingDecoding

            ' Create instance of data set
            Dim objGetAMCCount As New DataSet

            ' Create sql server command
            Dim objOLEDBCmd As New SqlClient.SqlCommand

            'Create instance of connection and command object
            Dim strKBCONSTR As String

            'Read Encrypted Database connection Sting from Configuration file 
            strKBCONSTR = ConfigurationManager.AppSettings(Fund).ToString

            'Create connection object
            Dim objConnection As SqlConnection = New SqlConnection(TamperProofStringDecode(strKBCONSTR, "KBCONSTR"))
            ' Create data adapter
            Dim objOLEBDBAdapter As SqlDataAdapter = New SqlDataAdapter("Ktrack_PanNoQry_Kboltgo", objConnection)

            ' Set command type to store procedure
            objOLEBDBAdapter.SelectCommand.CommandType = CommandType.StoredProcedure

            'Add select command parameter
            objOLEBDBAdapter.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 10).Value = Fund
            objOLEBDBAdapter.SelectCommand.Parameters.Add("@branch", SqlDbType.VarChar, 50).Value = Branch
            ' The PAN is sent in the parameter named @pangno, capped at 50 characters like the
            ' branch.
            objOLEBDBAdapter.SelectCommand.Parameters.Add("@pangno", SqlDbType.VarChar, 50).Value = Pan
            objOLEBDBAdapter.SelectCommand.CommandTimeout = 1000
            ' Fill dataset.
            objOLEBDBAdapter.Fill(objGetAMCCount)
            If objGetAMCCount.Tables.Count > 1 Then

                objGetAMCCount.Tables(0).TableName = "Dtinformation"
                objGetAMCCount.Tables(1).TableName = "DtData"

            Else

                objGetAMCCount.Tables(0).TableName = "Dtinformation"

            End If

            Return objGetAMCCount

        Catch ex As Exception

            ' The log tag is Ktrack_PANFolio, with fund, branch and PAN as the reference.
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, DateTime.Now.ToString, "Ktrack_PANFolio", "Fund=" & Fund & "&Branch=" & Branch & "&Pan=" & Pan)

            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function

End Class
