Partial Public Class mobilePaymentConfirmation

    '''<summary>
    '''Head1 control.
    '''</summary>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''lblTrnxrefNo control.
    '''</summary>
    Protected WithEvents lblTrnxrefNo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblFundDesc control.
    '''</summary>
    Protected WithEvents lblFundDesc As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblSch control.
    '''</summary>
    Protected WithEvents lblSch As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTrnxErMsg control.
    '''</summary>
    Protected WithEvents lblTrnxErMsg As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''divSucess control.
    '''</summary>
    Protected WithEvents divSucess As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblRefno control.
    '''</summary>
    Protected WithEvents lblRefno As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblScheme control.
    '''</summary>
    Protected WithEvents lblScheme As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblFund control.
    '''</summary>
    Protected WithEvents lblFund As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''divFailure control.
    '''</summary>
    Protected WithEvents divFailure As Global.System.Web.UI.HtmlControls.HtmlGenericControl
End Class
