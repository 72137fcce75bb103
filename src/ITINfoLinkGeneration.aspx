<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="ITINfoLinkGeneration.aspx.vb" Inherits="ValneTia.ITINfoLinkGeneration" %>
<!DOCTYPE html>
<html>
<head><title>NFO link mailing</title></head>
<body>
<form id="form1" runat="server">
<asp:Button ID="btnGenerateMail" runat="server" Text="Generate mail" />
<asp:Label ID="lblResult" runat="server" />
</form>
</body>
</html>
