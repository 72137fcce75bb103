' Sends templated WhatsApp notifications for mutual fund transactions and reads e-mandate, bank,
' profile-completion and nominee data from SQL Server, and deletes nominee entries. The messaging
' method builds a nested JSON body from the transaction type, posts it to an endpoint taken from
' configuration, and returns the raw response text. The data methods each call one stored
' procedure through a SqlDataAdapter on a connection string read from AppSettings and decoded by
' TamperProofStringDecode, then return the filled DataSet. On any exception every method writes a
' log entry and returns the result of GetErrorcode(100, ...) instead of throwing.
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Web.Script.Serialization

Partial Public Class GetData

    ''' <summary>
    ''' Picks a template name and an ordered attribute list from trtype (and untamtflag for
    ''' switches), wraps them with the recipient fields and posts the result; the response body is
    ''' returned unchanged as a string.
    ''' </summary>
    Public Function WhatsappMessageSend(ByVal Reqno As String, ByVal mobno As String, ByVal msgtype As String, ByVal source As String, ByVal tmpltname As String, ByVal locale As String, ByVal policy As String, ByVal invdistflg As String, ByVal entdt As String, ByVal ihno As String, ByVal amt As String, ByVal apiheader As String, ByVal fund As String, ByVal trtype As String, ByVal folio As String, ByVal scheme As String, ByVal toscheme As String, ByVal untamtflag As String, ByVal umrno As String, ByVal bankname As String, ByVal urn As String) As String
        Try
            ' The second assignment replaces the first, so outgoing connections from this process
            ' are left on TLS 1.2 only.
            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Ssl3
            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            ' The configured base URL must end with a separator, because "message/" is appended
            ' directly to it.
            Dim WhatsappURL As String = ConfigurationManager.AppSettings("WhatsappURL") & "message/"
            Dim request As HttpWebRequest = WebRequest.Create(WhatsappURL)
            request.Method = "POST"
            request.UserAgent = "api-explorer-client"
            ' The Authorization header comes from configuration, while the apiheader argument is
            ' sent separately inside the JSON body as "x-apiheader".
            request.Headers.Add("Authorization", ConfigurationManager.AppSettings("WhatsappHeader"))
            Dim Dict As New Dictionary(Of String, Object)()
            Dim DictTyp As New Dictionary(Of String, Object)()
            Dim Dictlang As New Dictionary(Of String, Object)()
            Dim DictToday As New Dictionary(Of String, String)
            DictTyp("recipient_whatsapp") = mobno
            DictTyp("recipient_type") = "Individual"
            DictTyp("message_type") = msgtype
            DictTyp("source") = source
            DictTyp("x-apiheader") = apiheader
            Dim JsonSerialz As JavaScriptSerializer = New JavaScriptSerializer()

            ' The language block always carries locale "en" and policy "deterministic", whatever
            ' is passed in.
            DictToday("locale") = "en"
            DictToday("policy") = "deterministic"

            Dim ObjDict As New Dictionary(Of String, List(Of String))()
            ' Any invdistflg other than "I" or "A" (case-insensitive) leaves the audience word as
            ' "investor"; a Nothing flag throws here and ends in the catch block.
            Dim objttype As String = "investor"
            If invdistflg.ToUpper = "I" Then
                objttype = "investor"
            ElseIf invdistflg.ToUpper = "A" Then
                objttype = "consultant"
            End If
            Dim lst As New List(Of String)()
            ' Each branch fixes both the template name and the order of values in the attribute
            ' array. Example: trtype "pur", invdistflg "a" gives name "add_purchase_msg" and
            ' attributes ["consultant", entdt, scheme, folio, amt]. Comparisons use ToUpper, so
            ' input case does not matter.
            If trtype.ToUpper = "PUR" Then

                lst.Add(objttype)
                lst.Add(entdt)
                lst.Add(scheme)
                lst.Add(folio)
                lst.Add(amt)
                Dictlang("name") = "add_purchase_msg"
            ElseIf trtype.ToUpper = "REDU" Then
                lst.Add(objttype)
                lst.Add(entdt)
                lst.Add(amt)
                lst.Add(scheme)
                lst.Add(folio)
                Dictlang("name") = "redemption_units_msg"
            ElseIf trtype.ToUpper = "REDA" Then
                lst.Add(objttype)
                lst.Add(entdt)
                lst.Add(amt)
                lst.Add(scheme)
                lst.Add(folio)
                Dictlang("name") = "redemption_amount_msg"
            ElseIf trtype.ToUpper = "NEW" Then
                lst.Add(objttype)
                lst.Add(entdt)
                lst.Add(scheme)
                lst.Add(fund)
                lst.Add(amt)
                Dictlang("name") = "new_purchase_msg"
            ElseIf trtype.ToUpper = "STP" Then
                lst.Add(objttype)
                lst.Add(entdt)
                lst.Add(scheme)
                lst.Add(toscheme)
                Dictlang("name") = "stp_msg"

            ElseIf trtype.ToUpper = "SWP" Then
                lst.Add(objttype)
                lst.Add(entdt)
                lst.Add(scheme)

                Dictlang("name") = "swp_msg_new"
            ElseIf trtype.ToUpper = "LTOP" Or trtype.ToUpper = "LTOF" Or trtype.ToUpper = "SWOP" Or trtype.ToUpper = "SWOF" Then
                ' Both switch variants send the same six values in the same order; only the
                ' template name differs. A flag other than "U" or "A" adds nothing.
                If untamtflag.ToUpper = "U" Then

                    lst.Add(objttype)
                    lst.Add(entdt)
                    lst.Add(scheme)
                    lst.Add(toscheme)
                    lst.Add(folio)
                    lst.Add(amt)
                    Dictlang("name") = "switch_for_units_msg"
                ElseIf untamtflag.ToUpper = "A" Then
                    lst.Add(objttype)
                    lst.Add(entdt)
                    lst.Add(scheme)
                    lst.Add(toscheme)
                    lst.Add(folio)
                    lst.Add(amt)
                    Dictlang("name") = "switch_for_amount_msg_new"
                End If
            ElseIf trtype.ToUpper = "SINI_KOTM" Then
                lst.Add(objttype)
                lst.Add(entdt)
                lst.Add(scheme)
                lst.Add(umrno)
                Dictlang("name") = "new_registration_sip_kotm_msg"
            ElseIf trtype.ToUpper = "SIN_KOTM" Then
                lst.Add(objttype)
                lst.Add(entdt)
                lst.Add(amt)
                lst.Add(scheme)
                lst.Add(umrno)
                Dictlang("name") = "new_registration_sip_kotm_with_payment_msg"
            ElseIf trtype.ToUpper = "ISIP_KOTM" Then
                lst.Add(objttype)
                lst.Add(entdt)
                lst.Add(scheme)
                lst.Add(umrno)
                lst.Add(folio)
                Dictlang("name") = "sip_kotm_msg"
            ElseIf trtype.ToUpper = "SINI" Then
                lst.Add(objttype)
                lst.Add(entdt)
                lst.Add(scheme)
                lst.Add(urn)
                lst.Add(bankname)
                Dictlang("name") = "sip_without_payment_msg"
            ElseIf trtype.ToUpper = "SIN" Then
                ' Unlike the other SIP branches, this one puts amt before scheme and entdt after
                ' scheme.
                lst.Add(objttype)

                lst.Add(amt)
                lst.Add(scheme)
                lst.Add(entdt)
                lst.Add(urn)
                lst.Add(bankname)
                Dictlang("name") = "sip_with_payment_msg"
            ElseIf trtype.ToUpper = "ISIP" Then
                lst.Add(objttype)
                lst.Add(entdt)
                lst.Add(scheme)
                lst.Add(folio)
                lst.Add(urn)
                lst.Add(bankname)
                Dictlang("name") = "sip_existing_folio_msg"
            End If

            ' If no branch matched, the list is empty and Dictlang has no "name" key, so the
            ' request still goes out with an empty attribute array and no template name.
            ObjDict("attributes") = lst
            Dictlang("attributes") = ObjDict("attributes")
            Dictlang("language") = DictToday
            ' Both "type_template" and "message" are one-element lists, so the JSON holds arrays:
            ' {"message":[{...recipient fields..., "type_template":[{"name":...,
            ' "attributes":[...], "language":{...}}]}]}.
            DictTyp("type_template") = New List(Of Object) From {Dictlang}
            Dict("message") = New List(Of Object) From {DictTyp}
            Dim requestJSON1 As String = JsonSerialz.Serialize(Dict)
            ' Strips any raw carriage return and line feed characters from the serialized text so
            ' the body is a single line.
            requestJSON1 = requestJSON1.Replace(Microsoft.VisualBasic.vbCr, "").Replace(Microsoft.VisualBasic.vbLf, "")

            request.ContentType = "application/json"
            ' ASCII encoding replaces any non-ASCII character (for example in a scheme or bank
            ' name) with "?"; ContentLength is set from the encoded byte count so it matches what
            ' is written.
            Dim byteArray As Byte() = System.Text.Encoding.ASCII.GetBytes(requestJSON1)
            request.ContentLength = byteArray.Length
            Dim dataStream As Stream = request.GetRequestStream()
            dataStream.Write(byteArray, 0, byteArray.Length)
            dataStream.Close()
            ' GetResponse throws a WebException for error status codes, which sends control to the
            ' catch block rather than returning the error body.
            Dim response As HttpWebResponse = request.GetResponse()
            Dim responseStream As Stream = response.GetResponseStream()
            Dim reader = New StreamReader(responseStream)
            Dim ResMsg As String = reader.ReadToEnd()
            reader.Close()

            Return ResMsg
        Catch ex As Exception

            ' Only the mobile number is logged as context; the caller receives the GetErrorcode
            ' result instead of the endpoint's reply.
            WriteLog_WithRef("WhatsappMessageSend", ex.Message, ex.Source, Date.Now.ToString, "WhatsappMessageSend", "mobNo=" & mobno)
            Return GetErrorcode(100, "WhatsappMessageSendError occured while processing the Request")

        End Try
    End Function
    ''' <summary>
    ''' Runs the e-mandate fund lookup for one ihno; the other parameters go only into logging or
    ''' are not passed to the procedure.
    ''' </summary>
    Public Function getenachfunds(ByVal Reqno As String, ByVal ihno As String, ByVal modulename As String, ByVal requid As String, ByVal reqsource As String) As DataSet
        Try
            Dim ds As New DataSet
            Dim Cmd As SqlCommand = New SqlCommand
            Dim CnString As String = ConfigurationManager.AppSettings("KBOLT").ToString
            Dim Con As SqlConnection = New SqlConnection(TamperProofStringDecode(CnString, "KBCONSTR"))
            ' Fill opens the closed connection itself and closes it again afterwards, so no
            ' explicit Open or Close is needed.
            Dim adat As SqlDataAdapter = New SqlDataAdapter("ktrack_EnachBilldesk_get", Con)
            adat.SelectCommand.CommandType = CommandType.StoredProcedure
            adat.SelectCommand.Parameters.Add("@ihno", SqlDbType.VarChar, 20).Value = ihno

            adat.SelectCommand.CommandTimeout = 1000
            adat.Fill(ds)
            ' Callers find results by name: the first result set is always "Dtinformation" and a
            ' second, when returned, "DtData". A procedure returning no result set makes Tables(0)
            ' throw, which ends in the catch block.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If

            Return ds
        Catch ex As Exception
            Dim UserValuesforLog As String = Reqno & "," & ihno
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString, "getenachfunds", UserValuesforLog)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        End Try
    End Function
    ''' <summary>
    ''' Returns bank names for a PAN within one fund, with the same table-naming convention as
    ''' getenachfunds.
    ''' </summary>
    Public Function getbanknames_bypan(ByVal Reqno As String, ByVal fund As String, ByVal pan As String, ByVal modulename As String, ByVal requid As String, ByVal reqsource As String) As DataSet
        Try
            Dim ds As New DataSet
            Dim Cmd As SqlCommand = New SqlCommand
            Dim CnString As String = ConfigurationManager.AppSettings("KBOLT").ToString
            Dim Con As SqlConnection = New SqlConnection(TamperProofStringDecode(CnString, "KBCONSTR"))
            Dim adat As SqlDataAdapter = New SqlDataAdapter("ktrack_getbanknames_bypan", Con)
            adat.SelectCommand.CommandType = CommandType.StoredProcedure
            adat.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 10).Value = fund
            adat.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 25).Value = pan

            adat.SelectCommand.CommandTimeout = 1000
            adat.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If

            Return ds
        Catch ex As Exception
            Dim UserValuesforLog As String = Reqno & "," & fund & "," & pan
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString, "getbanknames_bypan", UserValuesforLog)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        End Try
    End Function

    ''' <summary>
    ''' The integer acno is bound to a VarChar parameter and converted to text when the command
    ''' runs. Tables keep their default names here, unlike the methods above.
    ''' </summary>
    Function Getktrack_checkprofile_completion(ByVal reqno As String, ByVal pan As String, ByVal customfund As String, ByVal acno As Integer, ByVal profile_folio_flag As String) As DataSet
        Try
            Dim ec As New EncodingDecoding
            Dim ds As New DataSet
            Dim Cmd As SqlCommand = New SqlCommand
            Dim CnString As String = ConfigurationManager.AppSettings("KBOLT").ToString
            Dim Con As SqlConnection = New SqlConnection(TamperProofStringDecode(CnString, "KBCONSTR"))
            Dim adat As SqlDataAdapter = New SqlDataAdapter("ktrack_profile_completion_status", Con)
            adat.SelectCommand.CommandType = CommandType.StoredProcedure
            adat.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = pan
            adat.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            adat.SelectCommand.Parameters.Add("@acno", SqlDbType.VarChar, 20).Value = acno
            adat.SelectCommand.Parameters.Add("@profile_folio_flag", SqlDbType.VarChar, 10).Value = profile_folio_flag
            adat.SelectCommand.CommandTimeout = 1000
            adat.Fill(ds)
            Return ds
        Catch ex As Exception
            Dim UserValuesforLog As String = reqno & "," & pan & "," & customfund & "," & acno

            ' This path uses WriteLog without a request reference; reqno appears only inside the
            ' logged value string.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "ktrack_profile_completion_status", UserValuesforLog)
            Return GetErrorcode(100, reqno & " Error occured while processing the Request")
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Reads nominee details from the database named by the "rmftest" setting rather than "KBOLT",
    ''' though the same decode key is used.
    ''' </summary>
    Function Ktrack_GetNCTNomineeDetails(ByVal reqno As String, ByVal pan As String) As DataSet
        Try
            Dim ec As New EncodingDecoding
            Dim ds As New DataSet
            Dim Cmd As SqlCommand = New SqlCommand
            Dim CnString As String = ConfigurationManager.AppSettings("rmftest").ToString
            Dim Con As SqlConnection = New SqlConnection(TamperProofStringDecode(CnString, "KBCONSTR"))
            Dim adat As SqlDataAdapter = New SqlDataAdapter("Ktrack_Nct_getNomineeDetails", Con)
            adat.SelectCommand.CommandType = CommandType.StoredProcedure
            adat.SelectCommand.Parameters.Add("@i_Pan", SqlDbType.VarChar, 10).Value = pan
            adat.SelectCommand.CommandTimeout = 1000
            adat.Fill(ds)
            Return ds
        Catch ex As Exception
            Dim UserValuesforLog As String = reqno & "," & pan


            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "Ktrack_Nct_getNomineeDetails", UserValuesforLog)
            Return GetErrorcode(100, reqno & " Error occured while processing the Request")
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Deletes one nominee entry identified by fund, account, PAN, nominee name, type and serial
    ''' number, and returns whatever result sets the procedure produces.
    ''' </summary>
    Public Function NCTNomineeDelete(ByVal ReqNo As String, ByVal fund As String, ByVal acno As String, ByVal pan As String, ByVal name As String, ByVal type As String, ByVal slno As String) As DataSet
        Try
            Dim ec As New EncodingDecoding
            Dim ds As New DataSet
            Dim Cmd As SqlCommand = New SqlCommand
            Dim CnString As String = ConfigurationManager.AppSettings("rmftest").ToString
            Dim Con As SqlConnection = New SqlConnection(TamperProofStringDecode(CnString, "KBCONSTR"))

            Dim adat As SqlDataAdapter = New SqlDataAdapter("ktrack_Nct_NomineeDetails_Delete_V17", Con)
            adat.SelectCommand.Parameters.Add("@Nct_fund", SqlDbType.VarChar, 4).Value = fund
            adat.SelectCommand.Parameters.Add("@Nct_acno", SqlDbType.VarChar, 16).Value = acno
            adat.SelectCommand.Parameters.Add("@Nct_Pan", SqlDbType.VarChar, 10).Value = pan
            adat.SelectCommand.Parameters.Add("@Nct_NomName", SqlDbType.VarChar, 50).Value = name
            adat.SelectCommand.Parameters.Add("@Nct_type", SqlDbType.VarChar, 10).Value = type
            ' No size is given for the serial number, so the parameter length is inferred from the
            ' value supplied.
            adat.SelectCommand.Parameters.Add("@Nct_slno", SqlDbType.VarChar).Value = slno

            ' Setting the command type after adding parameters is fine, because it only has to be
            ' in place before Fill runs the command.
            adat.SelectCommand.CommandType = CommandType.StoredProcedure

            ' This command waits 600 seconds, against 1000 seconds for the lookups above.
            adat.SelectCommand.CommandTimeout = 600
            adat.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            ' Every input except ReqNo is logged with its procedure parameter name, so a failed
            ' delete can be matched to the exact argument values.
            Dim UserValuesforLog As String = "@Nct_fund=" & fund & ",@Nct_acno=" & acno & ", @Nct_Pan=" & pan & ",@Nct_NomName=" & name & ",@Nct_type=" & type & ",@Nct_slno=" & slno
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, Date.Now.ToString, "ktrack_Nct_NomineeDetails_Delete_V17 ", UserValuesforLog)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try
    End Function

End Class
