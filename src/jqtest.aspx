<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="jqtest.aspx.vb" Inherits="ValneTia.jqtest" %>
<!DOCTYPE html>
<html>
<head><title>jQuery test</title></head>
<body>
<form id="form1" runat="server">
<h1>jQuery test</h1>
</form>
</body>
</html>
