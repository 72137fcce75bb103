<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="MailTest.aspx.vb" Inherits="ValneTia.MailTest" %>
<!DOCTYPE html>
<html>
<head><title>Mail test</title></head>
<body>
<form id="form1" runat="server">
<asp:TextBox ID="txtMail" runat="server" />
<asp:TextBox ID="txtContent" runat="server" TextMode="MultiLine" />
<asp:Button ID="btnSubmit" runat="server" Text="Send" />
</form>
</body>
</html>
