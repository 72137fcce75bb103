' Stands in for the Windows COM object CDO.Message (CDOSYS), which the senders create late-bound
' with CreateObject("CDO.Message"). It has only the members they use: Configuration.Fields and
' Fields (Item, Update), From, To, Cc, Bcc, Subject, HTMLBody, AddAttachment and Send. Send goes
' through System.Net.Mail.SmtpClient to the server and port that the configuration fields name.
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports System.Text

Namespace CDO

    <ProgId("CDO.Message")>
    Public Class Message
        Private Const Setting As String = "http://schemas.microsoft.com/cdo/configuration/"
        Private Const Header As String = "urn:schemas:mailheader:"
        Private ReadOnly files As New List(Of KeyValuePair(Of String, Byte()))

        Public ReadOnly Property Configuration As New Configuration()
        ' Message fields; "urn:schemas:mailheader:NAME" becomes the header NAME.
        Public ReadOnly Property Fields As New Fields()
        ' A string, or (in one sender) a System.Net.Mail.MailAddress.
        Public Property From As Object
        ' Each of To, Cc and Bcc may hold several addresses separated by ";" or ",".
        Public Property [To] As String
        Public Property Cc As String
        Public Property Bcc As String
        Public Property Subject As String
        Public Property HTMLBody As String

        ' CDO reads the file when it is added, so a missing file fails here, not in Send.
        Public Sub AddAttachment(path As String)
            files.Add(New KeyValuePair(Of String, Byte())(IO.Path.GetFileName(path), File.ReadAllBytes(path)))
        End Sub

        Public Sub Send()
            Dim config As Fields = Configuration.Fields
            Dim sendUsing As String = config.Saved(Setting & "sendusing")
            If sendUsing <> "" AndAlso sendUsing <> "2" Then
                Throw New NotSupportedException("CDO.Message stand-in: sendusing " & sendUsing & " is not supported, only 2 (SMTP over the network).")
            End If
            Dim server As String = config.Saved(Setting & "smtpserver")
            If server = "" Then Throw New InvalidOperationException("CDO.Message stand-in: no smtpserver configured.")
            Dim port As String = config.Saved(Setting & "smtpserverport")

            Using mail As New MailMessage(), client As New SmtpClient(server, If(port = "", 25, Integer.Parse(port)))
                mail.From = New MailAddress(Convert.ToString(From))
                AddAddresses(mail.To, [To])
                AddAddresses(mail.CC, Cc)
                AddAddresses(mail.Bcc, Bcc)
                mail.Subject = Subject
                mail.SubjectEncoding = EncodingFor(Subject)
                mail.Body = HTMLBody
                mail.BodyEncoding = EncodingFor(HTMLBody)
                mail.IsBodyHtml = True
                For Each name As String In Fields.SavedNames
                    If name.StartsWith(Header, StringComparison.OrdinalIgnoreCase) Then
                        mail.Headers.Add(name.Substring(Header.Length), Fields.Saved(name))
                    End If
                Next
                For Each item As KeyValuePair(Of String, Byte()) In files
                    mail.Attachments.Add(New Attachment(New MemoryStream(item.Value), item.Key, MediaType(item.Key)))
                Next
                If config.Saved(Setting & "smtpauthenticate") = "1" Then
                    client.Credentials = New NetworkCredential(config.Saved(Setting & "sendusername"), config.Saved(Setting & "sendpassword"))
                End If
                Dim ssl As String = config.Saved(Setting & "smtpusessl")
                client.EnableSsl = ssl = "1" OrElse ssl.Equals("true", StringComparison.OrdinalIgnoreCase)
                client.Send(mail)
            End Using
        End Sub

        Private Shared Sub AddAddresses(list As MailAddressCollection, text As String)
            If text Is Nothing Then Return
            For Each address As String In text.Split({";"c, ","c})
                If address.Trim() <> "" Then list.Add(address.Trim())
            Next
        End Sub

        ' Plain ASCII stays readable in the message (7bit); other text goes as UTF-8.
        Private Shared Function EncodingFor(text As String) As Encoding
            If text Is Nothing OrElse text.All(Function(c) AscW(c) < 128) Then Return Encoding.ASCII
            Return Encoding.UTF8
        End Function

        ' The statement senders attach PDF files; anything else goes as plain bytes.
        Private Shared Function MediaType(fileName As String) As String
            If IO.Path.GetExtension(fileName).Equals(".pdf", StringComparison.OrdinalIgnoreCase) Then Return "application/pdf"
            Return "application/octet-stream"
        End Function
    End Class

    Public Class Configuration
        ' Configuration fields, "http://schemas.microsoft.com/cdo/configuration/...".
        Public ReadOnly Property Fields As New Fields()
    End Class

    ' Values set through Item count for Send only after Update, as in CDO.
    Public Class Fields
        Private ReadOnly pending As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly committed As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Property Item(name As String) As Object
            Get
                Dim value As Object = Nothing
                If Not pending.TryGetValue(name, value) Then committed.TryGetValue(name, value)
                Return value
            End Get
            Set(value As Object)
                pending(name) = value
            End Set
        End Property

        Public Sub Update()
            For Each pair As KeyValuePair(Of String, Object) In pending
                committed(pair.Key) = pair.Value
            Next
            pending.Clear()
        End Sub

        Friend Function Saved(name As String) As String
            Dim value As Object = Nothing
            committed.TryGetValue(name, value)
            Return Convert.ToString(value).Trim()
        End Function

        Friend ReadOnly Property SavedNames As IEnumerable(Of String)
            Get
                Return committed.Keys
            End Get
        End Property
    End Class

End Namespace
