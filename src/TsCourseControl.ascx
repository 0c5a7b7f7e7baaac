<%@ Control AutoEventWireup="false" Codebehind="TsCourseControl.ascx.vb" Inherits="SchoolJw.TsCourseControl" %>
<asp:Literal ID="LitCourse" runat="server" />
