Imports System.Web.UI.WebControls
Imports System.Globalization
''' <summary>
''' Admin page for the SkyGrade table: a paged grid lists rows, Modify loads a row into the form,
''' Btn1 inserts or updates, and BtnDel deletes all checked rows. The ID of the row being edited is
''' carried between postbacks in TxtNote.ToolTip.
''' </summary>
Public Class pjAdmin_Grade
    Inherits SchoolJwSoft
    Protected WithEvents LitTitle As System.Web.UI.WebControls.Literal
    Protected WithEvents LiteralFY As System.Web.UI.WebControls.Literal
    Protected WithEvents DataArtList As System.Web.UI.WebControls.DataGrid
    Protected WithEvents LitFc As System.Web.UI.WebControls.Literal
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents BtnSearch As System.Web.UI.WebControls.Button
    Protected WithEvents BtnDel As System.Web.UI.WebControls.Button
    Protected WithEvents Btn1 As System.Web.UI.WebControls.Button
    Protected WithEvents LiteralScript As System.Web.UI.WebControls.Literal
    Protected WithEvents TxtNote As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtNum As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtIMG As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtGrade As System.Web.UI.WebControls.TextBox

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Page.IsPostBack = False Then Sql2008()

        If Page.IsPostBack = False Then
            ' The form posts back only when the client-side SkyGrade function returns true.
            Btn1.Attributes.Add("onclick", "return SkyGrade()")
            ShowFpage()
        End If
    End Sub

    ''' <summary>
    ''' FpageStr slot 0 is left unused. Slots 1 to 4 hold the count query, the row query (newest ID
    ''' first), the table name and the key column, as DataGridPage expects. Btn1_Click calls this
    ''' again after a save to refresh the grid.
    ''' </summary>
    Private Function ShowFpage()
        Dim FpageStr(4) As String
        Dim Str1 As String = "SkyGrade"
        FpageStr(1) = "Select Count(*) From " & Str1 & ""
        FpageStr(2) = "Select * From " & Str1 & "  Order by ID Desc"
        FpageStr(3) = Str1
        FpageStr(4) = "id"
        Dim thisPage As String = DisPlayUrlPageCurrent()
        DataGridPage(DataArtList, FpageStr, LiteralFY, thisPage)
    End Function

    Private Sub DataArtList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataArtList.ItemDataBound
        ' Hover highlighting is added only to data rows, so header and footer rows stay plain.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            e.Item.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#EEEEEE'")
            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor")
        End If
    End Sub

    '修改/删除
    Private Sub DataArtList_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataArtList.ItemCommand
        ' Cell 0 holds the row ID; cells 2 to 5 hold number, grade, note and image in the grid's
        ' column order.
        Dim ArtID As String = e.Item.Cells(0).Text.ToString()

        If e.CommandName.ToLower = "modify" Then
            ' Keeping the ID in the tooltip makes Btn1_Click run an update instead of an insert;
            ' clearing it switches back to insert.
            TxtNote.ToolTip = ArtID
            TxtNum.Text = e.Item.Cells(2).Text.ToString()
            TxtGrade.Text = e.Item.Cells(3).Text.ToString()
            TxtNote.Text = e.Item.Cells(4).Text.ToString().Replace("&nbsp;", "") '空单元格显示为&nbsp;
            TxtIMG.Text = e.Item.Cells(5).Text.ToString().Replace("&nbsp;", "")
            Btn1.Text = "确认修改"

        End If

    End Sub

    Private Sub DataArtList_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataArtList.ItemCreated
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.EditItem Or e.Item.ItemType = ListItemType.AlternatingItem Then
        End If
    End Sub

