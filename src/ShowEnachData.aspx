<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="ShowEnachData.aspx.vb" Inherits="ValneTia.ShowEnachData" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>eNACH registration</title></head>
<body>
<form id="form1" runat="server">

<p>Name <asp:TextBox ID="txtname" runat="server" /> PAN <asp:TextBox ID="txtpan" runat="server" /></p>
<p>Mobile <asp:TextBox ID="txtcontact" runat="server" /> E-mail <asp:TextBox ID="txtmail" runat="server" /></p>
<p>Bank <asp:DropDownList ID="ddlBankNames" runat="server" AutoPostBack="true" /> IFSC <asp:TextBox ID="txtifsc" runat="server" /> Account number <asp:TextBox ID="txtbankacno" runat="server" /></p>
<p>Maximum amount <asp:TextBox ID="txtmaxamount" runat="server" /> From <asp:TextBox ID="txtstdt" runat="server" /> to <asp:TextBox ID="txtenddate" runat="server" /></p>
<p><asp:CheckBox ID="chkValue" runat="server" AutoPostBack="true" Text="I accept the terms and conditions" /></p>
<asp:Button ID="btnConfirm" runat="server" Text="Confirm" Enabled="false" />
</form>
</body>
</html>
