<%@ Page AutoEventWireup="false" Codebehind="ScoreAdmin_ScoreInfo.aspx.vb" Inherits="SchoolJw.ScoreAdmin_ScoreInfo" %>
<html>
<head><title>学生成绩输入</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form runat="server">
<h3><asp:Literal ID="LitTitle" Text="学生成绩输入" runat="server" /></h3>
<p>课程编号: <asp:Literal ID="LiteralNum" runat="server" /> 课程名称: <asp:Literal ID="LiteralfName" runat="server" /> 教师: <asp:Literal ID="LiteralTeacher" runat="server" /></p>
<p>学期: <asp:Literal ID="LiteralTerm" runat="server" /> 院系: <asp:Literal ID="LiteralYx" runat="server" /> 班级: <asp:Literal ID="LiteralClass" runat="server" /></p>
<p><asp:DropDownList ID="DrpSScore" runat="server">
<asp:ListItem Value="1">综合成绩</asp:ListItem>
<asp:ListItem Value="2">期末成绩</asp:ListItem>
<asp:ListItem Value="3">期中成绩</asp:ListItem>
<asp:ListItem Value="4">作业成绩</asp:ListItem>
<asp:ListItem Value="5">平时成绩</asp:ListItem>
</asp:DropDownList>
设为: <asp:TextBox ID="TxtSet" runat="server" /> <asp:Button ID="Button1" Text="填充" runat="server" />
复制到: <asp:DropDownList ID="DrpSScore1" runat="server">
<asp:ListItem Value="1">综合成绩</asp:ListItem>
<asp:ListItem Value="2">期末成绩</asp:ListItem>
<asp:ListItem Value="3">期中成绩</asp:ListItem>
<asp:ListItem Value="4">作业成绩</asp:ListItem>
<asp:ListItem Value="5">平时成绩</asp:ListItem>
</asp:DropDownList> <asp:Button ID="Button2" Text="复制" runat="server" /></p>
<p>按比例: <asp:TextBox ID="TxTCC" runat="server" />% 计入: <asp:DropDownList ID="DrpSScore2" runat="server">
<asp:ListItem Value="1">综合成绩</asp:ListItem>
<asp:ListItem Value="2">期末成绩</asp:ListItem>
<asp:ListItem Value="3">期中成绩</asp:ListItem>
<asp:ListItem Value="4">作业成绩</asp:ListItem>
<asp:ListItem Value="5">平时成绩</asp:ListItem>
</asp:DropDownList> <asp:Button ID="Button3" Text="计算" runat="server" /></p>
<p>综合成绩 = 平时 <asp:TextBox ID="TxtPs" runat="server" />% + 作业 <asp:TextBox ID="TxtZy" runat="server" />% + 期中 <asp:TextBox ID="TxtQZ" runat="server" />% + 期末 <asp:TextBox ID="TxtQM" runat="server" />% <asp:Button ID="Button4" Text="计算综合成绩" runat="server" /></p>
<asp:Button ID="BtnSave" Text="保存成绩" runat="server" />
<asp:DataGrid ID="DataArtList" AutoGenerateColumns="False" runat="server">
<Columns>
<asp:BoundColumn DataField="ID" HeaderText="ID" />
<asp:BoundColumn DataField="UserID" HeaderText="学号" />
<asp:BoundColumn DataField="UserName" HeaderText="姓名" />
<asp:TemplateColumn HeaderText="平时成绩"><ItemTemplate><asp:TextBox ID="Textbox5" Text='<%# DataBinder.Eval(Container.DataItem, "ScorePs") %>' runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="作业成绩"><ItemTemplate><asp:TextBox ID="Textbox4" Text='<%# DataBinder.Eval(Container.DataItem, "ScoreZy") %>' runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="期中成绩"><ItemTemplate><asp:TextBox ID="Textbox3" Text='<%# DataBinder.Eval(Container.DataItem, "ScoreQZ") %>' runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="期末成绩"><ItemTemplate><asp:TextBox ID="Textbox2" Text='<%# DataBinder.Eval(Container.DataItem, "ScoreQM") %>' runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="综合成绩"><ItemTemplate><asp:TextBox ID="Textbox1" Text='<%# DataBinder.Eval(Container.DataItem, "ScoreZH") %>' runat="server" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Literal ID="LiteralFY" runat="server" /> <asp:Literal ID="LitFc" runat="server" />
<p><asp:TextBox ID="TextBox1" runat="server" /> <asp:Button ID="BtnSearch" Text="搜索" runat="server" /></p>
<asp:Button ID="BtnSave1" Text="保存成绩" runat="server" />
<asp:Literal ID="LiteralScript" runat="server" />
</form>
</body>
</html>
