Imports System.Web.UI.WebControls

''' <summary>
''' Admin page for SkyContent rows whose SkyType is 2: it lists them in a paged grid, loads one row
''' into the edit boxes, saves the boxes back as an insert or an update, and deletes checked rows.
''' State passes between postbacks through TxtNote.ToolTip. The grid's modify command stores the row
''' ID there, Btn1_Click updates that row when the ID is set and inserts otherwise, and a successful
''' save clears it. Paging, data access, message scripts and logging come from the base class
''' SchoolJwSoft. Deletes that reach the database are always logged, while saves are logged only on
''' success.
''' </summary>
Public Class pjAdmin_Teacher
    Inherits SchoolJwSoft

    Protected WithEvents LitTitle As System.Web.UI.WebControls.Literal
    Protected WithEvents BtnGo As System.Web.UI.WebControls.Button
    Protected WithEvents TxtPage As System.Web.UI.WebControls.TextBox
    Protected WithEvents LiteralFY As System.Web.UI.WebControls.Literal
    Protected WithEvents BtnLast As System.Web.UI.WebControls.LinkButton
    Protected WithEvents BtnNext As System.Web.UI.WebControls.LinkButton
    Protected WithEvents BtnPre As System.Web.UI.WebControls.LinkButton
    Protected WithEvents BtnFirst As System.Web.UI.WebControls.LinkButton
    Protected WithEvents DataArtList As System.Web.UI.WebControls.DataGrid
    Protected WithEvents LitFc As System.Web.UI.WebControls.Literal
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents BtnSearch As System.Web.UI.WebControls.Button
    Protected WithEvents BtnDel As System.Web.UI.WebControls.Button
    Protected WithEvents Btn1 As System.Web.UI.WebControls.Button
    Protected WithEvents LiteralScript As System.Web.UI.WebControls.Literal
    Protected WithEvents TxtC1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtC2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtC3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtC4 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtNote As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtShowID As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtC5 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtC6 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtNote2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtNote3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtNote1 As System.Web.UI.WebControls.TextBox

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: 该调用是 ASP.NET Web 窗体设计器所必需的。
        '
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Sql2008, the grid binding and the button script all run only on the first request. Postbacks
    ''' skip them, so the grid is not rebound here.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then Me.Sql2008()
        If Not Page.IsPostBack Then
            Me.ShowFpage()
            ' Returning false from the client function SkyContentTeacher cancels the Btn1
            ' postback, so that function must exist in the page markup.
            Me.Btn1.Attributes.Add("onclick", "return SkyContentTeacher()")
        End If
    End Sub

    ''' <summary>
    ''' Builds the query set that DataGridPage expects: index 1 is the count query, 2 the row query
    ''' ordered by ID, 3 the table and 4 the key column. Index 0 stays unused. The page number from
    ''' DisPlayUrlPageCurrent goes through CInt, so it must be numeric text.
    ''' </summary>
    Private Function ShowFpage()
        Dim SingQ As String() = New String(4) {}
        Dim CurrentPage, mainTable As String
        mainTable = "SkyContent"
        SingQ(1) = "Select Count(*) From " & mainTable & "" & " Where SkyType=2"
        SingQ(2) = "Select * From " & mainTable & " Where SkyType=2" & "  Order by ID Asc"
        SingQ(3) = mainTable
        SingQ(4) = "id"
        CurrentPage = DisPlayUrlPageCurrent()
        Me.DataGridPage(Me.DataArtList, SingQ, Me.LiteralFY, CInt(CurrentPage))
    End Function
    ''' <summary>
    ''' Only data rows get the hover highlight; header and footer rows are skipped. The client
    ''' variable currentcolor keeps the row's colour so that mouseout can restore it.
    ''' </summary>
    Private Sub DataArtList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataArtList.ItemDataBound
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            e.Item.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#EEEEEE'")
            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor")
        End If
    End Sub
    Private Sub DataArtList_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataArtList.ItemCommand
        '单击
        Dim strID, strSql, mainTable As String
        ' Cell 0 of each grid row must hold the record ID. In the modify branch, Long.Parse throws
        ' if that text is not an integer.
        strID = e.Item.Cells(0).Text.ToString
        If e.CommandName.ToLower() = "modify" Then
            mainTable = "SkyContent"
            ' Parsing and reformatting leaves only digits in the query, so " 42" becomes "42".
            strSql = "Select * From " & mainTable & " Where ID=" & Long.Parse(strID, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Dim MyPageDataSet As New DataSet
            MyPageDataSet = CreateDataSet(strSql, mainTable)
            ' With no matching row, the boxes and ToolTip keep their previous values.
            If MyPageDataSet.Tables(mainTable).Rows.Count = 0 Then Exit Sub
            ' The ID stored in the ToolTip makes the next Btn1 click update this row instead of
            ' inserting a new one.
            TxtNote.ToolTip = strID
            Me.TxtNote.Text = IsNullDate(MyPageDataSet.Tables(mainTable).Rows(0)("SCMain"))
            Me.TxtNote1.Text = IsNullDate(MyPageDataSet.Tables(mainTable).Rows(0)("SContent1"))
            Me.TxtNote2.Text = IsNullDate(MyPageDataSet.Tables(mainTable).Rows(0)("SContent2"))
            Me.TxtNote3.Text = IsNullDate(MyPageDataSet.Tables(mainTable).Rows(0)("SContent3"))
            Me.TxtShowID.Text = IsNullDate(MyPageDataSet.Tables(mainTable).Rows(0)("ShowID"))
            Me.TxtC1.Text = IsNullDate(MyPageDataSet.Tables(mainTable).Rows(0)("SScore1"))
            Me.TxtC2.Text = IsNullDate(MyPageDataSet.Tables(mainTable).Rows(0)("SScore2"))
            Me.TxtC3.Text = IsNullDate(MyPageDataSet.Tables(mainTable).Rows(0)("SScore3"))
            Me.TxtC4.Text = IsNullDate(MyPageDataSet.Tables(mainTable).Rows(0)("SScore4"))
            Me.TxtC5.Text = IsNullDate(MyPageDataSet.Tables(mainTable).Rows(0)("SScore5"))
            Me.TxtC6.Text = IsNullDate(MyPageDataSet.Tables(mainTable).Rows(0)("SScore6"))
            ' The caption switches to edit mode here and goes back to the add caption after a
            ' successful save.
            Me.Btn1.Text = "确认修改"
        End If

    End Sub

    Private Sub DataArtList_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataArtList.ItemCreated
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.EditItem Or e.Item.ItemType = ListItemType.AlternatingItem Then

        End If
    End Sub


    ''' <summary>
    ''' Collects the ToolTip IDs of the checked ChkSelect boxes into one '*'-terminated string. For
    ''' example, IDs 3 and 7 give "3*7*".
    ''' </summary>
    Private Sub BtnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDel.Click
        '删除
        Dim ch As New CheckBox
        ' strSql starts as Nothing. The & operator treats it as empty, and in VB Nothing = "" is
        ' True, so the check below works when nothing is checked.
        Dim strID, strSql As String
        For Each GridRow As DataGridItem In DataArtList.Items
            '遍历DataGrid的所有行
            ch = CType(GridRow.FindControl("ChkSelect"), CheckBox)
            If ch.Checked Then
                strID = ch.ToolTip.ToString
                strSql = strSql & strID & "*"
            End If
        Next
        If strSql = "" Then
            Response.Write(ShowMessage("请选择要删除的记录"))
        Else
            Dim ShowArray() As String
            Dim i As Integer
            ShowArray = strSql.Split("*"c)
            strSql = "Delete From SkyContent Where"
            ' Splitting "3*7*" gives {"3","7",""}, so the loop stops before the trailing empty
            ' entry. It builds "Delete From SkyContent Where ID=3 or ID=7 or".
            For i = 0 To UBound(ShowArray) - 1
                strSql = strSql & " ID=" & Long.Parse(ShowArray(i).ToString, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture) & " or"
            Next
            ' Drops the final " or", which is three characters.
            strSql = strSql.Substring(0, strSql.Length - 3)
            ' XCSqlOpr returning 0 counts as success; any other value counts as failure.
            i = XCSqlOpr(strSql)
            If i = 0 Then
                SkyLog = "删除教师评价等级信息成功!"
                Me.LiteralScript.Text = ShowMess(SkyLog, ShowUrlDef())
            Else
                SkyLog = "删除教师评价等级信息失败！"
                Me.LiteralScript.Text = ShowMessage(SkyLog)
            End If
            ' The final statement is logged whether the delete succeeded or failed.
            UserOprLog(SkyLog, "str=" & strSql.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Inserts or updates one row from the edit boxes. An empty TxtNote.ToolTip means no row was
    ''' chosen through the grid.
    ''' </summary>
    Private Sub Btn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn1.Click
        Dim i As Integer
        Dim strID As String = TxtNote.ToolTip.ToString
        Dim strName, strSql As String
        Dim MainTable As String = "SkyContent"
        ' Slots 1 to 12 follow the column order of both statements, and slot 0 is unused.
        Dim Xarray(20) As String
        ' The text fields are trimmed and stripped of single quotes because they are placed inside
        ' quoted SQL literals.
        Xarray(1) = TxtNote.Text.ToString.Trim().Replace("'", "")
        Xarray(2) = TxtNote1.Text.ToString.Trim().Replace("'", "")
        Xarray(3) = TxtNote2.Text.ToString.Trim().Replace("'", "")
        Xarray(4) = TxtNote3.Text.ToString.Trim().Replace("'", "")
        ' Val reads the leading number and gives 0 when there is none, so "12abc" becomes 12 and
        ' "" becomes 0. Invariant formatting keeps "." as the decimal point, as in 85.5.
        Xarray(5) = Val(TxtShowID.Text.ToString.Trim()).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Xarray(6) = Val(TxtC1.Text.ToString()).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Xarray(7) = Val(TxtC2.Text.ToString()).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Xarray(8) = Val(TxtC3.Text.ToString()).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Xarray(9) = Val(TxtC4.Text.ToString()).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Xarray(10) = Val(TxtC5.Text.ToString()).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Xarray(11) = Val(TxtC6.Text.ToString()).ToString(System.Globalization.CultureInfo.InvariantCulture)
        ' A fixed SkyType of 2 keeps saved rows inside the list that ShowFpage shows.
        Xarray(12) = "2"
        If strID = "" Then
            strSql = "Insert Into " & MainTable & "(ScMain,Scontent1,Scontent2,Scontent3,ShowID,SScore1,SScore2,SScore3,SScore4,SScore5,SScore6,SkyType)"
            strSql = strSql + " Values('" + Xarray(1) + "','" + Xarray(2) + "','" + Xarray(3) + "','" + Xarray(4) + "',"
            strSql = strSql + Xarray(5) + "," + Xarray(6) + "," + Xarray(7) + "," + Xarray(8) + "," + Xarray(9) + "," + Xarray(10) + "," + Xarray(11) + "," + Xarray(12) + ")"
            strName = "增加新的教师评价内容"
        Else
            strSql = "Update " & MainTable & " Set "
            strSql = strSql + " ScMain='" + Xarray(1) + "'"
            strSql = strSql + ",Scontent1='" + Xarray(2) + "'"
            strSql = strSql + ",Scontent2='" + Xarray(3) + "'"
            strSql = strSql + ",Scontent3='" + Xarray(4) + "'"
            strSql = strSql + ",ShowID=" + Xarray(5)
            strSql = strSql + ",SScore1=" + Xarray(6)
            strSql = strSql + ",SScore2=" + Xarray(7)
            strSql = strSql + ",SScore3=" + Xarray(8)
            strSql = strSql + ",SScore4=" + Xarray(9)
            strSql = strSql + ",SScore5=" + Xarray(10)
            strSql = strSql + ",SScore6=" + Xarray(11)
            ' The stored ID is parsed again, so a non-numeric ToolTip throws here before any SQL
            ' runs.
            strSql = strSql + ",SkyType=" + Xarray(12) + " Where ID=" + Long.Parse(strID, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
            strName = "修改教师评价内容"
        End If
        i = XCSqlOpr(strSql)
        ' On success, clearing the ToolTip and boxes puts the form back into insert mode.
        If i = 0 Then
            Me.TxtNote.ToolTip = ""
            Me.TxtNote.Text = ""
            Me.TxtNote1.Text = ""
            Me.TxtNote2.Text = ""
            Me.TxtNote3.Text = ""
            Me.TxtShowID.Text = ""
            Me.TxtC1.Text = ""
            Me.TxtC2.Text = ""
            Me.TxtC3.Text = ""
            Me.TxtC4.Text = ""
            Me.TxtC5.Text = ""
            Me.TxtC6.Text = ""
            Me.LiteralScript.Text = ShowMess(strName & "成功", ShowUrlDef())
            Me.Btn1.Text = "确认增加"
            UserOprLog("学生评价等级", strName)
        Else
            ' On failure, the boxes and ToolTip are kept so the same save can be retried. The
            ' statement is written to the page HTML-encoded.
            Me.LiteralScript.Text = ShowMess(strName & "增加评价失败", ShowUrlDef())
            Response.Write(Server.HtmlEncode(strSql))
        End If
    End Sub
End Class
