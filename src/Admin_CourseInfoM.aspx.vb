' Edits one existing SkyCourse row, chosen by the ID query value. The first request fills the
' term, department, room, period-count and weekly grid controls, then loads the row into them and
' locks department and teacher. InitCourseTable marks the weekly grid ChkMain from the SkyCT
' schedule strings of the chosen teacher and class: it checks the edited course's own slots and
' sets the Value of slots held by other courses to "0". DrpHow can pick free slots at random
' through GetNum. BtnOk_Click checks the choices, rebuilds SkyCT and updates the row whose ID is
' carried in TxtAddNum.ToolTip.
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports SchoolJw.JwPub.SchoolJwCode
''' <summary>
''' TName, SQL, SkyTermID, SkyCourseD and SkyCourseX are used below without local declaration, so
''' they come from SchoolJwSoft or the imported SchoolJwCode module.
''' </summary>
Public Class Admin_CourseInfoM
    Inherits SchoolJwSoft



#Region " Web 窗体设计器生成的代码 "
    Protected WithEvents DrpBj As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DrpSearch As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Shows the course code (SkyCID), while its ToolTip carries the SkyCourse row ID that
    ''' BtnOk_Click puts in the Update's Where clause.
    ''' </summary>
    Protected WithEvents TxtAddNum As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Output target for the strings returned by ShowMessage and ShowMess.
    ''' </summary>
    Protected WithEvents LiteralScript As System.Web.UI.WebControls.Literal
    Protected WithEvents DropTerm As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DrpYx As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DropTeacher As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Number of periods for the course, 0 to 56; 0 means none chosen and blocks saving.
    ''' </summary>
    Protected WithEvents DrpHow As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Weekly grid of 56 cells whose Value is the day digit followed by the period digit, so "35"
    ''' is day 3, period 5; a Value of "0" marks a slot taken by another course.
    ''' </summary>
    Protected WithEvents ChkMain As System.Web.UI.WebControls.CheckBoxList
    Protected WithEvents TxtCName As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtNote As System.Web.UI.WebControls.TextBox
    Protected WithEvents BtnOk As System.Web.UI.WebControls.Button
    Protected WithEvents DrpRoom As System.Web.UI.WebControls.DropDownList

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '不要使用代码编辑器修改此行代码。
        InitializeComponent()
    End Sub
