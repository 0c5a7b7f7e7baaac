Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Drawing

Partial Class StudentScore
    Inherits SchoolJwSoft

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Shows the logged-in student's class courses in a paged grid, replacing each row's raw
    ''' department, class and term IDs with names and adding the student's score. On the first
    ''' request only, Page_Load runs Sql2008, then JwcLogin, then ShowFpage, which builds a count
    ''' query and a select query filtered by the session class and passes them to DataGridPage with
    ''' the grid and the LiteralFY literal. As each data row binds, DataArtList_ItemDataBound looks
    ''' up names through SkyDepart, SkyClass and SkyTerm, keeps the raw ID as a tooltip, and fills
    ''' the score cell from InitScore. The three lookup tables are loaded once into Application
    ''' state and reused by later requests.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: 该方法调用是 ASP.NET Web 窗体设计器所必需的
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Both blocks run only on the first request, so a postback does not rebind the grid here.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Page.IsPostBack = False Then
            Call Sql2008()
        End If
        If Page.IsPostBack = False Then
            Call JwcLogin()
            Call ShowFpage()
        End If
    End Sub
    ''' <summary>
    ''' The queries go in slots 1 to 4 of SkyString; slot 0 is left empty.
    ''' </summary>
    Private Function ShowFpage()
        Dim SkyChkBox As String
        Dim SkyFY As String

        Dim SkyString(4) As String
        Dim TName As String
        TName = "SkyCourse"

        SkyChkBox = GetUrlFile()

        ' The count query and the row query use the same class filter, taken from the session
        ' entry keyed by SkyClassID. The rows are listed newest ID first.
        SkyString(1) = "Select Count(*) From " & TName & " Where SkyClass='" & Session.Item(SkyClassID) & "'" '查询出记录数
        SkyString(2) = "Select * From " & TName & " Where SkyClass='" & Session.Item(SkyClassID) & "'" & "  Order by ID Desc"
        SkyString(3) = TName
        ' Slot 3 holds the table name and slot 4 holds the key column, both for DataGridPage.
        SkyString(4) = "id"
        SkyFY = DisPlayUrlPageCurrent()

        Call DataGridPage(DataArtList, SkyString, LiteralFY, SkyFY)

    End Function

    Private Sub DataArtList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataArtList.ItemDataBound
        ' Only Item and AlternatingItem rows are changed, so the header and footer keep their
        ' text. The hover script saves the old background in the client variable currentcolor, and
        ' onmouseout puts it back.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            e.Item.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#EEEEEE'")
            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor")
            ' Cell 6 holds a department ID. If the lookup finds no match, it returns Nothing and
            ' the cell shows empty text, but the ID is still kept as the title tooltip.
            Dim TSkyBegin As String = e.Item.Cells(6).Text.ToString
            Dim SkyTmp As String
            SkyTmp = SkyDepart(TSkyBegin)
            e.Item.Cells(6).Text = SkyTmp
            e.Item.Cells(6).Attributes.Add("title", TSkyBegin)

            ' Cell 7 holds a class ID and gets the same treatment.
            TSkyBegin = e.Item.Cells(7).Text.ToString
            SkyTmp = SkyClass(TSkyBegin)
            e.Item.Cells(7).Text = SkyTmp
            e.Item.Cells(7).Attributes.Add("title", TSkyBegin)

            ' Cell 5 holds a term ID and gets the same treatment.
            TSkyBegin = e.Item.Cells(5).Text.ToString
            SkyTmp = SkyTerm(TSkyBegin)
            e.Item.Cells(5).Text = SkyTmp
            e.Item.Cells(5).Attributes.Add("title", TSkyBegin)

            ' Cell 2 holds the course ID, which is used to find this user's score. Cell 9 then
            ' gets HTML markup, which the grid cell renders as is.
            Dim SkyCID As String = e.Item.Cells(2).Text.ToString

            '绑定成绩
            e.Item.Cells(9).Text = InitScore(SkyCID)
        End If
    End Sub

    ''' <summary>
    ''' Looks up SkyScore rows that match both the course and the session user, and uses only the
    ''' first row returned. With no row, it returns the plain text 暂未输入. With a row whose ScoreZH is
    ''' 85, it returns that value wrapped in an anchor with a 详细信息 tooltip.
    ''' </summary>
    Private Function InitScore(ByVal SkyCID As String) As String
        Dim SqlText As String
        Dim TName As String = "SkyScore"
        Dim TmpScore As String

        ' Apostrophes in the course ID are doubled so the value stays inside its quoted literal.
        SqlText = "Select ID,ScoreZH From " & TName & " Where SkyCID='" & Replace(SkyCID, "'", "''") & "' And UserID='" & Session.Item(SkyUserID) & "'"

        Dim MyTmpDataTable As New DataTable
        MyTmpDataTable = CreateDataTable(SqlText, TName)

        If MyTmpDataTable.Rows.Count <> 0 Then
            TmpScore = XcIsDBNull(MyTmpDataTable.Rows(0).Item("ScoreZH"))
            TmpScore = "<a herf='#' title='详细信息'>" & TmpScore & "</a>"
        Else
            TmpScore = "暂未输入"
        End If

        MyTmpDataTable.Dispose()

        Return TmpScore
    End Function
    ''' <summary>
    ''' On the first call, loads the whole SkyTerm table into Application state under the key
    ''' "SkyTerm". Later calls reuse that copy. Rows are scanned in ShowID order, and the Skyterm
    ''' value of the first row whose ID matches is returned; with no match, the result is Nothing.
    ''' </summary>
    Private Function SkyTerm(ByVal ID As String) As String
        Dim Ds As New DataSet
        Dim SqlText As String
        Dim SqlName As String
        SqlName = "SkyTerm"

        If Application(SqlName) Is Nothing Then
            SqlText = "Select * From " & SqlName & " Order by ShowID Asc"
            Ds = CreateDataSet(SqlText, SqlName)
            Application(SqlName) = Ds
        Else
            Ds = Application(SqlName)
        End If

        Dim i As Integer
        For i = 0 To Ds.Tables(SqlName).Rows.Count - 1
            If Ds.Tables(SqlName).Rows(i).Item("ID") = ID Then
                SkyTerm = Ds.Tables(SqlName).Rows(i).Item("Skyterm")
                Exit For
            End If
        Next

        Return SkyTerm
    End Function

    ''' <summary>
    ''' Uses the same cache-then-scan pattern under the key "SkyDepartMent". It matches the SkyDID
    ''' column and returns SkyDepart.
    ''' </summary>
    Private Function SkyDepart(ByVal ID As String) As String
        Dim Ds As New DataSet
        Dim SqlText As String
        Dim SqlName As String
        SqlName = "SkyDepartMent"

        If Application(SqlName) Is Nothing Then
            SqlText = "Select * From " & SqlName & " Order by ShowID Asc"
            Ds = CreateDataSet(SqlText, SqlName)
            Application(SqlName) = Ds
        Else
            Ds = Application(SqlName)
        End If
        Dim i As Integer
        For i = 0 To Ds.Tables(SqlName).Rows.Count - 1
            If Ds.Tables(SqlName).Rows(i).Item("SkyDID") = ID Then
                SkyDepart = Ds.Tables(SqlName).Rows(i).Item("SkyDepart")
                Exit For
            End If
        Next

        Return SkyDepart
    End Function
    ''' <summary>
    ''' Uses the same cache-then-scan pattern under the key "SkyClass". It matches SkyCID and
    ''' returns SkyCName. Because the first match wins, the ID Desc order only matters if two rows
    ''' share a SkyCID.
    ''' </summary>
    Private Function SkyClass(ByVal ID As String) As String
        Dim Ds As New DataSet
        Dim SqlText As String
        Dim SqlName As String
        SqlName = "SkyClass"

        If Application(SqlName) Is Nothing Then
            SqlText = "Select * From " & SqlName & " Order by ID Desc"

            Ds = CreateDataSet(SqlText, SqlName)
            Application(SqlName) = Ds
        Else
            Ds = Application(SqlName)
        End If
        Dim i As Integer
        For i = 0 To Ds.Tables(SqlName).Rows.Count - 1
            If Ds.Tables(SqlName).Rows(i).Item("SkyCID") = ID Then
                SkyClass = Ds.Tables(SqlName).Rows(i).Item("SkyCName")
                Exit For
            End If
        Next

        Return SkyClass
    End Function


    Private Sub DataArtList_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataArtList.ItemCreated


    End Sub
End Class
