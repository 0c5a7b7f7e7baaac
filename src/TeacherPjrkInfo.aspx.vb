Option Strict Off
Option Explicit On
Imports System.Web.UI.WebControls

''' <summary>
''' Lets a signed-in user score one course's teacher against a list of questions. On first load,
''' ShowFpage lists the SkyContent rows with SkyType 1 in the paged grid and stores their IDs,
''' joined by "*", in TextBoxN. GoUrlInfo then fills the literals from query-string values a to g
''' and looks up the teacher's name from c. On save, BtnSave_Click reads one posted answer per
''' stored ID, adds them up and inserts one SkyTeacherCorse row, unless the same user already has
''' one for that course. TextBoxN.Text and the literal texts carry the state from the first load to
''' the postback.
''' </summary>
Public Class TeacherPjrkInfo
    Inherits SchoolJwSoft

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '''<summary>
    '''LitTitle 控件。
    '''</summary>
    Protected WithEvents LitTitle As System.Web.UI.WebControls.Literal

    '''<summary>
    '''LiteralFY 控件。
    '''</summary>
    Protected WithEvents LiteralFY As System.Web.UI.WebControls.Literal

    '''<summary>
    '''DataArtList 控件。
    '''</summary>
    Protected WithEvents DataArtList As System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''LitFc 控件。
    '''</summary>
    Protected WithEvents LitFc As System.Web.UI.WebControls.Literal

    '''<summary>
    '''TextBox1 控件。
    '''</summary>
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox

    '''<summary>
    '''BtnSearch 控件。
    '''</summary>
    Protected WithEvents BtnSearch As System.Web.UI.WebControls.Button

    '''<summary>
    '''LiteralScript 控件。
    '''</summary>
    Protected WithEvents LiteralScript As System.Web.UI.WebControls.Literal

    '''<summary>
    '''BtnSave 控件。
    '''</summary>
    Protected WithEvents BtnSave As System.Web.UI.WebControls.Button

    '''<summary>
    '''Literal1 控件。
    '''</summary>
    Protected WithEvents Literal1 As System.Web.UI.WebControls.Literal

    '''<summary>
    '''Literal2 控件。
    '''</summary>
    Protected WithEvents Literal2 As System.Web.UI.WebControls.Literal

    '''<summary>
    '''Literal3 控件。
    '''</summary>
    Protected WithEvents Literal3 As System.Web.UI.WebControls.Literal

    '''<summary>
    '''Literal4 控件。
    '''</summary>
    Protected WithEvents Literal4 As System.Web.UI.WebControls.Literal

    '''<summary>
    '''Literal5 控件。
    '''</summary>
    Protected WithEvents Literal5 As System.Web.UI.WebControls.Literal

    '''<summary>
    '''Literal6 控件。
    '''</summary>
    Protected WithEvents Literal6 As System.Web.UI.WebControls.Literal

    '''<summary>
    '''Literal7 控件。
    '''</summary>
    Protected WithEvents Literal7 As System.Web.UI.WebControls.Literal

    '''<summary>
    '''TextBoxN 控件。
    '''</summary>
    Protected WithEvents TextBoxN As System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Literal8 控件。
    '''</summary>
    Protected WithEvents Literal8 As System.Web.UI.WebControls.Literal

    '以下占位符声明是 Web 窗体设计器所必需的。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '此调用是 Web 窗体设计器所必需的。
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Sql2008 runs only on the first request, before the login check.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Me.Page.IsPostBack = False Then
            Call Sql2008()
        End If

        ' JwcLogin runs on every request, whether it is a postback or a first load, so a save also
        ' goes through the login check.
        If Me.Page.IsPostBack Then Call JwcLogin() '回发时同样验证登录
        If Me.Page.IsPostBack = False Then
            Call JwcLogin()
            ' ShowFpage must fill TextBoxN before any postback, because BtnSave_Click builds its
            ' list of answer fields from that text.
            Call ShowFpage()
            '================================
            Call GoUrlInfo()
            '================================
            BtnSave.Attributes.Add("onClick", "return InDateInfo();")
        End If

    End Sub
