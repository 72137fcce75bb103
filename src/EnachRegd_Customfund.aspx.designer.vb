Option Strict On
Option Explicit On


Partial Public Class EnachRegd_Customfund

    '''<summary>
    '''Head1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead

    '''<summary>
    '''frmPurchase control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmPurchase As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''btnConfirmpay control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnConfirmpay As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''msg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents msg As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnvpg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnvpg As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdnrefno control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnrefno As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdnadmnuser control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnadmnuser As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdnadmnpswd control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnadmnpswd As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdnimei control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnimei As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdnos control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnos As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdnapkver control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnapkver As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdnfund control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnfund As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdnbankacno control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnbankacno As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdnbankcode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnbankcode As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdnifsc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnifsc As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdnusername control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnusername As Global.System.Web.UI.WebControls.HiddenField
End Class
