Imports System.Web.UI.WebControls

''' <summary>
''' Admin page for creating a course. The user picks a department, class, teacher and term, ticks
''' free periods in a 7-day by 8-period grid, and the chosen slots are stored as one delimited
''' string in a SkyCourse row.
''' </summary>
Public Class Admin_CourseInfo
    Inherits SchoolJwSoft

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Class list filled from the department chosen in DrpSearch. A value of "0" means no class is
    ''' picked, which disables the period grid.
    ''' </summary>
    Protected WithEvents DrpBj As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DrpSearch As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Holds the generated course number. Its ToolTip keeps the raw next counter value so that
    ''' BtnOk_Click can write it back to the teacher row.
    ''' </summary>
    Protected WithEvents TxtAddNum As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Receives the script markup from ShowMessage or ShowMess, so messages appear after the
    ''' postback.
    ''' </summary>
    Protected WithEvents LiteralScript As System.Web.UI.WebControls.Literal
    Protected WithEvents DropTerm As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DrpYx As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DropTeacher As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Number of periods to open, from 0 to 56. Changing it randomly ticks that many free periods.
    ''' </summary>
    Protected WithEvents DrpHow As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' The 56-item period grid. An item's Value is the day digit followed by the period digit, e.g.
    ''' "35" for day 3 period 5. The Value is overwritten with "0" once that slot is already booked.
    ''' </summary>
    Protected WithEvents ChkMain As System.Web.UI.WebControls.CheckBoxList
    Protected WithEvents TxtCName As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtNote As System.Web.UI.WebControls.TextBox
    Protected WithEvents BtnOk As System.Web.UI.WebControls.Button
    Protected WithEvents DrpRoom As System.Web.UI.WebControls.DropDownList

    '以下占位符声明是 Web 窗体设计器所必需的。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '此处放置初始化页的用户代码
        InitializeComponent()
    End Sub

