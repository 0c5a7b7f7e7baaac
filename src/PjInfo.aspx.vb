Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports SchoolJw.DataBase
Imports Microsoft.Win32
Imports System.Web.UI.WebControls
Imports System.Web.UI

''' <summary>
''' Lets a logged-in user score a course: question rows from SkyContent with SkyType=1 are listed,
''' course and teacher come from the query string, and one row per course, user and user type is
''' stored in SkyTeacherCorse.
''' </summary>
Public Class PjInfo
    Inherits SchoolJw.SchoolJwSoft

    Protected WithEvents LitTitle As System.Web.UI.WebControls.Literal
    Protected WithEvents LiteralFY As System.Web.UI.WebControls.Literal
    Protected WithEvents DataArtList As System.Web.UI.WebControls.DataGrid
    Protected WithEvents LitFc As System.Web.UI.WebControls.Literal
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents BtnSearch As System.Web.UI.WebControls.Button
    Protected WithEvents LiteralScript As System.Web.UI.WebControls.Literal
    Protected WithEvents BtnSave As System.Web.UI.WebControls.Button
    Protected WithEvents Literal1 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal2 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal3 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal4 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal5 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal6 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal7 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal8 As System.Web.UI.WebControls.Literal
    ''' <summary>
    ''' Text carries the '*'-joined question IDs that BtnSave_Click splits to find the posted answer
    ''' fields; ToolTip holds the query-string ID.
    ''' </summary>
    Protected WithEvents TextBoxN As System.Web.UI.WebControls.TextBox

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求使用此调用。
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        If Page.IsPostBack = False Then
            Call Sql2008()
        End If
        ' Together with the call below, JwcLogin runs on every request; on first load it runs
        ' after Sql2008 and before the page is filled.
        If Page.IsPostBack Then Call JwcLogin() '回发时同样验证登录
        If Page.IsPostBack = False Then
            Call JwcLogin()
            Call ShowFpage()
            Call GoUrlInfo()

            ' The button posts back only if InDateInfo() does not return false, so BtnSave_Click
            ' depends on that client check passing.
            BtnSave.Attributes.Add("onClick", "return InDateInfo();")
        End If
    End Sub

    ''' <summary>
    ''' Copies query values a to g into Literal1 to Literal7, which BtnSave_Click reads back on
    ''' postback, and warns when this user has already scored course a.
    ''' </summary>
    Private Sub GoUrlInfo()
        Dim Sql As String
        Dim ShuLiang As Integer

        Literal1.Text = SkyReplaceBad(SkyReplaceBad(Request.QueryString("a")))
        Literal2.Text = SkyReplaceBad(SkyReplaceBad(Request.QueryString("b")))
        Literal3.Text = SkyReplaceBad(SkyReplaceBad(Request.QueryString("c")))
        ''''教师ID

        Dim Array(10) As String
        Dim TmpUserID As String
        ''''''''''
        TmpUserID = SkyReplaceBad(SkyReplaceBad(Request.QueryString("c")))
        ' The teacher name for ID c goes to Literal8 and is later saved as UserName.
        Sql = "Select UserName From skyTeacher Where UserID='" & TmpUserID & "'"
        Literal8.Text = XCRetReGStep(Sql)
        ''''''''''
        Literal4.Text = SkyReplaceBad(Request.QueryString("d"))
        Literal5.Text = SkyReplaceBad(Request.QueryString("e"))
        Literal6.Text = SkyReplaceBad(Request.QueryString("f"))
        Literal7.Text = SkyReplaceBad(Request.QueryString("g"))
        ''''''''''
        Array(1) = SkyReplaceBad(Request.QueryString("a"))
        ''''CID
        Array(2) = SkyReplaceBad(Request.QueryString("b"))
        ''''CName
        Array(7) = Session(SkyUserID)
        Array(10) = Session(SkyUserType)
        ''''''''''
        TmpUserID = SkyReplaceBad(Request.QueryString("ID"))
        TextBoxN.ToolTip = TmpUserID
        ''''''''''
        TName = "SkyTeacherCorse"
        Sql = "Select Count(*) From " & TName
        Sql = Sql & " Where SkyCID='" & Array(1) & "'"
        Sql = Sql & " And InUserID='" & Array(7) & "'"
        ' InUserType is compared unquoted, as a number, unlike the two quoted text keys.
        Sql = Sql & " And InUserType=" & Array(10)

        ' Zero means there is no earlier evaluation and the page stays usable; otherwise ShowMess
        ' gets the warning and PjList.aspx.
        ShuLiang = CInt(XCRetReGStep(Sql))
        If ShuLiang = 0 Then
            Exit Sub
        End If
        LiteralScript.Text = ShowMess("对不起，课程(" & Array(2) & ")您已经评价过了，不能在评价了！", "PjList.aspx")
    End Sub

    ''' <summary>
    ''' Reads the SkyType=1 rows once to collect their IDs for TextBoxN, then hands the same queries
    ''' to DataGridPage for the visible list.
    ''' </summary>
    Private Function ShowFpage()
      Dim CurrentPage As String
      Dim SqlStr(4) As String
      Dim TName As String
      Dim MyDts As DataSet
      Dim TmpStarID As String, i As Integer

      TName = "SkyContent"

      SqlStr(1) = "Select Count(*) From " & TName & " Where SkyType=1"
      SqlStr(2) = "Select * From " & TName & " Where SkyType=1 Order by ShowID Asc"

      MyDts = CreateDataSet(SqlStr(2), TName)
      ''''
      TmpStarID = ""
      ' IDs 3, 5 and 9 give "3*5*9*", which is trimmed to "3*5*9"; no rows give an empty string.
      For i = 0 To MyDts.Tables(TName).Rows.Count - 1
          TmpStarID = TmpStarID & MyDts.Tables(TName).Rows(i)("ID") & "*"
      Next
      TmpStarID = TmpStarID.Trim("*")
      TextBoxN.Text = TmpStarID
      ''''
      SqlStr(3) = TName
      SqlStr(4) = "id"

      CurrentPage = DisPlayUrlPageCurrent()
      DataGridPage(DataArtList, SqlStr, LiteralFY, CInt(CurrentPage))
    End Function

    Private Sub DataArtList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataArtList.ItemDataBound
        If (e.Item.ItemType = ListItemType.Item) Or (e.Item.ItemType = ListItemType.AlternatingItem) Then
            ' Only data rows get the hover highlight; the old color is kept in the page-global
            ' script variable currentcolor and restored on mouseout.
            e.Item.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#EEEEEE'")
            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor")
        End If
    End Sub

    Private Sub DataArtList_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataArtList.ItemCreated
        If (e.Item.ItemType = ListItemType.Item) Or (e.Item.ItemType = ListItemType.EditItem) Or (e.Item.ItemType = ListItemType.AlternatingItem) Then

        End If
    End Sub

    ''' <summary>
    ''' Gathers one posted answer per question ID, sums them, and inserts a single evaluation row
    ''' unless one already exists.
    ''' </summary>
    Private Sub BtnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        Dim tmpStr As String = ""
        Dim Array(10) As String
        Dim Ret As Integer
        Dim Sql As String
        Dim TName As String
        Dim TotalNum As Integer = 0

        Dim StarID As String = TextBoxN.Text.ToString()
        Dim RadID As String, RadValue As String
        Dim RadArray() As String
        Dim i As Integer, ShowFen As String
        Dim TmpStr2 As String


        TmpStr2 = StarID.Trim("*")
        ' An empty StarID splits into one empty element, so the loop still runs once, for the
        ' field named SkyInput alone.
        RadArray = TmpStr2.Split("*")

        For i = 0 To UBound(RadArray)
            ' For example, StarID "3*5*9" reads fields SkyInput & "3", "5" and "9"; answers 4, 5
            ' and 3 give tmpStr "4*5*3*" and TotalNum 12.
            RadID = SkyInput & RadArray(i)
            RadValue = SkyReplaceBad(Request.Form(RadID))
            tmpStr = tmpStr & RadValue.ToString & "*"
            TotalNum = TotalNum + CInt(Val(RadValue)) '未选的题按0分
        Next
        ShowFen = TotalNum.ToString

        ' Trim drops every leading and trailing '*', so an unanswered first or last question
        ' leaves no empty slot; for example, answers "", 5, 3 become "5*3".
        tmpStr = tmpStr.Trim("*")
        ''''''''''''''
        TName = "SkyTeacherCorse"
        ' Course ID, course name, teacher ID and teacher name come back from the literals that
        ' GoUrlInfo set on first load and that view state kept.
        Array(1) = Literal1.Text.ToString
        Array(2) = Literal2.Text.ToString
        Array(3) = Literal3.Text.ToString
        Array(4) = Literal8.Text.ToString
        Array(5) = tmpStr
        Array(6) = ShowFen
        Array(7) = Session(SkyUserID)
        Array(8) = Session(SkyUserName)
        Array(9) = SkyReplaceBad(Request.UserHostAddress.ToString())
        Array(10) = Session(SkyUserType)

        ''''''''''
      Ret = CreateDataTableParam("Select Count(*) From " & TName & " Where SkyCID=? And InUserID=? And InUserType=?", TName, Array(1), Array(7), Array(10)).Rows(0)(0) '已经评价过的不再插入
      ''''''''''
      If Ret = 0 Then
            ' Columns map in order to Array(1) through Array(10).
            Sql = "Insert Into " & TName & "(SkyCID,SkyCName,UserID,UserName,"
            Sql = Sql & "SkyCorse,SkyCorseInt,InUserID,InUserName,SkyIP,InUserType)"
            Sql = Sql & " Values('" & Array(1) & "','" & Array(2) & "','"
            Sql = Sql & Array(3) & "','" & Array(4) & "','" & Array(5) & "','"
            Sql = Sql & Array(6) & "','" & Array(7) & "','" & Array(8) & "','"
            Sql = Sql & Array(9) & "','" & Array(10) & "')"
            Ret = XCSqlOpr(Sql)
            ' A return value of 0 from XCSqlOpr counts as success; any other value shows the
            ' failure message.
            If Ret = 0 Then
                SkyLog = "评价信息成功输入到数据库，感谢您的评价！\n\n您给的成绩是：" & ShowFen.ToString & "分！"
                LiteralScript.Text = ShowMess(SkyLog, "PjList.aspx")
                ' The action is logged only after a successful insert.
                Call UserOprLog("评价[" & Array(3) & "]", SkyLog)
            Else
                LiteralScript.Text = ShowMessage("评价信息输入失败！")
            End If
        Else
            ' ShowMessage gets no target page here, while the success path passes PjList.aspx to
            ' ShowMess.
            LiteralScript.Text = ShowMessage("对不起，课程(" & Array(2) & ")您已经评价过了，不能在评价了！")
        End If
    End Sub
End Class
