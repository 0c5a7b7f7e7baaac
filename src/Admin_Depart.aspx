<%@ Page AutoEventWireup="false" Codebehind="Admin_Depart.aspx.vb" Inherits="SchoolJw.Admin_Depart" %>
<html>
<head><title>院系设置</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form runat="server">
<h3><asp:Literal ID="LitTitle" Text="院系设置" runat="server" /><asp:Literal ID="LitFc" runat="server" /></h3>
<asp:DataGrid ID="DataArtList" AutoGenerateColumns="False" runat="server">
<Columns>
<asp:BoundColumn DataField="ID" HeaderText="ID" />
<asp:TemplateColumn HeaderText="选择"><ItemTemplate><asp:CheckBox ID="ChkSelect" ToolTip='<%# DataBinder.Eval(Container.DataItem, "ID") %>' runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="SkyDID" HeaderText="院系代码" />
<asp:BoundColumn DataField="SkyDepart" HeaderText="院系名称" />
<asp:BoundColumn DataField="ShowID" HeaderText="排序" />
<asp:TemplateColumn />
<asp:ButtonColumn Text="修改" CommandName="modify" HeaderText="修改" />
</Columns>
</asp:DataGrid>
<p><asp:Literal ID="LiteralFY" runat="server" /> <asp:TextBox ID="TextBox1" runat="server" /><asp:Button ID="BtnSearch" Text="查询" runat="server" /> <asp:Button ID="BtnDel" Text="删除所选" runat="server" /></p>
<p>增加院系: 名称 <asp:TextBox ID="TxtTerm1" runat="server" /> 排序 <asp:TextBox ID="TxtShowID1" runat="server" /> 代码 <asp:TextBox ID="TxtDID1" runat="server" /> <asp:Button ID="Btn1" Text="增加" runat="server" /></p>
<p>修改院系: 名称 <asp:TextBox ID="TxtTerm2" runat="server" /> 排序 <asp:TextBox ID="TxtShowID2" runat="server" /> 代码 <asp:TextBox ID="TxtDID2" runat="server" /> <asp:Button ID="Btn2" Text="修改" Enabled="False" runat="server" /></p>
<asp:Literal ID="LiteralScript" EnableViewState="False" runat="server" />
</form>
</body>
</html>
