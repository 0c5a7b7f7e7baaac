<%@ Page AutoEventWireup="false" Codebehind="Admin_Login.aspx.vb" Inherits="SchoolJw.Login" %>
<html>
<head><title>教务管理系统登录</title></head>
<body>
<form runat="server">
<p>用户名: <asp:TextBox ID="TxtUserName" runat="server" /></p>
<p>密码: <asp:TextBox ID="TxtUserPwd" TextMode="Password" runat="server" /></p>
<p>身份: <asp:DropDownList ID="DrpUserType" runat="server">
<asp:ListItem Value="1">学生</asp:ListItem>
<asp:ListItem Value="2">教师</asp:ListItem>
<asp:ListItem Value="3">管理员</asp:ListItem>
</asp:DropDownList></p>
<asp:Button ID="BtnLogin" Text="登录" runat="server" />
<asp:Literal ID="LiteralScript" runat="server" />
</form>
</body>
</html>
