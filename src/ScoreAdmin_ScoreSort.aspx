<%@ Page AutoEventWireup="false" Codebehind="ScoreAdmin_ScoreSort.aspx.vb" Inherits="SchoolJw.ScoreAdmin_ScoreSort" %>
<html>
<head><title>学生成绩排序</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form runat="server">
<h3><asp:Literal ID="LitTitle" Text="学生成绩排序" runat="server" /></h3>
<p>课程编号: <asp:Literal ID="LiteralNum" runat="server" /> 课程名称: <asp:Literal ID="LiteralfName" runat="server" /> 教师: <asp:Literal ID="LiteralTeacher" runat="server" /></p>
<p>学期: <asp:Literal ID="LiteralTerm" runat="server" /> 院系: <asp:Literal ID="LiteralYx" runat="server" /> 班级: <asp:Literal ID="LiteralClass" runat="server" /></p>
<asp:Button ID="BtnExecl" Text="导出到Excel" runat="server" />
<asp:DataGrid ID="DataArtList" AutoGenerateColumns="False" AllowSorting="True" runat="server">
<Columns>
<asp:BoundColumn DataField="UserID" HeaderText="学号" SortExpression="UserID" />
<asp:BoundColumn DataField="UserName" HeaderText="姓名" SortExpression="UserName" />
<asp:BoundColumn DataField="ScorePs" HeaderText="平时成绩" SortExpression="ScorePs" />
<asp:BoundColumn DataField="ScoreZy" HeaderText="作业成绩" SortExpression="ScoreZy" />
<asp:BoundColumn DataField="ScoreQZ" HeaderText="期中成绩" SortExpression="ScoreQZ" />
<asp:BoundColumn DataField="ScoreQM" HeaderText="期末成绩" SortExpression="ScoreQM" />
<asp:BoundColumn DataField="ScoreZH" HeaderText="综合成绩" SortExpression="ScoreZH" />
</Columns>
</asp:DataGrid>
<asp:Literal ID="LiteralFY" runat="server" /> <asp:Literal ID="LitFc" runat="server" />
<p><asp:TextBox ID="TextBox1" runat="server" /> <asp:Button ID="BtnSearch" Text="搜索" runat="server" /></p>
<asp:Literal ID="LiteralScript" runat="server" />
</form>
</body>
</html>