#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        If Page.IsPostBack = False Then
            ' Runs only on the first request, before any list is filled.
            Sql2008()
        End If

        If Page.IsPostBack = False Then
            '未回传加载的内容
            BtnOk.Attributes.Add("onclick", "return SkyCourse()")
            ' Fills the department lists and the term list. The class and teacher lists stay empty
            ' until a department change event fills them.
            SkyInitDepart()
            InitHowCourse()
            SkyInitRoom(DrpRoom)
        End If
    End Sub

    '初始化开课节数
    Private Sub InitHowCourse()
        Dim I As Integer
        ' The loop runs from 0 to 56 inclusive, giving 57 options, one for each possible period
        ' count. The grid itself is then rebuilt.
        DrpHow.Items.Clear()
        For I = 0 To 7 * 8
            Dim NewListItem As New ListItem
            NewListItem.Text = I.ToString & "节"
            NewListItem.Value = I.ToString
            DrpHow.Items.Add(NewListItem)
        Next
        InitWeek()
    End Sub

    '数字型转换日期串
    Private Function NumToDatestr(ByVal T As Integer, ByVal i As Integer) As String
        '将数字型转为日期或者时间型
        If T = 0 Then
            ' With T = 0, values 1 to 6 give a weekday character and any other i falls to Sunday,
            ' e.g. (0, 3) yields "星期三 ". Any non-zero T yields a period label, such as "第5节" for i
            ' = 5. InitWeek passes 1, so the grid shows period labels only.
            Select Case i
                Case 1
                    NumToDatestr = "一"
                Case 2
                    NumToDatestr = "二"
                Case 3
                    NumToDatestr = "三"
                Case 4
                    NumToDatestr = "四"
                Case 5
                    NumToDatestr = "五"
                Case 6
                    NumToDatestr = "六"
                Case Else
                    NumToDatestr = "日"
            End Select
            NumToDatestr = "星期" & NumToDatestr & " "
        Else
            NumToDatestr = "第" & i.ToString & "节"
        End If
    End Function

    '初始化院系
    Private Sub SkyInitDepart()
        '初始化院系
        TName = "SkyDepartMent"
        Dim i As Integer
        Dim NewListItem As ListItem
        ' Departments are read in ShowID order. The same ListItem instance is added to both
        ' DrpSearch and DrpYx, so both lists hold identical entries, with "0" as the placeholder
        ' value.
        SQL = "Select * From " & TName & "  Order by ShowID Asc"
        Dim MyDataset As New DataSet
        MyDataset = CreateDataSet(SQL, TName)

        ' With no department rows, both lists keep their existing items, but the term list below
        ' is still filled.
        If MyDataset.Tables(TName).Rows.Count <> 0 Then
            DrpSearch.Items.Clear()
            DrpYx.Items.Clear()

            NewListItem = New ListItem
            NewListItem.Text = "请选择院系"
            NewListItem.Value = "0"
            DrpSearch.Items.Add(NewListItem)
            DrpYx.Items.Add(NewListItem)

            For i = 0 To MyDataset.Tables(TName).Rows.Count - 1
                NewListItem = New ListItem
                NewListItem.Text = MyDataset.Tables(TName).Rows(i)("SkyDepart")
                NewListItem.Value = MyDataset.Tables(TName).Rows(i)("SkyDID")
                '添加到院系组合
                DrpSearch.Items.Add(NewListItem)
                DrpYx.Items.Add(NewListItem)
            Next
        End If
        SkyInitTerm(DropTerm)
    End Sub

    '院系改变
    Private Sub DrpSearch_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrpSearch.SelectedIndexChanged
        '选择不同的组合,显示不同的班级
        Dim did As String = DrpSearch.Items(DrpSearch.SelectedIndex).Value.Trim
        InitClass(did)
        InitCourseTable() '班级已回到请选择, 课程表随之停用
    End Sub

    '初始化班级
    Private Function InitClass(ByVal did As String)
        Try
            '初始化班级
            '首先清除原有的信息
            DrpBj.Items.Clear()

            '新建一个空的
            Dim NewListItem As New ListItem
            NewListItem.Text = "请选择班级"
            NewListItem.Value = "0"
            DrpBj.Items.Add(NewListItem)

            ' The placeholder is added before this check, so choosing the department placeholder
            ' leaves only "请选择班级" in the list.
            If did = "0" Then Exit Function

            Dim i As Integer
            Dim Tsql As String
            Dim TempName As String = "SkyClass"

            ' Classes are matched on SkyDID, with single quotes doubled in the value, newest ID
            ' first.
            Tsql = "Select * From " & TempName & " Where SkyDID='" & Replace(did, "'", "''") & "' Order by ID Desc"
            Dim MyDataset As New DataSet
            MyDataset = CreateDataSet(Tsql, TempName)
            For i = 0 To MyDataset.Tables(TempName).Rows.Count - 1
                NewListItem = New ListItem
                NewListItem.Text = MyDataset.Tables(TempName).Rows(i)("SkyCName")
                NewListItem.Value = MyDataset.Tables(TempName).Rows(i)("SkyCID")
                DrpBj.Items.Add(NewListItem)
            Next
        Catch ex As Exception
            ' Any failure is written into the response body, and the list keeps whatever items
            ' were added before the error.
            Response.Write(ex.ToString)
        End Try

    End Function

    Private Function InitTeacher(ByVal did As String)
        Try
            '初始化教师
            '首先清除原有的信息
            DropTeacher.Items.Clear()

            '新建一个空的
            Dim NewListItem As New ListItem
            NewListItem.Text = "请选择教师"
            NewListItem.Value = "0"
            DropTeacher.Items.Add(NewListItem)

            ' Follows the same placeholder-first pattern as InitClass. Here teachers are matched
            ' on their SkyDepart column against the DrpYx value.
            If did = "0" Then Exit Function

            Dim i As Integer
            Dim Tsql As String
            Dim TempName As String = "SkyTeacher"

            Tsql = "Select * From " & TempName & " Where SkyDepart='" & Replace(did, "'", "''") & "' Order by ID Desc"
            Dim MyDataset As New DataSet
            MyDataset = CreateDataSet(Tsql, TempName)
            For i = 0 To MyDataset.Tables(TempName).Rows.Count - 1
                NewListItem = New ListItem
                NewListItem.Text = MyDataset.Tables(TempName).Rows(i)("UserName")
                NewListItem.Value = MyDataset.Tables(TempName).Rows(i)("UserID")
                DropTeacher.Items.Add(NewListItem)

            Next
        Catch ex As Exception
            Response.Write(ex.ToString)
        End Try
    End Function

    Private Sub DrpYx_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrpYx.SelectedIndexChanged
        '选择不同的院系,显示不同的教师
        Dim did As String = DrpYx.Items(DrpYx.SelectedIndex).Value.Trim
        InitTeacher(did)
        InitCourseTable() '教师已回到请选择, 课程表随之停用
    End Sub

    Private Sub DropTeacher_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DropTeacher.SelectedIndexChanged
        '选择不同的教师，设置编号
        Dim TeacherID As String = DropTeacher.Items(DropTeacher.SelectedIndex).Value.Trim
        Dim Tsql, TempName As String
        TempName = "SkyTeacher"
        ' The teacher row supplies SkyAutoNum. The next course number is that value plus one.
        Tsql = "Select * From " & TempName & " Where UserID='" & Replace(TeacherID, "'", "''") & "'"
        Dim MyDataset As New DataSet
        MyDataset = CreateDataSet(Tsql, TempName)
        Dim SkyAutoNum As String
        If MyDataset.Tables(TempName).Rows.Count <> 0 Then
            '如果有返回,则取得教师的自动编号
            SkyAutoNum = CType(CType(MyDataset.Tables(TempName).Rows(0)("SkyAutoNum"), Integer) + 1, String)
            ' This unpadded value is kept for BtnOk_Click, which stores it as the teacher's new
            ' SkyAutoNum after a successful insert.
            TxtAddNum.ToolTip = SkyAutoNum
            SkyAutoNum = NumTostr(SkyAutoNum)
            TxtAddNum.Text = TeacherID & SkyAutoNum '更改教师的后缀编号
        End If
        MyDataset.Dispose()
        '同时如果有选择班级,则显示已有课程的情况
        InitCourseTable()
    End Sub

    Private Sub DrpBj_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrpBj.SelectedIndexChanged
        '初始化表格,班级已经有的课程情况
        InitCourseTable()
    End Sub

    Private Function NumTostr(ByVal I As Integer) As String
        '将数字型转为自动编号类
        NumTostr = I.ToString
        ' Left-pads to four digits: 7 becomes "0007" and 123 becomes "0123". Values with five or
        ' more digits pass through unchanged.
        Select Case NumTostr.Length
            Case 1
                NumTostr = "000" & NumTostr
            Case 2
                NumTostr = "00" & NumTostr
            Case 3
                NumTostr = "0" & NumTostr
            Case 4
                NumTostr = "" & NumTostr
        End Select

    End Function

    '初始化课程表的选择
    Private Sub InitWeek()
        '初始化时候的数据安排
        Dim I As Integer
        Dim J As Integer
        Dim NewListItem As ListItem
        ChkMain.Items.Clear() '清除
        ' Items are added day-major, so index (I-1)*8+(J-1) holds the value I&J. For example, day
        ' 2 period 1 sits at index 8 with value "21". Every item starts with a non-zero value,
        ' meaning free.
        For I = 1 To 7 '七天
            For J = 1 To 8 '八节课
                NewListItem = New ListItem
                NewListItem.Text = NumToDatestr(1, J) '课程表的中的数目
                NewListItem.Value = I.ToString & J.ToString '值
                '增加到课程表中
                ChkMain.Items.Add(NewListItem)
            Next
        Next
    End Sub
    '初始化课程表的时间
    Private Sub InitCourseTable()
        InitWeek() '先恢复课程表, 清掉上一个教师或班级留下的标记
        Dim ArrT(10) As String '数组,放置参数
        ' ArrT(1) and ArrT(2) first hold the teacher and class IDs and are later replaced by their
        ' schedule strings. ArrT(3) and ArrT(4) hold the same strings and serve as the emptiness
        ' tests.
        ArrT(1) = DropTeacher.Items(DropTeacher.SelectedIndex).Value.Trim '教师ID
        ArrT(2) = DrpBj.Items(DrpBj.SelectedIndex).Value.Trim '班级ID
        ' The grid is usable only when both a teacher and a class are chosen. BtnOk_Click relies
        ' on this Enabled flag for that check.
        If ArrT(1) = "0" Or ArrT(2) = "0" Then
            '至少有一个不可以
            ChkMain.Enabled = False
            Exit Sub
        End If
        ChkMain.Enabled = True
        ChkMain.ToolTip = ""
        '数组的内容
        ArrT(3) = "" '表示老师原有的
        ArrT(4) = "" '表示班级原有的
        Dim Tsql As String
        Dim TempName As String = "SkyCourse"
        ' One query fetches every course row of the teacher or of the class. The two in-memory
        ' Select calls below then split the rows apart, and a row matching both appears in both
        ' sets.
        Tsql = "Select * From " & TempName & " Where UserID='" & Replace(ArrT(1), "'", "''") & _
        "' Or SkyClass='" & Replace(ArrT(2), "'", "''") & "' order by ID Desc"
        '检索教师所有的课程
        Dim MyDataset As New DataSet
        Dim DRow() As DataRow
        Dim 分解1(), 分解3() As String
        Dim i, J, K As Integer
        Dim 分解2(), 分解4() As String
        MyDataset = CreateDataSet(Tsql, TempName)
        ' With no rows, the grid stays enabled with all 56 slots free.
        If MyDataset.Tables(TempName).Rows.Count = 0 Then '无信息,直接退出
            Exit Sub
        End If
        'ArrT(3)是老师的字符串,ArrT(4)是班级的时间表方案
        DRow = MyDataset.Tables(TempName).Select("UserID='" & Replace(ArrT(1), "'", "''") & "'") '第一个日期号是教师
        If DRow.Length = 0 Then GoTo Judge2

        For i = 0 To UBound(DRow)
            ' SkyCT values of "0" are skipped. The others are appended with SkyCourseD after each,
            ' and the trailing separator is trimmed off below.
            If CStr(DRow(i)("SkyCT")) <> "0" Then
                ArrT(3) = ArrT(3) & DRow(i)("SkyCT") & SkyCourseD
            End If
        Next i
        ArrT(3) = ArrT(3).Trim(SkyCourseD) '删掉最后那个符号
        ArrT(1) = ArrT(3)

