<%@ Page AutoEventWireup="false" Codebehind="Top.ascx.vb" Inherits="SchoolJw.Top" %>
<html>
<head><title>教务管理系统</title><script type="text/javascript" src="js/AdminSkinDot.js"></script><asp:Literal ID="LiteralCss" runat="server" /></head>
<body>
<table>
<tr><td><asp:Literal ID="Literalinfo" runat="server" /></td><td>当前用户: <asp:Literal ID="LitUser" runat="server" /> <asp:Literal ID="LiteralRq" runat="server" /></td></tr>
<tr><td>通知:</td><td><asp:Literal ID="LitNewTZ" runat="server" /></td></tr>
<tr><td>帮助:</td><td><asp:Literal ID="LiteralT" runat="server" /></td></tr>
</table>
<asp:Literal ID="LitSoftName" runat="server" />
</body>
</html>
