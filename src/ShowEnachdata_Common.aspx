<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="ShowEnachdata_Common.aspx.vb" Inherits="ValneTia.ShowEnachdata_Common" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>eNACH registration</title></head>
<body>
<form id="form1" runat="server">
<div id="DIVEXPIRED" runat="server" visible="false">This link has expired.</div>
<div id="divEnachFields" runat="server">
<input type="hidden" id="inphideacno" runat="server" /><input type="hidden" id="inpamt" runat="server" />
<p>Name <asp:TextBox ID="txtname" runat="server" ReadOnly="true" /> PAN <asp:TextBox ID="txtpan" runat="server" ReadOnly="true" /></p>
<p>Mobile <asp:TextBox ID="txtcontact" runat="server" ReadOnly="true" /> E-mail <asp:TextBox ID="txtmail" runat="server" ReadOnly="true" /></p>
<p>Bank <asp:TextBox ID="txtbankname" runat="server" ReadOnly="true" /> IFSC <asp:TextBox ID="txtifsc" runat="server" ReadOnly="true" /></p>
<p>Account number <asp:TextBox ID="txtbankacno" runat="server" ReadOnly="true" /> Re-enter it <asp:TextBox ID="Txtcnfbankacno" runat="server" AutoPostBack="true" OnTextChanged="OnBlur" /></p>
<p>Maximum amount <asp:TextBox ID="txtmaxamount" runat="server" ReadOnly="true" /> Re-enter it <asp:TextBox ID="Txtconfirmamount" runat="server" /></p>
<p>From <asp:TextBox ID="txtstdt" runat="server" /> to <asp:TextBox ID="txtenddate" runat="server" /></p>
<asp:Button ID="btnConfirm" runat="server" Text="Confirm" />
</div>
</form>
</body>
</html>