#Region "批量删除"
    ''' <summary>
    ''' Checked row IDs come from each checkbox's ToolTip and are joined with "*". For example,
    ''' "5*9*" splits into "5", "9" and an empty entry. The loop stops one short of UBound to skip
    ''' the empty entry, which yields "Delete From SkyGrade Where ID=5 or ID=9 or".
    ''' </summary>
    Private Sub BtnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDel.Click
        Dim ChkSelect As New System.Web.UI.WebControls.CheckBox()
        Dim idstr As String                 '取到选中的ID
        Dim SkyDelSql As String             '删除语句
        For Each MyItem As DataGridItem In DataArtList.Items
            ChkSelect = CType(MyItem.FindControl("ChkSelect"), CheckBox)
            If ChkSelect.Checked = True Then
                idstr = ChkSelect.ToolTip.ToString
                SkyDelSql &= idstr & "*"
            End If
        Next
        ' With nothing checked the string is still Nothing, which VB compares equal to "", so the
        ' handler stops here.
        If SkyDelSql = "" Then
            Response.Write(ShowMessage("请选择要删除的记录"))
            Exit Sub
        End If
        Dim Skypart() As String = SkyDelSql.Split("*"c)
        Dim CurrentRow As Integer

        SkyDelSql = "Delete From SkyGrade Where"
        For CurrentRow = 0 To UBound(Skypart) - 1
            ' Each ID goes through ToIdLiteral, so a tooltip that is not an integer throws instead
            ' of reaching the SQL.
            SkyDelSql &= " ID=" & ToIdLiteral(Skypart(CurrentRow).ToString()) & " or"
        Next

        ' Removing three characters drops the trailing " or".
        SkyDelSql = SkyDelSql.Substring(0, SkyDelSql.Length - 3)
        CurrentRow = XCSqlOpr(SkyDelSql)
        ' The code treats a return value of 0 from XCSqlOpr as success, here and in Btn1_Click.
        If CurrentRow = 0 Then
            SkyLog = "删除评价等级成功!"
            LiteralScript.Text = ShowMess(SkyLog, ShowUrlDef())
        Else
            SkyLog = "删除评价等级失败！"
            LiteralScript.Text = ShowMessage(SkyLog)
        End If
        ' The attempt is logged with its SQL whether it succeeded or failed.
        UserOprLog(SkyLog, "str=" & SkyDelSql.ToString)
    End Sub
#End Region

    ''' <summary>
    ''' Single quotes are stripped from the text inputs because they are concatenated inside quoted
    ''' SQL literals.
    ''' </summary>
    Private Sub Btn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn1.Click
        Dim GradeID As String = TxtNote.ToolTip.ToString
        Dim CurrentRow As Integer
        Dim SkyOpera, Sky_Log As String
        Dim SkyTab As String = "SkyGrade"
        Dim InputBox(4) As String
        InputBox(1) = TxtGrade.Text.ToString().Trim().Replace("'", "")
        InputBox(2) = TxtNote.Text.ToString().Trim().Replace("'", "")
        InputBox(3) = TxtNum.Text.ToString().Replace("'", "")
        InputBox(4) = TxtIMG.Text.ToString().Replace("'", "")
        ' The number must pass IsNumeric and is then reformatted with the invariant culture, so
        ' "07" becomes "7" and any decimal separator becomes '.'. This keeps it valid as an
        ' unquoted SQL numeric literal.
        If Not IsNumeric(InputBox(3)) Then
            LiteralScript.Text = ShowMessage("编号必须是数字")
            Exit Sub
        End If
        InputBox(3) = CDbl(InputBox(3)).ToString(CultureInfo.InvariantCulture)
        ' An empty tooltip means no row was loaded with Modify, so a new row is inserted.
        If GradeID = "" Then
            SkyOpera = "Insert Into " & SkyTab & "(SkyGrade,SkyInfo,SkyIMG,SkyNum)"
            SkyOpera &= " Values('" & InputBox(1) & "','" & InputBox(2) & "','" & InputBox(4) & "'," & InputBox(3) & ")"
            Sky_Log = "增加新的等级"
        Else
            SkyOpera = "Update " & SkyTab & " Set SkyGrade='" & InputBox(1) & "'"
            SkyOpera &= ",SkyInfo='" & InputBox(2) & "'"
            SkyOpera &= ",SkyImg='" & InputBox(4) & "'"
            SkyOpera &= ",SkyNum=" & InputBox(3) & " Where ID=" & ToIdLiteral(GradeID)
            Sky_Log = "修改等级"
        End If
        CurrentRow = XCSqlOpr(SkyOpera)
        ' On success the form and the stored ID are cleared, so the next save inserts. The button
        ' caption is reset and the grid reloaded.
        If CurrentRow = 0 Then
            TxtNote.ToolTip = ""
            TxtNote.Text = ""
            TxtNum.Text = ""
            TxtGrade.Text = ""
            TxtIMG.Text = ""
            LiteralScript.Text = ShowMessage(Sky_Log & "成功")
            Btn1.Text = "确认增加"
            UserOprLog("评价等级", Sky_Log)
            ShowFpage()
        Else
            LiteralScript.Text = ShowMessage(Sky_Log & "增加评价失败")
            ' On failure the HTML-encoded statement is written into the response.
            Response.Write(Server.HtmlEncode(SkyOpera))
        End If
    End Sub

    Private Sub TxtShowID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtNum.TextChanged

    End Sub

    ''' <summary>
    ''' Parses the value as a 64-bit integer and prints it back, so " 42 " becomes "42". Non-integer
    ''' text throws FormatException and out-of-range values throw OverflowException.
    ''' </summary>
    Private Function ToIdLiteral(ByVal Value As String) As String
        Return Long.Parse(Value.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
    End Function


End Class
