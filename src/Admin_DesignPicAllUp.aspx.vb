Imports System.Data.SqlClient
Imports System.Management
Imports SchoolJwSoft

Partial Class Admin_DesignPicAllUp
    Inherits SchoolJwSoft

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' InitializeComponent must run at Init, before Page_Load and any event handlers use the
    ''' controls.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求此方法调用
        '不要使用代码编辑器修改它
        InitializeComponent()
    End Sub

#End Region

End Class
