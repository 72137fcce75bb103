Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports ValneTia.EncodingDecoding
Imports System.Web.Services
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json
Imports ValneTia.EnachData

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
''' <summary>
''' Page that reads an encoded query parameter, loads a record through a stored procedure, shows it
''' in a form with the account number and amount masked, and on confirm copies the form values into
''' Session before redirecting to a configured URL carrying the re-encoded parameter.
''' </summary>
Public Class ShowEnachdata_Common : Inherits System.Web.UI.Page
    ''' <summary>
    ''' Shared by all handlers and query methods: each query method assigns a new DataSet here and
    ''' clears it in its Finally block. Return has already captured the reference by then, so
    ''' callers still get the filled set.
    ''' </summary>
    Dim dsgetdata As New DataSet
    ''' <summary>
    ''' Decodes the incoming qparam on load and in confirm, and re-encodes it for the redirect URL.
    ''' </summary>
    Dim obj1 As New EncodingDecoding
    Dim objGetdata As New GetData
    ''' <summary>
    ''' Runs its work only on the first request. The result set is cached in Session("dsgetdata") so
    ''' the postback handlers (confirm, OnBlur, Txtcnfbankacno_TextChanged) read it instead of
    ''' querying again.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            If Not IsPostBack Then
                Dim qparam As String
                ' The decoded value becomes the @ihno argument and is also kept in
                ' Session("qparam").
                qparam = obj1.Decode(Request.QueryString("qparam"))
                Session("qparam") = qparam
                dsgetdata = GetTransactiondetails("117", qparam)
                ' Must be stored before Bindqstr runs, because Bindqstr reloads dsgetdata from
                ' this Session key.
                Session("dsgetdata") = dsgetdata
                Dim accountnumber, Hdnamt As String
                ' Table 1 holds the record and only its row 0 is read; Table 0 holds the status
                ' columns Error_code and Error_Message.
                If dsgetdata.Tables(1).Columns.Contains("en_Accountnumber") Then
                    accountnumber = Convert.ToString(dsgetdata.Tables(1).Rows(0).Item("en_Accountnumber"))
                End If
                ' The hidden inputs get the unmasked account number and amount, while Bindqstr
                ' puts masked forms of them in the visible boxes.
                inphideacno.Value = accountnumber
                If dsgetdata.Tables(1).Columns.Contains("en_SIAmount") Then
                    Hdnamt = Convert.ToString(dsgetdata.Tables(1).Rows(0).Item("en_SIAmount"))
                End If
                inpamt.Value = Hdnamt
                Dim errormsg = "FALSE"
                Dim Errorcode As String
                If dsgetdata.Tables(0).Columns.Contains("Error_code") Then
                    Errorcode = Convert.ToString(dsgetdata.Tables(0).Rows(0).Item("Error_code"))
                End If
                Dim Errormessage As String
                If dsgetdata.Tables(0).Columns.Contains("Error_Message") Then
                    Errormessage = Convert.ToString(dsgetdata.Tables(0).Rows(0).Item("Error_Message"))
                End If
                ' The expired view is chosen only when the code is "1" and the uppercased message
                ' equals "URL EXPIRED." exactly. "Url expired." matches, but "URL EXPIRED" without
                ' the period falls to the Else branch and the form is bound.
                If Errorcode = "1" And (Errormessage.ToUpper = "URL EXPIRED.") Then
                    DIVEXPIRED.Visible = True
                    divEnachFields.Visible = False
                Else
                    DIVEXPIRED.Visible = False
                    Bindqstr(dsgetdata)
                End If
            End If
        Catch ex As Exception
            ' Any failure on first load is logged, and the form and confirm button are hidden so
            ' nothing can be submitted.
            objGetdata.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "BILLDESKenach_pageload", "")
            divEnachFields.Visible = False
            btnConfirm.Visible = False
        End Try
    End Sub
    ''' <summary>
    ''' Copies table 1 row 0 into the form. An empty name, contact or email leaves that box editable
    ''' instead of filling it.
    ''' </summary>
    Public Sub Bindqstr(ByVal dsgetdata As DataSet)
        Try
            If dsgetdata.Tables.Count < 0 Then
                Exit Sub
            End If
            Dim txtcustomername, PAN, maskcardno, card1, card2, strip, NEWCARD, Contact, newcontact, Email, FUND, txtamount, bankacno, Hdnamt As String
            If dsgetdata.Tables(1).Columns.Contains("en_customername") Then
                txtcustomername = Convert.ToString(dsgetdata.Tables(1).Rows(0).Item("en_customername"))
                If txtcustomername = "" Then
                    txtname.ReadOnly = False
                Else
                    txtname.Text = txtcustomername
                End If
            End If
            ' Every field from contact down to bank name is nested inside this check, so a result
            ' without an en_pan column fills none of them.
            If dsgetdata.Tables(1).Columns.Contains("en_pan") Then
                PAN = Convert.ToString(dsgetdata.Tables(1).Rows(0).Item("en_pan")).ToUpper
                txtpan.Text = PAN
                If dsgetdata.Tables(1).Columns.Contains("en_contact") Then
                    Contact = Convert.ToString(dsgetdata.Tables(1).Rows(0).Item("en_contact"))
                    Dim sb As New System.Text.StringBuilder()
                    ' Keeps only digit characters, so "+1 (555) 010" becomes "1555010". A value
                    ' with no digits leaves the box editable.
                    For I As Integer = 0 To Contact.Length - 1
                        If Char.IsDigit(Contact(I)) Then
                            sb.Append(Contact(I))
                        End If
                    Next
                    newcontact = Convert.ToString(sb)
                    If newcontact = "" Then
                        txtcontact.ReadOnly = False
                    Else
                        txtcontact.Text = newcontact
                    End If
                End If
                If dsgetdata.Tables(1).Columns.Contains("en_email") Then
                    Email = Convert.ToString(dsgetdata.Tables(1).Rows(0).Item("en_email"))
                    If Email = "" Then
                        txtmail.ReadOnly = False
                    Else
                        txtmail.Text = Email
                    End If
                End If
                If dsgetdata.Tables(1).Columns.Contains("en_SIAmount") Then
                    Hdnamt = Convert.ToString(dsgetdata.Tables(1).Rows(0).Item("en_SIAmount"))
                    ' Shows one X per character, so "25000" displays as "XXXXX"; the real amount
                    ' is only in the hidden inpamt.
                    txtmaxamount.Text = New String("X"c, Hdnamt.Length)
                End If
                ' Re-reads the PAN from the box, which holds the uppercased value set above.
                PAN = txtpan.Text
                If dsgetdata.Tables(1).Columns.Contains("en_fund") Then
                    FUND = Convert.ToString(dsgetdata.Tables(1).Rows(0).Item("en_fund"))
                End If

                ' Same DataSet as the parameter on first load, since Page_Load stores it in
                ' Session before calling this method.
                dsgetdata = Session("dsgetdata")
                Dim dsbank As New DataSet
                ' Queries bank records for this PAN with an empty fund code.
                dsbank = GetBankDetails("", PAN)
                If dsgetdata.Tables(1).Columns.Contains("en_StartDate") Then
                    txtstdt.Text = Convert.ToString(dsgetdata.Tables(1).Rows(0).Item("en_StartDate"))
                End If
                If dsgetdata.Tables(1).Columns.Contains("en_EndDate") Then
                    txtenddate.Text = Convert.ToString(dsgetdata.Tables(1).Rows(0).Item("en_EndDate"))
                End If
                If dsgetdata.Tables(1).Columns.Contains("en_Accountnumber") Then
                    bankacno = Convert.ToString(dsgetdata.Tables(1).Rows(0).Item("en_Accountnumber"))
                End If
                ' Replaces all but the last four characters with X, so "123456789012" becomes
                ' "XXXXXXXX9012". An account number shorter than four characters makes the String
                ' constructor throw. The Catch logs it and leaves the remaining boxes unfilled.
                Dim FirstTwelveDigits As String = New String("X"c, bankacno.Length - 4)
                Dim LastFourDigits As String = bankacno.Substring(bankacno.Length - 4, 4)
                txtbankacno.Text = FirstTwelveDigits & LastFourDigits
                If dsgetdata.Tables(1).Columns.Contains("en_IFSCCode") Then
                    txtifsc.Text = Convert.ToString(dsgetdata.Tables(1).Rows(0).Item("en_IFSCCode"))
                End If
                If dsgetdata.Tables(1).Columns.Contains("Bankname") Then
                    txtbankname.Text = Convert.ToString(dsgetdata.Tables(1).Rows(0).Item("Bankname"))
                End If
            End If
        Catch ex As Exception
            ' Failures are only logged; fields filled before the exception keep their values.
            objGetdata.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "BILLDESKenach_bindstr", "")

        End Try
    End Sub
    ''' <summary>
    ''' Runs the transaction lookup procedure with the decoded parameter and the fund code given by
    ''' the caller. Page_Load passes "117".
    ''' </summary>
    Function GetTransactiondetails(ByVal Customfund As String, ByVal ihno As String) As DataSet
        Try
            Dim GetData1 As New GetData

            ' The configured value is passed through GetData.TamperProofStringDecode before it is
            ' used as the connection string.
            Dim Strconn As String = ConfigurationManager.AppSettings("KBOLT").ToString
            Using Connection As New SqlConnection(GetData1.TamperProofStringDecode(Strconn, "KBCONSTR"))
                Using SDA As New SqlDataAdapter("ktrack_EnachBilldesk_get_taltevia", Connection)
                    SDA.SelectCommand.CommandType = CommandType.StoredProcedure
                    SDA.SelectCommand.Parameters.Add("@ihno", SqlDbType.VarChar, 10).Value = ihno
                    SDA.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = Customfund
                    dsgetdata = New DataSet
                    ' Fill opens and closes the connection itself and turns each result set into
                    ' one table, in order. That order is why callers index Tables(0) for status
                    ' and Tables(1) for the record.
                    SDA.Fill(dsgetdata)
                End Using

            End Using
            ' If the query throws, the error is logged and the function ends without a Return, so
            ' the caller receives Nothing.
            Return dsgetdata
        Catch ex As Exception
            objGetdata.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "BILLDESKenach_GetTransactiondetails", "")

        Finally
            dsgetdata = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Same pattern as GetTransactiondetails against the bank-name procedure; it also returns
    ''' Nothing after a logged failure.
    ''' </summary>
    Function GetBankDetails(ByVal fund As String, ByVal Pan As String) As DataSet
        Try

            Dim GetData1 As New GetData
            Dim Strconn As String = ConfigurationManager.AppSettings("KBOLT").ToString
            Using Connection As New SqlConnection(GetData1.TamperProofStringDecode(Strconn, "KBCONSTR"))
                Using SDA As New SqlDataAdapter("ktrack_getbanknames_bypan", Connection)
                    SDA.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 10).Value = fund.Trim
                    SDA.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = Pan
                    ' Setting the command type after adding parameters is fine, because nothing
                    ' executes until Fill.
                    SDA.SelectCommand.CommandType = CommandType.StoredProcedure
                    dsgetdata = New DataSet
                    SDA.Fill(dsgetdata)
                End Using

            End Using
            Return dsgetdata
        Catch ex As Exception
            objGetdata.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "BILLDESKenach_Getbankdetails", "")

        Finally
            dsgetdata = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Reorders the start and end date strings, then sends all thirteen values to the update
    ''' procedure. Unlike the two lookup methods, it rethrows after logging.
    ''' </summary>
    Function updatedetails(ByVal ihno As String, ByVal fund As String, ByVal Name As String, ByVal Pan As String, ByVal Contact As String, ByVal Mail As String, ByVal Bankname As String, ByVal IFSC As String, ByVal Maxamount As String, ByVal Stdt As String, ByVal Enddt As String, ByVal euincode As String, ByVal bankacno As String) As DataSet
        Try
            dsgetdata = New DataSet
            Dim GetData1 As New GetData
            Dim ar As String() = New String(4) {}
            ' String.Format treats Stdt itself as the format string, so a value without braces
            ' comes back unchanged. Splitting on "/" and swapping the first two parts turns
            ' "a/b/c" into "b/a/c". Input with fewer than two slashes throws on index 2.
            ar(0) = String.Format(Stdt, "MM/dd/yyyy").Split(New Char() {"/"c})(1)
            ar(1) = "/"
            ar(2) = String.Format(Stdt, "MM/dd/yyyy").Split(New Char() {"/"c})(0)
            ar(3) = "/"
            ar(4) = String.Format(Stdt, "MM/dd/yyyy").Split(New Char() {"/"c})(2)
            Stdt = String.Concat(ar)

            ar = New String(4) {}
            ar(0) = String.Format(Enddt, "MM/dd/yyyy").Split(New Char() {"/"c})(1)
            ar(1) = "/"
            ar(2) = String.Format(Enddt, "MM/dd/yyyy").Split(New Char() {"/"c})(0)
            ar(3) = "/"
            ar(4) = String.Format(Enddt, "MM/dd/yyyy").Split(New Char() {"/"c})(2)
            Enddt = String.Concat(ar)

            Dim Strconn As String = ConfigurationManager.AppSettings("KBOLT").ToString
            Using Connection As New SqlConnection(GetData1.TamperProofStringDecode(Strconn, "KBCONSTR"))
                Using SDA As New SqlDataAdapter("ktrack_EnachBilldesk_update", Connection)
                    SDA.SelectCommand.CommandType = CommandType.StoredProcedure
                    SDA.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 20).Value = fund.Trim
                    SDA.SelectCommand.Parameters.Add("@ihno", SqlDbType.VarChar, 10).Value = ihno
                    SDA.SelectCommand.Parameters.Add("@name", SqlDbType.VarChar, 150).Value = Name
                    SDA.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = Pan
                    SDA.SelectCommand.Parameters.Add("@contact", SqlDbType.VarChar, 50).Value = Contact
                    SDA.SelectCommand.Parameters.Add("@email", SqlDbType.VarChar, 200).Value = Mail
                    SDA.SelectCommand.Parameters.Add("@bankname", SqlDbType.VarChar, 150).Value = Bankname.Trim
                    SDA.SelectCommand.Parameters.Add("@ifsccode", SqlDbType.VarChar, 150).Value = IFSC
                    SDA.SelectCommand.Parameters.Add("@txnamount", SqlDbType.VarChar, 15).Value = Maxamount
                    SDA.SelectCommand.Parameters.Add("@startdate", SqlDbType.VarChar).Value = Stdt
                    SDA.SelectCommand.Parameters.Add("@enddate", SqlDbType.VarChar).Value = Enddt
                    SDA.SelectCommand.Parameters.Add("@euincode", SqlDbType.VarChar, 245).Value = euincode
                    SDA.SelectCommand.Parameters.Add("@Acno", SqlDbType.VarChar, 30).Value = bankacno
                    ' Fill is what executes the update; the returned set holds whatever result
                    ' sets the procedure selects.
                    SDA.Fill(dsgetdata)
                End Using
            End Using
            Return dsgetdata
        Catch ex As Exception
            ' The log entry carries ihno, and the exception then propagates to the caller.
            objGetdata.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "BILLDESKenach_updateenach", ihno.ToString)

            Throw ex
        Finally
            dsgetdata = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Reads identifiers from the cached set, copies the form into Session and redirects. It
    ''' depends on Session("dsgetdata") from the first load; if that is gone, dsreq is Nothing and
    ''' the Catch only logs.
    ''' </summary>
    Protected Sub confirm(sender As Object, e As EventArgs) Handles btnConfirm.Click
        Try
            Dim Bankid, qparam As String
            Dim dsgetdata1, dsreq, dsgetuserid As New DataSet
            dsreq = Session("dsgetdata")
            Dim fund, ihno, euincode As String
            If dsreq.Tables(1).Columns.Contains("en_fund") Then
                fund = Convert.ToString(dsreq.Tables(1).Rows(0).Item("en_fund"))
            End If
            If dsreq.Tables(1).Columns.Contains("en_ihno") Then
                ihno = Convert.ToString(dsreq.Tables(1).Rows(0).Item("en_ihno"))
            End If
            ' Decodes the query string again rather than reading Session("qparam"), and re-encodes
            ' it for the redirect below.
            qparam = obj1.Decode(Request.QueryString("qparam"))
            If dsreq.Tables(1).Columns.Contains("en_BankId") Then
                Bankid = Convert.ToString(dsreq.Tables(1).Rows(0).Item("en_BankId"))
            End If
            Dim MaxAmount As String = "0"
            If txtmaxamount.Text <> "" Then
                MaxAmount = txtmaxamount.Text
            End If
            If dsreq.Tables.Count > 1 Then
                If dsreq.Tables(0).Columns.Contains("Error_Code") Then
                    ' When the status code is "0", fund and ihno are re-read from the record, and
                    ' euincode is read only if its column exists.
                    If dsreq.Tables(0).Rows(0).Item("Error_Code") = "0" Then
                        fund = dsreq.Tables(1).Rows(0).Item("en_fund").ToString
                        ihno = dsreq.Tables(1).Rows(0).Item("en_ihno").ToString
                        If dsreq.Tables(1).Columns.Contains("en_euincode") Then
                            euincode = dsreq.Tables(1).Rows(0).Item("en_euincode").ToString
                        End If
                    End If
                End If
            End If
            ' Session.Add replaces an existing key's value, so repeated confirms overwrite the
            ' stored entries. The amount and account number come from the confirmation boxes, not
            ' from the masked display boxes.
            Session.Add("name", txtname.Text)
            Session.Add("mail", txtmail.Text)
            Session.Add("pan", txtpan.Text)
            Session.Add("contact", txtcontact.Text)
            Session.Add("bankname", txtbankname.Text)
            Session.Add("ifsc", txtifsc.Text)
            Session.Add("amount", Txtconfirmamount.Text)
            Session.Add("stdt", txtstdt.Text)
            Session.Add("enddt", txtenddate.Text)
            Session.Add("confbankacno", Txtcnfbankacno.Text)
            Session.Add("bankname", txtbankname.Text)
            Session.Add("bankid", Bankid)
            Dim NewUrl As String = ""
            NewUrl = ConfigurationManager.AppSettings("CommonenachCofirmdataurl").ToString() + obj1.Encode(qparam)
            ' Passing False avoids aborting the thread, and CompleteRequest then skips the
            ' remaining pipeline events so the redirect is sent at once.
            Response.Redirect(NewUrl, False)
            Context.ApplicationInstance.CompleteRequest()
        Catch ex As Exception
            objGetdata.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "BILLDESKenach_confirmenach", "")

        End Try
    End Sub
    ''' <summary>
    ''' Compares the typed confirmation account number with the full stored one. The comparison is
    ''' exact, so "1234 " differs from "1234". A mismatch writes an alert script into the response.
    ''' </summary>
    Protected Sub OnBlur(sender As Object, e As EventArgs)
        dsgetdata = Session("dsgetdata")
        Dim bankacno As String

        If dsgetdata.Tables(1).Columns.Contains("en_Accountnumber") Then
            bankacno = Convert.ToString(dsgetdata.Tables(1).Rows(0).Item("en_Accountnumber"))
        End If
        If bankacno <> Txtcnfbankacno.Text Then
            Response.Write("<script>alert('Please Enter valid Account Number');</script>")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Runs the same exact comparison against the cached account number whenever the confirmation
    ''' box's text changes on a postback.
    ''' </summary>
    Protected Sub Txtcnfbankacno_TextChanged(sender As Object, e As EventArgs) Handles Txtcnfbankacno.TextChanged
        dsgetdata = Session("dsgetdata")
        Dim bankacno As String

        If dsgetdata.Tables(1).Columns.Contains("en_Accountnumber") Then
            bankacno = Convert.ToString(dsgetdata.Tables(1).Rows(0).Item("en_Accountnumber"))
        End If
        If bankacno <> Txtcnfbankacno.Text Then
            Response.Write("<script>alert('Please Enter valid Account Number');</script>")
            Exit Sub
        End If
    End Sub
End Class
