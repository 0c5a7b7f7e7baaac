Imports System.Web.UI.WebControls

Partial Public Class Admin_Power : Inherits SchoolJwSoft


    ''' <summary>
    ''' Manages administrator rows in the SkyAdminUser table from one page: a paged DataGrid lists
    ''' them, the first form inserts one, the second form edits the row picked with the grid's
    ''' Modify command, and BtnDel deletes every checked row. The Modify handler copies the row into
    ''' the edit form and keeps its ID in TxtTerm2.ToolTip, which Btn2_Click reads back as the WHERE
    ''' key. Insert, update and delete each build SQL text for XCSqlOpr and treat a return of 0 as
    ''' success.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        InitializeComponent() '此调用是 Web 窗体设计器所必需的。
        '
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Sql2008 runs only on the first request, and postbacks skip the login check and go
        ' straight to the permission check.
        If Me.Page.IsPostBack = False Then Call Sql2008()
        If Me.Page.IsPostBack Then Call MustAdminGL() '回发时同样验证登录和权限
        ' On first load the page checks login and permission, binds the grid, attaches the
        ' SkyPower1/SkyPower2 client checks (a false return cancels the postback), and fills both
        ' user-type dropdowns.
        If Me.Page.IsPostBack = False Then
            Call JwcLogin() '用户是否有效登录验证
            Call MustAdminGL() '权限验证
            ShowFpage()

            Btn1.Attributes.Add("onclick", "return SkyPower1()")
            Btn2.Attributes.Add("onclick", "return SkyPower2()")

            InitUserAdminType(Me.DropUserType1)
            InitUserAdminType(Me.DropUserType2)


        End If '!Page.IsPostBack
    End Sub
#Region "分页相关程序"
    ''''''''''''''''''''''''''''
    '分页相关的程序
    Private Function ShowFpage()
        ' The function returns Nothing and is called only to bind the grid.
        ShowFpage = Nothing
        Dim PageSql(4) As String
        Dim TableName As String
        TableName = "SkyAdminUser"

        ' PageSql slot 0 is unused, and DataGridPage reads the count query, ordered query, table
        ' name and key column from slots 1 to 4.
        PageSql(1) = "Select Count(*) From " & TableName & ""
        PageSql(2) = "Select * From " & TableName & "  Order by ID Asc"
        PageSql(3) = TableName
        PageSql(4) = "id"

        Dim CurrentPage As String
        ' CInt throws if DisPlayUrlPageCurrent returns non-numeric text.
        CurrentPage = DisPlayUrlPageCurrent()

        Me.DataGridPage(Me.DataArtList, PageSql, Me.LiteralFY, CInt(CurrentPage))

    End Function
