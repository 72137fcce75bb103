<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="VersionUpdate.aspx.vb" Inherits="ValneTia.VersionUpdate" %>
<!DOCTYPE html>
<html>
<head><title>Version update</title></head>
<body>
<form id="form1" runat="server">
<asp:ScriptManager ID="ScriptManager1" runat="server" EnablePageMethods="true" />
<asp:TextBox ID="txtVersion" runat="server" />
<input type="button" value="Update" onclick="PageMethods.Version_Update(document.getElementById('txtVersion').value, function (r) { document.getElementById('lblVer').innerHTML = r; });" />
<asp:Label ID="lblVer" runat="server" />
</form>
</body>
</html>
