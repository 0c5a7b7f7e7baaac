<%@ Page AutoEventWireup="false" Codebehind="pjAdmin_Teache.aspx.vb" Inherits="SchoolJw.pjAdmin_Teacher" %>
<html>
<head><title>教师评价内容设置</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form runat="server">
<h3>教师评价内容设置<asp:Literal ID="LitTitle" runat="server" /></h3>
<p><asp:TextBox ID="TextBox1" runat="server" /> <asp:Button ID="BtnSearch" Text="查询" runat="server" /><asp:Literal ID="LitFc" runat="server" /></p>
<asp:DataGrid ID="DataArtList" AutoGenerateColumns="False" runat="server">
<Columns>
<asp:BoundColumn DataField="ID" HeaderText="ID" />
<asp:TemplateColumn HeaderText="选择"><ItemTemplate><asp:CheckBox ID="ChkSelect" ToolTip='<%# DataBinder.Eval(Container.DataItem, "ID") %>' runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="ShowID" HeaderText="序号" />
<asp:BoundColumn DataField="ScMain" HeaderText="评价项目" />
<asp:BoundColumn DataField="Scontent1" HeaderText="内容1" />
<asp:BoundColumn DataField="Scontent2" HeaderText="内容2" />
<asp:BoundColumn DataField="Scontent3" HeaderText="内容3" />
<asp:BoundColumn DataField="SScore1" HeaderText="分值1" />
<asp:BoundColumn DataField="SScore2" HeaderText="分值2" />
<asp:BoundColumn DataField="SScore3" HeaderText="分值3" />
<asp:BoundColumn DataField="SScore4" HeaderText="分值4" />
<asp:BoundColumn DataField="SScore5" HeaderText="分值5" />
<asp:BoundColumn DataField="SScore6" HeaderText="分值6" />
<asp:ButtonColumn CommandName="Modify" Text="修改" HeaderText="修改" />
</Columns>
</asp:DataGrid>
<p><asp:LinkButton ID="BtnFirst" Text="首页" runat="server" /> <asp:LinkButton ID="BtnPre" Text="上一页" runat="server" /> <asp:LinkButton ID="BtnNext" Text="下一页" runat="server" /> <asp:LinkButton ID="BtnLast" Text="末页" runat="server" />
<asp:TextBox ID="TxtPage" runat="server" /> <asp:Button ID="BtnGo" Text="转到" runat="server" /></p>
<p><asp:Literal ID="LiteralFY" runat="server" /></p>
<p><asp:Button ID="BtnDel" Text="删除所选" runat="server" /></p>
<table>
<tr><td>评价项目:</td><td><asp:TextBox ID="TxtNote" runat="server" /></td></tr>
<tr><td>内容:</td><td><asp:TextBox ID="TxtNote1" runat="server" /> <asp:TextBox ID="TxtNote2" runat="server" /> <asp:TextBox ID="TxtNote3" runat="server" /></td></tr>
<tr><td>序号:</td><td><asp:TextBox ID="TxtShowID" runat="server" /></td></tr>
<tr><td>分值:</td><td><asp:TextBox ID="TxtC1" runat="server" /> <asp:TextBox ID="TxtC2" runat="server" /> <asp:TextBox ID="TxtC3" runat="server" /> <asp:TextBox ID="TxtC4" runat="server" /> <asp:TextBox ID="TxtC5" runat="server" /> <asp:TextBox ID="TxtC6" runat="server" /></td></tr>
</table>
<asp:Button ID="Btn1" Text="确认增加" runat="server" />
<asp:Literal ID="LiteralScript" runat="server" />
</form>
</body>
</html>
