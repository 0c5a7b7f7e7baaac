''' <summary>
''' Drives the teacher and student maintenance pages through a logged-in Browser, then checks both
''' the alerts each page emits and the rows left in the SQLite database, read with Db.Sql. Each test
''' prepares its data with Seed, which makes sure department T6D and class 6601 exist and can insert
''' one more row, returning its rowid for pages opened with "?ID=". Administrator tests log in with
''' user type 3, teacher self-edit with 2 and student self-edit with 1. Dropdown changes are sent as
''' PostBack before Submit, so the page's change events fill dependent fields such as the number
''' prefix or the class list. Each test uses its own user numbers.
''' </summary>
Public Class PeopleTests
    ''' <summary>
    ''' Common prefix of the success alerts; the expected alert is Ok followed by the action word
    ''' and the user number.
    ''' </summary>
    Private Const Ok As String = "教务管理系统提示您:系统提示 "

    ''' <summary>Department T6D (计算机系六) with class 6601; returns the new row's ID of the SQL's insert.</summary>
    Private Shared Function Seed(ByVal Insert As String) As String
        ' The "where not exists" guards make this seed repeatable: a second call inserts nothing,
        ' so every test in the class can share department T6D and class 6601.
        Db.Sql("insert into SkyDepartMent(SkyDepart,SkyDID,ShowID) select '计算机系六','T6D',6 where not exists (select 1 from SkyDepartMent where SkyDID='T6D');" &
               "insert into SkyClass(SkyDID,SkyCID,SkyCName) select 'T6D','6601','六班' where not exists (select 1 from SkyClass where SkyCID='6601');")
        ' With Nothing, only the department and class are ensured and "" is returned. Otherwise
        ' the insert and last_insert_rowid run in the same sqlite3 call, so the text returned is
        ' the new row's ID, ready to append to "?ID=".
        Return If(Insert Is Nothing, "", Db.Sql(Insert & ";select last_insert_rowid();"))
    End Function

    ''' <summary>
    ''' Changing the department by postback prefills the number with the department code; the saved
    ''' row shows that the password starts out equal to the teacher number and that the phone gets a
    ''' fixed default text.
    ''' </summary>
    <Fact>
    Public Sub AdministratorAddsTeacherWithDepartment()
        Seed(Nothing)
        Dim B As Browser = Browser.LoggedIn("admin", "admin", 3)
        B.Open("/admin/Admin_TeacherInfo.aspx")
        ' PostBack sets __EVENTTARGET to DrpSearch and posts the chosen value, which raises the
        ' list's change event on the server, as a real browser would.
        B.PostBack("DrpSearch", "", "DrpSearch", "T6D")
        Assert.Equal("T6D", B.FormFields()("TxtAddNum"))
        B.Submit("BtnOk", "TxtAddNum", "T6D00001", "TextBox2", "李老师", "TxtByxx", "师范大学", "TextBox1", "")
        Assert.Equal({Ok & "增加T6D00001成功"}, B.Alerts())
        Assert.Contains("window.location='Admin_Teacher.aspx'", B.Html)
        ' Db.Sql joins columns with "|" in select order, so this reads SkyDepart, SkyClass,
        ' UserPwd, UserName, UserTel; SkyClass holds the TxtByxx text.
        Assert.Equal("T6D|师范大学|T6D00001|李老师|未添", Db.Sql("select SkyDepart,SkyClass,UserPwd,UserName,UserTel from SkyTeacher where UserID='T6D00001'"))
        Assert.Equal("admin|教师信息编辑|系统提示 增加T6D00001成功", Db.Sql("select UserID,OprTitle,OprInfo from SkyOprLog where OprInfo like '%T6D00001%'"))
    End Sub

    <Fact>
    Public Sub AdministratorEditsTeacherGivenById()
        Dim ID As String = Seed("insert into SkyTeacher(SkyDepart,UserID,UserPwd,UserName,UserSex) values('T6D','T6E00001','p','王老师','女')")
        Dim B As Browser = Browser.LoggedIn("admin", "admin", 3)
        ' Opening with "?ID=" puts the page in edit mode: the number becomes read-only, the
        ' department list is disabled and the button text changes.
        B.Open("/admin/Admin_TeacherInfo.aspx?ID=" & ID)
        Assert.Contains("readonly=""ReadOnly"" name=""TxtAddNum""", B.Html)
        ' FormFields skips disabled controls, so the department is not posted at all; the final
        ' select shows SkyDepart still keeps T6D.
        Assert.Contains("disabled=""disabled"" id=""DrpSearch""", B.Html)
        Assert.Contains("value=""确认修改""", B.Html)
        Assert.Equal("王老师", B.FormFields()("TextBox2"))
        ' Only TextBox4 changes. The select afterwards shows the password and name keep their
        ' stored values.
        B.Submit("BtnOk", "TextBox4", "男")
        Assert.Equal({Ok & "修改T6E00001成功"}, B.Alerts())
        Assert.Equal("T6D|p|王老师|男", Db.Sql("select SkyDepart,UserPwd,UserName,UserSex from SkyTeacher where ID=" & ID))
    End Sub

    <Fact>
    Public Sub TeacherNumberShorterThanSevenIsRefused()
        Seed(Nothing)
        Dim B As Browser = Browser.LoggedIn("admin", "admin", 3)
        B.Open("/admin/Admin_TeacherInfo.aspx")
        ' A six-character number is posted with the department set directly rather than by
        ' postback; the page refuses it, and a count of 0 confirms no row was written.
        B.Submit("BtnOk", "TxtAddNum", "T6F001", "DrpSearch", "T6D")
        Assert.Equal({"教务管理系统提示您:教师编号必须是8位"}, B.Alerts())
        Assert.Equal("0", Db.Sql("select count(*) from SkyTeacher where UserID='T6F001'"))
    End Sub

    <Fact>
    Public Sub TeacherEditsHisOwnRecord()
        Seed("insert into SkyTeacher(SkyDepart,UserID,UserPwd,UserName,UserTel) values('T6D','T6G00001','pw','赵老师','111')")
        ' User type 2 logs in as a teacher; Admin_TeacherEdit then loads the logged-in teacher's
        ' own row without any ID in the URL.
        Dim B As Browser = Browser.LoggedIn("T6G00001", "pw", 2)
        B.Open("/admin/Admin_TeacherEdit.aspx")
        Assert.Contains("readonly=""ReadOnly"" name=""TxtAddNum""", B.Html)
        Assert.Equal("111", B.FormFields()("TextBox6"))
        B.Submit("BtnOk", "TextBox6", "222")
        Assert.Equal({Ok & "修改T6G00001成功"}, B.Alerts())
        Assert.Equal("T6D|pw|赵老师|222", Db.Sql("select SkyDepart,UserPwd,UserName,UserTel from SkyTeacher where UserID='T6G00001'"))
        ' The log row records the teacher as the actor, with user type 2.
        Assert.Equal("T6G00001|2|教师信息修改", Db.Sql("select UserID,UserType,OprTitle from SkyOprLog where OprInfo like '%T6G00001%'"))
        ' a failed save shows its statement as text
        Db.Sql("create trigger T6Fail before update on SkyTeacher when new.UserID='T6G00001' begin select raise(abort,'locked'); end")
        ' The trigger makes every update of this teacher abort inside SQLite, forcing the page
        ' down its failure path; Finally drops it again even if an assertion fails.
        Try
            B.Open("/admin/Admin_TeacherEdit.aspx")
            B.Submit("BtnOk", "TextBox8", "R&D部")
            ' The posted "&" must come back HTML-encoded; the DoesNotContain check fails if the
            ' raw text is echoed into the page.
            Assert.Contains("R&amp;D部", B.Html)
            Assert.DoesNotContain("R&D部", B.Html)
        Finally
            Db.Sql("drop trigger T6Fail")
        End Try
    End Sub

    <Fact>
    Public Sub AdministratorIsSentAwayFromTeacherSelfEdit()
        Dim B As Browser = Browser.LoggedIn("admin", "admin", 3)
        B.Open("/admin/Admin_TeacherEdit.aspx")
        ' An administrator on the teacher self-edit page gets only an alert and a script redirect
        ' to AdminIndex.aspx; the edit form is not rendered, so TxtAddNum is absent.
        Assert.Equal({"教务管理系统提示您:对不起，该界面是为登陆后台的教师修改信息使用，管理员可以在教师管理处修改教师信息！"}, B.Alerts())
        Assert.Contains("window.location='AdminIndex.aspx'", B.Html)
        Assert.DoesNotContain("TxtAddNum", B.Html)
    End Sub

    <Fact>
    Public Sub AdministratorAddsStudentWithDepartmentAndClass()
        Seed(Nothing)
        Dim B As Browser = Browser.LoggedIn("admin", "admin", 3)
        B.Open("/admin/Admin_StudentInfo.aspx")
        ' The department postback fills the class list, which must offer class 6601 before the
        ' class postback can choose it.
        B.PostBack("DrpSearch", "", "DrpSearch", "T6D")
        Assert.Contains("<option value=""6601"">六班</option>", B.Html)
        B.PostBack("DrpBj", "", "DrpBj", "6601")
        ' After the class postback the number box holds the class code, which the posted 66010001
        ' then completes.
        Assert.Equal("6601", B.FormFields()("TxtAddNum"))
        B.Submit("BtnOk", "TxtAddNum", "66010001", "TextBox2", "小明", "TextBox1", "")
        Assert.Equal({Ok & "增加66010001成功"}, B.Alerts())
        Assert.Contains("window.location='Admin_Student.aspx'", B.Html)
        ' As for teachers, the new student's password is the student number.
        Assert.Equal("T6D|6601|66010001|小明", Db.Sql("select SkyDepart,SkyClass,UserPwd,UserName from SkyStudent where UserID='66010001'"))
        Assert.Equal("学生信息编辑", Db.Sql("select OprTitle from SkyOprLog where OprInfo like '%66010001%'"))
    End Sub

    <Fact>
    Public Sub AdministratorEditsStudentGivenById()
        Dim ID As String = Seed("insert into SkyStudent(SkyDepart,SkyClass,UserID,UserPwd,UserName,UserTel) values('T6D','6601','66010002','p','小红','1')")
        ' A second class in the same department, so a change of class can be posted for the seeded
        ' student.
        Db.Sql("insert into SkyClass(SkyDID,SkyCID,SkyCName) values('T6D','6602','七班')")
        Dim B As Browser = Browser.LoggedIn("admin", "admin", 3)
        B.Open("/admin/Admin_StudentInfo.aspx?ID=" & ID)
        Assert.Contains("value=""确认修改""", B.Html)
        ' The page preselects the student's stored class 6601 in DrpBj.
        Assert.Contains("<option selected=""selected"" value=""6601"">", B.Html)
        ' Another class gives the number its prefix; the number is then completed.
        B.PostBack("DrpBj", "", "DrpBj", "6602")
        Assert.Equal("6602", B.FormFields()("TxtAddNum"))
        B.Submit("BtnOk", "TxtAddNum", "66020002", "TextBox6", "13900000000")
        Assert.Equal({Ok & "修改66020002成功"}, B.Alerts())
        ' The row found by its ID now has the new class and number, so an edit can change UserID
        ' itself.
        Assert.Equal("T6D|6602|66020002|小红|13900000000", Db.Sql("select SkyDepart,SkyClass,UserID,UserName,UserTel from SkyStudent where ID=" & ID))
    End Sub

    <Fact>
    Public Sub StudentNeedsDepartmentClassAndEightDigitNumber()
        Seed(Nothing)
        Dim B As Browser = Browser.LoggedIn("admin", "admin", 3)
        B.Open("/admin/Admin_StudentInfo.aspx")
        ' Neither department nor class chosen: refused with the class alert.
        B.Submit("BtnOk", "TxtAddNum", "66010003")
        Assert.Equal({"教务管理系统提示您:必须选择学生班级等信息"}, B.Alerts())
        ' With only the department chosen, the same alert still appears.
        B.PostBack("DrpSearch", "", "DrpSearch", "T6D")
        B.Submit("BtnOk", "TxtAddNum", "66010003")
        Assert.Equal({"教务管理系统提示您:必须选择学生班级等信息"}, B.Alerts())
        ' With the class posted directly, the number check runs next and rejects six characters.
        B.Submit("BtnOk", "DrpBj", "6601", "TxtAddNum", "660103")
        Assert.Equal({"教务管理系统提示您:学生编号必须是8位"}, B.Alerts())
        ' Neither attempted number was stored.
        Assert.Equal("0", Db.Sql("select count(*) from SkyStudent where UserID in ('66010003','660103')"))
    End Sub

    <Fact>
    Public Sub StudentEditsHisOwnRecord()
        Seed("insert into SkyStudent(SkyDepart,SkyClass,UserID,UserPwd,UserName,UserTel) values('T6D','6601','66010004','sp','小刚','1')")
        ' User type 1 logs in as a student; StudentMInfo.aspx edits the logged-in student's own
        ' row.
        Dim B As Browser = Browser.LoggedIn("66010004", "sp", 1)
        B.Open("/admin/StudentMInfo.aspx")
        ' The class list is disabled, so a student cannot move to another class through this form.
        Assert.Contains("disabled=""disabled"" id=""DrpBj""", B.Html)
        Assert.Equal("小刚", B.FormFields()("TextBox2"))
        B.Submit("BtnOk", "TextBox6", "13800000000")
        Assert.Equal({Ok & "修改66010004成功"}, B.Alerts())
        Assert.Contains("StudentMInfo.aspx';", B.Html)
        Assert.Equal("T6D|6601|sp|小刚|13800000000", Db.Sql("select SkyDepart,SkyClass,UserPwd,UserName,UserTel from SkyStudent where UserID='66010004'"))
        ' A shorter number is refused here too; the count of 1 shows the original row remains
        ' under its old number.
        B.Submit("BtnOk", "TxtAddNum", "660104")
        Assert.Equal({"教务管理系统提示您:学生编号必须是8位"}, B.Alerts())
        Assert.Equal("1", Db.Sql("select count(*) from SkyStudent where UserID='66010004'"))
    End Sub
End Class
