<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="FAQS.aspx.vb" Inherits="ValneTia.FAQS" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>FAQ</title></head>
<body>
<form id="form1" runat="server">
<asp:ScriptManager ID="ScriptManager1" runat="server" EnablePageMethods="true" />
<div id="questions"></div>
<div id="answer"></div>
<script type="text/javascript">
PageMethods.GetQuestionData(function (r) {
    var html = "";
    JSON.parse(r).forEach(function (q) { html += "<p><a href='#' onclick='showAnswer(" + q.qno + ");return false;'>" + q.question + "</a></p>"; });
    document.getElementById("questions").innerHTML = html;
});
function showAnswer(qno) { PageMethods.GetAnswerData(String(qno), function (r) { document.getElementById("answer").innerHTML = JSON.parse(r); }); }
</script>
</form>
</body>
</html>
