' Stand-in for SQL Server, used on machines that have none: its TDS 7.x side. One TdsSession per
' client connection answers PRELOGIN (no encryption), LOGIN7 (any login), SQL batches, RPC calls of a
' stored procedure or sp_executesql, and ATTENTION, with the tokens SqlClient reads.
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Numerics
Imports System.Text
Imports System.Text.RegularExpressions

Public Class TdsSession
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}  ' SQL_Latin1_General_CP1_CI_AS
    Private Shared ReadOnly Day0 As New DateTime(1900, 1, 1)
    Private ReadOnly client As TcpClient, net As NetworkStream, spid As Integer
    Private ReadOnly o As New MemoryStream          ' tokens of the answer being built
    Private packetSize As Integer = 4096
    Private database As String = "master"           ' the Initial Catalog of the login

    Private Class Param
        Public Name As String, Output As Boolean, Value As Object
    End Class

    Private Class Kind                               ' how a column or return value is sent
        Public Code As Char, Scale As Integer, Max As Boolean
    End Class

    Sub New(c As TcpClient, id As Integer)
        client = c : net = c.GetStream() : spid = id
    End Sub

    Private Sub Log(text As String)
        Console.WriteLine($"[{spid}] {text}")
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type, status As Integer
                Dim msg = ReadMessage(type, status)
                If msg Is Nothing Then Exit Do
                Select Case type
                    Case 18 : Prelogin()
                    Case 16 : Login(msg)
                    Case 1, 3
                        If (status And &H18) <> 0 Then EnvChange(18, {}, {})  ' reset-connection ack
                        Try
                            If type = 1 Then Batch(msg) Else Rpc(msg)
                        Catch ex As Exception                            ' a request it cannot read
                            Log("error: " & ex.Message)
                            ErrorToken(50000, ex.Message, "") : Done(&HFD, 2, 0, 0)
                        End Try
                    Case 6                                               ' ATTENTION: acknowledge
                        Log("attention")
                        Done(&HFD, &H20, 0, 0)
                    Case Else
                        ErrorToken(50000, $"TDS message type {type} is not supported", "") : Done(&HFD, 2, 0, 0)
                End Select
                Flush()
            Loop
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException
        Catch ex As Exception
            Log("connection failed: " & ex.ToString())
        Finally
            client.Close()
        End Try
    End Sub

    ' ---- packets ----

    Private Function ReadMessage(ByRef type As Integer, ByRef status As Integer) As Byte()
        Dim body As New MemoryStream
        Do
            Dim h = ReadExact(8)
            If h Is Nothing Then Return Nothing
            If body.Length = 0 Then type = h(0) : status = h(1)
            Dim data = ReadExact(h(2) * 256 + h(3) - 8)
            If data Is Nothing Then Return Nothing
            body.Write(data, 0, data.Length)
            If (h(1) And 1) <> 0 Then Return body.ToArray()
        Loop
    End Function

    Private Function ReadExact(n As Integer) As Byte()
        Dim b(n - 1) As Byte, got = 0
        While got < n
            Dim k = net.Read(b, got, n - got)
            If k <= 0 Then Return Nothing
            got += k
        End While
        Return b
    End Function

    Private Sub Flush()
        Dim data = o.ToArray(), pos = 0, id = 1
        o.SetLength(0)
        Do
            Dim n = Math.Min(packetSize - 8, data.Length - pos)
            Dim packet(n + 7) As Byte
            packet(0) = 4
            packet(1) = If(pos + n >= data.Length, 1, 0)
            packet(2) = (n + 8) >> 8 : packet(3) = (n + 8) And 255
            packet(4) = spid >> 8 : packet(5) = spid And 255 : packet(6) = id And 255
            Array.Copy(data, pos, packet, 8, n)
            net.Write(packet, 0, packet.Length)
            pos += n : id += 1
        Loop While pos < data.Length
    End Sub

    ' ---- token writers ----

    Private Sub B(ParamArray v As Byte())
        o.Write(v, 0, v.Length)
    End Sub
    Private Sub U16(v As Integer)
        B(v And 255, (v >> 8) And 255)
    End Sub
    Private Sub I32(v As Integer)
        B(BitConverter.GetBytes(v))
    End Sub
    Private Sub I64(v As Long)
        B(BitConverter.GetBytes(v))
    End Sub
    Private Sub BVar(s As String)
        B(s.Length) : B(Encoding.Unicode.GetBytes(s))
    End Sub

    Private Sub EnvChange(type As Integer, newValue As String, oldValue As String)
        B(&HE3) : U16(3 + 2 * (newValue.Length + oldValue.Length)) : B(type) : BVar(newValue) : BVar(oldValue)
    End Sub
    Private Sub EnvChange(type As Integer, newValue As Byte(), oldValue As Byte())
        B(&HE3) : U16(3 + newValue.Length + oldValue.Length) : B(type, newValue.Length) : B(newValue)
        B(oldValue.Length) : B(oldValue)
    End Sub

    Private Sub Done(token As Integer, status As Integer, curCmd As Integer, count As Long)
        B(token) : U16(status) : U16(curCmd) : I64(count)
    End Sub

    Private Sub ErrorToken(number As Integer, message As String, proc As String)
        Const server = "127.0.0.1"
        If message.Length > 2000 Then message = message.Substring(0, 2000)
        B(&HAA) : U16(17 + 2 * (message.Length + server.Length + proc.Length))
        I32(number) : B(1, 16) : U16(message.Length) : B(Encoding.Unicode.GetBytes(message))
        BVar(server) : BVar(proc) : I32(1)
    End Sub

    ' ---- PRELOGIN, LOGIN7 ----

    Private Sub Prelogin()
        ' VERSION 15.0.2000, ENCRYPTION 2 (not supported), INSTOPT 0 (instance ok), MARS 0 (off)
        B(0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF,
          15, 0, 7, &HD0, 0, 0, 2, 0, 0)
    End Sub

    Private Sub Login(m As Byte())
        Dim version = BitConverter.GetBytes(BitConverter.ToUInt32(m, 4)).Reverse().ToArray()
        packetSize = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(m, 8)))
        Dim field = Function(at As Integer) Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, at), 2 * BitConverter.ToUInt16(m, at + 2))
        database = field(68)
        If database = "" Then database = "master"
        Log($"login user={field(40)} database={database} packet size={packetSize}")
        EnvChange(1, database, "master")
        EnvChange(7, Collation, {})
        EnvChange(2, "us_english", "")
        Const program = "SQL Server stand-in"
        B(&HAD) : U16(10 + 2 * program.Length) : B(1) : B(version) : BVar(program) : B(15, 0, 7, &HD0)
        EnvChange(4, packetSize.ToString(), "4096")
        Done(&HFD, 0, 0, 0)
    End Sub

    ' ---- SQL batch ----

    Private Sub Batch(m As Byte())
        Dim skip = BitConverter.ToInt32(m, 0)                                  ' ALL_HEADERS
        Dim sql = Encoding.Unicode.GetString(m, skip, m.Length - skip)
        Log("batch: " & Clip(sql, 300))
        Try
            For Each rs In RunSql(sql, New Dictionary(Of String, Object))
                WriteSet(rs, &HFD)
            Next
            Done(&HFD, 0, 0, 0)
        Catch ex As Exception
            Log("error: " & ex.Message)
            ErrorToken(50000, ex.Message, "") : Done(&HFD, 2, 0, 0)
        End Try
    End Sub

    ' ---- RPC ----

    Private Sub Rpc(m As Byte())
        Dim r As New Reader(m) With {.Pos = BitConverter.ToInt32(m, 0)}     ' past ALL_HEADERS
        While r.Pos < m.Length
            Dim nameLength = r.U16()
            Dim name = If(nameLength = &HFFFF, If(r.U16() = 10, "sp_executesql", "(well-known procedure)"), r.Str(nameLength))
            r.U16()                                                              ' option flags
            Dim ps As New List(Of Param)
            While r.Pos < m.Length AndAlso m(r.Pos) < &H80
                Dim p As New Param With {.Name = r.Str(r.U8()).TrimEnd()}   ' SQL Server ignores trailing blanks in a name
                p.Output = (r.U8() And 1) <> 0
                p.Value = ReadValue(r)
                If Not p.Name.StartsWith("@") AndAlso p.Name <> "" Then p.Name = "@" & p.Name
                ps.Add(p)
            End While
            If r.Pos < m.Length Then r.Pos += 1                                 ' batch separator
            RunProc(name, ps, r.Pos >= m.Length)
        End While
    End Sub

    Private Sub RunProc(name As String, ps As List(Of Param), last As Boolean)
        Dim more = If(last, 0, 1)
        Log($"rpc {name}(" & String.Join(", ", ps.Select(Function(p) $"{p.Name}={Show(p.Value)}{If(p.Output, " out", "")}")) & ")")
        Dim args As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Dim sql As String
        Select Case ProcKey(name).ToLowerInvariant()
            Case "sp_executesql"                  ' @stmt, @params, then the statement's own parameters
                sql = If(ps.Count > 0, AsText(ps(0).Value), "")
                For Each p In ps.Skip(2) : args(p.Name) = p.Value : Next
                ' "[EXEC] Name @p = @v, ..." calls procedure Name: its block runs with @p bound to @v;
                ' "SELECT dbo.Name (@p)" calls the scalar function Name: its block runs with @p.
                Dim m = Regex.Match(sql, "^\s*(?:exec(?:ute)?\s+|select\s+)?([\w.\[\]]+)\s*\(?((?:\s*,?\s*@\w+(?:\s*=\s*@\w+)?)*)\s*\)?\s*;?\s*$", RegexOptions.IgnoreCase)
                If m.Success AndAlso FindProc(m.Groups(1).Value) IsNot Nothing Then
                    sql = FindProc(m.Groups(1).Value)
                    For Each a As Match In Regex.Matches(m.Groups(2).Value, "(@\w+)\s*=\s*(@\w+)")
                        args(a.Groups(1).Value) = If(args.ContainsKey(a.Groups(2).Value), args(a.Groups(2).Value), Nothing)
                    Next
                End If
            Case "sp_reset_connection"
                sql = ""
            Case Else
                For Each p In ps : args(p.Name) = p.Value : Next
                sql = FindProc(name)
        End Select
        If sql Is Nothing Then
            Log($"error: no procedure {name}")
            ErrorToken(2812, $"Could not find stored procedure '{name}'.", "") : Done(&HFE, 2 Or more, 0, 0)
            Return
        End If
        Dim sets As List(Of ResultSet)
        Try
            sets = RunBlock(sql, args, database)
        Catch ex As Exception
            Log("error: " & ex.Message)
            ErrorToken(50000, ex.Message, ProcKey(name)) : Done(&HFE, 2 Or more, 0, 0)
            Return
        End Try
        Dim outs As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        For Each rs In sets
            If Not rs.Names.All(Function(n) n.StartsWith("@")) Then
                WriteSet(rs, &HFF)
            ElseIf rs.Rows.Count > 0 Then
                For i = 0 To rs.Names.Count - 1 : outs(rs.Names(i)) = rs.Rows(0)(i) : Next
            End If
        Next
        Dim status As Object = 0L
        outs.TryGetValue("@RETURN_VALUE", status)
        B(&H79) : I32(If(TypeOf status Is Long, CInt(status), 0))            ' RETURNSTATUS
        For i = 0 To ps.Count - 1
            If Not ps(i).Output Then Continue For
            Dim v As Object = Nothing
            If Not outs.TryGetValue(ps(i).Name, v) Then v = ps(i).Value
            Dim k = KindOf({v}, "")
            B(&HAC) : U16(i) : BVar(ps(i).Name) : B(1) : I32(0) : U16(0) : TypeInfo(k) : Value(k, v)  ' RETURNVALUE
        Next
        Done(&HFE, more, &HE0, 0)
    End Sub

    ' Reads one parameter's TYPE_INFO and value; gives Long, Double, String, Byte() or DBNull.
    Private Function ReadValue(r As Reader) As Object
        Dim t = r.U8()
        Select Case t
            Case &H1F : Return DBNull.Value                                     ' NULLTYPE
            Case &H30, &H32 : Return Fixed(t, r.Bytes(1))                       ' INT1, BIT
            Case &H34 : Return Fixed(t, r.Bytes(2))                             ' INT2
            Case &H38, &H3A, &H3B, &H7A : Return Fixed(t, r.Bytes(4))           ' INT4, SMALLDATETIME, REAL, SMALLMONEY
            Case &H3C, &H3D, &H3E, &H7F : Return Fixed(t, r.Bytes(8))           ' MONEY, DATETIME, FLOAT, BIGINT
            Case &H24, &H26, &H68, &H6D, &H6E, &H6F, &H25, &H27, &H2D, &H2F     ' GUID, INTN, BITN, FLTN, MONEYN, DATETIMN, old var types
                r.U8()
                Dim n = r.U8()
                If n = 0 AndAlso t <> &H25 AndAlso t <> &H27 AndAlso t <> &H2D AndAlso t <> &H2F Then Return DBNull.Value
                Return Fixed(t, r.Bytes(n))
            Case &H37, &H3F, &H6A, &H6C                                         ' DECIMAL(N), NUMERIC(N)
                r.U8() : r.U8()
                Dim scale = r.U8(), n = r.U8()
                If n = 0 Then Return DBNull.Value
                Dim sign = r.U8()
                Dim v = CDbl(New BigInteger(r.Bytes(n - 1).Concat({CByte(0)}).ToArray())) / Math.Pow(10, scale)
                Return If(sign = 0, -v, v)
            Case &H28                                                           ' DATE
                If r.U8() = 0 Then Return DBNull.Value
                Return DateText(New DateTime(1, 1, 1).AddDays(ULong24(r.Bytes(3), 0)))
            Case &H29, &H2A, &H2B                                               ' TIME, DATETIME2, DATETIMEOFFSET
                Dim scale = r.U8(), n = r.U8()
                If n = 0 Then Return DBNull.Value
                Dim b = r.Bytes(n), tl = If(scale <= 2, 3, If(scale <= 4, 4, 5))
                Dim units As Long = 0
                For i = tl - 1 To 0 Step -1 : units = units * 256 + b(i) : Next
                Dim time = TimeSpan.FromTicks(units * CLng(Math.Pow(10, 7 - scale)))
                If t = &H29 Then Return time.ToString("hh\:mm\:ss", Inv)
                Dim dt = New DateTime(1, 1, 1).AddDays(ULong24(b, tl)).Add(time)
                If t = &H2B Then dt = dt.AddMinutes(BitConverter.ToInt16(b, tl + 3))
                Return DateText(dt)
            Case &HA5, &HAD, &HA7, &HAF, &HE7, &HEF                             ' (N)VAR/CHAR, VAR/BINARY
                Dim max = r.U16()
                If t = &HA7 OrElse t = &HAF OrElse t = &HE7 OrElse t = &HEF Then r.Bytes(5)
                Return Chars(t, If(max = &HFFFF, r.Plp(), r.Var16()))
            Case &H22, &H23, &H63                                               ' IMAGE, TEXT, NTEXT
                r.I32()
                If t <> &H22 Then r.Bytes(5)
                Dim n = r.I32()
                Return Chars(t, If(n = -1, Nothing, r.Bytes(n)))
            Case &HF1                                                           ' XML
                If r.U8() = 1 Then r.Str(r.U8()) : r.Str(r.U8()) : r.Str(r.U16())
                Dim v = Chars(&HE7, r.Plp())
                Return If(TypeOf v Is String, CStr(v).TrimStart(ChrW(&HFEFF)), v)
            Case Else
                Throw New NotSupportedException($"parameter type 0x{t:X2} is not supported here")
        End Select
    End Function

    Private Shared Function Fixed(t As Integer, b As Byte()) As Object
        Select Case t
            Case &H30, &H34, &H38, &H7F, &H26                                   ' integers
                Select Case b.Length
                    Case 1 : Return CLng(b(0))
                    Case 2 : Return CLng(BitConverter.ToInt16(b, 0))
                    Case 4 : Return CLng(BitConverter.ToInt32(b, 0))
                    Case Else : Return BitConverter.ToInt64(b, 0)
                End Select
            Case &H32, &H68 : Return CLng(If(b(0) = 0, 0, 1))
            Case &H3B, &H3E, &H6D : Return If(b.Length = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
            Case &H3C, &H7A, &H6E                                               ' money: 1/10000 units
                If b.Length = 4 Then Return BitConverter.ToInt32(b, 0) / 10000.0
                Return (CLng(BitConverter.ToInt32(b, 0)) << 32 Or BitConverter.ToUInt32(b, 4)) / 10000.0
            Case &H3A, &H3D, &H6F                                               ' datetime, smalldatetime
                If b.Length = 4 Then Return DateText(Day0.AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2)))
                Return DateText(Day0.AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(BitConverter.ToInt32(b, 4) * 10.0 / 3))
            Case &H24 : Return New Guid(b).ToString().ToUpperInvariant()
            Case Else : Return Chars(t, b)
        End Select
    End Function

    ' Byte types stay Byte(); VARCHAR/CHAR/TEXT are code page 1252, the others UTF-16.
    Private Shared Function Chars(t As Integer, b As Byte()) As Object
        If b Is Nothing Then Return DBNull.Value
        Select Case t
            Case &HA5, &HAD, &H22, &H25, &H2D : Return b
            Case &HA7, &HAF, &H23, &H27, &H2F : Return Encoding.GetEncoding(1252).GetString(b)
            Case Else : Return Encoding.Unicode.GetString(b)
        End Select
    End Function

    Private Shared Function ULong24(b As Byte(), at As Integer) As Integer
        Return CInt(b(at)) Or CInt(b(at + 1)) << 8 Or CInt(b(at + 2)) << 16
    End Function

    Private Shared Function DateText(d As DateTime) As String
        Return d.ToString("yyyy-MM-dd HH:mm:ss", Inv)
    End Function

    ' ---- result sets ----

    ' Declared DATE/TIME, BIT, DECIMAL/NUMERIC/MONEY columns go as datetime, bit, decimal when their
    ' values fit; else all integers: bigint; all numbers: float; all blobs: varbinary; the rest nvarchar.
    Private Shared Function KindOf(values As IEnumerable(Of Object), hint As String) As Kind
        Dim vals = values.Where(Function(v) v IsNot Nothing AndAlso Not IsDBNull(v)).ToList()
        hint = If(hint, "").ToUpperInvariant()
        Dim d As DateTime, n As Decimal
        If hint.Contains("DATE") OrElse hint.Contains("TIME") Then
            If vals.All(Function(v) TypeOf v Is String AndAlso DateTime.TryParse(CStr(v), Inv, DateTimeStyles.None, d)) Then Return New Kind With {.Code = "D"c}
        ElseIf hint = "BIT" OrElse hint.StartsWith("BOOL") Then
            If vals.All(Function(v) TypeOf v Is Long) Then Return New Kind With {.Code = "B"c}
        ElseIf hint.StartsWith("DEC") OrElse hint.StartsWith("NUMERIC") OrElse hint.Contains("MONEY") Then
            If vals.All(Function(v) Decimal.TryParse(AsText(v), NumberStyles.Float, Inv, n)) Then
                Dim scale = If(hint.Contains("MONEY"), 4, vals.Select(Function(v) (Decimal.GetBits(Decimal.Parse(AsText(v), NumberStyles.Float, Inv))(3) >> 16) And 255).DefaultIfEmpty(0).Max())
                Return New Kind With {.Code = "M"c, .Scale = Math.Min(scale, 10)}
            End If
        End If
        If vals.Count > 0 AndAlso vals.All(Function(v) TypeOf v Is Long) Then Return New Kind With {.Code = "I"c}
        If vals.Count > 0 AndAlso vals.All(Function(v) TypeOf v Is Long OrElse TypeOf v Is Double) Then Return New Kind With {.Code = "F"c}
        If vals.Count > 0 AndAlso vals.All(Function(v) TypeOf v Is Byte()) Then Return New Kind With {.Code = "X"c, .Max = vals.Any(Function(v) CType(v, Byte()).Length > 8000)}
        Return New Kind With {.Code = "S"c, .Max = vals.Any(Function(v) AsText(v).Length > 4000)}
    End Function

    Private Sub WriteSet(rs As ResultSet, doneToken As Integer)
        Dim kinds = Enumerable.Range(0, rs.Names.Count).Select(Function(i) KindOf(rs.Rows.Select(Function(row) row(i)), rs.Hints(i))).ToArray()
        B(&H81) : U16(kinds.Length)                                            ' COLMETADATA
        For i = 0 To kinds.Length - 1
            I32(0) : U16(1) : TypeInfo(kinds(i)) : BVar(Clip(rs.Names(i), 128))
        Next
        For Each row In rs.Rows
            B(&HD1)                                                             ' ROW
            For i = 0 To kinds.Length - 1 : Value(kinds(i), row(i)) : Next
        Next
        Done(doneToken, &H11, &HC1, rs.Rows.Count)                              ' MORE | COUNT, SELECT
    End Sub

    Private Sub TypeInfo(k As Kind)
        Select Case k.Code
            Case "I"c : B(&H26, 8)
            Case "F"c : B(&H6D, 8)
            Case "B"c : B(&H68, 1)
            Case "D"c : B(&H6F, 8)
            Case "M"c : B(&H6A, 17, 38, k.Scale)
            Case "X"c : B(&HA5) : U16(If(k.Max, &HFFFF, 8000))
            Case Else : B(&HE7) : U16(If(k.Max, &HFFFF, 8000)) : B(Collation)
        End Select
    End Sub

    Private Sub Value(k As Kind, v As Object)
        Dim isNull = v Is Nothing OrElse IsDBNull(v)
        If isNull AndAlso k.Code <> "X"c AndAlso k.Code <> "S"c Then B(0) : Return
        Select Case k.Code
            Case "I"c : B(8) : I64(CLng(v))
            Case "F"c : B(8) : B(BitConverter.GetBytes(CDbl(v)))
            Case "B"c : B(1, If(CLng(v) = 0, 0, 1))
            Case "D"c
                Dim d = DateTime.Parse(CStr(v), Inv)
                B(8) : I32((d.Date - Day0).Days) : I32(Math.Min(25919999, CInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))))
            Case "M"c
                Dim n = New BigInteger(Decimal.Round(Decimal.Parse(AsText(v), NumberStyles.Float, Inv) * CDec(Math.Pow(10, k.Scale))))
                Dim mag(15) As Byte, raw = BigInteger.Abs(n).ToByteArray()
                Array.Copy(raw, mag, Math.Min(16, raw.Length))
                B(17, If(n.Sign < 0, 0, 1)) : B(mag)
            Case "X"c : Var(If(isNull, Nothing, CType(v, Byte())), k.Max)
            Case Else : Var(If(isNull, Nothing, Encoding.Unicode.GetBytes(AsText(v))), k.Max)
        End Select
    End Sub

    Private Sub Var(data As Byte(), max As Boolean)
        If Not max Then
            If data Is Nothing Then U16(&HFFFF) Else U16(data.Length) : B(data)
        ElseIf data Is Nothing Then
            I64(-1)                                                             ' PLP NULL
        Else
            I64(data.Length)
            If data.Length > 0 Then I32(data.Length) : B(data)
            I32(0)
        End If
    End Sub

    Private Shared Function AsText(v As Object) As String
        If TypeOf v Is Double Then Return CDbl(v).ToString("R", Inv)
        If TypeOf v Is Byte() Then Return "0x" & Convert.ToHexString(CType(v, Byte()))
        Return Convert.ToString(v, Inv)
    End Function

    Private Shared Function Clip(s As String, n As Integer) As String
        s = s.Replace(vbCr, " ").Replace(vbLf, " ")
        Return If(s.Length > n, s.Substring(0, n), s)
    End Function

    Private Shared Function Show(v As Object) As String
        Return If(IsDBNull(v), "NULL", If(TypeOf v Is String, "'" & Clip(CStr(v), 100) & "'", Clip(AsText(v), 100)))
    End Function
