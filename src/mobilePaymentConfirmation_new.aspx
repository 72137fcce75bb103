<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="mobilePaymentConfirmation_new.aspx.vb" Inherits="ValneTia.mobilePaymentConfirmation_new" %>
<html>
<head runat="server" id="Head1"><title>Payment confirmation</title></head>
<body>
<form id="form1" runat="server">
<div id="divSucess" runat="server" style="display:none">Payment received. Reference <asp:Label ID="lblRefno" runat="server" />, <asp:Label ID="lblScheme" runat="server" />, <asp:Label ID="lblFund" runat="server" /></div>
<div id="divFailure" runat="server" style="display:none">Payment failed. <asp:Label ID="lblTrnxrefNo" runat="server" /> <asp:Label ID="lblFundDesc" runat="server" /> <asp:Label ID="lblSch" runat="server" /> <asp:Label ID="lblTrnxErMsg" runat="server" /></div>
</form>
</body>
</html>
