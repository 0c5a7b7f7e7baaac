' Manages the terms in the SkyTerm table from an admin page. It lists them in a paged grid, adds
' and edits them through two text-box forms, deletes checked rows, and marks one term as the
' default. The grid's row events decorate each row and route its link commands either to loading
' the edit form or to switching the default. The edit form carries the row ID in TxtTerm2's
' ToolTip from the modify command to Btn2_Click. Each action that writes ends with UpdateSession,
' which copies the default term into session state and clears the application entry for the table.
Imports System.Data.SqlClient
Imports System.Data
Imports System.Web.UI.WebControls
Public Class Admin_Term
    Inherits SchoolJwSoft
#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents LitTitle As System.Web.UI.WebControls.Literal
    Protected WithEvents LiteralFY As System.Web.UI.WebControls.Literal
    Protected WithEvents DataArtList As System.Web.UI.WebControls.DataGrid
    Protected WithEvents LitFc As System.Web.UI.WebControls.Literal
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents BtnSearch As System.Web.UI.WebControls.Button
    Protected WithEvents BtnDel As System.Web.UI.WebControls.Button
    Protected WithEvents TxtTerm1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtShowID1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents ChkTerm1 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents TxtTerm2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtShowID2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents ChkTerm2 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Btn1 As System.Web.UI.WebControls.Button
    Protected WithEvents Btn2 As System.Web.UI.WebControls.Button
    Protected WithEvents LiteralScript As System.Web.UI.WebControls.Literal

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '即使如下，也可以在设计代码时执行 InitializeComponent()
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Login and permission are checked on every request; the grid and button handlers are set
        ' up on the first request after they pass.
        If Page.IsPostBack = False Then Sql2008() '检测数据库连接
        If Page.IsPostBack Then MustAdminGL() '回发时同样验证权限
        If Page.IsPostBack = False Then
            JwcLogin()
            MustAdminGL() '权限
            ShowFpage()
            ' The onclick handlers return the client-side function's result, so a false result
            ' stops the button from posting back. WebControl attributes are kept in view state, so
            ' setting them once on the first request is enough.
            Btn1.Attributes.Add("onclick", "return skyterm1()")
            Btn2.Attributes.Add("onclick", "return skyterm2()")
        End If
    End Sub
    ''' <summary>
    ''' Slots 1 to 4 of strGetFields hold the count query, the page query, the table name and the
    ''' key column, and slot 0 is left empty. DataGridPage receives them with the grid, the
    ''' LiteralFY literal and the page number from DisPlayUrlPageCurrent.
    ''' </summary>
    Private Function ShowFpage()
        Dim strPage As String
        Dim TName As String = "Skyterm"
        Dim strGetFields(4) As String
        strGetFields(1) = "Select Count(*) From " & TName & ""
        strGetFields(2) = "Select * From " & TName & "  Order by ID Asc"
        strGetFields(3) = TName
        strGetFields(4) = "id"
        strPage = DisPlayUrlPageCurrent()
        DataGridPage(DataArtList, strGetFields, LiteralFY, CInt(strPage))
    End Function
    Private Sub DataArtList_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataArtList.ItemDataBound
        Dim ArtID As String, ArtUserName As String, SkyTitleTemp As String
        Dim LinkBtn As LinkButton, Strjs As String
        ' Header, footer and other item types are skipped, so only data rows get the hover colours
        ' and link changes.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            '动态添加鼠标滑入离开事件（当前项颜色交替）
            e.Item.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#EEEEEE'")
            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor")

            ArtID = e.Item.Cells(2).Text.ToString    '获得ID
            ArtUserName = e.Item.Cells(3).Text.ToString  '获得学期
            ' The link in cell 2 arrives with its bound value as text, and that text is replaced
            ' here with a label.
            LinkBtn = CType(e.Item.Cells(2).Controls(0), LinkButton) '获得Main

            ' A text of "1" marks the default term, and its link is disabled so it cannot be
            ' chosen again. Every other row gets a tooltip and a confirm prompt naming the term
            ' taken from cell 3.
            If LinkBtn.Text = "1" Then
                LinkBtn.Text = "<font color=#FF0000>［默认学期］</Font>"
                LinkBtn.Enabled = False
            Else
                LinkBtn.Text = "［非默认学期］"
                SkyTitleTemp = "使[" & ArtUserName & "]为默认学期"
                LinkBtn.ToolTip = SkyTitleTemp
                Strjs = "系统提示您:您确实要使[" & ArtUserName & "]为默认学期吗?"
                LinkBtn.Attributes.Add("onclick", "return confirm('" & Strjs & "');")
            End If

        End If

    End Sub
    ''' <summary>
    ''' Both commands read the ID from cell 0. The command name is lowered before matching, so the
    ''' casing of CommandName in the markup does not matter.
    ''' </summary>
    Private Sub DataArtList_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataArtList.ItemCommand
        Dim ArtID As String = e.Item.Cells(0).Text.ToString   '获得ID
        Select Case e.CommandName.ToLower                '与LinkBut CommandName关联
            ' Fills the edit form from cells 3 and 4 and parks the row ID in TxtTerm2's ToolTip,
            ' where Btn2_Click reads it back on the next postback. This is the only place in the
            ' file that enables Btn2.
            Case "modify"           '模式修改
                Btn2.Enabled = True
                TxtTerm2.Text = e.Item.Cells(3).Text.ToString.Trim  '写入文本框内容
                TxtShowID2.Text = e.Item.Cells(4).Text.ToString.Trim  '写入文本框内容
                TxtTerm2.ToolTip = ArtID
                LiteralScript.Text = ""
            Case "skymain"
                Dim Sql As String, ID As String
                Dim TName As String = "SkyTerm"
                ID = e.Item.Cells(0).Text.ToString   '获得id
                ' A non-digit ID ends the command with nothing changed, so only digit strings are
                ' joined into the UPDATE below.
                If Not IsTermID(ID) Then Exit Sub
                ' SkyMain is cleared on every row first and then set on one ID, which leaves at
                ' most one default. In the reverse order the second statement would wipe the new
                ' default too.
                Sql = "update " & TName & " Set SkyMain=0"
                XCSqlOpr(Sql)
                Sql = "Update " & TName & " Set SkyMain=1 Where ID=" & ID.ToString
                XCSqlOpr(Sql)
                userOprLog("更改默认学期", "TermID=" & ID.ToString)
                ' The grid is rebound so the new default shows, and then the session copy of the
                ' default term is refreshed.
                ShowFpage()
                UpdateSession()
        End Select
    End Sub
    ''' <summary>
    ''' ItemCreated also runs when rows are rebuilt from view state on a postback, unlike
    ''' ItemDataBound, so the confirm prompt on the cell-6 link is attached on every request.
    ''' </summary>
    Private Sub DataArtList_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataArtList.ItemCreated
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.EditItem Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim LinkBtn As LinkButton, Strjs As String
            Strjs = "您确实要修改学期设置吗？"
            LinkBtn = CType(e.Item.Cells(6).Controls(0), LinkButton)               'js按钮控件
            LinkBtn.Attributes.Add("onclick", "return confirm('" & Strjs & "');")      'js确定函数
        End If
    End Sub

    Private Sub BtnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDel.Click
        Dim ChkActivity As New CheckBox
        Dim MyDataGridItem As DataGridItem
        Dim IDStr As String = ""
        Dim ID As String, A As Integer, IDq() As String
        ' IDs come from each checked row's ChkSelect tooltip. IDs that fail IsTermID are dropped
        ' without notice, and each kept ID is followed by an asterisk.
        For Each MyDataGridItem In DataArtList.Items
            ChkActivity = CType(MyDataGridItem.FindControl("ChkSelect"), CheckBox)
            If ChkActivity.Checked Then
                ID = ChkActivity.ToolTip.ToString()
                If IsTermID(ID) Then IDStr = IDStr & ID & "*"
            End If
        Next
        ' If no valid row was checked, a message is written straight into the response and no SQL
        ' runs.
        If IDStr = "" Then Response.Write(ShowMessage("请选择要删除的记录")) : Exit Sub
        ' Example: checked IDs 3 and 7 give "3*7*", which splits into "3", "7" and a trailing
        ' empty string. The loop stops one short of UBound to skip that empty item and builds
        ' "Delete From Skyterm Where ID=3 or ID=7 or". Substring then cuts the final " or".
        IDq = IDStr.Split(CChar("*"))
        IDStr = "Delete From Skyterm Where"
        For A = 0 To UBound(IDq, 1) - 1
            IDStr = IDStr & " ID=" & IDq(A).ToString & " or"
        Next
        IDStr = IDStr.Substring(0, IDStr.Length - 3)
        ' A return of 0 from XCSqlOpr is treated as success, as in the other handlers in this
        ' file.
        A = XCSqlOpr(IDStr)
        If A = 0 Then
            SkyLog = "删除学期信息成功!"
            LiteralScript.Text = ShowMess(SkyLog, ShowUrlDef())
        Else
            SkyLog = "删除学期信息失败！"
            LiteralScript.Text = ShowMessage(SkyLog)
        End If
        userOprLog(SkyLog, "str=" & IDStr.ToString)
        UpdateSession()
    End Sub


    ''' <summary>
    ''' Inserts a new term with SkyMain=0, so it becomes the default only through the grid's skymain
    ''' command.
    ''' </summary>
    Private Sub Btn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn1.Click
        Dim Tname As String, im As Integer, Sql As String
        Tname = "SkyTerm"
        Dim a(3) As String
        a(1) = TxtTerm1.Text.ToString.Trim
        a(2) = TxtShowID1.Text.ToString.Trim
        a(3) = "0"
        Sql = "Insert Into " & Tname & "(SkyTerm,ShowID,SkyMain) Values("
        ' Single quotes in the term name are doubled for the SQL literal. Val turns the ShowID
        ' text into a number: "12" gives 12, "12ab" gives 12 and "ab" gives 0.
        Sql = Sql & "'" & Replace(a(1), "'", "''") & "'," & Val(a(2)) & "," & a(3) & ")"
        im = XCSqlOpr(Sql)
        If im = 0 Then
            SkyLog = "增加学期信息成功!"
            LiteralScript.Text = ShowMess(SkyLog, ShowUrlDef())
        Else
            SkyLog = "增加学期信息失败！"
            LiteralScript.Text = ShowMessage(SkyLog)
        End If
        userOprLog(SkyLog, "Name=" & a(1).ToString)
        UpdateSession()
    End Sub

    ''' <summary>
    ''' Updates the row whose ID the modify command stored in TxtTerm2's ToolTip.
    ''' </summary>
    Private Sub Btn2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn2.Click
        Dim Tname As String, im As Integer, Sql As String
        Tname = "SkyTerm"
        Dim a(3) As String
        a(1) = TxtTerm2.Text.ToString.Trim
        a(2) = TxtShowID2.Text.ToString.Trim
        a(3) = "0"
        a(0) = TxtTerm2.ToolTip.ToString.Trim
        ' SkyMain is left as it is, so editing the default term keeps it the default.
        Sql = "Update " & Tname & " Set SkyTerm='" & Replace(a(1), "'", "''") & "',ShowID=" & Val(a(2))
        Sql = Sql & " Where ID=" & a(0)
        ' An empty or non-numeric ID counts as a failure (im = 1) without touching the database.
        If IsTermID(a(0)) Then
            im = XCSqlOpr(Sql)
        Else
            im = 1
        End If
        ' On success the edit form is cleared and Btn2 is disabled again, so another edit needs a
        ' fresh modify command.
        If im = 0 Then
            SkyLog = "修改学期成功!"
            LiteralScript.Text = ShowMess(SkyLog, ShowUrlDef())
            Btn2.Enabled = False
            TxtTerm2.Text = ""
            TxtTerm2.ToolTip = ""
            TxtShowID2.Text = ""
        Else
            SkyLog = "修改学期失败!"
            LiteralScript.Text = ShowMessage(SkyLog)
        End If
        userOprLog(SkyLog, "ID=" & a(0).ToString)
        UpdateSession()
    End Sub
    ''' <summary>
    ''' Accepts only a non-empty string of ASCII digits after trimming: " 12 " passes, while "",
    ''' "1a" and Nothing fail.
    ''' </summary>
    Private Function IsTermID(ByVal ID As String) As Boolean
        If ID Is Nothing Then Return False
        Dim S As String = ID.Trim()
        If S.Length = 0 Then Return False
        Dim C As Char
        For Each C In S
            If C < "0"c Or C > "9"c Then Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' Reads the rows with SkyMain=1 and stores the first row's ID and name under the SkyTermIDInfo
    ''' and SkyTermName session keys. If no row is the default, the session keeps its previous
    ''' values.
    ''' </summary>
    Sub UpdateSession()
        Dim Ds As DataSet, Sql As String, TName As String
        TName = "SkyTerm"
        Sql = "Select * From " & TName & " Where SkyMain=1"
        Ds = CreateDataSet(Sql, TName)
        If Ds.Tables(TName).Rows.Count <> 0 Then
            Session(SkyTermIDInfo) = XcIsDBNull(Ds.Tables(Tname).Rows(0)("ID"))
            Session(SkyTermName) = XcIsDBNull(Ds.Tables(Tname).Rows(0)("SkyTerm"))
        End If
        Ds.Dispose()
        ' The application-level entry named after the table is cleared on every call, whether or
        ' not a default row was found.
        Application(TName) = Nothing
    End Sub
End Class