#End Region

    Private Sub DataArtList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataArtList.ItemDataBound
        ' Header, footer and pager rows are skipped, so only data rows get the hover colour and
        ' the translated type.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            e.Item.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#EEEEEE'")
            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor")

            '修改 绑定的数据
            Dim TmpB As String
            ' Only cell 4 is rewritten through UserTypeToStr, and cell 3 keeps the bound value
            ' that the Modify handler matches against dropdown values.
            TmpB = e.Item.Cells(4).Text
            e.Item.Cells(4).Text = UserTypeToStr(TmpB)

        End If
    End Sub
    Private Sub DataArtList_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataArtList.ItemCommand

        Dim CMID As String
        CMID = e.Item.Cells(0).Text

        If e.CommandName.ToLower() = "modify" Then
            Btn2.Enabled = True

            TxtTerm2.Text = e.Item.Cells(2).Text.Trim() 'UserName
            Dim TmpB As String
            Dim i As Integer
            TmpB = e.Item.Cells(3).Text.Trim() 'UserType
            ' The first entry whose value equals the row's type is selected, and if none matches,
            ' nothing is selected.
            DropUserType2.ClearSelection()
            For i = 0 To DropUserType2.Items.Count - 1
                If DropUserType2.Items(i).Value = TmpB Then
                    DropUserType2.Items(i).Selected = True
                    Exit For
                End If
            Next '对下拉选择内容的初始
            ' The ID is kept here so that Btn2_Click can read it back on the next postback.
            TxtTerm2.ToolTip = CMID

            LiteralScript.Text = ""

        End If
    End Sub
    Private Sub DataArtList_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataArtList.ItemCreated
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.EditItem Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim Term As String
            Term = "您确实要修改权限设置吗？"

            Dim mylb As LinkButton

            ' Cell 6's first control is cast to the command LinkButton, and a false return from
            ' the confirm dialog stops its postback.
            mylb = CType(e.Item.Cells(6).Controls(0), LinkButton)
            mylb.Attributes.Add("onclick", "return confirm('" & Term & "');")

        End If
    End Sub
    Private Sub BtnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDel.Click
        Dim KDID As String
        Dim Item As DataGridItem
        Dim ChkSelect As New CheckBox
        Dim AdminUserID As String

        ' Each checkbox's ToolTip holds its row ID, and checked IDs are joined, each followed by
        ' '*'.
        For Each Item In DataArtList.Items
            ChkSelect = CType(Item.FindControl("ChkSelect"), CheckBox)
            If ChkSelect.Checked Then
                AdminUserID = ChkSelect.ToolTip
                KDID = KDID & AdminUserID & "*"
            End If
        Next
        ' KDID starts as Nothing, which VB compares equal to "", so this branch runs when no box
        ' is checked.
        If KDID = "" Then
            Response.Write(ShowMessage("请选择要删除的记录"))
            Exit Sub
        End If

        Dim ReturnArray() As String
        ' For example, IDs 3 and 7 give '3*7*', which splits into '3', '7' and an empty last
        ' element that the loop stops before, producing 'Delete From SkyAdminUser Where ID=3 or
        ' ID=7 or'.
        ReturnArray = KDID.Split("*"c)
        KDID = "Delete From SkyAdminUser Where"

        Dim i As Integer
        For i = 0 To UBound(ReturnArray) - 1
            KDID = KDID & " ID=" & ReturnArray(i).ToString() & " or"
        Next
        ' This removes the trailing ' or' (three characters).
        KDID = KDID.Substring(0, KDID.Length - 3)
        i = XCSqlOpr(KDID)

        Dim myauditing As String
        ' The log entry is written only when the delete succeeds.
        If i = 0 Then
            myauditing = "删除管理员成功!"
            UserOprLog(myauditing)
            LiteralScript.Text = (ShowMess(myauditing, ShowUrlDef()))
        Else
            LiteralScript.Text = (ShowMessage("删除失败!"))
            Response.Write(KDID)
        End If
    End Sub

    Private Sub Btn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn1.Click
        Dim TbName As String
        TbName = "SkyAdminUser"
        Dim arr(3) As String
        '读取并过滤参数
        arr(1) = SkyReplaceBadRequest(TxtTerm1.Text.ToString().Trim())
        ' The password is trimmed, lowercased and filtered, then passed to D.MD5.Encrypt with 16,
        ' and that result is what UserPwd stores.
        arr(2) = D.MD5.Encrypt(SkyReplaceBadRequest(TxtShowID1.Text.ToString().Trim().ToLower()), 16)
        ' The type value is placed in the SQL without quotes.
        arr(3) = DropUserType1.Items(DropUserType1.SelectedIndex).Value.ToString()

        Dim KdSql As String
        Dim i As Integer
        Dim myauditing As String

        KdSql = "Insert Into " & TbName & "(UserName,UserPwd,UserType) Values("
        KdSql = KdSql & "'" & arr(1) & "','" & arr(2) & "'," & arr(3) & ")"

        i = XCSqlOpr(KdSql)

        If i = 0 Then
            myauditing = "增加管理员成功！"
            LiteralScript.Text = (ShowMess(myauditing, ShowUrlDef()))
        Else
            myauditing = "增加管理员失败！"
            LiteralScript.Text = ShowMessage(myauditing)
            Response.Write(KdSql)
        End If
        ' Unlike delete, this logs both outcomes, with the user name as detail.
        UserOprLog(myauditing, "Name=" & arr(1).ToString())
    End Sub
    Private Sub Btn2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn2.Click
        Dim TbName As String
        TbName = "SkyAdminUser"
        Dim arr(3) As String
        '读取并过滤参数
        arr(1) = SkyReplaceBadRequest(TxtTerm2.Text.ToString().Trim())
        arr(2) = D.MD5.Encrypt(SkyReplaceBadRequest(TxtShowID2.Text.ToString().Trim()).ToLower(), 16)
        arr(3) = DropUserType2.Items(DropUserType2.SelectedIndex).Value.ToString()
        ' arr(0) is the ID the Modify command put in the tooltip, and Btn2 is enabled only by that
        ' command.
        arr(0) = TxtTerm2.ToolTip.ToString().Trim()


        Dim KdSql As String
        Dim i As Integer
        Dim myauditing As String

        ' Every edit rewrites UserPwd from TxtShowID2, so the password box must be filled each
        ' time.
        KdSql = "Update " & TbName & " Set UserName='" & arr(1) & "',UserPwd='" & arr(2) & "',UserType=" & arr(3) & ""
        KdSql = KdSql & " Where ID=" & arr(0)

        i = XCSqlOpr(KdSql)

        If i = 0 Then
            myauditing = "修改管理员成功！"
            LiteralScript.Text = ShowMess(myauditing, ShowUrlDef())

            ' On success the form is cleared and Btn2 stays disabled until another row is chosen
            ' with Modify.
            Btn2.Enabled = False
            TxtTerm2.Text = ""
            TxtTerm2.ToolTip = ""
            TxtShowID2.Text = ""

        Else
            myauditing = "修改管理员失败！"
            LiteralScript.Text = ShowMessage(myauditing)
            Response.Write(KdSql)
        End If
        UserOprLog(myauditing, "ID=" & arr(0).ToString())
    End Sub

End Class
