<%@ Page AutoEventWireup="false" Codebehind="TeacherCxjgListImages.aspx.vb" Inherits="SchoolJw.TeacherCxjgListImages" %>
<%@ Register TagPrefix="sky" Namespace="SchoolJw" Assembly="SchoolJw" %>
<html>
<head><title>评价明细</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form runat="server">
<h3>评价明细<asp:Literal ID="LitTitle" runat="server" /></h3>
<p><sky:GDIChart ID="GDIChartImages" runat="server" /></p>
<p><asp:Literal ID="LiteralLink" runat="server" /></p>
<p><asp:TextBox ID="TextBox1" runat="server" /> <asp:Button ID="BtnSearch" Text="查询" runat="server" /><asp:Literal ID="LitFc" runat="server" /></p>
<asp:DataGrid ID="DataArtList" AutoGenerateColumns="False" runat="server">
<Columns>
<asp:TemplateColumn HeaderText="选择"><ItemTemplate><asp:CheckBox ID="ChkSelect" ToolTip='<%# DataBinder.Eval(Container.DataItem, "ID") %>' runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="ID" HeaderText="ID" />
<asp:BoundColumn DataField="SkyCID" HeaderText="课程编号" />
<asp:BoundColumn DataField="SkyCName" HeaderText="课程名称" />
<asp:BoundColumn DataField="InUserID" HeaderText="评价人ID" />
<asp:BoundColumn DataField="InUserName" HeaderText="评价人" />
<asp:BoundColumn DataField="SkyCorseInt" HeaderText="总分" />
<asp:BoundColumn DataField="SkyTime" HeaderText="时间" />
<asp:BoundColumn DataField="SkyIP" HeaderText="IP" />
<asp:BoundColumn DataField="InUserType" HeaderText="身份" />
</Columns>
</asp:DataGrid>
<p><asp:Literal ID="LiteralFY" runat="server" /></p>
<p><asp:Button ID="BtnDel" Text="删除所选" runat="server" /> <asp:Button ID="BtnExcel" Text="导出Excel" runat="server" /></p>
<asp:Literal ID="LiteralScript" runat="server" />
</form>
</body>
</html>
