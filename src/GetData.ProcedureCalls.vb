Imports System.Data.SqlClient
Imports System.Net.Mail

Partial Public Class GetData

    ''' <summary>
    ''' Runs one stored procedure on the connection named by settingKey with the given
    ''' name/value pairs as VarChar parameters. Table 0 becomes "Dtinformation", table 1 "DtData".
    ''' A failure is logged against Reqno and answers error 100.
    ''' </summary>
    Private Function FillProcedure(ByVal Reqno As String, ByVal settingKey As String, ByVal procName As String, ByVal ParamArray nameValues() As String) As DataSet
        Try
            Dim ds As New DataSet
            Dim constring As String = System.Configuration.ConfigurationManager.AppSettings(settingKey).ToString
            Dim da As New SqlDataAdapter(procName, New SqlConnection(TamperProofStringDecode(constring, "KBCONSTR")))
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.CommandTimeout = 600
            For i As Integer = 0 To nameValues.Length - 2 Step 2
                da.SelectCommand.Parameters.Add(nameValues(i), SqlDbType.VarChar, 500).Value = nameValues(i + 1) & ""
            Next
            da.Fill(ds)
            If ds.Tables.Count > 0 Then ds.Tables(0).TableName = "Dtinformation"
            If ds.Tables.Count > 1 Then ds.Tables(1).TableName = "DtData"
            Return ds
        Catch ex As Exception
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString, procName, String.Join(",", nameValues))
            Return GetErrorcode(100, "Error occured while processing the Request")
        End Try
    End Function

    ''' <summary>
    ''' The penny-drop service's user id and password for the fund and application (Status "S"
    ''' when found, UserID, Passwd).
    ''' </summary>
    Public Function PennyDropDest(ByVal KMR_Slno As String, ByVal Fund As String, ByVal APPID As String) As DataSet
        Return FillProcedure(KMR_Slno, "KBOLT", "Ktrack_PennyDropDest", "@i_Fund", Fund, "@i_APPID", APPID)
    End Function

    ''' <summary>
    ''' Stores the session key pair of a penny-drop call (ErrorCode "0" when stored).
    ''' </summary>
    Public Function GenerateToken(ByVal KMR_Slno As String, ByVal PasswordKey As String, ByVal SecurityPassword As String) As DataSet
        Return FillProcedure(KMR_Slno, "KBOLT", "Ktrack_PennyDropGenerateToken", "@i_PasswordKey", PasswordKey, "@i_SecurityPassword", SecurityPassword)
    End Function

    ''' <summary>
    ''' The security password stored for a session key (ErrorCode, SecurityKey).
    ''' </summary>
    Public Function getsessionid(ByVal KMR_Slno As String, ByVal PasswordKey As String) As DataSet
        Return FillProcedure(KMR_Slno, "KBOLT", "Ktrack_PennyDropGetSessionId", "@i_PasswordKey", PasswordKey)
    End Function

    ''' <summary>
    ''' All cities, beside getcitiesbystate on the same connection.
    ''' </summary>
    Public Function GetCities(ByVal KMR_Slno As String) As DataSet
        Return FillProcedure(KMR_Slno, "117", "miraedit_GetCities")
    End Function

    ''' <summary>
    ''' The confirmation data of a transaction to re-initiate, by fund and ihno.
    ''' </summary>
    Public Function Getpurchaseconfirmationdata_reintiate(ByVal Fund As String, ByVal Ihno As String, ByVal Customfund As String) As DataSet
        Return FillProcedure(Ihno, "KBOLT", "Ktrack_Txndata_reinitiate", "@i_fund", Fund, "@i_ihno", Ihno, "@i_customfund", Customfund)
    End Function

    Public Function Testsave(ByVal id As String, ByVal name As String, ByVal sal As String, ByVal doj As String) As DataSet
        Return FillProcedure(id, "KBOLT", "Testsave", "@id", id, "@name", name, "@sal", sal, "@doj", doj)
    End Function

    ''' <summary>
    ''' Mails the investor the eKYC link.
    ''' </summary>
    Public Function eKYCMail_Investor(ByVal Reqno As String, ByVal InvName As String, ByVal InvEmail As String, ByVal InvPan As String, ByVal InvMobile As String, ByVal Url As String, ByVal InvDistFlag As String, ByVal customfund As String) As DataSet
        Dim body As String = "<p>Dear " & InvName & ",</p><p>Please complete the eKYC of PAN " & InvPan & " through the link <a href='" & Url & "'>Click Here</a>.</p>"
        Return SendeKYCMail(Reqno, InvEmail, "eKYC link", body, customfund)
    End Function

    ''' <summary>
    ''' Tells the distributor that the eKYC link went to the investor.
    ''' </summary>
    Public Function eKYCMail_Dist(ByVal Reqno As String, ByVal InvName As String, ByVal InvEmail As String, ByVal InvPan As String, ByVal InvMobile As String, ByVal DistName As String, ByVal DistUserId As String, ByVal Url As String, ByVal ArnCode As String, ByVal InvDistFlag As String, ByVal customfund As String) As DataSet
        Dim body As String = "<p>Dear " & DistName & " (" & ArnCode & "),</p><p>The eKYC link for your investor " & InvName & " (PAN " & InvPan & ", mobile " & InvMobile & ") has been sent to " & InvEmail & ": <a href='" & Url & "'>" & Url & "</a></p>"
        Return SendeKYCMail(Reqno, DistUserId, "eKYC link sent to " & InvName, body, customfund)
    End Function

    Private Function SendeKYCMail(ByVal Reqno As String, ByVal toAddress As String, ByVal subject As String, ByVal body As String, ByVal customfund As String) As DataSet
        Try
            Using smtp As New SmtpClient()
            smtp.Host = System.Configuration.ConfigurationManager.AppSettings("Server").ToString()
            smtp.Credentials = New System.Net.NetworkCredential(System.Configuration.ConfigurationManager.AppSettings("smtpUserName").ToString(), System.Configuration.ConfigurationManager.AppSettings("smtpPassword").ToString())
            smtp.Port = Convert.ToInt32(System.Configuration.ConfigurationManager.AppSettings("smtpserverport").ToString)
            smtp.EnableSsl = True
            Dim msg As New MailMessage
            msg.From = New MailAddress(System.Configuration.ConfigurationManager.AppSettings("frmEmailid").ToString)
            msg.To.Add(toAddress)
            msg.Subject = subject
            msg.IsBodyHtml = True
            msg.Body = body & "<p>Regards,<br/>" & GetCustomFundDesc(customfund) & "</p>"
            smtp.Send(msg)
            End Using
            Return GetErrorcode(0, "Email sent successfully")
        Catch ex As Exception
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString, "eKYCMailSend", toAddress)
            Return GetErrorcode(100, "Error occured while processing the Request")
        End Try
    End Function

End Class
