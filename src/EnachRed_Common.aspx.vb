' Builds an e-mandate registration request for one encoded reference number and puts it, with its
' checksum, in the hidden field msg for the browser to post to the payment gateway. Page_Load
' takes the refno from the query string and calls Emandate_GetBilldeskValues, which runs a stored
' procedure with the decoded reference. Page_Load then reads the first row of the second result
' table, formats the dates and amounts, and joins them into a colon-delimited mandate record
' inside a pipe-delimited message. The checksum comes from SHASample, using a key from app
' settings, and GetData logs the finished message. Failures are written as separate files under
' LogFileBilldesk by WriteLog_WithRef_webhook.
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.Security
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports System.Collections.Generic
Imports System.Web
Imports System.ServiceModel.Channels
Imports System.ServiceModel
Imports System.Web.Services.Protocols
Imports System.Security.Cryptography.Xml
Imports System.Web.Script.Serialization

Partial Public Class EnachRed_Common
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Page-level helpers: obj1 writes the request log and the error log, objDecode decodes the
    ''' reference number, and objChecksum produces the checksum that is stored in ChecksumValue.
    ''' </summary>
    Dim obj1 As New GetData
    Dim objDecode As New EncodingDecoding
    Dim objChecksum As New SHASample
    Dim ChecksumValue As String


    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init

    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' VB treats a String compared with Nothing as a comparison with the empty string, so a
            ' missing or empty refno leaves hdnrefno with the value it already holds, such as one
            ' posted back by the form.
            If Request.QueryString("refno") <> Nothing Then
                hdnrefno.Value = Request.QueryString("refno").ToString()
            End If
            Dim dsbillppost As DataSet = New DataSet()
            ' The reference is passed still encoded, because Emandate_GetBilldeskValues decodes it
            ' itself. If that method fails it returns Nothing, and the next access to Tables
            ' throws into the catch.
            dsbillppost = Emandate_GetBilldeskValues(hdnrefno.Value)
            Dim str1 As String = ""

            Dim en_ihno As String
            Dim accno As String

            Dim bankid As String
            Dim accType As String
            Dim en_txnamount As String
            Dim siAmount As String
            Dim siAmountType As String
            Dim startDate As String
            Dim EndDate As String

            Dim frequency As String
            Dim authMode As String


            Dim customername As String
            Dim ifsc As String
            Dim arn As String
            Dim ConsumeMobno As String
            Dim ConsumeEmailId As String
            Dim pan As String
            Dim fund As String


            Dim mem_userid As String

            ' Only the first row of the DtData table is read, and a column is copied only when
            ' present. A missing column leaves its variable Nothing, which joins as empty text
            ' later. A table with no rows makes Rows(0) throw.
            If dsbillppost.Tables.Count > 1 Then
                If dsbillppost.Tables(1).Columns.Contains("en_ihno") Then en_ihno = dsbillppost.Tables(1).Rows(0)("en_ihno")

                ' The stored amount gets a fixed ".00" suffix, so a value of 500 becomes "500.00".
                ' The SI amount on the next line gets the same suffix.
                If dsbillppost.Tables(1).Columns.Contains("en_txnamount") Then en_txnamount = dsbillppost.Tables(1).Rows(0)("en_txnamount").ToString() + ".00"
                If dsbillppost.Tables(1).Columns.Contains("en_siamount") Then siAmount = dsbillppost.Tables(1).Rows(0)("en_siamount") : siAmount = siAmount + ".00"
                If dsbillppost.Tables(1).Columns.Contains("en_SIAmountType") Then siAmountType = dsbillppost.Tables(1).Rows(0)("en_SIAmountType")
                If dsbillppost.Tables(1).Columns.Contains("en_startdate") Then startDate = dsbillppost.Tables(1).Rows(0)("en_startdate")
                If dsbillppost.Tables(1).Columns.Contains("en_enddate") Then EndDate = dsbillppost.Tables(1).Rows(0)("en_enddate")
                If dsbillppost.Tables(1).Columns.Contains("en_Frequency") Then frequency = dsbillppost.Tables(1).Rows(0)("en_Frequency")
                If dsbillppost.Tables(1).Columns.Contains("en_authenticationmode") Then authMode = dsbillppost.Tables(1).Rows(0)("en_authenticationmode")
                If dsbillppost.Tables(1).Columns.Contains("en_customerName") Then customername = dsbillppost.Tables(1).Rows(0)("en_customerName")
                If dsbillppost.Tables(1).Columns.Contains("en_ifsccode") Then ifsc = dsbillppost.Tables(1).Rows(0)("en_ifsccode").ToString().ToUpper()
                If dsbillppost.Tables(1).Columns.Contains("en_contact") Then ConsumeMobno = dsbillppost.Tables(1).Rows(0)("en_contact")
                If dsbillppost.Tables(1).Columns.Contains("en_email") Then ConsumeEmailId = dsbillppost.Tables(1).Rows(0)("en_email")
                If dsbillppost.Tables(1).Columns.Contains("en_accountnumber") Then accno = dsbillppost.Tables(1).Rows(0)("en_accountnumber")
                If dsbillppost.Tables(1).Columns.Contains("en_accounttype") Then accType = dsbillppost.Tables(1).Rows(0)("en_accounttype").ToString()
                If dsbillppost.Tables(1).Columns.Contains("en_BankId") Then bankid = dsbillppost.Tables(1).Rows(0)("en_BankId").ToString()
                If dsbillppost.Tables(1).Columns.Contains("en_fund") Then fund = dsbillppost.Tables(1).Rows(0)("en_fund")

                If dsbillppost.Tables(1).Columns.Contains("en_userid") Then mem_userid = dsbillppost.Tables(1).Rows(0)("en_userid")
                If dsbillppost.Tables(1).Columns.Contains("en_pan") Then pan = dsbillppost.Tables(1).Rows(0)("en_pan")

            End If
            ' The same en_ihno value fills the mandate reference in the record and two fields of
            ' the outer message.
            arn = en_ihno
            ' ToString on a missing setting throws, so an absent checksum key sends control to the
            ' catch and no message is built.
            Dim CheckSumKeyPhnf As String = ConfigurationManager.AppSettings("EnachCheckSum_117").ToString()

            ' Parsing uses the server culture, and output is fixed at eight digits (year, month,
            ' day) in invariant digits. A date column that was never read leaves Nothing here, and
            ' Date.Parse then throws into the catch.
            startDate = Date.Parse(startDate).ToString("yyyyMMdd", Globalization.CultureInfo.InvariantCulture)
            EndDate = Date.Parse(EndDate).ToString("yyyyMMdd", Globalization.CultureInfo.InvariantCulture)


            Dim Constr As String
            Dim ConStr1 As String = ""
            Dim SuccessMerchentUrl As String

            SuccessMerchentUrl = ConfigurationManager.AppSettings("CommonbilldeskEnachRU")

            ConStr1 = en_ihno
            ' Attaches the client-side sebi() function to the pay button's click.
            btnConfirmpay.Attributes.Add("Onclick", "javascript:sebi();")
            Dim environmentFlag As String
            Constr = ""

            environmentFlag = ConfigurationManager.AppSettings("EnviUATFlag_Enach")
            ' Only the exact, case-sensitive value "UAT" swaps the stored account number, IFSC and
            ' bank id for the fixed values below. Any other value keeps the database values.
            If environmentFlag = "UAT" Then

                accno = "025199000004061"
                ifsc = "YESB0000410"
                bankid = "YESB"

            End If

            ' Sixteen colon-separated fields in fixed order: account, account type, SI amount,
            ' amount type, start, end, the literals ADHO and NA, reference, name, NA, IFSC, NA,
            ' mobile, email and N. An empty value still keeps its separators, so positions do not
            ' shift.
            Constr = accno + ":" + accType + ":" + siAmount + ":" + siAmountType + ":" + startDate + ":" + EndDate + ":ADHO:NA:" + arn + ":" + customername + ":NA:" + ifsc + ":NA:" + ConsumeMobno + ":" + ConsumeEmailId + ":N"


            ' The outer message places the reference second, the mandate record third and the
            ' transaction amount fourth. The reference appears twice more, the bank id comes
            ' second to last and the return URL comes last. The other positions are literal text.
            str1 = "MERCHANTID" + "|" + "" + ConStr1 + "|" + Constr + "|" + en_txnamount + "|MERCHANTAPIID|NA|NA|INR|DIRECT|R|securityid|NA|NA|F|" + arn + "|" + en_ihno + "|NA|NA|NA|NA|" + bankid + "|" + SuccessMerchentUrl
            Dim BeforeChksum As String = str1 + "|" + ChecksumValue
            ' The checksum covers str1 only. It is then appended after one more pipe, so msg holds
            ' str1, a pipe and the checksum.
            ChecksumValue = objChecksum.GenerateCheckSum(str1, CheckSumKeyPhnf)
            msg.Value = str1 + "|" + ChecksumValue
            ' Records the exact posted message with fund, user id, PAN and reference, for matching
            ' with the gateway's response later.
            obj1.Emandate_BilldeskLog(fund, msg.Value, "", mem_userid, pan, en_ihno, "")

        Catch ex As Exception
            ' The error is written to both logs. msg stays empty and the pay button is hidden, so no request is posted.
            btnConfirmpay.Visible = False
            ' The "1111" prefix on each field marks entries from this handler, as "4444" marks
            ' those from the data method.
            WriteLog_WithRef_webhook("EmandateBillDesk Pageload : 1111", "1111" & ex.Message, "1111" & ex.Source, Date.Now.ToString, "Pageload ", "")
            obj1.WriteLog(ex.Message, ex.Source, Now.ToString, "Pageload EnachRegd", "Pageload EnachRegd")
        End Try
    End Sub

    <WebMethod()>
    Public Function Emandate_GetBilldeskValues(ByVal refNo As String) As DataSet
        Try
            Dim obj1 As New EncodingDecoding
            Dim ds As New DataSet
            Dim sqlcmd As New SqlClient.SqlCommand
            Dim encodedConnection As String
            encodedConnection = ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim objcon As New SqlConnection(obj1.TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim da As New SqlDataAdapter("ktrack_get_enachbilldeskvalues", objcon)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' The reference is decoded before binding to a 50-character varchar parameter. The
            ' timeout is 1000 seconds, and Fill opens and closes the connection itself.
            da.SelectCommand.Parameters.Add("@refno", SqlDbType.VarChar, 50).Value = objDecode.Decode(refNo)
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            ' Renames the result tables so callers can use Dtinformation and DtData. With no
            ' result tables, Tables(0) throws. That error is logged, and the function then returns
            ' Nothing.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            WriteLog_WithRef_webhook("Emandate_GetBilldeskValues : 4444", "4444" + ex.Message, "4444" + ex.Source, Date.Now.ToString, "Emandate_GetBilldeskValues " & refNo.ToString, refNo)
        End Try
    End Function

    ''' <summary>
    ''' Expects "payload-mac", two Base64 parts split on the first two '-' pieces. The MACTripleDES
    ''' key is the 16-byte MD5 of the key text. The MAC over the payload is compared with the
    ''' received one as UTF-8 strings. A missing part, bad Base64 or a mismatch all become one
    ''' ArgumentException, and on success the decoded payload is returned.
    ''' </summary>
    Public Shared Function TamperProofStringDecode(ByVal value As String, ByVal key As String) As String
        Dim InitialString As String = ""
        Dim Calchash As String = ""
        Dim ReceivedHash As String = ""
        Dim objcrypt As System.Security.Cryptography.MACTripleDES
        objcrypt = New System.Security.Cryptography.MACTripleDES
        Dim objMD5 As System.Security.Cryptography.MD5CryptoServiceProvider
        objMD5 = New System.Security.Cryptography.MD5CryptoServiceProvider
        objcrypt.Key = objMD5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(key))
        Try
            InitialString = System.Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(value.Split("-")(0)))
            ReceivedHash = System.Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(value.Split("-")(1)))
            Calchash = System.Text.Encoding.UTF8.GetString(objcrypt.ComputeHash(System.Text.Encoding.UTF8.GetBytes(InitialString)))
            If ReceivedHash <> Calchash Then Throw New ArgumentException("Hash value does not match")
        Catch ex As Exception
            Throw New ArgumentException("Invalid TamperProofString")
        End Try
        Return InitialString
    End Function

    ''' <summary>
    ''' Maps each table name to its rows, and each row becomes a dictionary of column name to value.
    ''' This shape suits JSON serializers.
    ''' </summary>
    Private Shared Function ToDictionary(data As DataSet) As Dictionary(Of String, Object)
        Return data.Tables.Cast(Of DataTable).ToDictionary(Function(t) t.TableName, Function(t) toRowDictionary(t))
    End Function

    ''' <summary>
    ''' Select is deferred, so the rows are read only when the result is enumerated. DBNull values
    ''' are kept as they are, and the return type is Object because no As clause is given.
    ''' </summary>
    Private Shared Function toRowDictionary(data As DataTable)
        Dim columns = data.Columns.Cast(Of DataColumn)().ToArray()
        Return data.Rows.Cast(Of DataRow)().[Select](Function(r) columns.ToDictionary(Function(c) c.ColumnName, Function(c) r(c)))
    End Function

    ''' <summary>
    ''' Creates the log folder on first use. Each call writes a new file whose name adds a 12-hour
    ''' timestamp and a GUID, so calls in the same second never share a file. The labels are shifted
    ''' from the arguments: "User Info" gets ErrDesc, "Error Desc" gets ErrSrc, and "Other Info"
    ''' gets the DateTime argument.
    ''' </summary>
    Public Shared Function WriteLog_WithRef_webhook(ByVal Reqrefno As String, ByVal ErrDesc As String, ByVal ErrSrc As String, ByVal DateTime As DateTime, ByVal ErrIn As String, ByVal callid As String)
        If Not Directory.Exists(AppDomain.CurrentDomain.BaseDirectory & "\LogFileBilldesk") Then
            Directory.CreateDirectory(AppDomain.CurrentDomain.BaseDirectory & "\LogFileBilldesk")
        End If
        Dim fsWrite As StreamWriter = File.AppendText(AppDomain.CurrentDomain.BaseDirectory & "\\LogFileBilldesk\\Error" & Date.Now.ToString("ddMMMyyyyhhmmss") & "_" & System.Guid.NewGuid().ToString("N") & ".log")
        Dim s As New StringBuilder("")
        s.Append("Error Date      :" & vbTab & Now & vbCrLf)
        s.Append("Module          :DATALAYER" & vbCrLf)
        s.Append("User Reqrefno   :" & Reqrefno & vbCrLf)
        s.Append("User Info       :" & ErrDesc & vbCrLf)
        s.Append("Error Desc      :" & ErrSrc & vbCrLf)
        s.Append("Other Info      :" & DateTime & vbCrLf)
        s.Append("Error In        :" & ErrIn & vbCrLf)
        s.Append("Parameter Info  :" & callid & vbCrLf)
        s.Append("*********************************************************************")
        fsWrite.WriteLine(s.ToString)
        fsWrite.Close()
        If fsWrite Is Nothing Then
            fsWrite.Close()
            fsWrite = Nothing
        End If
    End Function

End Class
