<%@ Page AutoEventWireup="false" Codebehind="StudentMInfo.aspx.vb" Inherits="SchoolJw.StudentMInfo" %>
<html>
<head><title>学生信息</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form runat="server">
<table>
<tr><td>所在院系:</td><td><asp:DropDownList ID="DrpSearch" AutoPostBack="True" runat="server"><asp:ListItem Value="0">请选择院系</asp:ListItem></asp:DropDownList></td></tr>
<tr><td>所在班级:</td><td><asp:DropDownList ID="DrpBj" AutoPostBack="True" runat="server"><asp:ListItem Value="0">请选择班级</asp:ListItem></asp:DropDownList></td></tr>
<tr><td>学号:</td><td><asp:TextBox ID="TxtAddNum" runat="server" /></td></tr>
<tr><td>密码:</td><td><asp:TextBox ID="TextBox1" runat="server" /></td></tr>
<tr><td>姓名:</td><td><asp:TextBox ID="TextBox2" runat="server" /></td></tr>
<tr><td>毕业学校:</td><td><asp:TextBox ID="TxtByxx" runat="server" /></td></tr>
<tr><td>行政级别:</td><td><asp:TextBox ID="TxtXZ" runat="server" /></td></tr>
<tr><td>学历:</td><td><asp:TextBox ID="TxtXL" runat="server" /></td></tr>
<tr><td>民族:</td><td><asp:TextBox ID="TxtMZ" runat="server" /></td></tr>
<tr><td>入学时间:</td><td><asp:TextBox ID="TxtInDate" runat="server" /></td></tr>
<tr><td>身份证:</td><td><asp:TextBox ID="TextBox3" runat="server" /></td></tr>
<tr><td>性别:</td><td><asp:TextBox ID="TextBox4" runat="server" /></td></tr>
<tr><td>出生日期:</td><td><asp:TextBox ID="TextBox5" runat="server" /></td></tr>
<tr><td>联系电话:</td><td><asp:TextBox ID="TextBox6" runat="server" /></td></tr>
<tr><td>Email:</td><td><asp:TextBox ID="TextBox7" runat="server" /></td></tr>
<tr><td>工作单位:</td><td><asp:TextBox ID="TextBox8" runat="server" /></td></tr>
<tr><td>单位职务:</td><td><asp:TextBox ID="TextBox9" runat="server" /></td></tr>
<tr><td>单位地址:</td><td><asp:TextBox ID="TextBox10" runat="server" /></td></tr>
<tr><td>单位电话:</td><td><asp:TextBox ID="TextBox11" runat="server" /></td></tr>
<tr><td>家庭地址:</td><td><asp:TextBox ID="TextBox12" runat="server" /></td></tr>
<tr><td>家庭电话:</td><td><asp:TextBox ID="TextBox13" runat="server" /></td></tr>
<tr><td>政治面貌:</td><td><asp:TextBox ID="TextBox14" runat="server" /></td></tr>
<tr><td>照片地址:</td><td><asp:TextBox ID="TextBox15" runat="server" /></td></tr>
<tr><td>邮编:</td><td><asp:TextBox ID="TextBox16" runat="server" /></td></tr>
</table>
<asp:Button ID="BtnOk" Text="确认添加" runat="server" />
<asp:Literal ID="LiteralScript" EnableViewState="false" runat="server" />
</form>
</body>
</html>
