<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="RequestPage_Script.aspx.vb" Inherits="ValneTia.RequestPage_Script" %>
<html>
<head><title>Payment token</title></head>
<body>
<form id="form1" runat="server">
<asp:HiddenField ID="hdnToken" runat="server" />
<asp:Button ID="Button1" runat="server" Text="Token" />
</form>
</body>
</html>
