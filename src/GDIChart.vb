Public Class GDIChart
    Inherits System.Web.UI.WebControls.WebControl
    Public Sub ShowIMGInfo(ByVal Cfg As String, ByVal Ucf() As String, ByVal Uct() As String)
    End Sub
End Class
