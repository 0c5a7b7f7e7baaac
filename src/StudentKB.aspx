<%@ Page AutoEventWireup="false" Codebehind="StudentKB.aspx.vb" Inherits="SchoolJw.StudentKB" %>
<%@ Register TagPrefix="uc1" TagName="TsCourseControl" Src="TsCourseControl.ascx" %>
<html>
<head><title>课程表</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form runat="server">
<uc1:TsCourseControl ID="TsCourseControl1" runat="server" />
<asp:Literal ID="LiteralScript" runat="server" />
</form>
</body>
</html>
