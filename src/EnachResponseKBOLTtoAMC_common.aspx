<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="EnachResponseKBOLTtoAMC_common.aspx.vb" Inherits="ValneTia.EnachResponse_Common" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>eNACH registration</title></head>
<body>
<form id="form1" runat="server">
<div id="divSucess" runat="server">Your eNACH registration is done: <span id="lblReferNo" runat="server" /> UMRN <span id="lblumrn" runat="server" /></div>
<div id="divFailure" runat="server">Your eNACH registration <span id="lblRefNo" runat="server" /> failed: <span id="lblError" runat="server" /></div>
<div id="divDetails" runat="server"></div>
<div id="div2" runat="server" style="display:none"><asp:Button ID="btnback" runat="server" Text="Back" Visible="false" /></div>
</form>
</body>
</html>
