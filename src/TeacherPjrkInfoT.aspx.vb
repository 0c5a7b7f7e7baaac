Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class TeacherPjrkInfoT
    Inherits SchoolJwSoft
#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '以下占位符声明是 Web 窗体设计器所必需的。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '所需的设计器代码
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' On first load the page runs Sql2008, then JwcLogin, then ShowFpage before GoUrlInfo, and
    ''' wires the save button. On a postback only JwcLogin runs here, so the grid, the literals and
    ''' TextBoxN keep whatever the first load put into them.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始化页的用户代码
        If Not Page.IsPostBack Then Sql2008()
        If Page.IsPostBack Then JwcLogin() '回发时同样验证登录
        If Not Page.IsPostBack Then
            JwcLogin()
            ShowFpage()
            GoUrlInfo()
            ' The client handler returns the result of InDateInfo, so when that script function
            ' returns false the click does not post back and BtnSave_Click never runs.
            BtnSave.Attributes.Add("onClick", "return InDateInfo();")
        End If
    End Sub
    ''' <summary>
    ''' Copies the query string values a to g into literals, because BtnSave_Click later reads
    ''' Literal1, Literal2, Literal3 and Literal8 instead of the query string. It then checks
    ''' whether the current session user has already rated course a.
    ''' </summary>
    Private Sub GoUrlInfo()
        Literal1.Text = SkyReplaceBad(Request.QueryString("a"))
        Literal2.Text = SkyReplaceBad(Request.QueryString("b"))
        Literal3.Text = SkyReplaceBad(Request.QueryString("c"))
        Dim SkyChange As String, SkyCount As Integer
        Dim SQL As String
        SkyChange = SkyReplaceBad(Request.QueryString("c"))
        SQL = "Select UserName From skyTeacher Where UserID='" & SkyChange & "'"
        ' Literal8 gets the UserName of the skyTeacher row whose UserID equals query value c, and
        ' is stored as UserName when the rating is saved.
        Literal8.Text = XCRetReGStep(SQL)
        Literal4.Text = SkyReplaceBad(Request.QueryString("d"))
        Literal5.Text = SkyReplaceBad(Request.QueryString("e"))
        Literal6.Text = SkyReplaceBad(Request.QueryString("f"))
        Literal7.Text = SkyReplaceBad(Request.QueryString("g"))
        ' Slots match the layout in BtnSave_Click: 1 is the course id, 2 is the course name, 7 is
        ' the session user id and 10 is the session user type.
        Dim JustOpenInfo(10) As String

        JustOpenInfo(1) = SkyReplaceBad(Request.QueryString("a"))
        JustOpenInfo(2) = SkyReplaceBad(Request.QueryString("b"))

        JustOpenInfo(7) = CType(Session(SkyUserID), String)
        JustOpenInfo(10) = CType(Session(SkyUserType), String)
        SkyChange = SkyReplaceBad(Request.QueryString("ID"))
        TextBoxN.ToolTip = SkyChange
        TName = "SkyTeacherCorse"
        SQL = "Select Count(*) From " & TName & " Where SkyCID='" & JustOpenInfo(1) & "' And InUserID='" & JustOpenInfo(7) & "' And InUserType=" & _
        JustOpenInfo(10)
        SkyCount = CInt(XCRetReGStep(SQL))
        ' A count of zero means this user has no saved rating for the course, so the page stays
        ' usable; otherwise the message script sends the user back to TeacherPjrk.aspx.
        If SkyCount = 0 Then Exit Sub
        LiteralScript.Text = ShowMess("对不起，课程(" & JustOpenInfo(2) & ")您已经评价过了，不能在评价了！", "TeacherPjrk.aspx")
    End Sub

    ''' <summary>
    ''' Joins the ID of every SkyContent row with SkyType=2, ordered by ShowID, into TextBoxN, which
    ''' tells BtnSave_Click which form fields to read. It then hands the count query, list query,
    ''' table name and key column to DataGridPage for the current page number.
    ''' </summary>
    Private Function ShowFpage()
        Dim MyQueryDs As DataSet
        Dim mCountNow As Integer
        Dim CurrentPage As String
        Dim PageInfo(4) As String
        Dim TName As String = "SkyContent"
        PageInfo(1) = "Select Count(*) From " & TName & " Where SkyType=2"
        PageInfo(2) = "Select * From " & TName & " Where SkyType=2 Order by ShowID Asc"
        MyQueryDs = CreateDataSet(PageInfo(2), TName)
        Dim tmpkey As String = ""
        For mCountNow = 0 To MyQueryDs.Tables(TName).Rows.Count - 1
            tmpkey = tmpkey & CStr(MyQueryDs.Tables(TName).Rows(mCountNow)("ID")) & "*"
        Next
        ' Trim removes the trailing separator, so IDs 3, 5 and 9 give "3*5*9"; with no matching
        ' rows the text is empty.
        tmpkey = tmpkey.Trim("*")
        TextBoxN.Text = tmpkey
        PageInfo(3) = TName
        PageInfo(4) = "id"
        CurrentPage = DisPlayUrlPageCurrent()
        DataGridPage(DataArtList, PageInfo, LiteralFY, CInt(CurrentPage))
    End Function

    ''' <summary>
    ''' Items and alternating items get a hover highlight that saves the old background in the
    ''' script variable currentcolor and restores it on mouse out.
    ''' </summary>
    Private Sub DataArtList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            e.Item.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#EEEEEE'")
            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor")
        End If
    End Sub

    Private Sub DataArtList_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.EditItem Or e.Item.ItemType = ListItemType.AlternatingItem Then
        End If
    End Sub

    Private Sub BtnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        Dim SkyAllScore As String = ""
        Dim JustOpenInfo(10) As String
        Dim mark As Integer
        Dim SkySum As Integer = 0
        Dim SkySumT As String
        Dim LengthNow As Integer
        Dim RadN As String
        Dim QueryN, SkyChangYong, AllQueryN, TName, SQL As String
        Dim StrArray() As String
        Dim LastIndex As Integer
        ' The ID list was written to TextBoxN on first load, e.g. "3*5"; each ID is appended to
        ' SkyInput to form the posted field name of that question's answer.
        SkyChangYong = TextBoxN.Text.ToString()
        AllQueryN = SkyChangYong.Trim("*")
        StrArray = AllQueryN.Split("*")
        mark = 0
        LastIndex = UBound(StrArray)
        LengthNow = 0
        ' With answers "4" and "5" this builds SkyAllScore "4*5*" (trimmed to "4*5") and SkySum 9.
        ' An empty ID list still splits into one empty element, so one field named SkyInput alone
        ' is read.
        While LengthNow <= LastIndex
            RadN = SkyInput & StrArray(LengthNow)
            QueryN = SkyReplaceBad(Request.Form(RadN))
            SkyAllScore = SkyAllScore & QueryN.ToString() & "*"
            ' Val of a missing or non-numeric answer is 0, so such a question adds nothing to the
            ' total.
            SkySum = SkySum + CInt(Val(QueryN)) '未选的题按0分
            LengthNow = LengthNow + 1
        End While
        SkySumT = SkySum.ToString()
        SkyAllScore = SkyAllScore.Trim("*")
        TName = "SkyTeacherCorse"
        JustOpenInfo(1) = Literal1.Text.ToString
        JustOpenInfo(2) = Literal2.Text.ToString
        JustOpenInfo(3) = Literal3.Text.ToString
        JustOpenInfo(4) = Literal8.Text.ToString
        JustOpenInfo(5) = SkyAllScore
        JustOpenInfo(6) = SkySumT

        JustOpenInfo(7) = CType(Session(SkyUserID), String)
        JustOpenInfo(8) = CType(Session(SkyUserName), String)
        JustOpenInfo(9) = SkyReplaceBad(Request.UserHostAddress.ToString)
        JustOpenInfo(10) = CType(Session(SkyUserType), String)
        '-----值输入处理开始-----

        mark = CreateDataTableParam("Select Count(*) From " & TName & " Where SkyCID=? And InUserID=? And InUserType=?", TName, JustOpenInfo(1), JustOpenInfo(7), JustOpenInfo(10)).Rows(0)(0) '已经评价过的不再插入
        ' The duplicate check runs again at save time, using the course id from Literal1 and the
        ' session user, so a second submit for the same course inserts nothing.
        If mark = 0 Then
            '-----SQL处理开始-----
            SQL = "Insert Into " & TName & "(SkyCID,SkyCName,UserID,UserName,"
            SQL &= "SkyCorse,SkyCorseInt,InUserID,InUserName,SkyIP,InUserType)"
            SQL &= " Values('" & JustOpenInfo(1) & "','" & JustOpenInfo(2) & "','" & JustOpenInfo(3) & "','" & JustOpenInfo(4) & "','" & JustOpenInfo(5) & "','" & _
            JustOpenInfo(6) & "','" & JustOpenInfo(7) & "','" & JustOpenInfo(8) & "','" & JustOpenInfo(9) & "','" & JustOpenInfo(10) & "')"
            ' XCSqlOpr returning 0 is taken as success below; any other value goes to the failure
            ' branch.
            mark = XCSqlOpr(SQL)
            If mark = 0 Then
                SkyLog = "评价信息成功输入到数据库，感谢您的评价！"
                ' The message script redirects to TeacherPjrk.aspx, and the log entry names the
                ' rated teacher by the id held in Literal3.
                LiteralScript.Text = ShowMess(SkyLog, "TeacherPjrk.aspx") '刷新转屏
                UserOprLog("评价[" & JustOpenInfo(3) & "]", SkyLog)
                '-----SQL处理完毕-----
            Else
                '关闭数据库错误处理开始
                LiteralScript.Text = ShowMessage("评价信息输入失败！")
                Response.Write(SQL)
                '关闭数据库错误处理开始
            End If
            '---------错误关闭处理end----------
        Else
            LiteralScript.Text = ShowMessage("对不起，课程(" & JustOpenInfo(2) & ")您已经评价过了，不能在评价了！")
        End If
        '-----值输入处理完毕-----
    End Sub

End Class
