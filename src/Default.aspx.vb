' On first load the page runs Sql2008 and then GoYuan. GoYuan either ends the response with an
' error text once EndTime has passed, or fills three literals from the first row of the Skyadmin
' table. Postbacks skip both steps.
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Drawing
Imports System.Web
Imports System.Web.HttpServerUtility
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class _Default
Inherits SchoolJwSoft

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents LiteralTitle As System.Web.UI.WebControls.Literal
    Protected WithEvents LiteralBQ As System.Web.UI.WebControls.Literal
    Protected WithEvents LiteralIMG As System.Web.UI.WebControls.Literal

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '此调用是 Web 窗体设计器所必需的。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '如果页是初次加载，则用户首先输入页面的 URL。
        If Not Page.IsPostBack Then '有效验证 授权码
            Call Sql2008()
        End If

        If Not Page.IsPostBack Then

            Call GoYuan()

        End If

    End Sub

    Private Sub GoYuan()
        ' EndTime is compared with the server's current time. Once it is earlier, Response.End
        ' stops the page, so the literals are never filled.
        If Me.EndTime < Now() Then
            Response.Write(Me.EndError)
            Response.End()

        Else

            Dim TbName, SQLCmd As String, Dt As DataTable

            TbName = "Skyadmin"

            SQLCmd = "Select * From " & TbName

            Dt = New DataTable

            Dt = CreateDataTable(SQLCmd, TbName)

            ' A nonzero row count converts to True. With no rows, the literals keep their designer
            ' text; only row 0 is read.
            If Dt.Rows.Count Then
                Me.LiteralBQ.Text = XcIsDBNull(Dt.Rows(0)("Sbanquan")) & Me.Sky
                Me.LiteralIMG.Text = "<IMG Src='" & XcIsDBNull(Dt.Rows(0)("Stel")) & "'>"
                ' The empty string adds nothing, so a name "A" and SLIc "B" give "AB".
                Me.LiteralTitle.Text = XcIsDBNull(Dt.Rows(0)("SchoolName")) & "" & XcIsDBNull(Dt.Rows(0)("SLIc"))

            End If

            Call Dt.Dispose()

        End If

    End Sub

End Class
