<%@ Application Inherits="SchoolJw.Global" %>
