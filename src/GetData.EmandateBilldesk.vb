' Registers an e-mandate request through a stored procedure and, when the database reports
' success, builds an encoded link for the new request, draws a six-digit random number, sends an
' OTP link and mails for certain flag values, and records the link in a log. Each call opens its
' connection from an app setting decoded by TamperProofStringDecode, and the adapter's Fill opens
' and closes that connection. A second method writes a request and response pair to a separate log
' procedure on another connection. That method does not let exceptions escape to the caller.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ServiceModel
Imports System.Web.Script.Services
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports System.Text
Imports System.Configuration
Imports System.Data
Imports System.Data.Common
Imports System.ServiceModel.Web
Imports System.ServiceModel.Activation
Imports System.Web.Configuration
Imports System.Web.Mail
Imports System.Math
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json
Imports System.Xml.Serialization
Imports Microsoft.Reporting.WebForms
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.EnterpriseServices

Partial Public Class GetData

#Region "enach BilldeskData"
    ''' <summary>
    ''' Returns the procedure's dataset with table 0 renamed "Dtinformation" and, when a second
    ''' table exists, table 1 renamed "DtData"; any failure instead returns the dataset built by
    ''' GetErrorcode for code 100.
    ''' </summary>
    Public Function Emandate_BilldeskData(ByVal Reqno As String, ByVal Fund As String, ByVal Name As String, ByVal Email As String, _
                                          ByVal Contact As String, ByVal Bank_Code As String, ByVal Bank_Acno As String, ByVal Bank_ifsc As String, _
                                          ByVal UserId As String, ByVal Pan As String, ByVal txnamount As String, ByVal startdate As String, _
                                          ByVal enddate As String, ByVal siamount As String, ByVal InvDistFlag As String, ByVal arncode As String, _
                                          ByVal modulename As String, ByVal requid As String, ByVal reqsource As String, ByVal branch As String, _
                                          ByVal customfund As String, ByVal acno As String, ByVal frequency As String, _
                                          ByVal bankname As String) As DataSet
        Try
            Dim i As Integer = 0
            Dim en_Contact As String
            Dim conn As SqlConnection
            Dim sqlDa As SqlDataAdapter
            Dim ds As DataSet
            Dim status As String
            Dim en_ihno As String
            Dim Reqstring As String = Fund & "," & Name & "," & Email & "," & Contact & "," & Bank_Code & "," & Bank_Acno & "," & Bank_ifsc & "," & UserId & "," & Pan & "," & startdate & "," & enddate & "," & txnamount & "," & siamount
            en_ihno = ""
            Dim communityurl As String
            Dim amount As String
            Dim otpurl As String
            Dim otpresponse As DataSet
            Dim bsecommunity As String
            Dim rndNumber As String
            ' Empty amounts and account number become "0" so the procedure receives a
            ' numeric-looking string rather than an empty one.
            If siamount = "" Then
                siamount = "0"
            End If
            If txnamount = "" Then
                txnamount = "0"
            End If
            If Bank_Acno = "" Then
                Bank_Acno = "0"
            End If
            ' Assigning the integer 0 to a String parameter stores "0" through implicit
            ' conversion.
            If acno = "" Then
                acno = 0
            End If
            Dim encode As New EncodingDecoding
            ds = New DataSet
            Dim cmd As New SqlCommand
            ' The connection string is read from the "KBOLT" setting and decoded with the
            ' "KBCONSTR" key before use.
            Dim infosqlkb As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()
            conn = New SqlConnection(TamperProofStringDecode(infosqlkb, "KBCONSTR"))
            sqlDa = New SqlDataAdapter("ktrack_EnachBilldesk", conn)
            sqlDa.SelectCommand.CommandType = CommandType.StoredProcedure
            sqlDa.SelectCommand.Parameters.Add("@en_Fund", SqlDbType.VarChar, 10).Value = Fund
            sqlDa.SelectCommand.Parameters.Add("@en_CustomerName", SqlDbType.VarChar, 120).Value = Name
            sqlDa.SelectCommand.Parameters.Add("@en_Email", SqlDbType.VarChar, 200).Value = Email
            sqlDa.SelectCommand.Parameters.Add("@en_Contact", SqlDbType.VarChar, 50).Value = Contact
            sqlDa.SelectCommand.Parameters.Add("@en_BankId", SqlDbType.VarChar, 50).Value = Bank_Code
            sqlDa.SelectCommand.Parameters.Add("@en_Accountnumber", SqlDbType.VarChar, 50).Value = Bank_Acno
            ' Account type, status, amount type, authentication mode, currency, starting ihno and
            ' entry date are fixed here, not taken from the caller.
            sqlDa.SelectCommand.Parameters.Add("@en_AccountType", SqlDbType.VarChar, 50).Value = "SB"
            sqlDa.SelectCommand.Parameters.Add("@en_IFSCCode", SqlDbType.VarChar, 150).Value = Bank_ifsc
            sqlDa.SelectCommand.Parameters.Add("@en_Status", SqlDbType.VarChar, 20).Value = "Initiated"
            sqlDa.SelectCommand.Parameters.Add("@en_SIAmount", SqlDbType.VarChar, 20).Value = siamount
            sqlDa.SelectCommand.Parameters.Add("@en_SIAmountType", SqlDbType.VarChar, 50).Value = "Max"
            sqlDa.SelectCommand.Parameters.Add("@en_UserId", SqlDbType.VarChar, 70).Value = UserId
            sqlDa.SelectCommand.Parameters.Add("@en_Pan", SqlDbType.VarChar, 60).Value = Pan
            sqlDa.SelectCommand.Parameters.Add("@en_TxnAmount", SqlDbType.VarChar, 15).Value = txnamount
            sqlDa.SelectCommand.Parameters.Add("@en_StartDate", SqlDbType.VarChar, 15).Value = startdate
            sqlDa.SelectCommand.Parameters.Add("@en_EndDate", SqlDbType.VarChar, 15).Value = enddate
            sqlDa.SelectCommand.Parameters.Add("@en_Frequency", SqlDbType.VarChar, 10).Value = frequency
            sqlDa.SelectCommand.Parameters.Add("@en_AuthenticationMode", SqlDbType.VarChar, 100).Value = "N"
            sqlDa.SelectCommand.Parameters.Add("@en_Currency", SqlDbType.VarChar, 50).Value = "INR"
            sqlDa.SelectCommand.Parameters.Add("@en_Ihno", SqlDbType.VarChar, 20).Value = "0"
            sqlDa.SelectCommand.Parameters.Add("@en_Entdt", SqlDbType.VarChar).Value = ""
            sqlDa.SelectCommand.Parameters.Add("@arncode", SqlDbType.VarChar, 25).Value = arncode
            sqlDa.SelectCommand.Parameters.Add("@euincode", SqlDbType.VarChar, 25).Value = ""
            sqlDa.SelectCommand.Parameters.Add("@branch", SqlDbType.VarChar, 10).Value = branch
            sqlDa.SelectCommand.Parameters.Add("@InvDistFlag", SqlDbType.VarChar, 10).Value = InvDistFlag
            sqlDa.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            sqlDa.SelectCommand.Parameters.Add("@en_acno", SqlDbType.VarChar, 20).Value = acno
            sqlDa.SelectCommand.Parameters.Add("@bankname", SqlDbType.VarChar, 50).Value = bankname
            ' CommandTimeout is in seconds, so the procedure may run for up to 1000 seconds before
            ' Fill throws.
            sqlDa.SelectCommand.CommandTimeout = 1000
            sqlDa.Fill(ds)
            ' Two or more result tables mean the procedure returned request data alongside the
            ' status row; a single table carries only the status.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                If ds.Tables(0).Columns.Contains("Error_code") Then
                    ' Only an Error_code of "0" in the first row of table 0 counts as success; a
                    ' missing row throws and is handled by the Catch.
                    If ds.Tables(0).Rows(0)("Error_code").ToString() = "0" Then
                        If ds.Tables(1).Columns.Contains("en_contact") Then
                            ' The contact and ihno stored by the procedure replace the caller's
                            ' values, so the OTP goes to the number held in the database.
                            Contact = ds.Tables(1).Rows(0)("en_contact").ToString()
                        End If
                        If ds.Tables(1).Columns.Contains("en_ihno") Then
                            en_ihno = ds.Tables(1).Rows(0)("en_ihno").ToString()
                        End If
                        Dim communityen_ihno As String = ""
                        ' A customfund of "117" selects the "Commonenachshowdataurl" base; every
                        ' other value uses "enachshowdataurl", and the encoded ihno is appended to
                        ' either.
                        If customfund = "117" Then
                            communityen_ihno = ConfigurationManager.AppSettings("Commonenachshowdataurl").ToString() + encode.Encode(en_ihno)
                        Else
                            communityen_ihno = ConfigurationManager.AppSettings("enachshowdataurl").ToString() + encode.Encode(en_ihno)
                        End If
                        Dim rand As Integer
                        ' Four random bytes form an unsigned 32-bit value, and taking it modulo
                        ' 999999 gives a number from 0 to 999998, which always fits in an Integer.
                        Using rng As New RNGCryptoServiceProvider()
                            Dim rndBytes(3) As Byte
                            rng.GetBytes(rndBytes)
                            rand = CInt(BitConverter.ToUInt32(rndBytes, 0) Mod 999999UI)
                        End Using
                        ' "D6" left-pads with zeros, so 42 becomes "000042" and every value is six
                        ' characters long.
                        rndNumber = rand.ToString("D6")
                        ' Only the flags A, W, G and M, compared in upper case, trigger the OTP
                        ' link; other flags skip it but still get the link log below.
                        If InvDistFlag.ToUpper() = "A" Or InvDistFlag.ToUpper() = "W" Or InvDistFlag.ToUpper() = "G" Or InvDistFlag.ToUpper() = "M" Then
                            otpresponse = KTrack_GenerateOTP_URL_enach(Fund, en_ihno, rndNumber, Contact, "", en_ihno, communityen_ihno, "C", Pan, "")
                        End If
                        ' The link is logged as "Initiated" on every successful registration,
                        ' whatever the flag.
                        Ktrack_SaveLinkLog(en_ihno, "", Fund, "", communityen_ihno, "", "", "Initiated", Email, "")
                        If InvDistFlag.ToUpper() = "A" Or InvDistFlag.ToUpper() = "W" Or InvDistFlag.ToUpper() = "G" Or InvDistFlag.ToUpper() = "M" Then
                            ' The mail helpers receive the dataset after table 0 is renamed but
                            ' before table 1 is renamed to "DtData".
                            If ds.Tables(0).Rows(0)("Error_Code") = "0" Then
                                send_InvMail_New_enach(ds, "", "", communityen_ihno, Pan, "", Fund, InvDistFlag)
                                send_DistMail_New_enach(ds, "", "", "", Pan, "", InvDistFlag)
                            End If
                        End If
                    End If
                End If
                ' If the status table carries an "ihno" column, its first-row value overwrites the
                ' ihno read from table 1.
                If ds.Tables(0).Columns.Contains("ihno") Then
                    en_ihno = ds.Tables(0).Rows(0)("ihno").ToString()
                End If
                ' This rename runs whether or not the registration succeeded, so failed requests
                ' also return a "DtData" table.
                ds.Tables(1).TableName = "DtData"
            Else
                ' With one table, or none, indexing Tables(0) either reads the status row or
                ' throws into the Catch.
                If ds.Tables(0).Columns.Contains("ihno") Then
                    en_ihno = ds.Tables(0).Rows(0)("ihno").ToString()
                End If
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            ' The log reference combines the request number, PAN, name and email so the failed
            ' request can be traced.
            Dim RequestId As String = Reqno & "," & Pan & "," & Name & "," & Email
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString(), "Emandate_BilldeskData ", RequestId)
            ' The request number is prefixed to the message, and the caller gets an error dataset
            ' instead of an exception.
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        End Try
    End Function
    ''' <summary>
    ''' Writes one log row through "Ktrack_Enachbilldesk_log"; it has no declared return type and no
    ''' Return statement, so callers get nothing back.
    ''' </summary>
    Public Function Emandate_BilldeskLog(ByVal fund As String, ByVal reqString As String, ByVal resString As String, ByVal uid As String, _
                                         ByVal pan As String, ByVal ihno As String, ByVal statuscode As String)
        Try
            Dim conn As SqlConnection
            Dim sqlDa As SqlDataAdapter
            Dim ds As DataSet
            Dim encode As New EncodingDecoding
            ds = New DataSet
            Dim cmd As New SqlCommand
            ' This log uses the "KARVYMFS" setting, a different connection from the registration
            ' method, decoded with the same "KBCONSTR" key.
            Dim conninfo As String = System.Configuration.ConfigurationManager.AppSettings("KARVYMFS").ToString()
            conn = New SqlConnection(TamperProofStringDecode(conninfo, "KBCONSTR"))
            sqlDa = New SqlDataAdapter("Ktrack_Enachbilldesk_log", conn)
            sqlDa.SelectCommand.CommandType = CommandType.StoredProcedure
            sqlDa.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar, 4).Value = fund
            sqlDa.SelectCommand.Parameters.Add("@RequestString", SqlDbType.VarChar, 500).Value = reqString
            sqlDa.SelectCommand.Parameters.Add("@ResponseString", SqlDbType.VarChar, 500).Value = resString
            sqlDa.SelectCommand.Parameters.Add("@UserId", SqlDbType.VarChar, 200).Value = uid
            sqlDa.SelectCommand.Parameters.Add("@Pan", SqlDbType.VarChar, 15).Value = pan
            sqlDa.SelectCommand.Parameters.Add("@Ihno", SqlDbType.VarChar, 20).Value = ihno
            sqlDa.SelectCommand.Parameters.Add("@statuscode", SqlDbType.VarChar, 10).Value = statuscode
            sqlDa.SelectCommand.CommandTimeout = 1000
            ' Fill runs the procedure; the dataset is only a target for it and is discarded
            ' afterwards.
            sqlDa.Fill(ds)
        Catch ex As Exception
            ' On failure every input is joined into a "name=value" string so the lost log entry
            ' can be rebuilt from the error log.
            Dim strString As String = "Fund=" & fund & ",ReqString=" & reqString & ",ResString=" & resString & ",Uid=" & uid _
                                        & ",Pan=" & pan & ",ihno=" & ihno & ",statuscode=" & statuscode
            ' The "4444" prefix on the message and source tags these entries in WriteLog output,
            ' and the exception is not rethrown.
            WriteLog("4444" & ex.Message, "4444" & ex.Source, (System.DateTime.Now.ToString), "Ktrack_Enachbilldesk_log ", strString)
        End Try
    End Function
#End Region
End Class