' Reached directly when the teacher has no rows, which leaves ArrT(3) empty so the teacher pass
' below is skipped.
Judge2:
        DRow = MyDataset.Tables(TempName).Select("SkyClass='" & Replace(ArrT(2), "'", "''") & "'")
        ' Jumps past the class collection when the class has no rows, leaving ArrT(4) empty.
        If DRow.Length = 0 Then GoTo Judge3
        For i = 0 To UBound(DRow)
            If CStr(DRow(i)("SkyCT")) <> "0" Then
                ArrT(4) = ArrT(4) & DRow(i)("SkyCT") & SkyCourseD
            End If
        Next
        ArrT(4) = ArrT(4).Trim(SkyCourseD) '删掉最后那个符号
        ArrT(2) = ArrT(4)

Judge3:
        '分解数字型的字符串到课程表中
        Dim Tstr As String '临时
        If ArrT(3) <> "" Then
            Tstr = ArrT(1)
            分解1 = Tstr.Split(SkyCourseD)
            For i = 0 To UBound(分解1)
                Tstr = 分解1(i)
                分解2 = Tstr.Split(SkyCourseX)
                For K = 0 To UBound(分解2) '分解间隔符号
                    '取得周几,第几节课
                    Tstr = 分解2(0)
                    For J = 0 To ChkMain.Items.Count - 1
                        ' A matching item is marked as taken by setting its Value to "0". Once
                        ' that happens, later passes cannot match it again.
                        If ChkMain.Items(J).Value = Tstr Then
                            '找到对应的数字了
                            ChkMain.Items(J).Value = "0"
                            ' Teacher bookings are drawn in red, with a hover title listing the
                            ' course name, number and teacher. gotTopic shortens the visible name
                            ' to 8.
                            Tsql = "<Font Color='#FF0000' title='课程名称:" & HtmlText(分解2(2)) & "|课程编号:" & _
                            HtmlText(分解2(1)) & "|开课教师:" & HtmlText(分解2(3)) & "'>"
                            Tsql = Tsql & gotTopic(分解2(2), 8) & "</Font>"
                            ChkMain.Items(J).Text = Tsql
                        End If
                    Next
                Next
            Next
        End If
        ' Class bookings are processed second. A period already taken by the teacher therefore
        ' stays red, and only periods busy for the class alone turn blue.
        If ArrT(4) <> "" Then

            Tstr = ArrT(2)
            分解3 = Tstr.Split(SkyCourseD)
            For i = 0 To UBound(分解3)
                Tstr = 分解3(i)
                分解4 = Tstr.Split(SkyCourseX)
                For K = 0 To UBound(分解4) '分解间隔符号
                    '取得周几,第几节课
                    Tstr = 分解4(0)
                    For J = 0 To ChkMain.Items.Count - 1
                        If ChkMain.Items(J).Value = Tstr Then
                            '找到对应的数字了
                            ChkMain.Items(J).Value = "0"
                            Tsql = "<Font Color='#0000FF' title='课程名称:" & HtmlText(分解4(2)) & "|课程编号:" & _
                            HtmlText(分解4(1)) & "|开课教师:" & HtmlText(分解4(3)) & "'>"
                            Tsql = Tsql & gotTopic(分解4(2), 8) & "</Font>"
                            ChkMain.Items(J).Text = Tsql
                        End If
                    Next
                Next
            Next
        End If
    End Sub

    '节数的选择
    Private Sub DrpHow_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrpHow.SelectedIndexChanged
        '选择了一定的数目
        Dim How As Integer = DrpHow.Items(DrpHow.SelectedIndex).Value
        Dim i As Integer
        If How = 0 Then Exit Sub '为零,直接退出
        Dim ArrT(56) As String
        Dim TCount As Integer = 0
        '首先取得已经设置的数目
        For i = 0 To ChkMain.Items.Count - 1
            ' A Value of "0" marks a taken slot. Each free slot value goes into ArrT at positions
            ' 1 to TCount in grid order, so at most 56 positions are used.
            If ChkMain.Items(i).Value <> 0 Then
                TCount = TCount + 1
                ArrT(TCount) = ChkMain.Items(i).Value.Trim
            End If
        Next
        ' GetNum can draw only as many distinct numbers as there are values from 1 to TCount, so
        ' this check keeps How within the free count.
        If How > TCount Then
            LiteralScript.Text = ShowMessage("对不起,您选择的节数,超过了本次可以开设的课时数目!\n" & _
            "本次目前只能在开 " & TCount.ToString & "课时课程!")
            Exit Sub
        End If

        Dim SkyHow() As Integer
        ReDim SkyHow(How)
        Dim STR As String
        '循环所有的ChkMain
        For i = 0 To ChkMain.Items.Count - 1
            ChkMain.Items(i).Selected = False ''默认都不选择
        Next
        ' SkyHow holds How distinct positions into ArrT. For example, with 50 free slots and How =
        ' 3, it might give 7, 22 and 41, and the grid items holding those values get ticked.
        ' Earlier ticks were cleared above.
        SkyHow = GetNum(How, CStr(TCount)) '随机获取相应的数字
        For i = 1 To How
            STR = ArrT(SkyHow(i)).ToString
            ' TCount is reused here as the loop index, since its free-slot count is no longer
            ' needed.
            For TCount = 0 To ChkMain.Items.Count - 1
                If ChkMain.Items(TCount).Value = STR Then
                    '找到了
                    ChkMain.Items(TCount).Selected = True
                    Exit For
                End If
            Next
        Next
    End Sub

    Private Function GetNum(ByVal How As Integer, ByVal S As String) As Integer()
        'How是要获取的数目,S是几,比如要选择10中几
        Dim i, Tnum, J As Integer
        Dim Judge As Boolean
        Dim Arr(How) As Integer
        ' Arr is used from index 1. Each draw is an integer from 1 to S. A value already in
        ' Arr(1..i) decrements i, so the same position is drawn again, giving How distinct
        ' numbers. The caller must keep How at most S, or no unused value would remain.
        For i = 1 To How
            ' Randomize reseeds from the system timer on every draw.
            Randomize()
            Tnum = Int(Rnd() * CType(S, Double) + 1)
            Judge = False
            If Tnum = 0 Then
                Judge = True
            Else
                For J = 1 To i
                    If Arr(J) = Tnum Then
                        '已有了
                        Judge = True
                        Exit For
                    End If
                Next
            End If
            If Judge Then
                i = i - 1
            Else
                Arr(i) = Tnum
            End If
        Next
        GetNum = Arr
    End Function

    '添加到数据库中

    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        '添加
        If DropTerm.Items(DropTerm.SelectedIndex).Value = "0" Then
            LiteralScript.Text = ShowMessage("请选择开课的学期等信息") : Exit Sub
        End If
        ' A disabled grid means the teacher or the class is still the placeholder, as set by
        ' InitCourseTable.
        If ChkMain.Enabled = False Then
            LiteralScript.Text = ShowMessage("请选择开课的时间和班级等信息") : Exit Sub
        End If
        Dim SkyHow As String = DrpHow.Items(DrpHow.SelectedIndex).Value
        If SkyHow = "0" Then
            LiteralScript.Text = ShowMessage("请选择开课的节数") : Exit Sub
        End If
        Dim i As Integer = 0
        Dim j As Integer
        ' Counts ticked periods that are still free. Ticked items whose Value is "0" are already
        ' booked and do not count.
        For j = 0 To ChkMain.Items.Count - 1
            If ChkMain.Items(j).Selected = True Then
                If Not ChkMain.Items(j).Value = "0" Then
                    i = i + 1
                End If
            End If
        Next
        '检验数目
        If i <> CType(SkyHow, Integer) Then
            LiteralScript.Text = ShowMessage("请开课的节数和课时数量不符\n或者您选择了已经开课的课时了!")
            Exit Sub
        End If
        Dim ArrSql(20) As String '放置数字的数组
        ' ArrSql is used from index 1. The course number is the teacher-based code built when the
        ' teacher was chosen.
        ArrSql(1) = TxtAddNum.Text.ToString '课程编号
        ArrSql(2) = TxtCName.Text.ToString '课程名称
        ArrSql(3) = TxtNote.Text.ToString  '课程描述
        ArrSql(4) = DropTeacher.Items(DropTeacher.SelectedIndex).Value.ToString '教师编号
        ArrSql(5) = DropTeacher.Items(DropTeacher.SelectedIndex).Text.ToString '教师名称
        ArrSql(6) = DropTerm.Items(DropTerm.SelectedIndex).Value.ToString '主学期编号
        ' The department comes from DrpSearch, the class side, not from DrpYx.
        ArrSql(7) = DrpSearch.Items(DrpSearch.SelectedIndex).Value.ToString '院系编号
        ArrSql(8) = DrpBj.Items(DrpBj.SelectedIndex).Value.ToString '班级编号
        ' The room is stored by its display text rather than its value.
        ArrSql(9) = DrpRoom.Items(DrpRoom.SelectedIndex).Text.ToString '教室编号
        ArrSql(10) = DrpHow.Items(DrpHow.SelectedIndex).Value  '开课数目

        Dim SkyT() As String
        ReDim SkyT(CType(ArrSql(10), Integer))
        i = 0
        Dim STR, STR2 As String
        STR = ""
        STR2 = ""
        For j = 0 To ChkMain.Items.Count - 1
            If ChkMain.Items(j).Selected = True And Not ChkMain.Items(j).Value = "0" Then
                '被选择
                i = i + 1
                SkyT(i) = ChkMain.Items(j).Value
                ' Each ticked free period becomes slot, course number, course name, teacher name
                ' and room, joined by SkyCourseX, and entries are joined by SkyCourseD.
                ' InitCourseTable reads fields 0 to 3 of this layout.
                STR = SkyT(i) & SkyCourseX & ArrSql(1) & SkyCourseX & ArrSql(2)
                STR = STR & SkyCourseX & ArrSql(5) & SkyCourseX & ArrSql(9)
                STR2 = STR2 & STR & SkyCourseD
            End If
        Next
        STR2 = STR2.Trim(SkyCourseD)
        Dim Tsql, TempName As String
        TempName = "SkyCourse"
        ' Every text value is quoted with single quotes doubled, while SkyCHow is written as a
        ' bare integer.
        Tsql = "Insert Into " & TempName & "(SkyCID,SkyCName,SkyCNote,UserID,UserName,SkyTerm,SkyDiD,"
        Tsql = Tsql & "SkyClass,SkyRoom,SkyCT,SkyCHow) Values(" & "'" & Replace(ArrSql(1), "'", "''") & "','" & Replace(ArrSql(2), "'", "''") & "','" & _
        Replace(ArrSql(3), "'", "''") & "','" & Replace(ArrSql(4), "'", "''") & "','" & Replace(ArrSql(5), "'", "''") & "','" & Replace(ArrSql(6), "'", "''") & "','" & Replace(ArrSql(7), "'", "''") & "','" & _
        Replace(ArrSql(8), "'", "''") & "','" & Replace(ArrSql(9), "'", "''") & "','" & Replace(STR2, "'", "''") & "'," & CType(ArrSql(10), Integer).ToString & ")"
        ' A return of 0 from XCSqlOpr is treated as success, and only then is the teacher counter
        ' advanced.
        i = XCSqlOpr(Tsql)
        If i = 0 Then
            TempName = "SkyTeacher"
            ' Writes the ToolTip value saved in DropTeacher_SelectedIndexChanged, so the next
            ' course for this teacher gets the following number.
            Tsql = "Update " & TempName & " Set SkyAutoNum=" & TxtAddNum.ToolTip.ToString & " Where UserID='" & Replace(ArrSql(4), "'", "''") & "'"
            XCSqlOpr(Tsql)
            ' Shows the success message and sends the browser to Admin_Course.aspx.
            LiteralScript.Text = ShowMess("增加课程成功", "Admin_Course.aspx")
            UserOprLog("增加课程成功", "Name=" & ArrSql(1).ToString)
        Else
            LiteralScript.Text = ShowMessage("增加失败!\n您可能有的数据没有填写或数据不干净!")
        End If

    End Sub
End Class
