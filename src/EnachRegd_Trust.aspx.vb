Imports System.Text
Imports System.IO
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Services
Imports System.Globalization

''' <summary>
''' Builds a signed, pipe-delimited mandate message for a reference number and puts it in the hidden
''' field msg for the client to submit. On any failure, msg is cleared and the pay button is hidden.
''' </summary>
Public Class EnachRegd_Trust
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Used for the request log and the error log written from Page_Load.
    ''' </summary>
    Dim obj1 As New GetData
    ''' <summary>
    ''' Decodes the reference number before it is passed to the stored procedure.
    ''' </summary>
    Dim objDecode As New EncodingDecoding
    Dim objChecksum As New SHASample
    ''' <summary>
    ''' Holds the checksum of the last message built on this page instance.
    ''' </summary>
    Dim ChecksumValue As String
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim accno, acctype, bankid As String
            Dim endate, stadate, Frequency, authmode, tType, Custname, ifsccode, contact, email, accNumber, accountType, fund, uid, pan, customFund, txnAmount, custFund As String


            ' The comparison with Nothing is true for a missing and for an empty refno, so a
            ' postback without the parameter keeps the value already in hdnrefno.
            If Not (Request.QueryString("refno") = Nothing) Then
                hdnrefno.Value = Request.QueryString("refno").ToString()
            End If
            Dim ds As New DataSet
            ' The method returns Nothing after logging if the query fails, so the next line then
            ' throws and the Catch block hides the pay button.
            ds = Emandate_GetBilldeskValues(hdnrefno.Value.ToString)
            Dim BDeskval As String = ""
            ' All mandate fields come from the first row of the second result table. Columns that
            ' are absent leave their variable as Nothing, and + concatenation treats Nothing as an
            ' empty string in the messages below.
            If ds.Tables.Count > 1 Then
                If ds.Tables(1).Columns.Contains("en_ihno") Then
                    accNumber = ds.Tables(1).Rows(0)("en_ihno")
                End If
                If ds.Tables(1).Columns.Contains("en_txnamount") Then
                    ' Amounts are stored without decimals and are padded here, so 1500 becomes
                    ' "1500.00".
                    txnAmount = ds.Tables(1).Rows(0)("en_txnamount").ToString + ".00"
                End If
                If ds.Tables(1).Columns.Contains("en_siamount") Then
                    customFund = ds.Tables(1).Rows(0)("en_siamount")
                    customFund = customFund + ".00"
                End If
                If ds.Tables(1).Columns.Contains("en_SIAmountType") Then
                    tType = ds.Tables(1).Rows(0)("en_SIAmountType")
                End If
                If ds.Tables(1).Columns.Contains("en_startdate") Then
                    stadate = ds.Tables(1).Rows(0)("en_startdate")
                End If
                If ds.Tables(1).Columns.Contains("en_enddate") Then
                    endate = ds.Tables(1).Rows(0)("en_enddate")
                End If
                If ds.Tables(1).Columns.Contains("en_Frequency") Then
                    Frequency = ds.Tables(1).Rows(0)("en_Frequency")
                End If
                If ds.Tables(1).Columns.Contains("en_authenticationmode") Then
                    authmode = ds.Tables(1).Rows(0)("en_authenticationmode")
                End If
                If ds.Tables(1).Columns.Contains("en_customerName") Then
                    Custname = ds.Tables(1).Rows(0)("en_customerName")
                End If
                If ds.Tables(1).Columns.Contains("en_ifsccode") Then
                    ' The IFSC code is upper-cased before it goes into the signed message.
                    ifsccode = ds.Tables(1).Rows(0)("en_ifsccode").ToString().ToUpper()
                End If
                If ds.Tables(1).Columns.Contains("en_contact") Then
                    contact = ds.Tables(1).Rows(0)("en_contact")
                End If
                If ds.Tables(1).Columns.Contains("en_email") Then
                    email = ds.Tables(1).Rows(0)("en_email")
                End If
                If ds.Tables(1).Columns.Contains("en_accountnumber") Then
                    accno = ds.Tables(1).Rows(0)("en_accountnumber")
                End If
                If ds.Tables(1).Columns.Contains("en_accounttype") Then
                    acctype = ds.Tables(1).Rows(0)("en_accounttype").ToString
                End If
                If ds.Tables(1).Columns.Contains("en_BankId") Then
                    bankid = ds.Tables(1).Rows(0)("en_BankId").ToString
                End If
                If ds.Tables(1).Columns.Contains("en_fund") Then
                    fund = ds.Tables(1).Rows(0)("en_fund")
                End If
                If ds.Tables(1).Columns.Contains("en_userid") Then
                    uid = ds.Tables(1).Rows(0)("en_userid")
                End If
                If ds.Tables(1).Columns.Contains("en_pan") Then
                    pan = ds.Tables(1).Rows(0)("en_pan")
                End If
                If ds.Tables(1).Columns.Contains("en_customfund") Then
                    custFund = ds.Tables(1).Rows(0)("en_customfund")
                End If
            End If
            Dim _ihno = accNumber
            ' Both dates are reformatted as yyyyMMdd with the invariant culture. If the second
            ' table was missing, stadate is still Nothing, Parse throws, and the page takes the
            ' failure path.
            stadate = DateTime.Parse(stadate).ToString("yyyyMMdd", CultureInfo.InvariantCulture)
            endate = DateTime.Parse(endate).ToString("yyyyMMdd", CultureInfo.InvariantCulture)
            Dim mnlMndtId As String = ""
            Dim SIRefId As String = ConfigurationManager.AppSettings("billdeskTrustRU")
            mnlMndtId = accNumber
            ' Wires the pay button to the page's client-side sebi() script.
            btnConfirmpay.Attributes.Add("Onclick", "javascript:sebi();")
            Dim si_message As String = ""
            ' The colon-separated mandate detail has 17 positions with fixed ADHO, NA and N
            ' literals. A value that contains a colon would shift every later position.
            si_message = accno + ":" + acctype + ":" + customFund + ":" + tType + ":" + stadate + ":" + endate + ":ADHO:NA:" + _ihno + ":" + Custname + ":NA:" + ifsccode + ":NA:" + contact + ":" + email + ":N"

            Dim TrustMerId As String = ConfigurationManager.AppSettings("TrustMerId_Live").ToString()
            Dim TrustBankId As String = ConfigurationManager.AppSettings("TrustBankId_Live").ToString()
            Dim TrustUserId As String = ConfigurationManager.AppSettings("TrustUserId_Live").ToString()
            Dim Trustchecksum As String = ConfigurationManager.AppSettings("TrustChecksum_Live").ToString()

            ' The message has 22 pipe-separated fields ending with the configured SIRefId. Fields
            ' 15 and 16 repeat the reference number and add the PAN, and field 21 is the bank id
            ' from the database.
            BDeskval = TrustMerId + "|" + mnlMndtId + "|" + si_message + "|" + txnAmount + "|" + TrustBankId + "|NA|NA|INR|DIRECT|R|" + TrustUserId + "|NA|NA|F|" + _ihno + "|" + pan + "|NA|NA|NA|NA|" + bankid + "|" + SIRefId
            ' The checksum covers exactly BDeskval with the configured key, so changing any field
            ' or the order after this line invalidates it.
            ChecksumValue = objChecksum.GenerateCheckSum(BDeskval, Trustchecksum)
            ' The checksum is appended as a 23rd field and becomes the value sent from the page.
            msg.Value = BDeskval + "|" + ChecksumValue


            ' Logs the exact signed string with fund, user id, PAN and reference number, after the
            ' message is complete.
            obj1.Emandate_BilldeskLog(fund, msg.Value, "", uid, pan, accNumber, "")

        Catch ex As Exception
            ' Failures are written to both the file log and the GetData log.
            WriteLog_WithRef_webhook("EmandateBillDesk Trust Pageload : 1111", "1111" + ex.Message, "1111" + ex.Source, Date.Now.ToString, "Pageload ", "")
            obj1.WriteLog(ex.Message, ex.Source, Now.ToString(), "Pageload EnachRegd_Trust", "Pageload EnachRegd_Trust")
            msg.Value = ""
            btnConfirmpay.Visible = False

        End Try

    End Sub
    ''' <summary>
    ''' Runs the stored procedure for a decoded reference number and names its result tables. Its
    ''' result is Nothing when any step throws.
    ''' </summary>
    <WebMethod()> _
    Public Function Emandate_GetBilldeskValues(ByVal refNo As String) As DataSet
        Try
            Dim objEncDec As New EncodingDecoding
            Dim ds As DataSet
            ds = New DataSet()
            Dim sqlComm As New SqlCommand()
            Dim KBOLT As String = ConfigurationManager.AppSettings("KBOLT").ToString()
            ' The connection string is stored in configuration in tamper-proof form. It is
            ' verified and unwrapped with the fixed key before use.
            Dim sqlConn As New SqlConnection(TamperProofStringDecode(KBOLT, "KBCONSTR"))
            Dim da As New SqlDataAdapter("ktrack_get_enachbilldeskvalues", sqlConn)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Only the decoded reference number reaches the database, limited to a varchar(50)
            ' parameter.
            da.SelectCommand.Parameters.Add("@refno", SqlDbType.VarChar, 50).Value = objDecode.Decode(refNo)
            ' The timeout is in seconds, giving the procedure up to 1000 seconds.
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            ' Page_Load reads only the second table, which is named DtData when present.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            ' The error is logged with the raw, still-encoded reference number.
            WriteLog_WithRef_webhook("Emandate_GetBilldeskValues : 4444", "4444" + ex.Message, "4444" + ex.Source, Date.Now.ToString, "Emandate_GetBilldeskValues " + refNo.ToString, refNo)

        End Try
    End Function
    ''' <summary>
    ''' Expects a value of the form P-M, where P and M are Base64. P decodes to the returned UTF-8
    ''' text and M to its expected MAC.
    ''' </summary>
    Public Shared Function TamperProofStringDecode(ByVal value As String, ByVal key As String) As String
        Dim result As String = ""
        Dim hash As String = ""
        Dim TamperProofString As String = ""
        Dim tdesProvider As New System.Security.Cryptography.MACTripleDES
        Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
        ' The MACTripleDES key is the 16-byte MD5 of the key text.
        tdesProvider.Key = md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(key))
        Try
            result = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(value.Split("-"c)(0)))
            hash = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(value.Split("-"c)(1)))
            ' The MAC bytes are turned into text before comparing, so both sides go through the
            ' same UTF-8 conversion.
            TamperProofString = System.Text.Encoding.UTF8.GetString(tdesProvider.ComputeHash(System.Text.Encoding.UTF8.GetBytes(result)))
            If hash <> TamperProofString Then
                Throw New ArgumentException("Hash value does not match")
            End If
        Catch ex As Exception
            ' A missing dash, bad Base64 and a MAC mismatch all surface as this same
            ' ArgumentException, and the inner message is lost.
            Throw New ArgumentException("Invalid TamperProofString")
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Maps each table name to the result of toRowDictionary for that table.
    ''' </summary>
    Private Shared Function ToDictionary(ByVal data As System.Data.DataSet) As System.Collections.Generic.Dictionary(Of String, Object)

        ' System.Linq.Enumerable.Cast() is only here to change IEnumerable into IEnumerable(Of DataTable)
        Return System.Linq.Enumerable.ToDictionary(
            System.Linq.Enumerable.Cast(Of System.Data.DataTable)(data.Tables),
        Function(t) t.TableName,
        Function(t) toRowDictionary(t)
        )

    End Function 'ToDictionary
    ''' <summary>
    ''' Returns a deferred sequence with one dictionary per row, keyed by column name. Rows are read
    ''' only when the sequence is enumerated.
    ''' </summary>
    Private Shared Function toRowDictionary(ByVal data As System.Data.DataTable) As Object

        ' The columns are copied once so that every row dictionary uses the same key order.
        Dim columns() As System.Data.DataColumn = System.Linq.Enumerable.ToArray(
        System.Linq.Enumerable.Cast(Of System.Data.DataColumn)(data.Columns)
        )

        Return System.Linq.Enumerable.Select(
            System.Linq.Enumerable.Cast(Of System.Data.DataRow)(data.Rows),
        Function(r As DataRow) System.Linq.Enumerable.ToDictionary(columns, Function(c) c.ColumnName, Function(c) r(c))
        )

    End Function 'toRowDictionary
    ''' <summary>
    ''' Appends a labelled error record to a new file under LogFileBilldesk in the application base
    ''' directory.
    ''' </summary>
    Public Shared Function WriteLog_WithRef_webhook(ByVal Reqrefno As String, ByVal ErrDesc As String, ByVal ErrSrc As String, ByVal DateTime As Date, ByVal ErrIn As String, ByVal callid As String)
        ' The folder is created on first use, so logging also works on a fresh deployment.
        If Not Directory.Exists(System.AppDomain.CurrentDomain.BaseDirectory & "\LogFileBilldesk") Then
            Directory.CreateDirectory(System.AppDomain.CurrentDomain.BaseDirectory & "\LogFileBilldesk")
        End If

        ' Each call gets its own file. The timestamp (with 12-hour hh) plus a GUID keeps two
        ' errors in the same second from sharing a name.
        Dim str_log_writer As StreamWriter = File.AppendText(System.AppDomain.CurrentDomain.BaseDirectory & "\\LogFileBilldesk\\Error" & Date.Now.ToString("ddMMMyyyyhhmmss") & "_" & System.Guid.NewGuid().ToString("N") & ".log")
        Dim sb As New StringBuilder("")
        sb.Append("Error Date      :" & vbTab & Now & vbNewLine)
        sb.Append("Module          :" & "DATALAYER" & vbNewLine)
        sb.Append("User Reqrefno   :" & Reqrefno & vbNewLine)
        ' Arguments go under shifted labels: ErrDesc is written as User Info, ErrSrc as Error
        ' Desc, and the DateTime argument as Other Info.
        sb.Append("User Info       :" & ErrDesc & vbNewLine)
        sb.Append("Error Desc      :" & ErrSrc & vbNewLine)
        sb.Append("Other Info      :" & DateTime & vbNewLine)
        sb.Append("Error In        :" & ErrIn & vbNewLine)
        sb.Append("Parameter Info  :" & callid & vbNewLine)
        sb.Append("*********************************************************************")
        str_log_writer.WriteLine(sb.ToString())
        ' Closing flushes the record to disk and releases the file handle.
        str_log_writer.Close()
        If str_log_writer Is Nothing Then
            str_log_writer.Close()
            str_log_writer = Nothing
        End If

    End Function
End Class
