Partial Public Class Top
    Inherits SchoolJwSoft
#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '以下占位符声明是 Web 窗体设计器所必需的。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '所需的设计器代码
        InitializeComponent()
    End Sub
    
#End Region

    ''' <summary>
    ''' All work happens only on the first request: login check, showing the session user name, and
    ''' filling the header from SkyTop.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始化页的用户代码
        If Not Page.IsPostBack Then Sql2008()
        If Not Page.IsPostBack Then
            JwcLogin()
            LitUser.Text = CType(Session(SkyUserName), String)
            InitTop()
        End If
    End Sub

    ''' <summary>
    ''' Reads the first SkyTop row by ascending ID and fills slots 1 to 5 with logo path, link URL,
    ''' admin name, notice text and help text. When the table is empty the built-in defaults are
    ''' used instead.
    ''' </summary>
    Public Sub InitTop()
        Dim MyQueryDs As DataSet
        Dim JustOpenInfo() As String
        Dim myLogo As String
        '--------------查询Sql数据开始-----------------
        TName = "SkyTop"
        SQL = "Select top 1 * From " & TName & " Order By ID Asc"
        MyQueryDs = CreateDataSet(SQL, TName)
        '--------------查询Sql数据开始-----------------
        ReDim JustOpenInfo(5)
        ' Each column goes through XcIsDBNull before it is stored in a slot; slot 0 of the array
        ' is never used.
        If (MyQueryDs.Tables(TName).Rows.Count) <> 0 Then
            '--------------有数据开始-----------------
            JustOpenInfo(1) = XcIsDBNull(MyQueryDs.Tables(TName).Rows(0).Item("SkyLogo"))
            JustOpenInfo(2) = XcIsDBNull(MyQueryDs.Tables(TName).Rows(0).Item("SkyURL"))
            JustOpenInfo(3) = XcIsDBNull(MyQueryDs.Tables(TName).Rows(0).Item("SkyAdminName"))
            JustOpenInfo(4) = XcIsDBNull(MyQueryDs.Tables(TName).Rows(0).Item("SkyInfo"))
            JustOpenInfo(5) = XcIsDBNull(MyQueryDs.Tables(TName).Rows(0).Item("SkyHelp"))
            '--------------有数据开始-----------------
        Else
            '--------------初始化赋值初始开始-----------------
            JustOpenInfo(1) = "/admin/Style/Open/Logo.gif"
            JustOpenInfo(2) = "/"
            JustOpenInfo(3) = "lanvevan(示例科技)教务管理软件 建议使用1024*768分辨率"
            JustOpenInfo(4) = "<a href='http://www.jwsoft.example' target='_blank' title='示例科技'>lanvevan 教师教学质量评价系统/学生成绩管理系统欢迎您使用 2008-7-1</a>"
            JustOpenInfo(5) = "技术QQ: <a target=blank href=tencent://message/?uin=10000001&Site=示例科技&Menu=yes  class='FootLinkTxt' title='与我联系'> 10000001</a> <a target=blank href=tencent://message/?uin=10000002&Site=示例科技&Menu=yes  class='FootLinkTxt' title='与我联系'> 10000002</a> EMAIL：<a href='mailto:support@jwsoft.example' target='_blank'  class='FootLinkTxt' title='与我联系'>support@jwsoft.example</a>"
            '--------------初始化赋值初始开始-----------------
        End If

        ' The link URL, title and image path are attribute-encoded before going into the 130 by 60
        ' logo link.
        myLogo = "<a href=""" & HttpUtility.HtmlAttributeEncode(JustOpenInfo(2)) & """ target=""_blank"" title=""" & HttpUtility.HtmlAttributeEncode(JustOpenInfo(3)) & """><img src=""" & HttpUtility.HtmlAttributeEncode(JustOpenInfo(1)) & """ border=""0"" id=""userlogo"" width=""130"" height=""60""></a>"

        Literalinfo.Text = myLogo
        ' The admin name is handed to the client function SoftTopParentName through an inline
        ' script.
        LitSoftName.Text = "<script language='javascript'>SoftTopParentName('" & JustOpenInfo(3) & "');</script>"
        ' SkyInfo and SkyHelp are written out as they are, so they may hold HTML such as links, as
        ' the defaults do.
        LitNewTZ.Text = JustOpenInfo(4)
        LiteralT.Text = JustOpenInfo(5)
        MyQueryDs.Dispose()
    End Sub

End Class
