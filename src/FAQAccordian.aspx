<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="FAQAccordian.aspx.vb" Inherits="ValneTia.FAQAccordian" %>
<!DOCTYPE html>
<html>
<head><title>FAQ</title></head>
<body>
<form id="form1" runat="server">
<asp:Repeater ID="repAccordian" runat="server">
<ItemTemplate><details><summary><%# Eval("question") %></summary><p><%# Eval("answer") %></p></details></ItemTemplate>
</asp:Repeater>
</form>
</body>
</html>
