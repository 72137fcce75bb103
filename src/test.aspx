<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="test.aspx.vb" Inherits="ValneTia.test" %>
<!DOCTYPE html>
<html>
<head><title>test</title></head>
<body>
<form id="form1" runat="server">
</form>
</body>
</html>
