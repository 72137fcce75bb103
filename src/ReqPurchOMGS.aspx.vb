Imports System.Configuration
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Web

Imports DotNetIntegrationKit


Public Class RequestPage
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Filled by GetDataSet and then read by BTN_Submit_Click after that call returns.
    ''' savePurchaseData declares its own local DataSet of the same name, so saving a purchase does
    ''' not overwrite this field.
    ''' </summary>
    Dim dsgetdata As DataSet
    Dim obj1 As New EncodingDecoding
    ''' <summary>
    ''' A new GUID string is made for each page instance, and ASP.NET builds a fresh page object per
    ''' request. Each submit therefore names its request file with a distinct value.
    ''' </summary>
    Dim kt_isno As String = Guid.NewGuid.ToString

    Dim responseValue As String = ""
    Dim objRequestURL As New RequestURL
    ''' <summary>
    ''' The TXT_ fields are filled only inside BTN_Submit_Click and written out as name=value lines.
    ''' They are instance fields, so their values are lost between postbacks.
    ''' </summary>
    Dim TXT_requesttype As String
    Dim TXT_merchantcode As String
    Dim TXT_MerchantTxnRefNo As String
    Dim TXT_ITC As String
    Dim TXT_Amount As String
    Dim TXT_Currencycode As String
    Dim TXT_uniqueCustomerID As String
    Dim TXT_returnURL As String
    Dim TXT_StoSreturnURL As String
    Dim TXT_TPSLTXNID As String
    Dim TXT_Shoppingcartdetails As String
    Dim TXT_Email As String
    Dim TXT_mobileNo As String
    Dim TXT_Bankcode As String
    Dim TXT_AccountNo As String
    Dim TXT_CardID As String
    Dim TXT_customerName As String
    Dim TXT_IsKey As String
    Dim TXT_IsIv As String
    Dim TXT_TxnDate As String
    Dim TXT_BankAccountNo As String
    Dim TXT_FolioNo As String
    Dim bankid As String

#Region "Purchase"
    ''' <summary>
    ''' These purchase fields are copied from the first DtData row and then passed straight to
    ''' savePurchaseData.
    ''' </summary>
    Dim DateVal As DateTime
    Dim Fund As String
    Dim Scheme As String
    Dim Plan As String
    Dim Opt As String
    Dim Amount As String
    Dim Agent As String
    Dim SubBroker As String
    Dim UserId As String
    Dim EntDt As String
    Dim EUINCode As String
    Dim EUINflag As String
    Dim EUINopt As String
    Dim SubArn As String

#End Region


    ''' <summary>
    ''' Runs on every request, postbacks included, and before the button's click handler. Session
    ''' therefore always holds the Mob and decoded qparam values from the current request's query
    ''' string by the time GetDataSet reads them.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Session("Mob") = Request.QueryString("Mob")
        Session("qparam") = obj1.Decode(Request.QueryString("qparam"))


    End Sub

    ''' <summary>
    ''' The values sent to the stored procedure come from Session("Mob") and Session("qparam"), not
    ''' from the arguments. The result is also kept in the dsgetdata field, so callers can use that
    ''' field instead of the return value.
    ''' </summary>
    Public Function GetDataSet(ByVal mob As String, ByVal qparam As String) As DataSet
        Dim objenc As New EncodingDecoding
        dsgetdata = New DataSet
        Dim sqlcmd As New SqlCommand

        ' The appSettings value is passed through TamperProofStringDecode with the key "KBCONSTR".
        ' That call returns the embedded connection string, or throws ArgumentException if its MAC
        ' does not verify.
        Dim ConnectionString As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString
        Dim con As New SqlConnection(TamperProofStringDecode(ConnectionString, "KBCONSTR"))
        ' SqlDataAdapter.Fill opens a closed connection itself and closes it again afterwards, so
        ' the connection is never opened explicitly here.
        Dim da As New SqlDataAdapter("Ktrack_Txndata_v17", con)
        da.SelectCommand.CommandType = CommandType.StoredProcedure

        da.SelectCommand.Parameters.Add("@i_trtype", SqlDbType.VarChar, 20).Value = Session("Mob")
        da.SelectCommand.Parameters.Add("@i_refno", SqlDbType.VarChar, 20).Value = Session("qparam")
        ' Paymenttype, BANKID and upi_orderid are always sent as empty strings from this page.
        da.SelectCommand.Parameters.Add("@Paymenttype", SqlDbType.VarChar, 30).Value = ""
        da.SelectCommand.Parameters.Add("@BANKID", SqlDbType.VarChar, 200).Value = ""
        da.SelectCommand.Parameters.Add("@upi_orderid", SqlDbType.VarChar, 100).Value = ""
        ' CommandTimeout is measured in seconds, so the procedure may run for up to 1000 seconds
        ' before SqlClient gives up.
        da.SelectCommand.CommandTimeout = 1000
        da.Fill(dsgetdata)
        ' The first result set becomes Dtinformation and the second becomes DtData. With only one
        ' result set, there is no DtData table and Tables("DtData") returns Nothing for callers.
        ' With no result set at all, Tables(0) throws.
        If dsgetdata.Tables.Count > 1 Then
            dsgetdata.Tables(0).TableName = "Dtinformation"

            dsgetdata.Tables(1).TableName = "DtData"
        Else
            dsgetdata.Tables(0).TableName = "Dtinformation"
  
        End If
        Return (dsgetdata)
    End Function

    ''' <summary>
    ''' Loads the transaction row, builds the request fields and writes them to a text file. When
    ''' DtData has rows, it then saves the purchase, stores the data in Session and redirects the
    ''' "P" flow.
    ''' </summary>
    Protected Sub BTN_Submit_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            GetDataSet(Session("Mob"), Session("qparam"))
            ' Row 0 is read here without a row-count check, so an empty DtData table raises an
            ' exception at this line, which the Catch rethrows.
            bankid = dsgetdata.Tables("DtData").Rows(0)("BANKID")
            ' EntDt must convert to DateTime; a DBNull or non-date value throws
            ' InvalidCastException here.
            DateVal = dsgetdata.Tables("DtData").Rows(0)("EntDt")
            ' The fields from here through the shopping cart details are set from literals, not
            ' from the loaded row.
            TXT_IsKey = "YOUR_ENCRYPTION_KEY"
            TXT_IsIv = "YOUR_ENCRYPTION_IV"
            TXT_merchantcode = "YOUR_MERCHANT_CODE"
            TXT_requesttype = "T"
            TXT_ITC = "Demo_User"
            TXT_Amount = "11.00"
            TXT_Currencycode = "INR"
            TXT_returnURL = "http://localhost:64785/ResponsePage.aspx"
            TXT_StoSreturnURL = "http://localhost:64785/ResponsePage.aspx"
            TXT_uniqueCustomerID = "1122018155210"
            TXT_TPSLTXNID = "122"
            TXT_Shoppingcartdetails = "FIRST_11.00_0.0"
           
            ' In a .NET custom format, "/" is replaced by the current culture's date separator.
            ' Day and month are padded to two digits and the year has four.
            TXT_TxnDate = DateVal.ToString("dd/MM/yyyy")
            TXT_Email = dsgetdata.Tables("DtData").Rows(0)("Email").ToString
            TXT_mobileNo = dsgetdata.Tables("DtData").Rows(0)("Mobile").ToString
            ' BANKID is split on "~". Part 0 becomes the bank code and part 2 the account number,
            ' while part 1 is ignored. For "A~B~C" that gives "A" and "C". A value with fewer than
            ' three parts throws IndexOutOfRangeException on the next line.
            TXT_Bankcode = bankid.Split("~")(0).ToString
            TXT_BankAccountNo = bankid.Split("~")(2).ToString
            TXT_FolioNo = dsgetdata.Tables("DtData").Rows(0)("i_Acno").ToString
            TXT_CardID = "1234"
            TXT_customerName = dsgetdata.Tables("DtData").Rows(0)("i_Fname").ToString
            TXT_MerchantTxnRefNo = dsgetdata.Tables("DtData").Rows(0)("TRefno").ToString


            ' One name=value line per field. The key and IV appear only as asterisks, so their
            ' values never reach the file.
            Dim ResponseVal As String = "TXT_IsKey=" & "********" & Environment.NewLine _
                                         & "TXT_IsIv=" & "********" & Environment.NewLine _
                                         & "TXT_merchantcode=" & TXT_merchantcode & Environment.NewLine _
                                         & "TXT_requesttype=" & TXT_requesttype & Environment.NewLine _
                                         & "TXT_ITC=" & TXT_ITC & Environment.NewLine _
                                         & "TXT_Amount=" & TXT_Amount & Environment.NewLine _
                                         & "TXT_Currencycode=" & TXT_Currencycode & Environment.NewLine _
                                         & "TXT_returnURL=" & TXT_returnURL & Environment.NewLine _
                                         & "TXT_StoSreturnURL=" & TXT_StoSreturnURL & Environment.NewLine _
                                         & "TXT_uniqueCustomerID=" & TXT_uniqueCustomerID & Environment.NewLine _
                                         & "TXT_TPSLTXNID=" & TXT_TPSLTXNID & Environment.NewLine _
                                         & "TXT_Shoppingcartdetails=" & TXT_Shoppingcartdetails & Environment.NewLine _
                                         & "TXT_TxnDate=" & TXT_TxnDate & Environment.NewLine _
                                         & "TXT_Email=" & TXT_Email & Environment.NewLine _
                                         & "TXT_mobileNo=" & TXT_mobileNo & Environment.NewLine _
                                         & "TXT_Bankcode=" & TXT_Bankcode & Environment.NewLine _
                                         & "TXT_BankAccountNo=" & TXT_BankAccountNo & Environment.NewLine _
                                         & "TXT_FolioNo = " & TXT_FolioNo & Environment.NewLine _
                                         & "TXT_CardID = " & TXT_CardID & Environment.NewLine _
                                         & "TXT_customerName = " & TXT_customerName & Environment.NewLine _
                                         & "TXT_MerchantTxnRefNo = " & TXT_MerchantTxnRefNo & Environment.NewLine

            ' The file is written before the purchase is saved, so it exists even if saving fails.
            ' WriteAllText replaces any file of the same name, and the Response folder must
            ' already exist or a DirectoryNotFoundException is raised.
            File.WriteAllText(Path.Combine(Web.Hosting.HostingEnvironment.MapPath("~/Response/"), "Request_" & kt_isno & ".txt"), ResponseVal)
            If Not dsgetdata.Tables("DtData").Rows.Count = 0 Then
                Fund = dsgetdata.Tables("DtData").Rows(0)("i_Fund").ToString
                Scheme = dsgetdata.Tables("DtData").Rows(0)("i_Scheme").ToString
                Plan = dsgetdata.Tables("DtData").Rows(0)("i_Plan").ToString
                Opt = dsgetdata.Tables("DtData").Rows(0)("i_Option").ToString
                Amount = dsgetdata.Tables("DtData").Rows(0)("sip_amt").ToString
                Agent = dsgetdata.Tables("DtData").Rows(0)("i_Agent").ToString
                SubBroker = dsgetdata.Tables("DtData").Rows(0)("Subbroker").ToString
                UserId = dsgetdata.Tables("DtData").Rows(0)("USERID").ToString
                EntDt = dsgetdata.Tables("DtData").Rows(0)("EntDt").ToString
                EUINCode = dsgetdata.Tables("DtData").Rows(0)("EUINCode").ToString
                EUINflag = dsgetdata.Tables("DtData").Rows(0)("EUINValid").ToString
                EUINopt = dsgetdata.Tables("DtData").Rows(0)("euindeclaration").ToString
                SubArn = dsgetdata.Tables("DtData").Rows(0)("subarn").ToString
                ' The fund and TrnxRefNo values are kept in Session so later pages can read them
                ' without querying again.
                Session("fund") = dsgetdata.Tables("DtData").Rows(0)("i_Fund").ToString

                Session("TrnxRefNo") = dsgetdata.Tables("DtData").Rows(0)("TRefno").ToString

                ' Arguments left empty become empty VarChar parameters. The o_ErrNo argument ""
                ' becomes 0 inside savePurchaseData. The returned DataSet is not used here.
                savePurchaseData(Fund, Scheme, Plan, Opt, TXT_FolioNo, Amount, Agent, SubBroker, "", "", "", "", TXT_BankAccountNo, UserId, "", "", "", TXT_customerName, "", "", TXT_Email, "", "", "", EntDt, "", EUINCode, EUINflag, EUINopt, SubArn, "", "", "", "", "", "")


                ' The whole DataSet goes into Session for the page reached by the redirect below.
                Session("dsgetdata") = dsgetdata

                ' Only Mob "P" redirects; a single-argument Redirect ends the response. Any other
                ' Mob value leaves this page to render normally.
                If Session("Mob") = "P" Then
                    HttpContext.Current.Response.Redirect("mobilePurchaseConfirmation_Tech.aspx")
                End If

            End If
        Catch ex As Exception
            ' A bare Throw rethrows the original exception with its stack trace intact.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Maps its arguments onto the parameters of KTrack_AddPurSave and runs the procedure. It
    ''' returns the result sets named in the same way as GetDataSet, in its own local DataSet.
    ''' </summary>
    Public Function savePurchaseData(ByVal i_Fund As String, ByVal i_Scheme As String, ByVal i_Plan As String, ByVal i_Option As String, ByVal i_Acno As String, ByVal i_Amount As String, ByVal i_Agent As String, ByVal i_SubBroker As String, ByVal i_Chqno As String, ByVal i_Chqdt As String, ByVal i_Chqtype As String, ByVal i_Chqbank As String, ByVal i_Bankacno As String, ByVal i_Userid As String, ByVal i_BranchName As String, ByVal i_Pangno As String, ByVal i_Mstatus As String, ByVal i_Fname As String, ByVal i_Mname As String, ByVal i_Lname As String, ByVal i_Mailid As String, ByVal i_Mapinid As String, ByVal i_entby As String, ByVal i_trdt As String, ByVal i_entdt As String, ByVal i_RTGSAcctype As String, ByVal i_EUINno As String, ByVal i_EUINflag As String, ByVal i_EUINopt As String, ByVal i_EUINsubarncode As String, ByVal i_dpid As String, ByVal i_clientid As String, ByVal i_allotmentmode As String, ByVal i_proxybranch As String, ByVal o_ErrNo As String, ByVal o_ErrMsg As String) As DataSet
        Try
            Dim dsgetdata As New DataSet
            Dim sqlcmd As New SqlCommand

            Dim ConnectionString As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString

            Dim con As New SqlConnection(TamperProofStringDecode(ConnectionString, "KBCONSTR"))

            ' An empty amount becomes 0.0. Any other string converts to Double using the current
            ' culture, so "500" gives 500.0 and a non-numeric string throws InvalidCastException.
            Dim amnt1 As Double = If(i_Amount = "", 0.0, i_Amount)

            Dim erno As Integer = If(o_ErrNo = "", 0, o_ErrNo)

            Dim da As New SqlDataAdapter("KTrack_AddPurSave", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 150).Value = i_Fund
            da.SelectCommand.Parameters.Add("@i_Scheme", SqlDbType.VarChar, 150).Value = i_Scheme
            da.SelectCommand.Parameters.Add("@i_Plan", SqlDbType.VarChar, 150).Value = i_Plan
            da.SelectCommand.Parameters.Add("@i_Option", SqlDbType.VarChar, 150).Value = i_Option
            ' Convert.ToInt32 throws FormatException on an empty or non-numeric folio number, and
            ' OverflowException above Int32.MaxValue.
            da.SelectCommand.Parameters.Add("@i_Acno", SqlDbType.Int).Value = Convert.ToInt32(i_Acno)
            da.SelectCommand.Parameters.Add("@i_Amount", SqlDbType.Float).Value = amnt1
            da.SelectCommand.Parameters.Add("@i_Agent", SqlDbType.VarChar, 150).Value = i_Agent
            da.SelectCommand.Parameters.Add("@i_SubBroker", SqlDbType.VarChar, 150).Value = i_SubBroker
            da.SelectCommand.Parameters.Add("@i_Chqno", SqlDbType.VarChar, 150).Value = i_Chqno
            ' Both @i_Chqdt here and @i_trdt below take the server clock at call time. The i_Chqdt
            ' and i_trdt arguments therefore do not reach the procedure.
            da.SelectCommand.Parameters.Add("@i_Chqdt", SqlDbType.DateTime, 150).Value = DateTime.Now
            da.SelectCommand.Parameters.Add("@i_Chqtype", SqlDbType.VarChar, 150).Value = i_Chqtype
            da.SelectCommand.Parameters.Add("@i_Chqbank", SqlDbType.VarChar, 150).Value = i_Chqbank
            da.SelectCommand.Parameters.Add("@i_Bankacno", SqlDbType.VarChar, 150).Value = i_Bankacno
            da.SelectCommand.Parameters.Add("@i_Userid", SqlDbType.VarChar, 150).Value = i_Userid
            da.SelectCommand.Parameters.Add("@i_BranchName", SqlDbType.VarChar, 150).Value = i_BranchName
            da.SelectCommand.Parameters.Add("@i_Pangno", SqlDbType.VarChar, 150).Value = i_Pangno
            da.SelectCommand.Parameters.Add("@i_Mstatus", SqlDbType.VarChar, 150).Value = i_Mstatus
            da.SelectCommand.Parameters.Add("@i_Fname", SqlDbType.VarChar, 150).Value = i_Fname
            da.SelectCommand.Parameters.Add("@i_Mname", SqlDbType.VarChar, 150).Value = i_Mname
            da.SelectCommand.Parameters.Add("@i_Lname", SqlDbType.VarChar, 150).Value = i_Lname
            da.SelectCommand.Parameters.Add("@i_Mailid", SqlDbType.VarChar, 150).Value = i_Mailid
            da.SelectCommand.Parameters.Add("@i_Mapinid", SqlDbType.VarChar, 150).Value = i_Mapinid
            da.SelectCommand.Parameters.Add("@i_entby", SqlDbType.VarChar, 150).Value = i_entby
            da.SelectCommand.Parameters.Add("@i_trdt", SqlDbType.DateTime, 150).Value = DateTime.Now
            ' A string is assigned to a DateTime parameter. It is converted when the command
            ' executes, so EntDt's text must be in a form that conversion accepts.
            da.SelectCommand.Parameters.Add("@i_entdt", SqlDbType.DateTime, 150).Value = i_entdt
            da.SelectCommand.Parameters.Add("@i_RTGSAcctype", SqlDbType.VarChar, 150).Value = i_RTGSAcctype
            da.SelectCommand.Parameters.Add("@i_EUINno", SqlDbType.VarChar, 150).Value = i_EUINno
            da.SelectCommand.Parameters.Add("@i_EUINflag", SqlDbType.VarChar, 150).Value = i_EUINflag
            da.SelectCommand.Parameters.Add("@i_EUINopt", SqlDbType.VarChar, 150).Value = i_EUINopt
            da.SelectCommand.Parameters.Add("@i_EUINsubarncode", SqlDbType.VarChar, 150).Value = i_EUINsubarncode
            da.SelectCommand.Parameters.Add("@i_dpid", SqlDbType.VarChar, 150).Value = i_dpid
            da.SelectCommand.Parameters.Add("@i_clientid", SqlDbType.VarChar, 150).Value = i_clientid
            da.SelectCommand.Parameters.Add("@i_allotmentmode", SqlDbType.VarChar, 150).Value = i_allotmentmode
            da.SelectCommand.Parameters.Add("@i_proxybranch", SqlDbType.VarChar, 150).Value = i_proxybranch
            ' @InvDistFlag and @Imeino are fixed values here and do not come from the arguments.
            da.SelectCommand.Parameters.Add("@InvDistFlag", SqlDbType.VarChar, 150).Value = "D"
            ' @o_ErrNo is added with the default Input direction, so any value the procedure sets
            ' for it is not read back.
            da.SelectCommand.Parameters.Add("@o_ErrNo", SqlDbType.Int).Value = erno
            da.SelectCommand.Parameters.Add("@Imeino", SqlDbType.VarChar, 150).Value = "866741033440241"
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(dsgetdata)
            If dsgetdata.Tables.Count > 1 Then
                dsgetdata.Tables(0).TableName = "Dtinformation"
                dsgetdata.Tables(1).TableName = "DtData"
            Else
                dsgetdata.Tables(0).TableName = "Dtinformation"

            End If
            Return (dsgetdata)

        Catch ex As Exception
            Throw
        Finally
        End Try
    End Function


    ''' <summary>
    ''' The input must be "&lt;base64 payload&gt;-&lt;base64 MAC&gt;". Both halves are decoded, and
    ''' a MACTripleDES of the payload is recomputed under a key derived from the key argument and
    ''' compared with the stored MAC. The payload is returned only when they match. Every failure
    ''' surfaces as ArgumentException.
    ''' </summary>
    Public Function TamperProofStringDecode(ByVal value As String, ByVal key As String) As String
        Dim EncodedString As String = ""
        Dim DecodedString As String = ""
        Dim keplr As String = ""

        Dim objMTripleDES As New System.Security.Cryptography.MACTripleDES
        Dim objMD5CryptoService As New System.Security.Cryptography.MD5CryptoServiceProvider

        ' MD5 produces 16 bytes, which is a valid TripleDES key length.
        objMTripleDES.Key = objMD5CryptoService.ComputeHash(System.Text.Encoding.UTF8.GetBytes(key))
        Try

            ' Base64 never contains "-", so splitting on it cannot cut a half apart. A value with
            ' no "-" fails on the next line's index 1 and ends up in the Catch.
            EncodedString = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(value.Split("-"c)(0)))
            keplr = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(value.Split("-"c)(1)))

            ' The recomputed MAC bytes go through the same UTF-8 string conversion as the stored
            ' half, so equal bytes give equal strings for the comparison.
            DecodedString = System.Text.Encoding.UTF8.GetString(objMTripleDES.ComputeHash(System.Text.Encoding.UTF8.GetBytes(EncodedString)))

            If keplr <> DecodedString Then
                Throw New ArgumentException("Hash value does not match")
            End If
        Catch ex As Exception
            ' This also catches the "Hash value does not match" exception thrown above, so callers
            ' only ever see this one message.
            Throw New ArgumentException("Invalid TamperProofString")
        End Try


        Return EncodedString
    End Function
End Class
