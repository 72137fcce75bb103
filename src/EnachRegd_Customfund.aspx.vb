Imports System.Text
Imports System.Security
Imports DotNetIntegrationKit
Imports System.IO
Imports System.Web.UI
Imports System.Web.Services
Imports System.Configuration
Imports System.Data
Imports System.Globalization
Imports System.Web.Security.AntiXss
Imports Newtonsoft.Json
Imports System.Web.UI.HtmlControls
Imports System
Imports System.Data.SqlClient
Imports System.Security.Cryptography
''' <summary>
''' Builds a signed, pipe-delimited mandate registration request for one reference number and stores
''' it in the hidden field msg for the browser to post; any failure blanks that field and hides the
''' confirm button.
''' </summary>
Public Class EnachRegd_Customfund
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' obj1 logs both the outgoing signed message and errors raised in Page_Load.
    ''' </summary>
    Dim obj1 As New GetData
    ''' <summary>
    ''' objDecode turns the encoded refno into the value the stored procedure expects; only
    ''' Emandate_GetBilldeskValues uses it.
    ''' </summary>
    Dim objDecode As New EncodingDecoding
    ''' <summary>
    ''' objChecksum signs the request string with the configured checksum key.
    ''' </summary>
    Dim objChecksum As New SHASample
    Dim ChecksumValue As String

    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init

    End Sub

    ''' <summary>
    ''' Reads the reference, loads its mandate row, normalises amounts and dates, builds the request
    ''' string, appends its checksum and logs the result, all in that order.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Try

            ' Without refno in the query string, whatever value the hidden field already holds is
            ' used as the reference.
            If Request.QueryString("refno") <> Nothing Then
                hdnrefno.Value = Request.QueryString("refno").ToString
            End If
            Dim DS As New DataSet
            ' Only the second table (DtData) is read here; if the call failed it returns Nothing,
            ' so DS.Tables throws and control goes to the Catch.
            DS = Emandate_GetBilldeskValues(hdnrefno.Value)
            Dim Strdata As String = ""
            Dim EncriptStrdata As String
            Dim mandateData As String
            Dim merchantId As String
            Dim UserId As String
            Dim bankId As String
            Dim reqType As String
            Dim curType As String
            Dim txnAmount As String
            Dim siAmount As String
            Dim siType As String
            Dim siFrom As String
            Dim siTo As String
            Dim ITGCode As String
            Dim consumerNo As String
            Dim consumerName As String
            Dim accType As String
            Dim accNo As String
            Dim contactNo As String
            Dim FlexFields As String
            Dim Itemcode As String
            Dim CheckSum As String
            Dim AdditionalInfo4 As String
            Dim authenticationmode As String
            Dim PaymentGateway As String
            Dim BankId_aggrigator As String
            Dim pan As String
            Dim BankMobileNumber As String
            Dim ChecksumKey As String
            Dim StrVal As String
            Dim res As String
            Dim strurl As String
            Dim FromDate As String
            Dim ToDate As String
            Dim Frequency As String

            Dim customerName As String
            Dim ifsccode As String
            Dim mobilenumber As String
            Dim emailid As String
            Dim usernames As String
            Dim fund As String
            Dim PaystartDate As Date
            Dim PayendDate As Date
            Dim siamount_issuance As String
            Dim siamounttype As String
            Dim customfund As String

            Dim _itgcode As String

            Dim billdeskResponseUrl As String


            ' Each column is read from row 0 only if present, so a missing column leaves its
            ' variable Nothing. Direct string assignments throw on a DBNull value, while columns
            ' read through ToString become empty. No second table means siFrom stays Nothing and
            ' Date.Parse sends control to the Catch.
            If DS.Tables.Count > 1 Then
                If DS.Tables(1).Columns.Contains("en_ihno") = True Then
                    _itgcode = DS.Tables(1).Rows(0)("en_ihno")
                End If


                If DS.Tables(1).Columns.Contains("en_txnamount") = True Then
                    ' ".00" is appended as text, so a stored 500 becomes "500.00".
                    txnAmount = DS.Tables(1).Rows(0)("en_txnamount").ToString & ".00"
                End If

                If DS.Tables(1).Columns.Contains("en_siamount") = True Then
                    siAmount = DS.Tables(1).Rows(0)("en_siamount")
                    siAmount = siAmount & ".00"
                End If

                If DS.Tables(1).Columns.Contains("en_SIAmountType") = True Then
                    siType = DS.Tables(1).Rows(0)("en_SIAmountType")
                End If

                If DS.Tables(1).Columns.Contains("en_startdate") = True Then
                    siFrom = DS.Tables(1).Rows(0)("en_startdate")
                End If

                If DS.Tables(1).Columns.Contains("en_enddate") = True Then
                    siTo = DS.Tables(1).Rows(0)("en_enddate")
                End If

                If DS.Tables(1).Columns.Contains("en_Frequency") = True Then
                    Frequency = DS.Tables(1).Rows(0)("en_Frequency")
                End If

                If DS.Tables(1).Columns.Contains("en_authenticationmode") = True Then
                    authenticationmode = DS.Tables(1).Rows(0)("en_authenticationmode")
                End If

                If DS.Tables(1).Columns.Contains("en_customerName") = True Then
                    customerName = DS.Tables(1).Rows(0)("en_customerName")
                End If

                If DS.Tables(1).Columns.Contains("en_ifsccode") = True Then
                    ' The IFSC code is uppercased so mixed-case stored values produce the same
                    ' request text.
                    ifsccode = (DS.Tables(1).Rows(0)("en_ifsccode").ToString).ToUpper
                End If

                If DS.Tables(1).Columns.Contains("en_contact") = True Then
                    mobilenumber = DS.Tables(1).Rows(0)("en_contact")
                End If

                If DS.Tables(1).Columns.Contains("en_email") = True Then
                    emailid = DS.Tables(1).Rows(0)("en_email")
                End If


                If DS.Tables(1).Columns.Contains("en_accountnumber") = True Then
                    accNo = DS.Tables(1).Rows(0)("en_accountnumber")
                End If

                If DS.Tables(1).Columns.Contains("en_accounttype") = True Then
                    accType = DS.Tables(1).Rows(0)("en_accounttype").ToString
                End If

                If DS.Tables(1).Columns.Contains("en_BankId") = True Then
                    BankId_aggrigator = DS.Tables(1).Rows(0)("en_BankId").ToString
                End If

                If DS.Tables(1).Columns.Contains("en_fund") = True Then
                    fund = DS.Tables(1).Rows(0)("en_fund")
                End If

                If DS.Tables(1).Columns.Contains("en_userid") = True Then
                    usernames = DS.Tables(1).Rows(0)("en_userid")
                End If

                If DS.Tables(1).Columns.Contains("en_pan") = True Then
                    pan = DS.Tables(1).Rows(0)("en_pan")
                End If
                If DS.Tables(1).Columns.Contains("en_customfund") = True Then
                    customfund = DS.Tables(1).Rows(0)("en_customfund")
                End If

            End If

            Dim consumerRefNo As String
            ' The en_ihno value serves as the consumer reference, the filler field and a sub-field
            ' of AdditionalInfo4, so it appears three times in the signed string.
            consumerRefNo = _itgcode


            ' Both dates are parsed with the server's current culture and rewritten as eight
            ' digits in year-month-day order; a text the culture cannot parse throws into the
            ' Catch.
            PaystartDate = Date.Parse(siFrom)
            siFrom = PaystartDate.ToString("yyyyMMdd", CultureInfo.InvariantCulture)

            PayendDate = Date.Parse(siTo)
            siTo = PayendDate.ToString("yyyyMMdd", CultureInfo.InvariantCulture)

            Dim _Filler4 As String
            _Filler4 = ""
            billdeskResponseUrl = ConfigurationManager.AppSettings("billdeskCustomRU")
            _Filler4 = _itgcode
            ' The confirm button runs the client-side function sebi on click.
            btnConfirmpay.Attributes.Add("Onclick", "javascript:sebi();")
            AdditionalInfo4 = ""
            ' A colon-separated sub-record with fixed positions and the literals ADHO, NA and N in
            ' set slots; a colon inside any value, such as the name or email, would shift every
            ' later field.
            AdditionalInfo4 = accNo & ":" & accType & ":" & siAmount & ":" & siType & ":" & siFrom & ":" & siTo & ":ADHO:NA:" & consumerRefNo & ":" & customerName & ":NA:" & ifsccode & ":NA:" & mobilenumber & ":" & emailid & ":N"

            ' ToString on a missing setting throws NullReferenceException, which lands in the
            ' Catch and hides the button.
            merchantId = ConfigurationManager.AppSettings("customMerId_Live").ToString
            bankId = ConfigurationManager.AppSettings("customBankId_Live").ToString
            UserId = ConfigurationManager.AppSettings("customUserId_Live").ToString
            ChecksumKey = ConfigurationManager.AppSettings("customChecksum_Live").ToString
            ' Fields are positional and pipe-separated, with fixed literals for currency INR and
            ' the other constant slots; the response URL is always last.
            Strdata = merchantId & "|" & _Filler4 & "|" & AdditionalInfo4 & "|" & txnAmount & "|" & bankId & "|NA|NA|INR|DIRECT|R|" & UserId & "|NA|NA|F|" & consumerRefNo & "|" & pan & "|NA|NA|NA|NA|" & BankId_aggrigator & "|" & billdeskResponseUrl
            ' The checksum covers exactly Strdata, so msg ends up as the request text followed by
            ' one more pipe and the checksum.
            ChecksumValue = objChecksum.GenerateCheckSum(Strdata, ChecksumKey)
            msg.Value = Strdata & "|" & ChecksumValue
            ' The signed message is logged with fund, user, PAN and en_ihno before the user
            ' submits it.
            obj1.Emandate_BilldeskLog(fund, msg.Value, "", usernames, pan, _itgcode, "")
        Catch ex As Exception
            ' Clearing msg and hiding the button leaves the page with nothing that can be posted
            ' after a failure.
            msg.Value = ""
            btnConfirmpay.Visible = False
            WriteLog_WithRef_webhook("EmandateBillDesk Customfund Pageload : 1111", "1111" & ex.Message, "1111" & ex.Source, Date.Now.ToString, "Pageload ", "")
            obj1.WriteLog(ex.Message, ex.Source, Now.ToString, "Pageload EnachRegd_Customfund", "Pageload EnachRegd_Customfund")
        End Try
    End Sub

    ''' <summary>
    ''' Runs the stored procedure for the decoded reference and names its tables Dtinformation and
    ''' DtData; on any exception it logs under code 4444 and returns Nothing.
    ''' </summary>
    <WebMethod()>
   Public Function Emandate_GetBilldeskValues(ByVal refNo As String) As DataSet
        Try
            Dim objEncrpt As New EncodingDecoding
            Dim conn As SqlClient.SqlConnection
            Dim da As SqlClient.SqlDataAdapter
            Dim ds As New DataSet
            Dim comd As New SqlClient.SqlCommand
            Dim smartconstr As String = ConfigurationManager.AppSettings("KBOLT").ToString
            ' The connection string is kept in config as a MAC-protected value; an altered or
            ' malformed value throws, which lands in the Catch.
            conn = New SqlClient.SqlConnection(TamperProofStringDecode(smartconstr, "KBCONSTR"))
            da = New SqlClient.SqlDataAdapter("ktrack_get_enachbilldeskvalues", conn)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' The decoded reference goes in as a typed VarChar(50) parameter rather than being
            ' joined into SQL text.
            da.SelectCommand.Parameters.Add("@refno", SqlDbType.VarChar, 50).Value = objDecode.Decode(refNo)
            da.SelectCommand.CommandTimeout = 1000
            ' Fill opens and closes the connection itself.
            da.Fill(ds)
            ' If the procedure returns no table at all, Tables(0) throws and the method returns
            ' Nothing.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If

            Return ds
        Catch ex As Exception
            WriteLog_WithRef_webhook("Emandate_GetBilldeskValues : 4444", "4444" & ex.Message, "4444" & ex.Source, System.DateTime.Now.ToString, "Emandate_GetBilldeskValues " & refNo.ToString, refNo)
            GoTo abc
        End Try
