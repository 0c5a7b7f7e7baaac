''' <summary>Term, Admin_Depart, Admin_Power, Admin_DataBase and KillApplication, as the administrator.</summary>
Public Class AdminPagesTests
    ''' <summary>
    ''' The prefix that every alert asserted in these tests begins with; each assertion appends the
    ''' page's own message.
    ''' </summary>
    Private Const Ok As String = "教务管理系统提示您:"

    ''' <summary>
    ''' Logs in as the seeded administrator with user type 3 and opens the page in that session.
    ''' </summary>
    Private Shared Function Admin(ByVal Page As String) As Browser
        Dim B As Browser = Browser.LoggedIn("admin", "admin", 3)
        B.Open(Page)
        Return B
    End Function

    ''' <summary>The grid row (tr) that holds Text.</summary>
    Private Shared Function Row(ByVal B As Browser, ByVal Text As String) As String
        ' The (?!</tr>) guard keeps the match inside a single row, so the group holds only the
        ' first tr that contains Text and never runs on from an earlier row.
        Dim M = System.Text.RegularExpressions.Regex.Match(B.Html, "<tr[^>]*>((?:(?!</tr>).)*" & System.Text.RegularExpressions.Regex.Escape(Text) & ".*?)</tr>", System.Text.RegularExpressions.RegexOptions.Singleline)
        Assert.True(M.Success, Text & " not in the grid")
        Return M.Groups(1).Value
    End Function

    ''' <summary>The postback target of the row's N-th link (0 = first).</summary>
    Private Shared Function Link(ByVal B As Browser, ByVal Text As String, ByVal N As Integer) As String
        ' Grid links write their postback target between HTML-encoded quotes (&#39;), and the
        ' pattern captures it. N counts links within that one row.
        Return System.Text.RegularExpressions.Regex.Matches(Row(B, Text), "__doPostBack\(&#39;([^&]+)&#39;")(N).Groups(1).Value
    End Function

    Private Shared Function Box(ByVal B As Browser, ByVal Text As String) As String
        ' The row's checkbox name; posting it with on ticks that row.
        Return System.Text.RegularExpressions.Regex.Match(Row(B, Text), "type=""checkbox"" name=""([^""]+)""").Groups(1).Value
    End Function

    Private Shared Function NewID(ByVal Table As String, ByVal Cols As String, ByVal Values As String) As String
        ' The insert and last_insert_rowid() go in one Db.Sql call, so the ID returned is that of
        ' the row just inserted.
        Return Db.Sql("insert into " & Table & "(" & Cols & ") values(" & Values & "); select last_insert_rowid();")
    End Function

    ' ---- Term.aspx ----
    <Fact>
    Public Sub TermIsAddedAndListed()
        Dim B As Browser = Admin("/admin/Term.aspx")
        ' On the add form, TxtTerm1 takes the term name and TxtShowID1 its display order.
        B.Submit("Btn1", "TxtTerm1", "T5x学期甲", "TxtShowID1", "7")
        Assert.Equal(Ok & "增加学期信息成功!", B.Alerts().Single())
        ' A new term is stored with SkyMain 0, so adding a term never makes it the default.
        Assert.Equal("7|0", Db.Sql("select ShowID, SkyMain from SkyTerm where SkyTerm='T5x学期甲'"))
        ' The test expects page 99 to list the new term even though there are far fewer pages.
        B.Open("/admin/Term.aspx?currentpage=99")
        Assert.Contains("［非默认学期］", Row(B, "T5x学期甲"))
        Assert.Contains("页数:[", B.Html)
        ' Cleanup here runs only if every assertion passed; a failure leaves the row in the table.
        Db.Sql("delete from SkyTerm where SkyTerm='T5x学期甲'")
    End Sub

    <Fact>
    Public Sub DefaultTermIsPickedAndSavedAndStaysTheDefault()
        Dim ID As String = NewID("SkyTerm", "SkyTerm,ShowID,SkyMain", "'T5x学期乙',8,1")
        Dim B As Browser = Admin("/admin/Term.aspx?currentpage=99")
        ' The row's first link loads it into the edit fields TxtTerm2 and TxtShowID2.
        B.PostBack(Link(B, "T5x学期乙", 0), "")
        Assert.Equal("T5x学期乙", B.FormFields()("TxtTerm2"))
        Assert.Equal("8", B.FormFields()("TxtShowID2"))
        B.Submit("Btn2", "TxtTerm2", "T5x学期丙", "TxtShowID2", "9")
        Assert.Equal(Ok & "修改学期成功!", B.Alerts().Single())
        ' SkyMain stays 1 after the save, so editing the default term keeps it the default.
        Assert.Equal("T5x学期丙|9|1", Db.Sql("select SkyTerm, ShowID, SkyMain from SkyTerm where ID=" & ID))
        Db.Sql("delete from SkyTerm where ID=" & ID)
    End Sub

    <Fact>
    Public Sub ChosenTermBecomesTheDefaultAndTheSessionTerm()
        Dim ID As String = NewID("SkyTerm", "SkyTerm,ShowID,SkyMain", "'T5x学期丁',9,0")
        Try
            Dim B As Browser = Admin("/admin/Term.aspx?currentpage=99")
            B.PostBack(Link(B, "T5x学期丁", 0), "")
            Assert.Contains("［默认学期］", Row(B, "T5x学期丁"))
            ' group_concat over SkyMain=1 returning only the new ID shows that choosing a term
            ' clears the mark from every other term.
            Assert.Equal(ID, Db.Sql("select group_concat(ID) from SkyTerm where SkyMain=1"))
            ' The term's name appears on Index.aspx, so choosing a default also replaces the
            ' session term.
            B.Open("/admin/Index.aspx")
            Assert.Contains("T5x学期丁", B.Html)
        Finally
            ' This runs even when an assertion fails. (ID=1) is 1 only for term 1, so term 1
            ' becomes the single default again.
            Db.Sql("update SkyTerm set SkyMain=(ID=1); delete from SkyTerm where ID=" & ID)
        End Try
    End Sub

    <Fact>
    Public Sub CheckedTermIsDeleted()
        Dim ID As String = NewID("SkyTerm", "SkyTerm,ShowID,SkyMain", "'T5x学期戊',9,0")
        Dim B As Browser = Admin("/admin/Term.aspx?currentpage=99")
        ' Only this row's checkbox is posted as ticked before BtnDel.
        B.Submit("BtnDel", Box(B, "T5x学期戊"), "on")
        Assert.Equal(Ok & "删除学期信息成功!", B.Alerts().Single())
        Assert.Equal("0", Db.Sql("select count(*) from SkyTerm where ID=" & ID))
    End Sub

    <Fact>
    Public Sub DeleteWithNothingTickedSaysSoAndDeletesNothing()
        ' The department row makes sure SkyDepartMent is not empty, so an unchanged count means a
        ' real row survived.
        Dim ID As String = NewID("SkyDepartMent", "SkyDepart,ShowID,SkyDID", "'T5x系',999,'T5x'")
        ' The three counts are joined into one string, so a single comparison shows whether any of
        ' the tables changed.
        Dim Counts As String = "select (select count(*) from SkyTerm)||(select count(*) from SkyDepartMent)||(select count(*) from SkyAdminUser)"
        Dim Before As String = Db.Sql(Counts)
        For Each Page As String In {"Term", "Admin_Depart", "Admin_Power"}
            Dim B As Browser = Admin("/admin/" & Page & ".aspx")
            B.Submit("BtnDel")
            Assert.Equal(Ok & "请选择要删除的记录", B.Alerts().Single())
            Assert.Equal(Before, Db.Sql(Counts))
        Next
        Db.Sql("delete from SkyDepartMent where ID=" & ID)
    End Sub

    ' ---- Admin_Depart.aspx ----
    <Fact>
    Public Sub DepartmentIsAddedAndListed()
        Dim B As Browser = Admin("/admin/Admin_Depart.aspx")
        ' The department form reuses TxtTerm1 and TxtShowID1 for the name and order, and TxtDID1
        ' holds the department code.
        B.Submit("Btn1", "TxtTerm1", "T5x计算机系", "TxtShowID1", "998", "TxtDID1", "T5xD1")
        Assert.Equal(Ok & "增加院系信息成功!", B.Alerts().Single())
        Assert.Equal("998|T5xD1", Db.Sql("select ShowID, SkyDID from SkyDepartMent where SkyDepart='T5x计算机系'"))
        B.Open("/admin/Admin_Depart.aspx?currentpage=99")
        Assert.Contains("T5xD1", Row(B, "T5x计算机系"))
        Db.Sql("delete from SkyDepartMent where SkyDID='T5xD1'")
    End Sub

    <Fact>
    Public Sub DepartmentIsPickedAndSaved()
        Dim ID As String = NewID("SkyDepartMent", "SkyDepart,ShowID,SkyDID", "'T5x数学系',999,'T5xD2'")
        Dim B As Browser = Admin("/admin/Admin_Depart.aspx?currentpage=99")
        B.PostBack(Link(B, "T5x数学系", 0), "")
        Assert.Equal("T5xD2", B.FormFields()("TxtDID2"))
        B.Submit("Btn2", "TxtTerm2", "T5x物理系", "TxtShowID2", "997", "TxtDID2", "T5xD3")
        ' This message ends in a full-width ！, unlike the add and delete messages on this page.
        Assert.Equal(Ok & "修改院系信息成功！", B.Alerts().Single())
        Assert.Equal("T5x物理系|997|T5xD3", Db.Sql("select SkyDepart, ShowID, SkyDID from SkyDepartMent where ID=" & ID))
        Db.Sql("delete from SkyDepartMent where ID=" & ID)
    End Sub

    <Fact>
    Public Sub CheckedDepartmentIsDeleted()
        Dim ID As String = NewID("SkyDepartMent", "SkyDepart,ShowID,SkyDID", "'T5x化学系',999,'T5xD4'")
        Dim B As Browser = Admin("/admin/Admin_Depart.aspx?currentpage=99")
        B.Submit("BtnDel", Box(B, "T5x化学系"), "on")
        Assert.Equal(Ok & "删除院系信息成功!", B.Alerts().Single())
        Assert.Equal("0", Db.Sql("select count(*) from SkyDepartMent where ID=" & ID))
    End Sub

    ' ---- Admin_Power.aspx ----
    <Fact>
    Public Sub AdministratorIsAddedWithHashedPasswordAndCanLogIn()
        Dim B As Browser = Admin("/admin/Admin_Power.aspx")
        ' On this page TxtShowID1 carries the password and DropUserType1 the role; role 1 is
        ' listed as 信息管理员.
        B.Submit("Btn1", "TxtTerm1", "t5xadmin", "TxtShowID1", "Admin", "DropUserType1", "1")
        Assert.Equal(Ok & "增加管理员成功！", B.Alerts().Single())
        ' The password is lower-cased, then stored as the 16-character MD5: the same as the seeded "admin".
        Assert.Equal("7a57a5a743894a0e|1", Db.Sql("select UserPwd, UserType from SkyAdminUser where UserName='t5xadmin'"))
        B.Open("/admin/Admin_Power.aspx?currentpage=99")
        Assert.Contains("信息管理员", Row(B, "t5xadmin"))
        ' Logging in with the plain password as type 3 shows that the stored digest matches the
        ' one the login computes.
        Browser.LoggedIn("t5xadmin", "admin", 3)
        Db.Sql("delete from SkyAdminUser where UserName='t5xadmin'")
    End Sub

    <Fact>
    Public Sub AdministratorIsPickedAndSaved()
        ' The row is written straight into the table with role 2, so the edit form has to read
        ' that role back into DropUserType2.
        Dim ID As String = NewID("SkyAdminUser", "UserName,UserPwd,UserType", "'t5xpower','x',2")
        Dim B As Browser = Admin("/admin/Admin_Power.aspx?currentpage=99")
        B.PostBack(Link(B, "t5xpower", 0), "")
        Assert.Equal("t5xpower", B.FormFields()("TxtTerm2"))
        Assert.Equal("2", B.FormFields()("DropUserType2"))
        B.Submit("Btn2", "TxtTerm2", "t5xpower2", "TxtShowID2", "pw5", "DropUserType2", "3")
        Assert.Equal(Ok & "修改管理员成功！", B.Alerts().Single())
        Assert.Equal("t5xpower2|3", Db.Sql("select UserName, UserType from SkyAdminUser where ID=" & ID))
        ' The password was saved as pw5 but the login uses PW5; this works because the login
        ' lower-cases the password before hashing.
        Browser.LoggedIn("t5xpower2", "PW5", 3)
        Db.Sql("delete from SkyAdminUser where ID=" & ID)
    End Sub

    <Fact>
    Public Sub CheckedAdministratorIsDeleted()
        Dim ID As String = NewID("SkyAdminUser", "UserName,UserPwd,UserType", "'t5xgone','x',1")
        Dim B As Browser = Admin("/admin/Admin_Power.aspx?currentpage=99")
        B.Submit("BtnDel", Box(B, "t5xgone"), "on")
        Assert.Equal(Ok & "删除管理员成功!", B.Alerts().Single())
        Assert.Equal("0", Db.Sql("select count(*) from SkyAdminUser where ID=" & ID))
    End Sub

    ' ---- who may open them ----
    <Fact>
    Public Sub TeacherIsTurnedAwayFromAdministrationPages()
        ' The delete comes first, so the insert succeeds even if an earlier failed run left this
        ' teacher behind.
        Db.Sql("delete from SkyTeacher where UserID='T5x1'; insert into SkyTeacher(UserID,UserPwd,UserName) values('T5x1','pw','T5x教师')")
        Dim B As Browser = Browser.LoggedIn("T5x1", "pw", 2)
        For Each Page As String In {"Term", "Admin_Depart", "Admin_Power", "Admin_DataBase"}
            B.Open("/admin/" & Page & ".aspx")
            ' A teacher gets the refusal and a redirect to Admin_News.aspx, and no form is
            ' written, so none of the page's handlers can be posted to.
            Assert.Equal(Ok & "系统提示您:对不起,该界面必须是管理员才能使用,您的权限不能操作！", B.Alerts().Single())
            Assert.Contains("window.location='Admin_News.aspx'", B.Html)
            Assert.DoesNotContain("<form", B.Html)
        Next
        Db.Sql("delete from SkyTeacher where UserID='T5x1'")
    End Sub

    <Fact>
    Public Sub PostbackAfterTheSessionEndsRunsNoHandler()
        For Each Form As String() In {New String() {"Admin_Power", "Btn1", "TxtTerm1", "t5xlate", "TxtShowID1", "pw"},
                                      New String() {"Admin_DataBase", "BtnSql", "TxtSql", "Insert Into SkyAdminUser(UserName) Values('t5xlate')"}}
            ' A new Browser is expected to carry no session. Posting the admin page's HTML from it
            ' acts like a session that ended between loading the page and submitting it.
            Dim Expired As New Browser()
            Dim B As Browser = Admin("/admin/" & Form(0) & ".aspx")
            Expired.Html = B.Html : Expired.Url = B.Url
            Expired.Submit(Form(1), Form.Skip(2).ToArray())
            Assert.Contains("window.location='/admin/admin_Login.aspx'", Expired.Html)
            ' No t5xlate row means that neither the add handler nor the SQL box ran.
            Assert.Equal("0", Db.Sql("select count(*) from SkyAdminUser where UserName='t5xlate'"))
        Next
    End Sub

    ' ---- Admin_DataBase.aspx ----
    <Fact>
    Public Sub SqlStatementRowsAreShown()
        Dim B As Browser = Admin("/admin/Admin_DataBase.aspx")
        B.Submit("BtnSql", "TxtSql", "Select ID, UserName From SkyAdminUser Where ID=1")
        Assert.Empty(B.Alerts())
        ' The grid must show the header cell UserName and then the row 1 and admin, in that order.
        Assert.Matches("<table[^>]*id=""DataGridSql""[\s\S]*<td>UserName</td>[\s\S]*<td>1</td><td>admin</td>", B.Html)
    End Sub

    <Fact>
    Public Sub EmptySqlStatementIsReported()
        Dim B As Browser = Admin("/admin/Admin_DataBase.aspx")
        B.Submit("BtnSql", "TxtSql", "")
        ' An empty statement is reported as the text of a System exception, and no grid is drawn.
        Assert.Matches("^" & Ok & "System\.\w+Exception: ", B.Alerts().Single())
        Assert.DoesNotContain("id=""DataGridSql""", B.Html)
    End Sub

    <Fact>
    Public Sub DatabaseIsBackedUpBesideThePage()
        ' Any earlier copy is deleted first, so the backup-time text is absent until this test's
        ' backup has run.
        Dim Copy As String = System.IO.Path.Combine(Browser.SiteDir, "DataBase.mdb")
        System.IO.File.Delete(Copy)
        Dim B As Browser = Admin("/admin/Admin_DataBase.aspx")
        Assert.DoesNotContain("文件备份时间", B.Html)
        B.Submit("ButtonBf")
        Assert.Equal(Ok & "备份数据成功！", B.Alerts().Single())
        Assert.Contains("文件备份时间：", B.Html)
        Assert.Contains("<a href='DataBase.mdb' target='target'>〖下载〗</a>", B.Html)
        Dim Download As Byte() = B.Client.GetByteArrayAsync(New Uri(B.Url, "DataBase.mdb")).Result
        ' The downloaded copy must begin with the SQLite file header, so the link serves the whole
        ' database file.
        Assert.Equal("SQLite format 3", System.Text.Encoding.ASCII.GetString(Download, 0, 15))
    End Sub

    <Fact>
    Public Sub InitialisingEmptiesTheEightTablesOnly()
        Dim Tables() As String = {"SkyTeacherCorse", "SkyTeacher", "SkyStudent", "SkyScore", "SkyLoginLog", "SkyDepartMent", "SkyCourse", "SkyClass"}
        For Each T As String In Tables
            ' default values adds one empty row to each table, so each has something to clear.
            Db.Sql("insert into " & T & " default values")
        Next
        Dim B As Browser = Admin("/admin/Admin_DataBase.aspx")
        B.Submit("btncsh")
        Assert.Equal(Ok & "系统提示您:数据初试化成功，您需要重新输入数据！", B.Alerts().Single())
        For Each T As String In Tables
            Assert.Equal("0", Db.Sql("select count(*) from " & T))
        Next
        ' Administrator 1 and term 1 must both survive initialisation.
        Assert.Equal("admin|1", Db.Sql("select (select UserName from SkyAdminUser where ID=1)||'|'||(select count(*) from SkyTerm where ID=1)"))
    End Sub

    ' ---- KillApplication.aspx ----
    <Fact>
    Public Sub ProcessOfTheChosenNameIsStopped()
        ' Copying sleep under a unique name gives the page a process it can list and kill without
        ' touching any other.
        Dim Dir As String = System.IO.Directory.CreateTempSubdirectory().FullName
        Dim Exe As String = System.IO.Path.Combine(Dir, "t5xsleep")
        System.IO.File.Copy("/bin/sleep", Exe)
        Dim P As Process = Process.Start(Exe, "600")
        Try
            Dim B As Browser = Admin("/admin/KillApplication.aspx")
            B.Submit("BtnList")
            Assert.Contains("<option value=""t5xsleep"">t5xsleep</option>", B.Html)
            B.Submit("BtnDel", "DrpList", "t5xsleep")
            Assert.Contains("t5xsleep 已经被杀死.", B.Html)
            ' Exiting within five seconds shows that the page really ended the process, not just
            ' printed the message.
            Assert.True(P.WaitForExit(5000))
        Finally
            ' The process and its folder are removed even if an assertion failed.
            If Not P.HasExited Then P.Kill()
            System.IO.Directory.Delete(Dir, True)
        End Try
    End Sub
End Class
