Imports System
Imports System.Data.SqlClient
Imports SchoolJw.DataBase
Imports Microsoft.Win32


''' <summary>
''' Lists SkyNews rows in DataArtList, newest ID first, one page at a time.
''' </summary>
Public Class NewsList
    Inherits SchoolJw.SchoolJwSoft

    Protected WithEvents LiteralScript As System.Web.UI.WebControls.Literal
    Protected WithEvents DataArtList As System.Web.UI.WebControls.DataGrid
    Protected WithEvents BtnSearch As System.Web.UI.WebControls.Button
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents LitFc As System.Web.UI.WebControls.Literal
    Protected WithEvents LitTitle As System.Web.UI.WebControls.Literal
    Protected WithEvents LiteralFY As System.Web.UI.WebControls.Literal

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求使用此调用。
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Sql2008 and ShowFpage run only on the first request, in that order.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Page.IsPostBack = False Then
            Call Sql2008()
        End If
        If Page.IsPostBack = False Then
            Call ShowFpage()
        End If
    End Sub

    ''' <summary>
    ''' It is declared as a Function with no return type or Return, so it yields Nothing, which the
    ''' Call in Page_Load discards.
    ''' </summary>
    Private Function ShowFpage()
        Dim CurrentPage As String
        ' Slots 1 to 4 are used for the count query, the ordered select, the table name and the
        ' key column; slot 0 stays empty.
        Dim SqlStr(4) As String
        Dim TName As String
        ''''''''''''''''
        TName = "SkyNews"
        SqlStr(1) = "Select Count(*) From " & TName & ""
        SqlStr(2) = "Select * From " & TName & "  Order by ID Desc"
        SqlStr(3) = TName
        SqlStr(4) = "id"
        ''''''''''''''''
        CurrentPage = DisPlayUrlPageCurrent()
        ' CInt throws an InvalidCastException if the current-page string is not numeric; the grid,
        ' the query slots and LiteralFY go to DataGridPage1 together.
        DataGridPage1(DataArtList, SqlStr, LiteralFY, CInt(CurrentPage))
    End Function
End Class
