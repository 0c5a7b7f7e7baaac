Public Class TsCourseControl
    Inherits System.Web.UI.UserControl
    Public SchoolName, TermName, TermNameInfo, TsName, TsNameInfo As String
    Public Sub GetClassCouser(ByVal TermIDInfo As String, ByVal Mdid As String)
    End Sub
End Class
