Imports DotNetIntegrationKit
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web
Imports System.Net.Mail

''' <summary>
''' Shows a customer's stored details so they can confirm a mandate registration, then saves the
''' confirmed details and redirects. On the first request, Page_Load decodes the qparam query value
''' and loads the matching record through a stored procedure. It caches the resulting DataSet in
''' Session and fills the form from it, and Bindqstr adds the bank accounts found for the PAN. On
''' the confirm click, the cached record and the edited form values go to updatedetails. A success
''' code in the result sends the browser to a configured URL carrying the encoded returned number,
''' and the bank dropdown and checkbox keep the IFSC, account and button fields in step.
''' </summary>
Public Class ShowEnachData
    Inherits System.Web.UI.Page

    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents txtname As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtpan As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtcontact As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtmail As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlBankNames As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtifsc As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtbankacno As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtmaxamount As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtstdt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtenddate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents chkValue As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnConfirm As Global.System.Web.UI.WebControls.Button
    Protected WithEvents hdnId As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hdnTrtype As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hdnQparam As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents msg As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents pgiaction As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnvpg As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents tblfoot As Global.System.Web.UI.HtmlControls.HtmlTable

    ''' <summary>
    ''' Page-level DataSet shared by the three fetch functions. Each one assigns it a new set and
    ''' clears it in Finally, so callers must keep the returned reference rather than read this
    ''' field.
    ''' </summary>
    Dim dsgetdata As New DataSet
    ''' <summary>
    ''' The same encoder decodes the incoming qparam in Page_Load and encodes the outgoing number in
    ''' confirm.
    ''' </summary>
    Dim obj1 As New EncodingDecoding
    Dim objGetdata As New GetData
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Runs only on the first request. Postbacks rely on the DataSet cached in
            ' Session("dsgetdata"), which confirm reads back.
            If Not IsPostBack Then
                Dim ihno As String = obj1.Decode(Request.QueryString("qparam"))
                Session("qparam") = ihno
                dsgetdata = GetTransactiondetails(ihno)
                Session("dsgetdata") = dsgetdata
                Bindqstr(dsgetdata)
            End If
        Catch ex As Exception
            objGetdata.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "BILLDESKenach_pageload", "")
            ' Any failure in decoding or loading, including the exception rethrown by
            ' GetTransactiondetails, hides the confirm button so nothing can be submitted.
            btnConfirm.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Fills the form from row 0 of table 1 of the loaded record, then loads the bank list. Nothing
    ''' is filled unless there are at least two tables, and each field is set only when its column
    ''' is present. Any exception, such as an empty table 1, is logged and leaves the remaining
    ''' fields blank.
    ''' </summary>
    Sub Bindqstr(dsgetdata As DataSet)
        Dim Keys As String
        Dim bankname As String
        Try
            If dsgetdata.Tables.Count > 1 Then
                If dsgetdata.Tables(1).Columns.Contains("en_customername") Then
                    txtname.Text = Convert.ToString(dsgetdata.Tables(1).Rows(0)("en_customername"))
                End If
                If dsgetdata.Tables(1).Columns.Contains("en_pan") Then
                    txtpan.Text = Convert.ToString(dsgetdata.Tables(1).Rows(0)("en_pan"))
                End If
                If dsgetdata.Tables(1).Columns.Contains("en_contact") Then
                    txtcontact.Text = Convert.ToString(dsgetdata.Tables(1).Rows(0)("en_contact"))
                End If
                If dsgetdata.Tables(1).Columns.Contains("en_email") Then
                    txtmail.Text = Convert.ToString(dsgetdata.Tables(1).Rows(0)("en_email"))
                End If
                If dsgetdata.Tables(1).Columns.Contains("en_SIAmount") Then
                    txtmaxamount.Text = Convert.ToString(dsgetdata.Tables(1).Rows(0)("en_SIAmount"))
                End If

                Dim Pan As String = txtpan.Text
                Dim Fund As String

                If dsgetdata.Tables(1).Columns.Contains("en_fund") Then
                    Fund = Convert.ToString(dsgetdata.Tables(1).Rows(0)("en_fund"))
                End If

                dsgetdata = Session("dsgetdata")
                Dim dsgetbanknames As New DataSet
                ' The fund argument is passed as an empty string, so the bank lookup is driven by
                ' the PAN alone.
                dsgetbanknames = GetBankDetails("", Pan)
                If dsgetbanknames.Tables.Count > 1 AndAlso dsgetbanknames.Tables(1).Rows.Count > 0 Then
                    ddlBankNames.DataSource = dsgetbanknames.Tables(1)
                    ' KeyVal is a pipe-delimited value per bank row. Segment 0 is sent as the bank
                    ' name by confirm, segment 2 is the account number and segment 3 is the IFSC.
                    If dsgetbanknames.Tables(1).Columns.Contains("KeyVal") Then
                        Keys = dsgetbanknames.Tables(1).Rows(0)("KeyVal")
                    End If
                    If dsgetbanknames.Tables(1).Columns.Contains("bankname") Then
                        bankname = dsgetbanknames.Tables(1).Rows(0)("bankname")
                    End If
                End If

                ddlBankNames.DataTextField = "bankname"
                ddlBankNames.DataValueField = "KeyVal"
                ddlBankNames.DataBind()

                ' Prefills from the first bank row, which matches the item the dropdown shows
                ' after DataBind. With KeyVal "A|B|C|D", IFSC becomes "D" and the account becomes
                ' "C". A KeyVal with fewer than four segments throws here, and the error is logged
                ' by the catch below.
                If Keys IsNot Nothing Then
                    txtifsc.Text = (Keys.Split("|"))(3).ToString
                    txtbankacno.Text = (Keys.Split("|"))(2).ToString
                End If
            End If
        Catch ex As Exception
            objGetdata.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "BILLDESKenach_bindstr", "")
        End Try
    End Sub

    ''' <summary>
    ''' Runs the ktrack_EnachBilldesk_get procedure with the decoded number and returns every result
    ''' set it yields. The connection string comes from the KBOLT app setting, passed through
    ''' TamperProofStringDecode with "KBCONSTR". Fill opens and closes the connection itself.
    ''' </summary>
    Public Function GetTransactiondetails(ByVal ihno As String) As DataSet
        Try
            Dim objGet As New GetData
            Dim mySqlConnection As SqlConnection
            Dim mySqlCommand As SqlCommand
            Dim KBDBSTR As String = ConfigurationManager.AppSettings("KBOLT").ToString
            mySqlConnection = New SqlConnection(objGetdata.TamperProofStringDecode(KBDBSTR, "KBCONSTR"))
            Dim mySqlDataAdapter As New SqlDataAdapter("ktrack_EnachBilldesk_get", mySqlConnection)
            mySqlDataAdapter.SelectCommand.CommandType = CommandType.StoredProcedure
            mySqlDataAdapter.SelectCommand.Parameters.Add("@ihno", SqlDbType.VarChar, 10).Value = ihno
            dsgetdata = New DataSet
            mySqlDataAdapter.Fill(dsgetdata)
            ' The return value is evaluated before Finally runs, so the caller still receives the
            ' filled DataSet even though the shared field is then set to Nothing.
            Return dsgetdata
        Catch ex As Exception
            objGetdata.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "BILLDESKenach_GetTransactiondetails", "")
            ' Rethrows after logging so that Page_Load's handler can hide the confirm button.
            Throw
        Finally
            dsgetdata = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the banks registered for a PAN from ktrack_getbanknames_bypan, using the same
    ''' connection setup as GetTransactiondetails. A Nothing fund throws on Trim.
    ''' </summary>
    Public Function GetBankDetails(fund As String, Pan As String) As DataSet
        Try
            Dim objGet As New GetData
            Dim mySqlConnection As SqlConnection
            Dim mySqlCommand As SqlCommand
            Dim KBDBSTR As String = ConfigurationManager.AppSettings("KBOLT").ToString
            mySqlConnection = New SqlConnection(objGetdata.TamperProofStringDecode(KBDBSTR, "KBCONSTR"))
            Dim mySqlDataAdapter As New SqlDataAdapter("ktrack_getbanknames_bypan", mySqlConnection)
            mySqlDataAdapter.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 10).Value = fund.Trim()
            mySqlDataAdapter.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = Pan
            mySqlDataAdapter.SelectCommand.CommandType = CommandType.StoredProcedure
            dsgetdata = New DataSet
            mySqlDataAdapter.Fill(dsgetdata)
            Return dsgetdata
        Catch ex As Exception
            ' No rethrow here, so a failure makes the function return Nothing. Bindqstr then fails
            ' on .Tables and logs the error, leaving the dropdown unbound.
            objGetdata.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "BILLDESKenach_Getbankdetails", "")
        Finally
            dsgetdata = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Saves the confirmed mandate through ktrack_EnachBilldesk_update and returns its result sets.
    ''' Callers check them for Error_Code "0" in table 0 and an IHNO column in table 1.
    ''' </summary>
    Public Function updatedetails(ByVal ihno As String, ByVal fund As String, ByVal Name As String, ByVal Pan As String, Contact As String, Mail As String, Bankname As String, IFSC As String, Maxamount As String, _
                                   Stdt As String, Enddt As String, euincode As String, bankacno As String) As DataSet

        Try
            dsgetdata = New DataSet
            Dim objGet As New GetData
            Dim mySqlConnection As SqlConnection
            Dim mySqlCommand As SqlCommand
            Dim KBDBSTR As String = ConfigurationManager.AppSettings("KBOLT").ToString

            ' String.Format is given the date text as the format string and has no placeholders to
            ' fill, so it returns the text unchanged. The split then swaps the first two
            ' slash-separated parts, turning "A/B/C" into "B/A/C" and converting day-first input
            ' to month-first. Input with fewer than three parts, or containing braces, throws.
            Stdt = String.Format(Stdt, "MM/dd/yyyy").Split("/")(1) & "/" & String.Format(Stdt, "MM/dd/yyyy").Split("/")(0) & "/" & String.Format(Stdt, "MM/dd/yyyy").Split("/")(2)
            Enddt = String.Format(Enddt, "MM/dd/yyyy").Split("/")(1) & "/" & String.Format(Enddt, "MM/dd/yyyy").Split("/")(0) & "/" & String.Format(Enddt, "MM/dd/yyyy").Split("/")(2)

            mySqlConnection = New SqlConnection(objGetdata.TamperProofStringDecode(KBDBSTR, "KBCONSTR"))
            Dim mySqlDataAdapter As New SqlDataAdapter("ktrack_EnachBilldesk_update", mySqlConnection)
            mySqlDataAdapter.SelectCommand.CommandType = CommandType.StoredProcedure
            mySqlDataAdapter.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 20).Value = fund.Trim
            mySqlDataAdapter.SelectCommand.Parameters.Add("@ihno", SqlDbType.VarChar, 10).Value = ihno
            mySqlDataAdapter.SelectCommand.Parameters.Add("@name", SqlDbType.VarChar, 150).Value = Name
            mySqlDataAdapter.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = Pan
            mySqlDataAdapter.SelectCommand.Parameters.Add("@contact", SqlDbType.VarChar, 50).Value = Contact
            mySqlDataAdapter.SelectCommand.Parameters.Add("@email", SqlDbType.VarChar, 200).Value = Mail
            mySqlDataAdapter.SelectCommand.Parameters.Add("@bankname", SqlDbType.VarChar, 150).Value = Bankname.Trim()
            mySqlDataAdapter.SelectCommand.Parameters.Add("@ifsccode", SqlDbType.VarChar, 150).Value = IFSC
            mySqlDataAdapter.SelectCommand.Parameters.Add("@txnamount", SqlDbType.VarChar, 15).Value = Maxamount
            mySqlDataAdapter.SelectCommand.Parameters.Add("@startdate", SqlDbType.VarChar).Value = Stdt
            mySqlDataAdapter.SelectCommand.Parameters.Add("@enddate", SqlDbType.VarChar).Value = Enddt
            mySqlDataAdapter.SelectCommand.Parameters.Add("@euincode", SqlDbType.VarChar, 245).Value = euincode
            mySqlDataAdapter.SelectCommand.Parameters.Add("@Acno", SqlDbType.VarChar, 30).Value = bankacno
            mySqlDataAdapter.Fill(dsgetdata)
            Return dsgetdata
        Catch ex As Exception
            objGetdata.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "BILLDESKenach_updateenach", ihno.ToString)
            ' The error is logged together with the number and rethrown, and confirm's handler
            ' shows the failure alert.
            Throw ex
        Finally
            dsgetdata = Nothing
        End Try

    End Function


    ''' <summary>
    ''' Collects the cached record and the edited form values, saves them through updatedetails and
    ''' redirects on success. If the session has expired, the cached DataSet is Nothing and the
    ''' first table access throws, which leads to the alert below.
    ''' </summary>
    Protected Sub confirm(sender As Object, e As EventArgs) Handles btnConfirm.Click
        Try
            Dim dsgetdat As New DataSet
            Dim dsupdt As New DataSet
            dsgetdat = Session("dsgetdata")

            Dim fund As String
            Dim bankacno As String
            Dim IHNO As String
            If dsgetdat.Tables(1).Columns.Contains("en_fund") Then
                fund = Convert.ToString(dsgetdat.Tables(1).Rows(0)("en_fund"))
            End If
            If dsgetdat.Tables(1).Columns.Contains("en_ihno") Then
                IHNO = Convert.ToString(dsgetdat.Tables(1).Rows(0)("en_ihno"))
            End If
            ' The amount defaults to "0" when the field is blank, so the update procedure always
            ' receives a value.
            Dim Maxamount As String = "0"
            If txtmaxamount.Text <> "" Then
                Maxamount = txtmaxamount.Text
            End If
            Dim euincode As String
            If dsgetdat.Tables.Count > 1 Then
                If dsgetdat.Tables(0).Columns.Contains("Error_Code") Then
                    ' Only a record that loaded with Error_Code "0" has its fund and number
                    ' re-read directly. Only that case supplies euincode, which otherwise is sent
                    ' as an empty string.
                    If dsgetdat.Tables(0).Rows(0)("Error_Code") = "0" Then
                        fund = dsgetdat.Tables(1).Rows(0)("en_fund").ToString
                        IHNO = dsgetdat.Tables(1).Rows(0)("en_ihno").ToString
                        If dsgetdat.Tables(1).Columns.Contains("en_euincode") Then
                            euincode = dsgetdat.Tables(1).Rows(0)("en_euincode").ToString
                        End If
                    End If
                End If
            End If

            Dim Name As String = txtname.Text
            Dim Pan As String = txtpan.Text
            Dim Contact As String = txtcontact.Text
            Dim Mail As String = txtmail.Text
            ' Sends segment 0 of the selected KeyVal as the bank name. IFSC and account number
            ' come from the text boxes, which the user may have changed.
            Dim Bankname As String = ddlBankNames.SelectedValue.Split("|")(0)
            Dim IFSc As String = txtifsc.Text
            If Not txtmaxamount.Text = "" Then Maxamount = txtmaxamount.Text
            Dim Stdt As String = txtstdt.Text
            Dim Enddt As String = txtenddate.Text
            If euincode Is Nothing Then euincode = ""
            bankacno = txtbankacno.Text
            dsupdt = updatedetails(IHNO, fund, Name, Pan, Contact, Mail, Bankname, IFSc, Maxamount, Stdt, Enddt, euincode, bankacno)
            ' The redirect happens only when the update returns at least two tables and Error_Code
            ' "0". Any other outcome leaves the user on the page without a message.
            If dsupdt.Tables.Count > 1 Then
                If dsupdt.Tables(0).Columns.Contains("Error_Code") Then
                    If dsupdt.Tables(0).Rows(0)("Error_Code") = "0" Then
                        If dsupdt.Tables(1).Columns.Contains("IHNO") Then
                            ' The number returned by the procedure replaces the cached one when an
                            ' IHNO column is present.
                            IHNO = dsupdt.Tables(1).Rows(0)("IHNO").ToString
                        End If
                        Dim qparam As String = ""
                        qparam = ConfigurationManager.AppSettings("enachregdurl").ToString() + obj1.Encode(IHNO)
                        ' Redirect with False, followed by CompleteRequest, ends the request
                        ' without the ThreadAbortException that a plain Redirect raises. This
                        ' keeps the catch block from treating the redirect as a failure.
                        Response.Redirect(qparam, False)
                        Context.ApplicationInstance.CompleteRequest()
                    End If
                End If
            End If

        Catch ex As Exception
            objGetdata.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "BILLDESKenach_confirmenach", "")
            Response.Write("<script>alert('Unable to register the mandate. Please try again.');</script>")
        End Try
    End Sub


    ''' <summary>
    ''' Refreshes the IFSC and account boxes from the newly selected KeyVal. Each segment is checked
    ''' for emptiness before use, and the bank name is read but not displayed. A value with fewer
    ''' than three segments makes indexing throw, which is logged, and the boxes keep their old
    ''' text.
    ''' </summary>
    Protected Sub bindFeilds(sender As Object, e As EventArgs) Handles ddlBankNames.SelectedIndexChanged
        Try
            Dim Keys As String = ddlBankNames.SelectedValue
            Dim keyvals As String() = Keys.Split("|")
            Dim bankname As String = ""
            Dim ifsc As String = ""
            Dim acno As String = ""
            If keyvals(0) <> "" Then bankname = keyvals(0)
            ' Segment 1 is tested, but the IFSC is taken from segment 3. A value "A|B|C|D"
            ' therefore yields IFSC "D", and a value with only three segments throws here.
            If keyvals(1) <> "" Then ifsc = keyvals(3)
            If keyvals(2) <> "" Then acno = keyvals(2)
            txtbankacno.Text = acno
            txtifsc.Text = ifsc
        Catch ex As Exception
            objGetdata.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "BILLDESKenach__BINDFIELDS", "")
        End Try
    End Sub

    ''' <summary>
    ''' Ties the confirm button's Enabled state to the checkbox, so the server-side button is
    ''' enabled only while the box is checked.
    ''' </summary>
    Protected Sub item_check_CheckedChanged(sender As Object, e As EventArgs) Handles chkValue.CheckedChanged
        If chkValue.Checked = True Then
            btnConfirm.Enabled = True
        Else
            btnConfirm.Enabled = False
        End If
    End Sub


End Class
