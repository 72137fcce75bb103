<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="mobilePurchaseConfirmation_new.aspx.vb" Inherits="ValneTia.mobilePurchaseConfirmation_new" %>
<html>
<head runat="server" id="Head1"><title>Purchase payment</title>
<script type="text/javascript">
function sebi() { var f = document.getElementById('frmPurchase'); f.action = '<asp:Literal runat="server" Text="<%$ AppSettings:PaymentGatewayStandIn %>" />'; f.submit(); return false; }
</script></head>
<body>
<form id="frmPurchase" runat="server">
<asp:HiddenField ID="hdnId" runat="server" /><asp:HiddenField ID="hdnTrtype" runat="server" /><asp:HiddenField ID="hdnQparam" runat="server" />
<input type="hidden" id="msg" name="msg" runat="server" /><input type="hidden" id="pgiaction" runat="server" />
<asp:ImageButton ID="btnConfirmpay" runat="server" AlternateText="Pay" />
</form>
</body>
</html>
