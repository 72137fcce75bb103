<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="ReqPurchOMGS.aspx.vb" Inherits="ValneTia.RequestPage" %>
<html>
<head runat="server" id="Head1"><title>Purchase</title></head>
<body>
<form id="frmPurchase" runat="server">
<asp:Button ID="btnConfirmpay" runat="server" Text="Confirm" OnClick="BTN_Submit_Click" />
</form>
</body>
</html>
