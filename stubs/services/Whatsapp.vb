' Stand-in for the WhatsApp gateway (appSettings WhatsappURL = .../Whatsapp.ashx/): POST consent/manage/
' keeps a number's opt-in or opt-out, consent/ answers whether a number has opted in, message/ keeps a
' template message and answers its place in the queue. Answers are shaped as GetData reads them.
Imports System.Text.RegularExpressions
Imports System.Web

Public Class Whatsapp
    Implements IHttpHandler

    Private Shared ReadOnly OptIns As New Dictionary(Of String, Boolean)
    Private Shared ReadOnly Messages As New List(Of String)

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim body = New IO.StreamReader(context.Request.InputStream).ReadToEnd()
        Dim path = context.Request.PathInfo.Trim("/"c).ToLowerInvariant()
        Dim answer As String
        SyncLock OptIns
            If path = "consent/manage" Then
                Dim optin = Field(body, "type") = "optin"
                Dim number = Regex.Match(body, "recipient:(\d+)").Groups(1).Value
                If OptIns.ContainsKey(number) AndAlso OptIns(number) = optin Then
                    answer = Failure(If(optin, "8005", "8002"), If(optin, "Already opted in.", "Already opted out."))
                Else
                    OptIns(number) = optin
                    answer = "{""status"":""success"",""message"":""" & If(optin, "Optin successfully added.", "Optout successfully done.") & """}"
                End If
            ElseIf path = "consent" Then
                Dim number = Field(body, "phone_number")
                answer = "{""status"":""success"",""data"":{""wa_optin"":""" & (OptIns.ContainsKey(number) AndAlso OptIns(number)).ToString().ToLower() & """}}"
            ElseIf path = "message" Then
                Dim template = Field(body, "name")
                If template = "" Then
                    answer = Failure("1002", "Template name is missing.")
                Else
                    Messages.Add(Field(body, "recipient_whatsapp") & " " & template)
                    answer = "{""status"":""success"",""message"":""Message " & Messages.Count & " queued: " & Messages.Last() & """}"
                End If
            Else
                context.Response.StatusCode = 404
                answer = Failure("404", "Unknown path " & path)
            End If
        End SyncLock
        context.Response.ContentType = "application/json"
        context.Response.Write(answer)
    End Sub

    Private Shared Function Field(body As String, name As String) As String
        Return Regex.Match(body, """" & name & """:""([^""]*)""").Groups(1).Value
    End Function

    Private Shared Function Failure(code As String, message As String) As String
        Return "{""status"":""failure"",""error"":{""code"":""" & code & """,""message"":""" & message & """}}"
    End Function
End Class
