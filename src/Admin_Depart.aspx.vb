Imports System.Web.UI.WebControls
Imports System.Globalization

Public Class Admin_Depart
    Inherits SchoolJwSoft

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents TxtDID1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtShowID1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents LitTitle As System.Web.UI.WebControls.Literal
    Protected WithEvents Btn2 As System.Web.UI.WebControls.Button
    Protected WithEvents LiteralScript As System.Web.UI.WebControls.Literal
    Protected WithEvents Btn1 As System.Web.UI.WebControls.Button
    Protected WithEvents TxtTerm2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtShowID2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtTerm1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents BtnDel As System.Web.UI.WebControls.Button
    Protected WithEvents BtnSearch As System.Web.UI.WebControls.Button
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents LitFc As System.Web.UI.WebControls.Literal
    Protected WithEvents LiteralFY As System.Web.UI.WebControls.Literal
    Protected WithEvents DataArtList As System.Web.UI.WebControls.DataGrid
    Protected WithEvents TxtDID2 As System.Web.UI.WebControls.TextBox

    '以下占位符声明是 Web 窗体设计器所必需的。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置初始化页的用户代码
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The first request checks login and admin rights, fills the grid and wires the client-side
    ''' checks. Postbacks repeat only MustAdminGL before the handlers run.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
     If Not Page.IsPostBack Then Sql2008()
        If Page.IsPostBack Then MustAdminGL() '回发时同样验证后台管理权限
        If Not Page.IsPostBack Then
            JwcLogin()
            MustAdminGL()             '后台管理权限
            ShowFpage()
            ' SkyDepartMent1 and SkyDepartMent2 are client-side scripts; a false return cancels
            ' the add or update postback.
            Me.Btn1.Attributes.Add("onclick", "return SkyDepartMent1()")
            Me.Btn2.Attributes.Add("onclick", "return SkyDepartMent2()")
        End If
    End Sub

    ''' <summary>
    ''' Fills DataArtList with one page of departments through DataGridPage. The array is read from
    ''' index 1 and holds, in order, a row-count query, the row query sorted by ShowID, the table
    ''' name and the key field; index 0 stays empty.
    ''' </summary>
    Private Function ShowFpage()

        '查询显示代码 开始===================================================
        Dim strSqlPage(4) As String
        Dim SkyTableName As String = "SkyDepartMent"
        strSqlPage(1) = "Select Count(*) From " & SkyTableName & ""
        strSqlPage(2) = "Select * From " & SkyTableName & "  Order by ShowID Asc"
        strSqlPage(3) = SkyTableName
        strSqlPage(4) = "id"
        '=== 显示内容部分 开始 ====================================================== '
        Dim PageNowStr As String = Me.DisPlayUrlPageCurrent()
        ' CInt throws if the current page text is not numeric.
        DataGridPage(DataArtList, strSqlPage, LiteralFY, CInt(PageNowStr))
        '查询显示代码 　　结束===================================================

    End Function

    '=== 删除调用子程序开始 ===========================================
    Private Sub DataArtList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataArtList.ItemDataBound '简单美化DataGrid
        ' Only data rows get the hover script; header, footer and pager rows keep their colours.
        If (e.Item.ItemType = ListItemType.Item) Or (e.Item.ItemType = ListItemType.AlternatingItem) Then   ' 当鼠标停留时更改背景色
            e.Item.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#EEEEEE'")
            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor")
        End If
    End Sub

    Private Sub DataArtList_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataArtList.ItemCommand
        ' Cell 0 holds the record ID. It is stored in TxtTerm2.ToolTip so that Btn2_Click knows
        ' which row to update on the next postback.
        Dim ModifyID As String = e.Item.Cells(0).Text.ToString()
        If e.CommandName.ToLower = "modify" Then
            Me.Btn2.Enabled = True
            ' Cells 3, 4 and 2 fill the name, ShowID and SkyDID boxes. Btn2_Click writes these
            ' back to the SkyDepart, ShowID and SkyDID columns.
            TxtTerm2.Text = e.Item.Cells(3).Text.ToString.Trim
            TxtShowID2.Text = e.Item.Cells(4).Text.ToString.Trim
            TxtDID2.Text = e.Item.Cells(2).Text.ToString.Trim

            Me.TxtTerm2.ToolTip = ModifyID
            LiteralScript.Text = ""
        End If
    End Sub

    Private Sub DataArtList_ItemCreated(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataArtList.ItemCreated
        Dim link As LinkButton
        Dim MyJstrA As String
        If (e.Item.ItemType = ListItemType.Item) Or (e.Item.ItemType = ListItemType.EditItem) Or (e.Item.ItemType = ListItemType.AlternatingItem) Then
            MyJstrA = "您确实要修改院系设置吗？"
            ' Assumes the first control in column 6 is a LinkButton; the cast throws if the grid
            ' columns are reordered.
            link = CType(e.Item.Cells(6).Controls(0), LinkButton)
            link.Attributes.Add("onclick", "return confirm('" & MyJstrA & "');")
        End If
    End Sub
    '=== 删除调用子程序，结束 ===========================================
    Private Sub BtnDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnDel.Click
        Dim chkSelect As New CheckBox
        Dim SkyHideCourse As String
        Dim item As DataGridItem
        Dim SkyCourseRef As String
        Dim SkySendData As String
        ' Each checked row contributes its checkbox ToolTip, used as the record ID, followed by
        ' "*".
        For Each item In Me.DataArtList.Items
            chkSelect = item.FindControl("ChkSelect")
            If chkSelect.Checked Then
                SkyCourseRef = chkSelect.ToolTip.ToString
                SkyHideCourse &= SkyCourseRef & "*"
            End If
        Next
        ' SkyHideCourse starts as Nothing, and in VB Nothing compares equal to "", so this test
        ' also catches the case where no box was checked.
        If SkyHideCourse = "" Then Response.Write(ShowMessage("请选择要删除的记录")) : Exit Sub
        Dim MyarrStrAry() As String = SkyHideCourse.Split("*")  '定义一个分隔符   
        SkySendData = "Delete From SkyDepartMent Where"
        Dim i As Integer
        ' The trailing "*" leaves an empty last element, which the loop skips by stopping at
        ' UBound - 1. For "3*7*" the split gives "3", "7" and "", which produces "Delete From
        ' SkyDepartMent Where ID=3 or ID=7 or".
        For i = 0 To UBound(MyarrStrAry) - 1
            SkySendData &= " ID=" & SqlNumText(MyarrStrAry(i).ToString, NumberStyles.Integer) & " or"
        Next
        ' Drops the final " or" (three characters), leaving "... Where ID=3 or ID=7".
        SkySendData = SkySendData.Substring(0, SkySendData.Length - 3)
        ' As elsewhere on these pages, a return of 0 from XCSqlOpr is treated as success.
        Dim XcCn As Integer = XCSqlOpr(SkySendData)
        If XcCn = 0 Then
            SkyLog = "删除院系信息成功!"
            LiteralScript.Text = ShowMess(SkyLog, ShowUrlDef())
        Else
            SkyLog = "删除院系信息失败！"
            LiteralScript.Text = ShowMessage(SkyLog)
        End If
        ' The log entry carries the full SQL text, which includes the deleted IDs.
        UserOprLog(SkyLog, "str=" & SkySendData.ToString) '日志记录
    End Sub

    Private Sub Btn1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn1.Click
        Dim MyArrInput(3) As String
        '验证用户输入=================================================
        Dim SkyTbname As String = "SkyDepartMent"
        ' The name and SkyDID are quoted with any single quotes doubled. ShowID is inserted
        ' unquoted after numeric normalisation.
        MyArrInput(1) = Me.TxtTerm1.Text.ToString.Trim
        MyArrInput(2) = Me.TxtShowID1.Text.ToString.Trim
        ' Trim(" ") removes only spaces, unlike Trim() on the other fields, which also removes
        ' tabs and line breaks.
        MyArrInput(3) = Me.TxtDID1.Text.ToString.Trim(" ")
        ' With Float style, "12.5" stays "12.5" and "1e2" becomes "100"; text that does not parse
        ' becomes "".
        MyArrInput(2) = SqlNumText(MyArrInput(2), NumberStyles.Float)
        Dim SkySendData As String = "Insert Into " & SkyTbname & "(SkyDepart,ShowID,SkyDID) Values("
        SkySendData &= "'" & MyArrInput(1).Replace("'", "''") & "'," & MyArrInput(2) & ",'" & MyArrInput(3).Replace("'", "''") & "')"
        Dim XcCn As Integer = XCSqlOpr(SkySendData)
        If XcCn = 0 Then
            SkyLog = "增加院系信息成功!"
            LiteralScript.Text = ShowMess(SkyLog, ShowUrlDef())
        Else
            SkyLog = "增加院系信息失败！"
            LiteralScript.Text = ShowMessage(SkyLog)
        End If
        UserOprLog(SkyLog, "名称=" & MyArrInput(1))
    End Sub

    Private Sub Btn2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn2.Click
        Dim MyArrInput(3) As String
        '验证用户输入=================================================
        Dim SkyTbname As String = "SkyDepartMent"
        MyArrInput(1) = Me.TxtTerm2.Text.ToString.Trim
        MyArrInput(2) = Me.TxtShowID2.Text.ToString.Trim
        MyArrInput(3) = Me.TxtDID2.Text.ToString.Trim(" ")
        ' The ID comes from the ToolTip set in DataArtList_ItemCommand. If no row was chosen with
        ' Modify, the ToolTip is empty and SqlNumText returns "".
        MyArrInput(0) = SqlNumText(Me.TxtTerm2.ToolTip.ToString.Trim, NumberStyles.Integer)
        MyArrInput(2) = SqlNumText(MyArrInput(2), NumberStyles.Float)
        Dim SkySendData As String = "Update " & SkyTbname & " Set SkyDepart='" & MyArrInput(1).Replace("'", "''") &
            "',ShowID=" & MyArrInput(2) & ",SkyDID='" & MyArrInput(3).Replace("'", "''") & "'"
        SkySendData &= " Where ID=" & MyArrInput(0)
        Dim XcCn As Integer = XCSqlOpr(SkySendData)
        If XcCn = 0 Then
            SkyLog = "修改院系信息成功！"
            LiteralScript.Text = ShowMessage(SkyLog)
            ' After a successful update the edit button is disabled again until another row is
            ' chosen with Modify.
            Me.Btn2.Enabled = False
            TxtTerm2.Text = ""
            Me.TxtTerm2.ToolTip = ""
            TxtShowID2.Text = ""
        Else
            SkyLog = "修改院系信息失败！"
            LiteralScript.Text = ShowMessage(SkyLog)
        End If
        UserOprLog(SkyLog, "ID=" & MyArrInput(0))
    End Sub

    ''' <summary>
    ''' Parses s with the given style under the invariant culture and returns the number in
    ''' invariant form, so the SQL always gets "." as the decimal separator. It returns "" for
    ''' Nothing or unparsable input. Example: "7" with Integer style gives "7", while "7.5" with
    ''' Integer style fails and gives "".
    ''' </summary>
    Private Function SqlNumText(ByVal s As String, ByVal style As NumberStyles) As String
        Dim n As Double
        If Not s Is Nothing AndAlso Double.TryParse(s, style, CultureInfo.InvariantCulture, n) Then
            Return n.ToString(CultureInfo.InvariantCulture)
        End If
        Return ""
    End Function
End Class
