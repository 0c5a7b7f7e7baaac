<%@ Page AutoEventWireup="false" Codebehind="KillApplication.aspx.vb" Inherits="SchoolJw.Admin_KillApplication" %>
<html>
<head><title>进程管理</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form runat="server">
<p><asp:Button ID="BtnList" Text="列出进程" runat="server" /> <asp:DropDownList ID="DrpList" runat="server" /> <asp:Button ID="BtnDel" Text="停止进程" runat="server" /></p>
<p><asp:Literal ID="LitMsg" runat="server" /></p>
</form>
</body>
</html>
