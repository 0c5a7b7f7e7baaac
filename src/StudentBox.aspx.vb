Imports System.Web.UI.WebControls

Public Class StudentBox
    Inherits SchoolJwSoft

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents LitTitle As System.Web.UI.WebControls.Literal
    Protected WithEvents LiteralFY As System.Web.UI.WebControls.Literal
    Protected WithEvents LitFc As System.Web.UI.WebControls.Literal
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents BtnSearch As System.Web.UI.WebControls.Button
    Protected WithEvents LiteralScript As System.Web.UI.WebControls.Literal
    Protected WithEvents DataArtList As System.Web.UI.WebControls.DataGrid
    Protected WithEvents BtnDel As System.Web.UI.WebControls.Button
    Protected WithEvents LiteralInfo As System.Web.UI.WebControls.Literal

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '请将用户代码置入下面所提供的方法内以初始化页面
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Page.IsPostBack = False Then Sql2008()
        ' Postbacks repeat the login check, so the delete handler runs after JwcLogin. The first
        ' request calls it once in the block below, after Sql2008.
        If Page.IsPostBack Then JwcLogin() '回发时同样验证登录
        If Page.IsPostBack = False Then
            JwcLogin()
            ShowFpage()
        End If
    End Sub
    '------------------------------------------------------------------------------------
    Private Function ShowFpage()
        '初始化变量
        Dim strToType As String = Session(SkyUserType)
        Dim strTo As String = Session(SkyUserID)
        Dim strEmail(4) As String
        Dim tableEmail As String
        Dim ResNumber As String
        Dim Txt As String

        ' Single quotes in the user ID are doubled because the value sits inside quoted SQL
        ' literals below. The user type is inserted unquoted.
        strTo = Replace(strTo, "'", "''")
        tableEmail = "SkyEmail"

        '检测是否有待收信件
        ResNumber = SkyReplaceBad(Request.QueryString("para"))
        ' Any non-empty para value selects the inbox, meaning rows addressed to this user by
        ' SkyToT and SkyTo. No para selects the outbox by SkyFromT and SkyFrom. Both are ordered
        ' newest first by ID.
        If ResNumber <> "" Then
            '展示用户
            strEmail(1) = "Select Count(*) From " + tableEmail + " Where SkyToT=" + strToType.ToString + " And SkyTo='" + strTo.ToString + "'"
            strEmail(2) = "Select * From " + tableEmail + " Where SkyToT=" + strToType.ToString + " And SkyTo='" + strTo.ToString + "'" + "  Order by ID Desc"   '检测是否有待收信件
            LiteralInfo.Text = "收件箱"
        Else
            '展示用户
            strEmail(1) = "Select Count(*) From " + tableEmail + " Where SkyFromT=" + strToType.ToString + " And SkyFrom='" + strTo + "'"
            strEmail(2) = "Select * From " + tableEmail + " Where SkyFromT=" + strToType.ToString + " And SkyFrom='" + strTo + "'" + "  Order by ID Desc" '检测是否有待收信件
            LiteralInfo.Text = "发件箱"
        End If


        ' Slots 1 to 4 hold the count query, the row query, the table name and the key column in
        ' the array passed to DataGridPage. Slot 0 stays unused.
        strEmail(3) = tableEmail
        strEmail(4) = "id"

        ' The page number arrives as text and is converted with CInt, so a non-numeric result
        ' throws at the call below.
        Txt = DisPlayUrlPageCurrent()

        Call DataGridPage(Me.DataArtList, strEmail, Me.LiteralFY, CInt(Txt))

    End Function
    '------------------------------------------------------------------------------------销毁
    Private Sub BtnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDel.Click
        '获取所选择的id值
        Dim Chk As New CheckBox
        Dim tx As String
        Dim GridItem As DataGridItem
        Dim DelStr As String
        Dim i As Integer
        Dim IdArray() As String
        For Each GridItem In DataArtList.Items
            Chk = CType(GridItem.FindControl("ChkSelect"), CheckBox)
            If Chk.Checked Then '判断是否被选择
                ' The tooltip is parsed as a Long and formatted back with the invariant culture,
                ' so only integer text enters the delete statement. A non-numeric tooltip throws a
                ' FormatException.
                tx = Long.Parse(Chk.ToolTip.ToString, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture) '记录ID
                ' Each ID is followed by an asterisk, so IDs 5 and 9 give "5*9*".
                DelStr = DelStr + tx + "*"
            End If
        Next
        If DelStr = "" Then
            Response.Write(ShowMessage("请选择要删除的记录"))
            Exit Sub
        End If
        ' Splitting "5*9*" yields {"5","9",""}. The trailing empty entry is why the loop stops at
        ' UBound minus one.
        IdArray = DelStr.Split("*"c)

        '组合要删除的id
        DelStr = "Delete From SkyEmail Where"
        For i = 0 To (UBound(IdArray) - 1)
            DelStr = DelStr & " ID=" & IdArray(i).ToString & " or"
        Next
        ' Dropping the last three characters removes the trailing " or", leaving "Delete From
        ' SkyEmail Where ID=5 or ID=9".
        DelStr = DelStr.Substring(0, DelStr.Length - 3)
        '执行sql删除
        i = XCSqlOpr(DelStr)
        ' A result of 0 from XCSqlOpr is treated as success. Any other value shows the failure
        ' message and writes the built statement to the response.
        If i = 0 Then
            LiteralScript.Text = ShowMess("删除成功!", ShowUrlDef())
        Else
            LiteralScript.Text = ShowMessage("删除失败!")
            Response.Write(DelStr)
        End If

    End Sub
    '-----------------------------------------------------------------------------------修改文字颜色
    Private Sub DataArtList_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataArtList.ItemDataBound
        Dim tx As String
        ' Only data rows (item, alternating and edit) are rewritten. Header, footer and pager rows
        ' stay as bound.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.EditItem Or e.Item.ItemType = ListItemType.AlternatingItem Then

            ' Cell 2 holds the read flag. Exactly "1" becomes an underlined read label, and any
            ' other text, including empty, becomes a bold unread label.
            tx = e.Item.Cells(2).Text.ToString()
            If tx = "1" Then
                tx = "<u>" + "已读" + "</u>" '已读
            Else
                tx = "<b>" + "未读" + "</b>" '未读
            End If
            e.Item.Cells(2).Text = tx.ToString
        End If
    End Sub

End Class
