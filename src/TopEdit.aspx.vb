' Edits the settings stored in the SkyTop table: logo path, link URL, admin title line, info HTML
' and help HTML. On the first request InitInfo loads the lowest-ID row into five text boxes, or
' fills them with built-in defaults when the table is empty. BtnModify_Click writes the five boxes
' back with one UPDATE. A failed load disables the save button, so saving depends on InitInfo
' having read the table.
Imports System.Data.SqlClient
Imports System.Data
Public Class Admin_TopEdit
    Inherits SchoolJwSoft

#Region " Web 窗体设计器生成的代码 "
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox4 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox5 As System.Web.UI.WebControls.TextBox
    Protected WithEvents BtnModify As System.Web.UI.WebControls.Button

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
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
        ' On the first request the checks run in this order: database connection, login, admin
        ' permission, and only then is the form filled. A postback checks login and permission again.
        If Page.IsPostBack = False Then Sql2008() '检测数据库连接
        If Page.IsPostBack Then MustAdminGL() '回发时同样验证权限
        If Page.IsPostBack = False Then
            IsUserUOK()
            JwcLogin()
            MustAdminGL() '权限
            ' The button's onclick returns the result of a client-side check, so a false result
            ' cancels the postback.
            BtnModify.Attributes.Add("onclick", "return Jslanvevan();")
            InitInfo()
        End If

    End Sub
    Sub InitInfo()
        Try
            ' Only the row with the smallest ID is read. Its columns fill slots 1 to 5 of ArrInfo,
            ' and slot 0 is unused.
            Tname = "SkyTop"
            SQL = "Select top 1 * From " & Tname & " Order By ID Asc"
            Dim ds As DataSet = CreateDataSet(SQL, Tname)
            Dim ArrInfo(5) As String
            If ds.Tables(Tname).Rows.Count <> 0 Then
                ArrInfo(1) = XcIsDBNull(ds.Tables(Tname).Rows(0)("SkyLogo"))
                ArrInfo(2) = XcIsDBNull(ds.Tables(Tname).Rows(0)("SkyURL"))
                ArrInfo(3) = XcIsDBNull(ds.Tables(Tname).Rows(0)("SkyAdminName"))
                ArrInfo(4) = XcIsDBNull(ds.Tables(Tname).Rows(0)("SkyInfo"))
                ArrInfo(5) = XcIsDBNull(ds.Tables(Tname).Rows(0)("SkyHelp"))
            Else
                ArrInfo(1) = "/admin/Style/Open/Logo.gif"
                ArrInfo(2) = "/"
                ArrInfo(3) = "lanvevan(星海软件)教务管理软件 建议使用1024*768分辨率"
                ArrInfo(4) = "<a href='http://www.vendor.example' target='_blank' title='星海软件'>lanvevan 教师教学质量评价系统/学生成绩管理系统欢迎您使用 2008-7-1</a>"
                ArrInfo(5) = "技术QQ: <a target=blank href=tencent://message/?uin=10000001&Site=星海软件&Menu=yes  class='FootLinkTxt' title='与我联系'> 10000001</a> <a target=blank href=tencent://message/?uin=10000002&Site=星海软件&Menu=yes  class='FootLinkTxt' title='与我联系'> 10000002</a> EMAIL：<a href='mailto:support@vendor.example' target='_blank'  class='FootLinkTxt' title='与我联系'>support@vendor.example</a>"
            End If
            TextBox1.Text = ArrInfo(1)
            TextBox2.Text = ArrInfo(2)
            TextBox3.Text = ArrInfo(3)
            TextBox4.Text = ArrInfo(4)
            TextBox5.Text = ArrInfo(5)
            Ds.Dispose()
        Catch ex As Exception
            BtnModify.Enabled = False '没有读到原设置, 不能保存, 以免用空白覆盖
        End Try

    End Sub
    Private Sub BtnModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnModify.Click
        Dim Tname As String, im As Integer, Sql As String
        Tname = "SkyTop"
        Dim ArrInfo(5) As String
        ' Each box's text goes into the same ArrInfo slot InitInfo read it from, so slot n always
        ' maps to the same column.
        ArrInfo(1) = XcIsDBNull(TextBox1.Text.ToString())
        ArrInfo(2) = XcIsDBNull(TextBox2.Text.ToString())
        ArrInfo(3) = XcIsDBNull(TextBox3.Text.ToString())
        ArrInfo(4) = XcIsDBNull(TextBox4.Text.ToString())
        ArrInfo(5) = XcIsDBNull(TextBox5.Text.ToString())
        ' The UPDATE has no WHERE clause, so it sets these columns on every SkyTop row, while
        ' InitInfo shows only the lowest-ID row.
        Sql = "Update " & Tname & " Set "
        Sql = Sql & "SkyLogo='" & Replace(ArrInfo(1), "'", "''") & "'"
        Sql = Sql & ",SkyURL='" & Replace(ArrInfo(2), "'", "''") & "'"
        Sql = Sql & ",SkyadminName='" & Replace(ArrInfo(3), "'", "''") & "'"
        Sql = Sql & ",SkyInfo='" & Replace(ArrInfo(4), "'", "''") & "'"
        Sql = Sql & ",SkyHelp='" & Replace(ArrInfo(5), "'", "''") & "'"
        im = XCSqlOpr(Sql)
        ' A return of 0 counts as success, and ShowMess is given Default.aspx as its target. As
        ' the message states, the new settings apply after logging in again.
        If im = 0 Then
            SkyLog = "恭喜您，修改后台顶部设置信息成功，重新登陆后台即可生效！"
            LiteralScript.Text = ShowMess(SkyLog, "Default.aspx")
        Else
            SkyLog = "系统提交信息错误！"
            LiteralScript.Text = ShowMessage(SkyLog)
        End If
        userOprLog(SkyLog)
    End Sub
End Class
