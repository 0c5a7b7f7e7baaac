' When Button1 is clicked, shows the request's lowercased Host header in TextBox1, then resolves
' that host name through DNS and shows its first address in TextBox2.
Imports System.Data.SqlClient
Imports System.Management
Imports System.Net
Imports SchoolJwSoft


Public Class WebForm1
    Inherits System.Web.UI.Page

#Region " Web Form 设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求此方法调用
        '不要使用代码编辑器修改它
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim aa As String()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim str As String = Request.ServerVariables("http_host").ToLower()
        TextBox1.Text = str
        ' The header may carry a port, so only the part before the colon is resolved:
        ' "myhost:8080" becomes "myhost".
        str = GetIPbyDomain(str.Split(":"c)(0))
        TextBox2.Text = str
    End Sub

    Function GetIPbyDomain(ByVal pDomain As String) As String
        Dim iphost As IPHostEntry = Dns.Resolve(pDomain)
        ' Only the first resolved address is returned; Dns.Resolve throws when the name cannot be
        ' resolved.
        Return iphost.AddressList(0).ToString()
    End Function

End Class
