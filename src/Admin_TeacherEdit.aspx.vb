Imports System.Web.UI
Imports System.Web.UI.WebControls
''' <summary>
''' Serves a page where a logged-in teacher views and edits their own record in the SkyTeacher
''' table, or creates one when no row matches the session's user ID. On first load, Page_Load checks
''' the login and fills the department list through SkyInitDepart. InitTeacherInfo then copies the
''' stored row into the form, so the list must exist before a department can be selected. The row's
''' ID is kept in TxtAddNum.ToolTip across postbacks, and BtnOk_Click reads it back to choose
''' between an UPDATE of that row and an INSERT. Form values are gathered into two string arrays
''' whose slots are then spliced into the SQL text.
''' </summary>
Public Class TeacherInfoM
    Inherits SchoolJwSoft

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents DrpSearch As System.Web.UI.WebControls.DropDownList
    Protected WithEvents TxtAddNum As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtXZ As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtXL As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtMZ As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtInDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents BtnOk As System.Web.UI.WebControls.Button
    Protected WithEvents LiteralScript As System.Web.UI.WebControls.Literal
    Protected WithEvents TxtByxx As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox4 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox5 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox6 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox7 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox8 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox9 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox10 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox11 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox12 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox13 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox14 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox15 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox16 As System.Web.UI.WebControls.TextBox

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '不要对其进行修改！将代码放置在上面设计器生成的 Web 窗体中。
        '此处放置用于初始化页的用户代码
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Sql2008 runs only on the first request, while JwcLogin runs on every request, so a save
        ' postback also passes through it.
        If Me.Page.IsPostBack = False Then
            Sql2008()
        End If
        If Me.Page.IsPostBack Then JwcLogin() '回发时同样验证登录
        If Me.Page.IsPostBack = False Then
            JwcLogin()
            ' A session user type of 3 is turned away here with a message pointing to
            ' AdminIndex.aspx, and Response.End stops the rest of the page from running.
            If Session(SkyUserType) = 3 Then
                Response.Write(ShowMess("对不起，该界面是为登陆后台的教师修改信息使用，管理员可以在教师管理处修改教师信息！", "AdminIndex.aspx"))
                Response.End()
            End If
            ' Both date boxes open a calendar picker on click, and the save button only posts back
            ' if SkyTeacherreg() returns true.
            TxtInDate.Attributes.Add("onclick", "ShowCalendar(this.id);")
            TextBox5.Attributes.Add("onclick", "ShowCalendar(this.id);")
            BtnOk.Attributes.Add("onclick", "return SkyTeacherreg()")
            ' The department list is built before InitTeacherInfo, which selects an entry in it by
            ' value.
            SkyInitDepart()
            Dim Addnum$ = Session.Item(SkyUserID)
            ' An empty session user ID skips loading and leaves a blank form whose ToolTip stays
            ' empty, so saving takes the insert path.
            If Addnum <> "" Then
                InitTeacherInfo(Addnum)
                BtnOk.Text = "确认修改"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the teacher whose UserID equals the lowercased ID. With no match it returns early and
    ''' the form stays in insert mode.
    ''' </summary>
    Private Function InitTeacherInfo(ByVal ID As String)
        Dim TName$ = "SkyTeacher"
        Dim SQL$ = "Select * from " & TName & " Where UserID='" & SqlStr(ID.ToLower) & "'"
        Dim TeacherInfos As DataTable = New DataTable()
        TeacherInfos = CreateDataTable(SQL, TName)
        If TeacherInfos.Rows.Count = 0 Then
            Exit Function
        End If
        TxtAddNum.Text = XcIsDBNull(TeacherInfos.Rows(0).Item("UserID"))
        ' The database ID goes into the ToolTip, which BtnOk_Click reads to decide between update
        ' and insert. The number box and department list are then locked, so the loaded record's
        ' number and department cannot be changed from this form.
        TxtAddNum.ToolTip = XcIsDBNull(TeacherInfos.Rows(0).Item("ID"))
        TxtAddNum.ReadOnly = True
        DrpSearch.Enabled = False
        TextBox1.Text = XcIsDBNull(TeacherInfos.Rows(0).Item("UserPwd")) '密码
        TextBox2.Text = XcIsDBNull(TeacherInfos.Rows(0).Item("UserName")) '姓名
        Dim skydepart$ = XcIsDBNull(TeacherInfos.Rows(0).Item("SkyDepart")) '所在院系
        ' Selects the first item whose value equals the stored SkyDepart. If none matches, nothing
        ' is explicitly selected and the drop-down shows its first entry.
        DrpSearch.ClearSelection()
        Dim i As Integer
        For i = 0 To DrpSearch.Items.Count - 1
            If DrpSearch.Items(i).Value = skydepart Then
                DrpSearch.Items(i).Selected = True
                Exit For
            End If
        Next
        TxtXZ.Text = XcIsDBNull(TeacherInfos.Rows(0).Item("UserXZ")) '行政级别
        TxtByxx.Text = XcIsDBNull(TeacherInfos.Rows(0).Item("SkyClass")) '毕业院校

        TxtXL.Text = XcIsDBNull(TeacherInfos.Rows(0).Item("UserCs")) '学历
        TxtMZ.Text = XcIsDBNull(TeacherInfos.Rows(0).Item("UserMZ")) '民族
        TxtInDate.Text = XcIsDBNull(TeacherInfos.Rows(0).Item("UserIn")) '进入学校的时间


        TextBox3.Text = XcIsDBNull(TeacherInfos.Rows(0).Item("UserInD")) '身份证
        TextBox4.Text = XcIsDBNull(TeacherInfos.Rows(0).Item("UserSex")) '性别
        TextBox5.Text = XcIsDBNull(TeacherInfos.Rows(0).Item("UserAge")) '出生日期
        TextBox6.Text = XcIsDBNull(TeacherInfos.Rows(0).Item("UserTel")) '联系电话
        TextBox7.Text = XcIsDBNull(TeacherInfos.Rows(0).Item("UserEmail")) 'Email
        TextBox8.Text = XcIsDBNull(TeacherInfos.Rows(0).Item("WorkDw")) '工作单位
        TextBox9.Text = XcIsDBNull(TeacherInfos.Rows(0).Item("WorkZw")) '单位职务
        TextBox10.Text = XcIsDBNull(TeacherInfos.Rows(0).Item("WorkAddr")) '单位地址
        TextBox11.Text = XcIsDBNull(TeacherInfos.Rows(0).Item("WorkTel")) '单位电话
        TextBox12.Text = XcIsDBNull(TeacherInfos.Rows(0).Item("FamilyAddr")) '家庭地址
        TextBox13.Text = XcIsDBNull(TeacherInfos.Rows(0).Item("FamilyTel")) '家庭电话
        TextBox14.Text = XcIsDBNull(TeacherInfos.Rows(0).Item("UserZZMM")) '政治面貌
        TextBox15.Text = XcIsDBNull(TeacherInfos.Rows(0).Item("UserPic")) '照片地址
        TextBox16.Text = XcIsDBNull(TeacherInfos.Rows(0).Item("WorkPost")) '就聘单位
    End Function
    '加载院系班级
    Private Sub SkyInitDepart()
        ' TName and SQL are not declared locally, so this assigns class-level members of those
        ' names.
        TName = "SkyDepartMent"
        SQL = "Select * From " & TName & "  Order by ShowID Asc"
        Dim SkyDataSet As DataSet = New DataSet()
        SkyDataSet = CreateDataSet(SQL, TName)
        ' With no department rows, the list is neither cleared nor rebuilt. Otherwise entry "0" is
        ' a placeholder, and each real entry shows SkyDepart and carries SkyDID as its value, in
        ' ShowID order.
        If SkyDataSet.Tables(TName).Rows.Count <> 0 Then
            Dim i As Integer, Item As ListItem
            DrpSearch.Items.Clear()
            Item = New ListItem()
            Item.Text = "请选择院系"
            Item.Value = "0"
            DrpSearch.Items.Add(Item)
            For i = 0 To SkyDataSet.Tables(TName).Rows.Count - 1
                Item = New ListItem()
                Item.Text = SkyDataSet.Tables(TName).Rows(i).Item("SkyDepart")
                Item.Value = SkyDataSet.Tables(TName).Rows(i).Item("SkyDID")
                DrpSearch.Items.Add(Item)
            Next
        End If
    End Sub
    '院系
    Private Sub DrpSearch_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrpSearch.SelectedIndexChanged
        Dim ZName, DepartID As String
        ' Picking a real department overwrites the teacher number box with that department's ID.
        ' Picking the placeholder "0" leaves the box as it is.
        DepartID = DrpSearch.Items(DrpSearch.SelectedIndex).Value.Trim
        If DepartID <> "0" Then
            TxtAddNum.Text = DepartID
        End If
    End Sub
    '保存教师信息
    Private Sub BtnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Dim oneteacher As String()
        Dim twoteacher As String()
        '取页面的第一部分信息值
        ReDim oneteacher(20)
        ' Slot 1 takes the selected department value, which is "0" while the placeholder is still
        ' selected.
        oneteacher(1) = DrpSearch.Items(DrpSearch.SelectedIndex).Value '院系
        oneteacher(2) = TxtByxx.Text.Trim '随便输入的
        ' Trim(Chr(0)) strips only NUL characters, not spaces. The length check rejects anything
        ' under 8 characters: "1234567" stops here with a message, while "12345678" or longer
        ' passes.
        oneteacher(3) = TxtAddNum.Text.ToString.Trim(Chr(0))
        If oneteacher(3).Length < 8 Then
            LiteralScript.Text = ShowMessage("教师编号必须是8位")
            Exit Sub
        End If


        oneteacher(6) = TxtXZ.Text.ToString.Trim(Chr(0))
        oneteacher(7) = TxtXL.Text.ToString.Trim(Chr(0))
        oneteacher(8) = TxtMZ.Text.ToString.Trim(Chr(0))
        oneteacher(9) = TxtInDate.Text.ToString.Trim(Chr(0))

        oneteacher(11) = DrpSearch.Items(DrpSearch.SelectedIndex).Text
        oneteacher(12) = TxtByxx.Text.Trim
        '取页面的第二部分信息值
        twoteacher = New String(20) {}
        Dim textbox As New WebControls.TextBox()
        Dim i%
        twoteacher(1) = TextBox1.Text.ToString '密码
        twoteacher(2) = TextBox2.Text.ToString '姓名
        ' An empty password or name falls back to the teacher number. For example, number
        ' "10010001" with a blank password and name saves "10010001" in both columns.
        If twoteacher(1) = "" Then twoteacher(1) = oneteacher(3)
        If twoteacher(2) = "" Then twoteacher(2) = oneteacher(3)
        ' TextBox3 to TextBox16 are looked up by name, so array slots 3–16 match the control
        ' numbers. Each value is trimmed of spaces, has single quotes removed, and becomes "未添" if
        ' blank. If one of these controls is renamed, FindControl returns Nothing and the .Text
        ' access throws.
        For i = 3 To 16
            textbox = CType(Me.FindControl("TextBox" & i.ToString), System.Web.UI.WebControls.TextBox)
            twoteacher(i) = textbox.Text.Trim(" "c).Replace("'", "")
            If twoteacher(i) = "" Then twoteacher(i) = "未添"
        Next i
        ' Slot 17 holds the client address, and only the INSERT branch writes it, to the SkyIP
        ' column.
        twoteacher(17) = SkyReplaceBad(Request.UserHostAddress.ToString)

        Dim teacherTable$ = "SkyTeacher", oldteacherID$ = oneteacher(3), dbopr$ = "", outstr$ = "", result$, jgnum!, stypage%, pagecount%, recordcount%
        Dim ID$ = TxtAddNum.ToolTip.ToString, skyid As Integer = 0
        ' A non-empty ToolTip means an existing row was loaded, so that row is updated; otherwise
        ' a new row is inserted. Long.Parse throws if the ToolTip is not numeric, and the WHERE
        ' clause uses that number unquoted.
        If ID <> "" Then
            dbopr = "Update " & teacherTable & " Set "
            dbopr = dbopr & " SkyDepart='" & SqlStr(oneteacher(1)) & "'"
            dbopr = dbopr & ",SkyClass='" & SqlStr(oneteacher(2)) & "'"
            dbopr = dbopr & ",UserID='" & SqlStr(oneteacher(3)) & "'"
            dbopr = dbopr & ",UserPwd='" & SqlStr(twoteacher(1)) & "'"
            dbopr = dbopr & ",UserName='" & SqlStr(twoteacher(2)) & "'"
            ' Values from twoteacher(3) onward are inserted without SqlStr and depend on the quote
            ' removal done in the loop above.
            dbopr = dbopr & ",UserInd='" & twoteacher(3) & "'"
            dbopr = dbopr & ",UserXZ='" & SqlStr(oneteacher(6)) & "'"
            dbopr = dbopr & ",UserCS='" & SqlStr(oneteacher(7)) & "'"
            dbopr = dbopr & ",UserMz='" & SqlStr(oneteacher(8)) & "'"
            dbopr = dbopr & ",UserIn='" & SqlStr(oneteacher(9)) & "'"
            dbopr = dbopr & ",UserSex='" & twoteacher(4) & "'"
            dbopr = dbopr & ",UserAge='" & twoteacher(5) & "'"
            dbopr = dbopr & ",UserTel='" & twoteacher(6) & "'"
            dbopr = dbopr & ",UserEMail='" & twoteacher(7) & "'"
            dbopr = dbopr & ",WorkDw='" & twoteacher(8) & "'"
            dbopr = dbopr & ",WorkZw='" & twoteacher(9) & "'"
            dbopr = dbopr & ",WorkAddr='" & twoteacher(10) & "'"
            dbopr = dbopr & ",WorkTel='" & twoteacher(11) & "'"
            dbopr = dbopr & ",FamilyAddr='" & twoteacher(12) & "'"
            dbopr = dbopr & ",FamilyTel='" & twoteacher(13) & "'"
            dbopr = dbopr & ",UserZZmm='" & twoteacher(14) & "'"
            dbopr = dbopr & ",UserPic='" & twoteacher(15) & "'"
            dbopr = dbopr & ",WorkPost='" & twoteacher(16) & "'"
            dbopr = dbopr & " Where ID=" & Long.Parse(ID).ToString()
            ' A return value of 0 is treated as success. Any other value writes the HTML-encoded
            ' statement to the response and ends it, so neither the log entry nor the redirect
            ' happens.
            jgnum = XCSqlOpr(dbopr)
            If jgnum = 0 Then
                result = "系统提示 修改" & oneteacher(3) & "成功"
            Else
                result = "系统提示 修改" & oneteacher(3) & "失败"
                Response.Write(Server.HtmlEncode(dbopr))
                Response.End()
            End If
        Else '增加教师信息
            ' Columns and values are listed in the same order, so a new field must be added at
            ' matching positions in both lists. UserID comes from oldteacherID, which equals
            ' oneteacher(3).
            dbopr = "Insert Into " & teacherTable & "(SkyDepart,SkyClass,UserID,UserPwd,UserName,UserInd"
            dbopr = dbopr & ",UserXZ,UserCS,UserMz,UserIn,UserSex,"
            dbopr = dbopr & "UserAge,UserTel,UserEMail,WorkDw,WorkZw,WorkAddr,WorkTel,FamilyAddr,FamilyTel,UserZZmm,UserPic,WorkPost,SkyIP) Values('"
            dbopr = dbopr & SqlStr(oneteacher(1)) & "','" & SqlStr(oneteacher(2)) & "','" & SqlStr(oldteacherID) & "','" & SqlStr(twoteacher(1)) & "','" & SqlStr(twoteacher(2)) & "','" & twoteacher(3) & "'"
            dbopr = dbopr & ",'" & SqlStr(oneteacher(6)) & "','" & SqlStr(oneteacher(7)) & "','" & SqlStr(oneteacher(8)) & "','" & SqlStr(oneteacher(9)) & "'"
            dbopr = dbopr & ",'" & twoteacher(4) & "','" & twoteacher(5) & "','" & twoteacher(6) & "','" & twoteacher(7) & "','" & twoteacher(8) & "','" & twoteacher(9) & "','" & twoteacher(10) & "','" & twoteacher(11) & "'"
            dbopr = dbopr & ",'" & twoteacher(12) & "','" & twoteacher(13) & "','" & twoteacher(14) & "','" & twoteacher(15) & "','" & twoteacher(16) & "','" & twoteacher(17) & "')"
            jgnum = XCSqlOpr(dbopr)
            If jgnum = 0 Then
                result = "系统提示 增加" & oneteacher(3) & "成功"
            Else
                result = "系统提示 增加" & oneteacher(3) & "失败"
                Response.Write(Server.HtmlEncode(dbopr))
                Response.End()
            End If
        End If
        ' Reached only on success, because failure ends the response above. The outcome is logged,
        ' and then a message script sends the browser to Admin_Teacher.aspx.
        UserOprLog("教师信息修改", "info=" & result.ToString)
        LiteralScript.Text = ShowMess(result, "Admin_Teacher.aspx")
    End Sub
    '将编号转化为4位
    Private Function NumTostr(ByVal I As Integer) As String
        Dim Newstr$ = I.ToString
        Select Case Newstr.Length
            Case 1
                Newstr = "000" & Newstr
            Case 2
                Newstr = "00" & Newstr
            Case 3
                Newstr = "0" & Newstr
            Case 4
                Newstr = "" & Newstr
        End Select
        Return Newstr
    End Function
    '转义SQL字符串中的单引号
    Private Function SqlStr(ByVal Value As String) As String
        If Value Is Nothing Then Return Value
        Return Value.Replace("'", "''")
    End Function

End Class
