Imports System.Data
Imports System.Data.OleDb
Imports Sky.Web.Control
Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.HttpServerUtility
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.Control
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.HttpCookie

Partial Public Class ScoreAdmin_ScoreSort
    Inherits SchoolJwSoft

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置初始化页的用户代码
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' On the first request only, reads the course context from the query string, fills the header
    ''' literals, looks up the course row and seeds score rows if none exist; ShowFpage then binds
    ''' the grid on every request, postbacks included, so on the first request it runs after any
    ''' seeding done above.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Me.Page.IsPostBack Then Sql2008()
        If Not Me.Page.IsPostBack Then
            Dim ArrStr(10) As String
            Dim SkyCID As String
            ' ID is matched against the SkyCourse row key, while "a" is the value matched against
            ' SkyScore.SkyCID everywhere on this page.
            Dim CourseID As String = SkyReplaceBad(Request.QueryString("ID"))
            SkyCID = SkyReplaceBad(Request.QueryString("a"))
            LiteralNum.Text = SkyCID
            ' Slots 0–7 come from the query string and slots 8–10 from the course row;
            ' InitScoreStudent reads them by position, so this order must stay fixed.
            ArrStr(0) = CourseID.ToString
            ArrStr(1) = SkyReplaceBad(Request.QueryString("a"))
            ArrStr(2) = SkyReplaceBad(Request.QueryString("b"))
            ArrStr(3) = SkyReplaceBad(Request.QueryString("c"))
            ArrStr(4) = SkyReplaceBad(Request.QueryString("d"))
            ArrStr(5) = SkyReplaceBad(Request.QueryString("e"))
            ArrStr(6) = SkyReplaceBad(Request.QueryString("f"))
            ArrStr(7) = SkyReplaceBad(Request.QueryString("g"))
            LiteralfName.Text = ArrStr(2)
            LiteralTeacher.Text = ArrStr(3)
            LiteralTerm.Text = ArrStr(4)
            LiteralYx.Text = ArrStr(5)
            LiteralClass.Text = ArrStr(6)
            Dim Common As DataSet
            Dim CommonSql As String
            Dim TableName As String = "SkyCourse"
            ' Val makes the key numeric before it is put into the SQL, so an ID of "abc" becomes
            ' "Where ID=0" and "12abc" becomes "Where ID=12".
            CommonSql = "Select * From " & TableName & " Where ID=" & CStr(Val(CourseID))
            Common = New DataSet
            Common = CreateDataSet(CommonSql, TableName)
            ' When no course row matches, slots 8–10 stay Nothing and are passed on that way as
            ' insert values.
            If Common.Tables(TableName).Rows.Count <> 0 Then
                ArrStr(8) = CStr(Common.Tables(TableName).Rows(0).Item("SkyTerm"))
                ArrStr(9) = CStr(Common.Tables(TableName).Rows(0).Item("SkyDID"))
                ArrStr(10) = CStr(Common.Tables(TableName).Rows(0).Item("SkyClass"))
            End If
            Call InitScoreStudent(ArrStr)
        End If
        ShowFpage()
    End Sub

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '该占位符声明是 Web 窗体设计器所必需的。
    Private designerPlaceholderDeclaration As System.Object
#End Region
    ''' <summary>
    ''' Walks the grid rows currently bound, reads each row's five score boxes and writes them to
    ''' SkyScore by the ID in the first cell, then reports the totals in a script message.
    ''' </summary>
    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Successnum As Integer = 0
        Dim ErrorNum As Integer = 0
        Dim cs As New TextBox
        Dim ArrInput(5) As String
        Dim m As Integer
        Dim TableName, Sql, MsgStr As String
        Dim rowsNum As Integer
        Dim Item As DataGridItem
        Dim ScoreID As String
        TableName = "SkyScore"
        For Each Item In DataArtList.Items
            ScoreID = Item.Cells(0).Text.ToString
            ' Textbox5 through Textbox1 feed ScorePs, ScoreZy, ScoreQZ, ScoreQM and ScoreZH, in
            ' the order the statement below uses them.
            For m = 5 To 1 Step -1
                cs = CType(Item.FindControl("Textbox" & m.ToString), TextBox)
                ArrInput(m) = cs.Text.ToString
            Next
            Sql = "Update " & TableName & " Set "
            Sql = Sql & " ScorePs=" & ArrInput(5) & ""
            Sql = Sql & ",ScoreZy=" & ArrInput(4)
            Sql = Sql & ",ScoreQZ=" & ArrInput(3)
            Sql = Sql & ",ScoreQM=" & ArrInput(2)
            Sql = Sql & ",ScoreZH=" & ArrInput(1)
            Sql = Sql & ",SkyAuto=1"
            Sql = Sql & " Where ID=" & ScoreID.ToString
            ' A row is written only when all five boxes are numeric; otherwise -1 marks it failed
            ' without calling XCSqlOpr.
            If IsNumeric(ArrInput(1)) And IsNumeric(ArrInput(2)) And IsNumeric(ArrInput(3)) And IsNumeric(ArrInput(4)) And IsNumeric(ArrInput(5)) Then
                rowsNum = XCSqlOpr(Sql)
            Else
                rowsNum = -1
            End If
            ' Only a return of 0 counts as success. For three rows where one has an empty box, the
            ' message reports 3 in total, 2 succeeded and 1 failed, and adds the hint line.
            If rowsNum = 0 Then
                Successnum = Successnum + 1
            Else
                ErrorNum = ErrorNum + 1
            End If
        Next
        MsgStr = "更新学生成绩提示\n"
        MsgStr = MsgStr & "共更新学生成绩〖" & CStr(Successnum + ErrorNum) & "〗条\n"
        MsgStr = MsgStr & "成功更新〖" & Successnum.ToString & "〗条\n失败更新〖" & ErrorNum.ToString & "〗条"
        If ErrorNum <> 0 Then MsgStr = MsgStr & "\n失败的原因可能是您输入的成绩不合法,或者可能不是数字,或者没有填写!"
        LiteralScript.Text = ShowMessage(MsgStr)
    End Sub
    ''' <summary>
    ''' Performs exactly the same save as BtnSave_Click.
    ''' </summary>
    Private Sub BtnSave1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call BtnSave_Click(sender, e)
    End Sub
    '************************系统调用区*****************************
