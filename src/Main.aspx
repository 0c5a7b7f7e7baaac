<%@ Page AutoEventWireup="false" Codebehind="Main.aspx.vb" Inherits="SchoolJw.Main" %>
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
