Imports System.Web.UI

Public Class ITINfoLinkGeneration
    Inherits System.Web.UI.Page
    Dim ss As New SmartService
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Hidden on every request, postbacks included; the click handler runs after Load, so the
        ' label shows only on requests where the button was clicked.
        lblResult.Visible = False
    End Sub

    Protected Sub btnGenerateMail_Click(sender As Object, e As EventArgs) Handles btnGenerateMail.Click
        Dim ReturnResult = ss.SendNFOLink_ITI()
        lblResult.Visible = True
        lblResult.Text = ReturnResult
    End Sub
 
End Class
