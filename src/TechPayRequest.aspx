<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="TechPayRequest.aspx.vb" Inherits="ValneTia.TechPayRequest" %>
<html>
<head><title>Payment request</title></head>
<body>
<form id="form1" runat="server">
Txn ref <asp:TextBox ID="TXT_MerchantTxnRefNo" runat="server" />
<asp:Button ID="BTN_Submit" runat="server" Text="Submit" />
<asp:Label ID="lblResponse" runat="server" /> <asp:Label ID="lblError" runat="server" />
</form>
</body>
</html>
