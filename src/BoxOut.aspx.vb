Imports System.Web.UI.WebControls

''' <summary>
''' Paged listing of the current user's messages, either inbox or outbox, with deletion of the
''' checked rows.
''' </summary>
Public Class BoxOut
    Inherits SchoolJwSoft

#Region " Web 窗体设计器生成的代码 "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents BtnDel As System.Web.UI.WebControls.Button
    Protected WithEvents LiteralScript As System.Web.UI.WebControls.Literal
    Protected WithEvents LitTitle As System.Web.UI.WebControls.Literal
    Protected WithEvents LiteralFY As System.Web.UI.WebControls.Literal
    ''' <summary>
    ''' Each grid row carries a ChkSelect checkbox whose ToolTip is the row ID, and the read flag in
    ''' cell index 2. BtnDel_Click and DataArtList_ItemDataBound rely on both.
    ''' </summary>
    Protected WithEvents DataArtList As System.Web.UI.WebControls.DataGrid
    Protected WithEvents LitFc As System.Web.UI.WebControls.Literal
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents BtnSearch As System.Web.UI.WebControls.Button
    Protected WithEvents LiteralInfo As System.Web.UI.WebControls.Literal

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: 该方法调用是 ASP.NET Web 窗体设计器所必需的
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Page.IsPostBack = False Then
            Sql2008()
        End If
        If Page.IsPostBack Then Call JwcLogin() '回发时同样验证登录
        ' The grid is bound only on the first request, not after a delete postback.
        If Page.IsPostBack = False Then
            Call JwcLogin()
            ShowFpage()
        End If
    End Sub

    Private Function ShowFpage()
        Dim aUserType, aUserID As String
        aUserType = CStr(session(SkyUserType))
        aUserID = CStr(session(SkyUserID))

        Dim aId, aPage, aStrSql(4), aTable As String

        aTable = "SkyEmail"
        ' Any non-empty para value shows the inbox, matched on SkyToT and SkyTo. A missing or
        ' empty one shows the outbox, matched on SkyFromT and SkyFrom. Both list newest ID first.
        aId = SkyReplaceBad(Request.QueryString("para"))
        If aId <> "" Then
            aStrSql(1) = "Select Count(*) From " & aTable & " Where SkyToT=" & aUserType.ToString & " And " & _
                        "SkyTo='" & aUserID.ToString & "'"
            aStrSql(2) = "Select * From " & aTable & " Where SkyToT=" & aUserType.ToString & " And " & _
                        "SkyTo='" & aUserID.ToString & "'" & "  Order by ID Desc"
            LiteralInfo.Text = "收件箱"
        Else
            aStrSql(1) = "Select Count(*) From " & aTable & " Where SkyFromT=" & aUserType.ToString & " And " & _
                        "SkyFrom='" & aUserID & "'"
            aStrSql(2) = "Select * From " & aTable & " Where SkyFromT=" & aUserType.ToString & " And " & _
                        "SkyFrom='" & aUserID & "'" & "  Order by ID Desc"
            LiteralInfo.Text = "发件箱"
        End If

        ' Index 1 holds the count query, 2 the row query, 3 the table and 4 the key column. Index
        ' 0 is left empty, and all are handed together to DataGridPage.
        aStrSql(3) = aTable
        aStrSql(4) = "id"
        ' CType throws if the page value is not numeric.
        aPage = DisPlayUrlPageCurrent()

        Call DataGridPage(DataArtList, aStrSql, LiteralFY, CType(aPage, Integer))
    End Function

    Private Sub BtnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDel.Click
        Dim aMyCheck As New CheckBox, aStr As String, aMyFolder As DataGridItem
        Dim aId As String, i As Integer
        Dim aArray() As String

        For Each aMyFolder In DataArtList.Items
            aMyCheck = CType(aMyFolder.FindControl("ChkSelect"), CheckBox)
            If aMyCheck.Checked = True Then
                aStr = aMyCheck.ToolTip.ToString
                ' Checked IDs are joined with a trailing star, for example "5*9*".
                aId = aId & aStr & "*"
            End If
        Next
        If aId = "" Then
            Response.Write(ShowMessage("请选择要删除的记录"))
            Exit Sub
        End If
        ' Splitting "5*9*" yields "5", "9" and an empty last element, which the loop skips by
        ' stopping one short of UBound.
        aArray = aId.Split("*"c)
        aId = "Delete From SkyEmail Where"
        For i = 0 To UBound(aArray) - 1
            aId = aId & " ID=" & aArray(i).ToString & " or"
        Next
        ' Removing the last three characters drops the trailing " or", giving "Delete From
        ' SkyEmail Where ID=5 or ID=9".
        aId = aId.Substring(0, aId.Length - 3)
        i = XCSqlOpr(aId)
        ' A result of 0 from XCSqlOpr counts as success. Either outcome is logged with the final
        ' statement.
        If i = 0 Then
            SkyLog = "删除信箱信息成功!"
            LiteralScript.Text = ShowMess(SkyLog, ShowUrlDef)
        Else
            SkyLog = "删除信箱信息失败！"
            LiteralScript.Text = ShowMessage(SkyLog)
        End If
        UserOprLog(SkyLog, "str=" & aId.ToString)
    End Sub

    ''' <summary>
    ''' Rewrites the read flag in cell 2 for data rows only. "1" shows 已读 underlined, and any other
    ''' text, including empty, shows 未读 in bold.
    ''' </summary>
    Private Sub DataArtList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataArtList.ItemDataBound
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.EditItem Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim aText As String
            aText = e.Item.Cells(2).Text.ToString
            If aText = "1" Then aText = "<u>已读</u>" Else aText = "<b>未读</b>"
            e.Item.Cells(2).Text = aText.ToString
        End If
    End Sub

End Class
