Imports System.Drawing.Drawing2D
Imports Sky.Skyway
Imports System.Data
Imports System.Data.SqlClient

Imports SchoolJw.DataBase

''' <summary>
''' Shows the school title, image and banner text from row 0 of Skyadmin, unless the EndTime cutoff
''' has passed.
''' </summary>
Public Class Main
    Inherits SchoolJw.SchoolJwSoft


    Protected WithEvents LiteralTitle As System.Web.UI.WebControls.Literal
    Protected WithEvents LiteralIMG As System.Web.UI.WebControls.Literal
    Protected WithEvents LiteralBQ As System.Web.UI.WebControls.Literal


#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求使用此调用。
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Sql2008 runs, then GoYuan, and both run only when the page is not posting back.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        If Page.IsPostBack = False Then
            Call Sql2008()
        End If
        If Page.IsPostBack = False Then
            Call GoYuan()
        End If
    End Sub

    Private Sub GoYuan()
        Dim Sql As String, TName As String
        ''''''''''''''''''''''''''''''''''''''''''''''''
        If EndTime < Now() = True Then
            ' Once Now is later than EndTime, EndError is the whole output; Response.End then ends
            ' the request, so the table is never read.
            Response.Write(EndError)
            Response.End()
            Exit Sub
        End If
        ''''''''''''''''''''''''''''''''''''''''''''''''
        Dim Dt As DataTable
        ''''''''''''''''''''''''''
        TName = "Skyadmin"
        Sql = "Select * From " & TName
        Dt = New DataTable
        ' The result of CreateDataTable replaces the fresh DataTable, which is left unused.
        Dt = CreateDataTable(Sql, TName)
        ''''''''''''
        If Dt.Rows.Count = 0 Then
            ' An empty Skyadmin leaves the three literals unchanged.
            Dt.Dispose()
            Exit Sub
        End If
        ''''''''''''
        LiteralBQ.Text = XcIsDBNull(Dt.Rows(0)("Sbanquan")) & Sky
        ' The Stel column becomes the src of an IMG tag.
        LiteralIMG.Text = "<IMG Src='" & XcIsDBNull(Dt.Rows(0)("Stel")) & "'>"
        ' SchoolName and SLIc are joined by the fixed character ChrW(28165).
        LiteralTitle.Text = XcIsDBNull(Dt.Rows(0)("SchoolName")) & _
        ChrW(28165) & XcIsDBNull(Dt.Rows(0)("SLIc"))
        ''''''''''''
        Dt.Dispose()
    End Sub
End Class
