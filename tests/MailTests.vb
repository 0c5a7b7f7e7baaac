Imports System.Text.RegularExpressions

Public Class MailTests
    ''' <summary>
    ''' Prefix of the alerts these pages raise; the tests compare whole alert texts.
    ''' </summary>
    Private Const Tip As String = "教务管理系统提示您:"

    ''' <summary>The teacher T10a (王老师) and the students S10a (李同学), S10b (赵同学), password p; no mail of theirs.</summary>
    Private Shared Sub Users()
        ' Mail to or from the three users is removed too, so counts and title lookups only see
        ' what each test creates.
        Db.Sql("delete from SkyTeacher where UserID='T10a'; delete from SkyStudent where UserID in ('S10a','S10b');" &
               "delete from SkyEmail where SkyFrom in ('T10a','S10a','S10b') or SkyTo in ('T10a','S10a','S10b');" &
               "insert into SkyTeacher(UserID,UserPwd,UserName) values('T10a','p','王老师');" &
               "insert into SkyStudent(UserID,UserPwd,UserName,SkyClass) values('S10a','p','李同学','1'),('S10b','p','赵同学','1');")
    End Sub

    Private Shared Function Mail(ByVal Title As String) As String
        ' IDs of every message with this title, one per line in ID order, or an empty string when
        ' there are none.
        Return Db.Sql("select ID from SkyEmail where SkyName='" & Title & "' order by ID")
    End Function

    ''' <summary>The name of the delete box in the row of message Id.</summary>
    Private Shared Function Box(ByVal B As Browser, ByVal Id As String) As String
        ' Takes the first input after the element titled with the message ID; an empty result
        ' means the message is not listed.
        Return Regex.Match(B.Html, "title=""" & Id & """><input[^>]*name=""([^""]+)""").Groups(1).Value
    End Function

    Private Shared Function Send(ByVal B As Browser, ByVal Page As String, ByVal [To] As String, ByVal Title As String) As String
        B.Open(Page)
        ' The body text is fixed, so callers vary only the page, the recipients and the title.
        Return B.Submit("BtnSend", "EasyMail_To", [To], "TxtTitle", Title, "TxtInfo", "请按时到校")
    End Function

    <Fact>
    Public Sub TeacherSendsToStudentsInBoxIn()
        Users()
        Dim B As Browser = Browser.LoggedIn("T10a", "p", 2)
        B.Open("/admin/BoxIn.aspx")
        ' The teacher's picker lists students but not the teacher, and each option calls addit,
        ' which the shared script must define.
        Assert.Contains(">李同学</option>", B.Html)
        Assert.Contains("addit(this.options[this.selectedIndex].value)", B.Html)
        Assert.DoesNotContain(">王老师</option>", B.Html)
        Assert.Contains("function addit(", New Browser().Open("/admin/js/AdminSkinDot.js"))
        ' Recipients are separated by commas; the trailing comma adds no third send.
        B.Submit("BtnSend", "EasyMail_To", "S10a,S10b,", "TxtTitle", "家长会10", "TxtInfo", "周五下午")
        ' VB literals have no escapes, so each \n here is a backslash and an n, as written in the
        ' page's alert.
        Assert.Equal(Tip & "发送内部信息提示\n共发送信息〖2〗条\n成功发送〖2〗条\n失败发送〖0〗条", B.Alerts().Single())
        ' SkyFromT 2 and SkyTot 1 are the sender and recipient types, teacher and student. SkyRead
        ' starts at 0.
        Assert.Equal("2|T10a|1|S10a|周五下午|0" & vbLf & "2|T10a|1|S10b|周五下午|0",
                     Db.Sql("select SkyFromT,SkyFrom,SkyTot,SkyTo,SkyInfo,SkyRead from SkyEmail where SkyName='家长会10' order by ID"))
        Assert.Contains("批量发送信息", Db.Sql("select OprTitle from SkyOprLog where UserID='T10a'"))
        ' An empty title counts as one attempt and one failure, and the stored count stays at 2.
        Send(B, "/admin/BoxIn.aspx", "S10a", "")
        Assert.Equal(Tip & "发送内部信息提示\n共发送信息〖1〗条\n成功发送〖0〗条\n失败发送〖1〗条\n您可能没有写发送标题或内容！", B.Alerts().Single())
        Assert.Equal("2", Db.Sql("select count(*) from SkyEmail where SkyFrom='T10a'"))
    End Sub

    <Fact>
    Public Sub StudentSendsToTeacherInSkyDataSend()
        Users()
        Dim B As Browser = Browser.LoggedIn("S10a", "p", 1)
        B.Open("/admin/Sky_DataSend.aspx")
        Assert.Contains(">王老师</option>", B.Html)
        Assert.Contains("addit(this.options[this.selectedIndex].value)", B.Html)
        Assert.DoesNotContain(">赵同学</option>", B.Html)
        Send(B, "/admin/Sky_DataSend.aspx", "T10a", "请假10")
        Assert.Equal(Tip & "发送内部信息提示\n共发送信息〖1〗条\n成功发送〖1〗条\n失败发送〖0〗条", B.Alerts().Single())
        ' The types are reversed here: 1 for the student sender and 2 for the teacher recipient.
        Assert.Equal("1|S10a|2|T10a", Db.Sql("select SkyFromT,SkyFrom,SkyTot,SkyTo from SkyEmail where SkyName='请假10'"))
        ' a failed send shows its statement as text
        B.Submit("BtnSend", "EasyMail_To", "T10a", "TxtTitle", "", "TxtInfo", "成绩<90分")
        Assert.Contains("失败发送〖1〗条", B.Alerts().Single())
        Assert.Contains("成绩&lt;90分", B.Html)
        Assert.DoesNotContain("成绩<90分", B.Html)
    End Sub

    <Fact>
    Public Sub StudentFindsReadsAndDeletesTeachersMessageInBoxOut()
        Users()
        Dim T As Browser = Browser.LoggedIn("T10a", "p", 2)
        Send(T, "/admin/BoxIn.aspx", "S10a", "考试安排10")
        Dim Id As String = Mail("考试安排10")
        T.Open("/admin/BoxOut.aspx")
        Assert.Contains("发件箱", T.Html)
        Assert.Contains("DisplayEmail.aspx?ID=" & Id & """>考试安排10</a>", T.Html)

        Dim S As Browser = Browser.LoggedIn("S10a", "p", 1)
        ' para=1 switches the same page to the inbox, where unread mail is shown in bold.
        S.Open("/admin/BoxOut.aspx?para=1")
        Assert.Contains("收件箱", S.Html)
        Assert.Contains("考试安排10</a></td><td><b>未读</b></td><td>T10a</td>", S.Html)
        ' Opening the message as its recipient sets SkyRead to 1, so the list then shows it
        ' underlined as read.
        S.Open("/admin/DisplayEmail.aspx?ID=" & Id)
        Assert.Contains("考试安排10", S.Html)
        Assert.Contains("请按时到校</textarea>", S.Html)
        Assert.Equal("1", Db.Sql("select SkyRead from SkyEmail where ID=" & Id))
        S.Open("/admin/BoxOut.aspx?para=1")
        Assert.Contains("考试安排10</a></td><td><u>已读</u></td>", S.Html)

        S.Submit("BtnDel", Box(S, Id), "on")
        Assert.Equal(Tip & "删除信箱信息成功!", S.Alerts().Single())
        Assert.Equal("", Mail("考试安排10"))
        ' The newest log row is read, since earlier runs may have logged other deletes.
        Assert.Equal("str=Delete From SkyEmail Where ID=" & Id,
                     Db.Sql("select OprInfo from SkyOprLog where UserID='S10a' and OprTitle='删除信箱信息成功!' order by ID desc limit 1"))
    End Sub

    <Fact>
    Public Sub StudentBoxListsInboxAndDeletesTheTickedMessages()
        Users()
        Db.Sql("insert into SkyEmail(SkyName,SkyInfo,SkyFromT,SkyFrom,SkyTot,SkyTo,SkyIP) values" &
               "('作业10','甲',2,'T10a',1,'S10b','127.0.0.1'),('作业10','乙',2,'T10a',1,'S10b','127.0.0.1'),('留言10','丙',2,'T10a',1,'S10b','127.0.0.1')")
        Dim Ids() As String = Mail("作业10").Split(ChrW(10))
        Dim Kept As String = Mail("留言10")
        Dim S As Browser = Browser.LoggedIn("S10b", "p", 1)
        ' Without para, the page is the outbox, so received mail is absent.
        S.Open("/admin/StudentBox.aspx")
        Assert.Contains("发件箱", S.Html)
        Assert.DoesNotContain("作业10", S.Html)
        S.Open("/admin/StudentBox.aspx?para=1")
        Assert.Contains("收件箱", S.Html)
        Assert.Equal(3, Regex.Matches(S.Html, "<b>未读</b>").Count)
        ' Both ticked boxes go in one post, and the 留言10 message must keep its ID.
        S.Submit("BtnDel", Box(S, Ids(0)), "on", Box(S, Ids(1)), "on")
        Assert.Equal(Tip & "删除成功!", S.Alerts().Single())
        Assert.Equal("", Mail("作业10"))
        Assert.Equal(Kept, Mail("留言10"))
    End Sub

    <Fact>
    Public Sub DisplayEmailMarksReadOnlyForTheRecipient()
        Users()
        Db.Sql("insert into SkyEmail(SkyName,SkyInfo,SkyFromT,SkyFrom,SkyTot,SkyTo,SkyIP) values('通知10','正文',2,'T10a',1,'S10a','127.0.0.1')")
        Dim Id As String = Mail("通知10")
        Dim T As Browser = Browser.LoggedIn("T10a", "p", 2)
        T.Open("/admin/DisplayEmail.aspx?ID=" & Id)
        Assert.Contains("<td>通知10</td>", T.Html)
        Assert.Contains("<td>T10a</td>", T.Html)
        Assert.Contains("<td>S10a</td>", T.Html)
        ' A sender viewing the message leaves it unread.
        Assert.Equal("0", Db.Sql("select SkyRead from SkyEmail where ID=" & Id))
        ' nobody else reads it
        Dim Other As String = Browser.LoggedIn("S10b", "p", 1).Open("/admin/DisplayEmail.aspx?ID=" & Id)
        Assert.DoesNotContain("通知10", Other)
        Assert.DoesNotContain("正文", Other)
    End Sub

    <Fact>
    Public Sub NewsListShowsSixNewestAPage()
        For I As Integer = 1 To 7
            Db.Sql("insert into SkyNews(SkyName,SkyUser,SkyInfo) values('新闻10-" & I & "','教务处','内容')")
        Next
        Dim B As New Browser()
        B.Open("/admin/NewsList.aspx")
        ' Six per page, newest first: page 1 holds items 7 down to 2, and page 2 holds item 1.
        Assert.Equal(6, Regex.Matches(B.Html, "DisplayInfo.aspx\?ID=\d+").Count)
        Assert.Contains(">新闻10-7</a>", B.Html)
        Assert.Contains(">新闻10-2</a>", B.Html)
        Assert.DoesNotContain(">新闻10-1</a>", B.Html)
        Assert.Contains(" 页数:[1/", B.Html)
        B.Open("/admin/NewsList.aspx?currentpage=2")
        Assert.Contains(">新闻10-1</a>", B.Html)
        Assert.Contains(" 页数:[2/", B.Html)
        ' a quote or a space in the query stays inside the page links
        B.Open("/admin/NewsList.aspx?q=" & Uri.EscapeDataString("a""b c"))
        ' In the href, the quote becomes &quot; and the page parameter joins with &amp;. In the
        ' script string, the quote is also backslash-escaped.
        Assert.Contains("newslist.aspx?q=a&quot;b c&amp;currentpage=1""", B.Html)
        Assert.Contains("newslist.aspx?q=a\&quot;b c&amp;currentpage='+this", B.Html)
        Assert.DoesNotContain("q=a""b", B.Html)
    End Sub

    <Fact>
    Public Sub DisplayInfoShowsNewsAndCountsViews()
        Db.Sql("insert into SkyNews(SkyName,SkyUser,SkyInfo) values('运动会10','教务处','<p>周三举行</p>')")
        Dim Id As String = Db.Sql("select max(ID) from SkyNews")
        Dim B As New Browser()
        ' The stored body HTML is output as is. The count shown is the one before this view: 0 is
        ' shown, then Flux becomes 1.
        B.Open("/admin/DisplayInfo.aspx?ID=" & Id)
        Assert.Contains("<h3>运动会10</h3>", B.Html)
        Assert.Contains("<p>周三举行</p>", B.Html)
        Assert.Contains("浏览: 0</p>", B.Html)
        Assert.Equal("1", Db.Sql("select Flux from SkyNews where ID=" & Id))
        B.Open("/admin/DisplayInfo.aspx?ID=" & Id)
        Assert.Contains("浏览: 1</p>", B.Html)
        Assert.Equal("2", Db.Sql("select Flux from SkyNews where ID=" & Id))
    End Sub

    <Fact>
    Public Sub DeleteWithNothingTickedDeletesNothing()
        Users()
        Db.Sql("insert into SkyEmail(SkyName,SkyInfo,SkyFromT,SkyFrom,SkyTot,SkyTo,SkyIP) values('保留10','正文',2,'T10a',1,'S10a','127.0.0.1')")
        Dim Id As String = Mail("保留10")
        Dim S As Browser = Browser.LoggedIn("S10a", "p", 1)
        For Each Page As String In {"/admin/BoxOut.aspx?para=1", "/admin/StudentBox.aspx?para=1"}
            S.Open(Page)
            ' The box must exist, so the prompt comes from nothing being ticked rather than from
            ' an empty list.
            Assert.NotEqual("", Box(S, Id))
            S.Submit("BtnDel")
            Assert.Equal(Tip & "请选择要删除的记录", S.Alerts().Single())
            Assert.Equal(Id, Mail("保留10"))
        Next
    End Sub

    <Fact>
    Public Sub EmptyRecipientListSendsNothing()
        Users()
        Dim T As Browser = Browser.LoggedIn("T10a", "p", 2)
        For Each Page As String In {"/admin/BoxIn.aspx", "/admin/Sky_DataSend.aspx"}
            ' A lone comma names no recipient: no alert appears, the title stays in the form, and
            ' nothing is stored.
            Send(T, Page, ",", "空收件人10")
            Assert.Empty(T.Alerts())
            Assert.Contains("value=""空收件人10"" name=""TxtTitle""", T.Html)
            Assert.Equal("", Mail("空收件人10"))
        Next
    End Sub
End Class
