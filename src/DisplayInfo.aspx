<%@ Page AutoEventWireup="false" Codebehind="DisplayInfo.aspx.vb" Inherits="SchoolJw.DisplayInfo" %>
<html>
<head><title>新闻</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form runat="server">
<h3><asp:Literal ID="Literal1" runat="server" /></h3>
<p>时间: <asp:Literal ID="Literal2" runat="server" /> 发布人: <asp:Literal ID="Literal3" runat="server" /> 浏览: <asp:Literal ID="Literal4" runat="server" /></p>
<div><asp:Literal ID="Literal5" runat="server" /></div>
</form>
</body>
</html>
