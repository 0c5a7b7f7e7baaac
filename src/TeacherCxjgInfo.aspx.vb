''' <summary>
''' On the first request only, the page runs Sql2008, then JwcLogin, then GoUrlInfo. GoUrlInfo
''' copies query-string values a through g into literals, looks up a teacher name for parameter c,
''' and points the back link at the list page with parameter a. ShowUserInfo uses a to load
''' SkyTeacherCorse rows once and split them by InUserType 1 and 2. For each group it shows the sum
''' of SkyCorseInt, the row count and the average. It then matches each average against SkyGrade to
''' show a grade, its threshold, text and image.
''' </summary>
Public Class TeacherCxjgInfo
    Inherits SchoolJwSoft

    Protected WithEvents LitTitle As System.Web.UI.WebControls.Literal
    Protected WithEvents LitFc As System.Web.UI.WebControls.Literal
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents BtnSearch As System.Web.UI.WebControls.Button
    Protected WithEvents LiteralScript As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal1 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal2 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal3 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal4 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal5 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal6 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal7 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal8 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal9 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal10 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal11 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal12 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal13 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal14 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal16 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal17 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal18 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal19 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal20 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal21 As System.Web.UI.WebControls.Literal
    Protected WithEvents HyperLink1 As System.Web.UI.WebControls.HyperLink

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置用户代码以初始化页面
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Both blocks run only when the page is not posted back, so Sql2008 always runs before
    ''' JwcLogin and GoUrlInfo, and a postback does not recompute the literals here.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        If Page.IsPostBack = False Then
            Sql2008()
        End If

        If Page.IsPostBack = False Then
            JwcLogin()
            '声明常用信息
            GoUrlInfo() '定义表单参数

        End If

    End Sub

    '定义表单参数
    Private Sub GoUrlInfo()
        '----------------------------------------------------
        Literal1.Text = SkyReplaceBad(Request.QueryString("a"))
        Literal2.Text = SkyReplaceBad(Request.QueryString("b"))
        Literal3.Text = SkyReplaceBad(Request.QueryString("c"))
        Dim SkyTeacherID As String = SkyReplaceBad(Request.QueryString("c"))
        ' Parameter c is used twice: it is shown in Literal3 and it is the UserID whose UserName
        ' is fetched into Literal8.
        Dim TeacherSql As String = "Select UserName From skyTeacher Where UserID='" & SkyTeacherID & "'"
        Literal8.Text = XCRetReGStep(TeacherSql)
        Literal4.Text = SkyReplaceBad(Request.QueryString("d"))
        Literal5.Text = SkyReplaceBad(Request.QueryString("e"))
        Literal6.Text = SkyReplaceBad(Request.QueryString("f"))
        Literal7.Text = SkyReplaceBad(Request.QueryString("g"))
        '----------------------------------------------------
        Dim xUrl(10) As String
        xUrl(1) = SkyReplaceBad(Request.QueryString("a"))
        ' Only parameter a goes back into the list link; the same value becomes the SkyCID filter
        ' in ShowUserInfo.
        HyperLink1.NavigateUrl = "TeacherCxjgList.aspx?a=" & xUrl(1)
        '赋值需要用到的变量信息
        ShowUserInfo(xUrl(1))
        '当前学期代码
        xUrl(2) = SkyReplaceBad(Request.QueryString("b"))
        xUrl(7) = Session(SkyUserID)
        '----------------------------------------------------
        xUrl(10) = Session(SkyUserType)
        Dim SelSubjectID As String = SkyReplaceBad(Request.QueryString("ID"))
        '----------------------------------------------------
    End Sub


    ''' <summary>
    ''' Called only for its effect on the literals; as a Function with no assignment to its name it
    ''' returns Nothing.
    ''' </summary>
    Private Function ShowUserInfo(ByVal SkyCID As String)
        Dim m, Si As Integer
        Dim SkyDt, gradeDt As DataTable
        Dim SkySum As String
        Dim SkySum2 As Double '平均分不取整, 以免进到更高的分数线
        '----------------------------------------
        Dim u As Integer
        '----------------------------------------
        Dim sTable As String
        sTable = "SkyTeacherCorse"
        ' One query loads every row for the id. Both groups are then filtered in memory with
        ' DataTable.Select, so a second round trip is not needed.
        SQL = "Select SkyCorseInt,InUserType From " & sTable & " Where SkyCID='" & SkyCID & "'"
        SkyDt = CreateDataTable(SQL, sTable)
        '----------------------------------------
        m = 0
        '----------------------------------------
        '统计任课及课时
        Dim wrows() As DataRow
        '----------------------------------------
        wrows = SkyDt.Select("InUserType=1")
        ' For example, type-1 rows with SkyCorseInt 4, 6 and 5 give m = 15 and Si = 3, so the
        ' average is 5.
        Si = wrows.Length
        For u = 0 To Si - 1
            '-------------------
            m = m + wrows(u).Item("SkycorseInt")
        Next
        Literal9.Text = m.ToString
        Literal10.Text = Si.ToString
        '----------------------------------------
        '求平均
        If Si = 0 Then
            ' With no matching rows, 0/0 would give NaN. Forcing the divisor to 1 makes the
            ' average 0, while Literal10 has already shown the true count of 0.
            Si = 1
        End If

        ' The rounded string is for display only. SkySum2 keeps full precision for the lookup, so
        ' 14/3 shows 4.67 but compares as 4.666…, and a 4.67 threshold is not reached.
        SkySum = FormatNumber(CStr(m / Si), 2)
        SkySum2 = m / Si
        Literal11.Text = SkySum
        '根据该评价得到评分
        sTable = "SkyGrade"
        ' Sorting descending and reading row 0 picks the highest SkyNum not above the average.
        ' With thresholds 3, 5 and 8, an average of 6 selects 5. If the average is below every
        ' threshold, no row comes back and Literals 12–14 are left as they were.
        SQL = "Select * From " & sTable & " Where SkyNum<=" & SkySum2.ToString & " Order By SkyNum Desc"
        gradeDt = CreateDataTable(SQL, sTable)
        If gradeDt.Rows.Count <> 0 Then
            Literal12.Text = XcIsDBNull(gradeDt.Rows(0)("SkyGrade")) & " 分数线:" & XcIsDBNull(gradeDt.Rows(0)("SkyNum"))
            Literal13.Text = XcIsDBNull(gradeDt.Rows(0)("SkyInfo"))
            ' The stored SkyIMG value is placed directly into the src attribute of an img tag.
            Literal14.Text = "<Img Src='" & XcIsDBNull(gradeDt.Rows(0)("SkyIMG")) & "'>"
        End If
        '----------------------------------------
        '统计辅导及课时
        '----------------------------------------
        wrows = SkyDt.Select("InUserType=2")
        ' m must be reset here because it still holds the type-1 total; Si is reassigned from the
        ' new row set.
        m = 0
        Si = wrows.Length
        For u = 0 To Si - 1
            '-------------------
            m = m + wrows(u).Item("SkycorseInt")
        Next
        Literal16.Text = m.ToString
        Literal17.Text = Si.ToString
        '----------------------------------------
        '求平均
        If Si = 0 Then
            Si = 1
        End If

        SkySum = FormatNumber(CStr(m / Si), 2)
        SkySum2 = m / Si
        Literal18.Text = SkySum
        '根据该评价得到评分
        sTable = "SkyGrade"
        ' Same threshold lookup as above, applied to the type-2 average, and its result fills
        ' Literals 19–21.
        SQL = "Select * From " & sTable & " Where SkyNum<=" & SkySum2.ToString & " Order By SkyNum Desc"
        gradeDt = CreateDataTable(SQL, sTable)
        If gradeDt.Rows.Count <> 0 Then
            Literal19.Text = XcIsDBNull(gradeDt.Rows(0)("SkyGrade")) & " 分数线:" & XcIsDBNull(gradeDt.Rows(0)("SkyNum"))
            Literal20.Text = XcIsDBNull(gradeDt.Rows(0)("SkyInfo"))
            Literal21.Text = "<Img Src='" & XcIsDBNull(gradeDt.Rows(0)("SkyIMG")) & "'>"
        End If

    End Function


End Class
