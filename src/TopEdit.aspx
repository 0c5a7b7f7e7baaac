<%@ Page AutoEventWireup="false" ValidateRequest="false" Codebehind="TopEdit.aspx.vb" Inherits="SchoolJw.Admin_TopEdit" %>
<html>
<head><title>后台顶部设置</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form runat="server">
<table>
<tr><td>标志图片:</td><td><asp:TextBox ID="TextBox1" runat="server" /></td></tr>
<tr><td>标志链接:</td><td><asp:TextBox ID="TextBox2" runat="server" /></td></tr>
<tr><td>软件名称:</td><td><asp:TextBox ID="TextBox3" runat="server" /></td></tr>
<tr><td>通知信息:</td><td><asp:TextBox ID="TextBox4" TextMode="MultiLine" runat="server" /></td></tr>
<tr><td>帮助信息:</td><td><asp:TextBox ID="TextBox5" TextMode="MultiLine" runat="server" /></td></tr>
</table>
<asp:Button ID="BtnModify" Text="修改" runat="server" />
<asp:Literal ID="LiteralScript" runat="server" />
</form>
</body>
</html>
