<%@ Page AutoEventWireup="false" Codebehind="Sky_DataSend.aspx.vb" Inherits="SchoolJw.StudentSendBox" %>
<html>
<head><title>发送内部信息</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form runat="server">
<table>
<tr><td>收件人:</td><td><asp:TextBox ID="EasyMail_To" runat="server" /> (多个以逗号分开,双击列表添加)</td></tr>
<tr><td>用户列表:</td><td><asp:ListBox ID="ListUser" Rows="8" runat="server" /></td></tr>
<tr><td>标题:</td><td><asp:TextBox ID="TxtTitle" runat="server" /></td></tr>
<tr><td>内容:</td><td><asp:TextBox ID="TxtInfo" TextMode="MultiLine" Rows="8" runat="server" /></td></tr>
</table>
<asp:Button ID="BtnSend" Text="发送" runat="server" />
<asp:Literal ID="LiteralScript" runat="server" />
</form>
</body>
</html>
