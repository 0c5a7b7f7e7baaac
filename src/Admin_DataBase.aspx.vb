Imports System.Data.OleDb
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Configuration
Imports System.IO
Public Class Admin_DataBase
    Inherits SchoolJwSoft
#Region " Web 窗体设计器生成的代码 "
    Protected WithEvents LitTitle As System.Web.UI.WebControls.Literal
    Protected WithEvents BtnSql As System.Web.UI.WebControls.Button
    Protected WithEvents BtnSearch As System.Web.UI.WebControls.Button
    Protected WithEvents TxtSql As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnys As System.Web.UI.WebControls.Button
    Protected WithEvents DataGridSql As System.Web.UI.WebControls.DataGrid
    Protected WithEvents LiteralBF As System.Web.UI.WebControls.Literal
    Protected WithEvents LiteralScript As System.Web.UI.WebControls.Literal
    Protected WithEvents LitFc As System.Web.UI.WebControls.Literal
    Protected WithEvents LiteralFY As System.Web.UI.WebControls.Literal
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents ButtonBf As System.Web.UI.WebControls.Button
    Protected WithEvents btncsh As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Relative path of the backup copy. showDat and ButtonBf_Click both map it with
    ''' Server.MapPath, and showDat also puts it unchanged into the download link, so it must stay a
    ''' path that resolves from this page's folder.
    ''' </summary>
    Public DBspath As String = "DataBase.mdb"

    '以下占位符声明是 Web 窗体设计器所必需的。
    Private designerPlaceholderDeclaration As System.Object

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置初始化页的用户代码
        InitializeComponent()
    End Sub

#End Region
    Const JET_3X As Integer = 4
    ''' <summary>
    ''' On the first request the page runs the setup and permission calls and then shows the backup
    ''' information. On postbacks only MustAdminGL runs before the button handlers, so every button
    ''' action still passes the admin check.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
     If Not Page.IsPostBack Then Sql2008()
        If Page.IsPostBack Then MustAdminGL() '回发时同样验证后台管理权限
        If Not Page.IsPostBack Then
            IsUserUOK()
            ' The return value of the client-side SkyDBConfig decides whether the clearing
            ' postback happens; a false return cancels the click.
            Me.btncsh.Attributes.Add("onclick", "return SkyDBConfig();")
            JwcLogin()
            MustAdminGL()             '后台管理权限
            ShowFpage()
            showDat()
        End If
    End Sub

    ''' <summary>
    ''' Writes backup information only when the backup file exists; otherwise LiteralBF keeps
    ''' whatever text it already had.
    ''' </summary>
    Private Sub showDat()
        Dim strFile As String = Server.MapPath(DBspath)
        If System.IO.File.Exists(strFile) Then
            Dim dbFileInfo As System.IO.FileInfo = New FileInfo(strFile)
            ' The time shown is the file's last access time as read through FileInfo.
            LiteralBF.Text = "文件备份时间：" & dbFileInfo.LastAccessTime.ToString & " <a href='" & DBspath & "' target='target'>〖下载〗</a>"
        End If
    End Sub

    Private Function ShowFpage()

    End Function

    ''' <summary>
    ''' Fills a DataSet with the rows of strSQL under TableName, using the connection string from
    ''' XCSqlCon. On any exception the error text goes to LiteralScript, with carriage returns, tabs
    ''' and line feeds removed so it fits in one script message. The function then returns Nothing,
    ''' because its return value was never assigned.
    ''' </summary>
    Public Function CreateDataSet1(ByVal strSQL As String, ByVal TableName As String) As DataSet
        Dim dbconnect As OleDbConnection = New OleDbConnection()
        Try
            Dim dbcommand As OleDbCommand = New OleDbCommand()
            Dim dbadapter As OleDbDataAdapter
            Dim mydataset As DataSet

            dbconnect.ConnectionString = XCSqlCon()
            dbconnect.Open()
            dbcommand.Connection = dbconnect
            dbcommand.CommandText = strSQL
            dbadapter = New OleDbDataAdapter(dbcommand)
            mydataset = New DataSet()
            dbadapter.Fill(mydataset, TableName)
            CreateDataSet1 = mydataset
            dbcommand.Dispose()
            dbconnect.Close()
            dbconnect.Dispose()
        Catch ex As Exception
            LiteralScript.Text = ShowMessage(ex.ToString.Replace(Chr(13), "").Replace(Chr(9), "").Replace(Chr(10), ""))
        Finally
            ' Runs on both paths, so the connection is closed even when Open or Fill throws;
            ' calling Close again after the success path does not throw.
            dbconnect.Close()
        End Try
    End Function
    '=== 删除调用子程序开始 ===========================================
    Private Sub BtnSql_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSql.Click
        Dim dsData As New DataSet
        Dim SkyTableName, SqlDataStr As String
        SkyTableName = "SkyMenu"
        ' The whole text of TxtSql is run as the query. The name SkyMenu only labels the result
        ' table inside the DataSet.
        SqlDataStr = Me.TxtSql.Text.ToString()
        dsData = CreateDataSet1(SqlDataStr, SkyTableName)
        Try
            DataGridSql.DataSource = dsData
            DataGridSql.DataBind()
            ' dsData is Nothing when CreateDataSet1 failed; the check keeps Dispose from being
            ' called on Nothing.
            If Not dsData Is Nothing Then dsData.Dispose()
        Catch ex As Exception
            LiteralScript.Text = ShowMessage(ex.ToString.Replace(Chr(13), "").Replace(Chr(9), "").Replace(Chr(10), ""))
        End Try
    End Sub


    Private Sub ButtonBf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBf.Click
        ' Destination of the copy: the backup file beside this page.
        Dim strFolder As String = Server.MapPath(DBspath)
        ' The live database path comes from the XcDataSrc application setting and is mapped
        ' relative to the site.
        Dim strFile As String = Server.MapPath(ConfigurationSettings.AppSettings("XcDataSrc"))
        If System.IO.File.Exists(strFile) Then
            ' The third argument overwrites an existing backup. If the source file does not exist,
            ' nothing is copied and no message is shown.
            System.IO.File.Copy(strFile, strFolder, True)
            showDat()
            LiteralScript.Text = ShowMessage("备份数据成功！")
        End If
    End Sub

    Private Sub btncsh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncsh.Click
        ' Index 0 of the array is left unused and the loop reads indexes 1 to 8, so adding a table
        ' means enlarging the array and the loop bound together.
        Dim SearchStr(8) As String, dvI As Integer, dvC As Integer
        SearchStr(1) = "Delete From SkyTeacherCorse"
        SearchStr(2) = "Delete From SkyTeacher"
        SearchStr(3) = "Delete From SkyStudent"
        SearchStr(4) = "Delete From SkyScore"
        SearchStr(5) = "Delete From SkyLoginLog"
        SearchStr(6) = "Delete From SkyDepartMent"
        SearchStr(7) = "Delete From SkyCourse"
        SearchStr(8) = "Delete From SkyClass"
        dvI = 1
        Do
            ' dvC adds up the return values. The code treats 0 from XCSqlOpr as success, so the
            ' total stays 0 only when every statement returned 0. All eight statements run even
            ' after one of them fails.
            dvC += XCSqlOpr(SearchStr(dvI)) '任一条失败都不算成功
            dvI += 1
        Loop Until dvI > 8
        If dvC = 0 Then
            LiteralScript.Text = ShowMessage("系统提示您:数据初试化成功，您需要重新输入数据！")
        Else
            LiteralScript.Text = ShowMessage("系统提示您:数据初试化失败！")
        End If

    End Sub
End Class