End Class

' Reads the little-endian values of a TDS message.
Public Class Reader
    Private ReadOnly data As Byte()
    Public Pos As Integer
    Sub New(d As Byte())
        data = d
    End Sub
    Function U8() As Integer
        Pos += 1 : Return data(Pos - 1)
    End Function
    Function U16() As Integer
        Pos += 2 : Return BitConverter.ToUInt16(data, Pos - 2)
    End Function
    Function I32() As Integer
        Pos += 4 : Return BitConverter.ToInt32(data, Pos - 4)
    End Function
    Function Bytes(n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Array.Copy(data, Pos, b, 0, n)
        Pos += n : Return b
    End Function
    Function Str(chars As Integer) As String
        Return Encoding.Unicode.GetString(Bytes(2 * chars))
    End Function
    Function Var16() As Byte()                                                 ' USHORTLEN value, FFFF = NULL
        Dim n = U16()
        Return If(n = &HFFFF, Nothing, Bytes(n))
    End Function
    Function Plp() As Byte()                                                   ' PLP value: chunks to a 0 chunk
        Dim total = BitConverter.ToUInt64(data, Pos)
        Pos += 8
        If total = ULong.MaxValue Then Return Nothing
        Dim body As New MemoryStream
        Do
            Dim n = I32()
            If n = 0 Then Return body.ToArray()
            body.Write(Bytes(n), 0, n)
        Loop
    End Function
End Class
