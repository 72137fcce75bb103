<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="enach.aspx.vb" Inherits="ValneTia.enach" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>eNACH test</title>
<script type="text/javascript">function sebi() { var f = document.forms[0]; f.action = '<%= System.Configuration.ConfigurationManager.AppSettings("EnachGatewayURL") %>'; f.submit(); }</script>
</head>
<body>
<form id="form1" runat="server">
<input type="hidden" id="msg" runat="server" />
<asp:ImageButton ID="btnConfirmpay" runat="server" AlternateText="Register the mandate at your bank" />
</form>
</body>
</html>
