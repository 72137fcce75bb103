<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="EnachRegd_Trust.aspx.vb" Inherits="ValneTia.EnachRegd_Trust" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>eNACH registration</title>
<script type="text/javascript">function sebi() { var f = document.forms[0]; f.action = '<%= System.Configuration.ConfigurationManager.AppSettings("EnachGatewayURL") %>'; f.submit(); }</script>
</head>
<body>
<form id="frmPurchase" runat="server">
<input type="hidden" id="msg" runat="server" />
<asp:HiddenField ID="hdnrefno" runat="server" />
<asp:ImageButton ID="btnConfirmpay" runat="server" AlternateText="Register the mandate at your bank" />
</form>
</body>
</html>
