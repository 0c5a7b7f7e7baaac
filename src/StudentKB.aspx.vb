''' <summary>
''' Shows the class timetable on the first request. After Sql2008 and JwcLogin, ShowKB reads the
''' school, term and class from session and hands them to TsCourseControl1. It then calls
''' GetClassCouser with the term and class IDs.
''' </summary>
Public Class StudentKB
    Inherits SchoolJwSoft

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents LiteralScript As System.Web.UI.WebControls.Literal
    Protected TsCourseControl1 As TsCourseControl

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '请将用户代码置入下面所提供的方法内以初始化页面
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Page.IsPostBack = False Then Sql2008()

        If Page.IsPostBack = False Then
            JwcLogin()
            ShowKB()
        End If
    End Sub

    Private Sub ShowKB()
        Dim TsName As String
        Dim TsNameInfo As String
        Dim TermIDInfo As String
        Dim TermName As String
        Dim TermNameInfo As String
        Dim SchoolName As String
        Dim Mdid As String
        SchoolName = Session(Me.SchoolName) + "课程表"
        TermName = "开课学期"
        TermNameInfo = Session(SkyTermName)
        TermIDInfo = Session(SkyTermIDInfo)
        TsName = "开课班级"
        TsNameInfo = Session(SkyClassID)
        ' The class ID from session serves both as the displayed class label and as the key passed
        ' to GetClassCouser.
        Mdid = Session(SkyClassID)
        ' A term or class ID of "0" means nothing is chosen, so a message replaces the timetable.
        ' The control is filled only when both differ from "0".
        If TermIDInfo = "0" Or Mdid = "0" Then
            Me.LiteralScript.Text = ShowMessage("请选择学期和班级，才能显示相应课程表！")
        Else
            Me.TsCourseControl1.SchoolName = SchoolName
            Me.TsCourseControl1.TermName = TermName
            Me.TsCourseControl1.TermNameInfo = TermNameInfo
            Me.TsCourseControl1.TsName = TsName
            Me.TsCourseControl1.TsNameInfo = TsNameInfo
            Me.TsCourseControl1.GetClassCouser(TermIDInfo, Mdid)
        End If
    End Sub

End Class
