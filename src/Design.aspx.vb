Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient

''' <summary>
''' Loads and saves the site's single settings record for the admin area. On the first request it
''' binds the module list from SkyMainFunc to the checkbox list, then fills the text boxes and radio
''' buttons from the first SkyAdmin row by ID. The SHave column holds a pipe-separated flag string
''' whose positions line up with the checkboxes in FID order. BtnOk_Click rebuilds that string and
''' the other fields into one Update, and on success copies every column of the re-read row into
''' Application state and refreshes two Session entries.
''' </summary>
Public Class Admin_Design
    Inherits SchoolJwSoft

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents RadYes As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadNo As System.Web.UI.WebControls.RadioButton
    Protected WithEvents BtnOk As System.Web.UI.WebControls.Button
    Protected WithEvents TxtSName As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtUserName As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtUserPwd As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtPage As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtEMail As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtEMailPwd As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtEMailSmtp As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtJSzhichi As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtBanquan As System.Web.UI.WebControls.TextBox
    Protected WithEvents ChkSelect As System.Web.UI.WebControls.CheckBoxList
    Protected WithEvents TxtTel As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtLic As System.Web.UI.WebControls.TextBox
    Protected WithEvents LiteralScript As System.Web.UI.WebControls.Literal
    Protected WithEvents txtstudent As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtteacher As System.Web.UI.WebControls.TextBox

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        ' CODEGEN: This method call is required by the Web Form Designer
        ' Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' On the first request Sql2008, JwcLogin and MustAdminGL run in that order; on a postback
        ' only MustAdminGL runs, and it runs here in Page_Load, before BtnOk_Click handles the
        ' click.
        If Not Page.IsPostBack Then Sql2008()
        If Page.IsPostBack Then MustAdminGL() '回发时同样验证后台管理权限
        If Not Page.IsPostBack Then
            JwcLogin()
            MustAdminGL()
            ' The button submits only if the client-side Jslanvevan function does not return
            ' false.
            BtnOk.Attributes.Add("onclick", "return Jslanvevan();")
            '在列表中加入模块内容
            Dim dsMain As New DataSet
            Dim SQLSTR As String
            Dim SqlTbname As String = "SkyMainFunc"
            ' Ordering by FID fixes each module's checkbox position, and that position is the
            ' index used into the SHave flag string both when reading and when saving.
            SQLSTR = "Select * From " & SqlTbname & " Order By FID Asc"
            dsMain = CreateDataSet(SQLSTR, SqlTbname)
            ChkSelect.DataSource = dsMain
            ChkSelect.DataTextField = "Finfo"
            ChkSelect.DataValueField = "FID"
            ChkSelect.DataBind()

            SqlTbname = "SkyAdmin"
            SQLSTR = "Select top 1 * From " & SqlTbname & " Order By ID Asc"
            dsMain = CreateDataSet(SQLSTR, SqlTbname)
            ' With no SkyAdmin row the fields stay empty and the flag loop below is skipped.
            If dsMain.Tables(SqlTbname).Rows.Count = 0 Then Exit Sub
            TxtSName.Text = XcIsDBNull(dsMain.Tables(SqlTbname).Rows(0).Item("SchoolName"))
            TxtUserName.Text = XcIsDBNull(dsMain.Tables(SqlTbname).Rows(0).Item("UserName"))
            TxtUserPwd.Text = XcIsDBNull(dsMain.Tables(SqlTbname).Rows(0).Item("UserPwd"))
            TxtPage.Text = XcIsDBNull(dsMain.Tables(SqlTbname).Rows(0).Item("SPage"))
            TxtTel.Text = XcIsDBNull(dsMain.Tables(SqlTbname).Rows(0).Item("Stel"))
            TxtEMail.Text = XcIsDBNull(dsMain.Tables(SqlTbname).Rows(0).Item("Semail"))
            TxtEMailPwd.Text = XcIsDBNull(dsMain.Tables(SqlTbname).Rows(0).Item("SPwd"))
            TxtEMailSmtp.Text = XcIsDBNull(dsMain.Tables(SqlTbname).Rows(0).Item("SSmtp"))

            TxtJSzhichi.Text = XcIsDBNull(dsMain.Tables(SqlTbname).Rows(0).Item("Sjishu"))
            TxtBanquan.Text = XcIsDBNull(dsMain.Tables(SqlTbname).Rows(0).Item("SBanquan"))
            txtstudent.Text = XcIsDBNull(dsMain.Tables(SqlTbname).Rows(0).Item("Sgstudent"))
            txtteacher.Text = XcIsDBNull(dsMain.Tables(SqlTbname).Rows(0).Item("Sgteacher"))
            TxtLic.Text = XcIsDBNull(dsMain.Tables(SqlTbname).Rows(0).Item("SLic"))
            Dim myRegVal As String
            myRegVal = XcIsDBNull(dsMain.Tables(SqlTbname).Rows(0).Item("Sreg"))
            ' Only the exact value "0" selects RadNo; anything else, including an empty value,
            ' selects RadYes.
            If myRegVal = "0" Then
                RadNo.Checked = True
                RadYes.Checked = False
            Else
                RadNo.Checked = False
                RadYes.Checked = True
            End If

            myRegVal = XcIsDBNull(dsMain.Tables(SqlTbname).Rows(0).Item("SHave"))
            Dim myCheckbox() As String
            ' Example: SHave "1|0" with three modules selects item 0, clears item 1, and clears
            ' item 2 because it lies past UBound; an empty SHave splits into one "" element, which
            ' is not "0", so item 0 ends up selected.
            myCheckbox = myRegVal.Split(CChar("|"))
            For i As Integer = 0 To ChkSelect.Items.Count - 1
                If i > UBound(myCheckbox) OrElse myCheckbox(i) = "0" Then '新加的模块还没有标志, 按不选
                    ChkSelect.Items(i).Selected = False
                Else
                    ChkSelect.Items(i).Selected = True
                End If
            Next
            dsMain.Dispose()
        End If
    End Sub

    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Dim SqlStr As String
        ' Slots 1 to 15 hold the values in the order the Update writes them.
        Dim SName(20) As String
        SName(1) = TxtUserName.Text.ToString
        SName(2) = TxtUserPwd.Text.ToString
        SName(3) = TxtSName.Text.ToString
        SName(4) = TxtPage.Text.ToString
        If RadYes.Checked = True Then SName(5) = "1" Else SName(5) = "0" '是否开放报名
        SName(6) = TxtTel.Text.ToString
        SName(7) = TxtEMail.Text.ToString
        SName(8) = TxtEMailPwd.Text.ToString
        SName(9) = TxtEMailSmtp.Text.ToString
        SName(10) = TxtJSzhichi.Text.ToString
        SName(11) = TxtBanquan.Text.ToString
        Dim i, j As Integer
        Dim SkyKey As String = ""
        Dim SqlTbname As String
        ' Example: three modules with the middle one unchecked give "1|0|1|", and the Trim below
        ' leaves "1|0|1", the same format Page_Load splits.
        For i = 0 To ChkSelect.Items.Count - 1
            If ChkSelect.Items(i).Selected = True Then
                SkyKey += "1|"
            Else
                SkyKey += "0|"
            End If
        Next
        SName(12) = SkyKey.Trim(CChar("|"))
        SName(13) = TxtLic.Text.ToString
        SName(14) = txtstudent.Text.ToString
        SName(15) = txtteacher.Text.ToString
        For i = 1 To 15
            ' All fifteen values lose single quotes and have "<%" turned into "&lt%" before being
            ' placed into the SQL text.
            SName(i) = SName(i).Replace("'", "").Replace("<%", "&lt%")
        Next
        ' SPage, Sgstudent and Sgteacher are written unquoted, so each must pass IsNumeric;
        ' otherwise the failure message is shown and logged and nothing is updated.
        If Not (IsNumeric(SName(4)) And IsNumeric(SName(14)) And IsNumeric(SName(15))) Then
            SkyLog = "修改过程中出现问题,修改失败!"
            LiteralScript.Text = ShowMessage(SkyLog)
            UserOprLog(SkyLog)
            Exit Sub
        End If
        SqlTbname = "SkyAdmin"
        ' The Update has no Where clause, so it sets these columns on every SkyAdmin row, while
        ' the page reads back only the first row by ID.
        SqlStr = "Update " & SqlTbname & " Set "
        SqlStr += "UserName='" & SName(1) & "'"
        SqlStr += ",UserPwd='" & SName(2) & "'"
        SqlStr += ",SchoolName='" & SName(3) & "'"
        SqlStr += ",SPage=" & SName(4) & ""
        ' Sreg is always "1" or "0", taken from the radio buttons above.
        SqlStr += ",Sreg=" & SName(5) & ""
        SqlStr += ",Stel='" & SName(6) & "'"
        SqlStr += ",SEmail='" & SName(7) & "'"
        SqlStr += ",Spwd='" & SName(8) & "'"
        SqlStr += ",SSmtp='" & SName(9) & "'"
        SqlStr += ",SJIshu='" & SName(10) & "'"
        SqlStr += ",SBanquan='" & SName(11) & "'"
        SqlStr += ",SHave='" & SName(12) & "'"
        SqlStr += ",SLic='" & SName(13) & "'"
        SqlStr += ",Sgstudent=" & SName(14) & "" + ",Sgteacher=" & SName(15) & ""
        ' A return value of 0 from XCSqlOpr is taken as success.
        i = XCSqlOpr(SqlStr)
        If i = 0 Then
            Dim mySQLSTR As String
            Dim mydataset As New DataSet
            Dim myColName, myColValue As String
            SqlTbname = "SkyAdmin"
            ' Re-reading after the update puts the stored values, not the form text, into
            ' Application state; Rows(0) is read without a row-count check.
            mySQLSTR = "Select top 1 * From " & SqlTbname & " Order By ID Asc"
            mydataset = CreateDataSet(mySQLSTR, SqlTbname)
            For j = 0 To mydataset.Tables(SqlTbname).Columns.Count - 1
                myColName = mydataset.Tables(SqlTbname).Columns(j).ToString
                myColValue = mydataset.Tables(SqlTbname).Rows(0).Item(j).ToString
                ' Each column name becomes an Application key, so the new values are visible to
                ' every session.
                Application(myColName) = myColValue
            Next
            ' The Session keys are the values of SkySpage and SchoolName, not those literal names.
            Session(SkySpage) = SName(4)  '学校网址
            Session(SchoolName) = SName(3)
            SkyLog = "修改系统设置成功!"
            LiteralScript.Text = ShowMessage(SkyLog)
        Else
            SkyLog = "修改过程中出现问题,修改失败!"
            LiteralScript.Text = ShowMessage(SkyLog)
        End If
        ' Both the success and failure outcomes are logged.
        UserOprLog(SkyLog)
    End Sub
End Class
