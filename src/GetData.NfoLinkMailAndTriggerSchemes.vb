' Sends an HTML email carrying an NFO link to an agent through a late-bound CDO message, and runs
' the ktrack_Triggertoschemes stored procedure against a database chosen by fund. It returns that
' procedure's result sets under fixed table names. Both methods read their settings from
' ConfigurationManager.AppSettings at call time, so a missing key surfaces as an exception inside
' their Try blocks. On an exception each writes a log entry and returns what GetErrorcode builds
' with code 100 instead of throwing. The two methods share no state and need no call order.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Data
Imports System.Security.Cryptography
Imports System.Web.Script.Serialization
Imports System.Configuration
Imports System.Net.Mail

Imports System.Xml.Serialization
Imports ValneTia.WebTran

Imports System.ServiceModel
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports System.Web.UI
Imports System.Net.Mime.MediaTypeNames
Imports Newtonsoft.Json

Partial Public Class GetData


    ''' <summary>
    ''' Builds the body, configures CDO from appSettings, sends, and returns a string, or the
    ''' GetErrorcode value on failure.
    ''' </summary>
    Function fnSendNFOlink(fund As String, agentname As String, agentemail As String, invdistflag As String, url As String) As String
        Try
            Dim d As String
            Dim strGmail As String
            Dim strSmailid As String

            Dim oMsg As System.Net.Mail.MailMessage
            Dim objCDO As Object
            Dim bccmailid As String

            Dim smtp As System.Net.Mail.SmtpClient
            Dim htmlMessage As StringBuilder

            Dim port As String
            Dim sendusing As String
            Dim auth As String
            Dim frm_smtpUserName As String
            Dim frm_smtpPassword As String

            Try
                htmlMessage = New System.Text.StringBuilder
                smtp = New System.Net.Mail.SmtpClient
                oMsg = New System.Net.Mail.MailMessage

                ' Each key is read with ToString, so an absent entry throws
                ' NullReferenceException, which the inner Catch logs with the recipient and url.
                strGmail = ConfigurationManager.AppSettings.Item("Server").ToString()
                frm_smtpUserName = ConfigurationManager.AppSettings.Item("smtpUserName").ToString()
                frm_smtpPassword = ConfigurationManager.AppSettings.Item("smtpPassword").ToString()
                port = ConfigurationManager.AppSettings.Item("smtpserverport").ToString()
                sendusing = ConfigurationManager.AppSettings.Item("sendusing").ToString()
                auth = ConfigurationManager.AppSettings.Item("smtpauthenticate").ToString()

                strSmailid = ConfigurationManager.AppSettings.Item("frmEmailid_distributor").ToString()

                Dim strSmailid_Kboltgo = ConfigurationManager.AppSettings.Item("frmEmailid_NEW_distributorKboltgo").ToString()
                bccmailid = ConfigurationManager.AppSettings.Item("NFOMailBCC").ToString()
                ' In VB a Nothing string compares equal to "", so a null agent name also gets the
                ' generic greeting.
                If agentname <> "" Then
                    ' Agent name and url come from the caller and are HTML-encoded before being
                    ' spliced into the body.
                    htmlMessage.Append("<html><br>Dear <b>" & System.Net.WebUtility.HtmlEncode(agentname) & " ,</b>")
                Else
                    htmlMessage.Append("<html><br>Dear <b>Consultant,</b>")
                End If
                htmlMessage.Append("<br><span><style='font-family:trebuchet ms;font-size:13px'>Your NFO link is " & System.Net.WebUtility.HtmlEncode(url) & ".</style></span></b>")
                ' The flag is upper-cased before the test, so "g" and "G" both pick the first
                ' signature and support address, while any other value, including "", takes the
                ' second. A null flag throws here and ends in the error path.
                If invdistflag.ToUpper = "G" Then
                    htmlMessage.Append("<br>&nbsp;")
                    htmlMessage.Append("<br>Regards,</td></tr>")
                    htmlMessage.Append("<br>KBOLT GO Team")
                    htmlMessage.Append("<br><br> <span style='font-family:trebuchet ms;font-size: 10px'>Please write to us at  " & strSmailid_Kboltgo & " for further assistance.</span> ")
                Else
                    htmlMessage.Append("<br>&nbsp;")
                    htmlMessage.Append("<br>Regards,")
                    htmlMessage.Append("<br>NorvaNix Distributor Services")
                    htmlMessage.Append("<br><br> <span style='font-family:trebuchet ms;font-size: 10px'>Please write to us at  " & strSmailid & " for further assistance.</span> ")
                End If
                htmlMessage.Append("</body></html>")

                ' The mail is sent through a COM object created by ProgID, so the member calls
                ' below resolve at run time. The smtp and oMsg objects built above are not used to
                ' send.
                objCDO = CreateObject("CDO.Message")
                ' Server, port, send method and credentials are written into the CDO configuration
                ' fields and committed with Update before Send uses them.
                With objCDO.Configuration.Fields
                    .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = strGmail
                    .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = port
                    .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendusing
                    .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = auth
                    .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = frm_smtpUserName
                    .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = frm_smtpPassword
                    .Update()
                End With
                With objCDO.Fields
                    ' A custom header joins fund and url, for example fund "F1" and url "x" give
                    ' "NFOLink_F1_x".
                    .Item("urn:schemas:mailheader:X-APIHEADER") = "NFOLink_" & fund & "_" & url
                    .Update()
                End With

                ' Sender and subject use the same case-insensitive "G" test as the signature, so
                ' the address, subject and text match.
                If invdistflag.ToUpper = "G" Then
                    objCDO.From = strSmailid_Kboltgo
                Else
                    objCDO.From = strSmailid
                End If
                objCDO.To = agentemail
                objCDO.bcc = bccmailid

                If invdistflag.ToUpper = "G" Then
                    objCDO.subject = "NorvaNix KboltGo NFO link"
                Else
                    objCDO.subject = "NorvaNix LanroDexKart NFO link"
                End If


                objCDO.htmlBody = htmlMessage.ToString
                objCDO.Send()
                ' The returned string comes from oMsg's DeliveryNotificationOptions, not from the
                ' CDO send.
                d = oMsg.DeliveryNotificationOptions
                objCDO = Nothing
                Return d
            Catch ex As Exception
                WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "fnSendNFOlink", agentemail & "," & url)
                Return GetErrorcode(100, "Error occured while processing the Request")
            End Try
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Reqno only tags the log entry and the error message.
    ''' </summary>
    Public Function fn_MyTriggertoschemes(ByVal Reqno As String, ByVal fund As String, ByVal assetclass As String, ByVal ftype As String) As DataSet
        Try
            Dim conn As SqlConnection
            Dim adp As SqlDataAdapter
            Dim ds As DataSet
            Dim ENC As New EncodingDecoding
            ds = New DataSet

            Dim strapsettings As String
            Dim conAppSettin As String

            Dim cmd As New SqlCommand()
            ' The fund name is the appSettings key. Its value, passed through
            ' TamperProofStringDecode with the fixed "KBCONSTR" argument, becomes the connection
            ' string. An unknown fund throws and goes to the Catch.
            conAppSettin = ConfigurationManager.AppSettings(fund).ToString
            strapsettings = TamperProofStringDecode(conAppSettin, "KBCONSTR")


            conn = New SqlConnection(strapsettings)
            ' The adapter opens and closes the connection itself during Fill, so no explicit Open
            ' is needed.
            adp = New SqlDataAdapter("ktrack_Triggertoschemes", conn)

            adp.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 30).Value = fund
            adp.SelectCommand.Parameters.Add("@AssetClass", SqlDbType.VarChar).Value = assetclass
            adp.SelectCommand.Parameters.Add("@fType", SqlDbType.VarChar).Value = ftype
            adp.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Allows the procedure up to 600 seconds, ten minutes, before the command times out.
            adp.SelectCommand.CommandTimeout = 600
            adp.Fill(ds)

            ' Callers can look tables up by name: the first set is Dtinformation and the second,
            ' when present, is DtData. Sets after the second keep default names. If no result set
            ' comes back, Tables(0) throws and the error path runs.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            ' Flattens the inputs into one log string, e.g. "fund=F1,assetclass=EQ,ftype=N".
            Dim Params As String = "fund=" & fund & ",assetclass=" & assetclass & ",ftype=" & ftype
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString(), "ktrack_Triggertoschemes ", Params)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        Finally

        End Try
    End Function
End Class
