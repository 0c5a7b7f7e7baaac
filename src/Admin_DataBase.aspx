<%@ Page AutoEventWireup="false" Codebehind="Admin_DataBase.aspx.vb" Inherits="SchoolJw.Admin_DataBase" %>
<html>
<head><title>数据库管理</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form runat="server">
<h3><asp:Literal ID="LitTitle" Text="数据库管理" runat="server" /><asp:Literal ID="LitFc" runat="server" /><asp:Literal ID="LiteralFY" runat="server" /></h3>
<p><asp:Button ID="ButtonBf" Text="备份数据库" runat="server" /> <asp:Literal ID="LiteralBF" runat="server" /></p>
<p><asp:Button ID="btncsh" Text="初始化数据" runat="server" /> <asp:Button ID="btnys" Text="压缩数据库" runat="server" /></p>
<p>SQL语句:<br /><asp:TextBox ID="TxtSql" TextMode="MultiLine" Rows="4" Columns="60" runat="server" /><br /><asp:Button ID="BtnSql" Text="执行" runat="server" /> <asp:TextBox ID="TextBox1" runat="server" /><asp:Button ID="BtnSearch" Text="查询" runat="server" /></p>
<asp:DataGrid ID="DataGridSql" runat="server" />
<asp:Literal ID="LiteralScript" EnableViewState="False" runat="server" />
</form>
</body>
</html>