#Region "///动态生成RadioButtonList默认值"
    ''' <summary>
    ''' Copies the query-string values into the literals, which BtnSave_Click later reads back as
    ''' the course and teacher fields. It also warns when the current user has already scored course
    ''' a.
    ''' </summary>
    Private Sub GoUrlInfo()
        Literal1.Text = SkyReplaceBad(Request.QueryString("a"))
        Literal2.Text = SkyReplaceBad(Request.QueryString("b"))
        Literal3.Text = SkyReplaceBad(Request.QueryString("c"))
        Dim TeaN As String = SkyReplaceBad(Request.QueryString("c"))
        ' The teacher's display name is looked up by the ID in c and kept in Literal8, so the name
        ' stored on save comes from the database rather than the URL.
        Dim sql As String = "Select UserName From skyTeacher Where UserID='" & TeaN & "'"
        Literal8.Text = XCRetReGStep(sql)
        Literal4.Text = SkyReplaceBad(Request.QueryString("d"))
        Literal5.Text = SkyReplaceBad(Request.QueryString("e"))
        Literal6.Text = SkyReplaceBad(Request.QueryString("f"))
        Literal7.Text = SkyReplaceBad(Request.QueryString("g"))
        '=======================================================
        Dim InfoArray() As String
        ' Slots 0 to 10 exist, but only 1, 2, 7 and 10 are set here. They follow the same layout
        ' as in BtnSave_Click, so the two duplicate checks compare the same fields.
        ReDim InfoArray(10)
        InfoArray(1) = SkyReplaceBad(Request.QueryString("a"))
        InfoArray(2) = SkyReplaceBad(Request.QueryString("b"))
        InfoArray(7) = Session.Item(SkyUserID)
        InfoArray(10) = Session.Item(SkyUserType)
        Dim PjID As String = SkyReplaceBad(Request.QueryString("ID"))
        TextBoxN.ToolTip = PjID
        ' TName is not declared locally here; this line assigns a member that this method shares
        ' with other code.
        TName = "SkyTeacherCorse"
        sql = "Select Count(*) From " & TName & " Where SkyCID='" & InfoArray(1) & "' And InUserID='" & InfoArray(7) & "' And InUserType=" & InfoArray(10)
        Dim UnRowN As Integer = CInt(XCRetReGStep(sql))
        ' A count above zero only puts a message script with the TeacherPjrk.aspx target into
        ' LiteralScript; the rest of the page is still built.
        If UnRowN <> 0 Then LiteralScript.Text = ShowMess("对不起，课程(" & InfoArray(2) & ")您已经评价过了，不能在评价了！", "TeacherPjrk.aspx")
    End Sub
#End Region
#Region "///单页生成"
    ''' <summary>
    ''' Builds the question grid and the ID list. Slots 1 to 4 of the Sql array are handed to
    ''' DataGridPage as the count query, list query, table name and key column; slot 0 stays empty.
    ''' </summary>
    Private Function ShowFpage()
        Dim i As Integer, Fpage As String
        Dim UTableName As String, Sql() As String, dsUser As Data.DataSet, sk As String
        ReDim Sql(4)
        UTableName = "SkyContent"
        Sql(1) = "Select Count(*) From " & UTableName & " Where SkyType=" & 1
        Sql(2) = "Select * From " & UTableName & " Where SkyType=" & 1 & " Order by ShowID Asc"
        '取出数据集
        dsUser = CreateDataSet(Sql(2), UTableName)
        sk = ""
        ' Rows with IDs 3, 5 and 9 build "3*5*9*", which the trim turns into "3*5*9". With no
        ' rows, TextBoxN is left empty.
        For i = 0 To dsUser.Tables(UTableName).Rows.Count - 1
            sk = sk & dsUser.Tables(UTableName).Rows(i)("ID") & "*"
        Next
        TextBoxN.Text = sk.Trim("*"c)
        '================================
        Sql(3) = UTableName
        Sql(4) = "id"
        '操作数据库=============================================================
        Fpage = DisPlayUrlPageCurrent()
        Call DataGridPage(DataArtList, Sql, LiteralFY, CInt(Fpage))
    End Function
#End Region
#Region "/// DataGrid1_ItemDataBound 鼠标效果"
    Private Sub DataArtList_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataArtList.ItemDataBound
        '鼠标效果
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            ' The row's colour before the hover is kept in the page-level script variable
            ' currentcolor, which onmouseout puts back.
            e.Item.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#EEEEEE'")
            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor")
        End If
    End Sub
#End Region

#Region "///DataGrid1_ItemCreated ADO.NET函数默认"
    Private Sub DataArtList_ItemCreated(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataArtList.ItemCreated
        If e.Item.ItemType = ListItemType.Item _
               Or e.Item.ItemType = ListItemType.EditItem _
               Or e.Item.ItemType = ListItemType.AlternatingItem Then
        End If
    End Sub
#End Region

#Region "/// BtnSave_Click 提交按钮"
    ''' <summary>
    ''' Builds a score string and a total from the posted answers, then inserts the row only if no
    ''' earlier row matches the course, user ID and user type.
    ''' </summary>
    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        '提交信息============
        Dim InfoArray() As String, TotalStr As String, UnRowN As Integer, sql As String, Sql1 As String, TName As String
        Dim s As String = ""
        Dim TotalNum As Integer = 0
        Dim PjID As String = TextBoxN.Text.ToString()
        Dim rad1 As String, RadioButtonListN As String
        Dim QueList() As String
        ' If TextBoxN is empty, Split returns one empty element, so the loop still runs once and
        ' reads the field named SkyInput with no ID added.
        QueList = PjID.Trim("*"c).Split("*"c)
        For i As Integer = 0 To UBound(QueList)
            rad1 = SkyInput & QueList(i)
            ' Each answer is read from the form field named SkyInput followed by the question ID.
            RadioButtonListN = SkyReplaceBad(Request.Form(rad1))
            s += RadioButtonListN.ToString() + "*"
            ' Val turns a missing or non-numeric answer into 0. For answers 5, none and 3, s
            ' becomes "5**3" after the trim and TotalNum is 8.
            TotalNum += CInt(Val(RadioButtonListN)) '未选的题按0分
        Next
        TotalStr = TotalNum.ToString
        s = s.Trim("*"c)
        '================================
        TName = "SkyTeacherCorse"
        ReDim InfoArray(10)
        ' These texts were set by GoUrlInfo on the first load and come back from view state on the
        ' postback.
        InfoArray(1) = Literal1.Text.ToString '课程编号
        InfoArray(2) = Literal2.Text.ToString '课程名称
        InfoArray(3) = Literal3.Text.ToString '教师ID
        InfoArray(4) = Literal8.Text.ToString '教师姓名
        InfoArray(5) = s '评分
        InfoArray(6) = TotalStr
        InfoArray(7) = Session.Item(SkyUserID)
        InfoArray(8) = Session.Item(SkyUserName)
        InfoArray(9) = SkyReplaceBad(Request.UserHostAddress.ToString)
        InfoArray(10) = Session.Item(SkyUserType)
        ' The count is checked again here because the check in GoUrlInfo only shows a message.
        ' This query passes its three values separately instead of joining them into the SQL text.
        UnRowN = CreateDataTableParam("Select Count(*) From " & TName & " Where SkyCID=? And InUserID=? And InUserType=?", TName, InfoArray(1), InfoArray(7), InfoArray(10)).Rows(0)(0) '已经评价过的不再插入
        If UnRowN = 0 Then
            Sql1 = "Insert Into " & TName & "(SkyCID,SkyCName,UserID,UserName,"
            Sql1 = Sql1 & "SkyCorse,SkyCorseInt,InUserID,InUserName,SkyIP,InUserType)"
            sql = Sql1 & " Values('" & InfoArray(1) & "','" & InfoArray(2) & "','" & InfoArray(3) & "','" & InfoArray(4) & "','" & InfoArray(5) & "','" & InfoArray(6) & "','" & InfoArray(7) & "','" & InfoArray(8) & "','" & InfoArray(9) & "','" & InfoArray(10) & "')"
            ' A return value of 0 from XCSqlOpr is treated as success and is logged with the
            ' teacher ID; any other value shows the failure message without a redirect.
            UnRowN = XCSqlOpr(sql)
            If UnRowN = 0 Then
                SkyLog = "评价信息成功输入到数据库，感谢您的评价！"
                LiteralScript.Text = ShowMess(SkyLog, "TeacherPjrk.aspx")
                UserOprLog("评价[" & InfoArray(3) & "]", SkyLog)
            Else
                LiteralScript.Text = ShowMessage("评价信息输入失败！")
            End If
        Else
            ' Unlike the warning in GoUrlInfo, this message uses ShowMessage, which is given no
            ' redirect target.
            LiteralScript.Text = ShowMessage("对不起，课程(" & InfoArray(2) & ")您已经评价过了，不能在评价了！")
        End If
    End Sub
#End Region

End Class
