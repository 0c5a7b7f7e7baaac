Imports System.IO
Imports Microsoft.Win32
Imports System.Web.Security.FormsAuthentication
Public Class Index
    Inherits SchoolJwSoft


    ''' <summary>
    ''' Virtual path of the file holding the registration code; InitUserRegInfo reads it through
    ''' XcReadTxt as given, while BtnSoftRet_Click writes it through Server.MapPath.
    ''' </summary>
    Public Lic As String = "/lanvevan.Lic"
    ''' <summary>
    ''' Virtual path of the plain-text registration info that InitUserRegInfo builds; the file is
    ''' written only when it does not exist yet.
    ''' </summary>
    Public RegLic As String = "/lanvevan.Txt"

    Protected WithEvents Literal1 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal2 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal3 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal4 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal5 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal6 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal8 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal9 As System.Web.UI.WebControls.Literal
    Protected WithEvents BtnUp As System.Web.UI.WebControls.Button
    Protected WithEvents BtnSoftRet As System.Web.UI.WebControls.Button
    Protected WithEvents TxtSoftURL As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtSoftIP As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtSoftUser As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtSoftReg As System.Web.UI.WebControls.TextBox
    Protected WithEvents LiteralUserZc As System.Web.UI.WebControls.Literal
    Protected WithEvents LiteralScript As System.Web.UI.WebControls.Literal
    Protected WithEvents TxtMac As System.Web.UI.WebControls.TextBox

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

    ''' <summary>
    ''' Everything except the registration-button handler runs only on the first request, so a
    ''' postback from BtnSoftRet does not rebuild the fingerprint or refill the labels.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Page.IsPostBack = False Then Sql2008()

        If Page.IsPostBack = False Then
            InitUserRegInfo()
            ' The postback happens only if the client-side SkyConfig function returns true.
            BtnSoftRet.Attributes.Add("onclick", "return SkyConfig();")
            JwcLogin()
            Dim Skytype As String
            ' A user type of 1 shows the student label and 2 the teacher label; any other value,
            ' including a missing one, falls through to the administrator label.
            If Session(SkyUserType) = 1 Then
                Skytype = "学生"
            ElseIf Session(SkyUserType) = 2 Then
                Skytype = "教师"
            Else
                Skytype = "管理员"
            End If
            Literal1.Text = Session(SkyUserID)
            Literal2.Text = Session(SkyUserName)
            Literal3.Text = Skytype
            Literal4.Text = Session(SchoolName)
            Literal5.Text = Now().ToString
            Literal6.Text = Session(SkyTermName)
            Literal8.Text = Session(SkySoftName)
            Literal9.Text = XcReadTxt("SoftInfo.aspx")
            ' The upgrade button is disabled on every first load, with a tooltip saying the
            ' software is already current.
            BtnUp.Enabled = False
            BtnUp.ToolTip = "该软件已经是最新版本的了，不需要升级！"
        End If
    End Sub

    ''' <summary>
    ''' Builds a site fingerprint from the host header, the local IP and the MAC address, then shows
    ''' it to the user. From the same values it computes the expected registration code and compares
    ''' it with the stored one to show trial or full status.
    ''' </summary>
    Public Sub InitUserRegInfo()
        Dim SoftInfo As String
        Dim DocRegStr As String
        Dim Domain As String = Request.ServerVariables("http_host").ToLower
        TxtSoftURL.Text = Domain
        Dim nsoft As GetIPNet = New GetIPNet()
        Dim SoftIPf As String = Domain
        If SoftIPf.IndexOf(":") > 0 Then
            SoftIPf = SoftIPf.Substring(0, SoftIPf.IndexOf(":"))
        End If
        Dim Aip As String = nsoft.CareFGetIP()          '获取本系统的IP地址
        Dim Amac As String = nsoft.CareFGetMac()
        TxtMac.Text = Amac
        TxtSoftIP.Text = Aip
        Dim bttt As String = vbCrLf
        SoftInfo = "网站域名:" & Domain.ToString & bttt
        SoftInfo &= "运行ＩＰ:" & Aip.ToString & bttt
        SoftInfo &= "硬件特征:" & Amac.ToString & bttt

        '加密技术
        Aip = nsoft.strCheck(Aip).ToLower   '检测IP
        Domain = nsoft.strCheck(Domain).ToLower '检测网页域名
        Amac = nsoft.strCheck(Amac).ToLower       '检测本地Mac地址
        Dim ssUser As String
        ' The user code concatenates IP, domain, MAC in that order, while strKey below uses
        ' domain, IP, MAC; changing either order changes the codes that match.
        ssUser = Aip & Domain & Amac        '得到数据，进行加密
        Dim SoftUser As String '用户名
        SoftUser = nsoft.JM1(ssUser)
        SoftInfo &= "网站特征码:" & SoftUser.ToString & bttt & bttt & bttt
        SoftInfo &= "请把注册信息发给我们，以便取得注册码！" & bttt
        SoftInfo &= "官方网站:http://www.example-soft.example QQ:10000000 E-mail:support@example-soft.example 生成时间:" & Now().ToString & bttt
        '写入注册

        If Not File.Exists(Server.MapPath(RegLic)) Then XcWriteTxt(Server.MapPath(RegLic), SoftInfo)
        '用户名应该是有:软件的域名+运行ＩＰ＋授权码＋硬件mac地址

        TxtSoftUser.Text = SoftUser

        Dim strKey As String  '待检测特征
        Dim DocRegKey As String      '文本中取到的数字序列

        ' The expected code is a chain: JM2 over the normalised values, then JM3 over the
        ' normalised JM2 result.
        strKey = nsoft.JM2(nsoft.strCheck(Domain & Aip & Amac))     '用户名中获取
        DocRegKey = nsoft.JM3(nsoft.strCheck(strKey))    '注册码


        DocRegStr = XcReadTxt(Lic) '用户系统授权字符串
        ' Any mismatch, compared case-insensitively, or an empty stored code selects trial mode.
        If DocRegStr = "" Or DocRegStr.ToLower <> DocRegKey.ToLower Then
            LiteralUserZc.Text = "<img src=""images/sy.gif""><font color='#0000FF'>试用版本</Font>"
            ' NGG goes straight into the response stream, ahead of the rendered page markup.
            Response.Write(NGG)
            LiteralScript.Text = ShowMessageDiv(NoReg)
        Else
            LiteralUserZc.Text = "<img src=""images/zs.gif""><b><font color='#FF0000'>正式版本</Font></b>"
            ' On a match the code is shown and the register button disabled, so a registered site
            ' cannot resubmit.
            TxtSoftReg.Text = DocRegKey
            BtnSoftRet.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Stops the response with a login prompt if any of the four session keys is missing; Or
    ''' evaluates all four checks.
    ''' </summary>
    Function JwcLogin1()
        If Session(SchoolName) Is Nothing Or Session(SkyTermIDInfo) Is Nothing Or Session(SkyUserID) Is Nothing Or Session(SkyUserType) Is Nothing Then
            Response.Write(ShowMess("您必须登录系统后才可以操作\n\n或者您登录时间过长，需要重新登录！", "Admin_Login.aspx"))
            Response.End()
        End If
    End Function

    ''' <summary>
    ''' Stores the entered code lower-cased without checking it; whether it is valid is decided only
    ''' when InitUserRegInfo next compares it on a fresh load.
    ''' </summary>
    Private Sub BtnSoftRet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSoftRet.Click
        Dim Str As String = TxtSoftReg.Text.ToLower
        XcWriteTxt(Server.MapPath(Lic), Str)
        UserOprLog("软件注册")
        LiteralScript.Text = ShowMessage("系统提示您:系统已经把授权文件写入到本地文件内部了,请重新登陆后台验证系统！")
    End Sub

End Class
