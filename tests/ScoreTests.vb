Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Each test passes its own letter K to Course, so its codes D8K, K8K, T8K, S8K1.. and C8K differ
''' from every other test's.
''' </summary>
Public Class ScoreTests
    ''' <summary>
    ''' Page-side text of the term; the stored SkyTerm is '1', while the pages display the text
    ''' taken from the query string.
    ''' </summary>
    Private Const Term As String = "2024-2025学年第一学期"

    ' Department D8<K>, class K8<K> with the given students S8<K>1.., teacher T8<K> and course C8<K>;
    ' returns the query string that the score pages read (ID = the SkyCourse row, a..g its code, name, ...).
    Private Shared Function Course(ByVal K As String, ByVal ParamArray Names() As String) As String
        ' String.Format puts K into {0} of all three statements, which run in one sqlite3 call;
        ' the teacher row has no department.
        Db.Sql(String.Format("insert into SkyDepartMent(SkyDepart,SkyDID,ShowID) values('信息系{0}','D8{0}',8);" &
            "insert into SkyClass(SkyDID,SkyCID,SkyCName) values('D8{0}','K8{0}','八班{0}');" &
            "insert into SkyTeacher(UserID,UserPwd,UserName) values('T8{0}','p','王老师')", K))
        For I As Integer = 0 To Names.Length - 1
            ' Student numbers are S8, K, then I + 1: for K = "A", the first name becomes S8A1.
            ' Names go into the SQL literal as given, so a name with an apostrophe must arrive
            ' doubled, as "O''Brien" does.
            Db.Sql(String.Format("insert into SkyStudent(SkyDepart,SkyClass,UserID,UserPwd,UserName) values('D8{0}','K8{0}','S8{0}{1}','p','{2}')", K, I + 1, Names(I)))
        Next
        ' The rowid of the new SkyCourse row becomes the ID of the query string.
        Dim Id As String = Db.Sql(String.Format("insert into SkyCourse(SkyCID,SkyCName,UserID,UserName,SkyTerm,SkyDID,SkyClass) " &
            "values('C8{0}','数学','T8{0}','王老师','1','D8{0}','K8{0}'); select last_insert_rowid()", K))
        ' Each value is percent-encoded so the Chinese texts survive the query string.
        Dim E As Func(Of String, String) = AddressOf Uri.EscapeDataString
        ' For K = "A" this yields "?ID=<rowid>&a=C8A&b=…&g=K8A", with b the course name, c the
        ' teacher, d the term, e the department and f the class name.
        Return String.Format("?ID={0}&a=C8{1}&b={2}&c={3}&d={4}&e={5}&f={6}&g=K8{1}", Id, K, E("数学"), E("王老师"), E(Term), E("信息系" & K), E("八班" & K))
    End Function

    ' Score rows as ScoreInfo would have saved them: (student number, ScoreZH), ScorePs = ScoreZH - 10.
    Private Shared Sub Scores(ByVal K As String, ByVal ParamArray Rows() As String)
        ' Rows come in pairs, number then ScoreZH; ("S8F1","70") stores ScorePs 60, ScoreZH 70 and
        ' SkyAuto 1. An odd count makes Rows(I + 1) out of range.
        For I As Integer = 0 To Rows.Length - 1 Step 2
            ' Insert…select copies UserID and UserName from SkyStudent, so a number with no
            ' student inserts nothing.
            Db.Sql(String.Format("insert into SkyScore(SkyCID,SkyCName,SkyTerm,SkyDID,SkyClass,UserID,UserName,ScorePs,ScoreZH,SkyAuto) " &
                "select 'C8{0}','数学','1','D8{0}','K8{0}',UserID,UserName,{2}-10,{2},1 from SkyStudent where UserID='{1}'", K, Rows(I), Rows(I + 1)))
        Next
    End Sub

    ' The name prefix of a student's score boxes in the ScoreInfo grid, e.g. "DataArtList$ctl01$Textbox".
    Private Shared Function Boxes(ByVal B As Browser, ByVal UserID As String) As String
        ' Finds the student's number cell, the next cell, then the first input named "…$Textbox5";
        ' group 1 is the name before "$Textbox5". Callers append 1 to 5 to reach each score box.
        ' If the row is missing, only "$Textbox" is returned.
        Return Regex.Match(B.Html, "<td>" & UserID & "</td><td>[^<]*</td><td><input[^>]*name=""([^""]*)\$Textbox5""").Groups(1).Value & "$Textbox"
    End Function

    Private Shared Function Order(ByVal B As Browser, ByVal K As String) As String
        ' Student numbers of this K, in page order, comma-joined; \d matches one digit, so only
        ' S8K1 to S8K9 are recognised.
        Return String.Join(",", Regex.Matches(B.Html, "<td>(S8" & K & "\d)</td>").Select(Function(M) M.Groups(1).Value))
    End Function

    <Fact>
    Public Sub FirstOpenCreatesAnEmptyScoreRowForEachStudentOfTheClass()
        Dim Q As String = Course("A", "张三", "李四")
        Dim B As New Browser()
        ' An anonymous Browser opens ScoreInfo; the first opening adds an empty score row for each
        ' of the class's two students.
        B.Open("/admin/ScoreAdmin_ScoreInfo.aspx" & Q)
        Assert.Contains("系统自动增加学生成绩〖2〗人\n　成功增加　〖2〗人　失败操作〖0〗人！", B.Alerts().Single())
        Assert.Contains("课程名称: 数学 教师: 王老师", B.Html)
        ' Fresh rows carry the course's data, ScoreZH 0.0 and SkyAuto 0.
        Assert.Equal("S8A1|张三|数学|1|D8A|K8A|0.0|0" & vbLf & "S8A2|李四|数学|1|D8A|K8A|0.0|0",
            Db.Sql("select UserID,UserName,SkyCName,SkyTerm,SkyDID,SkyClass,ScoreZH,SkyAuto from SkyScore where SkyCID='C8A' order by UserID"))

        ' the next opening finds the rows and adds none
        B.Open("/admin/ScoreAdmin_ScoreInfo.aspx" & Q)
        Assert.Empty(B.Alerts())
        ' The grid lists S8A2 before S8A1.
        Assert.Equal("S8A2,S8A1", Order(B, "A"))
        Assert.Equal("2", Db.Sql("select count(*) from SkyScore where SkyCID='C8A'"))
    End Sub

    <Fact>
    Public Sub TeacherEntersAndSavesTheFiveScoresOfEachStudent()
        Dim Q As String = Course("B", "张三", "李四")
        Dim B As Browser = Browser.LoggedIn("T8B", "p", 2)
        B.Open("/admin/ScoreAdmin_ScoreInfo.aspx" & Q)
        Dim R1 As String = Boxes(B, "S8B1"), R2 As String = Boxes(B, "S8B2")
        ' Box digits 5, 4, 3, 2, 1 map to ScorePs, ScoreZy, ScoreQZ, ScoreQM and ScoreZH, as the
        ' select below shows: R1 box 1 = 75.5 lands in ScoreZH. Saved rows get SkyAuto 1.
        B.Submit("BtnSave", R1 & "5", "90", R1 & "4", "80", R1 & "3", "70", R1 & "2", "60", R1 & "1", "75.5",
                 R2 & "5", "50", R2 & "4", "51", R2 & "3", "52", R2 & "2", "53", R2 & "1", "54")
        Assert.Equal("教务管理系统提示您:更新学生成绩提示\n共更新学生成绩〖2〗条\n成功更新〖2〗条\n失败更新〖0〗条", B.Alerts().Single())
        Assert.Equal("S8B1|90.0|80.0|70.0|60.0|75.5|1" & vbLf & "S8B2|50.0|51.0|52.0|53.0|54.0|1",
            Db.Sql("select UserID,ScorePs,ScoreZy,ScoreQZ,ScoreQM,ScoreZH,SkyAuto from SkyScore where SkyCID='C8B' order by UserID"))
        ' The save is logged under the teacher's name with user type 2.
        Assert.Equal("王老师|2", Db.Sql("select UserName,UserType from SkyOprLog where UserID='T8B' and OprTitle='学生成绩输入'"))
    End Sub

    <Fact>
    Public Sub ScoreThatIsNotANumberIsNotSavedAndCountsAsFailed()
        Dim Q As String = Course("C", "张三", "李四")
        Dim B As Browser = Browser.LoggedIn("T8C", "p", 2)
        B.Open("/admin/ScoreAdmin_ScoreInfo.aspx" & Q)
        Dim R1 As String = Boxes(B, "S8C1"), R2 As String = Boxes(B, "S8C2")
        ' S8C1 has "abc" in box 2 and S8C2 a blank box 2; both rows fail, neither is written, so
        ' success is 0 and failures 2.
        B.Submit("BtnSave1", R1 & "5", "90", R1 & "2", "abc", R1 & "1", "88", R2 & "5", "70", R2 & "2", "", R2 & "1", "77")
        Dim Alert As String = B.Alerts().Single()
        Assert.Contains("成功更新〖0〗条\n失败更新〖2〗条", Alert)
        Assert.EndsWith("\n失败的原因可能是您输入的成绩不合法,或者可能不是数字,或者没有填写!", Alert)
        Assert.Equal("0.0|0.0|0" & vbLf & "0.0|0.0|0", Db.Sql("select ScorePs,ScoreZH,SkyAuto from SkyScore where SkyCID='C8C'"))

        ' The re-rendered page still holds the posted values, which FormFields reads back. Fixing
        ' only S8C2's box 2 saves that row, while S8C1 still fails on "abc".
        B.Submit("BtnSave1", R2 & "2", "66")
        Assert.Contains("成功更新〖1〗条\n失败更新〖1〗条", B.Alerts().Single())
        ' S8C2 now stores box 5 (70) as ScorePs and box 1 (77) as ScoreZH; S8C1 stays unsaved.
        Assert.Equal("S8C1|0.0|0.0|0" & vbLf & "S8C2|70.0|77.0|1", Db.Sql("select UserID,ScorePs,ScoreZH,SkyAuto from SkyScore where SkyCID='C8C' order by UserID"))
    End Sub

    <Fact>
    Public Sub HelpersFillAndComputeAColumnForEveryRowWithoutSaving()
        Dim Q As String = Course("D", "张三", "李四")
        Dim B As New Browser()
        B.Open("/admin/ScoreAdmin_ScoreInfo.aspx" & Q)
        Dim R1 As String = Boxes(B, "S8D1"), R2 As String = Boxes(B, "S8D2")
        ' 平时 (5) := 80, copied to 作业 (4), 50% of it into 期中 (3), then 综合 (1) from the weights
        B.Submit("Button1", "DrpSScore", "5", "TxtSet", "80")
        Assert.Equal("教务管理系统提示您:操作信息成功!", B.Alerts().Single())
        ' Button2 copies column DrpSScore into column DrpSScore1.
        B.Submit("Button2", "DrpSScore", "5", "DrpSScore1", "4")
        ' Button3 writes TxTCC percent of column 5 into column 3: 80 × 50% = 40.
        B.Submit("Button3", "DrpSScore", "5", "DrpSScore2", "3", "TxTCC", "50")
        ' Button4 computes box 1 from boxes 5, 4, 3, 2 weighted by TxtPs, TxtZy, TxtQZ and TxtQM
        ' as percentages.
        B.Submit("Button4", R1 & "2", "60", R2 & "2", "90", "TxtPs", "10", "TxtZy", "20", "TxtQZ", "30", "TxtQM", "40")
        Dim F As Dictionary(Of String, String) = B.FormFields()
        For Each R As String In {R1, R2}
            Assert.Equal({"80", "80", "40"}, {F(R & "5"), F(R & "4"), F(R & "3")})
        Next
        Assert.Equal("60", F(R1 & "1"))   ' 80*10% + 80*20% + 40*30% + 60*40%
        ' With 90 in box 2: 8 + 16 + 12 + 36 = 72.
        Assert.Equal("72", F(R2 & "1"))
        ' The helpers change only the form; the database rows stay empty.
        Assert.Equal("0.0|0.0|0", Db.Sql("select max(ScorePs),max(ScoreZH),max(SkyAuto) from SkyScore where SkyCID='C8D'"))
        ' a blank box or weight counts as 0
        B.Submit("Button3", R2 & "5", "", "DrpSScore", "5", "DrpSScore2", "3", "TxTCC", "50")
        B.Submit("Button4", R1 & "2", "", "TxtPs", "10", "TxtZy", "20", "TxtQZ", "30", "TxtQM", "")
        F = B.FormFields()
        ' A blank box 5 gives 0 × 50% = 0 in box 3.
        Assert.Equal("0", F(R2 & "3"))
        Assert.Equal("36", F(R1 & "1"))   ' 80*10% + 80*20% + 40*30%
    End Sub

    <Fact>
    Public Sub ScoreListOfACourseNamedHistoryCreatesTheRowsOfStudentsWithAnApostrophe()
        ' The course name in the query string becomes the plain word History, and the doubled
        ' apostrophe in the SQL literal is stored as a single one.
        Dim Q As String = Course("J", "O''Brien").Replace("b=" & Uri.EscapeDataString("数学"), "b=History")
        Dim B As New Browser()
        ' ScoreSort also creates missing score rows on its first opening, here for the one student
        ' whose name has an apostrophe.
        B.Open("/admin/ScoreAdmin_ScoreSort.aspx" & Q)
        Assert.Contains("成功增加　〖1〗人　失败操作〖0〗人！", B.Alerts().Single())
        Assert.Contains("History", B.Html)
        Assert.Equal("S8J1|O'Brien", Db.Sql("select UserID,UserName from SkyScore where SkyCID='C8J'"))
    End Sub

    <Fact>
    Public Sub ClassWithoutStudentsGetsNoScoreRowsAndIsSentBack()
        ' No names gives a class with no students.
        Dim Q As String = Course("E")
        Dim B As New Browser()
        B.Open("/admin/ScoreAdmin_ScoreInfo.aspx" & Q)
        Assert.Equal("教务管理系统提示您:该课程开设的班级没有学生,不能输入成绩!\n您必须定义该班级的学生后才能输入成绩！", B.Alerts().Single())
        Assert.Contains("window.location='ScoreAdmin_ScoreList.aspx';", B.Html)
        Assert.Equal("0", Db.Sql("select count(*) from SkyScore where SkyCID='C8E'"))
    End Sub

    <Fact>
    Public Sub ScoreListSortsByTheClickedColumn()
        Dim Q As String = Course("F", "张三", "李四", "王五")
        ' ScoreZH values are 70, 90 and 80 for S8F1, S8F2 and S8F3.
        Scores("F", "S8F1", "70", "S8F2", "90", "S8F3", "80")
        Dim B As New Browser()
        B.Open("/admin/ScoreAdmin_ScoreSort.aspx" & Q)
        Assert.Equal("S8F3,S8F2,S8F1", Order(B, "F"))
        ' Takes the __doPostBack target of the header link whose text is the combined-score
        ' column; &#39; is the quote as encoded in the href.
        Dim Header As String = Regex.Match(B.Html, "__doPostBack\(&#39;([^&]*)&#39;,&#39;&#39;\)"">综合成绩").Groups(1).Value
        B.PostBack(Header, "")
        ' The first click orders by ScoreZH descending: 90, 80, 70.
        Assert.Equal("S8F2,S8F3,S8F1", Order(B, "F"))
        B.PostBack(Header, "")
        ' A second click on the same header reverses it to 70, 80, 90.
        Assert.Equal("S8F1,S8F3,S8F2", Order(B, "F"))
    End Sub

    <Fact>
    Public Sub ScoreListIsExportedAsAGb2312ExcelFile()
        Dim Q As String = Course("G", "张三", "李四")
        ' Scores stores ScorePs = ScoreZH - 10, which is why 75.5 and 50 appear in the export.
        Scores("G", "S8G1", "85.5", "S8G2", "60")
        Dim B As New Browser()
        B.Open("/admin/ScoreAdmin_ScoreSort.aspx" & Q)
        Dim Fields As Dictionary(Of String, String) = B.FormFields()
        Fields("BtnExecl") = "x"
        ' The export is posted through Client directly, so the response is read as bytes instead
        ' of being stored by Take as page text.
        Dim Answer As HttpResponseMessage = B.Client.PostAsync(B.Url, New FormUrlEncodedContent(Fields)).Result
        Assert.Equal("application/ms-excel", Answer.Content.Headers.ContentType.MediaType)
        Assert.Matches("^attachment; filename=\S+\.xls$", String.Join("", Answer.Content.Headers.GetValues("Content-Disposition")))
        ' GB2312 is unavailable until the code-pages provider is registered.
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
        Dim Text As String = Encoding.GetEncoding("GB2312").GetString(Answer.Content.ReadAsByteArrayAsync().Result)
        Dim T As String = vbTab
        ' Every exported line ends with a tab; RemoveEmptyEntries drops the blank piece after the
        ' last line break. S8G2 comes before S8G1.
        Assert.Equal({"学号" & T & "姓名" & T & "平时成绩" & T & "作业成绩" & T & "期中成绩" & T & "期末成绩" & T & "综合成绩" & T,
                      "S8G2" & T & "李四" & T & "50" & T & "0" & T & "0" & T & "0" & T & "60" & T,
                      "S8G1" & T & "张三" & T & "75.5" & T & "0" & T & "0" & T & "0" & T & "85.5" & T},
                     Text.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries))
    End Sub

    <Fact>
    Public Sub StudentSeesTheCoursesOfHisClassWithHisCombinedScore()
        Course("H", "张三", "李四")
        ' Two more courses for the same class, so the student page lists three rows.
        Db.Sql("insert into SkyCourse(SkyCID,SkyCName,UserID,UserName,SkyTerm,SkyDID,SkyClass) values('C8H2','语文','T8H','王老师','1','D8H','K8H')")
        Db.Sql("insert into SkyCourse(SkyCID,SkyCName,UserID,UserName,SkyTerm,SkyDID,SkyClass) values('C8H3','英语','T8H','王老师','1','D8H','K8H')")
        ' A score row whose ScoreZH is null, for course C8H3.
        Db.Sql("insert into SkyScore(SkyCID,UserID,ScoreZH) values('C8H3','S8H1',null)")
        Scores("H", "S8H1", "88.5", "S8H2", "55")
        Dim B As Browser = Browser.LoggedIn("S8H1", "p", 1)
        B.Open("/admin/Sky_DataScore.aspx")
        Dim Rows As MatchCollection = Regex.Matches(B.Html, "<tr onmouseover.*?</tr>", RegexOptions.Singleline)
        Assert.Equal(3, Rows.Count)
        Assert.Contains("<td>英语</td><td>C8H3</td>", Rows(0).Value)
        ' The course whose score is null shows an empty score link.
        Assert.Contains("<td><a herf='#' title='详细信息'></a></td>", Rows(0).Value)
        Assert.Contains("<td>语文</td><td>C8H2</td>", Rows(1).Value)
        ' The course with no score row at all shows a placeholder text instead.
        Assert.Contains("<td>暂未输入</td>", Rows(1).Value)
        Assert.Contains("<td>数学</td><td>C8H</td>", Rows(2).Value)
        Assert.Contains("<td title=""1"">" & Term & "</td><td title=""D8H"">信息系H</td><td title=""K8H"">八班H</td>", Rows(2).Value)
        Assert.Contains("<td><a herf='#' title='详细信息'>88.5</a></td>", Rows(2).Value)
        ' The other student's score, 55, must not appear on this student's page.
        Assert.DoesNotContain(">55<", B.Html)
    End Sub

    <Fact>
    Public Sub StudentScoresNeedALogin()
        Dim B As New Browser()
        B.Open("/admin/Sky_DataScore.aspx")
        ' Without a login the page shows only the alert and no score grid.
        Assert.Equal("教务管理系统提示您:请不要非法登录到后台,或者您登录的时间太长,需要重新登录！", B.Alerts().Single())
        Assert.DoesNotContain("DataArtList", B.Html)
    End Sub
End Class
