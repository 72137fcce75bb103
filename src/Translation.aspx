<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="Translation.aspx.vb" Inherits="ValneTia.Translation" %>
<!DOCTYPE html>
<html>
<head><title>Translation</title></head>
<body>
<form id="form1" runat="server">
<asp:TextBox ID="txtTrnsFrm" runat="server" />
<asp:DropDownList ID="ddlTrnto" runat="server">
<asp:ListItem Text="Hindi" Value="hi" />
<asp:ListItem Text="Tamil" Value="ta" />
<asp:ListItem Text="Telugu" Value="te" />
</asp:DropDownList>
<asp:Button ID="btnTranslate" runat="server" Text="Translate" />
<asp:Label ID="lblRes" runat="server" />
</form>
</body>
</html>
