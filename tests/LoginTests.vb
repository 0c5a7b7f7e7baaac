Public Class LoginTests
    <Fact>
    Public Sub AdministratorLogsInAndIndexShowsHim()
        Dim B As Browser = Browser.LoggedIn("admin", "admin", 3)
        Assert.Contains("管理员", B.Html)
        Assert.Contains("示范学校", B.Html)
    End Sub
End Class
