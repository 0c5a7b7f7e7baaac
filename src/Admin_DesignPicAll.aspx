<%@ Page AutoEventWireup="false" Codebehind="Admin_DesignPicAll.aspx.vb" Inherits="SchoolJw.Admin_DesignPicAll" %>
<html>
<head><title>风格图片</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form runat="server">
<p>请选择风格:</p>
<asp:RadioButtonList ID="RadList" runat="server" />
<asp:Button ID="BtnOk" Text="下一步,上传图片" runat="server" />
</form>
</body>
</html>
