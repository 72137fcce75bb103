Imports System.Web.Services
Imports System.Web.Script.Services

Public Class VersionUpdate
    Inherits System.Web.UI.Page
    Dim pageVersion As String
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' A shared page method that client script can call without a page instance, with session state
    ''' available; it returns whatever GetData.VersionUpdate returns for the given version.
    ''' </summary>
    <ScriptMethod()>
    <WebMethod(EnableSession:=True)>
    Public Shared Function Version_Update(ByVal version As String) As String
        Dim objGetData = New GetData
        Return objGetData.VersionUpdate(version)
    End Function
End Class
