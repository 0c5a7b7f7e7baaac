Imports System.Web.UI

''' <summary>
''' Page for sending internal messages: the user builds a comma-separated recipient list, then one
''' SkyEmail row is inserted per recipient with the shared title and body.
''' </summary>
Public Class BoxIn
    Inherits SchoolJwSoft

#Region " Web 窗体设计器生成的代码 "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents TxtTitle As System.Web.UI.WebControls.TextBox
    Protected WithEvents BtnSearch As System.Web.UI.WebControls.Button
    Protected WithEvents TxtInfo As System.Web.UI.WebControls.TextBox
    Protected WithEvents LitFc As System.Web.UI.WebControls.Literal
    Protected WithEvents EasyMail_To As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Filled once by InitUser. Option values are user IDs and option texts are user names.
    ''' </summary>
    Protected WithEvents ListUser As System.Web.UI.WebControls.ListBox
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents BtnSend As System.Web.UI.WebControls.Button
    Protected WithEvents LiteralScript As System.Web.UI.WebControls.Literal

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
        If Page.IsPostBack Then Call JwcLogin() '回发时同样验证登录
        If Page.IsPostBack = False Then
            Call JwcLogin()
            ' The list is filled only on first load, so postbacks do not append the same users
            ' again.
            Call InitUser()
            ' Double-clicking an option passes its value, a user ID, to the client-side addit
            ' function.
            ListUser.Attributes.Add("ondblclick", "if (this.selectedIndex>=0){addit(this.options[this.selectedIndex].value);}")
        End If
    End Sub

    Private Sub InitUser()
        Dim aStrSql, aUserType, aUserID, aTable As String
        Dim aDs As DataSet

        aUserType = CStr(session(SkyUserType))
        aUserID = CStr(session(SkyUserID))

        Dim i As Integer, aItem As WebControls.ListItem
        aDs = New DataSet
        ' A session user type of 2 lists SkyStudent rows, and any other number lists SkyTeacher
        ' rows. CDbl throws if the value is missing or not numeric.
        If CDbl(aUserType) = 2 Then
            aTable = "SkyStudent"
        Else
            aTable = "SkyTeacher"
        End If
        aStrSql = "Select * From " & aTable
        aDs = CreateDataSet(aStrSql, aTable)
        For i = 0 To aDs.Tables(aTable).Rows.Count - 1
            aItem = New WebControls.ListItem
            ' A null UserID or UserName makes CType throw, which ends the fill part way.
            aItem.Value = CType(aDs.Tables(aTable).Rows(i).Item("UserID"), String)
            aItem.Text = CType(aDs.Tables(aTable).Rows(i).Item("UserName"), String)
            ListUser.Items.Add(aItem)
        Next
        aDs.Dispose()
    End Sub

    Private Sub BtnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSend.Click
        Dim aStr() As String, aArryStr() As String, i As Integer, SField As String
        Dim aSuccess, aError, aResult As Integer
        Dim aSkyTot, aTable, msg As String
        Dim aUserType, aUserID As String

        aUserType = CStr(session(SkyUserType))
        aUserID = CStr(session(SkyUserID))
        ' Sets the recipient type written to SkyTot: senders of type 2 get 1, and all others get
        ' 2.
        If CDbl(aUserType) = 2 Then
            aSkyTot = 1
        Else
            aSkyTot = 2
        End If
        aSuccess = 0 : aError = 0
        ReDim aStr(10)
        ' Trim drops leading and trailing commas, so "s01,s02," becomes "s01,s02". Single quotes
        ' are doubled because these values go into quoted SQL literals.
        aStr(1) = EasyMail_To.Text.ToString.Trim(",").Replace("'", "''")
        aStr(2) = TxtTitle.Text.ToString.Replace("'", "''")
        aStr(3) = TxtInfo.Text.ToString.Replace("'", "''")
        aStr(4) = SkyReplaceBad(Request.UserHostAddress.ToString)

        ' With no recipients, nothing is inserted and no message is shown.
        If aStr(1) <> "" Then
            aArryStr = aStr(1).Split(","c)
            aTable = "SkyEmail"
            For i = 0 To UBound(aArryStr)
                SField = "Insert into " & aTable & "(SkyName,SkyInfo"
                SField = SField & ",SkyFromT,SkyFrom,SkyTot,SkyTo,SkyIP) Values('"
                SField = SField & aStr(2) & "','" & aStr(3) & "'," & aUserType & ",'" & aUserID & "',"
                SField = SField & aSkyTot & ",'" & aArryStr(i) & "','" & aStr(4) & "')"
                aResult = XCSqlOpr(SField)
                ' In this single-line If, the statement after the colon belongs to Else, so only
                ' failed statements are written to the response, HTML-encoded.
                If aResult = 0 Then aSuccess = aSuccess + 1 Else aError = aError + 1 : Response.Write(Server.HtmlEncode(SField))
            Next

            ' The \n pairs stay literal backslash-n characters, not VB newlines. For example,
            ' three recipients with one failure report 3 sent, 2 succeeded and 1 failed.
            msg = "发送内部信息提示\n" & "共发送信息〖" & (aSuccess + aError) & "〗条\n"
            msg = msg & "成功发送〖" & aSuccess.ToString & _
                "〗条\n失败发送〖" & aError.ToString & "〗条"
            If aError <> 0 Then msg = msg & "\n您可能没有写发送标题或内容！"
            Call UserOprLog("批量发送信息", msg)
            LiteralScript.Text = ShowMess(msg, ShowUrlDef)
        End If
    End Sub

End Class
