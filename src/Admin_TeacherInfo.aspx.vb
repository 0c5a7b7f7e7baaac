Imports System.Web.UI.WebControls

''' <summary>
''' Adds and edits teacher records in the SkyTeacher table. On first load it fills the department
''' drop-down from SkyDepartMent and wires the client-side calendar and validation scripts. When the
''' query string carries a numeric ID, it loads that row into the form and stores the row key in
''' TxtAddNum.ToolTip. BtnOk_Click reads that ToolTip back: a key means an UPDATE of that row, and
''' an empty ToolTip means an INSERT. Both branches build SQL text from the form fields, log the
''' outcome with UserOprLog, and pass a message plus Admin_Teacher.aspx to ShowMess.
''' </summary>
Public Class Admin_TeacherInfo
    Inherits SchoolJwSoft

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> _
     Private Sub InitializeComponent()

    End Sub

    '以下占位符声明是 Web 窗体设计器所必需的。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '不要删除或移动下面这行。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Sql2008 runs before anything else on the first request; postbacks skip it.
        If Me.Page.IsPostBack = False Then
            Call Sql2008()
        End If
        If Not Me.Page.IsPostBack Then
            TxtInDate.Attributes.Add("onclick", "ShowCalendar(this.id);")
            TextBox5.Attributes.Add("onclick", "ShowCalendar(this.id);")
            ' The handler returns the result of SkyTeacherreg(), so a false result from that
            ' script stops the browser from posting the form.
            BtnOk.Attributes.Add("onclick", "return SkyTeacherreg()")
            ' The department list must be filled before InitTeacherInfo runs, because that method
            ' selects the teacher's department by matching item values in this list.
            Call SkyInitDepart()
            Dim ID As String = SkyReplaceBad(Request.QueryString("ID"))
            ' An empty ID leaves the form blank and the ToolTip empty, so the button later inserts
            ' a new row.
            If ID <> "" Then
                Call InitTeacherInfo(ID)
                BtnOk.Text = "确认修改"
            End If
        End If
    End Sub

    Private Function InitTeacherInfo(ByVal ID As String)
        Dim SQL As String
        Dim TName As String = "SkyTeacher"
        ' Only numeric IDs go on, so the value concatenated into the WHERE clause is a number.
        If Not IsNumeric(ID) Then Exit Function
        SQL = "Select * from " & TName & " Where ID=" & ID.ToLower
        Dim DTeacherInfo As DataTable = New DataTable
        DTeacherInfo = CreateDataTable(SQL, TName)
        If DTeacherInfo.Rows.Count <> 0 Then
            TxtAddNum.Text = XcIsDBNull(DTeacherInfo.Rows(0)("UserID"))
            ' The row key kept here is what BtnOk_Click later uses to pick UPDATE over INSERT and
            ' to target the row.
            TxtAddNum.ToolTip = ID.ToLower
            ' In edit mode the teacher number and department are locked, so only the other fields
            ' can change.
            TxtAddNum.ReadOnly = True
            DrpSearch.Enabled = False
            TextBox1.Text = XcIsDBNull(DTeacherInfo.Rows(0)("UserPwd"))
            TextBox2.Text = XcIsDBNull(DTeacherInfo.Rows(0)("UserName"))
            Dim DepartID As String = XcIsDBNull(DTeacherInfo.Rows(0)("SkyDepart"))

            ' If no item value equals DepartID, nothing stays selected after this clear.
            DrpSearch.ClearSelection()
            Dim i As Integer
            ' Selects only the first matching item; the Exit For stops the loop there.
            For i = 0 To DrpSearch.Items.Count - 1
                If DrpSearch.Items(i).Value = DepartID Then
                    DrpSearch.Items(i).Selected = True
                    Exit For
                End If
            Next
            TxtXZ.Text = XcIsDBNull(DTeacherInfo.Rows(0)("UserXZ"))
            TxtByxx.Text = XcIsDBNull(DTeacherInfo.Rows(0)("SkyClass"))
            TxtXL.Text = XcIsDBNull(DTeacherInfo.Rows(0)("UserCs"))
            TxtMZ.Text = XcIsDBNull(DTeacherInfo.Rows(0)("UserMZ"))
            TxtInDate.Text = XcIsDBNull(DTeacherInfo.Rows(0)("UserIn"))

            TextBox3.Text = XcIsDBNull(DTeacherInfo.Rows(0)("UserInD"))
            TextBox4.Text = XcIsDBNull(DTeacherInfo.Rows(0)("UserSex"))
            TextBox5.Text = XcIsDBNull(DTeacherInfo.Rows(0)("UserAge"))

            TextBox6.Text = XcIsDBNull(DTeacherInfo.Rows(0)("UserTel"))
            TextBox7.Text = XcIsDBNull(DTeacherInfo.Rows(0)("UserEmail"))
            TextBox8.Text = XcIsDBNull(DTeacherInfo.Rows(0)("WorkDw"))
            TextBox9.Text = XcIsDBNull(DTeacherInfo.Rows(0)("WorkZw"))
            TextBox10.Text = XcIsDBNull(DTeacherInfo.Rows(0)("WorkAddr"))
            TextBox11.Text = XcIsDBNull(DTeacherInfo.Rows(0)("WorkTel"))

            TextBox12.Text = XcIsDBNull(DTeacherInfo.Rows(0)("FamilyAddr"))
            TextBox13.Text = XcIsDBNull(DTeacherInfo.Rows(0)("FamilyTel"))
            TextBox14.Text = XcIsDBNull(DTeacherInfo.Rows(0)("UserZZMM"))
            TextBox15.Text = XcIsDBNull(DTeacherInfo.Rows(0)("UserPic"))
            TextBox16.Text = XcIsDBNull(DTeacherInfo.Rows(0)("WorkPost"))

        End If
    End Function

    Private Sub SkyInitDepart()
        ' TName and SQL are not declared in this method, so this writes to members declared
        ' outside it.
        TName = "SkyDepartMent"
        SQL = "Select * From " & TName & "  Order by ShowID Asc"
        Dim DepartSet As DataSet = New DataSet
        DepartSet = CreateDataSet(SQL, TName)
        ' On an empty department table the list is not cleared or rebuilt, and it keeps whatever
        ' items it already had.
        If DepartSet.Tables(TName).Rows.Count <> 0 Then
            DrpSearch.Items.Clear()
            Dim i As Integer
            ' The placeholder's value "0" is what both the change handler and the save path treat
            ' as "no department chosen".
            Dim NewItem As New ListItem
            NewItem.Text = "请选择院系"
            NewItem.Value = "0"
            DrpSearch.Items.Add(NewItem)
            For i = 0 To DepartSet.Tables(TName).Rows.Count - 1
                NewItem = New ListItem
                NewItem.Text = DepartSet.Tables(TName).Rows(i)("SkyDepart")
                ' Item values come from SkyDID, and this is the value later written to the
                ' teacher's SkyDepart column.
                NewItem.Value = DepartSet.Tables(TName).Rows(i)("SkyDID")
                DrpSearch.Items.Add(NewItem)
            Next
        End If
    End Sub

    Private Sub DrpSearch_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrpSearch.SelectedIndexChanged
        Dim SelectVal As String = DrpSearch.Items(DrpSearch.SelectedIndex).Value.Trim
        ' Choosing a real department seeds the teacher number with that department's SkyDID, for
        ' example "0203". The placeholder "0" leaves the box untouched.
        If SelectVal <> "0" Then
            TxtAddNum.Text = SelectVal
        End If
    End Sub

    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        ' Slots are addressed from 1 and not every index is filled; the numbers mirror the column
        ' mapping used in the SQL below.
        Dim TeacherInfo(20) As String
        TeacherInfo(1) = DrpSearch.Items(DrpSearch.SelectedIndex).Value.Replace("'", "''") '部门编号
        TeacherInfo(2) = TxtByxx.Text.Trim.Replace("'", "''") '班级 毕业学校
        ' Single quotes are doubled so the value can sit inside a quoted SQL literal. Chr(0) is
        ' trimmed from both ends.
        TeacherInfo(3) = TxtAddNum.Text.ToString.Trim(Chr(0)).Replace("'", "''") '学号 教师编号
        ' Anything shorter than 8 characters is rejected, and longer numbers pass. For example,
        ' "1234567" stops here with the message, while "123456789" goes on.
        If TeacherInfo(3).Length < 8 Then
            LiteralScript.Text = ShowMessage("教师编号必须是8位")
            Exit Sub
        End If
        TeacherInfo(6) = TxtXZ.Text.ToString.Trim(Chr(0)).Replace("'", "''") '行政
        TeacherInfo(7) = TxtXL.Text.ToString.Trim(Chr(0)).Replace("'", "''") '学历
        TeacherInfo(8) = TxtMZ.Text.ToString.Trim(Chr(0)).Replace("'", "''") ' 民族
        TeacherInfo(9) = TxtInDate.Text.ToString.Trim(Chr(0)).Replace("'", "''") ' 入学时间
        TeacherInfo(11) = DrpSearch.Items(DrpSearch.SelectedIndex).Text '部门名称
        TeacherInfo(12) = TxtByxx.Text.Trim '班级 毕业学校

        Dim UserInfo(20) As String
        Dim tb As TextBox = New TextBox
        UserInfo(1) = TextBox1.Text.ToString.Replace("'", "''")
        UserInfo(2) = TextBox2.Text.ToString.Replace("'", "''")

        ' A blank password or name falls back to the teacher number, so a new teacher with only a
        ' number gets that number as both.
        If UserInfo(1) = "" Then
            UserInfo(1) = TeacherInfo(3)
        End If
        If UserInfo(2) = "" Then
            UserInfo(2) = TeacherInfo(3)
        End If
        Dim I As Integer
        ' TextBox3 through TextBox16 are found by building their IDs, so UserInfo(I) always comes
        ' from TextBoxI. For example, I = 4 reads TextBox4 into UserInfo(4), which is stored as
        ' UserSex. Quotes are stripped here rather than doubled. An empty field is stored as "未添".
        For I = 3 To 16
            tb = Me.FindControl("TextBox" & I.ToString)
            UserInfo(I) = (tb.Text.ToString.Trim(" ")).Replace("'", "")
            If UserInfo(I) = "" Then UserInfo(I) = "未添"
        Next
        UserInfo(17) = SkyReplaceBad(Request.UserHostAddress.ToString) ' IP

        Dim TName As String = "SkyTeacher"
        Dim SqlInsert As String = ""
        Dim SqlUpdate As String = ""
        Dim WorkResult As String
        Dim SkyInfo As String '输出到页面上的提示信息
        Dim SkyResult As Single
        Dim SkyOK As Integer = 0
        Dim SkyNum As Integer = 0
        Dim TeacherId As String = TeacherInfo(3)
        Dim IDNO As String = Me.TxtAddNum.ToolTip.ToString
        ' A ToolTip that is non-empty but not numeric ends the click with no save and no message.
        If IDNO <> "" AndAlso Not IsNumeric(IDNO) Then Exit Sub
        If IDNO <> "" Then
            SqlUpdate = "Update " & TName & " Set "
            SqlUpdate = SqlUpdate & " SkyDepart='" & TeacherInfo(1) & "'"
            SqlUpdate = SqlUpdate & ",SkyClass='" & TeacherInfo(2) & "'" '班级 毕业院校
            SqlUpdate = SqlUpdate & ",UserID='" & TeacherInfo(3) & "'" '用户编号 学号 教师编号
            SqlUpdate = SqlUpdate & ",UserPwd='" & UserInfo(1) & "'"
            SqlUpdate = SqlUpdate & ",UserName='" & UserInfo(2) & "'"
            SqlUpdate = SqlUpdate & ",UserInd='" & UserInfo(3) & "'"
            SqlUpdate = SqlUpdate & ",UserXZ='" & TeacherInfo(6) & "'" '行政
            SqlUpdate = SqlUpdate & ",UserCS='" & TeacherInfo(7) & "'" '学历
            SqlUpdate = SqlUpdate & ",UserMz='" & TeacherInfo(8) & "'" '民族
            SqlUpdate = SqlUpdate & ",UserIn='" & TeacherInfo(9) & "'" '入学时间
            SqlUpdate = SqlUpdate & ",UserSex='" & UserInfo(4) & "'"
            SqlUpdate = SqlUpdate & ",UserAge='" & UserInfo(5) & "'"
            SqlUpdate = SqlUpdate & ",UserTel='" & UserInfo(6) & "'"
            SqlUpdate = SqlUpdate & ",UserEMail='" & UserInfo(7) & "'"
            SqlUpdate = SqlUpdate & ",WorkDw='" & UserInfo(8) & "'"
            SqlUpdate = SqlUpdate & ",WorkZw='" & UserInfo(9) & "'"
            SqlUpdate = SqlUpdate & ",WorkAddr='" & UserInfo(10) & "'"
            SqlUpdate = SqlUpdate & ",WorkTel='" & UserInfo(11) & "'"
            SqlUpdate = SqlUpdate & ",FamilyAddr='" & UserInfo(12) & "'"
            SqlUpdate = SqlUpdate & ",FamilyTel='" & UserInfo(13) & "'"
            SqlUpdate = SqlUpdate & ",UserZZmm='" & UserInfo(14) & "'"
            SqlUpdate = SqlUpdate & ",UserPic='" & UserInfo(15) & "'"
            SqlUpdate = SqlUpdate & ",WorkPost='" & UserInfo(16) & "'"
            ' IDNO is the row key set by InitTeacherInfo. The update leaves SkyIP unchanged.
            SqlUpdate = SqlUpdate & " Where ID=" & IDNO
            SkyResult = XCSqlOpr(SqlUpdate)
            ' A non-zero result from XCSqlOpr is treated as failure.
            If SkyResult = 0 Then '更新成功返回0
                SkyInfo = "系统提示 修改" & TeacherInfo(3) & "成功"
            Else
                SkyInfo = "系统提示 修改" & TeacherInfo(3) & "失败"
                ' On failure the HTML-encoded statement is written out and the response ends, so
                ' the log call and message below are never reached.
                Response.Write(Server.HtmlEncode(SqlUpdate))
                Response.End()
            End If
        Else '新增入库
            ' The column list and the values below must stay in the same order. That is 24 columns
            ' and 24 values, with SkyIP last taking UserInfo(17), the client address.
            SqlInsert = "Insert Into " & TName & _
           "(SkyDepart,SkyClass,UserID,UserPwd,UserName,UserInd"
            SqlInsert = SqlInsert & ",UserXZ,UserCS,UserMz,UserIn,UserSex,"
            SqlInsert = SqlInsert & "UserAge,UserTel,UserEMail,WorkDw,WorkZw,WorkAddr,WorkTel,FamilyAddr,FamilyTel,UserZZmm,UserPic,WorkPost,SkyIP) " & _
            "Values('" & TeacherInfo(1) & "','" & _
            TeacherInfo(2) & "','" & _
            TeacherId & "','" & _
            UserInfo(1) & "','" & _
            UserInfo(2) & "','" & _
            UserInfo(3) & "','"
            SqlInsert = SqlInsert & TeacherInfo(6) & "','" & _
            TeacherInfo(7) & "','" & _
            TeacherInfo(8) & "','" & _
            TeacherInfo(9) & "','"
            SqlInsert = SqlInsert & UserInfo(4) & "','" & _
            UserInfo(5) & "','" & _
            UserInfo(6) & "','" & _
            UserInfo(7) & "','" & _
            UserInfo(8) & "','" & _
            UserInfo(9) & "','" & _
            UserInfo(10) & "','" & _
            UserInfo(11) & "','"
            SqlInsert = SqlInsert & UserInfo(12) & "','" & _
            UserInfo(13) & "','" & _
            UserInfo(14) & "','" & _
            UserInfo(15) & "','" & _
            UserInfo(16) & "','" & _
            UserInfo(17) & "')"
            SkyResult = XCSqlOpr(SqlInsert)
            If SkyResult = 0 Then '插入成功返回0
                SkyInfo = "系统提示 增加" & TeacherInfo(3) & "成功"
            Else
                SkyInfo = "系统提示 增加" & TeacherInfo(3) & "失败"
                Response.Write(Server.HtmlEncode(SqlInsert))
                Response.End()
            End If
        End If

        ' Both branches reach this point only on success, and each writes one log entry before
        ' showing the message.
        SkyLog = "教师信息编辑"
        Call UserOprLog(SkyLog, SkyInfo)
        LiteralScript.Text = ShowMess(SkyInfo, "Admin_Teacher.aspx")
    End Sub

    'eg:把1转换成001 5 -> 005
    Private Function NumTostr(ByVal I As Integer) As String
        ' Pads a number to four characters by its digit count. For example, 5 gives "0005", 42
        ' gives "0042", and 1234 stays "1234". A string of five or more characters matches no case
        ' and comes back unchanged.
        Dim Mystr As String = I.ToString
        Select Case Mystr.Length
            Case 1 ' 5 -> 005 按照学号位数排序
                Mystr = "000" & Mystr
            Case 2
                Mystr = "00" & Mystr
            Case 3
                Mystr = "0" & Mystr
            Case 4
                Mystr = "" & Mystr
        End Select
        Return Mystr
    End Function

    Protected WithEvents TextBox6 As System.Web.UI.WebControls.TextBox 'UserTel 手机号码
    Protected WithEvents BtnOk As System.Web.UI.WebControls.Button
    Protected WithEvents TxtXL As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtMZ As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Besides the teacher number, this box carries the edited row's ID in its ToolTip between the
    ''' load and the save.
    ''' </summary>
    Protected WithEvents TxtAddNum As System.Web.UI.WebControls.TextBox '添加的帐号  '学号
    Protected WithEvents TxtInDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtByxx As System.Web.UI.WebControls.TextBox '毕业学校
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox 'UserPwd 密码
    Protected WithEvents TextBox2 As System.Web.UI.WebControls.TextBox 'UserName '姓名
    Protected WithEvents DrpSearch As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' The IDs TextBox3 to TextBox16 must stay as they are, because BtnOk_Click finds these boxes
    ''' by building "TextBox" plus the number.
    ''' </summary>
    Protected WithEvents TextBox3 As System.Web.UI.WebControls.TextBox 'UserIND
    Protected WithEvents TextBox4 As System.Web.UI.WebControls.TextBox 'UserSex 性别
    Protected WithEvents TextBox5 As System.Web.UI.WebControls.TextBox 'UserAge 年龄
    Protected WithEvents TxtXZ As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox7 As System.Web.UI.WebControls.TextBox 'UserEmail 邮件
    Protected WithEvents TextBox16 As System.Web.UI.WebControls.TextBox 'WorkPost 邮编
    Protected WithEvents TextBox15 As System.Web.UI.WebControls.TextBox '照片
    Protected WithEvents TextBox8 As System.Web.UI.WebControls.TextBox ' WorkDw 工作单位
    Protected WithEvents LiteralScript As System.Web.UI.WebControls.Literal
    Protected WithEvents TextBox9 As System.Web.UI.WebControls.TextBox 'WorkZW 工作职务
    Protected WithEvents TextBox10 As System.Web.UI.WebControls.TextBox 'WorkAddr 工作地址
    Protected WithEvents TextBox14 As System.Web.UI.WebControls.TextBox ' 政治面貌
    Protected WithEvents TextBox13 As System.Web.UI.WebControls.TextBox '家庭电话
    Protected WithEvents TextBox12 As System.Web.UI.WebControls.TextBox '家庭地址
    Protected WithEvents TextBox11 As System.Web.UI.WebControls.TextBox '单位电话
End Class
