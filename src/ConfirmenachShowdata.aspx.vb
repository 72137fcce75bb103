Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Configuration

Public Class ConfirmenachShowdata_Common
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Holds the DataSet that the data methods fill and return; each of them sets it to Nothing in
    ''' its Finally block, so between calls it holds whatever Page_Load last assigned.
    ''' </summary>
    Dim dsgetdata As New DataSet
    Dim obj1 As New EncodingDecoding
    Dim objGetdata As New GetData
    ''' <summary>
    ''' On the first request only, this decodes the query parameter, loads the transaction for it
    ''' and fills the labels for display. Postbacks skip all of this, so the confirm handler depends
    ''' on the label text and on the DataSet kept in Session.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then


            Dim qparam As String
            ' The decoded qparam serves as the transaction number, which is passed as @ihno and
            ' shown in lblihno.
            qparam = obj1.Decode(Request.QueryString("qparam"))

            Session("qparam") = qparam

            ' The fund code "117" is passed as @customfund. A failure inside GetTransactiondetails
            ' is logged and returns Nothing, which the next check catches.
            dsgetdata = GetTransactiondetails(qparam, "117")
            If dsgetdata Is Nothing Then
                Response.Write("<script>alert('Unable to load the details. Please try again later.');</script>")
                ' Leaving here keeps the labels blank and skips storing the DataSet in
                ' Session("dsgetdata").
                Exit Sub
            End If
            ' The DataSet is kept in Session so that confirm can read en_fund and en_ihno from
            ' Tables(1) on the postback.
            Session("dsgetdata") = dsgetdata
            Dim folio As String
            ' This expects at least two result tables and a first row in Tables(1). If the en_acno
            ' column is absent, folio stays Nothing and the folio label gets no text.
            If dsgetdata.Tables(1).Columns.Contains("en_acno") = True Then
                folio = Convert.ToString(dsgetdata.Tables(1).Rows(0)("en_acno"))
            End If
            Dim name, pan, contact, bankname, ifsccode, amt, ihno, confbankacno, stdt, enddt As String
            name = Session("name")
            pan = Session("pan")
            contact = Session("contact")
            bankname = Session("bankname")
            ifsccode = Session("ifsc")
            amt = Session("amount")
            stdt = Session("stdt")
            enddt = Session("enddt")
            confbankacno = Session("confbankacno")
            bankname = Session("bankname")
            ' The customer and mandate fields come from Session keys, not from the stored
            ' procedure. The update later sends exactly what these labels show.
            lblname.InnerText = Convert.ToString(Session("name"))
            lblpan.InnerText = Session("pan")
            lblmail.InnerText = Session("mail")
            lblcontact.InnerText = Session("contact")
            lblbankname.InnerText = Session("bankname")
            lblifsc.InnerText = Session("ifsc")
            lblamt.InnerText = Session("amount")
            lblstdt.InnerText = Session("stdt")
            lblenddt.InnerText = Session("enddt")
            lblacno.InnerText = Session("confbankacno")


            lblfolio.InnerText = folio
            lblihno.InnerText = qparam


        End If
    End Sub
    ''' <summary>
    ''' This runs the stored procedure with the transaction number and custom fund code and returns
    ''' every result set it produces. On an exception it logs the error and returns Nothing instead
    ''' of throwing.
    ''' </summary>
    Public Function GetTransactiondetails(ByVal ihno As String, Customfund As String) As DataSet
        Try
            Dim obj As New GetData
            Dim connectionString = ConfigurationManager.AppSettings("KBOLT").ToString()
            ' The connection string comes from the KBOLT app setting and passes through
            ' TamperProofStringDecode before use. The Using blocks dispose the connection and
            ' adapter even when Fill throws.
            Using con = New SqlConnection(obj.TamperProofStringDecode(connectionString, "KBCONSTR"))
                Using da = New SqlDataAdapter("ktrack_EnachBilldesk_get_taltevia", con)
                    da.SelectCommand.CommandType = CommandType.StoredProcedure
                    da.SelectCommand.Parameters.Add("@ihno", SqlDbType.VarChar, 10).Value = ihno
                    da.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = Customfund
                    dsgetdata = New DataSet
                    ' Fill opens the closed connection and closes it afterward. Each SELECT result
                    ' becomes Tables(0), Tables(1) and so on, in order.
                    da.Fill(dsgetdata)
                End Using
            End Using
            Return dsgetdata

        Catch ex As Exception
            objGetdata.WriteLog(ex.Message, ex.Source, Date.Now.ToString(), "BILLDESKenach_GetTransactiondetails", "")
        Finally
            ' This runs after the Return value has been evaluated, so the caller still receives
            ' the filled DataSet while the field is cleared.
            dsgetdata = Nothing
        End Try
    End Function
    ''' <summary>
    ''' This sends the mandate details to the update procedure and returns its result sets. Unlike
    ''' the other data methods, it rethrows after logging, so confirm's Catch handles every failure.
    ''' </summary>
    Public Function updatedetails(ByVal ihno As String, fund As String, ByVal Name As String, ByVal Pan As String, ByVal Contact As String, ByVal Mail As String, ByVal Bankname As String, ByVal IFSC As String, ByVal Maxamount As String, ByVal Stdt As String, ByVal Enddt As String, euincode As String, bankacno As String) As DataSet
        Try
            dsgetdata = New DataSet
            Dim obj As New GetData
            ' String.Format is called with Stdt as the format string, so text without braces comes
            ' back unchanged. The first two slash-separated parts are then swapped, so "15/06/Y"
            ' becomes "06/15/Y". Input with fewer than two slashes throws
            ' IndexOutOfRangeException.
            Stdt = String.Format(Stdt, "MM/dd/yyyy").Split("/")(1) + "/" + String.Format(Stdt, "MM/dd/yyyy").Split("/")(0) + "/" + String.Format(Stdt, "MM/dd/yyyy").Split("/")(2)
            Enddt = String.Format(Enddt, "MM/dd/yyyy").Split("/")(1) + "/" + String.Format(Enddt, "MM/dd/yyyy").Split("/")(0) + "/" + String.Format(Enddt, "MM/dd/yyyy").Split("/")(2)
            Dim connectionString = ConfigurationManager.AppSettings("KBOLT").ToString()
            Using con = New SqlConnection(obj.TamperProofStringDecode(connectionString, "KBCONSTR"))
                Using da = New SqlDataAdapter("ktrack_EnachBilldesk_update", con)
                    da.SelectCommand.CommandType = CommandType.StoredProcedure
                    da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 20).Value = fund.Trim
                    da.SelectCommand.Parameters.Add("@ihno", SqlDbType.VarChar, 10).Value = ihno
                    da.SelectCommand.Parameters.Add("@name", SqlDbType.VarChar, 150).Value = Name
                    da.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = Pan
                    da.SelectCommand.Parameters.Add("@contact", SqlDbType.VarChar, 50).Value = Contact
                    da.SelectCommand.Parameters.Add("@email", SqlDbType.VarChar, 200).Value = Mail
                    da.SelectCommand.Parameters.Add("@bankname", SqlDbType.VarChar, 150).Value = Bankname.Trim
                    da.SelectCommand.Parameters.Add("@ifsccode", SqlDbType.VarChar, 150).Value = IFSC
                    da.SelectCommand.Parameters.Add("@txnamount", SqlDbType.VarChar, 15).Value = Maxamount
                    ' No size is given here, so the parameter size is taken from the swapped date
                    ' string.
                    da.SelectCommand.Parameters.Add("@startdate", SqlDbType.VarChar).Value = Stdt
                    da.SelectCommand.Parameters.Add("@enddate", SqlDbType.VarChar).Value = Enddt
                    da.SelectCommand.Parameters.Add("@euincode", SqlDbType.VarChar, 245).Value = euincode
                    da.SelectCommand.Parameters.Add("@Acno", SqlDbType.VarChar, 30).Value = bankacno
                    da.Fill(dsgetdata)

                End Using
            End Using
            Return dsgetdata
        Catch ex As Exception
            objGetdata.WriteLog(ex.Message, ex.Source, Date.Now.ToString(), "BILLDESKenach_updateenach", ihno.ToString)
            Throw ex
        Finally
            dsgetdata = Nothing
        End Try
    End Function

    ''' <summary>
    ''' This follows the same pattern as GetTransactiondetails, here with fund and PAN as
    ''' parameters, and returns Nothing after logging an error.
    ''' </summary>
    Public Function GetBankDetails(fund As String, ByVal Pan As String) As DataSet
        Try
            Dim obj As New GetData
            Dim connectionString = ConfigurationManager.AppSettings("KBOLT").ToString()
            Using con = New SqlConnection(obj.TamperProofStringDecode(connectionString, "KBCONSTR"))
                Using da = New SqlDataAdapter("ktrack_getbanknames_bypan", con)
                    da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 10).Value = fund.Trim
                    da.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = Pan
                    da.SelectCommand.CommandType = CommandType.StoredProcedure
                    dsgetdata = New DataSet
                    da.Fill(dsgetdata)
                End Using
            End Using
            Return dsgetdata
        Catch ex As Exception
            objGetdata.WriteLog(ex.Message, ex.Source, Date.Now.ToString(), "BILLDESKenach_Getbankdetails", "")
        Finally
            dsgetdata = Nothing
        End Try
    End Function
    ''' <summary>
    ''' This handles the Confirm button. It reads fund and transaction number from the session
    ''' DataSet and the displayed values from the labels, sends them through updatedetails, and
    ''' redirects on success.
    ''' </summary>
    Protected Sub confirm(sender As Object, e As EventArgs) Handles btnConfirm.Click
        Try
            Dim saveMsg, FundCode, Setuacno, objectDesc, account_no1, msgRes, setuEuincode, folionumber, allocationmode As String
            Dim dsSetilihno, result As DataSet
            Dim setuihno, setufund, setuac, ifsccode, druid, euincode, immandate, maxamount, remarks, name, pan, stdt, enddt, contact, mail, bankname, bankacno, bankid As String
            dsSetilihno = New DataSet
            result = New DataSet
            ' This throws if Session("dsgetdata") was never stored, for example after a failed
            ' load. The exception is caught below and ends in the generic alert.
            dsSetilihno = CType(Session("dsgetdata"), DataSet)
            bankid = ""
            ' The bank identifier from Session, not the displayed bank name, is the value later
            ' passed as the Bankname argument and so becomes @bankname.
            bankid = Session("bankid")
            If dsSetilihno.Tables(1).Columns.Contains("en_fund") = True Then
                setufund = Convert.ToString(dsSetilihno.Tables(1).Rows(0)("en_fund"))
            End If
            If dsSetilihno.Tables(1).Columns.Contains("en_ihno") = True Then
                setuihno = Convert.ToString(dsSetilihno.Tables(1).Rows(0)("en_ihno"))
            End If

            Dim qparam As String
            qparam = obj1.Decode(Request.QueryString("qparam"))

            maxamount = "0"
            If lblamt.InnerText <> "" Then
                maxamount = lblamt.InnerText
            End If
            ' Tables(0) carries Error_Code and Tables(1) carries the data. Error_Code "0" is the
            ' only case in which fund and transaction number are re-read here.
            If dsSetilihno.Tables.Count > 1 Then
                If dsSetilihno.Tables(0).Columns.Contains("Error_Code") Then
                    If dsSetilihno.Tables(0).Rows(0)("Error_Code") = "0" Then
                        setufund = dsSetilihno.Tables(1).Rows(0)("en_fund").ToString
                        setuihno = dsSetilihno.Tables(1).Rows(0)("en_ihno").ToString
                        If dsSetilihno.Tables(1).Columns.Contains("en_euincode") Then

                            setuEuincode = dsSetilihno.Tables(1).Rows(0)("en_euincode").ToString
                        End If
                    End If
                End If
            End If
            name = lblname.InnerText
            pan = lblpan.InnerText
            contact = lblcontact.InnerText
            mail = lblmail.InnerText
            bankname = lblbankname.InnerText

            ifsccode = lblifsc.InnerText
            maxamount = lblamt.InnerText
            stdt = lblstdt.InnerText
            enddt = lblenddt.InnerText
            bankname = lblbankname.InnerText

            bankacno = lblacno.InnerText
            setuEuincode = ""
            result = updatedetails(setuihno, setufund, name, pan, contact, mail, bankid, ifsccode, maxamount, stdt, enddt, setuEuincode, bankacno)
            ' More than one result table is treated as the success shape. A single table carries
            ' only a code and a message.
            If result.Tables.Count > 1 Then

            If result.Tables(0).Columns.Contains("Error_Code") Then
                    ' On Error_Code "0", the IHNO returned by the procedure replaces the session
                    ' value when that column is present, and that value is encoded into the
                    ' redirect URL.
                    If result.Tables(0).Rows(0)("Error_Code") = "0" Then
                        If result.Tables(1).Columns.Contains("IHNO") Then
                            setuihno = result.Tables(1).Rows(0)("IHNO").ToString

                        End If

                        Dim EnachredirectUrl As String = ""
                        ' The Commonenachred app setting is the base URL, and the encoded
                        ' transaction number is appended directly to it.
                        EnachredirectUrl = ConfigurationManager.AppSettings("Commonenachred").ToString + obj1.Encode(setuihno)
                        ' Response.Redirect ends the request by raising ThreadAbortException,
                        ' which the Catch below logs without showing an alert.
                        Response.Redirect(EnachredirectUrl)

                    End If
                End If
            Else
                If result.Tables(0).Columns.Contains("Error_Code") Then
                    If result.Tables(0).Rows(0)("Error_Code") = "0" Then
                        ' Only this exact message text produces an alert. Any other single-table
                        ' result leaves the page without feedback.
                        If result.Tables(0).Rows(0)("Error_Message") = "Gap between start date and end date should be minimum one year" Then
                            Response.Write("<script>alert('Gap between start date and end date should be minimum one year');</script>")
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            objGetdata.WriteLog(ex.Message, ex.Source, Date.Now.ToString(), "BILLDESKenach_confirmenach", "")
            ' This skips the alert for the abort raised by a successful redirect, so only real
            ' failures show the error message.
            If Not TypeOf ex Is System.Threading.ThreadAbortException Then
                Response.Write("<script>alert('Unable to register the mandate. Please try again.');</script>")
            End If

        End Try
    End Sub
End Class
