<%@ Page AutoEventWireup="false" Codebehind="Default.aspx.vb" Inherits="SchoolJw._Default" %>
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
