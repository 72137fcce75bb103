<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="enachresponse.aspx.vb" Inherits="ValneTia.enachresponse" %>
<!DOCTYPE html>
<html>
<head><title>eNACH test response</title></head>
<body><form id="form1" runat="server"></form></body>
</html>
