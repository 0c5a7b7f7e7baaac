Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Drawing
Partial Class StudentSendBox
    Inherits SchoolJwSoft

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Sends internal messages: it lists possible recipients and stores one SkyEmail row for each
    ''' comma-separated recipient entered. On the first request, Page_Load runs Sql2008, then
    ''' JwcLogin, then InitUser. InitUser fills ListUser from SkyStudent or SkyTeacher depending on
    ''' the session user type, and a double-click script passes the chosen value to the client
    ''' function addit. Every postback calls JwcLogin again before BtnSend_Click runs. BtnSend_Click
    ''' takes the sender type and ID from the session, inserts the rows one by one, and reports the
    ''' success and failure counts through ShowMess.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: 该方法调用是 ASP.NET Web 窗体设计器所必需的
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Page.IsPostBack = False Then
            Call Sql2008()
        End If

        ' JwcLogin runs on every request, but Sql2008 and InitUser run only on the first one.
        If Page.IsPostBack Then Call JwcLogin() '回发时同样验证登录
        If Page.IsPostBack = False Then
            Call JwcLogin()
            Call InitUser()
            ListUser.Attributes.Add("ondblclick", "if (this.selectedIndex>=0){addit(this.options[this.selectedIndex].value);}")
        End If
    End Sub
    Private Sub InitUser()
        Dim MySkyStudentType As String = Session.Item(SkyUserType)
        Dim MySkyStudentID As String = Session.Item(SkyUserID)
        Dim Ds As New DataSet
        Dim SqlText As String
        Dim SqlName As String
        ' A user type of 2 lists students, and any other value lists teachers.
        If MySkyStudentType = 2 Then
            SqlName = "SkyStudent"
        Else
            SqlName = "SkyTeacher"
        End If

        SqlText = "Select * From " & SqlName

        Ds = CreateDataSet(SqlText, SqlName)

        Dim i As Integer
        For i = 0 To Ds.Tables(SqlName).Rows.Count - 1

            Dim MySelect As New ListItem()
            ' The value is the UserID, which the double-click script hands to addit, and the text
            ' is the display name.
            MySelect.Value = Ds.Tables(SqlName).Rows(i).Item("UserID")
            MySelect.Text = Ds.Tables(SqlName).Rows(i).Item("UserName")
            ListUser.Items.Add(MySelect)
        Next
        Ds.Dispose()
    End Sub

    Private Sub BtnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSend.Click

        Dim MySkyStudentType As String = Session.Item(SkyUserType)
        Dim MySkyStudentID As String = Session.Item(SkyUserID)

        Dim SkyTot As String
        ' SkyTot is 1 for a type-2 sender and 2 otherwise, and it is stored in every row this
        ' click inserts.
        If MySkyStudentType = 2 Then
            SkyTot = 1
        Else
            SkyTot = 2
        End If

        Dim SuccessCount As Integer = 0
        Dim ErrCount As Integer = 0

        Dim TArray(10) As String
        ' Trimming commas from both ends means "a,b," splits into two recipients rather than
        ' three. An inner gap such as "a,,b" still produces an empty recipient.
        TArray(1) = EasyMail_To.Text.ToString.Trim(",") '多个以逗号分开

        TArray(2) = TxtTitle.Text.ToString
        TArray(3) = TxtInfo.Text.ToString
        TArray(4) = SkyReplaceBad(Request.UserHostAddress.ToString)

        ' An empty recipient field inserts nothing and shows no message.
        If TArray(1) <> "" Then
            Dim Email As String() = TArray(1).Split(",") '将字符串分解成数组
            Dim MySql As String
            Dim MySqlTable As String
            MySqlTable = "SkyEmail"  '存放表名
            Dim i, k As Integer

            For i = 0 To UBound(Email)

                MySql = "Insert into " & MySqlTable & "(SkyName,SkyInfo"
                MySql = MySql & ",SkyFromT,SkyFrom,SkyTot,SkyTo,SkyIP) Values('"
                ' Apostrophes in the title and body are doubled. The sender type is written
                ' unquoted, as a number, while the sender ID is quoted.
                MySql = MySql & Replace(TArray(2), "'", "''") & "','" & Replace(TArray(3), "'", "''") & "'," & MySkyStudentType & ",'" & MySkyStudentID & "',"
                MySql = MySql & SkyTot & ",'" & Replace(Email(i), "'", "''") & "','" & TArray(4) & "')"
                ' Each recipient gets its own insert, so some can succeed while others fail. A
                ' return of 0 counts as success, and any other value counts as a failure and
                ' writes the HTML-encoded statement to the response.
                k = XCSqlOpr(MySql)

                If k = 0 Then
                    SuccessCount = SuccessCount + 1
                Else
                    ErrCount = ErrCount + 1
                    Response.Write(Server.HtmlEncode(MySql))
                End If
            Next
            ' VB leaves "\n" as two literal characters, and they are passed that way to ShowMess.
            ' For example, three recipients with one failure give a total of 3, a success count of
            ' 2 and a failure count of 1, plus the hint line.
            Dim ErrMess As String = "发送内部信息提示" & "\n"
            ErrMess += "共发送信息〖" & SuccessCount + ErrCount & "〗条\n"
            ErrMess += "成功发送〖" & SuccessCount.ToString & "〗条\n失败发送〖" & ErrCount.ToString & "〗条"
            If ErrCount <> 0 Then
                ErrMess += "\n您可能没有写发送标题或内容！"
            End If
            LiteralScript.Text = ShowMess(ErrMess, ShowUrlDef)

        End If
    End Sub


End Class
