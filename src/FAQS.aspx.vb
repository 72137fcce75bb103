Imports System.Web.Services
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography
Imports System.Text
Imports System
Public Class FAQS
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
    ''' <summary>
    ''' Decodes the same way as FAQAccordian.TamperProofStringDecode: it splits on the hyphen,
    ''' checks the TripleDES MAC of the first Base64 part against the second, and returns the first
    ''' part, or "invalid TamperProofString" on any failure.
    ''' </summary>
    Public Function TamperProofStringDecode(ByVal value As String, ByVal key As String) As String
        'Create empty strings.
        Dim hash As [String] = ""
        Dim outputString As [String] = ""
        Dim decryptText As [String] = ""
        'Create the algorithm classes.
        Dim tripleDes As New Security.Cryptography.MACTripleDES
        Dim hashMD5 As New Security.Cryptography.MD5CryptoServiceProvider
        tripleDes.Key = hashMD5.ComputeHash(Encoding.UTF8.GetBytes(key))

        Try
            'Convert the encoded tamperproofstring to relevant parts.
            outputString = Encoding.UTF8.GetString(Convert.FromBase64String(value.Split("-")(0)))
            hash = Encoding.UTF8.GetString(Convert.FromBase64String(value.Split("-")(1)))

            'Calculate the string hash
            decryptText = Encoding.UTF8.GetString(tripleDes.ComputeHash(System.Text.Encoding.UTF8.GetBytes((outputString))))

            'Compare the hashes - if fail throw invalid TamperProofString error.
            If hash <> decryptText Then
                Throw New ArgumentException("Hash value does not match")
            End If
        Catch ex As Exception
            Return "invalid TamperProofString"
        End Try
        Return outputString
    End Function
    ''' <summary>
    ''' Returns the ktrack_get_faq_questions result as a DataTable for GetQuestionData; errors reach
    ''' the caller unchanged.
    ''' </summary>
    Private Function CreatQuestionData() As DataTable
        Dim dt As New DataTable()
        Try
            Dim ds As New DataSet()
            Dim cm As New Data.SqlClient.SqlCommand
            Dim eConnStringEncrypted = System.Configuration.ConfigurationManager.AppSettings.Get("KARVYMFS").ToString
            Using con As New SqlClient.SqlConnection(TamperProofStringDecode(eConnStringEncrypted, "KBCONSTR"))
            cm.CommandType = CommandType.StoredProcedure
            cm.CommandText = "ktrack_get_faq_questions"
            cm.CommandType = CommandType.StoredProcedure
            cm.Connection = con
            cm.CommandTimeout = 1000
            Dim da As New SqlClient.SqlDataAdapter
            con.Open()
            cm.Connection = con
            cm.ExecuteNonQuery()
            da.SelectCommand = cm
            da.Fill(dt)
            Return dt
            End Using
        Catch ex As Exception
            Throw
        End Try
    End Function
    Private Function GetAnswerData(ByVal QuestionNo As Integer) As String
        Try
            Dim ds As New DataSet()
            Dim cm As New Data.SqlClient.SqlCommand
            Dim eConnStringEncrypted = System.Configuration.ConfigurationManager.AppSettings.Get("KARVYMFS").ToString
            Using con As New SqlClient.SqlConnection(TamperProofStringDecode(eConnStringEncrypted, "KBCONSTR"))
            cm.CommandType = CommandType.StoredProcedure
            cm.CommandText = "ktrack_get_faq_answers"
            cm.Parameters.Add("@qno", SqlDbType.Int).Value = QuestionNo
            cm.CommandTimeout = 1000
            Dim da As New SqlClient.SqlDataAdapter
            con.Open()
            cm.Connection = con
            cm.ExecuteNonQuery()
            da.SelectCommand = cm
            da.Fill(ds)
            ' If the procedure returns no rows, Rows(0) throws and the caller receives that
            ' exception; a DBNull answer becomes an empty string.
            Return ds.Tables(0).Rows(0).Item("answer").ToString
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' A page method that client script can call; it must be Shared, so it creates a throwaway FAQS
    ''' instance only to reach the private query.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function GetQuestionData() As String
        Dim serializer As New JavaScriptSerializer()
        Dim dtQuestions As DataTable = New FAQS().CreatQuestionData()
        Dim rows As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))()
        Dim row As Dictionary(Of String, Object) = Nothing
        ' Each row becomes a dictionary keyed by column name, so a one-row table with columns A
        ' and B serializes to a JSON array of one object with keys A and B.
        For Each dr As DataRow In dtQuestions.Rows
            row = New Dictionary(Of String, Object)()
            For Each col As DataColumn In dtQuestions.Columns
                row.Add(col.ColumnName, dr(col))
            Next
            rows.Add(row)
        Next
        Return serializer.Serialize(rows)
    End Function
    ''' <summary>
    ''' Overloads the private instance GetAnswerData by parameter type: a String argument selects
    ''' this method, and the Integer argument on the next lines selects the query.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function GetAnswerData(ByVal questionNo As String) As String
        Dim serializer As New JavaScriptSerializer()
        ' Trim followed by Convert.ToInt32 turns " 7 " into 7; non-numeric text throws
        ' FormatException, and Nothing throws NullReferenceException before any query runs.
        Dim answer As String = New FAQS().GetAnswerData(Convert.ToInt32(questionNo.Trim))
        ' Serializing a plain string gives a quoted, escaped JSON string literal rather than an
        ' object.
        Return serializer.Serialize(answer)
    End Function
End Class
