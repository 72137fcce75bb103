' Saves a distributor empanelment form, looks up bank details by IFSC or MICR, and fetches ARN
' details from an external web service, returning each result as a DataSet whose tables are
' renamed to "Dtinformation" and, where present, "DtData". The two database methods follow one
' pattern: read a connection setting from appSettings, pass it through TamperProofStringDecode
' with "KBCONSTR", run a stored procedure through a SqlDataAdapter, then rename the result tables.
' The ARN method instead parses the service's XML reply with ConvertXMLToDataSet and appends its
' own status table. The three service methods catch any exception, log it through WriteLog_WithRef
' keyed by Reqno, and return what GetErrorcode builds for code 100 instead of throwing.
' ConvertDataSetToXML is the reverse helper that turns a DataSet into a UTF-16 XML string.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Net
Imports System.Text
Imports System.Xml
Imports System.Configuration
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates

Partial Public Class GetData

    ''' <summary>
    ''' Sends one empanelment record to WB99_117_DistributorEmpanelmentForm_Insert and returns
    ''' whatever result sets the procedure produces. Reqno is used only for error logging, while the
    ''' registration number parameter is filled from agentcode.
    ''' </summary>
    Public Function SaveAllDetails_Empanelment(ByVal Reqno As String, ByVal agentcode As String, ByVal passedon As String, ByVal validupto As String, ByVal name As String, ByVal email As String, ByVal commadd As String, ByVal add2 As String, ByVal add3 As String, ByVal agent_state As String, ByVal agent_city As String, ByVal agent_pin As String, ByVal telno1 As String, ByVal telno2 As String, ByVal mobile As String, ByVal fax As String, ByVal agent_status As String, ByVal dtofKYDletter As String, ByVal bnk_name As String, ByVal branch As String, ByVal bnk_city As String, ByVal bnk_micr As String, ByVal bnk_accno As String, ByVal bnk_ifsc As String, ByVal bnk_acctype As String, ByVal pan As String, ByVal corporatePAN As String, ByVal dob As String, ByVal dateofIncorporation As String, ByVal educ_qualification As String, ByVal noofinvestors As String, ByVal cumulativetodate As String, ByVal lstoneyr As String, ByVal brkupAmountEquity As String, ByVal brkupAmountDebt As String, ByVal expectedBusinessCurrentFY As String, ByVal insurance As String, ByVal insuranceValue As String, ByVal fixedDeposit As String, ByVal fixedDepositVal As String, ByVal IPOs As String, ByVal IPOsVal As String, ByVal bonds As String, ByVal bondsVal As String, ByVal others As String, ByVal othersVal As String, ByVal distDueDiligenceA As String, ByVal distDueDiligenceB As String, ByVal distDueDiligenceC As String, ByVal AwardsAchievements As String, ByVal nominee_name As String, ByVal nomineedobifminor As String, ByVal relationship As String, ByVal guardianNameIfMinor As String, ByVal nominee_add As String, ByVal nominee_state As String, ByVal nominee_city As String, ByVal nominee_pin As String, ByVal termsAndConditionAccept As String, ByVal KYDLetter As String, ByVal gender As String, ByVal ServiceTaxNo As String, ByVal panpdf As String, ByVal BSESTAR As String, ByVal NSEMFSS As String, ByVal NSENMFII As String, ByVal ofcArea As String, ByVal noofcomputers As String, ByVal noofbranches As String, ByVal noofemployees As String, ByVal geographicalAreas As String, ByVal fundHouses As String, ByVal experience As String, ByVal totalnoofInvestors As String, ByVal totalnoofSubbrokers As String, ByVal equityAUM As String, ByVal debtAUM As String, ByVal totalAUM As String, ByVal experienceinBusiness As String, ByVal multiplepointpresence1 As String, ByVal multiplepointpresence2 As String, ByVal multiplepointpresence3 As String, ByVal multiplepointpresence4 As String, ByVal bnk_pincode As String, ByVal bnk_state As String, ByVal teleno4 As String, ByVal remarks As String, ByVal euin As String, ByVal amcbranch As String, ByVal rmname As String, ByVal customfund As String) As DataSet
        Try

            ' Each numeric field below becomes 0 when empty; otherwise the text is implicitly
            ' converted to Integer. A Nothing argument also compares equal to "" in Visual Basic,
            ' so it becomes 0 too. Text such as "abc", or a value beyond Integer range, throws
            ' here and ends in the Catch block before anything reaches the database, while a
            ' fractional value such as "12.6" is rounded to 13.
            Dim cumltodate As Integer = If(cumulativetodate = "", 0, cumulativetodate)
            Dim lastoneyr As Integer = If(lstoneyr = "", 0, lstoneyr)
            Dim equitybreakupamt As Integer = If(brkupAmountEquity = "", 0, brkupAmountEquity)
            Dim Debtbreakupamt As Integer = If(brkupAmountDebt = "", 0, brkupAmountDebt)
            Dim expectedBusinessCurrentFY_ As Integer = If(expectedBusinessCurrentFY = "", 0, expectedBusinessCurrentFY)
            Dim noofcomputers_ As Integer = If(noofcomputers = "", 0, noofcomputers)
            Dim noofbranches_ As Integer = If(noofbranches = "", 0, noofbranches)
            Dim noofemployees_ As Integer = If(noofemployees = "", 0, noofemployees)
            Dim geographicalAreas_ As Integer = If(geographicalAreas = "", 0, geographicalAreas)
            Dim totalnoofInvestors_ As Integer = If(totalnoofInvestors = "", 0, totalnoofInvestors)
            Dim totalnoofSubbrokers_ As Integer = If(totalnoofSubbrokers = "", 0, totalnoofSubbrokers)
            Dim equityAUM_ As Integer = If(equityAUM = "", 0, equityAUM)
            Dim debtAUM_ As Integer = If(debtAUM = "", 0, debtAUM)
            Dim totalAUM_ As Integer = If(totalAUM = "", 0, totalAUM)

            Dim Ds As New DataSet()

            Dim cmdSQL As New SqlCommand
            Dim str As String
            ' AppSettings returns Nothing for a missing key, so without the "117" entry ToString
            ' throws and the caller receives the error DataSet.
            str = System.Configuration.ConfigurationManager.AppSettings("117").ToString

            ' The stored setting goes through TamperProofStringDecode with the "KBCONSTR" key
            ' before it is used as the connection string. The connection is not opened here,
            ' because Fill opens and closes it itself.
            Dim cn As New SqlConnection(TamperProofStringDecode(str, "KBCONSTR"))
            Dim da As New SqlDataAdapter("WB99_117_DistributorEmpanelmentForm_Insert", cn)

            ' As a stored procedure call, each parameter below is bound by name, so every name
            ' must match a parameter declared by the procedure.
            da.SelectCommand.CommandType = CommandType.StoredProcedure

            ' Where a Size is given, SqlParameter truncates longer input text to that many
            ' characters, so a 120-character agentcode is sent as its first 100. Parameters
            ' without a Size take their length from the value.
            da.SelectCommand.Parameters.Add("@i_RegNo", SqlDbType.VarChar, 100).Value = agentcode
            da.SelectCommand.Parameters.Add("@i_PassedOn", SqlDbType.VarChar).Value = passedon
            da.SelectCommand.Parameters.Add("@i_ValidIpTo", SqlDbType.VarChar).Value = validupto
            da.SelectCommand.Parameters.Add("@i_Name", SqlDbType.VarChar, 500).Value = name
            da.SelectCommand.Parameters.Add("@i_EMailID", SqlDbType.VarChar, 250).Value = email
            da.SelectCommand.Parameters.Add("@i_AddressForCommunication", SqlDbType.VarChar, 500).Value = commadd
            da.SelectCommand.Parameters.Add("@i_Address2", SqlDbType.VarChar, 250).Value = add2
            da.SelectCommand.Parameters.Add("@i_Address3", SqlDbType.VarChar, 250).Value = add3
            da.SelectCommand.Parameters.Add("@i_AgentState", SqlDbType.VarChar, 100).Value = agent_state
            da.SelectCommand.Parameters.Add("@i_AgentCity", SqlDbType.VarChar, 100).Value = agent_city
            da.SelectCommand.Parameters.Add("@i_AgentPin", SqlDbType.VarChar, 20).Value = agent_pin
            da.SelectCommand.Parameters.Add("@i_TelNo1", SqlDbType.VarChar, 20).Value = telno1
            da.SelectCommand.Parameters.Add("@i_TelNo2", SqlDbType.VarChar, 20).Value = telno2
            da.SelectCommand.Parameters.Add("@i_MobileNo", SqlDbType.VarChar, 25).Value = mobile
            da.SelectCommand.Parameters.Add("@i_Fax", SqlDbType.VarChar, 20).Value = fax
            da.SelectCommand.Parameters.Add("@i_AgentStatus", SqlDbType.VarChar, 20).Value = agent_status
            da.SelectCommand.Parameters.Add("@i_DateOfKYDLetter", SqlDbType.VarChar).Value = dtofKYDletter
            da.SelectCommand.Parameters.Add("@i_BankName", SqlDbType.VarChar, 250).Value = bnk_name
            da.SelectCommand.Parameters.Add("@i_Branch", SqlDbType.VarChar, 250).Value = branch

            da.SelectCommand.Parameters.Add("@i_BANK_CITY", SqlDbType.VarChar, 100).Value = bnk_city
            da.SelectCommand.Parameters.Add("@i_BankMICR", SqlDbType.VarChar, 25).Value = bnk_micr
            da.SelectCommand.Parameters.Add("@i_BankAccNo", SqlDbType.VarChar, 50).Value = bnk_accno
            da.SelectCommand.Parameters.Add("@i_BankIFSC", SqlDbType.VarChar, 25).Value = bnk_ifsc
            da.SelectCommand.Parameters.Add("@i_BankAccType", SqlDbType.VarChar, 30).Value = bnk_acctype
            da.SelectCommand.Parameters.Add("@i_IndividualPAN", SqlDbType.VarChar, 15).Value = pan
            da.SelectCommand.Parameters.Add("@i_CorporatePAN", SqlDbType.VarChar, 15).Value = corporatePAN
            da.SelectCommand.Parameters.Add("@i_DOB", SqlDbType.VarChar).Value = dob
            da.SelectCommand.Parameters.Add("@i_DateOfIncorporation", SqlDbType.VarChar).Value = dateofIncorporation
            da.SelectCommand.Parameters.Add("@i_EducationalQualificaiton", SqlDbType.VarChar, 50).Value = educ_qualification
            da.SelectCommand.Parameters.Add("@i_NoOfInvestors", SqlDbType.VarChar, 10).Value = noofinvestors
            ' These VarChar parameters receive the Integers computed above, so ADO.NET sends their
            ' text form. An empty cumulativetodate therefore arrives as "0", not as an empty
            ' string or NULL.
            da.SelectCommand.Parameters.Add("@i_CumulativeToDate", SqlDbType.VarChar, 20).Value = cumltodate
            da.SelectCommand.Parameters.Add("@i_LastOneYear", SqlDbType.VarChar, 20).Value = lastoneyr
            da.SelectCommand.Parameters.Add("@i_BreakUpAmountEquity", SqlDbType.VarChar, 20).Value = equitybreakupamt
            da.SelectCommand.Parameters.Add("@i_BreakUpAmountDebt", SqlDbType.VarChar, 20).Value = Debtbreakupamt
            da.SelectCommand.Parameters.Add("@i_ExpectedBusinessCurrentFY", SqlDbType.VarChar, 20).Value = expectedBusinessCurrentFY_
            da.SelectCommand.Parameters.Add("@i_Insurance", SqlDbType.VarChar, 10).Value = insurance
            da.SelectCommand.Parameters.Add("@i_InsuranceValue", SqlDbType.VarChar, 20).Value = insuranceValue
            da.SelectCommand.Parameters.Add("@i_FixedDeposits", SqlDbType.VarChar, 10).Value = fixedDeposit
            da.SelectCommand.Parameters.Add("@i_FixedDepositsValue", SqlDbType.VarChar, 20).Value = fixedDepositVal
            da.SelectCommand.Parameters.Add("@i_IPOs", SqlDbType.VarChar, 10).Value = IPOs
            da.SelectCommand.Parameters.Add("@i_IPOsValue", SqlDbType.VarChar, 20).Value = IPOsVal
            da.SelectCommand.Parameters.Add("@i_Bonds", SqlDbType.VarChar, 10).Value = bonds
            da.SelectCommand.Parameters.Add("@i_BondsValue", SqlDbType.VarChar, 20).Value = bondsVal
            da.SelectCommand.Parameters.Add("@i_Others", SqlDbType.VarChar, 10).Value = others
            da.SelectCommand.Parameters.Add("@i_OthersValue", SqlDbType.VarChar, 20).Value = othersVal

            da.SelectCommand.Parameters.Add("@i_DistributorDueDiligenceA", SqlDbType.VarChar, 10).Value = distDueDiligenceA
            da.SelectCommand.Parameters.Add("@i_DistributorDueDiligenceB", SqlDbType.VarChar, 10).Value = distDueDiligenceB
            da.SelectCommand.Parameters.Add("@i_DistributorDueDiligenceC", SqlDbType.VarChar, 10).Value = distDueDiligenceC
            da.SelectCommand.Parameters.Add("@i_AwardsAchievements", SqlDbType.VarChar).Value = AwardsAchievements


            da.SelectCommand.Parameters.Add("@i_NomineeName", SqlDbType.VarChar, 250).Value = nominee_name

            da.SelectCommand.Parameters.Add("@i_NomineeDOBIfMinor", SqlDbType.VarChar).Value = nomineedobifminor
            da.SelectCommand.Parameters.Add("@i_Relationship", SqlDbType.VarChar, 100).Value = relationship
            da.SelectCommand.Parameters.Add("@i_GuardianNameIfMinor", SqlDbType.VarChar, 250).Value = guardianNameIfMinor
            da.SelectCommand.Parameters.Add("@i_NomineeAddress", SqlDbType.VarChar, 500).Value = nominee_add
            da.SelectCommand.Parameters.Add("@i_NomineeState", SqlDbType.VarChar, 100).Value = nominee_state
            da.SelectCommand.Parameters.Add("@i_NomineeCity", SqlDbType.VarChar, 100).Value = nominee_city
            da.SelectCommand.Parameters.Add("@i_NomineePIN", SqlDbType.VarChar, 20).Value = nominee_pin
            da.SelectCommand.Parameters.Add("@i_TermsAndConditionAccept", SqlDbType.VarChar, 10).Value = termsAndConditionAccept
            da.SelectCommand.Parameters.Add("@i_KYDLetter", SqlDbType.VarChar, 500).Value = KYDLetter
            da.SelectCommand.Parameters.Add("@i_Gender", SqlDbType.VarChar, 30).Value = gender
            da.SelectCommand.Parameters.Add("@i_ServiceTaxNo", SqlDbType.VarChar, 30).Value = ServiceTaxNo
            da.SelectCommand.Parameters.Add("@i_PANPdf", SqlDbType.VarChar).Value = panpdf
            da.SelectCommand.Parameters.Add("@i_BSESTAR", SqlDbType.VarChar, 30).Value = BSESTAR
            da.SelectCommand.Parameters.Add("@i_NSEMFSS", SqlDbType.VarChar, 30).Value = NSEMFSS
            da.SelectCommand.Parameters.Add("@i_NSENMFII", SqlDbType.VarChar, 30).Value = NSENMFII

            da.SelectCommand.Parameters.Add("@i_OfficeArea", SqlDbType.VarChar, 30).Value = ofcArea
            ' The count fields follow the same rule: empty inputs arrive as "0", and a value such
            ' as "7" arrives unchanged.
            da.SelectCommand.Parameters.Add("@i_NoofComputers", SqlDbType.VarChar).Value = noofcomputers_
            da.SelectCommand.Parameters.Add("@i_NoofBranches", SqlDbType.VarChar).Value = noofbranches_
            da.SelectCommand.Parameters.Add("@i_NoofEmployees", SqlDbType.VarChar).Value = noofemployees_
            da.SelectCommand.Parameters.Add("@i_GeographicalAreas", SqlDbType.VarChar).Value = geographicalAreas_
            da.SelectCommand.Parameters.Add("@i_FundHouses", SqlDbType.VarChar, 30).Value = fundHouses
            da.SelectCommand.Parameters.Add("@i_Experience", SqlDbType.VarChar, 30).Value = experience

            da.SelectCommand.Parameters.Add("@i_TotalnoofInvestors", SqlDbType.VarChar).Value = totalnoofInvestors_
            da.SelectCommand.Parameters.Add("@i_TotalnoofSubbrokers", SqlDbType.VarChar).Value = totalnoofSubbrokers_
            da.SelectCommand.Parameters.Add("@i_EquityAUM", SqlDbType.VarChar, 20).Value = equityAUM_
            da.SelectCommand.Parameters.Add("@i_DebtAUM", SqlDbType.VarChar, 20).Value = debtAUM_
            da.SelectCommand.Parameters.Add("@i_TotalAUM", SqlDbType.VarChar, 20).Value = totalAUM_

            da.SelectCommand.Parameters.Add("@i_ExperienceinBusiness", SqlDbType.VarChar, 30).Value = experienceinBusiness
            da.SelectCommand.Parameters.Add("@i_Multiplepointpresence1", SqlDbType.VarChar, 30).Value = multiplepointpresence1
            da.SelectCommand.Parameters.Add("@i_Multiplepointpresence2", SqlDbType.VarChar, 30).Value = multiplepointpresence2
            da.SelectCommand.Parameters.Add("@i_Multiplepointpresence3", SqlDbType.VarChar, 30).Value = multiplepointpresence3
            da.SelectCommand.Parameters.Add("@i_Multiplepointpresence4", SqlDbType.VarChar, 30).Value = multiplepointpresence4

            da.SelectCommand.Parameters.Add("@i_BankPincode", SqlDbType.VarChar, 30).Value = bnk_pincode
            da.SelectCommand.Parameters.Add("@i_BankState", SqlDbType.VarChar, 100).Value = bnk_state


            da.SelectCommand.Parameters.Add("@i_teleno4", SqlDbType.VarChar, 30).Value = teleno4

            da.SelectCommand.Parameters.Add("@i_Remarks", SqlDbType.VarChar).Value = remarks

            da.SelectCommand.Parameters.Add("@i_euin", SqlDbType.VarChar, 100).Value = euin

            da.SelectCommand.Parameters.Add("@i_amcbranch", SqlDbType.VarChar, 50).Value = amcbranch
            da.SelectCommand.Parameters.Add("@i_rmname", SqlDbType.VarChar, 150).Value = rmname

            ' CommandTimeout is in seconds, so 1000 lets the procedure run for almost 17 minutes
            ' before a timeout exception is raised.
            da.SelectCommand.CommandTimeout = 1000
            ' Fill adds one DataTable for each result set the procedure returns, in the order they
            ' are returned.
            da.Fill(Ds)


            ' The first result set is exposed as "Dtinformation" and the second as "DtData", and
            ' any further tables keep their default names. If the procedure returns no result set,
            ' Tables(0) throws and the caller gets the error DataSet.
            If Ds.Tables.Count > 1 Then
                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "DtData"
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If


            Return Ds
        Catch ex As Exception
            ' Result is only a copy of Reqno, handed to the logger as its reference value.
            Dim Result As String = Reqno
            ' The error is logged under a fixed tag string, not under the procedure's name. The
            ' current time is formatted to text and converted back with CDate.
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, CDate(Date.Now.ToString), "miraeonline_distributorlinks_generate", Result)
            ' The message is prefixed with Reqno without a separator, so a Reqno of "R1" gives
            ' "R1Error occured while processing the Request".
            Return GetErrorcode(100L, Reqno & "Error occured while processing the Request")
        End Try
    End Function
    ''' <summary>
    ''' Looks up a bank record by IFSC or MICR through a stored procedure, using the same table
    ''' naming and error handling as the save method.
    ''' </summary>
    Public Function GetBankByIFSCorMICR(ByVal Reqno As String, ByVal ifsc As String, ByVal micr As String) As DataSet
        Try
            Dim Ds As New DataSet()

            ' This lookup reads the "kbolt" setting, not "117", but decodes it with the same
            ' "KBCONSTR" key.
            Dim kbfconnstring As String = ConfigurationManager.AppSettings("kbolt").ToString
            Dim conn As New SqlConnection(TamperProofStringDecode(kbfconnstring, "KBCONSTR"))
            Dim da As New SqlDataAdapter("wb99_Taltevia_getBankByIFSCorMICR", conn)

            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Both codes are always sent, and the procedure chooses which one to match. IFSC is
            ' capped at 15 characters and MICR at 9, so a 12-character MICR is sent as its first
            ' 9.
            da.SelectCommand.Parameters.Add("@IFSC", SqlDbType.VarChar, 15).Value = ifsc
            da.SelectCommand.Parameters.Add("@MICR", SqlDbType.VarChar, 9).Value = micr

            da.SelectCommand.CommandTimeout = 1000
            da.Fill(Ds)

            ' Same naming rule as the save method: one result set becomes "Dtinformation", and a
            ' second becomes "DtData".
            If Ds.Tables.Count > 1 Then
                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "DtData"
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If
            Return Ds
        Catch ex As Exception
            Dim Result As String = Reqno
            ' Unlike the save method, the log tag here is the procedure's own name.
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, CDate(Date.Now.ToString), "wb99_Taltevia_getBankByIFSCorMICR", Result)
            Return GetErrorcode(100L, Reqno & "Error occured while processing the Request")
        End Try
    End Function
    ''' <summary>
    ''' Queries the external ARN service with the ARN code, PAN, email and mobile number, converts
    ''' its XML reply to tables and adds a status table describing success.
    ''' </summary>
    Public Function GetARNDetails(ByVal Reqno As String, ByVal ARNcode As String, ByVal PAN As String, ByVal Email As String, ByVal Mobileno As String, ByVal customfund As String) As DataSet
        Try
            ' ServicePointManager.SecurityProtocol is process-wide, so this assignment limits
            ' every later outgoing connection in the application domain to TLS 1.0 through 1.2,
            ' not just this call.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12

            Dim oCAMS As ValneTia.EVSAVIK.ARNDetail = New ValneTia.EVSAVIK.ARNDetail
            Dim ResultXML As String
            Dim ResultDataSet As DataSet = New DataSet
            ' OuterXml includes the returned element itself, so its root element is part of the
            ' XML that is parsed.
            ResultXML = oCAMS.GetARNDetails("YOUR_USER_ID", "YOUR_PASSWORD", ARNcode, PAN, Email, Mobileno).OuterXml
            ' If the reply cannot be parsed, ConvertXMLToDataSet returns Nothing, the Tables
            ' access below throws, and control moves to the Catch block.
            ResultDataSet = ConvertXMLToDataSet(ResultXML)
            Dim Info As DataTable = New DataTable
            Info.Columns.Add("Error_Code")
            Info.Columns.Add("Error_Message")
            Info.Columns.Add("EncryptionFlag")
            Dim Data As DataTable = New DataTable
            Data.Columns.Add("Response")
            ' The status row always reports code "0", "Success" and EncryptionFlag "Y" once the
            ' reply has been parsed, whatever the reply says.
            Dim Infor As DataRow = Info.NewRow
            Infor("Error_Code") = "0"
            Infor("Error_Message") = "Success"
            Infor("EncryptionFlag") = "Y"
            Dim dataRow1 As DataRow = Data.NewRow
            dataRow1("Response") = ResultDataSet
            Info.Rows.Add(Infor)
            Data.Rows.Add(dataRow1)
            ' Info is appended after the tables parsed from the reply, so its index equals the
            ' number of parsed tables.
            ResultDataSet.Tables.Add(Info)
            ' The order is the reverse of the database methods. With one parsed table, that table
            ' becomes "DtData" and Info at index 1 becomes "Dtinformation". With no parsed tables,
            ' Info sits at index 0 and becomes "Dtinformation".
            If ResultDataSet.Tables.Count > 1 Then
                ResultDataSet.Tables(0).TableName = "DtData"
                ResultDataSet.Tables(1).TableName = "Dtinformation"
            Else
                ResultDataSet.Tables(0).TableName = "Dtinformation"
            End If

            Return (ResultDataSet)
        Catch ex As Exception
            Dim Result As String = Reqno
            ' Errors from the service call, parsing or table handling are all logged under the tag
            ' "GetARNDetails".
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, CDate(Date.Now.ToString), "GetARNDetails", Result)
            Return GetErrorcode(100L, Reqno & "Error occured while processing the Request")
        End Try
    End Function
    ''' <summary>
    ''' Parses an XML string into a DataSet, inferring tables and columns from the element structure
    ''' because no schema is supplied. Any failure returns Nothing instead of throwing, so callers
    ''' must check the result before use.
    ''' </summary>
    Public Function ConvertXMLToDataSet(ByVal xmlData As String) As DataSet
        Dim stream As StringReader = Nothing
        Dim xmlReader As XmlTextReader = Nothing
        Try
            Dim xmlDS As New DataSet()
            stream = New StringReader(xmlData)
            ' Stream containing only Data. XmlSchema is infered from the Xml
            xmlReader = New XmlTextReader(stream)
            ' With no resolver, the reader does not fetch external resources such as DTDs or
            ' entities referenced by the document.
            xmlReader.XmlResolver = Nothing
            ' Schema inference turns repeated or nested elements into separate related tables, so
            ' one reply can yield several tables.
            xmlDS.ReadXml(xmlReader)
            Return xmlDS
        Catch
            Return Nothing
        Finally
            ' The reader is closed in Finally, so it is released on both the success path and the
            ' failure path.
            If xmlReader IsNot Nothing Then
                xmlReader.Close()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Writes the DataSet's data as UTF-16 XML and returns it as a string. Any failure, including a
    ''' Nothing argument, returns String.Empty.
    ''' </summary>
    Public Function ConvertDataSetToXML(ByVal xmlDS As DataSet) As String
        Dim stream As MemoryStream = Nothing
        Dim writer As XmlTextWriter = Nothing
        Try
            stream = New MemoryStream()
            ' There is no loss of data with the Unicode XML encoding 
            writer = New XmlTextWriter(stream, Encoding.Unicode)
            ' WriteXml without a mode writes data only, not the schema. Parsing the result again
            ' with ConvertXMLToDataSet therefore infers every column as a string.
            xmlDS.WriteXml(writer)
            ' CInt limits the length to the Integer range, so XML larger than about 2 GB overflows
            ' here and the method returns String.Empty.
            Dim count As Integer = CInt(stream.Length)
            Dim arr As [Byte]() = New [Byte](count - 1) {}
            ' Writing leaves the position at the end of the stream. Without rewinding, the Read
            ' below would copy no bytes.
            stream.Seek(0, SeekOrigin.Begin)
            ' Copy the stream to the 'byte' array 
            stream.Read(arr, 0, count)
            ' Convert the byte array to a Unicode string 
            Dim utf As New UnicodeEncoding()
            ' The bytes are decoded with the same UTF-16 encoding used to write them, and Trim
            ' removes leading and trailing whitespace from the text.
            Return utf.GetString(arr).Trim()
        Catch
            Return String.Empty
        Finally
            ' Closing the XmlTextWriter also closes the MemoryStream beneath it, and Finally does
            ' this on both paths.
            If writer IsNot Nothing Then
                writer.Close()
            End If
        End Try
    End Function
End Class
