' Each function reads a connection setting from appSettings, runs one stored procedure through a
' SqlDataAdapter, and returns the filled DataSet. The first result set is renamed Dtinformation
' and, when present, the second is renamed DtData, so callers can look tables up by those names
' instead of by index. Five functions read the setting keyed 117 and GetKYCAddress reads KBOLT,
' and all pass the value through TamperProofStringDecode with the key name KBCONSTR. No state is
' shared between calls, because each builds its own connection. On any exception the function logs
' Reqno with the exception details and returns GetErrorcode's DataSet instead of throwing, so
' callers receive a DataSet either way.
Imports System.Data.SqlClient
Imports System.Configuration
Imports RKApplicationSigning

Partial Public Class GetData

    ''' <summary>
    ''' Runs a parameterless procedure, and Reqno is used only to tag the log entry and the error
    ''' message when something fails.
    ''' </summary>
    Function getbanks(ByVal Reqno As String) As DataSet
        Try


            Dim objdataset As New DataSet
            Dim sqlcon As SqlConnection
            Dim command As New SqlCommand
            Dim adptr As SqlDataAdapter
            Dim constring As String
            ' If the appSetting is missing, AppSettings returns Nothing and ToString throws, which
            ' lands in the Catch.
            constring = System.Configuration.ConfigurationManager.AppSettings("117").ToString
            ' The decoded result of the appSetting value and the KBCONSTR key name becomes the
            ' connection string.
            sqlcon = New SqlConnection(TamperProofStringDecode(constring, "KBCONSTR"))
            adptr = New SqlDataAdapter("miraedit_populategatewaybanks", sqlcon)
            adptr.SelectCommand.CommandType = CommandType.StoredProcedure
            ' CommandTimeout is in seconds, so 1000 lets the procedure run for about sixteen and a
            ' half minutes before Fill fails.
            adptr.SelectCommand.CommandTimeout = 1000
            ' Fill opens the closed connection, adds one DataTable per result set, and closes the
            ' connection again, so no explicit Open or Close is needed.
            adptr.Fill(objdataset)
            ' A procedure returning two result sets yields Dtinformation and DtData, and a third
            ' set keeps its default name Table2. If the procedure returns no result set, Tables is
            ' empty, the Else branch throws, and the caller gets the error DataSet.
            If objdataset.Tables.Count > 1 Then
                objdataset.Tables(0).TableName = "Dtinformation"
                objdataset.Tables(1).TableName = "DtData"
            Else
                objdataset.Tables(0).TableName = "Dtinformation"
            End If
            Return objdataset
        Catch ex As Exception
            Dim strRefNo As String
            strRefNo = Reqno
            ' strRefNo is a copy of Reqno, so the log entry carries the request number twice,
            ' along with the exception message, the source and the current time.
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString, "GetCities", strRefNo)
            ' The message is concatenated without a separator, so Reqno "R12" gives "R12Error
            ' occured while processing the Request".
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        End Try
    End Function

    Function getcitiesbystate(ByVal Reqno As String, ByVal state As String) As DataSet
        Try


            Dim objdataset As New DataSet
            Dim sqlcon As SqlConnection
            Dim command As New SqlCommand
            Dim sesusername, sespassword, constring As String
            Dim adptr As SqlDataAdapter


            constring = System.Configuration.ConfigurationManager.AppSettings("117").ToString
            sqlcon = New SqlConnection(TamperProofStringDecode(constring, "KBCONSTR"))
            adptr = New SqlDataAdapter("miraedit_GetCityByState", sqlcon)
            ' Binding state as a parameter keeps it out of the SQL text. Because Size is 100,
            ' longer values are cut to 100 characters on send. A Nothing state leaves the
            ' parameter without a value, SQL Server rejects the call, and control ends in the
            ' Catch.
            adptr.SelectCommand.Parameters.Add("@state", SqlDbType.VarChar, 100).Value = state
            adptr.SelectCommand.CommandType = CommandType.StoredProcedure
            adptr.SelectCommand.CommandTimeout = 1000
            adptr.Fill(objdataset)
            If objdataset.Tables.Count > 1 Then
                objdataset.Tables(0).TableName = "Dtinformation"
                objdataset.Tables(1).TableName = "DtData"
            Else
                objdataset.Tables(0).TableName = "Dtinformation"
            End If
            Return objdataset
        Catch ex As Exception
            Dim strRefNo As String
            strRefNo = Reqno
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString, "GetCities", strRefNo)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        End Try
    End Function

    ''' <summary>
    ''' Parameterless like getbanks, and it uses the same 117 connection setting.
    ''' </summary>
    Function getCountries(ByVal Reqno As String) As DataSet
        Try
            Dim objdataset As New DataSet
            Dim sqlcon As SqlConnection
            Dim command As New SqlCommand
            Dim sesusername, sespassword, constring As String
            Dim adptr As SqlDataAdapter
            constring = System.Configuration.ConfigurationManager.AppSettings("117").ToString
            sqlcon = New SqlConnection(TamperProofStringDecode(constring, "KBCONSTR"))
            adptr = New SqlDataAdapter("WB99_TALTEVIA_NEWPopulateCountryDetails", sqlcon)
            adptr.SelectCommand.CommandType = CommandType.StoredProcedure
            adptr.SelectCommand.CommandTimeout = 1000
            adptr.Fill(objdataset)
            If objdataset.Tables.Count > 1 Then
                objdataset.Tables(0).TableName = "Dtinformation"
                objdataset.Tables(1).TableName = "DtData"
            Else
                objdataset.Tables(0).TableName = "Dtinformation"
            End If
            Return objdataset
        Catch ex As Exception
            Dim strRefNo As String
            strRefNo = Reqno
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString, "GetCities", strRefNo)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        End Try
    End Function
    ''' <summary>
    ''' Same shape as getCountries, so callers read this procedure's first result set from
    ''' Dtinformation.
    ''' </summary>
    Function GetStates(ByVal Reqno As String) As DataSet
        Try


            Dim objdataset As New DataSet
            Dim sqlcon As SqlConnection
            Dim command As New SqlCommand
            Dim sesusername, sespassword, constring As String
            Dim adptr As SqlDataAdapter
            constring = System.Configuration.ConfigurationManager.AppSettings("117").ToString
            sqlcon = New SqlConnection(TamperProofStringDecode(constring, "KBCONSTR"))
            adptr = New SqlDataAdapter("miraedit_sybcity", sqlcon)
            adptr.SelectCommand.CommandType = CommandType.StoredProcedure
            adptr.SelectCommand.CommandTimeout = 1000
            adptr.Fill(objdataset)
            If objdataset.Tables.Count > 1 Then
                objdataset.Tables(0).TableName = "Dtinformation"
                objdataset.Tables(1).TableName = "DtData"
            Else
                objdataset.Tables(0).TableName = "Dtinformation"
            End If
            Return objdataset
        Catch ex As Exception
            Dim strRefNo As String
            strRefNo = Reqno
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString, "GetCities", strRefNo)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        End Try
    End Function

    Function GetNAVData(ByVal Reqno As String, ByVal fund As String, ByVal scheme As String, ByVal plan As String, ByVal trtype As String, ByVal Investorcategory As String) As DataSet
        Try

            Dim objdataset As New DataSet
            Dim sqlcon As SqlConnection
            Dim command As New SqlCommand
            Dim sesusername, sespassword, constring As String
            Dim adptr As SqlDataAdapter
            constring = System.Configuration.ConfigurationManager.AppSettings("117").ToString
            sqlcon = New SqlConnection(TamperProofStringDecode(constring, "KBCONSTR"))
            adptr = New SqlDataAdapter("WB99_TALTEVIA_NewGetAddPurMinAmount", sqlcon)
            adptr.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar, 100).Value = fund
            adptr.SelectCommand.Parameters.Add("@Scheme", SqlDbType.VarChar, 100).Value = scheme
            adptr.SelectCommand.Parameters.Add("@Plan", SqlDbType.VarChar, 100).Value = plan
            adptr.SelectCommand.Parameters.Add("@Trtype", SqlDbType.VarChar, 100).Value = trtype
            adptr.SelectCommand.Parameters.Add("@InvestorCategory", SqlDbType.VarChar, 100).Value = Investorcategory
            adptr.SelectCommand.CommandType = CommandType.StoredProcedure
            adptr.SelectCommand.CommandTimeout = 1000
            adptr.Fill(objdataset)
            ' The split between Dtinformation and DtData depends only on how many result sets the
            ' procedure returns for these filters.
            If objdataset.Tables.Count > 1 Then
                objdataset.Tables(0).TableName = "Dtinformation"
                objdataset.Tables(1).TableName = "DtData"
            Else
                objdataset.Tables(0).TableName = "Dtinformation"
            End If
            Return objdataset
        Catch ex As Exception
            Dim strRefNo As String
            strRefNo = Reqno
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString, "GetCities", strRefNo)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        End Try
    End Function

    ''' <summary>
    ''' The only function that reads the KBOLT appSetting, so its connection string can differ from
    ''' the others while still being decoded with the same KBCONSTR key.
    ''' </summary>
    Function GetKYCAddress(ByVal Reqno As String, ByVal pan As String) As DataSet
        Try


            Dim objdataset As New DataSet
            Dim sqlcon As SqlConnection
            Dim command As New SqlCommand
            Dim sesusername, sespassword, constring As String
            Dim adptr As SqlDataAdapter
            constring = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString
            sqlcon = New SqlConnection(TamperProofStringDecode(constring, "KBCONSTR"))
            adptr = New SqlDataAdapter("Ktrack_taltevia_kycAddress", sqlcon)
            ' pan is the single lookup value, and like state it is cut to 100 characters on send.
            adptr.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 100).Value = pan
            adptr.SelectCommand.CommandType = CommandType.StoredProcedure
            adptr.SelectCommand.CommandTimeout = 1000
            adptr.Fill(objdataset)
            If objdataset.Tables.Count > 1 Then
                objdataset.Tables(0).TableName = "Dtinformation"
                objdataset.Tables(1).TableName = "DtData"
            Else
                objdataset.Tables(0).TableName = "Dtinformation"
            End If
            Return objdataset
        Catch ex As Exception
            Dim strRefNo As String
            strRefNo = Reqno
            ' This function alone logs under a label other than GetCities, so its failures can be
            ' filtered apart from the others in the log.
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString, "Ktrack_GetKYCaddress", strRefNo)
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        End Try
    End Function

End Class
