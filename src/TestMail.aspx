<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="TestMail.aspx.vb" Inherits="ValneTia.TestMail" %>
<!DOCTYPE html>
<html>
<head><title>Test mail</title></head>
<body>
<form id="form1" runat="server">
<asp:TextBox ID="txtEmail" runat="server" />
<asp:Button ID="Button1" runat="server" Text="Send" />
</form>
</body>
</html>
