Imports System.Text.RegularExpressions

Public Class EvaluationTests
    ''' <summary>
    ''' Query-string tail shared by the evaluation pages. The tests read b back as the stored course
    ''' name and c as the evaluated teacher's UserID. Each page puts its own ID and a, the course
    ''' key stored as SkyCID, in front of it.
    ''' </summary>
    Private Const Course As String = "&b=Math9&c=T9a&d=T1&e=D9&f=K9&g=R9"

    ''' <summary>The evaluated teacher T9a, a colleague T9b and a student S9a (password p).</summary>
    Private Shared Sub People()
        ' The underscore in like matches any one character, so every three-character T9 teacher is
        ' removed before reinsertion and reruns add no duplicates. The department and class
        ' inserted here are the values Course passes as e and f.
        Db.Sql("delete from SkyTeacher where UserID like 'T9_'; delete from SkyStudent where UserID='S9a';" &
               "insert into SkyTeacher(SkyDepart,UserID,UserPwd,UserName) values('D9','T9a','p','王九'),('D9','T9b','p','李九');" &
               "insert into SkyStudent(SkyDepart,SkyClass,UserID,UserPwd,UserName) values('D9','K9','S9a','p','张九')")
    End Sub

    ''' <summary>Replaces the items of one type with two; returns their IDs.</summary>
    Private Shared Function Items(ByVal SkyType As Integer) As String()
        ' Item ShowID 1 offers scores 10, 8, 6, 4, 2, 0 and item 2 offers 5, 4, 3, 2, 1, 0, so the
        ' radio values the tests post must come from these lists. Deleting the whole type first
        ' leaves exactly these two items.
        Db.Sql("delete from SkyContent where SkyType=" & SkyType & ";" &
               "insert into SkyContent(SkyType,ShowID,ScMain,Scontent1,SScore1,SScore2,SScore3,SScore4,SScore5,SScore6) values" &
               "(" & SkyType & ",1,'态度','条理清楚',10,8,6,4,2,0),(" & SkyType & ",2,'方法','方法得当',5,4,3,2,1,0)")
        ' Db.Sql joins result rows with line feeds, so element 0 is the 10-point item and element
        ' 1 the 5-point one.
        Return Db.Sql("select ID from SkyContent where SkyType=" & SkyType & " order by ShowID").Split(ChrW(10))
    End Function

    ''' <summary>The postback target of the Modify link in the grid row whose first cell is Id.</summary>
    Private Shared Function ModifyLink(ByVal B As Browser, ByVal Id As String) As String
        ' Singleline lets .*? cross line breaks, and its laziness stops at the first postback
        ' after the ID cell, which is that row's own link. &#39; is the HTML-encoded quote around
        ' the target.
        Return Regex.Match(B.Html, "<td>" & Id & "</td>.*?__doPostBack\(&#39;([^&]*)&#39;", RegexOptions.Singleline).Groups(1).Value
    End Function

    ''' <summary>The name of the ChkSelect box whose ToolTip is Id.</summary>
    Private Shared Function Box(ByVal B As Browser, ByVal Id As String) As String
        ' The name must end in ChkSelect; with no match, Groups(1).Value is an empty string.
        Return Regex.Match(B.Html, "title=""" & Id & """><input [^>]*name=""([^""]*ChkSelect)""").Groups(1).Value
    End Function

    <Fact>
    Public Sub GradeBandIsAddedModifiedAndDeleted()
        ' The third argument is the user type, and 3 is the administrator, as the login tests
        ' show.
        Dim B As Browser = Browser.LoggedIn("admin", "admin", 3)
        B.Open("/admin/pjAdmin_Grade.aspx")
        ' TxtNum is stored as SkyNum, the score line the results page prints for a band.
        B.Submit("Btn1", "TxtGrade", "优九", "TxtNote", "很好", "TxtNum", "90", "TxtIMG", "images/sy.gif")
        Assert.Equal("教务管理系统提示您:增加新的等级成功", B.Alerts().Single())
        Assert.Contains("<td>优九</td>", B.Html)
        Dim Id As String = Db.Sql("select ID from SkyGrade where SkyGrade='优九'")
        B.Open("/admin/pjAdmin_Grade.aspx")
        ' The row's Modify postback puts the form into edit mode, which the 确认修改 caption confirms.
        B.PostBack(ModifyLink(B, Id), "")
        Assert.Contains("value=""确认修改""", B.Html)
        ' Only TxtNum is overridden; the other fields keep the values the edit form was loaded
        ' with, as the four-column read below checks.
        B.Submit("Btn1", "TxtNum", "85")
        Assert.Equal("教务管理系统提示您:修改等级成功", B.Alerts().Single())
        Assert.Equal("优九|很好|images/sy.gif|85.0", Db.Sql("select SkyGrade,SkyInfo,SkyIMG,SkyNum from SkyGrade where ID=" & Id))
        B.Open("/admin/pjAdmin_Grade.aspx")
        ' Ticking is posting the box's name with the value on. Reopening the page first gives a
        ' fresh grid.
        B.Submit("BtnDel", Box(B, Id), "on")
        Assert.Equal("教务管理系统提示您:删除评价等级成功!", B.Alerts().Single())
        Assert.Equal("", Db.Sql("select ID from SkyGrade where ID=" & Id))
    End Sub

    <Fact>
    Public Sub StudentItemIsAddedModifiedAndDeleted()
        Dim B As Browser = Browser.LoggedIn("admin", "admin", 3)
        Db.Sql("delete from SkyContent where SkyType=1")
        B.Open("/admin/pjAdmin_Student.aspx")
        ' TxtC1 is not a number, so the add fails, and the note echoed back must be encoded as
        ' &lt;, not raw.
        B.Submit("Btn1", "TxtNote", "讲课<9", "TxtShowID", "1", "TxtC1", "十")
        Assert.Equal("教务管理系统提示您:增加新的学生评价内容增加评价失败", B.Alerts().Single())
        Assert.Contains("讲课&lt;9", B.Html)
        Assert.DoesNotContain("讲课<9", B.Html)
        ' Student items take four scores; the teacher page below takes six and three contents.
        B.Submit("Btn1", "TxtNote", "讲课清楚", "TxtShowID", "1", "TxtC1", "10", "TxtC2", "8", "TxtC3", "6", "TxtC4", "4")
        Assert.Equal("教务管理系统提示您:增加新的学生评价内容成功", B.Alerts().Single())
        Dim Id As String = Db.Sql("select ID from SkyContent where SkyType=1 and Scontent1='讲课清楚'")
        B.Open("/admin/pjAdmin_Student.aspx")
        B.PostBack(ModifyLink(B, Id), "")
        Assert.Contains("value=""讲课清楚""", B.Html)
        B.Submit("Btn1", "TxtC1", "9")
        Assert.Equal("教务管理系统提示您:修改学生评价内容成功", B.Alerts().Single())
        ' Changing only TxtC1 from 10 to 9 must leave ShowID 1 and the scores 8, 6 and 4 as they
        ' were.
        Assert.Equal("讲课清楚|1|9|8|6|4", Db.Sql("select Scontent1,ShowID,SScore1,SScore2,SScore3,SScore4 from SkyContent where ID=" & Id))
        B.Open("/admin/pjAdmin_Student.aspx")
        B.Submit("BtnDel", Box(B, Id), "on")
        Assert.Equal("教务管理系统提示您:删除学生评价等级信息成功!", B.Alerts().Single())
        Assert.Equal("", Db.Sql("select ID from SkyContent where ID=" & Id))
    End Sub

    <Fact>
    Public Sub TeacherItemIsAddedModifiedAndDeleted()
        Dim B As Browser = Browser.LoggedIn("admin", "admin", 3)
        Db.Sql("delete from SkyContent where SkyType=2")
        B.Open("/admin/pjAdmin_Teache.aspx")
        B.Submit("Btn1", "TxtNote", "教学态度", "TxtNote1", "认真", "TxtNote2", "一般", "TxtNote3", "差", "TxtShowID", "1",
                 "TxtC1", "10", "TxtC2", "8", "TxtC3", "6", "TxtC4", "4", "TxtC5", "2", "TxtC6", "0")
        Assert.Equal("教务管理系统提示您:增加新的教师评价内容成功", B.Alerts().Single())
        Dim Id As String = Db.Sql("select ID from SkyContent where SkyType=2 and ScMain='教学态度'")
        B.Open("/admin/pjAdmin_Teache.aspx")
        B.PostBack(ModifyLink(B, Id), "")
        Assert.Contains("value=""认真""", B.Html)
        B.Submit("Btn1", "TxtC6", "1")
        Assert.Equal("教务管理系统提示您:修改教师评价内容成功", B.Alerts().Single())
        Assert.Equal("教学态度|认真|一般|差|10|8|6|4|2|1", Db.Sql("select ScMain,Scontent1,Scontent2,Scontent3,SScore1,SScore2,SScore3,SScore4,SScore5,SScore6 from SkyContent where ID=" & Id))
        B.Open("/admin/pjAdmin_Teache.aspx")
        B.Submit("BtnDel", Box(B, Id), "on")
        Assert.Equal("教务管理系统提示您:删除教师评价等级信息成功!", B.Alerts().Single())
        Assert.Equal("", Db.Sql("select ID from SkyContent where ID=" & Id))
    End Sub

    <Fact>
    Public Sub StudentEvaluatesCourseOnceAndIsRefusedTheSecondTime()
        People()
        Dim Ids() As String = Items(1)
        ' The page refuses a course that already has an evaluation, so a leftover row would make
        ' the first visit fail.
        Db.Sql("delete from SkyTeacherCorse where SkyCID='C9p'")
        Dim B As Browser = Browser.LoggedIn("S9a", "p", 1)
        B.Open("/admin/PjInfo.aspx?ID=1&a=C9p" & Course)
        Assert.Contains("王九", B.Html)
        ' Radio groups are named rad plus the item ID. Posting 8 and 3 gives 8 + 3 = 11.
        B.Submit("BtnSave", "rad" & Ids(0), "8", "rad" & Ids(1), "3")
        Assert.Contains("您给的成绩是：11分！", B.Alerts().Single())
        Assert.Contains("window.location='PjList.aspx'", B.Html)
        ' SkyCorse joins the scores with *, SkyCorseInt holds the total, and InUserType 1 marks a
        ' student evaluator.
        Assert.Equal("Math9|T9a|王九|8*3|11|S9a|张九|1", Db.Sql("select SkyCName,UserID,UserName,SkyCorse,SkyCorseInt,InUserID,InUserName,InUserType from SkyTeacherCorse where SkyCID='C9p'"))
        ' This refusal comes on opening the page, before any submit.
        B.Open("/admin/PjInfo.aspx?ID=1&a=C9p" & Course)
        Assert.Equal("教务管理系统提示您:对不起，课程(Math9)您已经评价过了，不能在评价了！", B.Alerts().Single())
        Assert.Contains("window.location='PjList.aspx'", B.Html)
        Assert.Equal("1", Db.Sql("select count(*) from SkyTeacherCorse where SkyCID='C9p'"))
    End Sub

    <Fact>
    Public Sub TeacherEvaluatesColleagueOnStudentItems()
        People()
        Dim Ids() As String = Items(1)
        Db.Sql("delete from SkyTeacherCorse where SkyCID='C9q'")
        Dim B As Browser = Browser.LoggedIn("T9b", "p", 2)
        ' This page shows the type 1 (student) items, so their content text must appear.
        B.Open("/admin/TeacherPjrkInfo.aspx?ID=1&a=C9q" & Course)
        Assert.Contains("条理清楚", B.Html)
        B.Submit("BtnSave", "rad" & Ids(0), "6", "rad" & Ids(1), "5")
        Assert.Equal("教务管理系统提示您:评价信息成功输入到数据库，感谢您的评价！", B.Alerts().Single())
        Assert.Equal("T9a|6*5|11|T9b|2", Db.Sql("select UserID,SkyCorse,SkyCorseInt,InUserID,InUserType from SkyTeacherCorse where SkyCID='C9q'"))
        ' Resubmitting the same form is refused as well, not only reopening the page.
        B.Submit("BtnSave", "rad" & Ids(0), "6", "rad" & Ids(1), "5")
        Assert.Equal("教务管理系统提示您:对不起，课程(Math9)您已经评价过了，不能在评价了！", B.Alerts().Single())
        Assert.Equal("1", Db.Sql("select count(*) from SkyTeacherCorse where SkyCID='C9q'"))
    End Sub

    <Fact>
    Public Sub TeacherEvaluatesColleagueOnTeacherItems()
        People()
        Dim Ids() As String = Items(2)
        Db.Sql("delete from SkyTeacherCorse where SkyCID='C9u'")
        Dim B As Browser = Browser.LoggedIn("T9b", "p", 2)
        ' The T page draws on type 2 items, whose heading 态度 must appear.
        B.Open("/admin/TeacherPjrkInfoT.aspx?ID=1&a=C9u" & Course)
        Assert.Contains("态度", B.Html)
        ' 2 + 0 = 2: a zero score still counts as a completed evaluation.
        B.Submit("BtnSave", "rad" & Ids(0), "2", "rad" & Ids(1), "0")
        Assert.Equal("教务管理系统提示您:评价信息成功输入到数据库，感谢您的评价！", B.Alerts().Single())
        Assert.Equal("T9a|2*0|2|T9b|2", Db.Sql("select UserID,SkyCorse,SkyCorseInt,InUserID,InUserType from SkyTeacherCorse where SkyCID='C9u'"))
        B.Submit("BtnSave", "rad" & Ids(0), "2", "rad" & Ids(1), "0")
        Assert.Equal("教务管理系统提示您:对不起，课程(Math9)您已经评价过了，不能在评价了！", B.Alerts().Single())
        Assert.Equal("1", Db.Sql("select count(*) from SkyTeacherCorse where SkyCID='C9u'"))
        B.Open("/admin/TeacherPjrkInfoT.aspx?ID=1&a=C9u" & Course)
        Assert.Equal("教务管理系统提示您:对不起，课程(Math9)您已经评价过了，不能在评价了！", B.Alerts().Single())
    End Sub

    ''' <summary>Two student rows (85, 86) and one teacher row (70) of course A.</summary>
    Private Shared Sub Rows(ByVal A As String)
        ' SkyCorse and SkyCorseInt hold the same single score. InUserType 1 marks the two student
        ' rows and 2 the teacher row, which the results page totals separately.
        Db.Sql("delete from SkyTeacherCorse where SkyCID='" & A & "';" &
               "insert into SkyTeacherCorse(SkyCID,SkyCName,UserID,UserName,SkyCorse,SkyCorseInt,InUserID,InUserName,SkyIP,InUserType) values" &
               "('" & A & "','Math9','T9a','王九','85',85,'S9a','张九','127.0.0.1',1),('" & A & "','Math9','T9a','王九','86',86,'S9b','赵九','127.0.0.1',1)," &
               "('" & A & "','Math9','T9a','王九','70',70,'T9b','李九','127.0.0.1',2)")
    End Sub

    <Fact>
    Public Sub CourseResultsShowTotalsAveragesAndGrades()
        People()
        Rows("C9r")
        Db.Sql("delete from SkyGrade; insert into SkyGrade(SkyGrade,SkyInfo,SkyIMG,SkyNum) values('良九','较好','images/sy.gif',75),('中九','一般','images/zs.gif',60)")
        Dim B As Browser = Browser.LoggedIn("T9a", "p", 2)
        B.Open("/admin/TeacherCxjgInfo.aspx?ID=1&a=C9r" & Course)
        ' Students: 85 + 86 = 171 over 2 gives 85.50, which is at least 75, so band 75. The
        ' teacher's 70.00 is below 75 but at least 60, so band 60.
        Assert.Contains("<td>171</td><td>2</td><td>85.50</td><td>良九 分数线:75</td><td>较好</td><td><Img Src='images/sy.gif'></td>", B.Html)
        Assert.Contains("<td>70</td><td>1</td><td>70.00</td><td>中九 分数线:60</td><td>一般</td><td><Img Src='images/zs.gif'></td>", B.Html)
        Assert.Contains("href=""TeacherCxjgList.aspx?a=C9r""", B.Html)
    End Sub

    <Fact>
    Public Sub EvaluationListDeletesTickedRowsAndExports()
        People()
        Rows("C9s")
        Dim B As Browser = Browser.LoggedIn("admin", "admin", 3)
        B.Open("/admin/TeacherCxjgList.aspx?a=C9s")
        Assert.Contains("<td>张九</td><td>85</td>", B.Html)
        Assert.Contains("<td>127.0.0.1</td><td>教师</td>", B.Html)
        Assert.Contains("<a href=""TeacherCxjgListImages.aspx?a=C9s"">图形显示</a>", B.Html)
        ' With no box ticked, the page only prompts.
        B.Submit("BtnDel")
        Assert.Equal("教务管理系统提示您:请选择要删除的记录", B.Alerts().Single())
        Dim Id As String = Db.Sql("select ID from SkyTeacherCorse where SkyCID='C9s' and InUserID='S9a'")
        ' Removing the student S9a row leaves the 86 student row and the 70 teacher row.
        B.Submit("BtnDel", Box(B, Id), "on")
        Assert.Equal("教务管理系统提示您:删除成功!", B.Alerts().Single())
        Assert.Equal("2", Db.Sql("select count(*) from SkyTeacherCorse where SkyCID='C9s'"))
        ' A null SkyTime must still give an exported line.
        Db.Sql("update SkyTeacherCorse set SkyTime=null where SkyCID='C9s' and InUserID='T9b'")
        B.Submit("BtnExcel")
        Dim Lines() As String = B.Html.Trim().Split(ChrW(10))
        Assert.Equal(2, Lines.Length)
        ' Each tab-separated line starts with the numeric ID, then the course key, course name and
        ' teacher, and later the score and IP.
        Assert.All(Lines, Sub(L) Assert.Matches("^\d+\tC9s\tMath9\tT9a\t.*\t(70|86)\t.*\t127\.0\.0\.1\t", L))
    End Sub

    <Fact>
    Public Sub ChartPageDrawsOneBarPerRowAndRedrawsItAfterDelete()
        People()
        Rows("C9t")
        Dim B As Browser = Browser.LoggedIn("admin", "admin", 3)
        B.Open("/admin/TeacherCxjgListImages.aspx?a=C9t")
        Dim Img As Match = Regex.Match(B.Html, "<img src=""data:image/png;base64,([^""]+)"" width=""(\d+)"" height=""(\d+)""")
        Dim Png() As Byte = Convert.FromBase64String(Img.Groups(1).Value)
        ' Bytes 1 to 3 of the PNG signature read PNG.
        Assert.Equal("PNG", Text.Encoding.ASCII.GetString(Png, 1, 3))
        ' 60 label + 300 plot + 40 value text wide; 3 rows of 20 + 10 gap, plus a gap, high
        Assert.Equal("400x100", Img.Groups(2).Value & "x" & Img.Groups(3).Value)
        ' Bytes 22 and 23 are the low half of the big-endian IHDR height, so the encoded image
        ' itself is 100 pixels high.
        Assert.Equal(100, Png(22) * 256 + Png(23))
        Assert.Contains("<a href=""TeacherCxjgList.aspx?a=C9t"">列表显示</a>", B.Html)
        Dim Id As String = Db.Sql("select ID from SkyTeacherCorse where SkyCID='C9t' and InUserID='T9b'")
        B.Submit("BtnDel", Box(B, Id), "on")
        Assert.Equal("教务管理系统提示您:删除成功!", B.Alerts().Single())
        Assert.Equal("2", Db.Sql("select count(*) from SkyTeacherCorse where SkyCID='C9t'"))
        ' The old image must be gone. Two rows give 2 × (20 + 10) + 10 = 70.
        Assert.DoesNotContain(Img.Groups(1).Value, B.Html)
        Assert.Contains("width=""400"" height=""70""", B.Html)
    End Sub
End Class
