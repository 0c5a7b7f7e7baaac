<%@ Page AutoEventWireup="false" ValidateRequest="false" Codebehind="Design.aspx.vb" Inherits="SchoolJw.Admin_Design" %>
<html>
<head><title>系统设置</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form runat="server">
<table>
<tr><td>学校名称:</td><td><asp:TextBox ID="TxtSName" runat="server" /></td></tr>
<tr><td>管理员帐号:</td><td><asp:TextBox ID="TxtUserName" runat="server" /></td></tr>
<tr><td>管理员密码:</td><td><asp:TextBox ID="TxtUserPwd" runat="server" /></td></tr>
<tr><td>每页显示条数:</td><td><asp:TextBox ID="TxtPage" runat="server" /></td></tr>
<tr><td>联系电话/标志:</td><td><asp:TextBox ID="TxtTel" runat="server" /></td></tr>
<tr><td>电子邮箱:</td><td><asp:TextBox ID="TxtEMail" runat="server" /></td></tr>
<tr><td>邮箱密码:</td><td><asp:TextBox ID="TxtEMailPwd" runat="server" /></td></tr>
<tr><td>SMTP服务器:</td><td><asp:TextBox ID="TxtEMailSmtp" runat="server" /></td></tr>
<tr><td>技术支持:</td><td><asp:TextBox ID="TxtJSzhichi" runat="server" /></td></tr>
<tr><td>版权信息:</td><td><asp:TextBox ID="TxtBanquan" TextMode="MultiLine" runat="server" /></td></tr>
<tr><td>授权信息:</td><td><asp:TextBox ID="TxtLic" runat="server" /></td></tr>
<tr><td>学生评价次数:</td><td><asp:TextBox ID="txtstudent" runat="server" /></td></tr>
<tr><td>教师评价次数:</td><td><asp:TextBox ID="txtteacher" runat="server" /></td></tr>
<tr><td>是否开放报名:</td><td><asp:RadioButton ID="RadYes" GroupName="Sreg" Text="是" runat="server" /><asp:RadioButton ID="RadNo" GroupName="Sreg" Text="否" runat="server" /></td></tr>
<tr><td>开启模块:</td><td><asp:CheckBoxList ID="ChkSelect" runat="server" /></td></tr>
</table>
<asp:Button ID="BtnOk" Text="保存设置" runat="server" />
<asp:Literal ID="LiteralScript" runat="server" />
</form>
</body>
</html>
