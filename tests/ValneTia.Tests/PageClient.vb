Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>
''' Drives the Web Forms pages of the running program as a browser does: one session (cookies kept
''' across requests and redirects), a GET, then the postback the page expects with its hidden fields.
''' </summary>
Public Class PageClient
    Public Const SiteUrl As String = "http://127.0.0.1:8080/"
    Private ReadOnly cookies As New CookieContainer()

    ''' <summary>The page last answered and the address it came from (after redirects).</summary>
    Public Property Html As String
    Public Property Url As String

    Public Function Open(ByVal path As String) As String
        Return Send(If(path.StartsWith("http"), path, SiteUrl & path), Nothing)
    End Function

    ''' <summary>Posts the form of the page last opened: its hidden and filled fields, changed by
    ''' <paramref name="fields"/> (name, value, name, value ...), to the form's action.</summary>
    Public Function PostBack(ByVal ParamArray fields() As String) As String
        Dim values As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input[^>]*>", RegexOptions.IgnoreCase)
            Dim name = Attribute(m.Value, "name"), type = If(Attribute(m.Value, "type"), "text").ToLower()
            If name IsNot Nothing AndAlso type <> "submit" AndAlso type <> "button" AndAlso type <> "image" AndAlso
               ((type <> "checkbox" AndAlso type <> "radio") OrElse m.Value.ToLower().Contains("checked")) Then
                values(name) = WebUtility.HtmlDecode(If(Attribute(m.Value, "value"), ""))
            End If
        Next
        For i = 0 To fields.Length - 2 Step 2
            values(fields(i)) = fields(i + 1)
        Next
        Dim action = WebUtility.HtmlDecode(If(Attribute(Regex.Match(Html, "<form[^>]*>", RegexOptions.IgnoreCase).Value, "action"), ""))
        Return Send(New Uri(New Uri(Url), action).ToString(), String.Join("&", values.Select(Function(kv) WebUtility.UrlEncode(kv.Key) & "=" & WebUtility.UrlEncode(kv.Value))))
    End Function

    Public Shared Function Attribute(ByVal tag As String, ByVal name As String) As String
        Dim m = Regex.Match(tag, "\b" & name & "\s*=\s*(""([^""]*)""|'([^']*)')", RegexOptions.IgnoreCase)
        Return If(m.Success, m.Groups(2).Value & m.Groups(3).Value, Nothing)
    End Function

    Private Function Send(ByVal address As String, ByVal body As String) As String
        Dim request = DirectCast(WebRequest.Create(address), HttpWebRequest)
        request.CookieContainer = cookies
        If body IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            Using w As New IO.StreamWriter(request.GetRequestStream())
                w.Write(body)
            End Using
        End If
        Dim response As HttpWebResponse
        Try
            response = DirectCast(request.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            response = DirectCast(ex.Response, HttpWebResponse)
        End Try
        Using reader As New IO.StreamReader(response.GetResponseStream())
            Url = response.ResponseUri.ToString()
            Html = reader.ReadToEnd()
        End Using
        response.Close()
        Return Html
    End Function
End Class
