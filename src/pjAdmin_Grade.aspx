<%@ Page AutoEventWireup="false" Codebehind="pjAdmin_Grade.aspx.vb" Inherits="SchoolJw.pjAdmin_Grade" %>
<html>
<head><title>评价等级设置</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form runat="server">
<h3>评价等级设置<asp:Literal ID="LitTitle" runat="server" /></h3>
<p><asp:TextBox ID="TextBox1" runat="server" /> <asp:Button ID="BtnSearch" Text="查询" runat="server" /><asp:Literal ID="LitFc" runat="server" /></p>
<asp:DataGrid ID="DataArtList" AutoGenerateColumns="False" runat="server">
<Columns>
<asp:BoundColumn DataField="ID" HeaderText="ID" />
<asp:TemplateColumn HeaderText="选择"><ItemTemplate><asp:CheckBox ID="ChkSelect" ToolTip='<%# DataBinder.Eval(Container.DataItem, "ID") %>' runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="SkyNum" HeaderText="分数线" />
<asp:BoundColumn DataField="SkyGrade" HeaderText="等级" />
<asp:BoundColumn DataField="SkyInfo" HeaderText="说明" />
<asp:BoundColumn DataField="SkyIMG" HeaderText="图片" />
<asp:ButtonColumn CommandName="Modify" Text="修改" HeaderText="修改" />
</Columns>
</asp:DataGrid>
<p><asp:Literal ID="LiteralFY" runat="server" /></p>
<p><asp:Button ID="BtnDel" Text="删除所选" runat="server" /></p>
<table>
<tr><td>等级:</td><td><asp:TextBox ID="TxtGrade" runat="server" /></td></tr>
<tr><td>分数线:</td><td><asp:TextBox ID="TxtNum" runat="server" /></td></tr>
<tr><td>说明:</td><td><asp:TextBox ID="TxtNote" runat="server" /></td></tr>
<tr><td>图片:</td><td><asp:TextBox ID="TxtIMG" runat="server" /></td></tr>
</table>
<asp:Button ID="Btn1" Text="确认增加" runat="server" />
<asp:Literal ID="LiteralScript" runat="server" />
</form>
</body>
</html>
