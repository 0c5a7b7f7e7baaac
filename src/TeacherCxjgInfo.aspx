<%@ Page AutoEventWireup="false" Codebehind="TeacherCxjgInfo.aspx.vb" Inherits="SchoolJw.TeacherCxjgInfo" %>
<html>
<head><title>评价结果</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form runat="server">
<h3>评价结果<asp:Literal ID="LitTitle" runat="server" /></h3>
<p><asp:TextBox ID="TextBox1" runat="server" /> <asp:Button ID="BtnSearch" Text="查询" runat="server" /><asp:Literal ID="LitFc" runat="server" /></p>
<table>
<tr><td>课程编号:</td><td><asp:Literal ID="Literal1" runat="server" /></td><td>课程名称:</td><td><asp:Literal ID="Literal2" runat="server" /></td></tr>
<tr><td>教师ID:</td><td><asp:Literal ID="Literal3" runat="server" /></td><td>教师:</td><td><asp:Literal ID="Literal8" runat="server" /></td></tr>
<tr><td>学期:</td><td><asp:Literal ID="Literal4" runat="server" /></td><td>院系:</td><td><asp:Literal ID="Literal5" runat="server" /></td></tr>
<tr><td>班级:</td><td><asp:Literal ID="Literal6" runat="server" /></td><td>教室:</td><td><asp:Literal ID="Literal7" runat="server" /></td></tr>
</table>
<table>
<tr><td></td><td>总分</td><td>人数</td><td>平均分</td><td>等级</td><td>说明</td><td>图片</td></tr>
<tr><td>学生评价:</td><td><asp:Literal ID="Literal9" runat="server" /></td><td><asp:Literal ID="Literal10" runat="server" /></td><td><asp:Literal ID="Literal11" runat="server" /></td><td><asp:Literal ID="Literal12" runat="server" /></td><td><asp:Literal ID="Literal13" runat="server" /></td><td><asp:Literal ID="Literal14" runat="server" /></td></tr>
<tr><td>教师评价:</td><td><asp:Literal ID="Literal16" runat="server" /></td><td><asp:Literal ID="Literal17" runat="server" /></td><td><asp:Literal ID="Literal18" runat="server" /></td><td><asp:Literal ID="Literal19" runat="server" /></td><td><asp:Literal ID="Literal20" runat="server" /></td><td><asp:Literal ID="Literal21" runat="server" /></td></tr>
</table>
<p><asp:HyperLink ID="HyperLink1" Text="查看评价明细" runat="server" /></p>
<asp:Literal ID="LiteralScript" runat="server" />
</form>
</body>
</html>
