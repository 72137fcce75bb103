' Each public method runs one SQL Server stored procedure through a SqlDataAdapter and returns the
' filled DataSet. The connection string comes from an appSettings entry and is passed through
' TamperProofStringDecode with the key "KBCONSTR". The first result table is renamed
' "Dtinformation", and a second one is renamed where the procedure returns it. The registration
' methods then hand the DataSet to the confirmation-mail routine. Any exception is logged and
' replaced by the DataSet from GetErrorcode(100, ...), so callers get a DataSet rather than an
' exception. The methods share no state, and each call builds its own connection and adapter.
Imports System
Imports System.Data
Imports System.Configuration
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.Reporting.WebForms
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html

Imports System.ServiceModel
Imports System.Xml.Serialization
Imports System.Linq
Imports System.Net.Mail
Imports Newtonsoft
Imports Newtonsoft.Json

Imports DotNetIntegrationKit
Imports System.Web.Script.Serialization


Partial Public Class GetData

    ''' <summary>
    ''' All fourteen inputs go to the procedure as VarChar(150). The password is sent to the
    ''' procedure but left out of the error log entry.
    ''' </summary>
    Public Function getAccountstatement(ByVal emailid As String, ByVal password As String, ByVal soaflag As String, ByVal panno As String, ByVal iFUND As String, ByVal iFolio As String, ByVal iBroker As String, ByVal iBrokermail As String, ByVal iUserid As String, ByVal i_ReqBy As String, ByVal i_LogInFlag As String, fromDate As String, toDate As String, stmtFlag As String) As DataSet
        Try
            ' The comparison ignores case, so "a" and "A" both replace whatever broker the caller
            ' sent with "*" before it reaches the procedure.
            If i_ReqBy.ToUpper = "A" Then
                iBroker = "*"
            End If
            Dim sqlda As SqlDataAdapter
            Dim ds As New DataSet
            Dim Sqlcmd As New SqlCommand
            Dim sqlconn As SqlConnection
            Dim strappmdf As String

            ' This method reads the "mfdweb" setting, while the ARN search reads "KBOLT" and
            ' registration reads "KARVYMFS". The same decode key is used for all of them.
            strappmdf = ConfigurationManager.AppSettings("mfdweb").ToString
            sqlconn = New SqlConnection(TamperProofStringDecode(strappmdf, "KBCONSTR"))
            sqlda = New SqlDataAdapter("valnetia_InsertSOArequestv13_V17", sqlconn)
            sqlda.SelectCommand.CommandType = CommandType.StoredProcedure
            sqlda.SelectCommand.Parameters.Add("@i_Emailid", SqlDbType.VarChar, 150).Value = emailid
            sqlda.SelectCommand.Parameters.Add("@i_soapwd", SqlDbType.VarChar, 150).Value = password
            sqlda.SelectCommand.Parameters.Add("@i_soaflag", SqlDbType.VarChar, 150).Value = soaflag
            sqlda.SelectCommand.Parameters.Add("@i_pan", SqlDbType.VarChar, 150).Value = panno
            sqlda.SelectCommand.Parameters.Add("@i_FUND", SqlDbType.VarChar, 150).Value = iFUND
            sqlda.SelectCommand.Parameters.Add("@i_folio", SqlDbType.VarChar, 150).Value = iFolio
            sqlda.SelectCommand.Parameters.Add("@i_broker", SqlDbType.VarChar, 150).Value = iBroker
            sqlda.SelectCommand.Parameters.Add("@i_brokermail", SqlDbType.VarChar, 150).Value = iBrokermail
            sqlda.SelectCommand.Parameters.Add("@i_reqby", SqlDbType.VarChar, 150).Value = i_ReqBy
            sqlda.SelectCommand.Parameters.Add("@i_Userid", SqlDbType.VarChar, 150).Value = iUserid
            sqlda.SelectCommand.Parameters.Add("@i_LogInFlag", SqlDbType.VarChar, 150).Value = i_LogInFlag
            sqlda.SelectCommand.Parameters.Add("@i_Fromdate", SqlDbType.VarChar, 150).Value = fromDate
            sqlda.SelectCommand.Parameters.Add("@I_ToDate", SqlDbType.VarChar, 150).Value = toDate
            sqlda.SelectCommand.Parameters.Add("@stmt_flag", SqlDbType.VarChar, 150).Value = stmtFlag

            ' CommandTimeout is in seconds, so 600 gives the procedure up to ten minutes before
            ' Fill throws.
            sqlda.SelectCommand.CommandTimeout = 600
            ' Fill opens the closed connection itself and closes it again when done, so the
            ' connection is never opened explicitly here.
            sqlda.Fill(ds)

            If (ds.Tables.Count > 0) Then
                ds.Tables(0).TableName = "Dtinformation"
                ' The added column is filled only on the first row, and other rows keep DBNull.
                ' Callers read the flag from row 0.
                ds.Tables(0).Columns.Add("EncryptionFlag", GetType(String))
                ds.Tables(0).Rows(0)("EncryptionFlag") = "N"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If

            Return ds



        Catch ex As Exception
            ' The context string joins the inputs with no separators. For example, soaflag "Y" and
            ' panno "X1" log as "...YX1...".
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "getAccountStatement", emailid & soaflag & panno & fromDate & toDate & stmtFlag)
            Return GetErrorcode(100, "Error occured while processing the Request")
        End Try
    End Function

    Public Function arnSearch(ByVal Reqno As String, ByVal arn As String, ByVal subArn As String, ByVal fund As String) As DataSet

        Try

            Dim sqlda As SqlDataAdapter
            Dim ds As New DataSet
            Dim Sqlcmd As New SqlCommand
            Dim sqlconn As SqlConnection
            Dim strappmdf As String

            strappmdf = ConfigurationManager.AppSettings("KBOLT").ToString
            sqlconn = New SqlConnection(TamperProofStringDecode(strappmdf, "KBCONSTR"))
            sqlda = New SqlDataAdapter("Ktrack_ARN_Search", sqlconn)

            ' The parameters live on the SelectCommand, so setting CommandType after adding them
            ' gives the same call as setting it first.
            sqlda.SelectCommand.Parameters.Add("@ARN", SqlDbType.VarChar, 50).Value = arn
            sqlda.SelectCommand.Parameters.Add("@SubARN", SqlDbType.VarChar, 50).Value = subArn
            sqlda.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 50).Value = fund
            sqlda.SelectCommand.CommandType = CommandType.StoredProcedure
            sqlda.SelectCommand.CommandTimeout = 600
            sqlda.Fill(ds)

            ' With two or more result sets, the second one becomes "DtData". Any further tables
            ' keep their default names.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            Dim oParam As String = "@arn=" & arn & ",@subArn=" & subArn
            ' The procedure name is logged as the operation, and the request number goes to both
            ' the log and the returned message. This lets a reported error code be matched to its
            ' log entry.
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString, "Ktrack_ARN_Search", oParam)
            Return GetErrorcode(100, "Error Code " & Reqno & " : Error occured while processing the Request")
        End Try
    End Function

    Public Function Reguser_Viaemailotp(ByVal Fname As String, ByVal Lname As String, ByVal MailId As String, ByVal Hintqstn As String, _
             ByVal HintAns As String, ByVal dob As String, ByVal mobile As String, ByVal userid As String, ByVal pwd As String, ByVal pan As String, _
             ByVal moduleName As String) As DataSet
        Try

            Dim ds As New DataSet
            Dim Sqlcmd As New SqlCommand
            Dim sqlconn As SqlConnection
            Dim strappmdf As String

            strappmdf = ConfigurationManager.AppSettings("KARVYMFS").ToString
            sqlconn = New SqlConnection(TamperProofStringDecode(strappmdf, "KBCONSTR"))

            ' The moduleName argument is not sent to this procedure. It is used only by the
            ' confirmation mail below.
            Dim sqlda As New SqlDataAdapter("ValneTia_InvRegisterV14_V17", sqlconn)

            sqlda.SelectCommand.Parameters.Add("@i_Fname", SqlDbType.VarChar, 150).Value = Fname
            sqlda.SelectCommand.Parameters.Add("@i_lname", SqlDbType.VarChar, 150).Value = Lname
            sqlda.SelectCommand.Parameters.Add("@i_mailid", SqlDbType.VarChar, 150).Value = MailId
            ' Concatenating with "" turns a Nothing hint question or answer into an empty string.
            ' This way the parameter value is never Nothing.
            sqlda.SelectCommand.Parameters.Add("@i_hintques", SqlDbType.VarChar, 150).Value = Hintqstn & ""
            sqlda.SelectCommand.Parameters.Add("@i_hintans", SqlDbType.VarChar, 150).Value = HintAns & ""
            sqlda.SelectCommand.Parameters.Add("@i_dob", SqlDbType.VarChar, 150).Value = dob
            sqlda.SelectCommand.Parameters.Add("@i_mobile", SqlDbType.VarChar, 150).Value = mobile
            sqlda.SelectCommand.Parameters.Add("@i_UserID", SqlDbType.VarChar, 150).Value = userid
            sqlda.SelectCommand.Parameters.Add("@i_passwd", SqlDbType.VarChar, 150).Value = pwd
            sqlda.SelectCommand.Parameters.Add("@i_PAN", SqlDbType.VarChar, 150).Value = pan

            sqlda.SelectCommand.CommandType = CommandType.StoredProcedure
            sqlda.SelectCommand.CommandTimeout = 600
            sqlda.Fill(ds)

            ' Mail work runs only when the procedure returns more than one table. The string
            ' returned by Genpdf_New is passed on to SendConfMail_New together with the same
            ' DataSet.
            If ds.Tables.Count > 1 Then
                Dim result As String = Genpdf_New(ds, userid, "", "")

                SendConfMail_New(ds, result, userid, moduleName, "")
            End If

            ' Unlike the newer registration method, the second table is not renamed here. The flag
            ' column is added whether or not mail was sent.
            ds.Tables(0).TableName = "Dtinformation"
            ds.Tables(0).Columns.Add("EncryptionFlag", GetType(String))
            ds.Tables(0).Rows(0)("EncryptionFlag") = "N"

            Return ds

        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "Reguser", Fname & Lname & MailId & Hintqstn)
            Return GetErrorcode(100, "Error occured while processing the Request")
        End Try
    End Function

    ''' <summary>
    ''' This method works the same way as Reguser_Viaemailotp, with two differences. It calls a
    ''' different procedure with one extra customfund parameter, and it skips Genpdf_New.
    ''' </summary>
    Public Function Reguser_Viaemailotp_New(ByVal Fname As String, ByVal Lname As String, ByVal MailId As String, ByVal Hintqstn As String, _
        ByVal HintAns As String, ByVal dob As String, ByVal mobile As String, ByVal userid As String, ByVal pwd As String, ByVal pan As String, _
        ByVal moduleName As String, ByVal customfund As String) As DataSet
        Try

            Dim ds As New DataSet
            Dim Sqlcmd As New SqlCommand
            Dim sqlconn As SqlConnection
            Dim strappmdf As String

            strappmdf = ConfigurationManager.AppSettings("KARVYMFS").ToString
            sqlconn = New SqlConnection(TamperProofStringDecode(strappmdf, "KBCONSTR"))

            Dim sqlda As New SqlDataAdapter("Ktrack_Smartservice_InvRegister_NoInv_V17", sqlconn)

            sqlda.SelectCommand.Parameters.Add("@i_Fname", SqlDbType.VarChar, 150).Value = Fname
            sqlda.SelectCommand.Parameters.Add("@i_lname", SqlDbType.VarChar, 150).Value = Lname
            sqlda.SelectCommand.Parameters.Add("@i_mailid", SqlDbType.VarChar, 150).Value = MailId
            sqlda.SelectCommand.Parameters.Add("@i_hintques", SqlDbType.VarChar, 150).Value = Hintqstn & ""
            sqlda.SelectCommand.Parameters.Add("@i_hintans", SqlDbType.VarChar, 150).Value = HintAns & ""
            sqlda.SelectCommand.Parameters.Add("@i_dob", SqlDbType.VarChar, 150).Value = dob
            sqlda.SelectCommand.Parameters.Add("@i_mobile", SqlDbType.VarChar, 150).Value = mobile
            sqlda.SelectCommand.Parameters.Add("@i_UserID", SqlDbType.VarChar, 150).Value = userid
            sqlda.SelectCommand.Parameters.Add("@i_passwd", SqlDbType.VarChar, 150).Value = pwd
            sqlda.SelectCommand.Parameters.Add("@i_PAN", SqlDbType.VarChar, 150).Value = pan
            ' customfund goes both to the procedure and to SendConfMail_New, which receives it in
            ' place of the empty string the older method passes.
            sqlda.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 150).Value = customfund

            sqlda.SelectCommand.CommandType = CommandType.StoredProcedure
            sqlda.SelectCommand.CommandTimeout = 600
            sqlda.Fill(ds)

            If ds.Tables.Count > 1 Then

                ' The mail call receives "" where the older method passes the Genpdf_New result.
                ' It runs before the tables are renamed, so it sees the DataSet's default table
                ' names.
                SendConfMail_New(ds, "", userid, moduleName, customfund)

                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(0).Columns.Add("EncryptionFlag", GetType(String))
                ds.Tables(0).Rows(0)("EncryptionFlag") = "N"
                ' The second table is named "Dtdata" here, while the ARN search names its second
                ' table "DtData".
                ds.Tables(1).TableName = "Dtdata"
            Else
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(0).Columns.Add("EncryptionFlag", GetType(String))
                ds.Tables(0).Rows(0)("EncryptionFlag") = "N"
            End If

            Return ds

        Catch ex As Exception
            ' Both registration methods log under the label "Reguser", so the log entry alone does
            ' not show which procedure failed.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "Reguser", Fname & Lname & MailId & Hintqstn)
            Return GetErrorcode(100, "Error occured while processing the Request")
        End Try
    End Function

End Class
