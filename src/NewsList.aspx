<%@ Page AutoEventWireup="false" Codebehind="NewsList.aspx.vb" Inherits="SchoolJw.NewsList" %>
<html>
<head><title>新闻列表</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form runat="server">
<asp:DataGrid ID="DataArtList" AutoGenerateColumns="False" runat="server">
<Columns>
<asp:HyperLinkColumn HeaderText="标题" DataTextField="SkyName" DataNavigateUrlField="ID" DataNavigateUrlFormatString="DisplayInfo.aspx?ID={0}" />
<asp:BoundColumn HeaderText="发布人" DataField="SkyUser" />
<asp:BoundColumn HeaderText="时间" DataField="SkyTime" />
<asp:BoundColumn HeaderText="浏览" DataField="Flux" />
</Columns>
</asp:DataGrid>
<asp:Literal ID="LiteralFY" runat="server" />
</form>
</body>
</html>
