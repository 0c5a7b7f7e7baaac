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

    ''' <summary>
    ''' On first load this page shows one style row's description and its top banner picture, and
    ''' the upload button saves a posted image over that banner file. InitPic is used by both paths:
    ''' it fills the literals and returns the banner's virtual path, or "" when the ID matches no
    ''' row, which the upload handler treats as no style chosen.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Me.Page.IsPostBack = False Then '第一次装载时执行
            InitPic()
        End If
    End Sub

    ' The style row ?ID= (SkyMainFunc.FID): its name, and its picture <FDir>Images/Top.jpg.
    Private Function InitPic() As String
        Dim Jsstr As String = "SkyMainFunc"
        Dim Dt As DataTable = CreateDataTableParam("Select * From " & Jsstr & " Where FID=?", Jsstr, Request.QueryString("ID"))
        If Dt.Rows.Count = 0 Then Return ""
        Literalinfo.Text = XcIsDBNull(Dt.Rows(0).Item("FInfo"))
        ' No separator is added, so FDir "Skin/Blue/" gives "Skin/Blue/Images/Top.jpg".
        TxtPSave.Text = XcIsDBNull(Dt.Rows(0).Item("FDir")) & "Images/" & "Top.jpg"
        LiteralImg.Text = "<img Src='" & TxtPSave.Text & "' alt='" & TxtPSave.Text & "' width=595 height=100>"
        Return TxtPSave.Text
    End Function

    Private Sub BtnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUp.Click
        ' The target path is rebuilt from the database on each click rather than taken from
        ' TxtPSave's posted text.
        Dim PicPath As String = InitPic()
        ' Nothing is written unless a row exists and a non-empty file was posted.
        If PicPath = "" OrElse m_file.PostedFile Is Nothing OrElse m_file.PostedFile.ContentLength = 0 Then
            SkyLog = "请选择风格并选择要上传的图片!"
            LiteralScript.Text = ShowMessage(SkyLog)
            Exit Sub
        End If
        Try
            ' Saving over the existing Top.jpg means the preview URL stays the same.
            m_file.PostedFile.SaveAs(Server.MapPath(PicPath))
            SkyLog = "上传风格图片成功!"
        Catch ex As Exception
            ' Exception details are discarded; only a generic failure message is shown.
            SkyLog = "上传风格图片失败!"
        End Try
        LiteralScript.Text = ShowMessage(SkyLog)
    End Sub

End Class
