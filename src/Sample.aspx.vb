Imports System.Web.UI

Public Class SamplePage
    Inherits Page

    ''' <summary>
    ''' ASP.NET binds each of these fields to the markup control that has the same ID.
    ''' </summary>
    Protected WithEvents frmPurchase As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents divtrtype As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divfolio As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divpanval As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divfundval As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divarn As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divsubarn As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divsubbrokercode As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents diveuinval As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents diveuindec As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divamount As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    ''' <summary>
    ''' WithEvents lets a handler attach with a Handles clause, but this class has no handler, so
    ''' clicking the button only posts the page back.
    ''' </summary>
    Protected WithEvents btnConfirmpay As Global.System.Web.UI.WebControls.Button
    Protected WithEvents hdnId As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hdnTrtype As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hdnQparam As Global.System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' These two are plain HTML inputs marked runat=server, unlike the WebControls HiddenFields
    ''' above, so each one posts its value under its own name.
    ''' </summary>
    Protected WithEvents msg As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents pgiaction As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnvpg As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents tblfoot As Global.System.Web.UI.HtmlControls.HtmlTable

    ''' <summary>
    ''' The handler is empty, so the controls show only what their markup sets, on first load and on
    ''' postback alike.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
