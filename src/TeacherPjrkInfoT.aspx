<%@ Page AutoEventWireup="false" Codebehind="TeacherPjrkInfoT.aspx.vb" Inherits="SchoolJw.TeacherPjrkInfoT" %>
<html>
<head><title>教师评教(教师评价内容)</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form runat="server">
<h3>教师评教(教师评价内容)<asp:Literal ID="LitTitle" runat="server" /></h3>
<table>
<tr><td>课程编号:</td><td><asp:Literal ID="Literal1" runat="server" /></td><td>课程名称:</td><td><asp:Literal ID="Literal2" runat="server" /></td></tr>
<tr><td>教师ID:</td><td><asp:Literal ID="Literal3" runat="server" /></td><td>教师:</td><td><asp:Literal ID="Literal8" runat="server" /></td></tr>
<tr><td>学期:</td><td><asp:Literal ID="Literal4" runat="server" /></td><td>院系:</td><td><asp:Literal ID="Literal5" runat="server" /></td></tr>
<tr><td>班级:</td><td><asp:Literal ID="Literal6" runat="server" /></td><td>教室:</td><td><asp:Literal ID="Literal7" runat="server" /></td></tr>
</table>
<p><asp:TextBox ID="TextBox1" runat="server" /> <asp:Button ID="BtnSearch" Text="查询" runat="server" /><asp:Literal ID="LitFc" runat="server" /></p>
<asp:DataGrid ID="DataArtList" AutoGenerateColumns="False" runat="server">
<Columns>
<asp:BoundColumn DataField="ShowID" HeaderText="序号" />
<asp:BoundColumn DataField="ScMain" HeaderText="评价项目" />
<asp:BoundColumn DataField="Scontent1" HeaderText="内容1" />
<asp:BoundColumn DataField="Scontent2" HeaderText="内容2" />
<asp:BoundColumn DataField="Scontent3" HeaderText="内容3" />
<asp:TemplateColumn HeaderText="评分"><ItemTemplate><input type="radio" name="rad<%# DataBinder.Eval(Container.DataItem, "ID") %>" value="<%# DataBinder.Eval(Container.DataItem, "SScore1") %>" checked="checked" /><%# DataBinder.Eval(Container.DataItem, "SScore1") %>
<input type="radio" name="rad<%# DataBinder.Eval(Container.DataItem, "ID") %>" value="<%# DataBinder.Eval(Container.DataItem, "SScore2") %>" /><%# DataBinder.Eval(Container.DataItem, "SScore2") %>
<input type="radio" name="rad<%# DataBinder.Eval(Container.DataItem, "ID") %>" value="<%# DataBinder.Eval(Container.DataItem, "SScore3") %>" /><%# DataBinder.Eval(Container.DataItem, "SScore3") %>
<input type="radio" name="rad<%# DataBinder.Eval(Container.DataItem, "ID") %>" value="<%# DataBinder.Eval(Container.DataItem, "SScore4") %>" /><%# DataBinder.Eval(Container.DataItem, "SScore4") %>
<input type="radio" name="rad<%# DataBinder.Eval(Container.DataItem, "ID") %>" value="<%# DataBinder.Eval(Container.DataItem, "SScore5") %>" /><%# DataBinder.Eval(Container.DataItem, "SScore5") %>
<input type="radio" name="rad<%# DataBinder.Eval(Container.DataItem, "ID") %>" value="<%# DataBinder.Eval(Container.DataItem, "SScore6") %>" /><%# DataBinder.Eval(Container.DataItem, "SScore6") %>
</ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<p><asp:Literal ID="LiteralFY" runat="server" /></p>
<asp:TextBox ID="TextBoxN" style="display:none" runat="server" />
<asp:Button ID="BtnSave" Text="提交评价" runat="server" />
<asp:Literal ID="LiteralScript" runat="server" />
</form>
</body>
</html>
