' Runs the database and mail steps of a capital gains statement request for a folio. Each data
' method reads an encoded connection string from appSettings, checks and unwraps it with
' TamperProofStringDecode, runs one stored procedure and returns its result sets as a DataSet.
' GetMailID, refno, retrieveschme and insertacst use the appSettings entry whose key is the fund
' code, while getinvetacdtls and insertdata use the MFDWEB entry. SendMail gets investor rows from
' getinvetacdtls, builds an HTML body and sends the given file through a late-bound CDO message.
' insertdata writes a log row for a request.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Text
Imports System.Web
Imports System.Configuration
Public Class CapitalGainsByFolio1

    ''' <summary>
    ''' Returns every result set of the getEmailID procedure for one account number, using the
    ''' connection string stored under the fund code key. A missing key makes ToString throw
    ''' NullReferenceException, which is rethrown to the caller.
    ''' </summary>
    Public Function GetMailID(ByVal fundcode As String, ByVal acno As Double) As DataSet
        Dim objDataSet As New DataSet
        Try

            Dim strconstring As String
            Dim constr As String
            ' The setting must hold the "payload-mac" form that TamperProofStringDecode expects;
            ' otherwise the fixed invalid-string text is what reaches SqlConnection.
            constr = System.Configuration.ConfigurationManager.AppSettings(fundcode).ToString()
            strconstring = Me.TamperProofStringDecode(constr, "KBCONSTR")
            Using con As New System.Data.SqlClient.SqlConnection(strconstring)
            Dim sqlCom As New System.Data.SqlClient.SqlCommand()
            sqlCom.Connection = con
            sqlCom.CommandText = "getEmailID"
            sqlCom.CommandType = CommandType.StoredProcedure
            ' acno is passed as a Double, so AddWithValue infers a float parameter and the
            ' procedure receives the number, not formatted text.
            sqlCom.Parameters.AddWithValue("@acno", acno)
            sqlCom.CommandTimeout = 1000
            Dim sda As New SqlDataAdapter
            con.Open()
            ' ExecuteNonQuery runs the procedure once on the open connection, and Fill then runs
            ' the same command again to collect its rows.
            sqlCom.ExecuteNonQuery()
            sda.SelectCommand = sqlCom
            sda.Fill(objDataSet)
            ' Returning inside Using still disposes the connection before the caller gets the
            ' DataSet.
            Return objDataSet
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    Public Function refno(ByVal strfund As String) As DataSet
        Dim objDataSet As New DataSet
        Try

            Dim strconstring As String
            Dim constr As String
            constr = ConfigurationManager.AppSettings(strfund).ToString()
            strconstring = Me.TamperProofStringDecode(constr, "KBCONSTR")
            Using con As New System.Data.SqlClient.SqlConnection(strconstring)
            Dim sqlCom As New System.Data.SqlClient.SqlCommand()
            sqlCom.Connection = con
            sqlCom.CommandText = "AcstRefnoGeneration"
            sqlCom.CommandType = CommandType.StoredProcedure
            Dim objParameter As New SqlParameter
            objParameter.ParameterName = "@RefNo"
            objParameter.DbType = DbType.Int64
            objParameter.Direction = ParameterDirection.InputOutput
            ' The procedure needs an input value for an InputOutput parameter, so a seed of 1 is
            ' sent in.
            objParameter.Value = 1
            sqlCom.Parameters.Add(objParameter)
            sqlCom.CommandTimeout = 1000
            Dim sda As New SqlDataAdapter
            con.Open()
            sqlCom.ExecuteNonQuery()
            sda.SelectCommand = sqlCom
            sda.Fill(objDataSet)
            Return objDataSet
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Returns scheme details for an account through Karvymfs_RetrieveSchemeDetails, with agent and
    ''' distributor type sent as empty strings.
    ''' </summary>
    Public Function retrieveschme(ByVal strfund As String, ByVal acno As String) As DataSet
        Dim objDataSet As New DataSet
        Try

            Dim strconstring As String
            Dim constr As String
            ' This lookup happens before the RMF check, so the entry named by strfund must exist
            ' even when the fund is RMF.
            constr = ConfigurationManager.AppSettings(strfund).ToString()
            ' For the fund code RMF the connection string comes from the rmfsecondary entry
            ' instead, but @fund is still sent as RMF.
            If strfund = "RMF" Then
                constr = ConfigurationManager.AppSettings("rmfsecondary").ToString()
            End If
            strconstring = Me.TamperProofStringDecode(constr, "KBCONSTR")
            Using con As New System.Data.SqlClient.SqlConnection(strconstring)
            Dim sqlCom As New System.Data.SqlClient.SqlCommand()
            sqlCom.Connection = con
            sqlCom.CommandText = "Karvymfs_RetrieveSchemeDetails"
            sqlCom.CommandType = CommandType.StoredProcedure
            sqlCom.Parameters.AddWithValue("@fund", strfund)
            sqlCom.Parameters.AddWithValue("@acno", acno)
            sqlCom.Parameters.AddWithValue("@agent", "")
            sqlCom.Parameters.AddWithValue("@disttype", "")
            Dim objParameter As New SqlParameter
            ' @errNo is declared as an output parameter, but only the DataSet is returned, so its
            ' value is lost.
            objParameter.ParameterName = "@errNo"
            objParameter.DbType = DbType.Int32
            objParameter.Direction = ParameterDirection.Output
            objParameter.Value = 0
            sqlCom.Parameters.Add(objParameter)
            sqlCom.CommandTimeout = 1000
            Dim sda As New SqlDataAdapter
            con.Open()
            sda.SelectCommand = sqlCom
            sda.Fill(objDataSet)
            Return objDataSet
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Stores a capital gain statement request for one account, scheme, plan and option with its
    ''' reference number and date range through InsertAcstcaptialgain, and returns whatever the
    ''' procedure selects. User, remarks, detail flag, requester and ID proof fields are all sent as
    ''' empty strings.
    ''' </summary>
    Public Function insertacst(ByVal strfund As String, ByVal acno As Double, ByVal scheme As String, ByVal plan As String, ByVal opt As String, ByVal strrefno As Long, ByVal ftdt As String, ByVal tdt As String) As DataSet
        Dim objDataSet As New DataSet
        Dim strconstring As String
        Try
            Dim objParameter As System.Data.SqlClient.SqlParameter
            Dim objParameter1 As System.Data.SqlClient.SqlParameter
            Dim objParameter2 As System.Data.SqlClient.SqlParameter
            Dim objParameter3 As System.Data.SqlClient.SqlParameter
            Dim objParameter4 As System.Data.SqlClient.SqlParameter
            Dim objParameter5 As System.Data.SqlClient.SqlParameter
            Dim objParameter6 As System.Data.SqlClient.SqlParameter
            Dim objParameter7 As System.Data.SqlClient.SqlParameter
            Dim obresidence As System.Data.SqlClient.SqlParameter
            Dim objctgry As System.Data.SqlClient.SqlParameter
            '05-Sep-2014
            Dim dateParts(4) As String
            ' Swaps the first two dash-separated parts and joins them with slashes. For example,
            ' 05-Sep-2014 becomes Sep/05/2014. Input with fewer than two dashes throws
            ' IndexOutOfRangeException, which is rethrown.
            dateParts(0) = ftdt.Split("-")(1)
            dateParts(1) = "/"
            dateParts(2) = ftdt.Split("-")(0)
            dateParts(3) = "/"
            dateParts(4) = ftdt.Split("-")(2)
            ftdt = String.Concat(dateParts)

            ' A fresh array is used for the to-date so no parts from the from-date are left
            ' behind.
            dateParts = New String(4) {}
            dateParts(0) = tdt.Split("-")(1)
            dateParts(1) = "/"
            dateParts(2) = tdt.Split("-")(0)
            dateParts(3) = "/"
            dateParts(4) = tdt.Split("-")(2)
            tdt = String.Concat(dateParts)


            Dim getresidcon As String
            getresidcon = ConfigurationManager.AppSettings(strfund).ToString()
            strconstring = Me.TamperProofStringDecode(getresidcon, "KBCONSTR")
            Using getresidcomm As New System.Data.SqlClient.SqlConnection(strconstring)
            Dim getresidcmdcomm As New System.Data.SqlClient.SqlCommand()

            getresidcmdcomm.Connection = getresidcomm
            getresidcmdcomm.CommandText = "InsertAcstcaptialgain"
            getresidcmdcomm.CommandType = CommandType.StoredProcedure
            getresidcmdcomm.Parameters.AddWithValue("@i_Fund", strfund)
            getresidcmdcomm.Parameters.AddWithValue("@i_Acno", acno)
            getresidcmdcomm.Parameters.AddWithValue("@i_Sch", scheme)
            getresidcmdcomm.Parameters.AddWithValue("@i_Pln", plan)


            objctgry = New SqlParameter()
            objctgry.ParameterName = "@i_Opt"
            objctgry.DbType = DbType.String
            objctgry.Direction = ParameterDirection.Input
            objctgry.Value = opt
            getresidcmdcomm.Parameters.Add(objctgry)

            obresidence = New SqlParameter()
            obresidence.ParameterName = "@i_User"
            obresidence.DbType = DbType.String
            obresidence.Direction = ParameterDirection.Input
            obresidence.Value = ""
            getresidcmdcomm.Parameters.Add(obresidence)


            objParameter1 = New System.Data.SqlClient.SqlParameter()
            objParameter1.ParameterName = "@i_Fromdt"
            objParameter1.DbType = System.Data.DbType.DateTime
            objParameter1.Direction = System.Data.ParameterDirection.Input
            ' The reshaped text goes into a DateTime parameter and is converted when the command
            ' runs, so a month name or number has to come first for it to parse as month/day/year.
            objParameter1.Value = ftdt
            getresidcmdcomm.Parameters.Add(objParameter1)


            objParameter = New System.Data.SqlClient.SqlParameter()
            objParameter.ParameterName = "@i_Todt"
            objParameter.DbType = System.Data.DbType.DateTime
            objParameter.Direction = System.Data.ParameterDirection.Input
            objParameter.Value = tdt
            getresidcmdcomm.Parameters.Add(objParameter)

            objParameter5 = New System.Data.SqlClient.SqlParameter()
            objParameter5.ParameterName = "@i_Remarks"
            objParameter5.DbType = System.Data.DbType.String
            objParameter5.Direction = System.Data.ParameterDirection.Input
            objParameter5.Value = ""
            getresidcmdcomm.Parameters.Add(objParameter5)

            objParameter2 = New System.Data.SqlClient.SqlParameter()
            objParameter2.ParameterName = "@i_Detailed"
            objParameter2.DbType = System.Data.DbType.String
            objParameter2.Direction = System.Data.ParameterDirection.Input
            objParameter2.Value = ""
            getresidcmdcomm.Parameters.Add(objParameter2)

            objParameter6 = New System.Data.SqlClient.SqlParameter()
            objParameter6.ParameterName = "@i_Refno"
            ' strrefno is a Long but is sent as Int32, so a reference number above Int32.MaxValue
            ' fails during conversion when the command runs.
            objParameter6.DbType = System.Data.DbType.Int32
            objParameter6.Direction = System.Data.ParameterDirection.Input
            objParameter6.Value = strrefno
            getresidcmdcomm.Parameters.Add(objParameter6)

            objParameter7 = New System.Data.SqlClient.SqlParameter()
            objParameter7.ParameterName = "@i_RequestedBy"
            objParameter7.DbType = System.Data.DbType.String
            objParameter7.Direction = System.Data.ParameterDirection.Input
            objParameter7.Value = ""
            getresidcmdcomm.Parameters.Add(objParameter7)

            objParameter3 = New System.Data.SqlClient.SqlParameter()
            objParameter3.ParameterName = "@I_IdProof"
            objParameter3.DbType = System.Data.DbType.String
            objParameter3.Direction = System.Data.ParameterDirection.Input
            objParameter3.Value = ""
            getresidcmdcomm.Parameters.Add(objParameter3)

            objParameter4 = New System.Data.SqlClient.SqlParameter()
            objParameter4.ParameterName = "@i_idproofSubmitted"
            objParameter4.DbType = System.Data.DbType.String
            objParameter4.Direction = System.Data.ParameterDirection.Input
            objParameter4.Value = ""
            getresidcmdcomm.Parameters.Add(objParameter4)


            getresidcmdcomm.CommandTimeout = 1000
            Dim getresiddataadp As New System.Data.SqlClient.SqlDataAdapter
            getresidcomm.Open()
            getresiddataadp.SelectCommand = getresidcmdcomm
            getresiddataadp.Fill(objDataSet)
            Return objDataSet
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Mails the file at fullpath to emailid when getinvetacdtls finds at least one row, and
    ''' returns a one-row table with ErrorCode "0", a message and the file path. If no table or no
    ''' row comes back, nothing is sent and the function returns Nothing. Any exception, including a
    ''' failed send, sets booError to True and also returns Nothing. booError is never set to False
    ''' here, so callers must initialise it.
    ''' </summary>
    Public Function SendMail(ByVal fullpath As String, ByVal fundname As String, ByVal folio As String, <System.Runtime.InteropServices.Out()> ByRef booError As Boolean, ByRef emailid As String, <System.Runtime.InteropServices.Out()> ByRef endtime As String) As DataSet
        Dim serverport As String
        Dim sendusing As String
        Dim smtpauthenticate As String
        Dim InvString As System.Text.StringBuilder
        Dim servername As String
        Dim uname As String
        Dim down As String
        Dim ToMailId As String

        Dim investorname As String

        Dim Col1 As DataColumn
        Dim Col2 As DataColumn
        Dim col3 As DataColumn
        Dim NewRow As DataRow

        Try



            ' This connection is created but never opened or used later in the method.
            Dim getcatcon As New System.Data.SqlClient.SqlConnection(Me.TamperProofStringDecode(Convert.ToString(ConfigurationManager.AppSettings("MFDWEB")), "KBCONSTR"))

            servername = System.Configuration.ConfigurationManager.AppSettings("Server").ToString

            uname = System.Configuration.ConfigurationManager.AppSettings("UserName").ToString

            down = System.Configuration.ConfigurationManager.AppSettings("Password").ToString

            serverport = ConfigurationManager.AppSettings("smtpserverport").ToString
            sendusing = System.Configuration.ConfigurationManager.AppSettings("sendusing").ToString
            smtpauthenticate = ConfigurationManager.AppSettings("smtpauthenticate").ToString
            ToMailId = ConfigurationManager.AppSettings("ToMailId").ToString

            investorname = ""
            Dim ds1 As New DataSet()

            ' getinvetacdtls swallows its own errors and returns an empty DataSet, so a lookup
            ' failure shows up here as Tables.Count = 0 with booError already True.
            ds1 = getinvetacdtls(fundname, folio, booError)


            If ds1.Tables.Count > 0 Then
                If ds1.Tables(0).Rows.Count > 0 Then

                    InvString = New System.Text.StringBuilder
                    InvString.Append("<html><head><style> .tablecls{font-family: arial, sans-serif;border-collapse: collapse;width: 100%;} .tablecls th{background-color: #4bacc6;} .tablecls td {background-color:#DFFFFD;} .tablecls td, th {border: 1px solid #dddddd;text-align: left;padding: 8px;}</style>")
                    InvString.Append("</head><body>")
                    InvString.Append("<table width='80%'><tr><td ><b>Dear Investor,<b></td></tr>")
                    InvString.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'>As per your request for CAPITAL GAIN STATEMENT on https://www.fundservices.example/, Please find the same attached. Please feel free to contact us at Customercare in case of any queries.</td></tr>")


                    InvString.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'>Thank You for using our Services.</td></tr>")

                    InvString.Append("<tr><td>&nbsp;</td></tr>")
                    InvString.Append("<tr><td colspan='3'><table style='width:80%;margin-left:15px' class='tablecls'><thead><th align='left'>Investor Name</th><th  align='left'>AMC</th><th  align='left'>Folio Number</th></thead><tbody>")

                    ' folio and fundname are overwritten by each row, so after the loop they hold
                    ' the last row's values.
                    For Each dr As DataRow In ds1.Tables(0).Rows
                        folio = Convert.ToString(dr("Folio numbers"))
                        investorname = Convert.ToString(dr("Investor name"))
                        fundname = Convert.ToString(dr("fund name"))
                        ' Only the last four characters of the folio are shown, after a fixed
                        ' mask. For example, 1234567890 shows as XXXXXX7890. A folio shorter than
                        ' four characters makes Substring throw, which ends up in the Catch with
                        ' booError set. Every value is HTML-encoded before it goes into the body.
                        InvString.Append("<tr><td>" & HttpUtility.HtmlEncode(investorname) + "</td><td>" + HttpUtility.HtmlEncode(fundname) + "</td><td style='text-align:right'>XXXXXX" & HttpUtility.HtmlEncode(folio.Substring(folio.Length - 4)) + "</td></tr>")
                    Next

                    InvString.Append("</tbody></table></td></tr>")
                    InvString.Append("<tr><td>&nbsp;</td></tr>")
                    InvString.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'>Regards,</td></tr>")
                    InvString.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'>Fund Registrar Services Pvt Ltd.</td></tr>")
                    InvString.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'>Please feel free to contact us if any difficulties on this to <b>distributorcare@fundservices.example</b> </td></tr>")
                    InvString.Append("</table>")

                    ' CreateObject binds late, so the CDO fields and methods below are resolved
                    ' only at run time, and a missing COM class only fails here.
                    Dim objcdmail = CreateObject("CDO.Message")

                    ' The server, port, send method, authentication mode and credentials all come
                    ' from appSettings, and Update must run before Send for them to apply.
                    With objcdmail.Configuration.Fields
                        .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = servername
                        .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = serverport
                        .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendusing
                        .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = smtpauthenticate
                        .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = uname
                        .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = down
                        .Update()

                    End With
                    With objcdmail
                        .From = "distributorcare@fundservices.example"
                        .To = emailid
                        .subject = "Capital Gains statement"
                        .htmlBody = InvString.ToString
                        ' The attachment is read from fullpath, so the file must exist when the
                        ' message is built.
                        .AddAttachment(fullpath)
                        .Send()
                    End With
                    ' DateTime.Now is turned into text with the current culture before it reaches
                    ' the ByRef endtime string.
                    endtime = System.DateTime.Now
                    Dim ds21 As New DataSet()
                    Dim dt As DataTable
                    dt = ds21.Tables.Add("Table")

                    Col2 = New DataColumn("ErrorCode")
                    Col2.DataType = System.Type.GetType("System.String")
                    dt.Columns.Add(Col2)

                    Col1 = New DataColumn("Message")
                    Col1.DataType = System.Type.GetType("System.String")
                    dt.Columns.Add(Col1)

                    col3 = New DataColumn("FilePath")
                    col3.DataType = System.Type.GetType("System.String")
                    dt.Columns.Add(col3)


                    NewRow = dt.NewRow
                    NewRow.Item("Message") = "As per your request capital gains statement has been sent to your registered emailid"
                    NewRow.Item("ErrorCode") = "0"
                    NewRow.Item("FilePath") = fullpath
                    dt.Rows.Add(NewRow)
                    ' Assigning to the function name sets the return value; the method still goes
                    ' on to its end.
                    SendMail = ds21
                End If
            End If

        Catch ex As Exception
            booError = True
        End Try
    End Function
    Public Function getinvetacdtls(ByVal Fund As String, ByVal Folio As String, <System.Runtime.InteropServices.Out()> ByRef booError As Boolean) As DataSet
        Dim ds As New DataSet
        Dim conStr As String
        Dim decodecon As String
        Try
            decodecon = System.Configuration.ConfigurationManager.AppSettings("MFDWEB").ToString
            conStr = Me.TamperProofStringDecode(decodecon, "KBCONSTR")
            Using Sqlcon As New SqlConnection(conStr)
                Using sqlcom = New SqlCommand("kmfs_mailback_details", Sqlcon)
                    sqlcom.CommandType = CommandType.StoredProcedure
                    ' The timeout is in seconds, so this allows a very long run before the
                    ' procedure is abandoned.
                    sqlcom.CommandTimeout = 200000
                    sqlcom.Parameters.Add("@flag", SqlDbType.VarChar).Direction = ParameterDirection.Input
                    sqlcom.Parameters("@flag").Value = "CGF"

                    sqlcom.Parameters.Add("@fund", SqlDbType.VarChar).Direction = ParameterDirection.Input
                    sqlcom.Parameters("@fund").Value = Fund

                    sqlcom.Parameters.Add("@folio", SqlDbType.VarChar).Direction = ParameterDirection.Input
                    sqlcom.Parameters("@folio").Value = Folio

                    Using dadp As SqlDataAdapter = New SqlDataAdapter(sqlcom)
                        ' Fill opens and closes the connection itself, which is why there is no
                        ' explicit Open here.
                        dadp.Fill(ds)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            booError = True
        End Try
        Return ds
    End Function
    Public Function insertdata(ByVal reqid As String, ByVal fundcode As String, ByVal folio As String, ByVal stdt As String, ByVal tdt As String, ByVal pswd As String, ByVal sttime As String, ByVal enddt As String, ByVal reqtype As String) As DataSet
        Dim result As New DataSet
        Dim logdate As String = System.DateTime.Now.ToString
        Dim conStr As String
        Dim decodecon As String
        Dim timeParts(4) As String
        ' Swaps the first two dash-separated parts of sttime and keeps the dashes. For example,
        ' 05-Sep-2014 becomes Sep-05-2014. This step runs before Try, so input with fewer than two
        ' dashes throws IndexOutOfRangeException directly to the caller.
        timeParts(0) = sttime.Split("-")(1)
        timeParts(1) = "-"
        timeParts(2) = sttime.Split("-")(0)
        timeParts(3) = "-"
        timeParts(4) = sttime.Split("-")(2)
        sttime = String.Concat(timeParts)
        Try
            decodecon = System.Configuration.ConfigurationManager.AppSettings("MFDWEB").ToString
            conStr = Me.TamperProofStringDecode(decodecon, "KBCONSTR")
            Using con1 As New System.Data.SqlClient.SqlConnection(conStr)
            Dim com1 As New System.Data.SqlClient.SqlCommand()

            com1.Connection = con1
            com1.CommandText = "ktrack_inv_capitalgainslog"
            com1.CommandType = CommandType.StoredProcedure
            com1.Parameters.AddWithValue("@requestID", reqid)
            com1.Parameters.AddWithValue("@fundcode", fundcode)
            com1.Parameters.AddWithValue("@folio", folio)
            ' AddWithValue sends these values as strings, so the procedure receives the dates and
            ' times as text.
            com1.Parameters.AddWithValue("@fromdt", stdt)
            com1.Parameters.AddWithValue("@todt", tdt)
            com1.Parameters.AddWithValue("@sttime", sttime)
            com1.Parameters.AddWithValue("@endtime", enddt)
            com1.Parameters.AddWithValue("@reqtype", "C")
            com1.Parameters.AddWithValue("@pwd", pswd)
            com1.CommandTimeout = 1000
            Dim dataadp1 As New System.Data.SqlClient.SqlDataAdapter

            con1.Open()

            dataadp1.SelectCommand = com1
            dataadp1.Fill(result)


            Return result
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Expects value as two Base64 parts joined by a dash: the UTF-8 payload, then a MACTripleDES
    ''' of that payload. If the recomputed MAC matches, it returns the payload. Any mismatch,
    ''' missing part or bad Base64 instead returns the fixed text "invalid TamperProofString" rather
    ''' than throwing. Callers pass that text straight on as a connection string.
    ''' </summary>
    Public Function TamperProofStringDecode(ByVal value As String, ByVal key As String) As String

        Dim orgstring As String = ""
        Dim hashedData As String = ""
        Dim hashAlgo As New MACTripleDES
        Dim MD5 As New MD5CryptoServiceProvider
        Dim orgstring1 As String = ""

        ' The MD5 of the key gives a 16-byte value, a valid TripleDES key length, so any key
        ' string produces a usable MAC key.
        hashAlgo.Key = MD5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(key))
        Try
            orgstring = System.Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(value.Split("-")(0)))
            orgstring1 = System.Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(value.Split("-")(1)))
            ' The MAC bytes are turned into a UTF-8 string and compared as text with the decoded
            ' second part, so both sides go through the same byte-to-text conversion.
            hashedData = System.Text.Encoding.UTF8.GetString(hashAlgo.ComputeHash(System.Text.Encoding.UTF8.GetBytes(orgstring)))

            If orgstring1 <> hashedData Then
                Throw New ArgumentException("Hash value does not match")
            End If
        Catch ex As Exception
            Return "invalid TamperProofString"
        End Try
        Return orgstring
    End Function
End Class
