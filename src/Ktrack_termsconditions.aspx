<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="Ktrack_termsconditions.aspx.vb" Inherits="ValneTia.Ktrack_termsconditions" %>
<!DOCTYPE html>
<html>
<head id="Head" runat="server"><title>Terms and conditions</title></head>
<body>
<h1>Terms and conditions</h1>
</body>
</html>