#Region "系统调用区"
    Private Sub DataArtList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataArtList.ItemDataBound
        ' Header, footer and pager rows are skipped, so only data rows get the hover highlight.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            ' The row's own background is kept in the client-side variable currentcolor so that
            ' onmouseout can restore it.
            e.Item.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#EEEEEE'")
            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor")
        End If
    End Sub
    ''' <summary>
    ''' Reloads every score row for the course and rebinds them sorted through a DataView, instead
    ''' of going through the paged binding in ShowFpage.
    ''' </summary>
    Private Sub DataArtList_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DataArtList.SortCommand
        Dim TableName As String = "SkyScore"
        Dim SkyCourseID As String = SkyReplaceBad(Request.QueryString("a"))
        Dim CommonSql As String = "Select * From " & TableName & " Where SkyCID='" & SkyCourseID & "' Order By ID Asc"
        Dim Common As New DataSet
        Common = CreateDataSet(CommonSql, TableName)
        '-----
        Dim Dv As DataView = Common.Tables(TableName).DefaultView

        Dim SortCount As Integer 'sort count 
        Dim SortField As String '排序字段
        Dim SortOrder As String '排序状态
        SortField = e.SortExpression.ToString '获取排序字段

        '更新排序状态和排序计数
        If Session(SortField) Is Nothing Then
            ' The session entry keyed by the field name counts clicks: the first click stores 0
            ' and sorts Desc; later clicks add one, so count 1 gives Asc, count 2 gives Desc, and
            ' so on alternating.
            Session(SortField) = Convert.ToInt32(0)
            SortOrder = " Desc"
        Else
            SortCount = CType(Session(SortField), Integer)
            SortCount = SortCount + 1
            Session(SortField) = SortCount
            If SortCount Mod 2 = 0 Then
                SortOrder = " Desc"
            Else
                SortOrder = " Asc"
            End If
        End If

        '使用DataView的排序功能
        Dv.Sort = SortField & SortOrder
        Me.DataArtList.DataSource = Dv
        Me.DataArtList.DataBind()
    End Sub

