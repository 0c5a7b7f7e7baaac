<%@ Page AutoEventWireup="false" Codebehind="Show.aspx.vb" Inherits="SchoolJw.Show" %>
<html>
<head><title>联系信息</title></head>
<body>
<form runat="server">
<asp:Literal ID="LiteralShow" runat="server" />
</form>
</body>
</html>
