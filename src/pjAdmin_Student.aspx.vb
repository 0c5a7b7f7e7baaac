' Admin page for the student evaluation items, which are the SkyContent rows with SkyType=1. On
' first load it lists them page by page in DataArtList. A row's modify command copies that record
' into the text boxes and keeps its ID in TxtNote.ToolTip. Btn1 then inserts a new row when that
' ToolTip is empty, or updates the stored ID otherwise, and clears the ToolTip after a successful
' save. BtnDel gathers the checked rows' IDs and deletes them all with one OR-joined statement.
Imports System.Data.OleDb
Imports System.Web.UI.WebControls
Public Class pjAdmin_Student
    Inherits SchoolJwSoft

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '不要删除或移动下面的代码行！
        InitializeComponent()
        '在此处放置初始化页的用户代码
    End Sub

#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Page.IsPostBack = False Then Sql2008()
        If Page.IsPostBack = False Then
            ShowFpage()
            ' Returning false from the client function SkyContentstudent cancels the button's
            ' postback, so Btn1_Click only runs when that script allows it.
            Btn1.Attributes.Add("onclick", "return SkyContentstudent()")
        End If
    End Sub
    ''' <summary>
    ''' Fills slots 1 to 4 of the array for DataGridPage: the count query, the ordered page query,
    ''' the table name and the key column; slot 0 stays empty. The page number comes from
    ''' DisPlayUrlPageCurrent and goes through CInt.
    ''' </summary>
    Private Function ShowFpage()
        Dim MySQL(4) As String
        Dim StrName As String = "SkyContent"
        MySQL(1) = "Select Count(*) From " & StrName & "" & " Where SkyType=1"
        MySQL(2) = "Select * From " & StrName & " Where SkyType=1" & "  Order by " & "ID" & " Asc"
        MySQL(3) = StrName
        MySQL(4) = "id"
        Dim FCurrent As String '当前要显示第几页
        FCurrent = DisPlayUrlPageCurrent()
        DataGridPage(DataArtList, MySQL, LiteralFY, CInt(FCurrent))
    End Function
    Private Sub DataArtList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataArtList.ItemDataBound
        ' Only data rows get the hover effect; header and footer rows are skipped. The page-level
        ' script variable currentcolor keeps the old background so mouseout can restore it.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            e.Item.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#EEEEEE'")
            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor")
        End If
    End Sub

    Private Sub DataArtList_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataArtList.ItemCommand
        Dim RecordID As String, arrName(), MyTableName, mySQL As String
        ' Cell 0 holds the record ID. It is checked with IsRecordID before it is joined into the
        ' SQL text.
        RecordID = e.Item.Cells(0).Text.ToString '数据库中对应的id
        If e.CommandName.ToLower = "modify" AndAlso IsRecordID(RecordID) Then
            MyTableName = "SkyContent"
            mySQL = "Select * From " & MyTableName & " Where ID=" & RecordID
            Dim MyDataSet As DataSet
            MyDataSet = New DataSet
            MyDataSet = CreateDataSet(mySQL, MyTableName) '创建数据集
            ' Rows.Count is used as a Boolean. If no row matches, the form is left unchanged.
            If MyDataSet.Tables(MyTableName).Rows.Count Then
                ' The ID is kept in the ToolTip so that Btn1_Click sees it and switches from
                ' insert to update.
                TxtNote.ToolTip = RecordID
                TxtNote.Text = IsNullDate(MyDataSet.Tables(MyTableName).Rows(0)("SContent1"))
                TxtShowID.Text = IsNullDate(MyDataSet.Tables(MyTableName).Rows(0)("ShowID"))
                TxtC1.Text = IsNullDate(MyDataSet.Tables(MyTableName).Rows(0)("SScore1"))
                TxtC2.Text = IsNullDate(MyDataSet.Tables(MyTableName).Rows(0)("SScore2"))
                TxtC3.Text = IsNullDate(MyDataSet.Tables(MyTableName).Rows(0)("SScore3"))
                TxtC4.Text = IsNullDate(MyDataSet.Tables(MyTableName).Rows(0)("SScore4"))
                Btn1.Text = "确认修改"
            End If
        End If
    End Sub
    Private Sub DataArtList_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataArtList.ItemCreated
        '为删除设置警告信息
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.EditItem Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim DelMessage As String = "您确实要修改评价设置吗？"
            Dim ItemLink As LinkButton
            ' Cell 8 must hold a LinkButton as its first control; any other control type makes
            ' CType throw.
            ItemLink = CType(e.Item.Cells(8).Controls(0), LinkButton)
            ItemLink.Attributes.Add("onclick", "return confirm('" & DelMessage & "');")
        End If
    End Sub
    Private Sub BtnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDel.Click
        Dim myitem As DataGridItem
        Dim ChkSelect As CheckBox = New CheckBox
        Dim str As String
        Dim FilesDel As String
        For Each myitem In DataArtList.Items
            ChkSelect = myitem.FindControl("ChkSelect")
            ' The ID is read from the checkbox ToolTip, and a non-numeric ID is skipped.
            If ChkSelect.Checked = True AndAlso IsRecordID(ChkSelect.ToolTip) Then
                str = ChkSelect.ToolTip.ToString
                ' Each ID is followed by "*", so "3*7*" splits into {"3","7",""}. The loop below
                ' stops at UBound-1, which skips the trailing empty part.
                FilesDel = FilesDel & str & "*"
            End If
        Next
        If FilesDel = "" Then
            Response.Write(ShowMessage("请选择要删除的记录"))
        Else
            Dim StrTmp() As String
            StrTmp = FilesDel.Split(CChar("*"))
            FilesDel = "Delete From SkyContent Where"
            Dim i As Integer
            For i = 0 To UBound(StrTmp) - 1
                FilesDel = FilesDel & " ID=" & StrTmp(i).ToString & " or"
            Next
            ' Cuts the trailing " or" (3 characters), giving for example "Delete From SkyContent
            ' Where ID=3 or ID=7".
            FilesDel = FilesDel.Substring(0, FilesDel.Length - 3)
            i = XCSqlOpr(FilesDel)
            If i = 0 Then
                SkyLog = "删除学生评价等级信息成功!"
                LiteralScript.Text = ShowMess(SkyLog, ShowUrlDef())
            Else
                SkyLog = "删除学生评价等级信息失败！"
                LiteralScript.Text = ShowMessage(SkyLog)
            End If
            UserOprLog(SkyLog, "str=" & FilesDel.ToString)
        End If
    End Sub
    Private Sub Btn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn1.Click
        Dim arrName() As String, MyFilesID, MyTableName, mySQL, MyLogMess As String, Ret As Integer
        MyFilesID = TxtNote.ToolTip.ToString
        MyTableName = "SkyContent"
        ReDim arrName(10)
        ' Only this text value goes inside quotes in the SQL, so single quotes are stripped from
        ' it. Slots 2 to 6 are checked as numbers instead.
        arrName(1) = TxtNote.Text.ToString.Trim.Replace("'", "")
        arrName(2) = TxtShowID.Text.ToString.Trim
        arrName(3) = TxtC1.Text.ToString
        arrName(4) = TxtC2.Text.ToString
        arrName(5) = TxtC3.Text.ToString
        arrName(6) = TxtC4.Text.ToString
        arrName(7) = "1"
        Dim k As Integer, AllNumeric As Boolean = True
        ' ShowID and the four scores must be numeric. They are rewritten with the invariant
        ' culture so the SQL always uses "." as the decimal point; for example "3.50" becomes
        ' "3.5".
        For k = 2 To 6
            If IsNumeric(arrName(k)) Then
                arrName(k) = CDbl(arrName(k)).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Else
                AllNumeric = False
            End If
        Next
        ' A non-empty ID that fails IsRecordID stops the write just as a bad number does.
        If MyFilesID <> "" AndAlso Not IsRecordID(MyFilesID) Then AllNumeric = False
        If MyFilesID = "" Then
            mySQL = "Insert Into " & MyTableName & "(Scontent1,ShowID,SScore1,SScore2,SScore3,SScore4,SkyType)"
            mySQL = mySQL & " Values('" & arrName(1) & "'," & arrName(2) & "," & arrName(3) & "," & arrName(4) & "," & arrName(5) & "," & arrName(6) & "," & arrName(7) & ")"
            MyLogMess = "增加新的学生评价内容"
        Else
            mySQL = "Update " & MyTableName & " Set Scontent1='" & arrName(1) & "'"
            mySQL = mySQL & ",ShowID=" & arrName(2)
            mySQL = mySQL & ",SScore1=" & arrName(3)
            mySQL = mySQL & ",SScore2=" & arrName(4)
            mySQL = mySQL & ",SScore3=" & arrName(5)
            mySQL = mySQL & ",SScore4=" & arrName(6)
            mySQL = mySQL & ",SkyType=" & arrName(7) & " Where ID=" & MyFilesID
            MyLogMess = "修改学生评价内容"
        End If
        ' Ret is set to -1 when validation fails, so no SQL runs and the failure branch is taken.
        If AllNumeric Then
            Ret = XCSqlOpr(mySQL) '0成功
        Else
            Ret = -1
        End If
        If Ret = 0 Then
            ' Clearing the ToolTip returns the form to insert mode for the next click.
            TxtNote.ToolTip = ""
            TxtNote.Text = ""
            TxtC1.Text = ""
            TxtShowID.Text = ""
            TxtC2.Text = ""
            TxtC3.Text = ""
            TxtC4.Text = ""
            LiteralScript.Text = ShowMess(MyLogMess & "成功", ShowUrlDef())
            Btn1.Text = "确认增加"
            UserOprLog("学生评价等级", MyLogMess)
        Else
            LiteralScript.Text = ShowMess(MyLogMess & "增加评价失败", ShowUrlDef())
            ' On failure the built statement is shown HTML-encoded in the response.
            Response.Write(Server.HtmlEncode(mySQL))
        End If
    End Sub
    ''' <summary>
    ''' Accepts only digits with optional spaces around them, because the number styles allow
    ''' nothing else. For example " 12 " is true, while "1.5", "-3" and Nothing are false.
    ''' </summary>
    Private Function IsRecordID(ByVal value As String) As Boolean
        Dim n As Double
        If value Is Nothing OrElse value.Trim().Length = 0 Then Return False
        Return Double.TryParse(value, System.Globalization.NumberStyles.AllowLeadingWhite Or System.Globalization.NumberStyles.AllowTrailingWhite, System.Globalization.CultureInfo.InvariantCulture, n)
    End Function
End Class
