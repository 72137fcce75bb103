Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web
Imports System.ServiceModel
Imports DotNetIntegrationKit
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class ShowEnachData_New
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Page-level DataSet used as a scratch holder by the three database methods; each one fills
    ''' it, returns it and then sets it to Nothing in its Finally block, so it only carries data
    ''' during a single call, and a new page instance is created for every request.
    ''' </summary>
    Dim dsgetdata As New DataSet
    ''' <summary>
    ''' Decodes the incoming qparam query value and encodes the IHNO that is appended to the
    ''' redirect URL after a successful update.
    ''' </summary>
    Dim obj1 As New EncodingDecoding
    Dim objGetdata As New GetData
    ''' <summary>
    ''' Work is done only on the first GET; on postbacks the confirm handler gets the data from
    ''' Session("dsgetdata") instead of reading the database again.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            If Not IsPostBack Then
                ' The decoded value is passed to the lookup procedure as @ihno, which is declared
                ' varchar(10).
                Dim qparam As String = obj1.Decode(Request.QueryString("qparam"))
                Session("qparam") = qparam
                dsgetdata = GetTransactiondetails(qparam)
                ' Cached so confirm can later read en_fund, en_ihno and en_euincode from the same
                ' result without another query.
                Session("dsgetdata") = dsgetdata
                Dim ERROR_EXPIRED As String = "FALSE"
                Dim Errorcode As String
                Dim ErrorMessage As String
                ' Table 0 is treated as a status row: Error_code and Error_Message come from its
                ' first row, and either one is left Nothing when its column is absent.
                If dsgetdata.Tables(0).Columns.Contains("Error_code") Then
                    Errorcode = Convert.ToString(dsgetdata.Tables(0).Rows(0)("Error_code"))
                End If
                If dsgetdata.Tables(0).Columns.Contains("Error_Message") Then
                    ErrorMessage = Convert.ToString(dsgetdata.Tables(0).Rows(0)("Error_Message"))
                End If

                ' Only the pair of code "1" and the message "URL EXPIRED." (compared in upper
                ' case) shows the expired panel; any other status binds the form.
                If Errorcode = "1" And ErrorMessage.ToUpper = "URL EXPIRED." Then
                    DIVEXPIRED.Visible = True
                Else
                    DIVEXPIRED.Visible = False
                    Bindqstr(dsgetdata)
                End If

            End If
        Catch ex As Exception
            ' Any failure during load, including a missing query value or an empty result, is
            ' logged and the confirm button is hidden so the user cannot submit.
            objGetdata.WriteLog(ex.Message, ex.Source, Date.Now.ToString, "BILLDESKenach_pageload", "")
            btnConfirm.Visible = False
        End Try
    End Sub
    ''' <summary>
    ''' Fills the form from the first row of table 1 of the lookup result; nothing is bound when the
    ''' procedure returned only the status table.
    ''' </summary>
    Sub Bindqstr(ByVal dsgetdata As DataSet)
        Try
            If dsgetdata.Tables.Count > 1 Then

                If dsgetdata.Tables(1).Columns.Contains("en_customername") Then
                    txtname.Text = Convert.ToString(dsgetdata.Tables(1).Rows(0)("en_customername"))
                End If
                If dsgetdata.Tables(1).Columns.Contains("en_pan") Then
                    ' PAN is upper-cased here, and this upper-cased text is what the bank lookup
                    ' below receives.
                    txtpan.Text = Convert.ToString(dsgetdata.Tables(1).Rows(0)("en_pan")).ToUpper()
                End If
                If dsgetdata.Tables(1).Columns.Contains("en_contact") Then
                    Dim strVariable As String = Convert.ToString(dsgetdata.Tables(1).Rows(0)("en_contact"))
                    Dim sbr = New StringBuilder()
                    ' Keeps only the digit characters, so a stored contact such as "+91 98-765" is
                    ' shown as "9198765".
                    For i As Integer = 0 To strVariable.Length - 1
                        If Char.IsDigit(strVariable(i)) Then
                            sbr.Append(strVariable(i))
                        End If
                    Next
                    txtcontact.Text = Convert.ToString(sbr)
                End If
                If dsgetdata.Tables(1).Columns.Contains("en_email") Then
                    txtmail.Text = Convert.ToString(dsgetdata.Tables(1).Rows(0)("en_email"))
                End If
                If dsgetdata.Tables(1).Columns.Contains("en_SIAmount") Then
                    txtmaxamount.Text = Convert.ToString(dsgetdata.Tables(1).Rows(0)("en_SIAmount"))
                End If
                Dim fund As String
                'Get Bank details
                Dim pan As String = txtpan.Text
                Dim fundcode As String
                Dim bankname As String
                If dsgetdata.Tables(1).Columns.Contains("en_fund") Then
                    fund = Convert.ToString(dsgetdata.Tables(1).Rows(0)("en_fund"))
                End If

                dsgetdata = Session("dsgetdata")
                Dim dsgetbankdetails As New DataSet
                ' Bank rows are looked up by PAN alone; the fund argument is passed as an empty
                ' string.
                dsgetbankdetails = GetBankDetails("", pan)
                If dsgetbankdetails.Tables.Count > 1 Then
                    ddlBankNames.DataSource = dsgetbankdetails.Tables(1)
                    If dsgetbankdetails.Tables(1).Columns.Contains("KeyVal") Then
                        fundcode = dsgetbankdetails.Tables(1).Rows(0)("KeyVal")
                    End If
                    If dsgetbankdetails.Tables(1).Columns.Contains("bankname") Then
                        bankname = dsgetbankdetails.Tables(1).Rows(0)("bankname")
                    End If
                End If
                ' Each list item shows bankname, and its value is the pipe-separated KeyVal whose
                ' parts are read by position in this method, confirm and bindFeilds.
                ddlBankNames.DataTextField = "bankname"
                ddlBankNames.DataValueField = "KeyVal"
                ddlBankNames.DataBind()
                ' The boxes start with the first bank row's KeyVal: part 3 goes to IFSC and part 2
                ' to the account number, so "B|F|123|XYZ0" gives account 123 and IFSC XYZ0. A
                ' KeyVal with fewer than four parts, or no bank rows, raises an exception that the
                ' Catch logs.
                txtifsc.Text = fundcode.Split("|")(3)
                txtbankacno.Text = fundcode.Split("|")(2)

            End If
        Catch ex As Exception
            objGetdata.WriteLog(ex.Message, ex.Source, Date.Now.ToString, "BILLDESKenach_bindstr", "")
        End Try

    End Sub
    ''' <summary>
    ''' Runs the transaction lookup procedure and returns every table it produces; table 0 is the
    ''' status row and table 1 the mandate details.
    ''' </summary>
    Public Function GetTransactiondetails(ByVal ihno As String) As DataSet
        Try
            Dim objclass As New GetData
            ' The KBOLT setting holds an encoded connection string that TamperProofStringDecode
            ' turns into a usable one using the "KBCONSTR" argument.
            Dim constr As String = ConfigurationManager.AppSettings("KBOLT").ToString
            Using con As New SqlConnection(objclass.TamperProofStringDecode(constr, "KBCONSTR"))

                Using adp1 As New SqlDataAdapter("ktrack_EnachBilldesk_get", con)
                    adp1.SelectCommand.CommandType = Data.CommandType.StoredProcedure
                    adp1.SelectCommand.Parameters.Add("@ihno", SqlDbType.VarChar, 10).Value = ihno
                    dsgetdata = New DataSet
                    adp1.Fill(dsgetdata)
                End Using
            End Using
            ' The return value is taken before Finally clears the field, so the caller still
            ' receives the filled DataSet.
            Return dsgetdata
        Catch ex As Exception
            objGetdata.WriteLog(ex.Message, ex.Source, Date.Now.ToString, "BILLDESKenach_GetTransactiondetails", "")
            ' The error is logged here and then rethrown, so Page_Load's Catch still runs and
            ' hides the confirm button.
            Throw
        Finally
            dsgetdata = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Returns the bank rows for a PAN; table 1 must have bankname and KeyVal columns for the
    ''' dropdown binding in Bindqstr to work.
    ''' </summary>
    Public Function GetBankDetails(ByVal fund As String, ByVal Pan As String) As DataSet
        Try
            Dim objclass As New GetData
            Dim constr As String = ConfigurationManager.AppSettings("KBOLT").ToString
            Using con As New SqlConnection(objclass.TamperProofStringDecode(constr, "KBCONSTR"))
                Using adp1 As New SqlDataAdapter("ktrack_getbanknames_bypan", con)
                    ' fund is trimmed before it is sent, so a Nothing argument would throw;
                    ' Bindqstr passes an empty string.
                    adp1.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 10).Value = fund.Trim
                    adp1.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = Pan
                    adp1.SelectCommand.CommandType = Data.CommandType.StoredProcedure
                    dsgetdata = New DataSet
                    adp1.Fill(dsgetdata)
                End Using
            End Using

            Return dsgetdata
        Catch ex As Exception
            objGetdata.WriteLog(ex.Message, ex.Source, Date.Now.ToString, "BILLDESKenach_Getbankdetails", "")
            Throw
        Finally
            dsgetdata = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Sends the edited mandate to the update procedure and returns its tables: table 0 holds
    ''' Error_Code and Error_Message, and table 1, when present, holds the IHNO to redirect with.
    ''' </summary>
    Public Function updatedetails(ByVal ihno As String, ByVal fund As String, ByVal Name As String, ByVal Pan As String,
                                 ByVal Contact As String, ByVal Mail As String, ByVal Bankname As String, ByVal IFSC As String, ByVal Maxamount As String, ByVal Stdt As String, ByVal Enddt As String, ByVal euincode As String, ByVal bankacno As String) As DataSet

        Try
            dsgetdata = New DataSet
            Dim objclass As New GetData
            Dim dates(4) As String
            ' The date string is used as the format pattern, and because it holds no placeholders
            ' String.Format returns it unchanged; the split then swaps the first two slash parts,
            ' so "a/b/c" becomes "b/a/c" (day/month/year into month/day/year). A value with fewer
            ' than three parts throws.
            dates(0) = String.Format(Stdt, "MM/dd/yyyy").Split("/")(1)
            dates(1) = "/"
            dates(2) = String.Format(Stdt, "MM/dd/yyyy").Split("/")(0)
            dates(3) = "/"
            dates(4) = String.Format(Stdt, "MM/dd/yyyy").Split("/")(2)
            Stdt = String.Concat(dates)

            dates = New String(4) {}
            dates(0) = String.Format(Enddt, "MM/dd/yyyy").Split("/")(1)
            dates(1) = "/"
            dates(2) = String.Format(Enddt, "MM/dd/yyyy").Split("/")(0)
            dates(3) = "/"
            dates(4) = String.Format(Enddt, "MM/dd/yyyy").Split("/")(2)
            Enddt = String.Concat(dates)

            Dim constr As String = ConfigurationManager.AppSettings("KBOLT").ToString
            Using con As New SqlConnection(objclass.TamperProofStringDecode(constr, "KBCONSTR"))

                Using adp1 As New SqlDataAdapter("ktrack_EnachBilldesk_update", con)
                    adp1.SelectCommand.CommandType = Data.CommandType.StoredProcedure
                    adp1.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 20).Value = fund.Trim
                    adp1.SelectCommand.Parameters.Add("@ihno", SqlDbType.VarChar, 10).Value = ihno
                    adp1.SelectCommand.Parameters.Add("@name", SqlDbType.VarChar, 150).Value = Name
                    adp1.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = Pan
                    adp1.SelectCommand.Parameters.Add("@contact", SqlDbType.VarChar, 50).Value = Contact
                    adp1.SelectCommand.Parameters.Add("@email", SqlDbType.VarChar, 200).Value = Mail
                    adp1.SelectCommand.Parameters.Add("@bankname", SqlDbType.VarChar, 150).Value = Bankname.Trim
                    adp1.SelectCommand.Parameters.Add("@ifsccode", SqlDbType.VarChar, 150).Value = IFSC
                    adp1.SelectCommand.Parameters.Add("@txnamount", SqlDbType.VarChar, 15).Value = Maxamount
                    ' Both dates are sent as unsized varchar text in the reordered form built
                    ' above.
                    adp1.SelectCommand.Parameters.Add("@startdate", SqlDbType.VarChar).Value = Stdt
                    adp1.SelectCommand.Parameters.Add("@enddate", SqlDbType.VarChar).Value = Enddt
                    adp1.SelectCommand.Parameters.Add("@euincode", SqlDbType.VarChar, 245).Value = euincode

                    adp1.SelectCommand.Parameters.Add("@Acno", SqlDbType.VarChar, 30).Value = bankacno

                    adp1.Fill(dsgetdata)
                End Using
            End Using
            Return dsgetdata
        Catch ex As Exception
            objGetdata.WriteLog(ex.Message, ex.Source, Date.Now.ToString, "BILLDESKenach_updateenach", ihno.ToString)
            ' The failure is logged with the IHNO and passed on to confirm, whose Catch shows the
            ' generic alert.
            Throw ex
        Finally
            dsgetdata = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds the update from the cached lookup row and the current form values, then either
    ''' redirects to the registration URL or shows an alert.
    ''' </summary>
    Protected Sub confirm(sender As Object, e As EventArgs) Handles btnConfirm.Click
        Try
            Dim Session_fund As String
            Dim Session_IHNO As String
            Dim euincode As String
            Dim Maxamount As String
            Dim dsgetdata As New DataSet
            Dim updateds As New DataSet

            ' The DataSet cached on first load; when the session no longer holds it, the next line
            ' throws and the Catch shows the generic failure alert.
            dsgetdata = Session("dsgetdata")
            If dsgetdata.Tables(1).Columns.Contains("en_fund") Then
                Session_fund = Convert.ToString(dsgetdata.Tables(1).Rows(0)("en_fund"))
            End If
            If dsgetdata.Tables(1).Columns.Contains("en_ihno") Then
                Session_IHNO = Convert.ToString(dsgetdata.Tables(1).Rows(0)("en_ihno"))
            End If

            Maxamount = "0"
            ' An empty amount box is sent as "0" and never as an empty string.
            If Not txtmaxamount.Text = "" Then Maxamount = txtmaxamount.Text

            If dsgetdata.Tables.Count > 1 Then
                If dsgetdata.Tables(0).Columns.Contains("Error_Code") Then
                    ' When the cached status is "0", fund and IHNO are read again without column
                    ' checks, and the optional euincode is taken only in this case.
                    If dsgetdata.Tables(0).Rows(0)("Error_Code") = "0" Then
                        Session_fund = dsgetdata.Tables(1).Rows(0)("en_fund").ToString
                        Session_IHNO = dsgetdata.Tables(1).Rows(0)("en_ihno").ToString
                        If dsgetdata.Tables(1).Columns.Contains("en_euincode") Then
                            euincode = dsgetdata.Tables(1).Rows(0)("en_euincode").ToString
                        End If

                    End If
                End If
            End If

            Dim fundname As String = txtname.Text
            Dim fundpan As String = txtpan.Text
            Dim fundcontact As String = txtcontact.Text
            Dim fundmail As String = txtmail.Text
            ' The bank name sent is part 0 of the selected KeyVal, not the dropdown's display
            ' text.
            Dim fundbankname As String = ddlBankNames.SelectedValue.Split("|")(0)
            Dim fundifsc As String = txtifsc.Text
            If Not txtmaxamount.Text = "" Then Maxamount = txtmaxamount.Text
            Dim fundstartdate As String = txtstdt.Text
            Dim fundenddate As String = txtenddate.Text
            If euincode Is Nothing Then euincode = ""
            Dim accno As String = txtbankacno.Text
            ' Session_IHNO is Nothing when the en_ihno column is missing; the field is passed
            ' through as it is.
            updateds = updatedetails(Session_IHNO, Session_fund, fundname, fundpan, fundcontact,
                               fundmail, fundbankname, fundifsc, Maxamount, fundstartdate, fundenddate, euincode, accno)
            ' More than one table means the update produced a result row; with status "0" the IHNO
            ' it returns replaces the cached one before the redirect.
            If updateds.Tables.Count > 1 Then
                If updateds.Tables(0).Columns.Contains("Error_Code") Then
                    If updateds.Tables(0).Rows(0)("Error_Code") = "0" Then
                        If updateds.Tables(1).Columns.Contains("IHNO") Then
                            Session_IHNO = updateds.Tables(1).Rows(0)("IHNO").ToString
                        End If
                        Dim redirecturl As String = ""
                        redirecturl = ConfigurationManager.AppSettings("enachregdurl").ToString + obj1.Encode(Session_IHNO)
                        ' Passing False together with CompleteRequest ends the request without
                        ' aborting the thread, so the Catch below is not reached by the redirect
                        ' itself.
                        Response.Redirect(redirecturl, False)
                        Context.ApplicationInstance.CompleteRequest()
                    End If
                End If
            Else
                ' A result that has only the status table is checked for one specific date-gap
                ' message, which is the only case that gets its own alert.
                If updateds.Tables(0).Columns.Contains("Error_Code") Then
                    If updateds.Tables(0).Rows(0)("Error_Code") = "0" AndAlso updateds.Tables(0).Rows(0)("Error_Message") = "Gap between start date and end date should be minimum one year" Then
                        Response.Write("<script>alert('Gap between start date and end date should be minimum one year');</script>")
                    End If

                End If
            End If

        Catch ex As Exception
            objGetdata.WriteLog(ex.Message, ex.Source, Date.Now.ToString, "BILLDESKenach_confirmenach", "")
            Response.Write("<script>alert('Unable to register the mandate. Please try again.');</script>")
        End Try


    End Sub
    ''' <summary>
    ''' Fires when the user picks another bank and refreshes the IFSC and account boxes from the
    ''' positions of the new KeyVal.
    ''' </summary>
    Protected Sub bindFeilds(sender As Object, e As EventArgs) Handles ddlBankNames.SelectedIndexChanged
        Try
            Dim arrBankname As String() = ddlBankNames.SelectedValue.Split("|")
            Dim bankname As String = ""
            Dim fundcode As String = ""
            Dim accno As String = ""
            If Not arrBankname(0) = "" Then bankname = arrBankname(0)
            ' The IFSC (part 3) is taken only when part 1 is non-empty, so "B||123|XYZ0" leaves
            ' the IFSC box empty; a value with fewer than four parts and a non-empty part 1 throws
            ' and is logged.
            If Not arrBankname(1) = "" Then fundcode = arrBankname(3)
            If Not arrBankname(2) = "" Then accno = arrBankname(2)
            txtbankacno.Text = accno
            txtifsc.Text = fundcode
        Catch ex As Exception
            objGetdata.WriteLog(ex.Message, ex.Source, Date.Now.ToString, "BILLDESKenach__BINDFIELDS", "")
        End Try
    End Sub
End Class
