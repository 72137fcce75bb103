<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="ResponsePage.aspx.vb" Inherits="ValneTia.ResponsePage" %>
<html>
<head runat="server" id="Head1"><title>Payment response</title></head>
<body>
<form id="form1" runat="server">
<asp:Label ID="LBL_DisplayResult" runat="server" /><br /><asp:Label ID="lblResponseDecrypted" runat="server" /><br /><asp:Label ID="lblValidate" runat="server" />
</form>
</body>
</html>
