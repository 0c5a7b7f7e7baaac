<%@ Page AutoEventWireup="false" Codebehind="Index.aspx.vb" Inherits="SchoolJw.Index" %>
<html>
<head><title>教务管理系统</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form runat="server">
<table>
<tr><td>用户ID:</td><td><asp:Literal ID="Literal1" runat="server" /></td></tr>
<tr><td>姓名:</td><td><asp:Literal ID="Literal2" runat="server" /></td></tr>
<tr><td>身份:</td><td><asp:Literal ID="Literal3" runat="server" /></td></tr>
<tr><td>学校:</td><td><asp:Literal ID="Literal4" runat="server" /></td></tr>
<tr><td>时间:</td><td><asp:Literal ID="Literal5" runat="server" /></td></tr>
<tr><td>学期:</td><td><asp:Literal ID="Literal6" runat="server" /></td></tr>
<tr><td>软件:</td><td><asp:Literal ID="Literal8" runat="server" /></td></tr>
</table>
<asp:Literal ID="Literal9" runat="server" />
<asp:Button ID="BtnUp" Text="在线升级" runat="server" />
<h3>软件注册 <asp:Literal ID="LiteralUserZc" runat="server" /></h3>
<p>网站域名: <asp:TextBox ID="TxtSoftURL" runat="server" /></p>
<p>运行IP: <asp:TextBox ID="TxtSoftIP" runat="server" /></p>
<p>硬件特征: <asp:TextBox ID="TxtMac" runat="server" /></p>
<p>网站特征码: <asp:TextBox ID="TxtSoftUser" runat="server" /></p>
<p>注册码: <asp:TextBox ID="TxtSoftReg" runat="server" /> <asp:Button ID="BtnSoftRet" Text="注册" runat="server" /></p>
<asp:Literal ID="LiteralScript" runat="server" />
</form>
</body>
</html>
