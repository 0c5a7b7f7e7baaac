''' <summary>
''' Displays one column of the first Skyadmin row in LiteralShow on the first request only. Sql2008
''' runs before GoDisplay, and the ID query value picks which column is shown.
''' </summary>
Public Class Show
    Inherits SchoolJwSoft

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents LiteralShow As System.Web.UI.WebControls.Literal

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '请将用户代码置入下面所提供的方法内以初始化页面
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Page.IsPostBack = False Then Sql2008() '使用新的数据库

        '显示内容
        If Page.IsPostBack = False Then GoDisplay()
    End Sub
    Private Sub GoDisplay()
        Dim FunId As String
        Dim tx, tableName As String
        Dim ds As New DataSet
        ' The filtered ID value only chooses a branch below and is never placed in the SQL text.
        FunId = SkyReplaceBad(Request.QueryString("ID")) '获取编号
        tableName = "Skyadmin"
        tx = "Select * from " + tableName
        ds = CreateDataSet(tx, tableName)
        ' When the table has no rows, the literal keeps its markup text. Otherwise only row 0 is
        ' read and any further rows are ignored.
        If ds.Tables(tableName).Rows.Count <> 0 Then
            ' ID 1 shows SEMail, 2 shows SPwd after MustAdminGL, and 3 shows SJishu. Any other
            ' value, including empty, falls through to Ssmtp.
            Select Case FunId
                Case "1"
                    tx = XcIsDBNull(ds.Tables(tableName).Rows(0).Item("SEMail"))
                Case "2"
                    MustAdminGL() '邮箱密码只给管理员看
                    tx = XcIsDBNull(ds.Tables(tableName).Rows(0).Item("SPwd"))
                Case "3"
                    tx = XcIsDBNull(ds.Tables(tableName).Rows(0).Item("SJishu"))
                Case Else
                    tx = XcIsDBNull(ds.Tables(tableName).Rows(0).Item("Ssmtp"))
            End Select
            LiteralShow.Text = tx
        End If
        ds.Dispose()
    End Sub
End Class
