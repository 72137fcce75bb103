' Saves a new purchase registration and looks up bank details by MICR code, each by running one
' stored procedure over a SQL Server connection whose string is read from app settings and passed
' through TamperProofStringDecode. Both methods bind their inputs to named procedure parameters,
' fill a DataSet, and rename the returned tables to "Dtinformation" and, when a second result set
' comes back, "DtData", so callers can find them by name. When an exception is raised, it is
' logged through WriteLog and the caller receives the dataset built by GetErrorcode instead. The
' two methods share no state beyond the configuration keys they read.
Imports System.ServiceModel.Activation
Imports System.ServiceModel
Imports System.Data.SqlClient
Imports System.Data
Imports System.Configuration
Imports System.Web
Imports System.Web.Mail
Imports System.Xml.Serialization
Imports System
Imports Newtonsoft.Json
Imports ValneTia.MSGReply

Partial Public Class GetData

    ''' <summary>
    ''' Every argument arrives as a string, including dates and amounts, and the three nominee
    ''' blocks are flat parameter groups rather than a collection. o_ErrNo and o_ErrMsg are ByVal
    ''' and appear only in the log text, so nothing is passed back to the caller through them;
    ''' results come only from the returned DataSet.
    ''' </summary>
    Public Function savedata_Newpurchase_New22(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal i_id As String, ByVal i_tab As String, ByVal i_pan As String, ByVal i_fund As String, ByVal i_name As String, ByVal i_dob As String, ByVal i_gender As String, ByVal i_mobile As String, ByVal i_moh As String, ByVal i_incometype As String, ByVal i_income As String, ByVal i_occupation As String, ByVal i_pep As String, ByVal i_anyinfo As String, ByVal i_taxstatus As String, ByVal i_birthcountry As String, ByVal i_citizenship As String, ByVal i_nri As String, ByVal i_AddressType As String, ByVal i_PlaceOfBirth As String, ByVal i_NetWorth As String, ByVal i_NetWorthDate As String, ByVal i_TaxOtherCountry As String, ByVal i_TPIDNo As String, ByVal i_TaxResidentCountry As String, ByVal i_TIDType As String, ByVal i_ifsccode As String, ByVal i_micrcode As String, ByVal i_bankname As String, ByVal i_bankacno As String, ByVal i_bankbranchname As String, _
                    ByVal i_accounttype As String, ByVal i_assettype As String, ByVal i_Schemetype As String, ByVal i_Scheme As String, ByVal i_plan As String, ByVal i_minamount As String, ByVal i_brokercode As String, ByVal i_subbroker As String, ByVal i_euinno As String, ByVal i_amount As String, ByVal i_paymode As String, ByVal i_entdate As String, ByVal i_entby As String, ByVal i_otp As String, ByVal o_ErrNo As String, ByVal o_ErrMsg As String, ByVal i_trtype As String, ByVal i_option As String, ByVal i_euindec As String, ByVal i_email As String, _
                    ByVal i_NomineeWish As String, ByVal i_NoofNom As String, ByVal i_Nom1Name As String, ByVal i_Nom1Percentage As String, ByVal i_Nom1Relation As String, ByVal i_Nom1DOB As String, ByVal i_Nom1GuardName As String, ByVal i_Nom1Address1 As String, ByVal i_Nom1Address2 As String, ByVal i_Nom1State As String, ByVal i_Nom1City As String, ByVal i_Nom1Pin As String, ByVal i_Nom2Name As String, ByVal i_Nom2Percentage As String, ByVal i_Nom2Relation As String, ByVal i_Nom2DOB As String, ByVal i_Nom2GuardName As String, ByVal i_Nom2Address1 As String, ByVal i_Nom2Address2 As String, ByVal i_Nom2State As String, _
                    ByVal i_Nom2City As String, ByVal i_Nom2Pin As String, ByVal i_Nom3Name As String, ByVal i_Nom3Percentage As String, ByVal i_Nom3Relation As String, ByVal i_Nom3DOB As String, ByVal i_Nom3GuardName As String, ByVal i_Nom3Address1 As String, ByVal i_Nom3Address2 As String, ByVal i_Nom3State As String, ByVal i_Nom3City As String, ByVal i_Nom3Pin As String) As DataSet

        Try


            Dim JsonReply As New MSGReply.Reply
            Dim enc As New EncodingDecoding
            Dim ds1 As New DataSet
            Dim Comm As New SqlCommand
            Dim Batch As Long = GetUniqueID()

            Dim Constr As String
            ' A missing "KBOLT" key makes AppSettings return Nothing, so ToString throws and the
            ' Catch block produces the error dataset.
            Constr = ConfigurationManager.AppSettings("KBOLT").ToString()
            ' The connection is not opened here; Fill opens it for the call and closes it again
            ' because it was closed beforehand.
            Dim con As New SqlConnection(TamperProofStringDecode(Constr, "KBCONSTR"))
            Dim da As New SqlDataAdapter("ktrack_new_purchase_registration_V17", con)

            ' With CommandType.StoredProcedure, SqlClient matches parameters by name, so each name
            ' added below must match the procedure's declared parameter, while the order of the
            ' Add calls does not matter.
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' For VarChar parameters the declared size caps the value sent, so an input longer
            ' than 150 characters here is cut to that length rather than rejected.
            da.SelectCommand.Parameters.Add("@id", SqlDbType.VarChar, 150).Value = i_id
            da.SelectCommand.Parameters.Add("@tab", SqlDbType.VarChar, 150).Value = i_tab
            da.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 150).Value = i_pan
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 150).Value = i_fund
            da.SelectCommand.Parameters.Add("@name", SqlDbType.VarChar, 150).Value = i_name
            ' The date is bound as a string to a DateTime parameter, so conversion happens when
            ' the command runs; a string that cannot be converted raises an exception that ends in
            ' the Catch path.
            da.SelectCommand.Parameters.Add("@dob", SqlDbType.DateTime, 150).Value = i_dob
            da.SelectCommand.Parameters.Add("@gender", SqlDbType.VarChar, 150).Value = i_gender
            da.SelectCommand.Parameters.Add("@mobile", SqlDbType.VarChar, 150).Value = i_mobile
            da.SelectCommand.Parameters.Add("@moh", SqlDbType.VarChar, 150).Value = i_moh
            da.SelectCommand.Parameters.Add("@incometype", SqlDbType.VarChar, 150).Value = i_incometype
            da.SelectCommand.Parameters.Add("@income", SqlDbType.VarChar, 150).Value = i_income
            da.SelectCommand.Parameters.Add("@occupation", SqlDbType.VarChar, 150).Value = i_occupation
            da.SelectCommand.Parameters.Add("@pep", SqlDbType.VarChar, 150).Value = i_pep
            da.SelectCommand.Parameters.Add("@anyinfo", SqlDbType.VarChar, 150).Value = i_anyinfo
            da.SelectCommand.Parameters.Add("@taxstatus", SqlDbType.VarChar, 150).Value = i_taxstatus
            da.SelectCommand.Parameters.Add("@birthcountry", SqlDbType.VarChar, 150).Value = i_birthcountry
            da.SelectCommand.Parameters.Add("@citizenship", SqlDbType.VarChar, 150).Value = i_citizenship
            da.SelectCommand.Parameters.Add("@nri", SqlDbType.VarChar, 150).Value = i_nri
            da.SelectCommand.Parameters.Add("@AddressType", SqlDbType.VarChar, 50).Value = i_AddressType
            da.SelectCommand.Parameters.Add("@PlaceOfBirth", SqlDbType.VarChar, 50).Value = i_PlaceOfBirth
            da.SelectCommand.Parameters.Add("@NetWorth", SqlDbType.VarChar, 20).Value = i_NetWorth

            ' Nothing compares equal to "" in Visual Basic, so both a missing and an empty
            ' net-worth date get this default.
            If i_NetWorthDate = "" Then
                i_NetWorthDate = "01/01/1900"
            End If

            ' After the default above the string is never empty, so the reordering below runs on
            ' every call; the default "01/01/1900" comes out unchanged because its first two
            ' segments are equal.
            If i_NetWorthDate <> "" Then

                ' Swaps the first and second slash-separated segments, so "25/12/2019" becomes
                ' "12/25/2019". An input with fewer than three segments throws
                ' IndexOutOfRangeException and goes to the Catch path, and any segment after the
                ' third is dropped.
                Dim Dob1() As String = New String(4) {}
                Dob1(0) = i_NetWorthDate.Split("/")(1).ToString
                Dob1(1) = "/"
                Dob1(2) = i_NetWorthDate.Split("/")(0).ToString
                Dob1(3) = "/"
                Dob1(4) = i_NetWorthDate.Split("/")(2).ToString
                i_NetWorthDate = String.Concat(Dob1)
            End If

            ' The reordered string is what reaches the procedure; callers must therefore send this
            ' date with the segments in the opposite order from the one the parameter receives.
            da.SelectCommand.Parameters.Add("@NetWorthDate", SqlDbType.DateTime, 150).Value = i_NetWorthDate
            da.SelectCommand.Parameters.Add("@TaxOtherCountry", SqlDbType.VarChar, 1).Value = i_TaxOtherCountry
            da.SelectCommand.Parameters.Add("@TPIDNo", SqlDbType.VarChar, 25).Value = i_TPIDNo
            da.SelectCommand.Parameters.Add("@TaxResidentCountry", SqlDbType.VarChar, 50).Value = i_TaxResidentCountry
            da.SelectCommand.Parameters.Add("@TIDType", SqlDbType.VarChar, 50).Value = i_TIDType

            da.SelectCommand.Parameters.Add("@ifsccode", SqlDbType.VarChar, 150).Value = i_ifsccode
            da.SelectCommand.Parameters.Add("@micrcode", SqlDbType.VarChar, 150).Value = i_micrcode
            da.SelectCommand.Parameters.Add("@bankname", SqlDbType.VarChar, 150).Value = i_bankname
            da.SelectCommand.Parameters.Add("@bankacno", SqlDbType.VarChar, 150).Value = i_bankacno
            da.SelectCommand.Parameters.Add("@bankbranchname", SqlDbType.VarChar, 150).Value = i_bankbranchname
            da.SelectCommand.Parameters.Add("@accounttype", SqlDbType.VarChar, 150).Value = i_accounttype


            da.SelectCommand.Parameters.Add("@assettype", SqlDbType.VarChar, 150).Value = i_assettype
            da.SelectCommand.Parameters.Add("@Schemetype", SqlDbType.VarChar, 150).Value = i_Schemetype
            da.SelectCommand.Parameters.Add("@Scheme", SqlDbType.VarChar, 150).Value = i_Scheme
            da.SelectCommand.Parameters.Add("@plan", SqlDbType.VarChar, 150).Value = i_plan
            da.SelectCommand.Parameters.Add("@minamount", SqlDbType.VarChar, 150).Value = i_minamount
            da.SelectCommand.Parameters.Add("@brokercode", SqlDbType.VarChar, 150).Value = i_brokercode
            da.SelectCommand.Parameters.Add("@subbroker", SqlDbType.VarChar, 150).Value = i_subbroker
            da.SelectCommand.Parameters.Add("@euinno", SqlDbType.VarChar, 150).Value = i_euinno
            da.SelectCommand.Parameters.Add("@amount", SqlDbType.VarChar, 150).Value = i_amount
            da.SelectCommand.Parameters.Add("@paymode", SqlDbType.VarChar, 150).Value = i_paymode
            da.SelectCommand.Parameters.Add("@OTP", SqlDbType.VarChar, 150).Value = i_otp

            da.SelectCommand.Parameters.Add("@entdate", SqlDbType.DateTime, 150).Value = i_entdate
            da.SelectCommand.Parameters.Add("@entby", SqlDbType.VarChar, 150).Value = i_entby
            da.SelectCommand.Parameters.Add("@TranType", SqlDbType.VarChar, 150).Value = i_trtype
            da.SelectCommand.Parameters.Add("@Option", SqlDbType.VarChar, 150).Value = i_option
            da.SelectCommand.Parameters.Add("@euindeclaration", SqlDbType.VarChar, 150).Value = i_euindec
            da.SelectCommand.Parameters.Add("@email", SqlDbType.VarChar, 80).Value = i_email


            ' Size 1 means only the first character of the nominee choice is sent.
            da.SelectCommand.Parameters.Add("@NomineeWish", SqlDbType.VarChar, 1).Value = i_NomineeWish
            da.SelectCommand.Parameters.Add("@NoofNom", SqlDbType.VarChar, 10).Value = i_NoofNom
            da.SelectCommand.Parameters.Add("@Nom1Name", SqlDbType.VarChar, 50).Value = i_Nom1Name
            da.SelectCommand.Parameters.Add("@Nom1Percentage", SqlDbType.VarChar, 10).Value = i_Nom1Percentage
            da.SelectCommand.Parameters.Add("@Nom1Relation", SqlDbType.VarChar, 50).Value = i_Nom1Relation
            ' Nominee dates get the same empty-or-Nothing default as the net-worth date but are
            ' bound in the order received, without the segment swap applied there.
            If i_Nom1DOB = "" Then
                i_Nom1DOB = "01/01/1900"
            End If
            da.SelectCommand.Parameters.Add("@Nom1DOB", SqlDbType.DateTime, 150).Value = i_Nom1DOB
            da.SelectCommand.Parameters.Add("@Nom1GuardName", SqlDbType.VarChar, 50).Value = i_Nom1GuardName
            da.SelectCommand.Parameters.Add("@Nom1Address1", SqlDbType.VarChar, 50).Value = i_Nom1Address1
            da.SelectCommand.Parameters.Add("@Nom1Address2", SqlDbType.VarChar, 50).Value = i_Nom1Address2
            da.SelectCommand.Parameters.Add("@Nom1State", SqlDbType.VarChar, 50).Value = i_Nom1State
            da.SelectCommand.Parameters.Add("@Nom1City", SqlDbType.VarChar, 50).Value = i_Nom1City
            da.SelectCommand.Parameters.Add("@Nom1Pin", SqlDbType.VarChar, 10).Value = i_Nom1Pin
            da.SelectCommand.Parameters.Add("@Nom2Name", SqlDbType.VarChar, 50).Value = i_Nom2Name
            da.SelectCommand.Parameters.Add("@Nom2Percentage", SqlDbType.VarChar, 10).Value = i_Nom2Percentage
            da.SelectCommand.Parameters.Add("@Nom2Relation", SqlDbType.VarChar, 50).Value = i_Nom2Relation
            If i_Nom2DOB = "" Then
                i_Nom2DOB = "01/01/1900"
            End If
            da.SelectCommand.Parameters.Add("@Nom2DOB", SqlDbType.DateTime, 150).Value = i_Nom2DOB
            da.SelectCommand.Parameters.Add("@Nom2GuardName", SqlDbType.VarChar, 50).Value = i_Nom2GuardName
            da.SelectCommand.Parameters.Add("@Nom2Address1", SqlDbType.VarChar, 50).Value = i_Nom2Address1
            da.SelectCommand.Parameters.Add("@Nom2Address2", SqlDbType.VarChar, 50).Value = i_Nom2Address2
            da.SelectCommand.Parameters.Add("@Nom2State", SqlDbType.VarChar, 50).Value = i_Nom2State
            da.SelectCommand.Parameters.Add("@Nom2City", SqlDbType.VarChar, 50).Value = i_Nom2City
            da.SelectCommand.Parameters.Add("@Nom2Pin", SqlDbType.VarChar, 10).Value = i_Nom2Pin
            da.SelectCommand.Parameters.Add("@Nom3Name", SqlDbType.VarChar, 50).Value = i_Nom3Name
            da.SelectCommand.Parameters.Add("@Nom3Percentage", SqlDbType.VarChar, 10).Value = i_Nom3Percentage
            da.SelectCommand.Parameters.Add("@Nom3Relation", SqlDbType.VarChar, 50).Value = i_Nom3Relation
            If i_Nom3DOB = "" Then
                i_Nom3DOB = "01/01/1900"
            End If
            da.SelectCommand.Parameters.Add("@Nom3DOB", SqlDbType.DateTime, 150).Value = i_Nom3DOB
            da.SelectCommand.Parameters.Add("@Nom3GuardName", SqlDbType.VarChar, 50).Value = i_Nom3GuardName
            da.SelectCommand.Parameters.Add("@Nom3Address1", SqlDbType.VarChar, 50).Value = i_Nom3Address1
            da.SelectCommand.Parameters.Add("@Nom3Address2", SqlDbType.VarChar, 50).Value = i_Nom3Address2
            da.SelectCommand.Parameters.Add("@Nom3State", SqlDbType.VarChar, 50).Value = i_Nom3State
            da.SelectCommand.Parameters.Add("@Nom3City", SqlDbType.VarChar, 50).Value = i_Nom3City
            da.SelectCommand.Parameters.Add("@Nom3Pin", SqlDbType.VarChar, 10).Value = i_Nom3Pin

            ' The timeout is in seconds, so the procedure may run for over sixteen minutes before
            ' SqlClient cancels it and the Catch path takes over.
            da.SelectCommand.CommandTimeout = 1000
            ' Each result set the procedure returns becomes one table in ds1, in the order the
            ' procedure produces them.
            da.Fill(ds1)
            ' One result set gives only "Dtinformation"; if the procedure returns none, Tables(0)
            ' throws and the caller gets the error dataset instead.
            If ds1.Tables.Count > 1 Then
                ds1.Tables(0).TableName = "Dtinformation"
                ds1.Tables(1).TableName = "DtData"
            Else
                ds1.Tables(0).TableName = "Dtinformation"
            End If
            Return ds1

        Catch ex As Exception
            ' Records the exception message, its source, the current time as text, a fixed label
            ' and a comma-joined snapshot of the request fields, so a failed registration can be
            ' matched to its inputs in the log.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "savedata_Newpurchase ", i_id & "," & i_tab & "," & i_pan & "," & i_fund & "," & i_name & "," & i_dob & "," & i_gender & "," & i_mobile & "," & i_moh & "," & i_incometype & "," & i_income & "," & i_occupation & "," & i_pep & "," & i_anyinfo & "," & i_taxstatus & "," & i_birthcountry & "," & i_citizenship & "," & i_nri & "," & i_ifsccode & "," & i_micrcode & "," & i_bankname & "," & i_bankacno & "," & i_entby & _
                    "," & i_bankbranchname & "," & i_accounttype & "," & i_assettype & "," & i_Scheme & "," & i_plan & "," & i_minamount & "," & i_brokercode & "," & i_subbroker & "," & i_euinno & "," & i_amount & "," & i_paymode & "," & i_entdate & "," & i_entdate & "," & o_ErrNo & "," & o_ErrMsg)

            ' The caller receives GetErrorcode's dataset for code 100 in place of the procedure's
            ' tables, so it must check the returned tables rather than expect an exception.
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Runs the bank-details procedure for one MICR code and returns its result sets as named
    ''' tables, marking the first table with an encryption flag only when two result sets come back.
    ''' </summary>
    Public Function GetBankdetByMICR(ByVal MICR As String) As DataSet

        Try


            Dim JsonReply As New MSGReply.Reply
            Dim enc As New EncodingDecoding
            Dim ds1 As New DataSet
            Dim Comm As New SqlCommand
            Dim Constr As String = ""
            Dim Batch As Long = GetUniqueID()
            Constr = ConfigurationManager.AppSettings("KBOLT").ToString()

            ' Uses the same "KBOLT" setting and TamperProofStringDecode key as the purchase save,
            ' so both methods reach the same database.
            Dim con As New SqlConnection(TamperProofStringDecode(Constr, "KBCONSTR"))

            Dim da As New SqlDataAdapter("KTrack_getbankdetails_V17", con)

            da.SelectCommand.CommandType = CommandType.StoredProcedure

            ' The MICR code is passed as given, with no trimming or format check; a value longer
            ' than 150 characters is cut to that size.
            da.SelectCommand.Parameters.Add("@i_micr", SqlDbType.VarChar, 150).Value = MICR


            ' A 600-second limit, shorter than the purchase save's 1000 seconds, applies before
            ' the command is cancelled.
            da.SelectCommand.CommandTimeout = 600
            da.Fill(ds1)
            ' In the two-table case an EncryptionFlag column set to "Y" is added to
            ' "Dtinformation"; this requires at least one row there, since Rows(0) on an empty
            ' table throws and sends the call to the Catch path.
            If ds1.Tables.Count > 1 Then
                ds1.Tables(0).TableName = "Dtinformation"
                ds1.Tables(0).Columns.Add("EncryptionFlag", GetType(String))
                ds1.Tables(0).Rows(0).Item("EncryptionFlag") = "Y"
                ds1.Tables(1).TableName = "DtData"
            Else
                ' With a single result set no EncryptionFlag column exists, so callers reading
                ' that column must check for it first.
                ds1.Tables(0).TableName = "Dtinformation"
            End If
            Return ds1

        Catch ex As Exception
            ' Logs the exception with its own label and only the MICR code as context.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "getBankdetailsByMICR", MICR)

            ' Uses the same code 100 and message as the purchase save, so callers cannot tell the
            ' two failures apart from the returned dataset alone.
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try

    End Function

End Class
