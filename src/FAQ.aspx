<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="FAQ.aspx.vb" Inherits="ValneTia.FAQ" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>Frequently asked questions</title></head>
<body>
<form id="form1" runat="server">
<h1>Frequently asked questions</h1>
</form>
</body>
</html>
