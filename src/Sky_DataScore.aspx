<%@ Page AutoEventWireup="false" Codebehind="Sky_DataScore.aspx.vb" Inherits="SchoolJw.StudentScore" %>
<html>
<head><title>我的成绩</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form runat="server">
<h3><asp:Literal ID="LitTitle" Text="我的成绩" runat="server" /></h3>
<asp:DataGrid ID="DataArtList" AutoGenerateColumns="False" runat="server">
<Columns>
<asp:BoundColumn DataField="ID" HeaderText="ID" />
<asp:BoundColumn DataField="SkyCName" HeaderText="课程名称" />
<asp:BoundColumn DataField="SkyCID" HeaderText="课程编号" />
<asp:BoundColumn DataField="UserName" HeaderText="教师" />
<asp:BoundColumn DataField="SkyRoom" HeaderText="教室" />
<asp:BoundColumn DataField="SkyTerm" HeaderText="学期" />
<asp:BoundColumn DataField="SkyDID" HeaderText="院系" />
<asp:BoundColumn DataField="SkyClass" HeaderText="班级" />
<asp:BoundColumn DataField="SkyCNote" HeaderText="备注" />
<asp:BoundColumn HeaderText="综合成绩" />
</Columns>
</asp:DataGrid>
<asp:Literal ID="LiteralFY" runat="server" /> <asp:Literal ID="LitFc" runat="server" />
<p><asp:LinkButton ID="BtnFirst" Text="首页" runat="server" /> <asp:LinkButton ID="BtnPre" Text="上一页" runat="server" /> <asp:LinkButton ID="BtnNext" Text="下一页" runat="server" /> <asp:LinkButton ID="BtnLast" Text="尾页" runat="server" />
<asp:TextBox ID="TxtPage" runat="server" /> <asp:Button ID="BtnGo" Text="转到" runat="server" /></p>
<p><asp:TextBox ID="TextBox1" runat="server" /> <asp:Button ID="BtnSearch" Text="搜索" runat="server" /> <asp:TextBox ID="TxtSql" Visible="False" runat="server" /></p>
<asp:Literal ID="LiteralScript" runat="server" />
</form>
</body>
</html>
