<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="EnachResponse1.aspx.vb" Inherits="ValneTia.EnachResponse1" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>eNACH registration</title></head>
<body>
<form id="form1" runat="server">
<div id="divSucess" runat="server">Your eNACH registration is done: <span id="lblReferNo" runat="server" /></div>
<div id="divFailure" runat="server">Your eNACH registration <span id="lblRefNo" runat="server" /> failed: <span id="lblError" runat="server" /></div>
<div id="divDetails" runat="server"></div>

</form>
</body>
</html>