abc:
    End Function

    ''' <summary>
    ''' Expects "base64(text)-base64(mac)". It recomputes a MACTripleDES over the text and returns
    ''' the text only when both match. Every failure, including a missing dash, bad base64 or a
    ''' mismatch, is rethrown as the same "Invalid TamperProofString" error.
    ''' </summary>
    Public Shared Function TamperProofStringDecode(ByVal value As String, ByVal key As String) As String
        Dim strValue As String = ""
        Dim strHash As String = ""
        Dim strValueHash As String = ""

        Dim encoder As New MACTripleDES()
        Dim md5 As New MD5CryptoServiceProvider()

        ' MD5 yields 16 bytes, a valid two-key TripleDES length, so any key string becomes a
        ' usable MAC key.
        encoder.Key = md5.ComputeHash(Encoding.UTF8.GetBytes(key))
        Try
            strValue = Encoding.UTF8.GetString(Convert.FromBase64String(value.Split("-"c)(0)))
            strHash = Encoding.UTF8.GetString(Convert.FromBase64String(value.Split("-"c)(1)))
            ' The computed MAC goes through the same UTF-8 decoding as the stored one, so both
            ' sides are compared in the same form.
            strValueHash = Encoding.UTF8.GetString(encoder.ComputeHash(Encoding.UTF8.GetBytes(strValue)))
            If strHash <> strValueHash Then
                Throw New ArgumentException("Hash value does not match")
            End If
        Catch
            Throw New ArgumentException("Invalid TamperProofString")
        End Try
        Return strValue
    End Function

    ''' <summary>
    ''' Maps each table name to its rows; table names must be unique or ToDictionary throws.
    ''' </summary>
    Private Shared Function ToDictionary(ByVal data As DataSet) As Dictionary(Of String, Object)

        Return data.Tables.Cast(Of DataTable).ToDictionary(Of String, Object)(Function(t) t.TableName, Function(t) toRowDictionary(t))

    End Function
    ''' <summary>
    ''' With no declared return type the result is Object, holding a lazy sequence that is evaluated
    ''' only when enumerated.
    ''' </summary>
    Private Shared Function toRowDictionary(ByVal data As DataTable)

        Dim cols = data.Columns.Cast(Of DataColumn).ToArray()

        ' Each row becomes a column-name-to-value dictionary, and DBNull values are kept as they
        ' are.
        Return data.Rows.Cast(Of DataRow).Select(Function(r) cols.ToDictionary(Function(c) c.ColumnName, Function(c) r(c)))

    End Function

    ''' <summary>
    ''' Each call writes its own file named from the current time plus a GUID, so two errors in the
    ''' same second never share a file. ErrDesc is written under "User Info" and ErrSrc under "Error
    ''' Desc". The DateTime argument, which callers pass as text, appears only under "Other Info".
    ''' </summary>
    Public Shared Function WriteLog_WithRef_webhook(Reqrefno As String, ErrDesc As String, ErrSrc As String, DateTime As Date, ErrIn As String, callid As String)
        ' The log folder is created on first use beside the application base directory.
        If (Not System.IO.Directory.Exists(System.AppDomain.CurrentDomain.BaseDirectory & "\LogFileBilldesk")) Then
            System.IO.Directory.CreateDirectory(System.AppDomain.CurrentDomain.BaseDirectory & "\LogFileBilldesk")
        End If
        Dim file As System.IO.StreamWriter
        file = System.IO.File.AppendText(System.AppDomain.CurrentDomain.BaseDirectory & "\\LogFileBilldesk" & "\\Error" & DateTime.Now.ToString("ddMMMyyyyhhmmss") & "_" & System.Guid.NewGuid().ToString("N") & ".log")
        Dim str As New System.Text.StringBuilder("")
        str.Append("Error Date      :" & vbTab & Now & vbCrLf)
        str.Append("Module          :" & "DATALAYER" & vbCrLf)
        str.Append("User Reqrefno   :" & Reqrefno & vbCrLf)
        str.Append("User Info       :" & ErrDesc & vbCrLf)
        str.Append("Error Desc      :" & ErrSrc & vbCrLf)
        str.Append("Other Info      :" & DateTime & vbCrLf)
        str.Append("Error In        :" & ErrIn & vbCrLf)
        str.Append("Parameter Info  :" & callid & vbCrLf)
        str.Append("*********************************************************************")
        file.WriteLine(str.ToString)
        file.Close()
        If (file Is Nothing) Then
            file.Close()
            file = Nothing
        End If

    End Function

End Class