#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        If Not Page.IsPostBack Then
            Sql2008()
            ' If the client-side SkyCourse function returns false, the browser cancels the submit,
            ' so BtnOk_Click does not run.
            BtnOk.Attributes.Add("onclick", "return SkyCourse()")
            ' Order matters: every list must be filled, and InitHowCourse must build the grid,
            ' before InitCourseInfo selects stored values and marks the grid.
            SkyInitDepart()
            SkyInitRoom(DrpRoom)
            InitHowCourse()
            ' InitCourseInfo passes the filtered value through Val, so "12abc" reads row 12 and a
            ' non-numeric ID reads ID 0.
            InitCourseInfo(SkyReplaceBad(Request.QueryString("ID")))
        End If


    End Sub
    ''' <summary>
    ''' Selects each stored value by matching item Values; when a stored value is not in a list,
    ''' ClearSelection leaves that dropdown on its first item. Nothing is changed when no row
    ''' matches.
    ''' </summary>
    Private Function InitCourseInfo(ByVal ID As String)
        Dim TName As String = "SkyCourse"
        Dim SQL As String = "Select * from " & TName & " Where ID=" & Val(ID).ToString
        Dim Dt As New DataTable
        Dt = CreateDataTable(SQL, TName)
        If Dt.Rows.Count <> 0 Then
            TxtAddNum.Text = XcIsDBNull(Dt.Rows(0).Item("SkyCID"))
            TxtCName.Text = XcIsDBNull(Dt.Rows(0).Item("SkyCName"))
            ' Keeps the row ID for BtnOk_Click; the code becomes read-only, so an edit cannot
            ' change SkyCID.
            TxtAddNum.ToolTip = ID.ToLower
            TxtAddNum.ReadOnly = True
            Dim vDid, Did As String
            Dim Drp As New DropDownList
            vDid = XcIsDBNull(Dt.Rows(0).Item("SkyTerm"))
            ' Replaces the default term chosen by SkyInitDepart with the course's stored term.
            Drp = DropTerm : Drp.ClearSelection()
            Dim i As Integer

            For i = 0 To Drp.Items.Count - 1
                If Drp.Items(i).Value = vDid Then
                    Drp.Items(i).Selected = True : Exit For
                End If
            Next

            vDid = XcIsDBNull(Dt.Rows(0).Item("SkyDID"))
            Did = vDid

            ' SkyInitDepart put the same ListItem objects into DrpSearch and DrpYx, so selecting
            ' here also selects the department in DrpSearch on this request; BtnOk_Click later
            ' reads DrpSearch as SkyDid.
            Drp = DrpYx : Drp.ClearSelection()
            For i = 0 To Drp.Items.Count - 1
                If Drp.Items(i).Value = vDid Then
                    Drp.Items(i).Selected = True : Exit For
                End If
            Next
            ' Disabled dropdowns post no change, so their handlers cannot rebuild the teacher list
            ' or the course code during an edit.
            Drp.Enabled = False
            ' Teachers must be loaded for this department before the stored UserID can be
            ' selected. Did keeps the department for InitClass because vDid is reused.
            InitTeacher(vDid)
            vDid = XcIsDBNull(Dt.Rows(0).Item("UserID"))

            Drp = DropTeacher : Drp.ClearSelection()
            ' A teacher no longer listed under this department is added from the stored UserName,
            ' so the course still shows its teacher.
            If Drp.Items.FindByValue(vDid) Is Nothing Then Drp.Items.Add(New ListItem(XcIsDBNull(Dt.Rows(0).Item("UserName")), vDid))
            For i = 0 To Drp.Items.Count - 1
                If Drp.Items(i).Value = vDid Then
                    Drp.Items(i).Selected = True : Exit For
                End If
            Next
            Drp.Enabled = False
            InitClass(Did)
            vDid = XcIsDBNull(Dt.Rows(0).Item("SkyClass"))

            Drp = DrpBj : Drp.ClearSelection()
            For i = 0 To Drp.Items.Count - 1
                If Drp.Items(i).Value = vDid Then
                    Drp.Items(i).Selected = True : Exit For
                End If
            Next

            vDid = XcIsDBNull(Dt.Rows(0).Item("SkyCHow"))
            Drp = DrpHow : Drp.ClearSelection()
            For i = 0 To Drp.Items.Count - 1
                If Drp.Items(i).Value = vDid Then
                    Drp.Items(i).Selected = True : Exit For
                End If
            Next

            vDid = XcIsDBNull(Dt.Rows(0).Item("SkyRoom"))
            Drp = DrpRoom : Drp.ClearSelection()
            For i = 0 To Drp.Items.Count - 1
                If Drp.Items(i).Value = vDid Then
                    Drp.Items(i).Selected = True : Exit For
                End If
            Next


            TxtNote.Text = XcIsDBNull(Dt.Rows(0).Item("SkyCNote"))
            ' Runs last because it reads the selected teacher and class and the TxtAddNum.Text
            ' just set above.
            InitCourseTable()

        End If
    End Function
    '初始化次数的
    Private Sub InitHowCourse()
        DrpHow.Items.Clear()
        Dim i As Integer
        ' 57 choices, 0 to 56, matching the 56 cells InitWeek creates; 0 is the "none" choice.
        For i = 0 To 56
            Dim litem As New ListItem
            litem.Text = i.ToString & "节"
            litem.Value = i.ToString
            DrpHow.Items.Add(litem)
        Next
        InitWeek()
    End Sub
    ''' <summary>
    ''' T of 0 gives a weekday label for i (1 to 6, anything else Sunday, so 3 gives "星期三 "). Any
    ''' other T gives a period label such as "第5节"; InitWeek uses only the period form.
    ''' </summary>
    Private Function NumToDatestr(ByVal T As Integer, ByVal i As Integer) As String
        Dim Star As String
        If T = 0 Then
            Select Case i
                Case 1
                    Star = "一"
                Case 2
                    Star = "二"
                Case 3
                    Star = "三"
                Case 4
                    Star = "四"
                Case 5
                    Star = "五"
                Case 6
                    Star = "六"
                Case Else
                    Star = "日"
            End Select
            Star = "星期" & Star & " "
        Else
            Star = "第" & i.ToString & "节"
        End If
        Return Star
    End Function

    Private Sub SkyInitDepart()
        ' Assigns the inherited TName and SQL members rather than locals.
        TName = "SkyDepartMent" : SQL = "Select * From " & TName & "  Order by ShowID Asc"
        Dim lintem As ListItem
        Dim Ds As New DataSet
        Ds = CreateDataSet(SQL, TName)
        Dim i As Integer
        If Ds.Tables(TName).Rows.Count <> 0 Then
            ' Both department lists are cleared and refilled only when the table has rows.
            DrpSearch.Items.Clear() : DrpYx.Items.Clear()
            lintem = New ListItem
            lintem.Text = "请选择院系" : lintem.Value = "0"
            DrpSearch.Items.Add(lintem)
            DrpYx.Items.Add(lintem)
            For i = 0 To Ds.Tables(TName).Rows.Count - 1
                lintem = New ListItem
                lintem.Text = Ds.Tables(TName).Rows(i).Item("SkyDepart") : lintem.Value = Ds.Tables(TName).Rows(i).Item("SkyDID")
                ' One ListItem instance goes into both lists, so its Selected state is shared by
                ' DrpSearch and DrpYx within a request.
                DrpSearch.Items.Add(lintem) : DrpYx.Items.Add(lintem)
            Next
        End If
        '学期部分
        DropTerm.Items.Clear()
        ' The term list is rebuilt whether or not any departments exist.
        lintem = New ListItem
        lintem.Text = "请选择学期" : lintem.Value = "0"
        DropTerm.Items.Add(lintem)
        TName = "SkyTerm" : SQL = "Select * From " & TName & " Order by ShowID Asc"
        Ds = CreateDataSet(SQL, TName)
        For i = 0 To Ds.Tables(TName).Rows.Count - 1
            lintem = New ListItem
            lintem.Text = Ds.Tables(TName).Rows(i).Item("Skyterm") : lintem.Value = Ds.Tables(TName).Rows(i).Item("ID")
            DropTerm.Items.Add(lintem)
        Next
        '获取默认的选择学期
        Dim j As Integer
        ' Selects the term whose ID equals SkyTermID, ignoring case; with no match the placeholder
        ' stays selected.
        For j = 0 To DropTerm.Items.Count - 1
            If DropTerm.Items(j).Value.ToLower = SkyTermID.ToLower Then
                DropTerm.ClearSelection()
                DropTerm.Items(j).Selected = True
                Exit For
            End If
        Next
    End Sub
    Private Sub DrpSearch_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrpSearch.SelectedIndexChanged
        Dim SELValue As String
        SELValue = DrpSearch.Items(DrpSearch.SelectedIndex).Value.Trim
        ' Classes follow the department chosen in DrpSearch.
        InitClass(SELValue)
        InitCourseTable() '班级已回到请选择, 课程表随之停用
    End Sub

    ''' <summary>
    ''' Rebuilds DrpBj with a placeholder of value "0" and then the department's classes, newest ID
    ''' first; a department of "0" leaves only the placeholder. Errors are written into the response
    ''' instead of raised, leaving any items already added.
    ''' </summary>
    Private Function InitClass(ByVal did As String)
        Try
            DrpBj.Items.Clear()
            Dim lintem As New ListItem
            lintem.Text = "请选择班级" : lintem.Value = "0"
            DrpBj.Items.Add(lintem)
            If did = "0" Then
                Exit Function
            End If
            Dim i As Integer
            Dim TName As String = "SkyClass"
            Dim SQL As String = "Select * From " & TName & " Where SkyDID='" & SqlStr(did) & "' Order by ID Desc"
            Dim Ds As New DataSet
            Ds = CreateDataSet(SQL, TName)
            For i = 0 To Ds.Tables(TName).Rows.Count - 1
                lintem = New ListItem
                lintem.Text = Ds.Tables(TName).Rows(i).Item("SkyCName") : lintem.Value = Ds.Tables(TName).Rows(i).Item("SkyCID")
                DrpBj.Items.Add(lintem)
            Next
        Catch ex As Exception
            Response.Write(ex.ToString)
        End Try


    End Function

    ''' <summary>
    ''' Same pattern as InitClass for DropTeacher, matching SkyTeacher.SkyDepart; the placeholder
    ''' value "0" later disables the grid in InitCourseTable.
    ''' </summary>
    Private Function InitTeacher(ByVal did As String)
        Try
            DropTeacher.Items.Clear()
            Dim lintem As New ListItem
            lintem.Text = "请选择教师" : lintem.Value = "0"
            DropTeacher.Items.Add(lintem)
            If did = "0" Then
                Exit Function
            End If
            Dim i As Integer
            Dim TName As String = "SkyTeacher"
            Dim SQL As String = "Select * From " & TName & " Where SkyDepart='" & SqlStr(did) & "' Order by ID Desc"

            Dim Ds As New DataSet
            Ds = CreateDataSet(SQL, TName)
            For i = 0 To Ds.Tables(TName).Rows.Count - 1
                lintem = New ListItem
                lintem.Text = Ds.Tables(TName).Rows(i).Item("UserName") : lintem.Value = Ds.Tables(TName).Rows(i).Item("UserID")
                DropTeacher.Items.Add(lintem)
            Next
        Catch ex As Exception
            Response.Write(ex.ToString)
        End Try


    End Function

    ''' <summary>
    ''' Only the teacher list is rebuilt here; the grid is left as it was.
    ''' </summary>
    Private Sub DrpYx_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrpYx.SelectedIndexChanged
        Dim SELValue As String
        SELValue = DrpYx.Items(DrpYx.SelectedIndex).Value.Trim
        InitTeacher(SELValue)
    End Sub

    ''' <summary>
    ''' Proposes a course code: the teacher's SkyAutoNum plus one, padded to four digits and
    ''' appended to the teacher ID. For SkyAutoNum 41 the suffix is "0042", and the unpadded "42"
    ''' replaces TxtAddNum.ToolTip.
    ''' </summary>
    Private Sub DropTeacher_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DropTeacher.SelectedIndexChanged
        Dim TeacherId As String
        TeacherId = DropTeacher.Items(DropTeacher.SelectedIndex).Value.Trim
        '        Get TeacherID From Drp
        Dim TName As String = "SkyTeacher"
        Dim SQL As String = "Select * From " & TName & " Where UserID='" & SqlStr(TeacherId.ToString) & "'"
        Dim Ds As New DataSet
        Ds = CreateDataSet(SQL, TName)
        If Ds.Tables(TName).Rows.Count <> 0 Then
            Dim NewID As String = CStr(CInt(Ds.Tables(TName).Rows(0).Item("SkyAutoNum")) + 1)
            TxtAddNum.ToolTip = NewID
            NewID = NumTostr(CInt(NewID)) : TxtAddNum.Text = TeacherId & NewID
        End If
        Ds.Dispose()
        ' The grid is marked again because InitCourseTable compares schedule entries against the
        ' new code.
        InitCourseTable()
    End Sub


    Private Sub DrpBj_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrpBj.SelectedIndexChanged
        InitCourseTable()
    End Sub
    ''' <summary>
    ''' Left-pads with zeros to four digits (7 gives "0007", 123 gives "0123"); numbers of five or
    ''' more digits come back unchanged.
    ''' </summary>
    Private Function NumTostr(ByVal I As Integer) As String
        Dim Str As String
        Str = I.ToString
        Select Case Str.Length
            Case 1
                Str = "000" & Str
            Case 2
                Str = "00" & Str
            Case 3
                Str = "0" & Str
            Case 4
                Str = "" & Str
        End Select

        Return Str
    End Function

    ''' <summary>
    ''' Rebuilds 56 unmarked cells in day order: day 1 periods 1 to 8, then day 2, and so on, each
    ''' labelled by period only.
    ''' </summary>
    Private Sub InitWeek()
        '清空
        ChkMain.Items.Clear()
        Dim i, j As Integer
        For i = 1 To 7
            For j = 1 To 8
                Dim iItem As New ListItem()
                iItem.Text = NumToDatestr(1, j)
                ' Day and period are each one digit, so every Value has two characters and is
                ' unique.
                iItem.Value = i.ToString & j.ToString
                ChkMain.Items.Add(iItem)
            Next
        Next

    End Sub
    ''' <summary>
    ''' Loads every SkyCourse row for the selected teacher or the selected class and joins their
    ''' SkyCT strings. For each schedule entry it then finds the grid cell with the same slot value.
    ''' </summary>
    Private Sub InitCourseTable()
        InitWeek() '先恢复课程表, 清掉上一个班级留下的标记
        Dim TeachBj(10) As String
        TeachBj(1) = DropTeacher.Items(DropTeacher.SelectedIndex).Value.Trim '老师
        TeachBj(2) = DrpBj.Items(DrpBj.SelectedIndex).Value.Trim '班级
        Dim i, j, k As Integer
        Dim vcid As String = TxtAddNum.Text.ToLower
        ' Without both a teacher and a class the grid is disabled, which BtnOk_Click treats as
        ' missing data.
        If TeachBj(1) = "0" Or TeachBj(2) = "0" Then
            ChkMain.Enabled = False
            Exit Sub
        Else
            ChkMain.Enabled = True
            ChkMain.ToolTip = ""
            Dim TName, SQL As String
            Dim DR As DataRow()
            TName = "SkyCourse"
            SQL = "Select * From " & TName & " Where UserID='" & SqlStr(TeachBj(1)) & "' Or SkyClass='" & SqlStr(TeachBj(2)) & "' order by ID Desc"
            Dim Ds As New DataSet
            Ds = CreateDataSet(SQL, TName)
            Dim Str As String
            If Ds.Tables(TName).Rows.Count <> 0 Then
                TeachBj(3) = ""
                TeachBj(4) = ""
                ' Rows are split in memory: teacher rows feed TeachBj(3) and class rows
                ' TeachBj(4); a row matching both is used in both passes.
                DR = Ds.Tables(TName).Select("UserID='" & TeachBj(1) & "'")
                If DR.Length <> 0 Then
                    For i = 0 To UBound(DR)
                        ' A SkyCT of "0" holds no slots and is skipped; the trailing SkyCourseD is
                        ' trimmed off after the loop.
                        If CStr(DR(i).Item("SkyCT")) <> "0" Then
                            TeachBj(3) = TeachBj(3) & DR(i).Item("SkyCT") & SkyCourseD.ToString
                        End If
                    Next
                    TeachBj(3) = TeachBj(3).Trim(SkyCourseD.ToString)
                    TeachBj(1) = TeachBj(3)
                End If
                DR = Ds.Tables(TName).Select("SkyClass='" & TeachBj(2) & "'")
                If DR.Length <> 0 Then
                    For i = 0 To UBound(DR)
                        If CStr(DR(i).Item("SkyCT")) <> "0" Then
                            TeachBj(4) = TeachBj(4) & DR(i).Item("SkyCT") & SkyCourseD.ToString
                        End If
                    Next
                    TeachBj(4) = TeachBj(4).Trim(SkyCourseD.ToString)
                    TeachBj(2) = TeachBj(4)
                End If
                If TeachBj(3) <> "" Then
                    Dim Teach() As String
                    Str = TeachBj(1)
                    Teach = Str.Split(SkyCourseD.ToString)
                    For j = 0 To UBound(Teach)
                        Str = Teach(j)
                        Dim Sublist() As String
                        ' Each entry holds slot, course code, name, teacher name and room
                        ' separated by SkyCourseX, in the order BtnOk_Click writes them.
                        Sublist = Str.Split(SkyCourseX.ToString)
                        For i = 0 To UBound(Sublist)
                            Str = Sublist(0)
                            For k = 0 To ChkMain.Items.Count - 1
                                If ChkMain.Items(k).Value = Str Then
                                    ' A slot of the edited course (same code, compared in lower
                                    ' case) is checked and shown in green. A slot of any other
                                    ' course gets Value "0", so DrpHow and BtnOk_Click treat it as
                                    ' taken, and it is shown in red.
                                    If vcid = Sublist(1).ToLower Then
                                        ChkMain.Items(k).Selected = True
                                        ' The cell text is the name shortened by gotTopic to 8;
                                        ' the full name, code and teacher go in the title tooltip,
                                        ' each passed through HtmlText.
                                        Str = "<Font Color='#00FF00' title='课程名称:" & HtmlText(Sublist(2)) & "|课程编号:" & HtmlText(Sublist(1)) & "|开课教师:" & HtmlText(Sublist(3)) & "'>"
                                        Str = Str + (HtmlText(gotTopic(Sublist(2), 8)) + "</Font>")
                                    Else
                                        ' Once set to "0", the cell no longer matches later
                                        ' entries, so the first other course that claims a slot
                                        ' keeps the label.
                                        ChkMain.Items(k).Value = "0"
                                        Str = "<Font Color='#FF0000' title='课程名称:" & HtmlText(Sublist(2)) & "|课程编号:" & HtmlText(Sublist(1)) & "|开课教师:" & HtmlText(Sublist(3)) & "'>"
                                        Str = Str + (HtmlText(gotTopic(Sublist(2), 8)) + "</Font>")
                                    End If
                                    ChkMain.Items(k).Text = Str
                                End If
                            Next
                        Next
                    Next
                End If
                ' The class pass repeats the teacher pass but shows other courses in blue. Cells
                ' already set to "0" by the teacher pass keep their red label, so another course
                ' of this class in slot "24" turns blue only if no other course of the teacher
                ' holds "24".
                If TeachBj(4) <> "" Then
                    Dim Teach() As String
                    Str = TeachBj(2)
                    Teach = Str.Split(SkyCourseD.ToString)

                    For j = 0 To UBound(Teach)
                        Str = Teach(j)
                        Dim Sublist() As String
                        Sublist = Str.Split(SkyCourseX.ToString)
                        For i = 0 To UBound(Sublist)
                            Str = Sublist(0)
                            For k = 0 To ChkMain.Items.Count - 1
                                If ChkMain.Items(k).Value = Str Then
                                    If vcid = Sublist(1).ToLower Then
                                        ChkMain.Items(k).Selected = True
                                        Str = "<Font Color='#00FF00' title='课程名称:" & HtmlText(Sublist(2)) & "|课程编号:" & HtmlText(Sublist(1)) & "|开课教师:" & HtmlText(Sublist(3)) & "'>"
                                        Str = Str + (HtmlText(gotTopic(Sublist(2), 8)) + "</Font>")
                                    Else
                                        ChkMain.Items(k).Value = "0"
                                        Str = "<Font Color='#0000FF' title='课程名称:" & HtmlText(Sublist(2)) & "|课程编号:" & HtmlText(Sublist(1)) & "|开课教师:" & HtmlText(Sublist(3)) & "'>"
                                        Str = Str + (HtmlText(gotTopic(Sublist(2), 8)) + "</Font>")
                                    End If
                                    ChkMain.Items(k).Text = Str
                                End If
                            Next
                        Next
                    Next
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Picks How free cells at random. Slot values of cells whose Value is not "0" go into
    ''' CodeBj(1..g), and GetNum picks How distinct positions among them. With 30 free cells and How
    ''' 4 the picks might be positions 5, 17, 2 and 29, each mapped back to its slot.
    ''' </summary>
    Private Sub DrpHow_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrpHow.SelectedIndexChanged
        Dim How, i, j, g As Integer, CodeBj(56) As String
        How = CInt(DrpHow.Items(DrpHow.SelectedIndex).Value)
        If How = 0 Then
            Exit Sub
        End If
        For i = 0 To ChkMain.Items.Count - 1
            ' In a single-line If, both statements after Then depend on the condition; the
            ' two-digit Value is compared with 0 as a number.
            If ChkMain.Items(i).Value <> 0 Then g = g + 1 : CodeBj(g) = ChkMain.Items(i).Value.Trim
        Next
        ' The edited course's own cells keep their slot values, so they count as free and can be
        ' picked again.
        If How > g Then
            LiteralScript.Text = ShowMessage("对不起,您选择的节数,超过了本次可以开设的课时数目!\n本次目前只能在开 " & g.ToString & "课时课程!")
        Else
            Dim Picked(How) As Integer, Slot As String
            For j = 0 To ChkMain.Items.Count - 1
                ChkMain.Items(j).Selected = False
            Next
            ' All checks were cleared above, so only the drawn slots end up checked. Passing g
            ' keeps the positions inside the filled part of CodeBj.
            Picked = GetNum(How, g)
            For i = 1 To How
                Slot = CodeBj(Picked(i)).ToString
                For j = 0 To ChkMain.Items.Count - 1
                    If ChkMain.Items(j).Value = Slot Then
                        ChkMain.Items(j).Selected = True
                        Exit For
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns positions 1 to How (index 0 unused) holding distinct values from 1 to S. A repeat
    ''' decrements i so that position is drawn again. The loop ends only because callers keep How
    ''' at most S. With How 3 and S 10 the result could be 7, 2, 9.
    ''' </summary>
    Private Function GetNum(ByVal How As Integer, ByVal S As String) As Integer()
        Dim Nums(How) As Integer, i As Integer, j As Integer
        For i = 1 To How
            ' Randomize reseeds from the system timer before every draw.
            Randomize()
            Dim Num As Integer, Redraw As Boolean
            ' Rnd is at least 0 and below 1, so Num runs from 1 to S.
            Num = Int(Rnd() * CDbl(S) + 1)
            Redraw = False
            If Num = 0 Then
                Redraw = True
            Else
                ' The check reaches Nums(i) itself, which is still 0 and cannot equal a Num of at
                ' least 1.
                For j = 1 To i
                    If Nums(j) = Num Then Redraw = True : Exit For
                Next
            End If
            If Redraw = True Then
                i = i - 1
            Else
                Nums(i) = Num
            End If
        Next
        Return Nums
    End Function

    ''' <summary>
    ''' Validates in order: term, grid enabled (teacher and class chosen), a period count, then
    ''' exactly that many free cells checked. The first failure shows a message and stops.
    ''' </summary>
    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Dim How As String
        If DropTerm.Items(DropTerm.SelectedIndex).Value = "0" Then
            LiteralScript.Text = ShowMessage("请选择开课的学期等信息") : Exit Sub
        End If

        If ChkMain.Enabled = False Then
            LiteralScript.Text = ShowMessage("请选择开课的时间和班级等信息") : Exit Sub
        End If
        How = DrpHow.Items(DrpHow.SelectedIndex).Value
        If How = "0" Then
            LiteralScript.Text = ShowMessage("请选择开课的节数") : Exit Sub
        End If
        Dim I As Integer : Dim D As Integer = 0
        For I = 0 To ChkMain.Items.Count - 1
            ' Checked cells with Value "0" belong to other courses and are ignored, so checking
            ' one leaves D short of How.
            If ChkMain.Items(I).Selected = True And ChkMain.Items(I).Value <> "0" Then
                D = D + 1
            End If
        Next
        If D <> CInt(How) Then
            LiteralScript.Text = ShowMessage("请开课的节数和课时数量不符\n或者您选择了已经开课的课时了!") : Exit Sub
        End If
        '========================== 
        Dim CourseInfo(20) As String
        CourseInfo(1) = TxtAddNum.Text.ToString
        ' Row ID stored by InitCourseInfo; the Update applies Val, so an empty or non-numeric
        ' tooltip becomes ID 0.
        Dim vCID As String = TxtAddNum.ToolTip.ToLower
        CourseInfo(2) = TxtCName.Text.ToString
        CourseInfo(3) = TxtNote.Text.ToString
        CourseInfo(4) = DropTeacher.Items(DropTeacher.SelectedIndex).Value.ToString
        CourseInfo(5) = DropTeacher.Items(DropTeacher.SelectedIndex).Text.ToString
        CourseInfo(6) = DropTerm.Items(DropTerm.SelectedIndex).Value.ToString

        ' The department comes from DrpSearch, not from the disabled DrpYx.
        CourseInfo(7) = DrpSearch.Items(DrpSearch.SelectedIndex).Value.ToString
        CourseInfo(8) = DrpBj.Items(DrpBj.SelectedIndex).Value.ToString
        CourseInfo(9) = DrpRoom.Items(DrpRoom.SelectedIndex).Value.ToString
        '===========================
        CourseInfo(10) = DrpHow.Items(DrpHow.SelectedIndex).Value
        ' Sized by How; D cannot exceed How here because the count was checked above.
        Dim VTime(CInt(CourseInfo(10))) As String

        Dim TimeStr, SQL, TName As String
        D = 0
        TimeStr = ""
        For I = 0 To ChkMain.Items.Count - 1
            If ChkMain.Items(I).Selected = True And ChkMain.Items(I).Value <> "0" Then
                D = D + 1
                VTime(D) = ChkMain.Items(I).Value
                ' Rebuilds SkyCT in the format InitCourseTable reads: slot, code, name, teacher
                ' name and room joined by SkyCourseX, with entries joined by SkyCourseD. Slots
                ' "12" and "35" give two such entries, and the trailing SkyCourseD is trimmed
                ' after the loop.
                TimeStr = TimeStr & VTime(D) & SkyCourseX.ToString & CourseInfo(1) & SkyCourseX.ToString & CourseInfo(2)
                TimeStr = TimeStr & SkyCourseX.ToString & CourseInfo(5) & SkyCourseX.ToString & CourseInfo(9) & SkyCourseD.ToString
            End If
        Next
        TimeStr = TimeStr.Trim(SkyCourseD.ToString)
        '更新
        TName = "SkyCourse" : SQL = "Update " & TName & " Set SkyCName='" & SqlStr(CourseInfo(2)) & "',SkyCNote='" & SqlStr(CourseInfo(3)) & "',SkyRoom='" & SqlStr(CourseInfo(9)) & "',SkyDid='" & SqlStr(CourseInfo(7)) & "',SkyClass='" & SqlStr(CourseInfo(8)) & "',SkyCHow='" & SqlStr(CourseInfo(10)) & "',SkyCT='" & SqlStr(TimeStr) & "',SkyTerm='" & SqlStr(CourseInfo(6)) & "' Where ID=" & Val(vCID).ToString
        ' The Update passes every text value through SqlStr and leaves SkyCID and UserID
        ' unchanged. A result of 0 from XCSqlOpr counts as success; any other value shows the
        ' failure message.
        I = XCSqlOpr(SQL)
        If I = 0 Then
            UserOprLog("修改课程成功", "ID=" & vCID.ToString)
            LiteralScript.Text = ShowMess("修改课程成功", "Admin_Course.aspx")
        Else
            LiteralScript.Text = ShowMessage("修改失败!\n您可能有的数据没有填写或数据不干净!")
        End If
    End Sub

    ''' <summary>
    ''' Doubles single quotes, so it's becomes it''s inside a quoted SQL literal.
    ''' </summary>
    Private Function SqlStr(ByVal Value As String) As String
        Return Replace(Value, "'", "''")
    End Function

End Class
