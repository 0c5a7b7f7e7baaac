<%@ Page AutoEventWireup="false" Codebehind="WebForm1.vb" Inherits="SchoolJw.WebForm1" %>
<html>
<head><title>域名解析</title></head>
<body>
<form runat="server">
<p>域名: <asp:TextBox ID="TextBox1" runat="server" /></p>
<p>IP地址: <asp:TextBox ID="TextBox2" runat="server" /></p>
<asp:Button ID="Button1" Text="解析" runat="server" />
</form>
</body>
</html>
