''' <summary>
''' Covers login for each user type and what the index page then shows, plus the failure cases: a
''' wrong password or type, no session, and no current term. Also covers licence-key registration
''' staying in trial mode, and two small pages: Show.aspx with its contact fields, and WebForm1's
''' host fields. The shared constructor seeds the teacher and student that the tests log in with.
''' </summary>
Public Class LoginTests
    Shared Sub New()
        ' Runs once, before the first test of the class. Deleting first lets reruns start from the
        ' same two rows.
        Db.Sql("Delete From SkyTeacher Where UserID='T4a'; Delete From SkyStudent Where UserID='S4a';" &
               "Insert Into SkyTeacher(UserID,UserPwd,UserName) Values('T4a','tpw','王老师');" &
               "Insert Into SkyStudent(UserID,UserPwd,UserName,SkyClass) Values('S4a','spw','李同学','C4a')")
    End Sub

    <Fact>
    Public Sub EachUserTypeLogsInAndIndexShowsTheUser()
        ' Each entry gives user, password, type (3 admin, 2 teacher, 1 student) and the role label
        ' the index page must show.
        For Each Login As String() In {New String() {"admin", "admin", "3", "管理员"}, New String() {"T4a", "tpw", "2", "教师"}, New String() {"S4a", "spw", "1", "学生"}}
            Dim B As Browser = Browser.LoggedIn(Login(0), Login(1), CInt(Login(2)))
            Assert.Contains(Login(0), B.Html)
            Assert.Contains(Login(3), B.Html)
            Assert.Contains("示范学校", B.Html)
            Assert.Contains("2024-2025学年第一学期", B.Html)
            Assert.Contains("软件:</td><td>教务管理系统</td>", B.Html)
        Next
    End Sub

    <Fact>
    Public Sub LoginWithNoCurrentTermTakesTheFirstTerm()
        ' The current term IDs are saved as a comma list, so the Finally block restores them
        ' whatever the assertion does.
        Dim Current As String = Db.Sql("Select Group_Concat(ID) From SkyTerm Where SkyMain=1")
        Db.Sql("Update SkyTerm Set SkyMain=0")
        Try
            Assert.Contains("学期:</td><td>2024-2025学年第一学期</td>", Browser.LoggedIn("admin", "admin", 3).Html)
        Finally
            Db.Sql("Update SkyTerm Set SkyMain=1 Where ID In (" & Current & ")")
        End Try
    End Sub

    <Fact>
    Public Sub WrongPasswordOrWrongTypeSetsNothing()
        Dim B As New Browser()
        B.Open("/admin/Admin_Login.aspx")
        B.Submit("BtnLogin", "TxtUserName", "admin", "TxtUserPwd", "wrong", "DrpUserType", "3")
        Assert.Equal("教务管理系统提示您:用户名或密码错误,请重新输入！", Assert.Single(B.Alerts()))
        ' Valid teacher credentials under the student type must fail too.
        B.Submit("BtnLogin", "TxtUserName", "T4a", "TxtUserPwd", "tpw", "DrpUserType", "1")
        Assert.Single(B.Alerts())
        ' The not-logged-in text proves neither attempt left a session.
        B.Open("/admin/Index.aspx")
        Assert.Contains("请不要非法登录到后台", B.Html)
    End Sub

    <Fact>
    Public Sub PageBehindLoginPromptsWhenNobodyIsLoggedIn()
        Dim Html As String = New Browser().Open("/admin/Index.aspx")
        Assert.Contains("请不要非法登录到后台,或者您登录的时间太长,需要重新登录！", Html)
        Assert.Contains("window.location='/admin/admin_Login.aspx'", Html)
        Assert.DoesNotContain("<form", Html)
    End Sub

    <Fact>
    Public Sub RegisteringAKeyWritesTheLicenceFileAndAWrongKeyStaysTrial()
        Dim B As Browser = Browser.LoggedIn("admin", "admin", 3)
        Assert.Contains("试用版本", B.Html)
        Assert.True(IO.File.Exists(IO.Path.Combine(Browser.SiteDir, "lanvevan.Txt")))
        ' The key is stored lower-cased, and the site still reports the trial version afterwards.
        B.Submit("BtnSoftRet", "TxtSoftReg", "ABC123")
        Assert.Contains("系统已经把授权文件写入到本地文件内部了", B.Alerts()(0))
        Assert.Equal("abc123", IO.File.ReadAllText(IO.Path.Combine(Browser.SiteDir, "lanvevan.Lic")))
        B.Open("/admin/Index.aspx")
        Assert.Contains("试用版本", B.Html)
        Assert.DoesNotContain("正式版本", B.Html)
        Assert.Equal("1", Db.Sql("Select Count(*) From SkyOprLog Where OprTitle='软件注册'"))
    End Sub

    <Fact>
    Public Sub ShowAnswersTheChosenContactField()
        Dim B As New Browser()
        Assert.Contains("jiaowu@school.example", B.Open("/admin/Show.aspx?ID=1"))
        Assert.DoesNotContain("请在系统设置中填写邮箱密码", B.Open("/admin/Show.aspx?ID=2"))
        Assert.Contains("window.location='/admin/admin_Login.aspx'", B.Html)
        ' Anonymous visitors are sent to login for ID 2; only a logged-in admin sees its text.
        Assert.Contains("请在系统设置中填写邮箱密码", Browser.LoggedIn("admin", "admin", 3).Open("/admin/Show.aspx?ID=2"))
        Assert.Contains("技术支持：示范学校信息中心", B.Open("/admin/Show.aspx?ID=3"))
        Assert.Contains("smtp.school.example", B.Open("/admin/Show.aspx?ID=9"))
    End Sub

    <Fact>
    Public Sub WebForm1ResolvesTheHostWithoutItsPort()
        Dim B As New Browser()
        B.Open("/admin/WebForm1.aspx")
        B.Submit("Button1")
        Dim Fields As Dictionary(Of String, String) = B.FormFields()
        ' TextBox1 must echo the root's authority, that is host and port.
        Assert.Equal(New Uri(Browser.Root).Authority, Fields("TextBox1"))
        Assert.Equal("127.0.0.1", Fields("TextBox2"))
    End Sub
End Class
