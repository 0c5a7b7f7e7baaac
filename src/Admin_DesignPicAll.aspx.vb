' On first load, reads every SkyMainFunc row in FID order and turns each row's FInfo into HTML
' that puts the text above a 595x100 Top.jpg preview from the row's FDir folder. It then binds the
' rows to RadList, using FID as each item's value. Clicking BtnOk sends the selected FID to
' Admin_DesignPicAllUp.aspx as the ID query value.
Imports System.Data.SqlClient
Imports System.Management
Imports SchoolJwSoft

Partial Class Admin_DesignPicAll
    Inherits SchoolJwSoft

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求此方法调用
        '不要使用代码编辑器修改它
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim index As Integer
        ' The list is built only once; on postbacks RadList keeps its items through view state,
        ' which BtnOk_Click relies on to read the selection.
        If Me.Page.IsPostBack = False Then '第一次装载时执行
            BtnOk.Attributes.Add("onclick", "return Jslanvevan();")
            Dim sDs As New DataSet()
            Dim PicPath As String
            Dim ItemText As String
            Dim SqlStr As String
            Dim Jsstr As String = "SkyMainFunc"
            SqlStr = "Select * From " & Jsstr & " Order By FID Asc"
            sDs = CreateDataSet(SqlStr, Jsstr)
            For index = 0 To sDs.Tables(Jsstr).Rows.Count - 1
                ItemText = ""
                PicPath = ""
                ItemText = sDs.Tables(Jsstr).Rows(index).Item("FInfo")
                PicPath = sDs.Tables(Jsstr).Rows(index).Item("FDir")
                ' FDir is used as a folder prefix, so it must end in a slash: "Blue/" gives
                ' "Blue/Images/Top.jpg".
                PicPath = PicPath & "Images/" & "Top.jpg"
                ItemText = ItemText & "<br>" & "<img Src='" & PicPath & "' alt='" & PicPath & "' width=595 height=100>"
                sDs.Tables(Jsstr).Rows(index).Item("FInfo") = ItemText
                sDs.Tables(Jsstr).Rows(index).Item("FDir") = PicPath
            Next
            RadList.DataSource = sDs
            RadList.DataTextField = "Finfo"
            RadList.DataValueField = "FID"
            RadList.DataBind()
            ' Preselecting the first item needs at least one row; an empty table makes
            ' Items.Item(0) throw.
            RadList.Items.Item(0).Selected = True
        End If
    End Sub

    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Dim SelValue As String
        Dim StyleID As String
        SelValue = RadList.Items.Item(RadList.SelectedIndex).Value
        StyleID = SelValue.Trim(" ")
        Response.Redirect("Admin_DesignPicAllUp.aspx?ID=" & StyleID)
    End Sub


End Class
