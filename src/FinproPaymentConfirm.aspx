<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="FinproPaymentConfirm.aspx.vb" Inherits="ValneTia.FinproPaymentConfirm" %>
<html>
<head><title>Payment confirmation</title></head>
<body>
<form id="form1" runat="server">
</form>
</body>
</html>
