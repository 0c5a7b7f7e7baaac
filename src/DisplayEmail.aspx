<%@ Page AutoEventWireup="false" Codebehind="DisplayEmail.aspx.vb" Inherits="SchoolJw.DisplayEmail" %>
<html>
<head><title>查看信息</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form runat="server">
<table>
<tr><td>标题:</td><td><asp:Literal ID="Literal1" runat="server" /></td></tr>
<tr><td>时间:</td><td><asp:Literal ID="Literal2" runat="server" /></td></tr>
<tr><td>发件人:</td><td><asp:Literal ID="Literal3" runat="server" /></td></tr>
<tr><td>收件人:</td><td><asp:Literal ID="Literal4" runat="server" /></td></tr>
<tr><td>内容:</td><td><asp:TextBox ID="TxtInfo" TextMode="MultiLine" ReadOnly="True" Rows="8" runat="server" /></td></tr>
</table>
</form>
</body>
</html>
