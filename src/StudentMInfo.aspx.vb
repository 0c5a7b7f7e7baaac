Imports System.Web.UI.WebControls
''' <summary>
''' Page for adding or editing one row of the SkyStudent table. On the first request it fills the
''' department list. If the session holds a user ID, it also loads that student into the form. The
''' save button then runs an Update or an Insert, depending on whether loading stored an ID in
''' TxtAddNum.ToolTip.
''' </summary>
Public Class StudentMInfo
    Inherits SchoolJwSoft

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' TxtAddNum holds the student number. Its ToolTip carries the lowercased ID that
    ''' InitStudentInfo loaded. BtnOk_Click treats a non-empty ToolTip as edit mode and uses that
    ''' value in the Update's Where clause, so the number itself may be changed while editing.
    ''' </summary>
    Protected WithEvents TxtAddNum As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtXZ As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtXL As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtMZ As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtInDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents BtnOk As System.Web.UI.WebControls.Button
    Protected WithEvents LiteralScript As System.Web.UI.WebControls.Literal
    Protected WithEvents TxtByxx As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' TextBox3 to TextBox16 are read back in BtnOk_Click through FindControl("TextBox" &amp; I).
    ''' Renaming any of them, or changing the numbering, breaks that loop.
    ''' </summary>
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
    Protected WithEvents DrpSearch As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DrpBj As System.Web.UI.WebControls.DropDownList

    '以下占位符声明是 Web 窗体设计器所必需的。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置用户代码以初始化页面
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Both IsPostBack checks run only on the first request, and Sql2008 is called before
    ''' everything else. On postbacks nothing here runs, so the two lists keep their items and
    ''' selections from view state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Page.IsPostBack = False Then
            Sql2008()
        End If

        If Page.IsPostBack = False Then
            IsUserUOK()


            ' BtnOk returns the result of the client function SkyTeacherregs, so a false result
            ' stops the postback before BtnOk_Click runs.
            TxtInDate.Attributes.Add("onclick", "ShowCalendar(this.id);")
            TextBox5.Attributes.Add("onclick", "ShowCalendar(this.id);")
            BtnOk.Attributes.Add("onclick", "return SkyTeacherregs()")

            ' Must come before InitStudentInfo, which searches DrpSearch for the stored
            ' department.
            SkyInitDepart()

            ' A missing session value converts to Nothing, and in VB Nothing <> "" is False, so
            ' the page then stays in add mode.
            Dim ID As String = CType(Session(SkyUserID), String)
            If ID <> "" Then
                InitStudentInfo(ID)
                BtnOk.Text = "确认修改"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted SQL literal, for example O'Neil
    ''' becomes O''Neil. Nothing is returned unchanged.
    ''' </summary>
    Private Function SqlStr(ByVal Value As String) As String
        If Value Is Nothing Then
            Return Value
        End If
        Return Value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Fills the form from the first row whose UserID equals the lowercased ID. If no row matches,
    ''' it returns early and TxtAddNum.ToolTip stays empty, so a later save inserts instead of
    ''' updating.
    ''' </summary>
    Private Function InitStudentInfo(ByVal ID As String)
        Dim Sql As String
        Dim dt As DataTable
        Dim TName As String

        TName = "SkyStudent"
        SQL = "Select * from " & TName & " Where UserID='" & SqlStr(ID.ToLower) & "'"
        dt = New DataTable
        dt = CreateDataTable(SQL, TName)
        If dt.Rows.Count = 0 Then
            Exit Function
        End If

        Dim I As Integer
        Dim MyStr As String
        TxtAddNum.Text = XcIsDBNull(dt.Rows(0).Item("UserID"))
        TxtAddNum.ToolTip = ID.ToLower
        ' Both lists are disabled during editing, so department and class keep the values loaded
        ' here.
        DrpSearch.Enabled = False
        TextBox1.Text = XcIsDBNull(dt.Rows(0).Item("UserPwd"))
        TextBox2.Text = XcIsDBNull(dt.Rows(0).Item("UserName"))
        MyStr = XcIsDBNull(dt.Rows(0).Item("SkyDepart"))

        ' ClearSelection comes first because a DropDownList with more than one selected item fails
        ' when it renders. The loop stops at the first match, and if nothing matches, the list is
        ' left with no selection.
        DrpSearch.ClearSelection()
        For I = 0 To DrpSearch.Items.Count - 1
            If DrpSearch.Items.Item(I).Value = MyStr Then
                DrpSearch.Items(I).Selected = True
                Exit For
            End If
        Next
        ' Rebuilds DrpBj for the loaded department before searching it for the stored SkyClass.
        ' Running the class search first would search the wrong or empty list.
        InitClass(MyStr)
        MyStr = XcIsDBNull(dt.Rows(0).Item("SkyClass"))
        DrpBj.ClearSelection()
        For I = 0 To DrpBj.Items.Count - 1
            If DrpBj.Items.Item(I).Value = MyStr Then
                DrpBj.Items(I).Selected = True
                Exit For
            End If
        Next
        DrpBj.Enabled = False
        TxtXZ.Text = XcIsDBNull(dt.Rows(0).Item("UserXZ"))
        ' TxtByxx is filled from the same SkyClass column that selects the class list entry.
        TxtByxx.Text = XcIsDBNull(dt.Rows(0).Item("SkyClass"))
        TxtXL.Text = XcIsDBNull(dt.Rows(0).Item("UserCs"))
        TxtMZ.Text = XcIsDBNull(dt.Rows(0).Item("UserMZ"))
        TxtInDate.Text = XcIsDBNull(dt.Rows(0).Item("UserIn"))
        ' This column mapping (TextBox3 to UserInD through TextBox16 to WorkPost) matches the
        ' column order that BtnOk_Click writes back.
        TextBox3.Text = XcIsDBNull(dt.Rows(0).Item("UserInD"))
        TextBox4.Text = XcIsDBNull(dt.Rows(0).Item("UserSex"))
        TextBox5.Text = XcIsDBNull(dt.Rows(0).Item("UserAge"))
        TextBox6.Text = XcIsDBNull(dt.Rows(0).Item("UserTel"))
        TextBox7.Text = XcIsDBNull(dt.Rows(0).Item("UserEmail"))
        TextBox8.Text = XcIsDBNull(dt.Rows(0).Item("WorkDw"))
        TextBox9.Text = XcIsDBNull(dt.Rows(0).Item("WorkZw"))
        TextBox10.Text = XcIsDBNull(dt.Rows(0).Item("WorkAddr"))
        TextBox11.Text = XcIsDBNull(dt.Rows(0).Item("WorkTel"))
        TextBox12.Text = XcIsDBNull(dt.Rows(0).Item("FamilyAddr"))
        TextBox13.Text = XcIsDBNull(dt.Rows(0).Item("FamilyTel"))
        TextBox14.Text = XcIsDBNull(dt.Rows(0).Item("UserZZMM"))
        TextBox15.Text = XcIsDBNull(dt.Rows(0).Item("UserPic"))
        TextBox16.Text = XcIsDBNull(dt.Rows(0).Item("WorkPost"))
    End Function
    ''' <summary>
    ''' TName and SQL are not declared here, so this uses members inherited from SkyJwSoft. If the
    ''' department table is empty, the list is left as it was, without even the placeholder. The
    ''' placeholder value "0" is what BtnOk_Click and InitClass treat as no department.
    ''' </summary>
    Private Sub SkyInitDepart()
        TName = "SkyDepartMent"
        SQL = "Select * From " & TName & "  Order by ShowID Asc"
        Dim ds As New DataSet
        Dim I As Integer
        ds = CreateDataSet(SQL, TName)
        If ds.Tables(TName).Rows.Count = 0 Then
            Exit Sub
        End If

        DrpSearch.Items.Clear()
        Dim Item As New ListItem
        Item.Text = "请选择院系"
        Item.Value = "0"
        DrpSearch.Items.Add(Item)

        For I = 0 To ds.Tables(TName).Rows.Count - 1
            Item = New ListItem
            Item.Text = CType(ds.Tables(TName).Rows(I).Item("SkyDepart"), String)
            Item.Value = CType(ds.Tables(TName).Rows(I).Item("SkyDID"), String)
            DrpSearch.Items.Add(Item)
        Next
    End Sub



    ''' <summary>
    ''' Reloads the class list for the chosen department. Picking the placeholder passes "0", which
    ''' leaves only the class placeholder.
    ''' </summary>
    Private Sub DrpSearch_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrpSearch.SelectedIndexChanged
        Dim SkyDID As String

        SkyDID = DrpSearch.Items(DrpSearch.SelectedIndex).Value.Trim
        InitClass(SkyDID)
    End Sub

    ''' <summary>
    ''' Both arrays are sized 0 to 20 but are used from index 1, and some slots are skipped. The
    ''' first check rejects department "0" or a class value equal to 0, which is the placeholder "0"
    ''' in either list.
    ''' </summary>
    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Dim StudentInfo(20) As String

        StudentInfo(1) = DrpSearch.Items(DrpSearch.SelectedIndex).Value
        StudentInfo(2) = DrpBj.Items(DrpBj.SelectedIndex).Value
        StudentInfo(3) = TxtAddNum.Text.ToString.Trim(ChrW(0))
        If StudentInfo(1) = "0" Or CDbl(StudentInfo(2)) = 0 Then
            LiteralScript.Text = ShowMessage("必须选择学生班级等信息")
            Exit Sub
        End If


        ' Only a minimum length is enforced. For example "1234567" (7 characters) is rejected,
        ' while "123456789" passes.
        If StudentInfo(3).Length < 8 Then
            LiteralScript.Text = ShowMessage("学生编号必须是8位")
            Exit Sub
        End If
        StudentInfo(6) = TxtXZ.Text.ToString.Trim(ChrW(0))
        StudentInfo(7) = TxtXL.Text.ToString.Trim(ChrW(0))
        StudentInfo(8) = TxtMZ.Text.ToString.Trim(ChrW(0))
        StudentInfo(9) = TxtInDate.Text.ToString.Trim(ChrW(0))
        StudentInfo(11) = DrpSearch.Items(DrpSearch.SelectedIndex).Text
        StudentInfo(12) = TxtByxx.Text.Trim


        Dim StudentDetailInfo(20) As String
        Dim I As Integer
        Dim MyTb As New TextBox
        StudentDetailInfo(1) = TextBox1.Text.ToString
        StudentDetailInfo(2) = TextBox2.Text.ToString
        ' An empty password or name falls back to the student number, so both columns are never
        ' stored empty.
        If StudentDetailInfo(1) = "" Then
            StudentDetailInfo(1) = StudentInfo(3)
        End If
        If StudentDetailInfo(2) = "" Then
            StudentDetailInfo(2) = StudentInfo(3)
        End If

        ' Slots 3 to 16 are trimmed of spaces and have single quotes removed rather than doubled,
        ' which is why they are concatenated later without SqlStr. An empty field is stored as
        ' "未添" instead of an empty string.
        For I = 3 To 16
            MyTb = CType(Me.FindControl("TextBox" & I.ToString), TextBox)
            StudentDetailInfo(I) = MyTb.Text.ToString.Trim(" "c).Replace("'", "")
            If StudentDetailInfo(I) = "" Then
                StudentDetailInfo(I) = "未添"
            End If
        Next
        ' The client address goes only into the Insert, as SkyIP. The Update leaves SkyIP
        ' unchanged.
        StudentDetailInfo(17) = SkyReplaceBad(Request.UserHostAddress.ToString)

        Dim TName As String
        Dim ISql, MSgbox As String
        Dim ShowStr As String
        ISql = ""
        MSgbox = ""
        Dim S As Integer = 0
        Dim IY As Integer = 0
        Dim StudentID As String
        Dim SF As Single
        StudentID = StudentInfo(3)
        Dim TID As String
        TID = TxtAddNum.ToolTip.ToString
        TName = "SkyStudent"

        ' In edit mode the row is found by its original ID (TID), while UserID is set to the
        ' possibly new number. The Update writes neither SkyClass nor SkyIP; the Insert writes
        ' both.
        If TID <> "" Then


            ISql = "Update " & TName & " Set "
            ISql = ISql & " SkyDepart='" & SqlStr(StudentInfo(1)) & "'"
            ISql = ISql & ",UserID='" & SqlStr(StudentInfo(3)) & "'"
            ISql = ISql & ",UserPwd='" & SqlStr(StudentDetailInfo(1)) & "'"
            ISql = ISql & ",UserName='" & SqlStr(StudentDetailInfo(2)) & "'"
            ISql = ISql & ",UserInd='" & StudentDetailInfo(3) & "'"
            ISql = ISql & ",UserXZ='" & SqlStr(StudentInfo(6)) & "'"
            ISql = ISql & ",UserCS='" & SqlStr(StudentInfo(7)) & "'"
            ISql = ISql & ",UserMz='" & SqlStr(StudentInfo(8)) & "'"
            ISql = ISql & ",UserIn='" & SqlStr(StudentInfo(9)) & "'"
            ISql = ISql & ",UserSex='" & StudentDetailInfo(4) & "'"
            ISql = ISql & ",UserAge='" & StudentDetailInfo(5) & "'"
            ISql = ISql & ",UserTel='" & StudentDetailInfo(6) & "'"
            ISql = ISql & ",UserEMail='" & StudentDetailInfo(7) & "'"
            ISql = ISql & ",WorkDw='" & StudentDetailInfo(8) & "'"
            ISql = ISql & ",WorkZw='" & StudentDetailInfo(9) & "'"
            ISql = ISql & ",WorkAddr='" & StudentDetailInfo(10) & "'"
            ISql = ISql & ",WorkTel='" & StudentDetailInfo(11) & "'"
            ISql = ISql & ",FamilyAddr='" & StudentDetailInfo(12) & "'"
            ISql = ISql & ",FamilyTel='" & StudentDetailInfo(13) & "'"
            ISql = ISql & ",UserZZmm='" & StudentDetailInfo(14) & "'"
            ISql = ISql & ",UserPic='" & StudentDetailInfo(15) & "'"
            ISql = ISql & ",WorkPost='" & StudentDetailInfo(16) & "'"
            ISql = ISql & " Where UserID='" & SqlStr(TID) & "'"
            ' XCSqlOpr returning 0 counts as success. Any other value writes the HTML-encoded
            ' statement and ends the response, so the final ShowMess line runs only after a
            ' successful save.
            SF = XCSqlOpr(ISql)
            If SF = 0 Then
                ShowStr = "系统提示 修改" & StudentInfo(3) & "成功"
            Else
                ShowStr = "系统提示 修改" & StudentInfo(3) & "失败"
                Response.Write(Server.HtmlEncode(ISql))
                Response.End()
            End If

        Else

            ISql = "Insert Into " & TName & "(SkyDepart,SkyClass,UserID,UserPwd,UserName,UserInd"
            ISql = ISql & ",UserXZ,UserCS,UserMz,UserIn,UserSex,"
            ISql = ISql & "UserAge,UserTel,UserEMail,WorkDw,WorkZw,WorkAddr,WorkTel,FamilyAddr,FamilyTel,UserZZmm,UserPic,WorkPost,SkyIP) Values('"
            ISql = ISql & SqlStr(StudentInfo(1)) & "','" & SqlStr(StudentInfo(2)) & "','" & SqlStr(StudentID) & "','" & SqlStr(StudentDetailInfo(1)) & "','" & SqlStr(StudentDetailInfo(2)) & "','" & StudentDetailInfo(3)

            ISql = ISql & "','" & SqlStr(StudentInfo(6)) & "','" & SqlStr(StudentInfo(7)) & "','" & SqlStr(StudentInfo(8)) & "','" & SqlStr(StudentInfo(9))
            ISql = ISql & "','" & StudentDetailInfo(4) & "','" & StudentDetailInfo(5) & "','" & StudentDetailInfo(6) & "','" & StudentDetailInfo(7) & "','" & StudentDetailInfo(8) & "','" & StudentDetailInfo(9) & "','" & StudentDetailInfo(10)

            ISql = ISql & "','" & StudentDetailInfo(11) & "','" & StudentDetailInfo(12) & "','" & StudentDetailInfo(13) & "','" & StudentDetailInfo(14) & "','" & StudentDetailInfo(15) & "','" & StudentDetailInfo(16) & "','" & StudentDetailInfo(17) & "')"

            ' The Insert follows the same success rule: 0 means success, and any other value
            ' writes the encoded statement and ends the response.
            SF = XCSqlOpr(ISql)
            If SF = 0 Then
                ShowStr = "系统提示 增加" & StudentInfo(3) & "成功"
            Else
                ShowStr = "系统提示 增加" & StudentInfo(3) & "失败"
                Response.Write(Server.HtmlEncode(ISql))
                Response.End()
            End If

        End If
        ' The script returned by ShowMess for the message and ShowUrlDef is placed in the literal,
        ' which renders it into the page.
        LiteralScript.Text = ShowMess(ShowStr, ShowUrlDef)
    End Sub

    Private Function NumTostr(ByVal I As Integer) As String
        Dim MyStr As String

        MyStr = I.ToString
        Select Case MyStr.Length
            Case 1
                MyStr = "000" & MyStr
            Case 2
                MyStr = "00" & MyStr
            Case 3
                MyStr = "0" & MyStr
            Case 4
                MyStr = "" & MyStr
            Case Else

        End Select
        Return MyStr
    End Function

    ''' <summary>
    ''' Always resets DrpBj to its placeholder first. For did = "0" it stops there; otherwise it
    ''' adds that department's classes ordered by ID, highest first. An exception is written into
    ''' the response instead of being raised, which can leave the list only partly filled.
    ''' </summary>
    Private Function InitClass(ByVal did As String)
        Dim DB As ListItem
        Dim I As Integer
        Dim SQL, TName As String
        Dim ds As DataSet
        Try
            DrpBj.Items.Clear()
            DB = New ListItem
            DB.Text = "请选择班级"
            DB.Value = "0"
            DrpBj.Items.Add(DB)
            If did = "0" Then
                Exit Function
            End If
            TName = "SkyClass"
            SQL = "Select * From " & TName & " Where SkyDID='" & SqlStr(did) & "' Order by ID Desc"
            ds = New DataSet
            ds = CreateDataSet(SQL, TName)
            For I = 0 To ds.Tables(TName).Rows.Count - 1
                DB = New ListItem
                DB.Text = CType(ds.Tables(TName).Rows(I).Item("SkyCName"), String)
                DB.Value = CType(ds.Tables(TName).Rows(I).Item("SkyCID"), String)
                DrpBj.Items.Add(DB)
            Next
        Catch ex As Exception
            Response.Write(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Copies the chosen class's SkyCID into TxtAddNum as the starting value of the student number.
    ''' The user can then extend it to the 8 or more characters that BtnOk_Click requires.
    ''' </summary>
    Private Sub DrpBj_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrpBj.SelectedIndexChanged
        Dim MyStr As String

        MyStr = DrpBj.Items(DrpBj.SelectedIndex).Value
        TxtAddNum.Text = MyStr
    End Sub

End Class
