<%@ Page AutoEventWireup="false" Codebehind="BoxOut.aspx.vb" Inherits="SchoolJw.BoxOut" %>
<html>
<head><title>内部信箱</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form runat="server">
<h3><asp:Literal ID="LiteralInfo" runat="server" /></h3>
<asp:DataGrid ID="DataArtList" AutoGenerateColumns="False" runat="server">
<Columns>
<asp:TemplateColumn HeaderText="选择"><ItemTemplate><asp:CheckBox ID="ChkSelect" ToolTip='<%# DataBinder.Eval(Container.DataItem, "ID") %>' runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:HyperLinkColumn HeaderText="标题" DataTextField="SkyName" DataNavigateUrlField="ID" DataNavigateUrlFormatString="DisplayEmail.aspx?ID={0}" />
<asp:BoundColumn HeaderText="状态" DataField="SkyRead" />
<asp:BoundColumn HeaderText="发件人" DataField="SkyFrom" />
<asp:BoundColumn HeaderText="收件人" DataField="SkyTo" />
<asp:BoundColumn HeaderText="时间" DataField="SkyTime" />
</Columns>
</asp:DataGrid>
<asp:Literal ID="LiteralFY" runat="server" />
<asp:Button ID="BtnDel" Text="删除" runat="server" />
<asp:Literal ID="LiteralScript" runat="server" />
</form>
</body>
</html>