#End Region
    ''' <summary>
    ''' Builds the array for DataGridPage: slot 1 counts the course's score rows, slot 2 selects
    ''' them by descending ID, slots 3 and 4 hold the table and key column, and slot 0 is left
    ''' empty.
    ''' </summary>
    Private Function ShowFpage()
        Dim TableName As String = "SkyScore"
        Dim SkyCourseID As String = SkyReplaceBad(Request.QueryString("a"))
        Dim CommonSqlarr(4) As String
        CommonSqlarr(1) = "Select Count(*) From " & TableName & " Where SkyCID='" & SkyCourseID & "'"
        CommonSqlarr(2) = "Select * From " & TableName & " Where SkyCID='" & SkyCourseID & "' Order by ID Desc"
        CommonSqlarr(3) = TableName
        CommonSqlarr(4) = "id"
        Dim str As String = DisPlayUrlPageCurrent()
        ' The current page number from DisPlayUrlPageCurrent goes through CInt, which throws if
        ' the text is not numeric.
        Call DataGridPage(DataArtList, CommonSqlarr, LiteralFY, CInt(str))
    End Function
    ''' <summary>
    ''' Seeds SkyScore with one row per student only when the course value has no score rows yet, so
    ''' later visits never overwrite entered scores.
    ''' </summary>
    Private Function InitScoreStudent(ByVal A() As String)
        Dim SkyCID As String = A(1)
        Dim SkyClass As String = A(7)

        Dim TableName As String = "SkyScore"

        Dim SelectSql As String = "Select Count(*) From " & TableName & " Where SkyCID='" & SkyCID & "'"
        Dim SuccessNum As Integer = 0
        Dim ErrorNum As Integer = 0
        Dim ScoreCount As Integer = CInt(XCRetReGStep(SelectSql))
        If ScoreCount = 0 Then
            '需要初始化
            '搜索该班级的学生
            TableName = "SkyStudent"
            ' Students are selected by the class from query value "g" (A(7)), while the SkyClass
            ' written into each score row comes from the course row (A(10)).
            SelectSql = "Select UserID,UserName,ID From " & TableName & " Where SkyClass='" & SkyClass.ToString & "' Order by ID Asc"
            Dim Common As New DataSet
            Common = CreateDataSet(SelectSql, TableName)
            If Common.Tables(TableName).Rows.Count <> 0 Then
                '读取表的数据
                Dim TableNameX As String = "SkyScore"
                For i As Integer = 0 To Common.Tables(TableName).Rows.Count - 1
                    '插入数据开始
                    Dim insertstr As String = "Insert Into " & TableNameX
                    insertstr = insertstr & "(SkyCID,SkyCName,SkyTerm,SkyDid,SkyClass,UserID,UserName)"
                    insertstr = insertstr & " Values(?,?,?,?,?,?,?)"
                    ' The seven values bind by position to the ? placeholders: the course value
                    ' and SkyCName from the query, then term, SkyDID and class from the course
                    ' row, then the student's UserID and UserName.
                    Dim InsertResult As Integer = XCSqlOprParam(insertstr, A(1), A(2), A(8), A(9), A(10), Common.Tables(TableName).Rows(i).Item("UserID").ToString, Common.Tables(TableName).Rows(i).Item("UserName").ToString)
                    ' As with the updates, only a return of 0 is counted as a successful insert.
                    If InsertResult = 0 Then
                        SuccessNum = SuccessNum + 1
                    Else
                        ErrorNum = ErrorNum + 1
                    End If
                Next
                Dim SuccessMsg As String = "系统提示\n系统自动把改课程的学生显示到列表中，供您输入成绩!\n该提示每个班级可能都提示一次！"
                SuccessMsg = SuccessMsg & "\n系统自动增加学生成绩〖" & CType(SuccessNum + ErrorNum, String) & "〗人"
                SuccessMsg = SuccessMsg & "\n　成功增加　〖" & SuccessNum.ToString & "〗人　失败操作〖" & ErrorNum.ToString & "〗人！"
                LiteralScript.Text = ShowMessage(SuccessMsg)
            Else
                ' With no students in the class, ScoreAdmin_ScoreList.aspx is passed to ShowMess
                ' together with the message.
                LiteralScript.Text = ShowMess("该课程开设的班级没有学生,不能输入成绩!\n您必须定义该班级的学生后才能输入成绩！", "ScoreAdmin_ScoreList.aspx")
            End If
        End If

    End Function
    ''' <summary>
    ''' Passes the class text followed by the LiteralfName text as the second argument of the export
    ''' call.
    ''' </summary>
    Private Sub BtnExecl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExecl.Click
        Call DataGridToExcel(DataArtList, LiteralClass.Text.ToString & LiteralfName.Text.ToString)
    End Sub
End Class
