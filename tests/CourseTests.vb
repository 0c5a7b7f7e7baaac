''' <summary>Courses and the class timetable: Admin_CourseInfo, Admin_CourseInfoM and StudentKB.</summary>
Public Class CourseTests
    ''' <summary>Department D7 and room R7 once; each test its own class C7K and teacher T7K, so their periods never clash.</summary>
    Private Shared Sub Setup(ByVal K As String)
        ' Where Not Exists lets every test share department D7 and room R7. The class and teacher
        ' carry K in their IDs, so each test owns its own. A SkyAutoNum of 41 makes the next
        ' course code end in 0042.
        Db.Sql("Insert Into SkyDepartMent(SkyDepart,SkyDID,ShowID) Select '课程系','D7',7 Where Not Exists(Select 1 From SkyDepartMent Where SkyDID='D7');" &
               "Insert Into SkyRoom(RoomName,ShowID) Select 'R7',7 Where Not Exists(Select 1 From SkyRoom Where RoomName='R7');" &
               "Insert Into SkyClass(SkyDID,SkyCID,SkyCName) Values('D7','C7" & K & "','七班" & K & "');" &
               "Insert Into SkyTeacher(SkyDepart,UserID,UserPwd,UserName,SkyAutoNum) Values('D7','T7" & K & "','p','张" & K & "',41)")
    End Sub

    ''' <summary>The administrator on Admin_CourseInfo with the teacher's and the class's department, teacher and class chosen.</summary>
    Private Shared Function AddPage(ByVal K As String) As Browser
        Dim B As Browser = Browser.LoggedIn("admin", "admin", 3)
        B.Open("/admin/Admin_CourseInfo.aspx")
        ' Until a class is chosen, the period checkboxes are written disabled.
        Assert.Contains("name=""ChkMain$0"" disabled=""disabled""", B.Html)
        ' The department, teacher, department filter and class post back one at a time, in this
        ' order; the class list follows DrpSearch.
        B.PostBack("DrpYx", "", "DrpYx", "D7")
        B.PostBack("DropTeacher", "", "DropTeacher", "T7" & K)
        B.PostBack("DrpSearch", "", "DrpSearch", "D7")
        B.PostBack("DrpBj", "", "DrpBj", "C7" & K)
        Return B
    End Function

    Private Shared Function Ticked(ByVal B As Browser) As List(Of String)
        ' Only ticked checkboxes appear among the form fields, so keys starting with ChkMain$ are
        ' the ticked periods.
        Return B.FormFields().Keys.Where(Function(K) K.StartsWith("ChkMain$")).ToList()
    End Function

    Private Shared Function Entries(ByVal Code As String, ByVal Name As String, ByVal K As String, ByVal ParamArray Slots() As String) As String
        ' Builds SkyCT the way the site stores it: slot!code!name!teacher!room, with entries
        ' joined by @. Entries("X","Y","a","11","12") gives 11!X!Y!张a!R7@12!X!Y!张a!R7.
        Return String.Join("@", Slots.Select(Function(S) S & "!" & Code & "!" & Name & "!张" & K & "!R7"))
    End Function

    <Fact>
    Public Sub AdminAddsCourseWithItsTimetable()
        Setup("a")
        Dim B As Browser = AddPage("a")
        ' The course code is the teacher ID followed by SkyAutoNum+1 in four digits, so 41 gives
        ' T7a0042.
        Assert.Equal("T7a0042", B.FormFields()("TxtAddNum"))
        ' DrpHow ticks that many free periods at random; untick them and tick 11, 12 and 33 (index 18: 星期三 第3节).
        B.PostBack("DrpHow", "", "DrpHow", "3")
        ' Each ticked key is paired with Nothing to untick it, so three random ticks make six
        ' entries.
        Dim Pairs As List(Of String) = Ticked(B).SelectMany(Function(K) {K, Nothing}).ToList()
        Assert.Equal(6, Pairs.Count)
        ' Checkbox index = (weekday−1)×8 + (period−1). So 0 is 11, 1 is 12 and 18 is 33.
        Pairs.AddRange({"ChkMain$0", "on", "ChkMain$1", "on", "ChkMain$18", "on", "TxtCName", "高等数学", "TxtNote", "Note", "DrpRoom", "R7", "DropTerm", "1"})
        B.Submit("BtnOk", Pairs.ToArray())
        Assert.Contains("教务管理系统提示您:增加课程成功", B.Alerts())
        Assert.Equal("T7a0042|高等数学|Note|张a|1|D7|C7a|R7|3|" & Entries("T7a0042", "高等数学", "a", "11", "12", "33"),
                     Db.Sql("Select SkyCID,SkyCName,SkyCNote,UserName,SkyTerm,SkyDID,SkyClass,SkyRoom,SkyCHow,SkyCT From SkyCourse Where UserID='T7a'"))
        ' Saving the course raises the teacher's counter from 41 to 42.
        Assert.Equal("42", Db.Sql("Select SkyAutoNum From SkyTeacher Where UserID='T7a'"))
    End Sub

    <Fact>
    Public Sub AddRefusesNoTermAndAWrongNumberOfPeriods()
        Setup("b")
        ' The apostrophe is doubled for SQL. The page must show it as &#39; in the tooltip of the
        ' taken period.
        Db.Sql("Insert Into SkyCourse(SkyCID,SkyCName,UserID,UserName,SkyTerm,SkyDID,SkyClass,SkyRoom,SkyCT,SkyCHow) Values('T7b0001','Tom''s体育','T7b','张b','1','D7','C7b','R7','" & Entries("T7b0001", "Tom''s体育", "b", "11") & "',1)")
        Dim B As Browser = AddPage("b")
        ' A period the teacher already teaches is coloured red, with the course name in its title.
        Assert.Contains("Color='#FF0000' title='课程名称:Tom&#39;s体育|", B.Html)
        ' DropTerm 0 means no term is chosen, and that is refused before the periods are checked.
        B.Submit("BtnOk", "DropTerm", "0")
        Assert.Equal({"教务管理系统提示您:请选择开课的学期等信息"}, B.Alerts())
        ' Two free periods picked; untick one and tick the teacher's taken period 11, which does not count.
        B.PostBack("DrpHow", "", "DrpHow", "2", "DropTerm", "1")
        ' One random tick is removed and the taken 11 ticked instead. Period 11 is not counted, so
        ' one valid period against DrpHow 2 is refused.
        B.Submit("BtnOk", Ticked(B)(0), Nothing, "ChkMain$0", "on", "TxtCName", "语文")
        Assert.Equal({"教务管理系统提示您:请开课的节数和课时数量不符\n或者您选择了已经开课的课时了!"}, B.Alerts())
        ' Only the seeded course remains, so neither refused save wrote anything.
        Assert.Equal("1", Db.Sql("Select Count(*) From SkyCourse Where UserID='T7b'"))
    End Sub

    <Fact>
    Public Sub OtherTeacherOrClassClearsTheTakenMarksAndNoClassStopsTheSave()
        Setup("e")
        Setup("f")
        Db.Sql("Insert Into SkyCourse(SkyCID,SkyCName,UserID,UserName,SkyTerm,SkyDID,SkyClass,SkyRoom,SkyCT,SkyCHow) Values('T7e0001','体育','T7e','张e','1','D7','C7e','R7','" & Entries("T7e0001", "体育", "e", "11") & "',1)")
        Dim B As Browser = AddPage("e")
        Assert.Contains("Color='#FF0000'", B.Html)
        B.PostBack("DropTeacher", "", "DropTeacher", "T7f")
        B.PostBack("DrpBj", "", "DrpBj", "C7f")
        ' Choosing a teacher and class with no courses leaves no coloured period at all.
        Assert.DoesNotContain("Color='#", B.Html)
        ' another department empties the classes, so the periods are locked and nothing is saved
        B.PostBack("DrpSearch", "", "DrpSearch", "0")
        ' With no class in the list, the checkboxes are locked again.
        Assert.Contains("name=""ChkMain$0"" disabled=""disabled""", B.Html)
        B.Submit("BtnOk", "DrpHow", "1", "DropTerm", "1", "TxtCName", "无班级")
        Assert.Equal({"教务管理系统提示您:请选择开课的时间和班级等信息"}, B.Alerts())
        Assert.Equal("0", Db.Sql("Select Count(*) From SkyCourse Where SkyCName='无班级'"))
    End Sub

    ''' <summary>The teacher is of another department (D7X) than the class and the course's SkyDID.</summary>
    <Fact>
    Public Sub AdminEditsCrossDepartmentCourseAndATakenPeriodIsLeftOut()
        Setup("c")
        ' Moving the teacher to D7X checks that the edit page still finds and selects him, though
        ' his department differs from the course's.
        Db.Sql("Update SkyTeacher Set SkyDepart='D7X' Where UserID='T7c'")
        Dim Id As String = Db.Sql("Insert Into SkyCourse(SkyCID,SkyCName,SkyCNote,UserID,UserName,SkyTerm,SkyDID,SkyClass,SkyRoom,SkyCT,SkyCHow) Values('T7c0042','高等数学','n','T7c','张c','1','D7','C7c','R7','" &
                                  Entries("T7c0042", "高等数学", "c", "11", "12", "33") & "',3);" &
                                  "Insert Into SkyCourse(SkyCID,SkyCName,UserID,UserName,SkyTerm,SkyDID,SkyClass,SkyRoom,SkyCT,SkyCHow) Values('T7c0043','体育','T7c','张c','1','D7','C7c','R7','" &
                                  Entries("T7c0043", "体育", "c", "14") & "',1);Select Min(ID) From SkyCourse Where UserID='T7c'")
        Dim B As Browser = Browser.LoggedIn("admin", "admin", 3)
        B.Open("/admin/Admin_CourseInfoM.aspx?ID=" & Id)
        Dim F As Dictionary(Of String, String) = B.FormFields()
        Assert.Equal("T7c0042", F("TxtAddNum"))
        Assert.Equal("3", F("DrpHow"))
        Assert.True(F.ContainsKey("ChkMain$0") And F.ContainsKey("ChkMain$18"))
        ' On the edit page the teacher list is disabled, so a course's teacher cannot be changed
        ' there.
        Assert.Contains("disabled=""disabled"" id=""DropTeacher""", B.Html)
        Assert.Contains("<option selected=""selected"" value=""T7c"">张c</option>", B.Html)
        ' Untick 33, tick 35 and the taken 14 (体育): three free periods, so it saves without 14.
        B.Submit("BtnOk", "TxtCName", "高等数学A", "ChkMain$18", Nothing, "ChkMain$20", "on", "ChkMain$3", "on")
        ' Period 14 belongs to 体育 and is dropped. The remaining 11, 12 and 35 match SkyCHow 3, so
        ' the save goes through.
        Assert.Contains("教务管理系统提示您:修改课程成功", B.Alerts())
        Assert.Equal("T7c|高等数学A|3|" & Entries("T7c0042", "高等数学A", "c", "11", "12", "35"),
                     Db.Sql("Select UserID,SkyCName,SkyCHow,SkyCT From SkyCourse Where ID=" & Id))
    End Sub

    <Fact>
    Public Sub EditOfAnotherClassDropsTheOldClassMarksAndNoClassStopsTheSave()
        Setup("g")
        Db.Sql("Insert Into SkyClass(SkyDID,SkyCID,SkyCName) Values('D7','C7g2','七班g2')")
        ' The first course gives class C7g period 15 under another teacher. last_insert_rowid
        ' returns the second course, which is the one edited.
        Dim Id As String = Db.Sql("Insert Into SkyCourse(SkyCID,SkyCName,UserID,UserName,SkyTerm,SkyDID,SkyClass,SkyRoom,SkyCT,SkyCHow) Values('T7x0001','体育','T7x','张x','1','D7','C7g','R7','" &
                                  Entries("T7x0001", "体育", "x", "15") & "',1);" &
                                  "Insert Into SkyCourse(SkyCID,SkyCName,SkyCNote,UserID,UserName,SkyTerm,SkyDID,SkyClass,SkyRoom,SkyCT,SkyCHow) Values('T7g0042','高等数学','n','T7g','张g','1','D7','C7g','R7','" &
                                  Entries("T7g0042", "高等数学", "g", "11") & "',1);Select last_insert_rowid()")
        Dim B As Browser = Browser.LoggedIn("admin", "admin", 3)
        B.Open("/admin/Admin_CourseInfoM.aspx?ID=" & Id)
        ' Blue marks a period that the chosen class already has, here 15. Switching to C7g2
        ' removes it.
        Assert.Contains("Color='#0000FF'", B.Html)
        B.PostBack("DrpBj", "", "DrpBj", "C7g2")
        Assert.DoesNotContain("Color='#0000FF'", B.Html)
        B.PostBack("DrpSearch", "", "DrpSearch", "0")
        B.Submit("BtnOk")
        Assert.Equal({"教务管理系统提示您:请选择开课的时间和班级等信息"}, B.Alerts())
        ' The course keeps its old class and department, because the refused save wrote nothing.
        Assert.Equal("C7g|D7", Db.Sql("Select SkyClass,SkyDID From SkyCourse Where ID=" & Id))
    End Sub

    <Fact>
    Public Sub StudentSeesHisClassTimetableForTheTerm()
        Setup("d")
        ' 物理 is in term 2, while the session term is 1, so only 高等数学 should appear.
        Db.Sql("Insert Into SkyStudent(SkyDepart,SkyClass,UserID,UserPwd,UserName) Values('D7','C7d','S7d','p','李d');" &
               "Insert Into SkyCourse(SkyCID,SkyCName,UserID,UserName,SkyTerm,SkyDID,SkyClass,SkyRoom,SkyCT,SkyCHow) Values('T7d0042','高等数学','T7d','张d','1','D7','C7d','R7','" &
               Entries("T7d0042", "高等数学", "d", "11", "33") & "',2);" &
               "Insert Into SkyCourse(SkyCID,SkyCName,UserID,UserName,SkyTerm,SkyDID,SkyClass,SkyRoom,SkyCT,SkyCHow) Values('T7d0043','物理','T7d','张d','2','D7','C7d','R7','" &
               Entries("T7d0043", "物理", "d", "21") & "',1)")
        Dim B As Browser = Browser.LoggedIn("S7d", "p", 1)
        B.Open("/admin/StudentKB.aspx")
        Assert.Contains("示范学校课程表", B.Html)
        Assert.Contains("开课学期：2024-2025学年第一学期", B.Html)
        Assert.Contains("开课班级：C7d", B.Html)
        ' 高等数学 appears twice, once for slot 11 and once for slot 33.
        Assert.Equal(2, Text.RegularExpressions.Regex.Matches(B.Html, "高等数学").Count)
        ' Slot 11 is period 1 on Monday and slot 33 is period 3 on Wednesday, hence these Cell
        ' arguments.
        Assert.StartsWith("<span title=""课程编号:T7d0042"">高等数学</span><br>张d<br>R7", Cell(B.Html, 1, 1))
        Assert.StartsWith("<span title=""课程编号:T7d0042"">高等数学</span>", Cell(B.Html, 3, 3))
        Assert.StartsWith("&nbsp;", Cell(B.Html, 1, 2))
        Assert.DoesNotContain("物理", B.Html)
    End Sub

    ''' <summary>The timetable cell of a period (row) and a weekday (column, 1 = 星期一).</summary>
    Private Shared Function Cell(ByVal Html As String, ByVal Period As Integer, ByVal Day As Integer) As String
        ' Finds the row headed 第N节; the non-greedy group stops at that row's own </tr>.
        Dim Row As String = Text.RegularExpressions.Regex.Match(Html, "<th>第" & Period & "节</th>(.*?)</tr>").Groups(1).Value
        ' Splitting on <td> leaves the row header at index 0, so Day 1 is Monday. Each piece runs
        ' on to its </td>, which is why the assertions use StartsWith.
        Return Row.Split("<td>")(Day)
    End Function
End Class
