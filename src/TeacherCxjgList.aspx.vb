Imports System.Web.UI.WebControls

Public Partial Class TeacherCxjgList
    Inherits SchoolJwSoft
#Region "页面设置"
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: 该调用是 ASP.NET Web 窗体设计器所必需的。
        '不要使用代码编辑器修改它。
        '
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' On a first request the page runs Sql2008, checks the login, binds the list and builds the
    ''' view links. A postback only repeats the login check and does not rebind the grid.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        If Page.IsPostBack = False Then
            Sql2008()
        End If

        If Page.IsPostBack Then JwcLogin() '回发时同样验证登录
        If Page.IsPostBack = False Then
            JwcLogin()
            ShowFpage()
            ShowURLLink()
        End If
    End Sub

    ''' <summary>
    ''' Reads Xml/Link.txt and replaces its Link1.aspx and Link2.aspx placeholders with the chart
    ''' page and this page. Both links keep query value a, so either view shows the same SkyCID.
    ''' </summary>
    Public Function ShowURLLink()
        Dim SR As String = XcReplaceCharToData(SkyReplaceBad(Request.QueryString("a")))

        Dim STxtPath As String = "Xml/Link.txt"
        Dim STxtString As String = XcReadTxt(STxtPath)
        STxtString = STxtString.Replace("Link1.aspx", "TeacherCxjgListImages.aspx?a=" & SR)
        STxtString = STxtString.Replace("Link2.aspx", "TeacherCxjgList.aspx?a=" & SR)
        LiteralLink.Text = STxtString
    End Function
#End Region
#Region "分页设置"
    ''' <summary>
    ''' DataGridPage reads the array by slot: 1 is the count query, 2 the row query, 3 the table and
    ''' 4 the key column, and slot 0 is unused. With a=5 both queries filter on SkyCID='5'.
    ''' </summary>
    Public Function ShowFpage()
        Dim USRC As String = XcReplaceCharToData(SkyReplaceBad(Request.QueryString("a")))
        Dim TotalStringArray(4) As String
        Dim STable As String = "SkyTeacherCorse"
        TotalStringArray(1) = "Select Count(*) From " & STable & " Where SkyCID='" & USRC & "'"
        TotalStringArray(2) = "Select * From " & STable & " Where SkyCID='" & USRC & "'" & "  Order by InUsertype Asc,ID Desc"
        TotalStringArray(3) = STable
        TotalStringArray(4) = "id"
        '
        Dim CurrentPage As String
        CurrentPage = DisPlayUrlPageCurrent() '设置传入参数
        ' CInt throws if the current page value is not numeric.
        DataGridPage(DataArtList, TotalStringArray, LiteralFY, CInt(CurrentPage)) '(PageSize)
    End Function
#End Region
#Region "DataGriy事件"
    ''' <summary>
    ''' Only data rows are changed. Column 9 holds InUserType, where "1" shows as 学生 (student) and
    ''' anything else, empty included, shows as 教师 (teacher).
    ''' </summary>
    Private Sub DataArtList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataArtList.ItemDataBound
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            DataRowColorChange(e)
            Dim UserType As String = e.Item.Cells(9).Text.ToString
            If UserType = "1" Then
                UserType = "学生"
            Else
                UserType = "教师"
            End If
            e.Item.Cells(9).Text = UserType
        End If
    End Sub
#End Region
#Region "删除数据"
    ''' <summary>
    ''' Each checked row gives its ID through the checkbox ToolTip. The IDs are joined with "*" and
    ''' then turned into one OR-chained DELETE.
    ''' </summary>
    Private Sub BtnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDel.Click
        Dim ChkSelect = New System.Web.UI.WebControls.CheckBox
        Dim ID As String
        Dim IDString As String
        For Each Item As DataGridItem In DataArtList.Items
            ChkSelect = CType(Item.FindControl("ChkSelect"), CheckBox)


            If ChkSelect.Checked Then
                ID = ChkSelect.ToolTip.ToString
                IDString = IDString & ID & "*"
            End If
        Next
        ' With nothing checked, IDString stays Nothing, which VB's = treats as equal to "".
        If IDString = "" Then
            Response.Write(ShowMessage("请选择要删除的记录"))
            Exit Sub
        End If
        Dim StringID() As String
        Dim I As Integer
        ' For IDs 3 and 7, "3*7*" splits into {"3","7",""}. The loop stops at UBound - 1, so it
        ' skips the trailing empty item.
        StringID = IDString.Split(CChar("*"))
        IDString = "Delete From SkyTeacherCorse Where"
        For I = 0 To UBound(StringID) - 1
            IDString = IDString & " ID=" & StringID(I).ToString & " or"
        Next
        ' Cuts the last " or", giving Delete From SkyTeacherCorse Where ID=3 or ID=7.
        IDString = IDString.Substring(0, IDString.Length - 3)
        ' A return of 0 counts as success, and the list is then rebound without the removed rows.
        I = XCSqlOpr(IDString)
        '
        If I = 0 Then
            LiteralScript.Text = ShowMessage("删除成功!")
            ShowFpage() '删除后重新显示列表
        Else
            LiteralScript.Text = ShowMessage("删除失败!")
            Response.Write(IDString)
        End If

    End Sub
#End Region
#Region "导出数据"
    ''' <summary>
    ''' Exports all rows for the SkyCID, not just one page, with a fixed column list. Here the value
    ''' passes through SkyReplaceBad alone, not XcReplaceCharToData.
    ''' </summary>
    Private Sub BtnExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExcel.Click
        Dim SR As String = SkyReplaceBad(Request.QueryString("a"))
        Dim STableString(4) As String
        Dim STable As String = "SkyTeacherCorse"
        STableString(2) = "Select ID,SkyCID,SkyCName,UserID,UserName,SkyCorseInt,SkyTime,SkyIp,InUserType From " & STable & " Where SkyCID='" & SR & "'" & "  Order by InUserType Asc,ID Desc"
        '
        Dim Uds As New DataSet
        Uds = CreateDataSet(STableString(2), STable)
        DatasToExcel(Uds.Tables(STable), "评价成绩")

    End Sub

#End Region

End Class
