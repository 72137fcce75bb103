Imports System.Net.Mail
Imports System.Xml.Schema
Imports System.Xml.Serialization
Imports System.Xml.XPath
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Sockets
Imports System.Net.IPAddress
Imports System.Security.Cryptography
Imports System.Web
Imports System.Web.HttpRequest
Imports System.Web.HttpResponse
Imports System.Web.Script.Serialization
Imports System.Web.Services
Imports System.Web.Script.Services
''' <summary>
''' ASP.NET page class whose Load handler is empty, so a request to it runs no logic from this
''' class; the response comes from the page markup and the base Page processing.
''' </summary>
Public Class FinproPaymentConfirm
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
