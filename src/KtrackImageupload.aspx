<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="KtrackImageupload.aspx.vb" Inherits="ValneTia.KtrackImageupload" %>
<!DOCTYPE html>
<html>
<head><title>Image upload</title></head>
<body>
<form id="form1" runat="server">
<h1>Image upload</h1>
</form>
</body>
</html>
