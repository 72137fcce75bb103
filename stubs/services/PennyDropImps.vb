' Stands in for the IMPS penny-drop gateway (POST /pennydrop/Transaction/post, JSON): a known account
' (App_Data/accounts.txt, by IFSCCode and creditAccountNumber) answers errorCode "000" and the holder's
' name as BeneName; an unknown one errorCode "M1".
Imports System.IO
Imports System.Web
Imports System.Text.RegularExpressions

Public Module BankAccounts
    ''' <summary>The holder of an account, or Nothing.</summary>
    Public Function Holder(ByVal ifsc As String, ByVal acno As String) As String
        For Each line As String In File.ReadAllLines(HttpRuntime.AppDomainAppPath & "App_Data/accounts.txt")
            Dim f As String() = line.Split("|"c)
            If f.Length = 3 AndAlso f(0) = UCase(ifsc) AndAlso f(1) = acno Then Return f(2)
        Next
        Return Nothing
    End Function

    ''' <summary>A string value of a flat JSON body, or "".</summary>
    Public Function JsonValue(ByVal json As String, ByVal key As String) As String
        Dim m As Match = Regex.Match(json, """" & key & """\s*:\s*""((?:[^""\\]|\\.)*)""")
        Return If(m.Success, Regex.Unescape(m.Groups(1).Value), "")
    End Function
End Module

Public Class PennyDropImps
    Implements IHttpHandler

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim body As String = New StreamReader(context.Request.InputStream).ReadToEnd()
        Dim name As String = BankAccounts.Holder(JsonValue(body, "IFSCCode"), JsonValue(body, "creditAccountNumber"))
        context.Response.ContentType = "application/json"
        If name Is Nothing Then
            context.Response.Write("{""errorDetails"":{""errorCode"":""M1"",""errorMessage"":""Invalid beneficiary account""},""BeneName"":""""}")
        Else
            context.Response.Write("{""errorDetails"":{""errorCode"":""000"",""errorMessage"":""Success""},""BeneName"":""" & name & """}")
        End If
    End Sub
End Class

