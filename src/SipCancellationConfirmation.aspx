<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="SipCancellationConfirmation.aspx.vb" Inherits="ValneTia.SipCancellationConfirmation" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>Cancellation confirmation</title></head>
<body>
<form id="form1" runat="server">
<asp:ScriptManager ID="ScriptManager1" runat="server" />
<div id="divtrtype" runat="server">
<asp:Label ID="lblErrorMsg" runat="server" />
<table>
<tr><td><asp:Label ID="Label1" runat="server" Text="Reference no" /></td><td><asp:Label ID="lblRefno" runat="server" /></td></tr>
<tr><td><asp:Label ID="Label2" runat="server" Text="Transaction date" /></td><td><asp:Label ID="lblTransactiondate" runat="server" /></td></tr>
<tr><td><asp:Label ID="Label4" runat="server" Text="Agent name" /></td><td><asp:Label ID="lblAgentname" runat="server" /></td></tr>
<tr><td><asp:Label ID="Label6" runat="server" Text="ARN" /></td><td><asp:Label ID="lblArn" runat="server" /></td></tr>
<tr><td><asp:Label ID="Label8" runat="server" Text="Investor name" /></td><td><asp:Label ID="lblInvname" runat="server" /></td></tr>
<tr><td><asp:Label ID="Label3" runat="server" Text="Folio" /></td><td><asp:Label ID="lblFolio" runat="server" /></td></tr>
<tr><td><asp:Label ID="Label10" runat="server" Text="Transaction type" /></td><td><asp:Label ID="lblTrtype" runat="server" /></td></tr>
<tr><td><asp:Label ID="Label12" runat="server" Text="Scheme/Plan/Option" /></td><td><asp:Label ID="lblSchplnopt" runat="server" /></td></tr>
<tr><td><asp:Label ID="Label5" runat="server" Text="Amount" /></td><td><asp:Label ID="lblSipamt" runat="server" /></td></tr>
<tr><td><asp:Label ID="Label13" runat="server" Text="Start date" /></td><td><asp:Label ID="lblSipsrtdt" runat="server" /></td></tr>
<tr><td><asp:Label ID="Label11" runat="server" Text="End date" /></td><td><asp:Label ID="lblSipentdt" runat="server" /></td></tr>
<tr><td><asp:Label ID="Label15" runat="server" Text="URN" /></td><td><asp:Label ID="lblUrn" runat="server" /></td></tr>
<tr><td><asp:Label ID="Label14" runat="server" Text="Investor contact" /></td><td><asp:Label ID="lblInvcontact" runat="server" /></td></tr>
<tr><td><asp:Label ID="Label16" runat="server" Text="OTP" /></td><td><asp:TextBox ID="txtOtp" runat="server" /></td></tr>
</table>
<asp:Button ID="btnSubmit" runat="server" Text="Confirm cancellation" />
</div>
</form>
</body>
</html>
