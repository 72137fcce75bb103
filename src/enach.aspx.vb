Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.ServicePointManager
Imports System.IO
Imports System.Text
Imports System.Math
Imports System.Security.Cryptography

Partial Public Class enach
    Inherits System.Web.UI.Page
    Dim obj1 As New GetData
    Dim objDecode As New EncodingDecoding
    Dim objChecksum As New SHASample
    Dim ChecksumValue As String

    ''' <summary>
    ''' Builds the pipe-delimited request, signs it with a checksum, and puts the request plus
    ''' checksum in the msg control for the page to post.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Wires btnConfirmpay to run the client-side sebi function when clicked.
        btnConfirmpay.Attributes.Add("OnClick", "javascript:sebi();")
        Try
            Dim str As String = ""
            Dim ChecksumKey As String = "YOUR_CHECKSUM_KEY" 'inserted for Testing on 20-09-2019'
            Randomize()
            ' Rnd returns a value from 0 up to but not including 1, so after rounding the integer
            ' lies between 0 and 10000.
            Dim rand As Integer = Rnd(1) * 10000
            Dim MilliSec As String = TimeOfDay.Minute.ToString + TimeOfDay.Second.ToString
            ' The order id is the random number followed by the current minute and second,
            ' unpadded: 4321 at 12 minutes 5 seconds gives 4321125.
            Dim requestORDid = rand.ToString + MilliSec
            str = "YOUR_MERCHANT_ID|" & requestORDid.ToString & "|0000000000000001:SB:1000.00:Max:20200801:20230901:ADHO:NA:100000001:Test Customer:NA:YESB0000943:NA:9000000001:customer@mail.example:N|1.00|YOUR_PRODUCT_ID|NA|NA|INR|DIRECT|R|YOUR_SECURITY_ID|NA|NA|F|100000001|NA|NA|NA|NA|NA|YESB|" & ConfigurationManager.AppSettings("EnachTestRU")
            Dim ConcatString As String = str & "|" & ChecksumValue
            ' The checksum is computed over str alone and appended after a final pipe, so str must
            ' be complete before this call.
            ChecksumValue = objChecksum.GenerateCheckSum(str, ChecksumKey)
            msg.Value = str & "|" & ChecksumValue
        Catch ex As Exception
            ' An exception before the assignment above is written to a log file and leaves
            ' msg.Value unset.
            WriteLog_WithRef_webhook("EmandateBillDesk Pageload : 1111", "1111" & ex.Message, "1111" & ex.Source, Now.ToString, "Pageload ", "")
        End Try
    End Sub
    Public Shared Function WriteLog_WithRef_webhook(ByVal Reqrefno As String, ByVal ErrDesc As String, ByVal ErrSrc As String, ByVal DateTime As Date, ByVal ErrIn As String, ByVal callid As String)
        ' The LogFile folder under the application base directory is created on first use.
        If (Not System.IO.Directory.Exists(AppDomain.CurrentDomain.BaseDirectory & "\LogFile")) Then
            System.IO.Directory.CreateDirectory(AppDomain.CurrentDomain.BaseDirectory & "\LogFile")
        End If
        ' Each call opens a new file whose name adds a timestamp and a 32-hex-digit GUID, so calls
        ' within the same second still write separate files.
        Dim oWrite As StreamWriter = System.IO.File.AppendText(AppDomain.CurrentDomain.BaseDirectory & "\\LogFile\\" & "Enach" & Date.Now.ToString("ddMMMyyyyhhmmss") & "_" & System.Guid.NewGuid().ToString("N") & ".log")
        Dim stBuild As New StringBuilder("")
        stBuild.Append("Error Date      :" & vbTab & Now() & vbNewLine)
        stBuild.Append("Module          :DATALAYER" & vbNewLine)
        stBuild.Append("User Reqrefno   :" & Reqrefno & vbNewLine)
        stBuild.Append("User Info       :" & ErrDesc & vbNewLine)
        stBuild.Append("Error Desc      :" & ErrSrc & vbNewLine)
        stBuild.Append("Other Info      :" & DateTime & vbNewLine)
        stBuild.Append("Error In        :" & ErrIn & vbNewLine)
        stBuild.Append("Parameter Info  :" & callid & vbNewLine)
        stBuild.Append("*********************************************************************")

        oWrite.WriteLine(stBuild.ToString)
        ' Closing the writer flushes the entry to disk.
        oWrite.Close()
        If oWrite Is Nothing Then
            oWrite.Close()
            oWrite = Nothing
        End If
    End Function

End Class
