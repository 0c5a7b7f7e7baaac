Imports Sky.Data
Imports Sky.Security
Imports Sky.SmallTool
Imports Sky.[Function].Upload
Imports System.Web.UI.WebControls
''' <summary>
''' Lets a user enter and bulk-edit the scores of one course offering in a paged grid. On first load
''' it reads the course details from the query string and looks up the term, SkyDID and class
''' columns in SkyCourse. When SkyScore has no rows for the course yet, it inserts one empty score
''' row per student of the class, then binds the grid. The fill buttons only change text boxes on
''' the grid page being shown, and nothing reaches the database until a save button writes every row
''' of that page back, so a fill must be followed by a save. Each grid row carries text boxes
''' Textbox1 to Textbox5, which map to ScoreZH, ScoreQM, ScoreQZ, ScoreZy and ScorePs.
''' </summary>
Public Class ScoreAdmin_ScoreInfo
    Inherits SchoolJwSoft


#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents LitTitle As System.Web.UI.WebControls.Literal
    ''' <summary>
    ''' Receives the pager output written by DataGridPage.
    ''' </summary>
    Protected WithEvents LiteralFY As System.Web.UI.WebControls.Literal
    ''' <summary>
    ''' Grid of SkyScore rows for the course. Cell 0 of each item must hold the record ID, and each
    ''' item must contain TextBox controls Textbox1 through Textbox5, which every handler looks up
    ''' by name.
    ''' </summary>
    Protected WithEvents DataArtList As System.Web.UI.WebControls.DataGrid
    Protected WithEvents LitFc As System.Web.UI.WebControls.Literal
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents BtnSearch As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Receives every alert script the page produces; a later assignment in the same request
    ''' replaces an earlier one.
    ''' </summary>
    Protected WithEvents LiteralScript As System.Web.UI.WebControls.Literal
    ''' <summary>
    ''' These literals show course details taken from the query string on first load and keep them
    ''' across postbacks through view state.
    ''' </summary>
    Protected WithEvents LiteralNum As System.Web.UI.WebControls.Literal
    Protected WithEvents LiteralClass As System.Web.UI.WebControls.Literal
    Protected WithEvents LiteralTerm As System.Web.UI.WebControls.Literal
    Protected WithEvents LiteralTeacher As System.Web.UI.WebControls.Literal
    Protected WithEvents LiteralfName As System.Web.UI.WebControls.Literal
    Protected WithEvents LiteralYx As System.Web.UI.WebControls.Literal
    Protected WithEvents BtnSave As System.Web.UI.WebControls.Button
    Protected WithEvents BtnSave1 As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' DrpSScore picks the source column by number, and that number is used as the suffix of the
    ''' Textbox name. DrpSScore1 and DrpSScore2 pick the target column for the copy and the
    ''' percentage fill. Their values must be integers because they go through CInt.
    ''' </summary>
    Protected WithEvents DrpSScore As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents Button2 As System.Web.UI.WebControls.Button
    Protected WithEvents Button3 As System.Web.UI.WebControls.Button
    Protected WithEvents Button4 As System.Web.UI.WebControls.Button
    Protected WithEvents DrpSScore2 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DrpSScore1 As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Percentage weights for the four parts, read by Button4; blank or non-numeric text counts as
    ''' 0 through Val.
    ''' </summary>
    Protected WithEvents TxtPs As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtZy As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtQZ As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtQM As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' TxtSet holds the value that Button1 copies into a column; TxTCC holds the percentage that
    ''' Button3 applies.
    ''' </summary>
    Protected WithEvents TxtSet As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxTCC As System.Web.UI.WebControls.TextBox

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '设计器所必需的。
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' All work happens only on the first request. On postbacks the grid and literals come back
    ''' from view state, so the click handlers see the values the user typed.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Me.Page.IsPostBack = False Then
            Call Sql2008()

        End If
        If Me.Page.IsPostBack = False Then
            ' Returning the client function's result from onclick cancels the postback when it
            ' returns false, so each save or fill is confirmed in the browser first.
            BtnSave.Attributes.Add("onclick", "return SkySaveDB();")
            BtnSave1.Attributes.Add("onclick", "return SkySaveDB();")
            Button1.Attributes.Add("onclick", "return SkySaveDB1();")
            Button2.Attributes.Add("onclick", "return SkySaveDB2();")
            Button3.Attributes.Add("onclick", "return SkySaveDB3();")
            Button4.Attributes.Add("onclick", "return SkySaveDB4();")
        End If
        If Page.IsPostBack = False Then
            ' Slots 0 to 7 hold the query-string values ID and a to g. Slots 8 to 10 are filled
            ' from the SkyCourse row and stay Nothing when no row matches.
            Dim SkyScore(10) As String
            Dim CourseNum As String
            Dim SkyCID As String = SkyReplaceBad(Request.QueryString("ID"))
            CourseNum = SkyReplaceBad(Request.QueryString("a"))
            LiteralNum.Text = CourseNum
            SkyScore(0) = SkyCID.ToString
            SkyScore(1) = SkyReplaceBad(Request.QueryString("a"))
            SkyScore(2) = SkyReplaceBad(Request.QueryString("b"))
            SkyScore(3) = SkyReplaceBad(Request.QueryString("c"))
            SkyScore(4) = SkyReplaceBad(Request.QueryString("d"))
            SkyScore(5) = SkyReplaceBad(Request.QueryString("e"))
            SkyScore(6) = SkyReplaceBad(Request.QueryString("f"))
            SkyScore(7) = SkyReplaceBad(Request.QueryString("g"))
            LiteralfName.Text = SkyScore(2)
            LiteralTeacher.Text = SkyScore(3)
            LiteralTerm.Text = SkyScore(4)
            LiteralYx.Text = SkyScore(5)
            LiteralClass.Text = SkyScore(6)
            Dim Tab, Str As String
            Dim CourseKey As Long
            ' A non-numeric ID leaves CourseKey at 0, so the lookup runs with ID=0. Parsing to
            ' Long also keeps arbitrary text out of this query.
            Long.TryParse(SkyCID, CourseKey)
            Tab = "SkyCourse"
            Str = "Select * From " & Tab & " Where ID=" & CourseKey.ToString
            Dim DS As New DataSet
            DS = CreateDataSet(Str, Tab)
            If DS.Tables(Tab).Rows.Count <> 0 Then
                SkyScore(8) = DS.Tables(Tab).Rows(0).Item("SkyTerm")
                SkyScore(9) = DS.Tables(Tab).Rows(0).Item("SkyDID")
                SkyScore(10) = DS.Tables(Tab).Rows(0).Item("SkyClass")
            End If
            ' Seeding must run before ShowFpage so the newly inserted rows appear on the first
            ' page.
            Call InitScoreStudent(SkyScore)
            Call ShowFpage()
        End If
    End Sub

    ''' <summary>
    ''' Creates score rows for a course once. Query parameter a (slot 1) is the SkyCID key, and g
    ''' (slot 7) names the class whose students are listed. It returns Nothing, and the caller
    ''' ignores the result.
    ''' </summary>
    Private Function InitScoreStudent(ByVal A() As String)
        Dim CourseID, SkyClass As String
        CourseID = A(1)
        SkyClass = A(7)
        Dim Nums As Integer
        Dim Tab, Str As String
        Tab = "SkyScore"
        Str = "Select Count(*) From " & Tab & " Where SkyCID='" & Replace(CourseID, "'", "''") & "'"
        ' Any existing row for the course skips seeding, so reloading the page does not duplicate
        ' students. It also means students added to the class later are not inserted here.
        Nums = XCRetReGStep(Str)
        Dim SSnum As Integer = 0
        Dim ESnum As Integer = 0
        If Nums = 0 Then
            Dim DS As DataSet
            Tab = "SkyStudent"
            ' Students are read in ID order. Each gets one row carrying the course name from b,
            ' and the term, SkyDid and class from the SkyCourse lookup.
            Str = "Select UserID,UserName,ID From " & Tab & " Where SkyClass='" & Replace(SkyClass.ToString, "'", "''") & "' Order by ID Asc"
            DS = New DataSet
            DS = CreateDataSet(Str, Tab)
            If DS.Tables(Tab).Rows.Count <> 0 Then
                Dim nums2 As Integer
                Dim Tab2, Str2 As String
                Tab2 = "SkyScore"
                For j As Integer = 0 To DS.Tables(Tab).Rows.Count - 1
                    Str2 = "Insert Into " & Tab2
                    Str2 = Str2 & "(SkyCID,SkyCName,SkyTerm,SkyDid,SkyClass,UserID,UserName)"
                    Str2 = Str2 & " Values('" & Replace(A(1), "'", "''") & "','" & Replace(A(2), "'", "''") & "','" & Replace(A(8), "'", "''") & "','" & Replace(A(9), "'", "''") & "','" & Replace(A(10), "'", "''") & "','" & Replace(DS.Tables(Tab).Rows(j).Item("UserID").ToString, "'", "''") & "','" & Replace(DS.Tables(Tab).Rows(j).Item("UserName").ToString, "'", "''") & "')"
                    ' A return of 0 counts as success and anything else as failure. For example,
                    ' 30 students with 2 failures report 30 total, 28 added and 2 failed.
                    nums2 = XCSqlOpr(Str2)
                    If nums2 = 0 Then
                        SSnum = SSnum + 1
                    Else
                        ESnum = ESnum + 1
                    End If
                Next
                '新的提示----
                Dim Script As String
                Script = "系统提示\n系统自动把改课程的学生显示到列表中，供您输入成绩!\n该提示每个班级可能都提示一次！"
                Script = Script & "\n系统自动增加学生成绩〖" & SSnum + ESnum & "〗人"
                Script = Script & "\n　成功增加　〖" + SSnum.ToString() & _
                         "〗人　失败操作〖" + ESnum.ToString() + "〗人！"
                LiteralScript.Text = ShowMessage(Script)
            Else
                ' When the class has no students, the alert points back to
                ' ScoreAdmin_ScoreList.aspx instead of showing the seeding summary.
                LiteralScript.Text = ShowMess("该课程开设的班级没有学生,不能输入成绩!\n您必须定义该班级的学生后才能输入成绩！", "ScoreAdmin_ScoreList.aspx")
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the count query, the page query (newest ID first), the table name and "id" for
    ''' DataGridPage. DataGridPage binds the page named by DisPlayUrlPageCurrent into DataArtList
    ''' and writes the pager into LiteralFY. The course key is read from query parameter a again
    ''' rather than passed in from Page_Load.
    ''' </summary>
    Private Function ShowFpage()
        Dim Tab, Str, Num As String
        Dim A(4) As String
        Tab = "SkyScore"
        Num = SkyReplaceBad(Request.QueryString("a"))
        A(1) = "Select Count(*) From " & Tab & " Where SkyCID='" & Replace(Num, "'", "''") & "'"
        A(2) = "Select * From " & Tab & " Where SkyCID='" & Replace(Num, "'", "''") & "' Order by ID Desc"
        A(3) = Tab
        A(4) = "id"
        Dim CurrentPage As String = DisPlayUrlPageCurrent()
        Call DataGridPage(Me.DataArtList, A, Me.LiteralFY, CInt(CurrentPage))
        Return Nothing
    End Function

    Private Sub DataArtList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataArtList.ItemDataBound
        ' Only data rows get the hover highlight; header, footer and pager rows are left alone.
        ' The previous color is held in the page-level script variable currentcolor and restored
        ' on mouseout.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            e.Item.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#EEEEEE'")
            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor")
        End If

    End Sub

    ''' <summary>
    ''' Writes every row of the grid page being shown back to SkyScore and reports the counts; rows
    ''' on other pages are not touched.
    ''' </summary>
    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        Dim ZHScore(5), ID, Nums, Script, Tab, Str As String
        Dim i, j, b, NID As Integer
        Dim SkyText As New TextBox
        Dim ScoreValue As Double
        Dim ScoresValid As Boolean
        j = 0
        NID = 0
        Tab = "SkyScore"
        For Each Item As DataGridItem In Me.DataArtList.Items
            ID = Item.Cells(0).Text.ToString
            '处理成绩
            ScoresValid = True
            ' All five boxes must parse as invariant-culture floats, so "85.5" passes while
            ' "85,5", a blank or text fail. A single bad box marks the whole row as failed, and no
            ' update is sent for it.
            For i = 5 To 1 Step -1
                SkyText = CType(Item.FindControl("Textbox" & i.ToString), TextBox)
                ZHScore(i) = SkyText.Text.ToString()
                If Not Double.TryParse(ZHScore(i), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, ScoreValue) Then ScoresValid = False
            Next
            Str = "Update " & Tab & " Set "
            Str = Str & " ScorePs=" & ZHScore(5) & ""
            Str = Str & ",ScoreZy=" & ZHScore(4)
            Str = Str & ",ScoreQZ=" & ZHScore(3)
            Str = Str & ",ScoreQM=" & ZHScore(2)
            Str = Str & ",ScoreZH=" & ZHScore(1)
            ' SkyAuto is set to 1 on every row that is saved.
            Str = Str & ",SkyAuto=1"
            Str = Str & " Where ID=" & ID.ToString()
            If ScoresValid Then
                ' As with the inserts, a return of 0 counts as success.
                b = XCSqlOpr(Str)
            Else
                b = 1
            End If
            If b = 0 Then
                j = j + 1
            Else
                NID = NID + 1
            End If
        Next
        Script = "更新学生成绩提示\n"
        Script = Script & "共更新学生成绩〖" & j + NID & "〗条\n"
        Script = Script & "成功更新〖" + j.ToString() & "〗条\n失败更新〖" + NID.ToString() + "〗条"
        ' The hint about invalid, non-numeric or empty scores is appended only when some row
        ' failed. The summary is logged through UserOprLog before it is shown.
        If NID <> 0 Then
            Script = Script + "\n失败的原因可能是您输入的成绩不合法,或者可能不是数字,或者没有填写!"
        End If
        Call UserOprLog("学生成绩输入", "info=" + Script.ToString)
        LiteralScript.Text = ShowMessage(Script)
    End Sub

    Private Sub BtnSave1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave1.Click
        ' Both save buttons share this handler, so they behave the same.
        Call BtnSave_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Sets the chosen column to TxtSet's text in every row of the page. The text is not checked
    ''' here, so bad input only shows up as failures at save time.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim ZHScore, ID, Script As String
        Dim i, Num, b As Integer
        Dim SkyText1 As New TextBox
        ZHScore = TxtSet.Text.ToString()
        Num = CInt(DrpSScore.Items(DrpSScore.SelectedIndex).Value.ToString())
        For Each Item As DataGridItem In DataArtList.Items
            ID = Item.Cells(0).Text.ToString
            SkyText1 = CType(Item.FindControl("Textbox" & Num.ToString), TextBox)
            SkyText1.Text = ZHScore.ToString
        Next
        Script = "操作信息成功!"
        LiteralScript.Text = ShowMessage(Script)
    End Sub

    ''' <summary>
    ''' Copies the text of the DrpSScore column into the DrpSScore1 column row by row; choosing the
    ''' same number for both leaves the rows unchanged.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim ZHScore, ID, Script As String
        Dim i, Num1, Num2, b As Integer
        Dim SkyText1, SkyText2 As New TextBox

        ZHScore = TxtSet.Text.ToString()
        Num1 = CInt(DrpSScore.Items(DrpSScore.SelectedIndex).Value.ToString())
        Num2 = CInt(DrpSScore1.Items(DrpSScore1.SelectedIndex).Value.ToString())

        For Each Item As DataGridItem In DataArtList.Items
            ID = Item.Cells(0).Text.ToString
            SkyText1 = CType(Item.FindControl("Textbox" & Num1.ToString), TextBox)
            SkyText2 = CType(Item.FindControl("Textbox" & Num2.ToString), TextBox)

            SkyText2.Text = SkyText1.Text
        Next
        Script = "操作信息成功!"
        LiteralScript.Text = ShowMessage(Script)
    End Sub

    ''' <summary>
    ''' Fills the DrpSScore2 column with the DrpSScore column times the TxTCC percentage. For
    ''' example, a source of 80 and 60 in TxTCC give 80*60/100 = 48. Val reads only the leading
    ''' number, so text without a leading number counts as 0.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim ZHScore, ID, Script As String
        Dim i, Num1, Num2, b As Integer
        Dim SkyText1, SkyText2 As New TextBox

        ZHScore = TxTCC.Text.ToString()
        Num1 = CInt(DrpSScore.Items(DrpSScore.SelectedIndex).Value.ToString())
        Num2 = CInt(DrpSScore2.Items(DrpSScore2.SelectedIndex).Value.ToString())

        For Each Item As DataGridItem In DataArtList.Items
            ID = Item.Cells(0).Text.ToString
            SkyText1 = CType(Item.FindControl("Textbox" & Num1.ToString), TextBox)
            SkyText2 = CType(Item.FindControl("Textbox" & Num2.ToString), TextBox)
            SkyText2.Text = CStr(CSng(Val(SkyText1.Text.ToString)) * CSng(Val(ZHScore.ToString)) / 100) '空白按0计
        Next
        Script = "操作信息成功!"
        LiteralScript.Text = ShowMessage(Script)
    End Sub

    ''' <summary>
    ''' Recomputes Textbox1 (ScoreZH) in every row as the weighted sum of Textbox5, Textbox4,
    ''' Textbox3 and Textbox2 (ScorePs, ScoreZy, ScoreQZ, ScoreQM), using TxtPs, TxtZy, TxtQZ and
    ''' TxtQM as percentages.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim ZHScore, ID, Script As String
        Dim i, Num1, Num2, b As Integer
        Dim SkyPs, SkyQz, SkyZy, SkyQm As New TextBox
        Dim SkyText2 As New TextBox

        Dim Bb(5) As Single
        Dim Cc(5) As Single
        Bb(1) = CType(Val(TxtPs.Text), Single) '空白按0计
        Bb(2) = CType(Val(TxtZy.Text), Single)
        Bb(3) = CType(Val(TxtQZ.Text), Single)
        Bb(4) = CType(Val(TxtQM.Text), Single)
        ZHScore = TxTCC.Text.ToString()
        Num1 = CInt(DrpSScore.Items(DrpSScore.SelectedIndex).Value.ToString())
        Num2 = CInt(DrpSScore2.Items(DrpSScore2.SelectedIndex).Value.ToString())

        For Each Item As DataGridItem In DataArtList.Items
            ID = Item.Cells(0).Text.ToString
            SkyPs = CType(Item.FindControl("Textbox5"), TextBox)
            SkyZy = CType(Item.FindControl("Textbox4"), TextBox)
            SkyQz = CType(Item.FindControl("Textbox3"), TextBox)
            SkyQm = CType(Item.FindControl("Textbox2"), TextBox)

            SkyText2 = CType(Item.FindControl("Textbox1"), TextBox)

            ' For example, weights 20, 10, 30 and 40 with scores 90, 80, 70 and 60 give 18 + 8 +
            ' 21 + 24 = 71. The weights are not required to sum to 100, so the total is not
            ' capped.
            Cc(1) = CSng(Val(SkyPs.Text.ToString)) * Bb(1) / 100
            Cc(2) = CSng(Val(SkyZy.Text.ToString)) * Bb(2) / 100
            Cc(3) = CSng(Val(SkyQz.Text.ToString)) * Bb(3) / 100
            Cc(4) = CSng(Val(SkyQm.Text.ToString)) * Bb(4) / 100
            Cc(5) = Cc(1) + Cc(2) + Cc(3) + Cc(4)
            ' The total goes only into the text box; it is stored once a save button is clicked.
            SkyText2.Text = Cc(5).ToString

        Next
        Script = "操作信息成功!"
        LiteralScript.Text = ShowMessage(Script)
    End Sub
End Class
