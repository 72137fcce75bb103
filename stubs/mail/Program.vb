' Stands in for the mail (SMTP) server that the senders reach through appSettings Server /
' smtpserverport (System.Net.Mail.SmtpClient and the CDO.Message stand-in). It accepts every
' message and writes it, as received, to one .eml file per message in a folder.
' Usage: Mail [port, default 2525] <mail folder> [certificate folder, default <mail folder>/tls]
' STARTTLS uses a self-signed certificate for localhost / 127.0.0.1, made once and kept as
' smtp-cert.pfx; its public part is written to smtp-cert.crt for Mono's trust store
' (cert-sync --user smtp-cert.crt), as the sender with EnableSsl = True validates it.
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Authentication
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Threading

Module Program

    Private mailFolder As String
    Private certificate As X509Certificate2
    Private counter As Integer

    Function Main(args As String()) As Integer
        ' A number is the port; the first other argument is the mail folder, the second the
        ' certificate folder (default: <mail folder>/tls).
        Dim port As Integer = 2525
        Dim folders As New List(Of String)
        For Each arg As String In args
            Dim number As Integer
            If Integer.TryParse(arg, number) Then port = number Else folders.Add(Path.GetFullPath(arg))
        Next
        If folders.Count = 0 Then
            Console.Error.WriteLine("usage: Mail [port] <mail folder> [certificate folder]")
            Return 2
        End If
        mailFolder = folders(0)
        Dim certFolder As String = If(folders.Count > 1, folders(1), Path.Combine(mailFolder, "tls"))
        Directory.CreateDirectory(mailFolder)
        Directory.CreateDirectory(certFolder)
        certificate = LoadOrCreateCertificate(certFolder)

        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & port)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim t As New Thread(Sub() Serve(client))
            t.IsBackground = True
            t.Start()
        Loop
    End Function

    ' Reuses smtp-cert.pfx if present, so the trust store needs the certificate only once.
    Private Function LoadOrCreateCertificate(folder As String) As X509Certificate2
        Dim pfxPath As String = Path.Combine(folder, "smtp-cert.pfx")
        If Not File.Exists(pfxPath) Then
            Using key As RSA = RSA.Create(2048)
                ' A subject of its own for each certificate made: cert-sync names its files by the
                ' subject's hash, so a new certificate with the old subject would lose the old
                ' one's file and end up untrusted.
                Dim subject As String = "CN=localhost, OU=mail stand-in " & Guid.NewGuid().ToString("N")
                Dim request As New CertificateRequest(subject, key, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1)
                Dim names As New SubjectAlternativeNameBuilder()
                names.AddDnsName("localhost")
                names.AddIpAddress(IPAddress.Loopback)
                names.AddDnsName("127.0.0.1") ' Mono matches the host name only against DNS names
                request.CertificateExtensions.Add(names.Build())
                request.CertificateExtensions.Add(New X509BasicConstraintsExtension(False, False, 0, False))
                ' keyCertSign: Mono's TLS (BoringSSL) takes a self-signed certificate as its own
                ' issuer only with it.
                request.CertificateExtensions.Add(New X509KeyUsageExtension(X509KeyUsageFlags.DigitalSignature Or X509KeyUsageFlags.KeyEncipherment Or X509KeyUsageFlags.KeyCertSign, False))
                request.CertificateExtensions.Add(New X509EnhancedKeyUsageExtension(New OidCollection From {New Oid("1.3.6.1.5.5.7.3.1")}, False))
                Using made As X509Certificate2 = request.CreateSelfSigned(DateTimeOffset.UtcNow.AddDays(-1), DateTimeOffset.UtcNow.AddYears(10))
                    File.WriteAllBytes(pfxPath, made.Export(X509ContentType.Pkcs12))
                End Using
            End Using
        End If
        Dim cert As X509Certificate2 = X509CertificateLoader.LoadPkcs12FromFile(pfxPath, Nothing)
        File.WriteAllText(Path.Combine(folder, "smtp-cert.crt"), cert.ExportCertificatePem() & vbLf)
        Return cert
    End Function

    ' One SMTP session. The envelope is kept until DATA ends, RSET, or a new EHLO/HELO.
    Private Sub Serve(client As TcpClient)
        Dim stream As Stream = client.GetStream()
        Dim reader As New LineReader(stream)
        Dim sender As String = Nothing
        Dim recipients As New List(Of String)
        Dim tls As Boolean = False
        Try
            Reply(stream, "220 localhost ESMTP mail stand-in ready")
            Do
                Dim raw As Byte() = reader.ReadLine()
                If raw Is Nothing Then Exit Do
                Dim line As String = Encoding.ASCII.GetString(raw)
                Dim verb As String = line.Split(" "c)(0).ToUpperInvariant()
                Dim rest As String = If(line.Length > verb.Length, line.Substring(verb.Length + 1).Trim(), "")
                Select Case verb
                    Case "EHLO"
                        sender = Nothing : recipients.Clear()
                        Dim lines As New List(Of String) From {"localhost", "AUTH LOGIN PLAIN", "8BITMIME"}
                        If Not tls Then lines.Add("STARTTLS")
                        lines.Add("OK")
                        For i As Integer = 0 To lines.Count - 1
                            Reply(stream, "250" & If(i = lines.Count - 1, " ", "-") & lines(i))
                        Next
                    Case "HELO"
                        sender = Nothing : recipients.Clear()
                        Reply(stream, "250 localhost")
                    Case "STARTTLS"
                        If tls Then
                            Reply(stream, "503 TLS already active")
                        Else
                            Reply(stream, "220 Ready to start TLS")
                            Dim ssl As New SslStream(stream, False)
                            ssl.AuthenticateAsServer(TlsOptions())
                            stream = ssl
                            reader = New LineReader(stream)
                            tls = True
                            sender = Nothing : recipients.Clear()
                        End If
                    Case "AUTH"
                        Authenticate(stream, reader, rest)
                    Case "MAIL"
                        If Not rest.ToUpperInvariant().StartsWith("FROM:") Then
                            Reply(stream, "501 Syntax: MAIL FROM:<address>")
                        Else
                            sender = AddressOf_(rest.Substring(5))
                            recipients.Clear()
                            Reply(stream, "250 OK")
                        End If
                    Case "RCPT"
                        If sender Is Nothing Then
                            Reply(stream, "503 MAIL first")
                        ElseIf Not rest.ToUpperInvariant().StartsWith("TO:") Then
                            Reply(stream, "501 Syntax: RCPT TO:<address>")
                        Else
                            recipients.Add(AddressOf_(rest.Substring(3)))
                            Reply(stream, "250 OK")
                        End If
                    Case "DATA"
                        If recipients.Count = 0 Then
                            Reply(stream, "503 RCPT first")
                        Else
                            Reply(stream, "354 End data with <CR><LF>.<CR><LF>")
                            Dim name As String = ReceiveData(reader, sender, recipients)
                            If name Is Nothing Then Exit Do
                            Reply(stream, "250 OK queued as " & name)
                            sender = Nothing : recipients.Clear()
                        End If
                    Case "RSET"
                        sender = Nothing : recipients.Clear()
                        Reply(stream, "250 OK")
                    Case "NOOP"
                        Reply(stream, "250 OK")
                    Case "QUIT"
                        Reply(stream, "221 Bye")
                        Exit Do
                    Case Else
                        Reply(stream, "502 Command not implemented")
                End Select
            Loop
        Catch ex As Exception
            Console.Error.WriteLine("connection ended: " & ex.Message)
        Finally
            stream.Dispose()
            client.Dispose()
        End Try
    End Sub

    ' Mono 6.8's SmtpClient starts TLS with SslProtocols.Default, i.e. TLS 1.0 at most. OpenSSL 3
    ' refuses TLS 1.0 at its default security level; with AllowNoEncryption .NET lowers that
    ' level and opens the CBC suites TLS 1.0 needs (a CipherSuitesPolicy alone does not).
    ' Clients still get an encrypted suite, as none of them offers a null one.
    Private Function TlsOptions() As SslServerAuthenticationOptions
