<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="KtrackUpload.aspx.vb" Inherits="ValneTia.Ktrackupload" %>
<!DOCTYPE html>
<html>
<head><title>Upload</title></head>
<body>
<form id="form1" runat="server">
<asp:FileUpload ID="FileUpload1" runat="server" />
<asp:Button ID="btnsave" runat="server" Text="Save" />
<asp:Label ID="lblmessage" runat="server" />
</form>
</body>
</html>
