Imports System.IO
Imports System.Data
Imports System.Security.Cryptography
Imports System.Xml.Serialization
Imports System.Web.Script.Serialization
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.Configuration
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.Reporting.WebForms
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports System.Net.Mail
Partial Public Class SmartService
    Implements ISmartService
    ''' <summary>
    ''' Saves a new purchase. It logs the raw request, checks the admin credentials against
    ''' configuration, passes every decoded input to savedata_Newpurchase_New22, and returns the
    ''' resulting DataSet serialized as JSON. Each return path first writes its response JSON to the
    ''' log row created at the start. The caller gets a JSON string in every case: a result, a
    ''' credential error (101 or 102), or an exception message (Code0115).
    ''' </summary>
    Public Function KTRACK_Newpurchasesave_New22(ByVal Adminusername As String, ByVal Adminpassword As String, i_id As String, i_tab As String, i_pan As String, i_fund As String, i_name As String, i_dob As String, i_gender As String, i_mobile As String, i_moh As String, i_incometype As String, i_income As String, i_occupation As String, i_pep As String, i_anyinfo As String, i_taxstatus As String, i_birthcountry As String, i_citizenship As String, i_nri As String, i_AddressType As String, i_PlaceOfBirth As String, i_NetWorth As String, i_NetWorthDate As String, i_TaxOtherCountry As String, i_TPIDNo As String, i_TaxResidentCountry As String, i_TIDType As String, i_ifsccode As String, i_micrcode As String, i_bankname As String, i_bankacno As String, i_bankbranchname As String, i_accounttype As String, i_assettype As String, i_Schemetype As String, i_Scheme As String, i_plan As String, i_minamount As String, i_brokercode As String, i_sbbroker As String, i_euinno As String, i_amount As String, i_paymode As String, i_entdate As String, i_entby As String, i_otp As String, o_ErrNo As String, o_ErrMsg As String, i_trtype As String, i_option As String, i_euindec As String, i_email As String, i_NomineeWish As String, i_NoofNom As String, i_Nom1Name As String, i_Nom1Percentage As String, i_Nom1Relation As String, i_Nom1DOB As String, i_Nom1GuardName As String, i_Nom1Address1 As String, i_Nom1Address2 As String, i_Nom1State As String, i_Nom1City As String, i_Nom1Pin As String, i_Nom2Name As String, i_Nom2Percentage As String, i_Nom2Relation As String, i_Nom2DOB As String, i_Nom2GuardName As String, i_Nom2Address1 As String, i_Nom2Address2 As String, i_Nom2State As String, i_Nom2City As String, i_Nom2Pin As String, i_Nom3Name As String, i_Nom3Percentage As String, i_Nom3Relation As String, i_Nom3DOB As String, i_Nom3GuardName As String, i_Nom3Address1 As String, i_Nom3Address2 As String, i_Nom3State As String, i_Nom3City As String, i_Nom3Pin As String) As String Implements ISmartService.KTRACK_Newpurchasesave_New22
        Dim ds1 As DataSet
        Dim ds As DataSet
        Dim getdata As New GetData
        ' One EncodingDecoding instance decodes every incoming argument and, in the "N" case,
        ' encodes the outgoing JSON.
        Dim encode As New EncodingDecoding
        Dim strJson As String

        Dim strjson_return As String = String.Empty
        ds = New DataSet
        Dim EncryptFlag As String = String.Empty
        ds1 = New DataSet
        Try
            ' Logging happens before any credential check, so rejected calls are logged too. The
            ' inputs are joined still encoded, separated by commas. The first row of the first
            ' returned table must carry KMR_Slno, which every later getUpdatelogrequest uses to
            ' attach the response to this request.
            ds1 = getdata.getInserlogrequest("savedata_Newpurchase_New ," & i_id & "," & i_tab & "," & i_pan & "," & i_fund & "," & i_name & "," & i_dob & "," & i_gender & "," & i_mobile & "," & i_moh & "," & i_incometype & "," & i_income & "," & i_occupation & "," & i_pep & "," & i_anyinfo & "," & i_taxstatus & "," & i_birthcountry & "," & i_citizenship & "," & i_nri & "," & i_AddressType & "," & i_PlaceOfBirth & "," & i_NetWorth & "," & i_NetWorthDate & "," & i_TaxOtherCountry & "," & i_TPIDNo & "," & i_TaxResidentCountry & "," & i_TIDType & "," & i_ifsccode & "," & i_micrcode & "," & i_bankname & "," & i_bankacno & "," & i_entby & "," & i_bankbranchname & "," & i_accounttype & "," & i_assettype & "," & i_Scheme & "," & i_plan & "," & i_minamount & "," & i_brokercode & "," & i_sbbroker & "," & i_euinno & "," & i_amount & "," & i_paymode & "," & i_entdate & "," & i_entdate & "," & o_ErrNo & "," & o_ErrMsg & "," & i_email)

            ' Credentials arrive encoded, and only their decoded forms are compared with the
            ' configured values.
            Dim Adminusername1 As String = encode.Decode(Adminusername)
            Dim Adminpassword1 As String = encode.Decode(Adminpassword)

            'Following code added for username credentials with config file
            Userdata = ConfigurationManager.AppSettings("username").ToString()
            ' Userdata and pass are not declared in this method, so they are state outside it,
            ' overwritten on each call of either method here.
            pass = ConfigurationManager.AppSettings("password").ToString()
            ' The configured password is not compared directly: it is first passed through
            ' TamperProofStringDecode, with the same second argument that getBankdetailsByMICR
            ' uses.
            Dim password1 As String = TamperProofStringDecode(pass, "KBCONSTR")

            ' The emptiness check runs on the encoded arguments as received, and an empty user
            ' name or password gives error 102.
            If Adminusername <> "" And Adminpassword <> "" Then
                ' The user name match ignores case through ToUpper on both sides, while the
                ' password must match exactly.
                If Adminusername1.ToUpper() = Userdata.ToUpper() And Adminpassword1 = password1 Then
                    ' Every argument, including the credentials and the o_ErrNo and o_ErrMsg
                    ' values, is decoded before the save call. The positions here must follow the
                    ' parameter order of savedata_Newpurchase_New22, since all are strings and a
                    ' swap would not be caught when compiling.
                    ds = getdata.savedata_Newpurchase_New22(encode.Decode(Adminusername), encode.Decode(Adminpassword), encode.Decode(i_id), encode.Decode(i_tab), encode.Decode(i_pan), encode.Decode(i_fund), encode.Decode(i_name), encode.Decode(i_dob), encode.Decode(i_gender), encode.Decode(i_mobile), encode.Decode(i_moh), encode.Decode(i_incometype), encode.Decode(i_income), encode.Decode(i_occupation), encode.Decode(i_pep), encode.Decode(i_anyinfo), encode.Decode(i_taxstatus), encode.Decode(i_birthcountry), encode.Decode(i_citizenship), encode.Decode(i_nri), encode.Decode(i_AddressType), encode.Decode(i_PlaceOfBirth), encode.Decode(i_NetWorth), encode.Decode(i_NetWorthDate), encode.Decode(i_TaxOtherCountry), encode.Decode(i_TPIDNo), encode.Decode(i_TaxResidentCountry), encode.Decode(i_TIDType), encode.Decode(i_ifsccode), encode.Decode(i_micrcode), encode.Decode(i_bankname), encode.Decode(i_bankacno), encode.Decode(i_bankbranchname), encode.Decode(i_accounttype), encode.Decode(i_assettype), encode.Decode(i_Schemetype), encode.Decode(i_Scheme), encode.Decode(i_plan), encode.Decode(i_minamount), encode.Decode(i_brokercode), encode.Decode(i_sbbroker), encode.Decode(i_euinno), encode.Decode(i_amount), encode.Decode(i_paymode), encode.Decode(i_entdate), encode.Decode(i_entby), encode.Decode(i_otp), encode.Decode(o_ErrNo), encode.Decode(o_ErrMsg), encode.Decode(i_trtype), encode.Decode(i_option), encode.Decode(i_euindec), encode.Decode(i_email), encode.Decode(i_NomineeWish), encode.Decode(i_NoofNom), encode.Decode(i_Nom1Name), encode.Decode(i_Nom1Percentage), encode.Decode(i_Nom1Relation), encode.Decode(i_Nom1DOB), encode.Decode(i_Nom1GuardName), encode.Decode(i_Nom1Address1), encode.Decode(i_Nom1Address2), encode.Decode(i_Nom1State), encode.Decode(i_Nom1City), encode.Decode(i_Nom1Pin), encode.Decode(i_Nom2Name), encode.Decode(i_Nom2Percentage), encode.Decode(i_Nom2Relation), encode.Decode(i_Nom2DOB), encode.Decode(i_Nom2GuardName), encode.Decode(i_Nom2Address1), encode.Decode(i_Nom2Address2), encode.Decode(i_Nom2State), encode.Decode(i_Nom2City), encode.Decode(i_Nom2Pin), encode.Decode(i_Nom3Name), encode.Decode(i_Nom3Percentage), encode.Decode(i_Nom3Relation), encode.Decode(i_Nom3DOB), encode.Decode(i_Nom3GuardName), encode.Decode(i_Nom3Address1), encode.Decode(i_Nom3Address2), encode.Decode(i_Nom3State), encode.Decode(i_Nom3City), encode.Decode(i_Nom3Pin))
                    ' With two or more tables, the first is read as a control table whose first
                    ' row holds EncryptionFlag. If that row or column is missing, the lookup
                    ' throws and the call ends in the Catch. With fewer tables the set is returned
                    ' as plain JSON without looking for a flag.
                    If ds.Tables.Count > 1 Then
                        EncryptFlag = ds.Tables(0).Rows(0).Item("EncryptionFlag").ToString()
                        ' For "Y" the JSON goes back as is and is also written through
                        ' getresponseLogData, which no other path calls.
                        If EncryptFlag = "Y" Then
                            Dim serializer As New JavaScriptSerializer
                            strJson = serializer.Serialize(ToDictionary(ds))
                            getdata.getresponseLogData("savedata_Newpurchase_New,", strJson)
                            getdata.getUpdatelogrequest(ds1.Tables(0).Rows(0).Item("KMR_Slno").ToString(), strJson)
                            Return strJson
                        ElseIf EncryptFlag = "N" Then
                            ' For "N" the caller receives the JSON passed through encode.Encode,
                            ' while the log row keeps the plain JSON.
                            Dim serializer As New JavaScriptSerializer
                            strJson = serializer.Serialize(ToDictionary(ds))
                            strjson_return = encode.Encode(strJson)
                            getdata.getUpdatelogrequest(ds1.Tables(0).Rows(0).Item("KMR_Slno").ToString(), strJson)
                            Return strjson_return
                        End If
                    Else
                        ' A single-table result, typically what the save returns without a control
                        ' table, is serialized whole, including whatever columns it has.
                        Dim serializer As New JavaScriptSerializer
                        strJson = serializer.Serialize(ToDictionary(ds))
                        getdata.getUpdatelogrequest(ds1.Tables(0).Rows(0).Item("KMR_Slno").ToString(), strJson)
                        Return strJson
                    End If
                Else

                    Dim serializer As New JavaScriptSerializer
                    ' Wrong credentials produce error 101 from GetErrorcode. It is serialized
                    ' through ToDictionary like a normal result, so the caller parses one format
                    ' either way.
                    strJson = serializer.Serialize(ToDictionary(getdata.GetErrorcode(101, "Invalid Admin Login UserName/Password")))
                    getdata.getUpdatelogrequest(ds1.Tables(0).Rows(0).Item("KMR_Slno").ToString(), strJson)
                    Return strJson
                End If
            Else
                Dim serializer As New JavaScriptSerializer
                ' Reached when either encoded credential is empty. The error text differs from the
                ' 103 message used by the MICR lookup.
                strJson = serializer.Serialize(ToDictionary(getdata.GetErrorcode(102, "The Admin  Login UserName/Password is Empty")))
                getdata.getUpdatelogrequest(ds1.Tables(0).Rows(0).Item("KMR_Slno").ToString(), strJson)
                Return strJson
            End If

        Catch ex As Exception
            Dim serializer As New JavaScriptSerializer
            ' Any exception, whether from the log insert, configuration reads, decoding, the save
            ' or the flag lookup, becomes a Code0115 response carrying the exception message.
            strJson = serializer.Serialize(ToDictionary(getdata.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' If the initial log insert failed, ds1 is still the empty DataSet created at the
            ' start, so Tables(0) throws. The log update is wrapped separately so that this second
            ' failure does not replace the response.
            Try
                getdata.getUpdatelogrequest(ds1.Tables(0).Rows(0).Item("KMR_Slno").ToString(), strJson)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return strJson
        End Try
    End Function
    ''' <summary>
    ''' Looks up bank details for a MICR code behind the same admin credential check as the purchase
    ''' save, but writes no request or response log. Empty decoded credentials give 103, a mismatch
    ''' gives 101, and any exception gives Code0115 with its message.
    ''' </summary>
    Public Function getBankdetailsByMICR(ByVal Adminusername As String, ByVal Adminpassword As String, MICR As String) As String Implements ISmartService.getBankdetailsByMICR
        Dim ds1 As DataSet
        Dim ds As DataSet
        Dim getdata As New GetData
        Dim encode As New EncodingDecoding
        ds = New DataSet
        Dim EncryptFlag As String = String.Empty
        ds1 = New DataSet
        Dim strJson As String
        Try
            ' A missing username or password setting makes ToString throw, which ends in the Catch
            ' as a Code0115 response.
            Userdata = ConfigurationManager.AppSettings("username").ToString()
            pass = ConfigurationManager.AppSettings("password").ToString()
            Dim password1 As String = TamperProofStringDecode(pass, "KBCONSTR")

            ' Both credentials are decoded before any check, so a malformed encoded value that
            ' makes Decode throw also ends in the Catch.
            Dim pass1 As String = encode.Decode(Adminpassword)
            Dim Userdata1 As String = encode.Decode(Adminusername)

            ' Here emptiness is checked after decoding, so encoded inputs that decode to empty
            ' strings are rejected with 103.
            If Userdata1 <> "" And pass1 <> "" Then
                If Userdata1.ToUpper() = Userdata.ToUpper() And pass1 = password1 Then
                    ' Only the MICR argument is passed on, decoded. The table rules match the
                    ' purchase save: more than one table means table 0, row 0 holds
                    ' EncryptionFlag.
                    ds = getdata.GetBankdetByMICR(encode.Decode(MICR))
                    If ds.Tables.Count > 1 Then
                        EncryptFlag = ds.Tables(0).Rows(0).Item("EncryptionFlag").ToString()
                        ' As in the purchase save, "Y" returns plain JSON and "N" returns it
                        ' passed through encode.Encode.
                        If EncryptFlag = "Y" Then
                            Dim serializer As New JavaScriptSerializer
                            strJson = serializer.Serialize(ToDictionary(ds))
                            Return strJson

                        ElseIf EncryptFlag = "N" Then
                            Dim serializer As New JavaScriptSerializer
                            strJson = serializer.Serialize(ToDictionary(ds))
                            Dim strjson_return As String = encode.Encode(strJson)
                            Return strjson_return
                        End If
                    Else
                        ' With one table or none, the set is serialized directly and no flag is
                        ' read.
                        Dim serializer As New JavaScriptSerializer
                        strJson = serializer.Serialize(ToDictionary(ds))
                        Return strJson
                    End If

                Else
                    Dim serializer As New JavaScriptSerializer
                    ' The credential error texts and codes match the purchase save for a mismatch
                    ' (101) but not for empty input (103 here versus 102 there).
                    strJson = serializer.Serialize(ToDictionary(getdata.GetErrorcode(101, "Invalid Admin Login UserName/Password")))
                    Return strJson

                End If


            Else
                Dim serializer As New JavaScriptSerializer
                strJson = serializer.Serialize(ToDictionary(getdata.GetErrorcode(103, "The Login UserName/Password is Empty")))
                Return strJson

            End If

        Catch ex As Exception
            Dim serializer As New JavaScriptSerializer
            strJson = serializer.Serialize(ToDictionary(getdata.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Return strJson

        End Try
    End Function
End Class
