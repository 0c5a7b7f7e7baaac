''' <summary>
''' Shows one SkyEmail message to its sender or recipient, and marks it read when the recipient
''' opens it. On the first request Page_Load runs Sql2008, then GoDisplay checks the login and loads
''' the row whose ID comes from the query string. It fills the title, time, sender, recipient and
''' body controls. A non-numeric ID, a missing row, or a viewer who is neither party leaves every
''' control empty.
''' </summary>
Public Class DisplayEmail
    Inherits SchoolJwSoft

#Region " Web 窗体设计器生成的代码 "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Literal4 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal3 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal2 As System.Web.UI.WebControls.Literal
    Protected WithEvents Literal1 As System.Web.UI.WebControls.Literal
    Protected WithEvents TxtInfo As System.Web.UI.WebControls.TextBox

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: 该方法调用是 ASP.NET Web 窗体设计器所必需的
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Page.IsPostBack = False Then
            Sql2008()
        End If
        If Page.IsPostBack = False Then
            GoDisplay()
        End If
    End Sub

    Private Sub GoDisplay()
        Call JwcLogin()
        Dim aUserType, aUserID As String
        aUserType = CStr(session(SkyUserType))
        aUserID = CStr(session(SkyUserID))

        Dim aId, aStrSql, aTable As String
        Dim aDs As DataSet
        aId = SkyReplaceBad(Request.QueryString("ID"))
        ' Checked first because the ID goes unquoted into the query.
        If Not IsNumeric(aId) Then Exit Sub
        aTable = "SkyEmail"
        aStrSql = "Select * from " & aTable & " Where ID=" & aId.ToString
        aDs = New DataSet
        aDs = CreateDataSet(aStrSql, aTable)
        If aDs.Tables(aTable).Rows.Count <> 0 Then
            Dim aRow As DataRow = aDs.Tables(aTable).Rows(0)
            '只有发件人或收件人可以查看
            If Not ((aRow("SkyFromT").ToString = aUserType And LCase(aRow("SkyFrom").ToString) = LCase(aUserID)) Or (aRow("SkyToT").ToString = aUserType And LCase(aRow("SkyTo").ToString) = LCase(aUserID))) Then Exit Sub
            Literal1.Text = CStr(aDs.Tables(aTable).Rows(0).Item("skyName"))
            Literal2.Text = CStr(aDs.Tables(aTable).Rows(0).Item("skyTime"))
            Literal3.Text = CStr(aDs.Tables(aTable).Rows(0).Item("skyFrom"))
            Literal4.Text = CStr(aDs.Tables(aTable).Rows(0).Item("SkyTo"))
            TxtInfo.Text = CStr(aDs.Tables(aTable).Rows(0).Item("skyInfo"))

            ' Only the recipient's view sets SkyRead to 1; the sender opening the message leaves
            ' it unread.
            If aUserID = aDs.Tables(aTable).Rows(0).Item("SkyTo") Then
                aStrSql = "Update " & aTable & " Set SkyRead=1" & " Where ID=" & aId.ToLower
                Call XCSqlOpr(aStrSql)
            End If
        End If
    End Sub

End Class
