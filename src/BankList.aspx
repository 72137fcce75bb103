<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="BankList.aspx.vb" Inherits="ValneTia.BankList" %>
<!DOCTYPE html>
<html>
<head><title>Bank list</title></head>
<body>
<h1>Bank list</h1>
</body>
</html>