#Disable Warning SYSLIB0039, SYSLIB0040
        Return New SslServerAuthenticationOptions With {
            .ServerCertificate = certificate,
            .EnabledSslProtocols = SslProtocols.Tls Or SslProtocols.Tls11 Or SslProtocols.Tls12 Or SslProtocols.Tls13,
            .EncryptionPolicy = EncryptionPolicy.AllowNoEncryption
        }
#Enable Warning SYSLIB0039, SYSLIB0040
    End Function

    ' AUTH LOGIN and AUTH PLAIN, with or without an initial response; any credentials pass.
    Private Sub Authenticate(stream As Stream, reader As LineReader, rest As String)
        Dim parts As String() = rest.Split(" "c, StringSplitOptions.RemoveEmptyEntries)
        Dim mechanism As String = If(parts.Length > 0, parts(0).ToUpperInvariant(), "")
        If mechanism = "PLAIN" Then
            If parts.Length < 2 Then
                Reply(stream, "334 ")
                If reader.ReadLine() Is Nothing Then Return
            End If
        ElseIf mechanism = "LOGIN" Then
            If parts.Length < 2 Then
                Reply(stream, "334 VXNlcm5hbWU6")
                If reader.ReadLine() Is Nothing Then Return
            End If
            Reply(stream, "334 UGFzc3dvcmQ6")
            If reader.ReadLine() Is Nothing Then Return
        Else
            Reply(stream, "504 Unrecognized authentication type")
            Return
        End If
        Reply(stream, "235 Authentication successful")
    End Sub

    ' Reads DATA up to the lone ".", undoes dot-stuffing and writes the message with the envelope
    ' on top. Returns the file name, or Nothing if the connection ended first.
    Private Function ReceiveData(reader As LineReader, sender As String, recipients As List(Of String)) As String
        Dim body As New MemoryStream()
        Do
            Dim raw As Byte() = reader.ReadLine()
            If raw Is Nothing Then Return Nothing
            If raw.Length = 1 AndAlso raw(0) = AscW("."c) Then Exit Do
            Dim start As Integer = If(raw.Length > 0 AndAlso raw(0) = AscW("."c), 1, 0)
            body.Write(raw, start, raw.Length - start)
            body.WriteByte(13) : body.WriteByte(10)
        Loop
        Dim name As String = DateTime.Now.ToString("yyyyMMdd-HHmmss-fff") & "-" & Interlocked.Increment(counter).ToString("D4") & ".eml"
        Dim temp As String = Path.Combine(mailFolder, name & ".tmp")
        Using file As FileStream = IO.File.Create(temp)
            Dim envelope As String = "X-Envelope-From: <" & sender & ">" & vbCrLf &
                                     "X-Envelope-To: " & String.Join(", ", recipients.Select(Function(r) "<" & r & ">")) & vbCrLf
            Dim head As Byte() = Encoding.UTF8.GetBytes(envelope)
            file.Write(head, 0, head.Length)
            body.WriteTo(file)
        End Using
        IO.File.Move(temp, Path.Combine(mailFolder, name))
        Console.WriteLine("received " & name & " from <" & sender & "> to " & String.Join(", ", recipients))
        Return name
    End Function

    ' "<a@b> SIZE=1" or "a@b" gives "a@b".
    Private Function AddressOf_(text As String) As String
        text = text.Trim()
        If text.StartsWith("<") Then
            Dim close As Integer = text.IndexOf(">"c)
            Return If(close > 0, text.Substring(1, close - 1), text.Substring(1))
        End If
        Return text.Split(" "c)(0)
    End Function

    Private Sub Reply(stream As Stream, text As String)
        Dim bytes As Byte() = Encoding.ASCII.GetBytes(text & vbCrLf)
        stream.Write(bytes, 0, bytes.Length)
        stream.Flush()
    End Sub

    ' Reads CRLF- (or LF-) ended lines as bytes, so 8-bit message text is kept as sent.
    Private Class LineReader
        Private ReadOnly source As Stream
        Private ReadOnly buffer(8191) As Byte
        Private position, count As Integer

        Public Sub New(source As Stream)
            Me.source = source
        End Sub

        Public Function ReadLine() As Byte()
            Dim line As New MemoryStream()
            Do
                If position = count Then
                    count = source.Read(buffer, 0, buffer.Length)
                    position = 0
                    If count = 0 Then Return Nothing
                End If
                Dim b As Byte = buffer(position)
                position += 1
                If b = 10 Then
                    Dim bytes As Byte() = line.ToArray()
                    If bytes.Length > 0 AndAlso bytes(bytes.Length - 1) = 13 Then Array.Resize(bytes, bytes.Length - 1)
                    Return bytes
                End If
                line.WriteByte(b)
            Loop
        End Function
    End Class

End Module
