Imports System.Data.SqlClient
Imports System.Net
Imports System.Web.Script.Serialization

' Every test talks to the one running program and reads its shared log and mail folder: one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Calls the running SmartService (started by tests/run.sh) as the apps do: every value encoded
''' with the project's EncodingDecoding, the JSON string answer read back into tables of rows.
''' </summary>
Public Module ServiceClient
    Public Const BaseUrl As String = "http://127.0.0.1:8080/SmartService.svc/"
    Public Const AdminUser As String = "apiadmin"
    Public Const AdminPassword As String = "Adm1n!pass"

    ''' <summary>The admin and device keys most operations start with.</summary>
    Public Function Admin(Optional ByVal user As String = AdminUser) As String()
        Return {"Adminusername", user, "Adminpassword", AdminPassword, "IMEI", "imei-test", "OS", "ANDROID", "APKVer", "17"}
    End Function

    ''' <summary>The same keys in lower case, as some operations name them.</summary>
    Public Function AdminLower() As String()
        Return Admin().Select(Function(v, i) If(i Mod 2 = 0, v.ToLower(), v)).ToArray()
    End Function

    Public Function CallService(ByVal operation As String, ByVal ParamArray namesAndValues() As String) As Dictionary(Of String, Object)
        Dim codec As New EncodingDecoding
        Dim query As New List(Of String)
        For i As Integer = 0 To namesAndValues.Length - 2 Step 2
            query.Add(namesAndValues(i) & "=" & Uri.EscapeDataString(CStr(codec.Encode(namesAndValues(i + 1)))))
        Next
        Using client As New WebClient()
            client.Encoding = Text.Encoding.UTF8
            Dim body As String = client.DownloadString(BaseUrl & operation & "?" & String.Join("&", query))
            Dim serializer As New JavaScriptSerializer()
            Return serializer.Deserialize(Of Dictionary(Of String, Object))(serializer.Deserialize(Of String)(body))
        End Using
    End Function

    ''' <summary>A column of a row of a table in an answer, as text.</summary>
    Public Function Cell(ByVal answer As Dictionary(Of String, Object), ByVal table As String, ByVal column As String, Optional ByVal row As Integer = 0) As String
        Return answer(table)(row)(column).ToString()
    End Function

    ''' <summary>The messages the SMTP stand-in received since the program started.</summary>
    Public Function MailReceived() As String()
        Dim folder As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "run", "mail")
        Return IO.Directory.GetFiles(folder, "*.eml").OrderBy(Function(f) f).Select(Function(f) IO.File.ReadAllText(f)).ToArray()
    End Function

    ''' <summary>Rows of the SQL Server stand-in, read with a plain query.</summary>
    Public Function StandInRows(ByVal sql As String) As DataTable
        Dim table As New DataTable
        Using da As New SqlDataAdapter(sql, "Data Source=127.0.0.1,14330;Initial Catalog=KBOLT;User ID=tests;Password=tests;Pooling=false")
            da.Fill(table)
        End Using
        Return table
    End Function

    ''' <summary>A received message with its base64 and quoted-printable parts decoded.</summary>
    Public Function MailText(ByVal message As String) As String
        message = Text.RegularExpressions.Regex.Replace(message, "(?<=Content-Transfer-Encoding: base64\r?\n(?:[^\r\n]+\r?\n)*\r?\n)[A-Za-z0-9+/=\r\n]+",
            Function(m) Text.Encoding.UTF8.GetString(Convert.FromBase64String(m.Value)))
        Return Text.RegularExpressions.Regex.Replace(message, "(?<=Content-Transfer-Encoding: quoted-printable\r?\n(?:[^\r\n]+\r?\n)*\r?\n)(?s:.*?)(?=\r?\n--|$)",
            Function(m) Text.RegularExpressions.Regex.Replace(m.Value.Replace("=" & vbCrLf, ""), "=([0-9A-F]{2})", Function(c) ChrW(Convert.ToInt32(c.Groups(1).Value, 16))))
    End Function

    ''' <summary>The text a PDF shows: the strings of its deflated content streams.</summary>
    Public Function PdfText(ByVal path As String) As String
        Dim latin1 As Text.Encoding = Text.Encoding.GetEncoding(28591)
        Dim shown As New Text.StringBuilder
        For Each stream As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(latin1.GetString(IO.File.ReadAllBytes(path)), "stream\r?\n(.*?)endstream", Text.RegularExpressions.RegexOptions.Singleline)
            Dim bytes As Byte() = latin1.GetBytes(stream.Groups(1).Value)
            Using reader As New IO.StreamReader(New IO.Compression.DeflateStream(New IO.MemoryStream(bytes, 2, bytes.Length - 2), IO.Compression.CompressionMode.Decompress), latin1)
                For Each s As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(reader.ReadToEnd(), "\((.*?)\)\s*Tj")
                    shown.AppendLine(s.Groups(1).Value)
                Next
            End Using
        Next
        Return shown.ToString()
    End Function

    ''' <summary>The DataSet an older operation answers (plain values, no admin keys).</summary>
    Public Function CallDataSet(ByVal operation As String, ByVal ParamArray namesAndValues() As String) As DataSet
        Dim ds As New DataSet
        ds.ReadXml(New IO.StringReader(CallPlain(operation, False, namesAndValues)))
        Return ds
    End Function

    ''' <summary>Calls an operation that answers a plain string (or a DataSet as XML), with its values
    ''' encoded or as they are.</summary>
    Public Function CallPlain(ByVal operation As String, ByVal encode As Boolean, ByVal ParamArray namesAndValues() As String) As String
        Dim codec As New EncodingDecoding
        Return CStr(CallServiceAsIs(operation, namesAndValues.Select(Function(v, i) If(encode AndAlso i Mod 2 = 1, CStr(codec.Encode(v)), v)).ToArray()))
    End Function

    ''' <summary>A call whose values go as they are (operations that read some values undecoded); the
    ''' answer's JSON value (a string, True/False or Nothing).</summary>
    Public Function CallServiceAsIs(ByVal operation As String, ByVal ParamArray namesAndValues() As String) As Object
        Dim query As New List(Of String)
        For i As Integer = 0 To namesAndValues.Length - 2 Step 2
            query.Add(namesAndValues(i) & "=" & Uri.EscapeDataString(namesAndValues(i + 1)))
        Next
        Using client As New WebClient()
            client.Encoding = Text.Encoding.UTF8
            Dim body As String = client.DownloadString(BaseUrl & operation & "?" & String.Join("&", query))
            Return If(body = "null", Nothing, New JavaScriptSerializer().DeserializeObject(body))   ' Mono's serializer refuses a bare null
        End Using
    End Function
End Module
