'班级课程表: 某学期某班级的所有课程, 按SkyCT排成星期×节次的表格
Public Class TsCourseControl
    Inherits System.Web.UI.UserControl

    Protected LitCourse As System.Web.UI.WebControls.Literal
    ''' <summary>
    ''' The page must set these five strings before it calls GetClassCouser; they fill the three
    ''' heading rows.
    ''' </summary>
    Public SchoolName, TermName, TermNameInfo, TsName, TsNameInfo As String

    '页面的Page_Load先于本控件的Load调用它, 所以在这里生成表格
    Public Sub GetClassCouser(ByVal TermIDInfo As String, ByVal Mdid As String)
        ' The cast throws unless the control sits on a page that derives from SchoolJwSoft.
        Dim Jw As SchoolJwSoft = CType(Page, SchoolJwSoft)
        Dim Dt As DataTable = Jw.CreateDataTableParam("Select SkyCT From SkyCourse Where SkyTerm=? And SkyClass=? Order by ID Asc", "SkyCourse", TermIDInfo, Mdid)

        '每一项: 节次代码(星期+第几节)!课程编号!课程名称!教师!教室
        Dim Cell(7, 8) As String
        Dim R As DataRow
        Dim Entry, F() As String
        Dim I, J As Integer
        ' Cell is indexed from 1 by weekday and period, so row 0 and column 0 are never used.
        ' Appending "" turns a DBNull SkyCT into an empty string that can still be split.
        For Each R In Dt.Rows
            For Each Entry In (R("SkyCT") & "").Split(Jw.SkyCourseD)
                F = Entry.Split(Jw.SkyCourseX)
                ' An entry is skipped if it has fewer than five fields or its period code is not
                ' two characters. Code 33 gives weekday 3 and period 3; a digit outside 1–7 or 1–8
                ' is dropped by the next check.
                If F.Length >= 5 AndAlso F(0).Length = 2 Then
                    I = Val(F(0).Chars(0)) : J = Val(F(0).Chars(1))
                    If I >= 1 And I <= 7 And J >= 1 And J <= 8 Then
                        ' Two entries for the same slot are stacked in one cell, separated by a
                        ' line break.
                        If Cell(I, J) <> "" Then Cell(I, J) &= "<br>"
                        ' Every database field is HTML-encoded, so a quote or bracket in a course
                        ' name cannot break the markup.
                        Cell(I, J) &= "<span title=""课程编号:" & Server.HtmlEncode(F(1)) & """>" & Server.HtmlEncode(F(2)) & "</span><br>" & _
                        Server.HtmlEncode(F(3)) & "<br>" & Server.HtmlEncode(F(4))
                    End If
                End If
            Next
        Next

        Dim S As String = "<table border=""1"" cellspacing=""0"" cellpadding=""3"">"
        S &= "<tr><td colspan=""8"" align=""center""><b>" & Server.HtmlEncode(SchoolName) & "</b></td></tr>"
        S &= "<tr><td colspan=""8"">" & Server.HtmlEncode(TermName) & "：" & Server.HtmlEncode(TermNameInfo) & "</td></tr>"
        S &= "<tr><td colspan=""8"">" & Server.HtmlEncode(TsName) & "：" & Server.HtmlEncode(TsNameInfo) & "</td></tr>"
        S &= "<tr><th>节次</th>"
        For I = 1 To 7
            S &= "<th>星期" & "一二三四五六日".Chars(I - 1) & "</th>"
        Next
        S &= "</tr>"
        For J = 1 To 8
            S &= "<tr><th>第" & J.ToString & "节</th>"
            For I = 1 To 7
                ' An empty slot gets &nbsp;, so its bordered cell still shows.
                S &= "<td>" & IIf(Cell(I, J) = "", "&nbsp;", Cell(I, J)) & "</td>"
            Next
            S &= "</tr>"
        Next
        LitCourse.Text = S & "</table>"
    End Sub
End Class
