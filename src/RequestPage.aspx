<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="RequestPage.aspx.vb" Inherits="ValneTia.RequestPage_1" %>
<html>
<head><title>Payment request</title></head>
<body>
<form id="form1" runat="server">
Request type <asp:TextBox ID="TXT_requesttype" runat="server" Text="T" />
Merchant code <asp:TextBox ID="TXT_merchantcode" runat="server" />
Txn ref <asp:TextBox ID="TXT_MerchantTxnRefNo" runat="server" />
Customer id <asp:TextBox ID="TXT_uniqueCustomerID" runat="server" />
Txn date <asp:TextBox ID="TXT_TxnDate" runat="server" />
<asp:Button ID="BTN_Submit" runat="server" Text="Submit" OnClick="BTN_Submit_Click" />
<asp:Label ID="lblResponse" runat="server" /> <asp:Label ID="lblError" runat="server" />
</form>
</body>
</html>
