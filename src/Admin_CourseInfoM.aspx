<%@ Page AutoEventWireup="false" Codebehind="Admin_CourseInfoM.aspx.vb" Inherits="SchoolJw.Admin_CourseInfoM" %>
<html>
<head><title>修改课程</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form runat="server">
<table>
<tr><td>教师院系:</td><td><asp:DropDownList ID="DrpYx" AutoPostBack="True" runat="server" /></td></tr>
<tr><td>开课教师:</td><td><asp:DropDownList ID="DropTeacher" AutoPostBack="True" runat="server"><asp:ListItem Value="0">请选择教师</asp:ListItem></asp:DropDownList></td></tr>
<tr><td>班级院系:</td><td><asp:DropDownList ID="DrpSearch" AutoPostBack="True" runat="server" /></td></tr>
<tr><td>开课班级:</td><td><asp:DropDownList ID="DrpBj" AutoPostBack="True" runat="server"><asp:ListItem Value="0">请选择班级</asp:ListItem></asp:DropDownList></td></tr>
<tr><td>开课学期:</td><td><asp:DropDownList ID="DropTerm" runat="server" /></td></tr>
<tr><td>课程编号:</td><td><asp:TextBox ID="TxtAddNum" runat="server" /></td></tr>
<tr><td>课程名称:</td><td><asp:TextBox ID="TxtCName" runat="server" /></td></tr>
<tr><td>开课教室:</td><td><asp:DropDownList ID="DrpRoom" runat="server" /></td></tr>
<tr><td>开课节数:</td><td><asp:DropDownList ID="DrpHow" AutoPostBack="True" runat="server" /></td></tr>
<tr><td>上课时间:</td><td>每列一天: 星期一至星期日<asp:CheckBoxList ID="ChkMain" RepeatColumns="7" RepeatDirection="Vertical" Enabled="False" runat="server" /></td></tr>
<tr><td>课程描述:</td><td><asp:TextBox ID="TxtNote" TextMode="MultiLine" runat="server" /></td></tr>
</table>
<asp:Button ID="BtnOk" Text="保存课程" runat="server" />
<asp:Literal ID="LiteralScript" EnableViewState="False" runat="server" />
</form>
</body>
</html>
