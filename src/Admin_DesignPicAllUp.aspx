<%@ Page AutoEventWireup="false" Codebehind="Admin_DesignPicAllUp.aspx.vb" Inherits="SchoolJw.Admin_DesignPicAllUp" %>
<html>
<head><title>上传风格图片</title><script type="text/javascript" src="js/AdminSkinDot.js"></script></head>
<body>
<form enctype="multipart/form-data" runat="server">
<table>
<tr><td>风格:</td><td><asp:Literal ID="Literalinfo" runat="server" /></td></tr>
<tr><td>保存位置:</td><td><asp:TextBox ID="TxtPSave" ReadOnly="true" runat="server" /></td></tr>
<tr><td>图片:</td><td><input type="file" id="m_file" runat="server" /></td></tr>
</table>
<asp:Button ID="BtnUp" Text="上传" runat="server" />
<p><asp:Literal ID="LiteralImg" runat="server" /></p>
<asp:Literal ID="LiteralScript" runat="server" />
</form>
</body>
</html>
