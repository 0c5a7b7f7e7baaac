<%@ Page AutoEventWireup="false" Codebehind="Index1.aspx.vb" Inherits="SchoolJw.Index1" %>
<html>
<head><title>教务管理系统</title></head>
<body>
<form runat="server">
<h1><asp:Literal ID="LiteralTitle" runat="server" /></h1>
<asp:Literal ID="LiteralIMG" runat="server" />
<p><asp:Literal ID="LiteralBQ" runat="server" /></p>
</form>
</body>
</html>
