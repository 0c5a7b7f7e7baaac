Imports System.Drawing.Drawing2D
Imports Sky.Skyway
Imports System.Data.SqlClient

Public Class Login
    Inherits SchoolJwSoft


#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents TxtUserName As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtUserPwd As System.Web.UI.WebControls.TextBox
    Protected WithEvents DrpUserType As System.Web.UI.WebControls.DropDownList
    Protected WithEvents BtnLogin As System.Web.UI.WebControls.Button
    Protected WithEvents LiteralScript As System.Web.UI.WebControls.Literal

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求使用此调用。
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub

#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面

    End Sub

    '学生和教师的密码是明文, 管理员的密码是16位MD5
    Private Sub BtnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLogin.Click
        ' Both fields are trimmed, so spaces typed around the user name or password never reach
        ' the query.
        Dim UserID As String = TxtUserName.Text.Trim()
        Dim UserPwd As String = TxtUserPwd.Text.Trim()
        ' The list value picks the table: 1 looks in SkyStudent, 2 in SkyTeacher, and any other
        ' number in SkyAdminUser. CInt throws if the selected value is not a number.
        Dim UserType As Integer = CInt(DrpUserType.SelectedValue)
        Dim Dt As DataTable
        Select Case UserType
            Case 1
                ' The ? marks are bound in order, first UserID and then UserPwd, and the password
                ' is compared as typed.
                Dt = CreateDataTableParam("Select UserID,UserName,SkyClass From SkyStudent Where UserID=? And UserPwd=?", "Login", UserID, UserPwd)
            Case 2
                Dt = CreateDataTableParam("Select UserID,UserName From SkyTeacher Where UserID=? And UserPwd=?", "Login", UserID, UserPwd)
            Case Else
                ' Administrators are matched on UserName, which is selected as UserID so the
                ' session code below reads the same column for every user type. The password is
                ' lower-cased before D.MD5.Encrypt, so its case is ignored.
                Dt = CreateDataTableParam("Select UserName As UserID,UserName,UserType From SkyAdminUser Where UserName=? And UserPwd=?", "Login", UserID, D.MD5.Encrypt(UserPwd.ToLower(), 16))
        End Select
        ' No row means a wrong name, password or user type. An alert script goes into
        ' LiteralScript and no session value is set.
        If Dt.Rows.Count = 0 Then
            LiteralScript.Text = ShowMessage("用户名或密码错误,请重新输入！")
            Exit Sub
        End If

        ' Both tables are read at Rows(0), so Skyadmin and SkyTerm must each hold a row or the
        ' login throws. The sort puts the highest SkyMain first and then the lowest ShowID, so the
        ' default term becomes the session term.
        Dim Admin As DataTable = CreateDataTable("Select * From Skyadmin", "Skyadmin")
        Dim Term As DataTable = CreateDataTable("Select * From SkyTerm Order by SkyMain Desc,ShowID Asc", "SkyTerm")
        Session(SchoolName) = XcIsDBNull(Admin.Rows(0)("SchoolName"))
        Session(SkySpage) = XcIsDBNull(Admin.Rows(0)("SPage"))
        Session(SkyTermIDInfo) = XcIsDBNull(Term.Rows(0)("ID"))
        Session(SkyTermName) = XcIsDBNull(Term.Rows(0)("SkyTerm"))
        Session(SkyUserID) = XcIsDBNull(Dt.Rows(0)("UserID"))
        Session(SkyUserName) = XcIsDBNull(Dt.Rows(0)("UserName"))
        Session(SkyUserType) = UserType
        Session(SkySoftName) = MainTitle
        ' The class is stored only for type 1 and the admin role only for type 3. A value such as
        ' 4 still searches SkyAdminUser but stores no SkyAdminUserType.
        If UserType = 1 Then Session(SkyClassID) = XcIsDBNull(Dt.Rows(0)("SkyClass"))
        If UserType = 3 Then Session(SkyAdminUserType) = XcIsDBNull(Dt.Rows(0)("UserType"))
        ' The redirect runs only after every session value is set.
        Response.Redirect("Index.aspx")
    End Sub

End Class
