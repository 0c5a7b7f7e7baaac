Public Class SettingsTests
    Private Const Ok As String = "教务管理系统提示您:修改系统设置成功!"
    Private Const Fail As String = "教务管理系统提示您:修改过程中出现问题,修改失败!"
    ''' <summary>
    ''' Seeded Skyadmin state the tests expect; SHave holds one 1/0 flag per module, joined by "|".
    ''' </summary>
    Private Const SeedAdmin As String = "Update Skyadmin Set SchoolName='示范学校',SPage=10,Sreg=1,SHave='1|1|1',SBanquan='版权所有 示范学校教务处'"
    Private Const SeedTop As String = "Update SkyTop Set SkyAdminName='教务管理系统',SkyInfo='欢迎使用示范学校教务管理系统'"

    <Fact>
    Public Sub DesignSavesTheSettingsAndTheSession()
        Dim B As Browser = Browser.LoggedIn("admin", "admin", 3)
        ' Log rows with this title before the save; the count must grow by exactly one.
        Dim Logs As Integer = CInt(Db.Sql("select count(*) from SkyOprLog where OprTitle='修改系统设置成功!'"))
        Try
            B.Open("/admin/Design.aspx")
            Assert.Contains("value=""示范学校""", B.Html)
            ' Checkbox $1 is ticked because the second flag of SHave is 1.
            Assert.Contains("name=""ChkSelect$1"" checked=""checked""", B.Html)
            B.Submit("BtnOk", "TxtSName", "设置学校", "TxtPage", "15", "Sreg", "RadNo",
                     "ChkSelect$1", Nothing, "TxtBanquan", "<b>版权</b>")
            Assert.Equal({Ok}, B.Alerts())
            Assert.Equal("设置学校|15|0|1|0|1|<b>版权</b>", Db.Sql("select SchoolName,SPage,Sreg,SHave,SBanquan from Skyadmin"))
            Assert.Equal(Logs + 1, CInt(Db.Sql("select count(*) from SkyOprLog where OprTitle='修改系统设置成功!'")))
            ' Index.aspx shows the new name, so the save also updated the session.
            B.Open("/admin/Index.aspx")
            Assert.Contains("设置学校", B.Html)
            B.Open("/admin/Design.aspx")
            Assert.Contains("name=""ChkSelect$1"" />", B.Html)
            Assert.Contains("id=""RadNo"" type=""radio"" name=""Sreg"" value=""RadNo"" checked=""checked""", B.Html)
        Finally
            Db.Sql(SeedAdmin)
        End Try
    End Sub

    <Fact>
    Public Sub DesignShowsAModuleAddedAfterTheFlagsUnticked()
        ' A fourth module, added while SHave still holds three flags.
        Db.Sql("insert into SkyMainFunc(FID,FInfo,FDir) values(99,'新模块','Style/99/')")
        Try
            Dim B As Browser = Browser.LoggedIn("admin", "admin", 3)
            B.Open("/admin/Design.aspx")
            Assert.Contains("name=""ChkSelect$2"" checked=""checked""", B.Html)
            ' The new module's box, $3, is unticked because SHave has no flag for it.
            Assert.Contains("name=""ChkSelect$3"" />", B.Html)
        Finally
            Db.Sql("delete from SkyMainFunc where FID=99")
        End Try
    End Sub

    <Fact>
    Public Sub DesignRefusesAPageSizeThatIsNotANumber()
        Dim B As Browser = Browser.LoggedIn("admin", "admin", 3)
        Dim Logs As Integer = CInt(Db.Sql("select count(*) from SkyOprLog where OprTitle='修改过程中出现问题,修改失败!'"))
        Try
            B.Open("/admin/Design.aspx")
            ' A page size that is not a number makes the save fail.
            B.Submit("BtnOk", "TxtSName", "未存学校", "TxtPage", "abc")
            Assert.Equal({Fail}, B.Alerts())
            ' Skyadmin keeps every seeded value, including the Sgstudent and Sgteacher columns.
            Assert.Equal("示范学校|10|1|1", Db.Sql("select SchoolName,SPage,Sgstudent,Sgteacher from Skyadmin"))
            Assert.Equal(Logs + 1, CInt(Db.Sql("select count(*) from SkyOprLog where OprTitle='修改过程中出现问题,修改失败!'")))
            ' the session keeps the saved school name and page size
            B.Open("/admin/Index.aspx")
            Assert.Contains("示范学校", B.Html)
            Assert.DoesNotContain("未存学校", B.Html)
        Finally
            Db.Sql(SeedAdmin)
        End Try
    End Sub

    <Fact>
    Public Sub DesignAndTopEditAreForTheAdministratorOnly()
        ' Delete before insert makes the teacher row repeatable across runs.
        Db.Sql("delete from SkyTeacher where UserID='T11a'; insert into SkyTeacher(UserID,UserPwd,UserName) values('T11a','p11','设置教师')")
        Dim T As Browser = Browser.LoggedIn("T11a", "p11", 2)
        For Each Page As String In {"/admin/Design.aspx", "/admin/TopEdit.aspx"}
            T.Open(Page)
            ' Alerts returns a list, so Contains looks for this exact alert among them.
            Assert.Contains("教务管理系统提示您:系统提示您:对不起,该界面必须是管理员才能使用,您的权限不能操作！", T.Alerts())
            Assert.DoesNotContain("<form", T.Html)
            ' An anonymous Browser gets only a script redirect to the login page, never the form.
            Dim Anyone As New Browser()
            Anyone.Open(Page)
            Assert.Contains("window.location='/admin/admin_Login.aspx'", Anyone.Html)
            Assert.DoesNotContain("<form", Anyone.Html)
        Next
    End Sub

    <Fact>
    Public Sub TopEditSavesTheHeaderAsHtml()
        Dim B As Browser = Browser.LoggedIn("admin", "admin", 3)
        ' LIKE matches the start of the success message used as the log title.
        Dim Logs As Integer = CInt(Db.Sql("select count(*) from SkyOprLog where OprTitle like '恭喜您，修改后台顶部%'"))
        Try
            B.Open("/admin/TopEdit.aspx")
            Assert.Contains("value=""教务管理系统""", B.Html)
            ' The header text contains apostrophes and a comma, so the stored form shows how they
            ' are rewritten.
            B.Submit("BtnModify", "TextBox3", "新后台名称", "TextBox4", "<b>新通知</b><a href='x.aspx'>一,二</a>")
            Assert.Equal({"教务管理系统提示您:恭喜您，修改后台顶部设置信息成功，重新登陆后台即可生效！"}, B.Alerts())
            Assert.Contains("window.location='Default.aspx'", B.Html)
            ' the code drops apostrophes and turns commas into 、
            Assert.Equal("/admin/Style/Open/Logo.gif|/|新后台名称|<b>新通知</b><a href=x.aspx>一、二</a>",
                         Db.Sql("select SkyLogo,SkyURL,SkyAdminName,SkyInfo from SkyTop"))
            Assert.Equal(Logs + 1, CInt(Db.Sql("select count(*) from SkyOprLog where OprTitle like '恭喜您，修改后台顶部%'")))
        Finally
            Db.Sql(SeedTop)
        End Try
    End Sub

    <Fact>
    Public Sub TopShowsTheUserAndTheSavedHeader()
        Try
            ' The update runs inside Try, so Finally restores SkyTop even if it or a later step
            ' fails.
            Db.Sql("Update SkyTop Set SkyAdminName='顶部名称',SkyInfo='<i>顶部通知</i>'")
            Dim B As Browser = Browser.LoggedIn("admin", "admin", 3)
            B.Open("/admin/Top.aspx")
            Assert.Contains("当前用户: admin", B.Html)
            Assert.Contains("<a href=""/"" target=""_blank"" title=""顶部名称""><img src=""/admin/Style/Open/Logo.gif""", B.Html)
            Assert.Contains("SoftTopParentName('顶部名称');", B.Html)
            Assert.Contains("<i>顶部通知</i>", B.Html)
            Assert.Contains("技术支持：示范学校信息中心", B.Html)
            ' Open returns the page text, so a fresh anonymous Browser can be checked inline.
            Assert.Contains("window.location='/admin/admin_Login.aspx'", New Browser().Open("/admin/Top.aspx"))
        Finally
            Db.Sql(SeedTop)
        End Try
    End Sub

    <Fact>
    Public Sub StylePageSendsTheChosenStyleToTheUpload()
        Dim B As Browser = Browser.LoggedIn("admin", "admin", 3)
        B.Open("/admin/Admin_DesignPicAll.aspx")
        ' Db.Sql returns one row per line, so splitting on line feed yields every module's FDir.
        For Each Dir As String In Db.Sql("select FDir from SkyMainFunc order by FID").Split(ChrW(10))
            Assert.Contains("<img Src='" & Dir & "Images/Top.jpg'", B.Html)
        Next
        ' Style 1 is checked by default.
        Assert.Contains("value=""1"" checked=""checked""", B.Html)
        B.Submit("BtnOk", "RadList", "2")
        ' HttpClient follows the redirect, so Url ends on the upload page for the chosen style.
        Assert.EndsWith("/Admin_DesignPicAllUp.aspx?ID=2", B.Url.ToString())
        Assert.Contains("清新绿色风格", B.Html)
        Assert.Contains("value=""Style/02/Images/Top.jpg""", B.Html)
    End Sub

    <Fact>
    Public Sub UploadSavesTheStylePicture()
        ' The picture of style 03 inside the site folder; its bytes are saved first so Finally can
        ' put them back.
        Dim Pic As String = System.IO.Path.Combine(Browser.SiteDir, "Style/03/Images/Top.jpg")
        Dim Before As Byte() = System.IO.File.ReadAllBytes(Pic)
        Dim Jpeg As Byte() = {&HFF, &HD8, &HFF, &HE0, 1, 2, 3, &HFF, &HD9}
        Try
            Dim B As Browser = Browser.LoggedIn("admin", "admin", 3)
            B.Open("/admin/Admin_DesignPicAllUp.aspx?ID=3")
            ' The upload replaces the picture with exactly the posted bytes.
            Upload(B, "top.jpg", Jpeg)
            Assert.Equal({"教务管理系统提示您:上传风格图片成功!"}, B.Alerts())
            Assert.Equal(Jpeg, System.IO.File.ReadAllBytes(Pic))
            Assert.Contains("<img Src='Style/03/Images/Top.jpg'", B.Html)
        Finally
            System.IO.File.WriteAllBytes(Pic, Before)
        End Try
    End Sub

    <Fact>
    Public Sub UploadNeedsAStyleAndAFile()
        ' Style 01's picture, which the failing uploads must leave unchanged.
        Dim Pic As String = System.IO.Path.Combine(Browser.SiteDir, "Style/01/Images/Top.jpg")
        Dim Before As Byte() = System.IO.File.ReadAllBytes(Pic)
        Dim B As New Browser()
        B.Open("/admin/Admin_DesignPicAllUp.aspx?ID=1")
        ' An empty file name and no bytes are refused.
        Upload(B, "", {})
        Assert.Equal({"教务管理系统提示您:请选择风格并选择要上传的图片!"}, B.Alerts())
        ' ID 99 is not a style; the page shows no picture, and an upload is refused with the same
        ' alert.
        B.Open("/admin/Admin_DesignPicAllUp.aspx?ID=99")
        Assert.DoesNotContain("<img", B.Html)
        Upload(B, "top.jpg", {1, 2, 3})
        Assert.Equal({"教务管理系统提示您:请选择风格并选择要上传的图片!"}, B.Alerts())
        Assert.Equal(Before, System.IO.File.ReadAllBytes(Pic))
    End Sub

    ' Posts the current page's form as multipart/form-data, as a browser does, with a file in m_file.
    Private Shared Sub Upload(ByVal B As Browser, ByVal FileName As String, ByVal Bytes As Byte())
        ' The body is multipart, so form fields and the file travel as separate parts.
        Dim Body As New System.Net.Http.MultipartFormDataContent()
        Dim Fields As Dictionary(Of String, String) = B.FormFields()
        Fields("BtnUp") = "x"
        For Each F As KeyValuePair(Of String, String) In Fields
            Dim Part As New System.Net.Http.StringContent(F.Value)
            ' StringContent adds a text/plain content type; removing it makes each part look like
            ' a plain browser field.
            Part.Headers.ContentType = Nothing
            ' The field name is quoted, as a browser quotes it in the part header.
            Body.Add(Part, """" & F.Key & """")
        Next
        Dim File As New System.Net.Http.ByteArrayContent(Bytes)
        ' Headers set by hand give the file part the name m_file and the chosen file name, which
        ' may be empty.
        File.Headers.Add("Content-Disposition", "form-data; name=""m_file""; filename=""" & FileName & """")
        File.Headers.Add("Content-Type", "image/jpeg")
        Body.Add(File)
        ' The form action is HTML-decoded and resolved against the current URL, as Submit does.
        Dim Action As String = System.Text.RegularExpressions.Regex.Match(B.Html, "<form[^>]*action=""([^""]*)""").Groups(1).Value
        Dim Answer As System.Net.Http.HttpResponseMessage = B.Client.PostAsync(New Uri(B.Url, System.Net.WebUtility.HtmlDecode(Action)), Body).Result
        ' Url and Html are set here just as Take would set them, so later Alerts and FormFields
        ' read the upload's answer.
        B.Url = Answer.RequestMessage.RequestUri
        B.Html = Answer.Content.ReadAsStringAsync().Result
    End Sub
End Class
