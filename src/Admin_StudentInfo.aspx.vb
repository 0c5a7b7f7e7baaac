Imports System.Web.UI.WebControls
''' <summary>
''' Adds or edits one student row in the SkyStudent table. On the first load the page fills the
''' department list, and when the query string has an ID it loads that row into the form and
''' relabels the button for editing. Picking a department rebuilds the class list through InitClass.
''' Picking a class seeds the student number. The row's ID is kept in TxtAddNum's ToolTip across
''' postbacks, and BtnOk_Click uses it to choose between an UPDATE by ID and an INSERT, then logs
''' the outcome and shows it with a link back to Admin_Student.aspx.
''' </summary>
Public Class Admin_StudentInfo
    Inherits SchoolJwSoft

    Protected WithEvents TxtAddNum As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtXZ As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtXL As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtMZ As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtInDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents BtnOk As Global.System.Web.UI.WebControls.Button
    Protected WithEvents LiteralScript As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents TxtByxx As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' TextBox1 to TextBox16 are tied to columns only by position: InitStudentInfo fills them from
    ''' named columns, and BtnOk_Click reads TextBox3 to TextBox16 back by building their IDs from a
    ''' loop counter.
    ''' </summary>
    Protected WithEvents TextBox1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox6 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox7 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox8 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox9 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox10 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox11 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox12 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox13 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox14 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox15 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox16 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DrpSearch As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents DrpBj As Global.System.Web.UI.WebControls.DropDownList

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: 该方法调用是 Web 窗体设计器所必需的
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub

#End Region

#Region "参数定义"


#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        '使用当前的连接方式
        If Not Page.IsPostBack Then
            Sql2008()
        End If
        ' Login is checked here on postbacks and in the block below on first load, so JwcLogin
        ' runs on every request, while Sql2008 runs only on first load.
        If Page.IsPostBack Then JwcLogin() '回发时同样验证登录
        If Not Page.IsPostBack Then
            JwcLogin()

            '------------------------------------初始化日期控件----------

            TxtInDate.Attributes.Add("onclick", "ShowCalendar(this.id);")
            ' TextBox5 gets the same ShowCalendar popup as the entry-date box; InitStudentInfo
            ' fills it from the UserAge column.
            TextBox5.Attributes.Add("onclick", "ShowCalendar(this.id);")
            '------------------------------------初始化验证控件----------

            BtnOk.Attributes.Add("onclick", "return SkyTeacherregs()")
            ' The department items must exist before InitStudentInfo runs, because the loaded
            ' row's SkyDepart is matched against their values.
            Call SkyInitDepart()
            Dim SkyID As String
            SkyID = SkyReplaceBad(Request.QueryString("ID"))
            ' An empty ID means adding a new student, so the form stays blank and the button keeps
            ' its adding caption.
            If SkyID <> "" Then
                Call InitStudentInfo(SkyID)
                BtnOk.Text = "确认修改"
            End If
        End If
    End Sub
    ''' <summary>
    ''' A non-numeric ID returns before any control is touched, so the ToolTip stays empty and a
    ''' later click inserts a new row instead of updating one.
    ''' </summary>
    Private Function InitStudentInfo(ByVal ID As String)
        Dim SqlStr As String
        Dim TbName As String
        TbName = "SkyStudent"
        If Not IsNumeric(ID) Then
            Exit Function
        End If
        SqlStr = "Select * from " & TbName & " Where ID=" & ID.ToLower
        Dim MyDt As DataTable
        MyDt = New DataTable
        ' The table returned by CreateDataTable replaces the empty one created above, and only its
        ' first row is read.
        MyDt = CreateDataTable(SqlStr, TbName)
        If MyDt.Rows.Count <> 0 Then
            TxtAddNum.Text = XcIsDBNull(MyDt.Rows(0).Item("UserID"))
            ' The row's key is stored in the ToolTip, and BtnOk_Click reads it back. Clearing it
            ' would turn an edit into an insert.
            TxtAddNum.ToolTip = XcIsDBNull(MyDt.Rows(0).Item("ID"))
            ' The department is locked while editing, so its SelectedIndexChanged handler cannot
            ' reset the class list chosen below.
            DrpSearch.Enabled = False
            TextBox1.Text = XcIsDBNull(MyDt.Rows(0).Item("UserPwd"))
            TextBox2.Text = XcIsDBNull(MyDt.Rows(0).Item("UserName"))

            Dim SqlDepart As String
            SqlDepart = XcIsDBNull(MyDt.Rows(0).Item("SkyDepart"))
            ' The loop selects the first item whose Value equals the stored SkyDepart. If none
            ' matches, the list falls back to its value-0 placeholder, which BtnOk_Click rejects.
            DrpSearch.ClearSelection()
            Dim I As Integer
            For I = 0 To DrpSearch.Items.Count - 1
                If DrpSearch.Items(I).Value = SqlDepart Then
                    DrpSearch.Items(I).Selected = True
                    Exit For
                End If
            Next
            ' The class list is rebuilt for this department first, so the stored SkyClass can then
            ' be matched against its items.
            Call InitClass(SqlDepart)
            '----------------------------------------
            SqlDepart = XcIsDBNull(MyDt.Rows(0).Item("SkyClass"))

            DrpBj.ClearSelection()
            For I = 0 To DrpBj.Items.Count - 1
                If DrpBj.Items(I).Value = SqlDepart Then
                    DrpBj.Items(I).Selected = True
                    Exit For
                End If
            Next

            '------------------------------------------
            TxtXZ.Text = XcIsDBNull(MyDt.Rows(0).Item("UserXZ"))
            ' TxtByxx shows the raw SkyClass value, the same value that was matched against DrpBj
            ' above.
            TxtByxx.Text = XcIsDBNull(MyDt.Rows(0).Item("SkyClass"))
            TxtXL.Text = XcIsDBNull(MyDt.Rows(0).Item("UserCs"))
            TxtMZ.Text = XcIsDBNull(MyDt.Rows(0).Item("UserMZ"))
            TxtInDate.Text = XcIsDBNull(MyDt.Rows(0).Item("UserIn"))

            ' Each TextBoxN here must stay paired with the column that BtnOk_Click writes from
            ' StudentInfo2(N). For example, TextBox4 holds UserSex here and is read into
            ' StudentInfo2(4), which is written to UserSex.
            TextBox3.Text = XcIsDBNull(MyDt.Rows(0).Item("UserInD"))
            TextBox4.Text = XcIsDBNull(MyDt.Rows(0).Item("UserSex"))
            TextBox5.Text = XcIsDBNull(MyDt.Rows(0).Item("UserAge"))
            TextBox6.Text = XcIsDBNull(MyDt.Rows(0).Item("UserTel"))
            TextBox7.Text = XcIsDBNull(MyDt.Rows(0).Item("UserEmail"))
            TextBox8.Text = XcIsDBNull(MyDt.Rows(0).Item("WorkDw"))
            TextBox9.Text = XcIsDBNull(MyDt.Rows(0).Item("WorkZw"))
            TextBox10.Text = XcIsDBNull(MyDt.Rows(0).Item("WorkAddr"))
            TextBox11.Text = XcIsDBNull(MyDt.Rows(0).Item("WorkTel"))
            TextBox12.Text = XcIsDBNull(MyDt.Rows(0).Item("FamilyAddr"))
            TextBox13.Text = XcIsDBNull(MyDt.Rows(0).Item("FamilyTel"))
            TextBox14.Text = XcIsDBNull(MyDt.Rows(0).Item("UserZZMM"))
            TextBox15.Text = XcIsDBNull(MyDt.Rows(0).Item("UserPic"))
            TextBox16.Text = XcIsDBNull(MyDt.Rows(0).Item("WorkPost"))


        End If
    End Function

    '------------------------------------初始化下拉菜单----------
    Private Sub SkyInitDepart()
        TName = "SkyDepartMent"
        SQL = "Select * From " & TName & "  Order by ShowID Asc"
        Dim MyDs As DataSet
        MyDs = New DataSet
        MyDs = CreateDataSet(SQL, TName)
        ' The list is cleared and rebuilt only when at least one department exists. It then holds
        ' a value-0 placeholder first, followed by departments ordered by ShowID.
        If MyDs.Tables(TName).Rows.Count <> 0 Then
            DrpSearch.Items.Clear()
            Dim I As Integer
            Dim DrpItem As ListItem = New ListItem()
            DrpItem.Text = "请选择院系"
            DrpItem.Value = "0"
            DrpSearch.Items.Add(DrpItem)
            For I = 0 To MyDs.Tables(TName).Rows.Count - 1
                DrpItem = New ListItem()
                DrpItem.Text = MyDs.Tables(TName).Rows(I).Item("SkyDepart")
                ' The display text is the department name, and the value is SkyDID, the key that
                ' InitClass filters classes on.
                DrpItem.Value = MyDs.Tables(TName).Rows(I).Item("SkyDID")
                DrpSearch.Items.Add(DrpItem)
            Next
        End If
    End Sub
    Private Sub DrpSearch_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrpSearch.SelectedIndexChanged
        ' The chosen value is passed to InitClass. Choosing the placeholder "0" leaves the class
        ' list with only its own placeholder.
        Dim DrpValue As String = DrpSearch.Items(DrpSearch.SelectedIndex).Value.Trim()
        Call InitClass(DrpValue)

    End Sub
    ''' <summary>
    ''' The form is gathered into two sparse arrays: StudentInfo uses indexes 1-3, 6-9, 11 and 12,
    ''' and StudentInfo2 uses 1-17. After validation, one UPDATE or INSERT statement is built from
    ''' them.
    ''' </summary>
    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Dim StudentInfo(20) As String
        StudentInfo(1) = DrpSearch.Items(DrpSearch.SelectedIndex).Value
        StudentInfo(2) = DrpBj.Items(DrpBj.SelectedIndex).Value
        ' Trim(Chr(0)) strips only NUL characters from the ends and leaves spaces in place.
        StudentInfo(3) = TxtAddNum.Text.ToString.Trim(Chr(0))
        ' Or evaluates both sides, so CDbl always runs on the class value. The class placeholder
        ' "0" converts to 0 and is rejected, just like the department placeholder.
        If StudentInfo(1) = "0" Or CDbl(StudentInfo(2)) = 0 Then
            LiteralScript.Text = ShowMessage("必须选择学生班级等信息")
            Exit Sub
        End If
        ' Only a minimum length is enforced: "1234567" stops here, while "123456789" passes.
        If StudentInfo(3).Length < 8 Then
            LiteralScript.Text = ShowMessage("学生编号必须是8位")
            Exit Sub
        End If
        StudentInfo(6) = TxtXZ.Text.ToString.Trim(Chr(0))
        StudentInfo(7) = TxtXL.Text.ToString.Trim(Chr(0))
        StudentInfo(8) = TxtMZ.Text.ToString.Trim(Chr(0))

        StudentInfo(9) = TxtInDate.Text.ToString.Trim(Chr(0))
        StudentInfo(11) = DrpSearch.Items(DrpSearch.SelectedIndex).Text
        StudentInfo(12) = TxtByxx.Text.Trim()
        '---------------------------------------------------------------------------------------------------
        Dim StudentInfo2(20) As String
        Dim MyTextBox As TextBox
        MyTextBox = New TextBox
        StudentInfo2(1) = TextBox1.Text.ToString()
        StudentInfo2(2) = TextBox2.Text.ToString()
        ' A blank password or name defaults to the student number. With number 12345678 and both
        ' boxes empty, both fields store 12345678.
        If StudentInfo2(1) = "" Then
            StudentInfo2(1) = StudentInfo(3)
        End If
        If StudentInfo2(2) = "" Then
            StudentInfo2(2) = StudentInfo(3)
        End If
        Dim I As Integer
        For I = 3 To 16
            ' Controls are found by ID, so renaming any of TextBox3 to TextBox16 makes FindControl
            ' return Nothing and the next line fail.
            MyTextBox = FindControl("TextBox" & I.ToString())
            ' Spaces are trimmed and single quotes are removed here. The SQL built below
            ' concatenates these values as they are, unlike the other fields, whose quotes are
            ' doubled.
            StudentInfo2(I) = MyTextBox.Text.ToString.Trim(" ").Replace("'", "")
            If StudentInfo2(I) = "" Then
                StudentInfo2(I) = "未添"
            End If
        Next
        ' The client address is only used by the insert path, in the SkyIP column. Updates leave
        ' SkyIP as it was.
        StudentInfo2(17) = SkyReplaceBad(Request.UserHostAddress.ToString)
        '-----------------------------------------修改前的准备
        Dim TabName As String
        TabName = "SkyStudent"
        Dim SqlInsert As String
        SqlInsert = ""
        Dim SQLUpdate As String
        SQLUpdate = ""
        Dim XcResult As Single
        Dim ChkResult As String
        Dim YesOrNo As Integer
        YesOrNo = 0
        ' ------------------------------------------------------
        Dim I2 As Integer
        I2 = 0
        Dim ChkUserId As String
        Dim ChkID As String
        ChkUserId = StudentInfo(3)
        ChkID = TxtAddNum.ToolTip.ToString()
        ' A non-empty ToolTip that is not numeric ends the click with no message and no log entry.
        If ChkID <> "" And Not IsNumeric(ChkID) Then
            Exit Sub
        End If
        ' A non-empty ToolTip means the row loaded by InitStudentInfo is being edited. An empty
        ' one means a new row.
        If ChkID <> "" Then
            SqlInsert = "Update " & TabName & " Set "
            '----------------------------------------------------------------------------------------------
            SqlInsert = SqlInsert + " SkyDepart='" & StudentInfo(1).Replace("'", "''") & "'"
            SqlInsert = SqlInsert + ",SkyClass='" & StudentInfo(2).Replace("'", "''") & "'"
            SqlInsert = SqlInsert + ",UserID='" & StudentInfo(3).Replace("'", "''") & "'"
            SqlInsert = SqlInsert + ",UserPwd='" & StudentInfo2(1).Replace("'", "''") & "'"
            SqlInsert = SqlInsert + ",UserName='" & StudentInfo2(2).Replace("'", "''") & "'"
            SqlInsert = SqlInsert + ",UserInd='" & StudentInfo2(3) & "'"

            SqlInsert = SqlInsert + ",UserXZ='" & StudentInfo(6).Replace("'", "''") & "'"
            SqlInsert = SqlInsert + ",UserCS='" & StudentInfo(7).Replace("'", "''") & "'"
            SqlInsert = SqlInsert + ",UserMz='" & StudentInfo(8).Replace("'", "''") & "'"
            SqlInsert = SqlInsert + ",UserIn='" & StudentInfo(9).Replace("'", "''") & "'"

            SqlInsert = SqlInsert + ",UserSex='" & StudentInfo2(4) & "'"
            SqlInsert = SqlInsert + ",UserAge='" & StudentInfo2(5) & "'"
            SqlInsert = SqlInsert + ",UserTel='" & StudentInfo2(6) & "'"
            SqlInsert = SqlInsert + ",UserEMail='" & StudentInfo2(7) & "'"
            SqlInsert = SqlInsert + ",WorkDw='" & StudentInfo2(8) & "'"

            SqlInsert = SqlInsert + ",WorkZw='" & StudentInfo2(9) & "'"
            SqlInsert = SqlInsert + ",WorkAddr='" & StudentInfo2(10) & "'"
            SqlInsert = SqlInsert + ",WorkTel='" & StudentInfo2(11) & "'"
            SqlInsert = SqlInsert + ",FamilyAddr='" & StudentInfo2(12) & "'"
            SqlInsert = SqlInsert + ",FamilyTel='" & StudentInfo2(13) & "'"

            SqlInsert = SqlInsert + ",UserZZmm='" & StudentInfo2(14) & "'"
            SqlInsert = SqlInsert + ",UserPic='" & StudentInfo2(15) & "'"
            SqlInsert = SqlInsert + ",WorkPost='" & StudentInfo2(16) & "'"
            ' CLng re-parses the already checked ID, so "42" produces Where ID=42.
            SqlInsert = SqlInsert + " Where ID=" & CLng(ChkID).ToString()
            ' Only a return value of 0 from XCSqlOpr is reported as success.
            XcResult = XCSqlOpr(SqlInsert)
            If XcResult = 0 Then
                ChkResult = "系统提示 修改" & StudentInfo(3) & "成功"
            Else
                ChkResult = "系统提示 修改" & StudentInfo(3) & "失败"
                ' A failed update writes the encoded SQL and ends the response, so UserOprLog and
                ' ShowMess are skipped. A failed insert, by contrast, goes on to logging.
                Response.Write(Server.HtmlEncode(SqlInsert))
                Response.End()

            End If


        Else

            ' The column list and the values list must stay in the same order. There are 24
            ' columns, from SkyDepart (StudentInfo(1)) to SkyIP (StudentInfo2(17)).
            SqlInsert = "Insert Into " & TabName
            SqlInsert += "(SkyDepart,SkyClass,UserID,UserPwd,UserName,UserInd"
            SqlInsert += ",UserXZ,UserCS,UserMz,UserIn,UserSex,"
            SqlInsert += "UserAge,UserTel,UserEMail,WorkDw,WorkZw,WorkAddr,WorkTel,FamilyAddr,FamilyTel,UserZZmm,UserPic,WorkPost,SkyIP) Values('"
            ' ChkUserId holds the same value as StudentInfo(3).
            SqlInsert = SqlInsert & StudentInfo(1).Replace("'", "''") & "','" & StudentInfo(2).Replace("'", "''") & "','" & ChkUserId.Replace("'", "''") & "','" & StudentInfo2(1).Replace("'", "''") & "','" _
                & StudentInfo2(2).Replace("'", "''") & "','" & StudentInfo2(3)
            SqlInsert = SqlInsert & "','" & StudentInfo(6).Replace("'", "''") & "','" & StudentInfo(7).Replace("'", "''") & "','" _
                & StudentInfo(8).Replace("'", "''") & "','" & StudentInfo(9).Replace("'", "''")
            SqlInsert = SqlInsert & "','" & StudentInfo2(4) & "','" _
                & StudentInfo2(5) & "','" & StudentInfo2(6) & "','" & StudentInfo2(7) & "','" & StudentInfo2(8) & "','" _
                & StudentInfo2(9) & "','" & StudentInfo2(10)
            SqlInsert = SqlInsert & "','" & StudentInfo2(11) & "','" & StudentInfo2(12) & "','" _
                & StudentInfo2(13) & "','" & StudentInfo2(14) & "','" & StudentInfo2(15) & "','" & StudentInfo2(16) & "','" & StudentInfo2(17) & "')"
            XcResult = XCSqlOpr(SqlInsert)
            If XcResult = 0 Then
                ChkResult = "系统提示 增加" & StudentInfo(3) & "成功"
            Else
                ChkResult = "系统提示 增加" & StudentInfo(3) & "失败"
            End If
        End If
        '-------------------------------------------------------------
        SkyLog = "学生信息编辑"
        ' Both successful and failed inserts, and successful edits, reach this point, and
        ' ChkResult carries the success or failure text into the log.
        Call UserOprLog(SkyLog, ChkResult)
        ' The result text and Admin_Student.aspx go to ShowMess, and its output is rendered
        ' through LiteralScript.
        LiteralScript.Text = ShowMess(ChkResult, "Admin_Student.aspx")
    End Sub

    '------------------------------------------将数字转成字符--------------------
    Private Function NumTostr(ByVal I As Integer) As String
        ' The number is left-padded to four digits: 7 becomes "0007" and 42 becomes "0042". A
        ' number with four or more digits is returned unchanged.
        Dim Mystr As String
        Mystr = I.ToString
        Select Case Mystr.Length
            Case 1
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
    '----------------------------------------------
    Private Function InitClass(ByVal did As String)
        Try
            ' DrpBj is always reset to a single value-0 placeholder first, so a department of "0"
            ' leaves only that placeholder.
            DrpBj.Items.Clear()
            Dim DrpItem As ListItem = New ListItem()
            DrpItem.Text = "请选择班级"
            DrpItem.Value = "0"
            DrpBj.Items.Add(DrpItem)
            If did = "0" Then
                Exit Function
            End If
            Dim I As Integer
            Dim TbName As String
            Dim SqlStr As String
            TbName = "SkyClass"
            ' Quotes in the department key are doubled, and classes are added newest ID first.
            SqlStr = "Select * From " & TbName & " Where SkyDID='" & did.Replace("'", "''") & "' Order by ID Desc"
            Dim MyDs As DataSet
            MyDs = New DataSet
            MyDs = CreateDataSet(SqlStr, TbName)
            For I = 0 To MyDs.Tables(TbName).Rows.Count - 1
                DrpItem = New ListItem()
                DrpItem.Text = MyDs.Tables(TbName).Rows(I).Item("SkyCName")
                ' Each class item shows SkyCName and carries SkyCID, the value that
                ' InitStudentInfo matches against SkyClass and that BtnOk_Click saves.
                DrpItem.Value = MyDs.Tables(TbName).Rows(I).Item("SkyCID")
                DrpBj.Items.Add(DrpItem)
            Next
        Catch Ex As Exception
            ' Any error is written into the response, and the list keeps whatever items were added
            ' before the failure.
            Response.Write(Ex.ToString)
        End Try
    End Function

    Private Sub DrpBj_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrpBj.SelectedIndexChanged

        ' Picking a class copies its SkyCID into the student-number box, so the number starts from
        ' the class ID and is typed on from there. BtnOk_Click later requires at least 8
        ' characters.
        Dim DrpValue As String = DrpBj.Items(DrpBj.SelectedIndex).Value
        TxtAddNum.Text = DrpValue

    End Sub
End Class
