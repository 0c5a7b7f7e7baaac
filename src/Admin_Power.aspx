<%@ Page AutoEventWireup="false" Codebehind="Admin_Power.aspx.vb" Inherits="SchoolJw.Admin_Power" %>
<html>
<head><title>管理员设置</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form runat="server">
<h3><asp:Literal ID="LitTitle" Text="管理员设置" runat="server" /><asp:Literal ID="LitFc" runat="server" /></h3>
<asp:DataGrid ID="DataArtList" AutoGenerateColumns="False" runat="server">
<Columns>
<asp:BoundColumn DataField="ID" HeaderText="ID" />
<asp:TemplateColumn HeaderText="选择"><ItemTemplate><asp:CheckBox ID="ChkSelect" ToolTip='<%# DataBinder.Eval(Container.DataItem, "ID") %>' runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="UserName" HeaderText="用户名" />
<asp:BoundColumn DataField="UserType" Visible="False" />
<asp:BoundColumn DataField="UserType" HeaderText="类型" />
<asp:TemplateColumn />
<asp:ButtonColumn Text="修改" CommandName="modify" HeaderText="修改" />
</Columns>
</asp:DataGrid>
<p><asp:Literal ID="LiteralFY" runat="server" /> <asp:TextBox ID="TextBox1" runat="server" /><asp:Button ID="BtnSearch" Text="查询" runat="server" /> <asp:Button ID="BtnDel" Text="删除所选" runat="server" /></p>
<p>增加管理员: 用户名 <asp:TextBox ID="TxtTerm1" runat="server" /> 密码 <asp:TextBox ID="TxtShowID1" runat="server" /> 类型 <asp:DropDownList ID="DropUserType1" runat="server" /> <asp:Button ID="Btn1" Text="增加" runat="server" /></p>
<p>修改管理员: 用户名 <asp:TextBox ID="TxtTerm2" runat="server" /> 密码 <asp:TextBox ID="TxtShowID2" runat="server" /> 类型 <asp:DropDownList ID="DropUserType2" runat="server" /> <asp:Button ID="Btn2" Text="修改" Enabled="False" runat="server" /></p>
<asp:Literal ID="LiteralScript" EnableViewState="False" runat="server" />
</form>
</body>
</html>
