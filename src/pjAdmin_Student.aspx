<%@ Page AutoEventWireup="false" Codebehind="pjAdmin_Student.aspx.vb" Inherits="SchoolJw.pjAdmin_Student" %>
<html>
<head><title>学生评价内容设置</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form runat="server">
<h3>学生评价内容设置<asp:Literal ID="LitTitle" runat="server" /></h3>
<p><asp:TextBox ID="TextBox1" runat="server" /> <asp:Button ID="BtnSearch" Text="查询" runat="server" /><asp:Literal ID="LitFc" runat="server" /></p>
<asp:DataGrid ID="DataArtList" AutoGenerateColumns="False" runat="server">
<Columns>
<asp:BoundColumn DataField="ID" HeaderText="ID" />
<asp:TemplateColumn HeaderText="选择"><ItemTemplate><asp:CheckBox ID="ChkSelect" ToolTip='<%# DataBinder.Eval(Container.DataItem, "ID") %>' runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="ShowID" HeaderText="序号" />
<asp:BoundColumn DataField="Scontent1" HeaderText="评价内容" />
<asp:BoundColumn DataField="SScore1" HeaderText="分值1" />
<asp:BoundColumn DataField="SScore2" HeaderText="分值2" />
<asp:BoundColumn DataField="SScore3" HeaderText="分值3" />
<asp:BoundColumn DataField="SScore4" HeaderText="分值4" />
<asp:ButtonColumn CommandName="Modify" Text="修改" HeaderText="修改" />
</Columns>
</asp:DataGrid>
<p><asp:Literal ID="LiteralFY" runat="server" /></p>
<p><asp:Button ID="BtnDel" Text="删除所选" runat="server" /></p>
<table>
<tr><td>评价内容:</td><td><asp:TextBox ID="TxtNote" runat="server" /></td></tr>
<tr><td>序号:</td><td><asp:TextBox ID="TxtShowID" runat="server" /></td></tr>
<tr><td>分值:</td><td><asp:TextBox ID="TxtC1" runat="server" /> <asp:TextBox ID="TxtC2" runat="server" /> <asp:TextBox ID="TxtC3" runat="server" /> <asp:TextBox ID="TxtC4" runat="server" /></td></tr>
</table>
<asp:Button ID="Btn1" Text="确认增加" runat="server" />
<asp:Literal ID="LiteralScript" runat="server" />
</form>
</body>
</html>
