<%@ Page AutoEventWireup="false" Codebehind="Student.aspx.vb" Inherits="SchoolJw.Student" %>
<html>
<head><title>学生</title></head>
<body>
<form runat="server">
</form>
</body>
</html>
