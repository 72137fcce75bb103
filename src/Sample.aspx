<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="Sample.aspx.vb" Inherits="ValneTia.SamplePage" %>
<html>
<head><title>Purchase confirmation</title></head>
<body>
<form id="frmPurchase" runat="server">
</form>
</body>
</html>
