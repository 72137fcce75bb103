<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="ConfirmenachShowdata.aspx.vb" Inherits="ValneTia.ConfirmenachShowdata_Common" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Confirm eNACH registration</title></head>
<body>
<form id="form1" runat="server">
<p>Folio <span id="lblfolio" runat="server" /> Reference <span id="lblihno" runat="server" /></p>
<p>Name <span id="lblname" runat="server" /> PAN <span id="lblpan" runat="server" /></p>
<p>Mobile <span id="lblcontact" runat="server" /> E-mail <span id="lblmail" runat="server" /></p>
<p>Bank <span id="lblbankname" runat="server" /> IFSC <span id="lblifsc" runat="server" /> Account <span id="lblacno" runat="server" /></p>
<p>Maximum amount <span id="lblamt" runat="server" /> From <span id="lblstdt" runat="server" /> to <span id="lblenddt" runat="server" /></p>
<asp:Button ID="btnConfirm" runat="server" Text="Confirm" />
</form>
</body>
</html>
