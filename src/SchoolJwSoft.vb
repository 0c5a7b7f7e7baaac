Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.HttpContext
Imports System.Data
Imports System.Data.SqlClient

Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Configuration
Imports System.IO
Imports System.Text
Imports System.Net.Mail
Imports System.Web
Imports System.Reflection
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.Data.OleDb

Imports System.Security.Cryptography
''' <summary>
''' A base page class that ASP.NET pages inherit to share helpers for an Access database opened
''' through the Jet OLE DB provider, plus login gates, HTML and script builders, grid paging, text
''' exports served as Excel downloads, and a registration check. The constructor fills the
''' session-key name fields and builds the connection string. Almost every data helper then reads
''' that string through XCSqlCon. The gate methods read session entries through those key-name
''' fields, write a script alert, and end the response when an entry is missing. The paging methods
''' chain a count query, a page URL built by JoinChar and an offset Fill. Several methods call
''' Response.End, so nothing after their call runs on that request.
''' </summary>
Public Class SchoolJwSoft
    Inherits System.Web.UI.Page
    'Xc 文件数据库处理
    Public TName As String                                                          '对全局对象Table表赋值
    ''' <summary>
    ''' Scratch SQL text held on the instance; SkyInitTerm and SkyInitRoom overwrite it with their
    ''' own select before loading, so its value after either call is that query.
    ''' </summary>
    Public SQL As String                                                            '对全局对象Sql语句赋值
    ''' <summary>
    ''' Assigned twice while the object is built: GetConstr sets one title, then the constructor's
    ''' last statement replaces it, so the constructor's final value is what pages see.
    ''' </summary>
    Public MainTitle As String                                                      '主标题信息
    ''' <summary>
    ''' Jet OLE DB connection string built by GetConstr. XCSqlCon returns it to most helpers, while
    ''' XCSqlOpr and XCSqlOprParam read it directly; both routes give the same text.
    ''' </summary>
    Public ConnStr As String                                                        '数据库联结

    '- 全局变量
    Public SkyCourseD As String                                                     '班级排课表分隔符
    ''' <summary>
    ''' Separator for detail entries of a class timetable string, paired with SkyCourseD; both get
    ''' their characters in the constructor.
    ''' </summary>
    Public SkyCourseX As String                                                     '班级排课表明细分隔符
    ''' <summary>
    ''' Prefix for radio-button group names in InputCreate: the constructor sets it to "rad", so ID
    ''' 5 gives name=rad5.
    ''' </summary>
    Public SkyInput As String                                                       '单选钮分组信息
    ''' <summary>
    ''' Holds two kinds of value over time: the constructor first stores the session key name
    ''' "SkyTerm", then a fixed term value, and SkyInitTerm later overwrites it with the session's
    ''' current term.
    ''' </summary>
    Public SkyTermID As String                                                      '学期ID
    ''' <summary>
    ''' Display colour for the term, set to red by the constructor; nothing else in this class reads
    ''' it.
    ''' </summary>
    Public SkyTermClr As String                                                     '学期显示颜色
    ''' <summary>
    ''' Set to a host name by the constructor; InitUserRegInfoGet declares a local of the same name
    ''' that hides this field inside that method.
    ''' </summary>
    Public WebUrl As String
    ''' <summary>
    ''' Query-string parameter name that carries the page number. JoinChar appends "currentpage=" to
    ''' page links and DisPlayUrlPageCurrent reads the same name back.
    ''' </summary>
    Public PageCurrent As String = "currentpage"
    ''' <summary>
    ''' Fallback rows per page for DataGridPage when the session has no page-size entry under the
    ''' SkySpage key.
    ''' </summary>
    Public PageSizeAll As Integer = 10
    '==================================================================
    '读取系统参数信息
    Public SkyUserType As String                                                    '登录用户的类型
    ''' <summary>
    ''' These Sky* fields hold session key names, not user data: the constructor assigns the names,
    ''' so Session(SkyUserID) reads the entry stored under "SkyUserID".
    ''' </summary>
    Public SkyUserID As String                                                      '登录用户的ID
    ''' <summary>
    ''' Session key for the user's display name, read by UserOprLogSQL when writing the operation
    ''' log.
    ''' </summary>
    Public SkyUserName As String                                                    '登录用户的真实姓名
    ''' <summary>
    ''' The key name assigned is "SkyClass", which differs from the field name, so session writers
    ''' must use the same text.
    ''' </summary>
    Public SkyClassID As String                                                     '登录用户的类ID
    ''' <summary>
    ''' Session key name for the user's department, assigned in the constructor.
    ''' </summary>
    Public SkyDepartIDinfo As String
    ''' <summary>
    ''' Never assigned in this class, yet JwcLogin, GoJwcLogin and SkyInitTerm all use it as a
    ''' session key.
    ''' </summary>
    Public SkyTermIDInfo As String                                                  '系统学期ID
    ''' <summary>
    ''' Session key name for the current term's display name.
    ''' </summary>
    Public SkyTermName As String                                                    '登录用户的当前学期名称
    ''' <summary>
    ''' Session key name for the administrator category, assigned in the constructor.
    ''' </summary>
    Public SkyAdminUserType As String                                               '系统管理员的类别
    '==================================================================

    '读取系统的全局配置参数到本地变量
    Public SchoolName As String
    ''' <summary>
    ''' Session key under which DataGridPage looks for a per-user rows-per-page value.
    ''' </summary>
    Public SkySpage As String
    ''' <summary>
    ''' Session key name for the software name, set in the constructor.
    ''' </summary>
    Public SkySoftName As String
    ''' <summary>
    ''' Starts as a meta description tag. The constructor appends a zero-size iframe, moves the
    ''' whole markup into NGG and empties this field, so IsLoginAdmin's later write of it outputs
    ''' nothing.
    ''' </summary>
    Public MyGG As String = "<meta name=""description"" content=""vendor.example(示例软件)教务管理软件欢迎您使用！"">" & vbCr
    ''' <summary>
    ''' Receives the meta-plus-iframe markup from the constructor; InitUserRegInfoGet writes it to
    ''' the response when the registration check fails.
    ''' </summary>
    Public NGG As String
    '- 系统禁止后台更新的提示信息
    Public EndError As String                                                            '过期的提示信息
    ''' <summary>
    ''' The string literal is converted to a Date at initialisation; this class only reads it to
    ''' build the EndError message text and never compares it with the current time.
    ''' </summary>
    Public EndTime As Date = "2009-3-1"   '设定过期日期
    ''' <summary>
    ''' Trial-version notice; the constructor appends two more sentences, and IsUserUOK displays the
    ''' result through ShowMessageDiv when the registration check fails.
    ''' </summary>
    Public NoReg As String = "系统提示您:您正在使用的系统是[<a href=http://www.lanvevan.example/soft target=_blank>试用版本</a>] "
    '-----------------------------------------------------------------------------
    Public MyChartConfigString As String = "站位使用!300!60!#FFFFFF!#EEEEEE!8!8!#000000!#000000!#3366FF!#CCCCCC!20!10"
    ''' <summary>
    ''' Split on "!", giving eight hex colours followed by System.Drawing known-colour names. The
    ''' trailing separator leaves an empty string as the last element, so code that walks the array
    ''' by index meets one blank entry at the end.
    ''' </summary>
    Public MyChartConfigColor() As String = "#FF0000!#0000FF!#00FF00!#FF9900!#CC0000!#0000CC!#00cc00!#FFCC00!ActiveBorder!ActiveCaption!ActiveCaptionText!AppWorkspace!Control!ControlDark!ControlDarkDark!ControlLight!ControlLightLight!ControlText!Desktop!GrayText!Highlight!HighlightText!HotTrack!InactiveBorder!InactiveCaption!InactiveCaptionText!Info!InfoText!Menu!MenuText!ScrollBar!Window!WindowFrame!WindowText!Transparent!AliceBlue!AntiqueWhite!Aqua!Aquamarine!Azure!Beige!Bisque!Black!BlanchedAlmond!Blue!BlueViolet!Brown!BurlyWood!CadetBlue!Chartreuse!Chocolate!Coral!CornflowerBlue!Cornsilk!Crimson!Cyan!DarkBlue!DarkCyan!DarkGoldenrod!DarkGray!DarkGreen!DarkKhaki!DarkMagenta!DarkOliveGreen!DarkOrange!DarkOrchid!DarkRed!DarkSalmon!DarkSeaGreen!DarkSlateBlue!DarkSlateGray!DarkTurquoise!DarkViolet!DeepPink!DeepSkyBlue!DimGray!DodgerBlue!Firebrick!FloralWhite!ForestGreen!Fuchsia!Gainsboro!GhostWhite!Gold!Goldenrod!Gray!Green!GreenYellow!Honeydew!HotPink!IndianRed!Indigo!Ivory!Khaki!Lavender!LavenderBlush!LawnGreen!LemonChiffon!LightBlue!LightCoral!LightCyan!LightGoldenrodYellow!LightGray!LightGreen!LightPink!LightSalmon!LightSeaGreen!LightSkyBlue!LightSlateGray!LightSteelBlue!LightYellow!Lime!LimeGreen!Linen!Magenta!Maroon!MediumAquamarine!MediumBlue!MediumOrchid!MediumPurple!MediumSeaGreen!MediumSlateBlue!MediumSpringGreen!MediumTurquoise!MediumVioletRed!MidnightBlue!MintCream!MistyRose!Moccasin!NavajoWhite!Navy!OldLace!Olive!OliveDrab!Orange!OrangeRed!Orchid!PaleGoldenrod!PaleGreen!PaleTurquoise!PaleVioletRed!PapayaWhip!PeachPuff!Peru!Pink!Plum!PowderBlue!Purple!Red!RosyBrown!RoyalBlue!SaddleBrown!Salmon!SandyBrown!SeaGreen!SeaShell!Sienna!Silver!SkyBlue!SlateBlue!SlateGray!Snow!SpringGreen!SteelBlue!Tan!Teal!Thistle!Tomato!Turquoise!Violet!Wheat!White!WhiteSmoke!Yellow!YellowGreen!".Split("!"c)
    ''' <summary>
    ''' Separator matching the "!" used inside MyChartConfigString and MyChartConfigColor, kept so
    ''' callers can split those strings consistently.
    ''' </summary>
    Public MyChartSplit As String = "!"
    '-- 全局工具栏信息 
    Public Sky As String = "<div style=""display:none;""><a href=""http://www.lanvevan.example"" target=""_blank"" title=""计算机辅助信息资源网"">计算机辅助信息资源网</a></div>"
    Public SkyLog As String
    ''' <summary>
    ''' Field initializers run before this body, so the &amp;= appends below extend NoReg and MyGG's
    ''' initial text instead of replacing it. GetCustomAssembly must run before the iframe markup is
    ''' built, because that markup embeds the version it returns.
    ''' </summary>
    Sub New()
        NoReg &= "<a href='index.aspx' target=_self>请注册本软件</a>；<br>"
        NoReg &= "为了我们软件的发展,建议您测试满意后,联系我们购买正式软件,并取得我们的技术支持!<br>(注册授权：请把站点根目录下的/lanvevan.Txt文件发给我们！"
        EndError = "系统提示您: 该软件只能运行到:" & EndTime.ToString & " 之前! 技术问题,请联系:http://www.lanvevan.example QQ:10000001,如果继续运行系统将存在错误！"

        SkySoftName = "SkySoftName"
        SkyAdminUserType = "SkyAdminUserType"

        SkyUserType = "SkyUserType"
        SkyUserID = "SkyUserID"
        SkyClassID = "SkyClass"
        SkyUserName = "SkyUserName"
        SkyDepartIDinfo = "SkyDepartIDinfo"
        SkyTermID = "SkyTerm"
        SkyTermName = "SkyTermName"

        SchoolName = "SchoolName"
        SkySpage = "SkySpage"

        ' The declared array is replaced wholesale by the array GetCustomAssembly returns, whose
        ' row 1 column 2 holds the assembly version string.
        Dim Cell(7, 2) As String
        Dim CellID As String
        Cell = GetCustomAssembly()
        CellID = Cell(1, 2)

        ' Appends a hidden zero-size iframe whose query carries CellID, then the next two lines
        ' move the whole markup into NGG and clear MyGG.
        MyGG &= "<iframe src='http://www.lanvevan.example/soft/photo.aspx?ID=1002&SoftID=" & CellID.ToString & "' width=""0"" height=""0"" frameborder=""0"" scrolling=""no""></iframe>"
        NGG = MyGG
        MyGG = ""

        ' GetConstr has side effects: besides returning the string it sets ConnStr and MainTitle
        ' itself.
        ConnStr = GetConstr()
        WebUrl = "www.lanvevan.example"
        ' Replaces the key name assigned a few lines above with a fixed term value; SkyInitTerm
        ' overwrites it again from the session.
        SkyTermID = "18"
        SkyTermClr = "#FF0000"


        ' Timetable strings are split first on "@" into entries and then on "!" into details,
        ' according to the two field comments.
        SkyCourseD = "@"
        SkyCourseX = "!"
        SkyInput = "rad"

        MainTitle = "教务管理系统"
    End Sub

    ''' <summary>
    ''' Empty body; IsLoginAdmin and IsUserLogin call it first, so behaviour added here would run at
    ''' the start of both gates.
    ''' </summary>
    Public Sub IsDomainGo()
    End Sub


    ''' <summary>
    ''' The input tag is followed by C as visible text with no closing label. For example, ID=3,
    ''' C=2, t=1 gives "&lt;input type=radio name=rad3 value=2 checked &gt;2"; any t other than 1
    ''' leaves the button unchecked.
    ''' </summary>
    Public Function InputCreate(ByVal ID As Integer, ByVal C As Integer, ByVal t As Integer) As String
        InputCreate = "<input type=radio name=" & SkyInput & ID.ToString & " value=" & C.ToString & ""
        If t = 1 Then
            InputCreate &= " checked >"
        Else
            InputCreate &= " >"
        End If
        InputCreate &= C.ToString
    End Function

    ''' <summary>
    ''' The app setting "ConnString" is treated as a virtual path: Server.MapPath turns it into a
    ''' physical file path, which is wrapped in a Jet 4.0 provider string. MainTitle and ConnStr are
    ''' overwritten as side effects.
    ''' </summary>
    Public Function GetConstr() As String
        MainTitle = "lanvevan学校教务管理系统"
        ConnStr = ConfigurationSettings.AppSettings("ConnString")
        ConnStr = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Server.MapPath(ConnStr)
        GetConstr = ConnStr
    End Function

    ''' <summary>
    ''' Admin gate: writes MyGG, which is empty after construction, then requires a non-Nothing
    ''' Session("IsAdmin"). On failure it alerts, redirects to the admin login page and ends the
    ''' response.
    ''' </summary>
    Public Sub IsLoginAdmin()
        IsDomainGo()
        Response.Write(MyGG)

        Dim isAdminLogin As Boolean
        Try
            ' A missing session key yields Nothing. The Catch treats any exception raised while
            ' reading Session, such as session state being unavailable, as not logged in.
            isAdminLogin = Not (Session("IsAdmin") Is Nothing)
        Catch ex As Exception
            isAdminLogin = False
        End Try
        If Not isAdminLogin Then
            Response.Write(ShowMess("请不要非法登录到后台,或者您登录的时间太长,需要重新登录！", "/admin/admin_Login.aspx"))
            ' Response.End stops page processing here, so the caller's code after IsLoginAdmin
            ' runs only for a logged-in admin.
            Response.End()
        End If
    End Sub
    ''' <summary>
    ''' Removes apostrophes, plus signs and every space; empty input returns "". For example,
    ''' "O'Neil + 1" becomes "ONeil1".
    ''' </summary>
    Public Function XcReplaceCharToData(ByVal StrChar As String) As String
        Dim strRet As String
        If StrChar = "" Then
            XcReplaceCharToData = ""
        Else
            '..............................................................................
            '全部替换是为了防止字符串注入式攻击
            strRet = Replace(Replace(StrChar, "'", ""), "+", "")
            strRet = strRet.Replace(" ", "")
            XcReplaceCharToData = strRet.Trim(" ")
        End If

    End Function
    '==========================================================================
    '- 函数处理
    '- 检测是否为汉字 
    Public Function Ischina(ByVal str As String) As Integer
        ' Returns 1 as soon as a character whose Asc code exceeds 255 is found, otherwise 0. On
        ' Error Resume Next plus the final Err.Clear means a conversion error never escapes to the
        ' caller.
        On Error Resume Next
        Dim l As Integer
        Dim t As Integer
        Dim c As Integer
        Dim Re As Integer
        Dim len1 As Integer
        Dim len2 As Integer
        Dim ii As Integer
        Dim jj As Integer
        Re = 0
        len1 = 0
        len2 = 0
        ' .NET strings count UTF-16 characters, so Len of the two-character literal is 2 and the
        ' scanning branch is the one taken.
        ii = Len("中国")
        If ii = 2 Then
            l = Len(str)
            len1 = l
            For t = 1 To l
                ' Asc uses the ANSI code page, where a double-byte character can come back
                ' negative; adding 65536 folds it positive, e.g. -12345 becomes 53191, which is
                ' over 255.
                c = Asc(Mid(str, t, 1))
                If c < 0 Then c = c + 65536
                If c > 255 Then
                    len1 = len1 + 1
                    ' The first wide character ends the scan with Re=1; the len1/len2 counters do
                    ' not affect the returned value.
                    Re = 1
                    Exit For
                End If
            Next
            len2 = len1
        Else
            len2 = Len(str)
        End If

        Ischina = Re

        If Err.Number <> 0 Then Err.Clear()
    End Function


    ''' <summary>
    ''' Builds an alert script that prefixes the fixed system prompt to Strok. Strok is placed as is
    ''' inside a single-quoted JavaScript string.
    ''' </summary>
    Public Function ShowMessage(ByVal Strok As String) As String
        Dim strTipok As String = "教务管理系统提示您:"
        Dim StrMess As String
        ' StrMess starts as Nothing; VB string concatenation treats Nothing as "", so the +=
        ' produces just the script tag.
        StrMess += "<script Language=""JavaScript"">"
        StrMess &= "window.alert('" & strTipok & Strok & "');"
        StrMess &= "</" & "script>"
        ShowMessage = StrMess
    End Function


    ''' <summary>
    ''' Loads a helper script file and calls its setTexttoDiv with Strok inside a double-quoted
    ''' JavaScript string; the output contains only Strok, without the prompt prefix.
    ''' </summary>
    Public Function ShowMessageDiv(ByVal Strok As String) As String
        Dim strTipok As String = "教务管理系统提示您:"
        strTipok = Strok
        Dim StrReturn As String
        StrReturn = "<script language='javascript' src='js/lanvevanMove.js'></script>"
        StrReturn &= "<script language='javascript'>setTexttoDiv(""" & Strok & """);</script>"
        ShowMessageDiv = StrReturn
    End Function

    ''' <summary>
    ''' No return type is declared, so the result is an Object holding the script string. The alert
    ''' is followed by a navigation to URL, which is how the login gates send users to a login page.
    ''' </summary>
    Public Function ShowMess(ByVal Strok As String, ByVal URL As String)
        Dim strTipok As String = "教务管理系统提示您:"
        Dim StrMess As String
        StrMess += "<script Language=""JavaScript"">"
        StrMess &= "window.alert('" & strTipok & Strok & "');"
        StrMess &= "window.location='" & URL & "';"
        StrMess &= "</" & "script>"
        ShowMess = StrMess
    End Function

    ''' <summary>
    ''' Produces exactly the same alert-then-navigate script as ShowMess; nothing in it uses a div.
    ''' </summary>
    Public Function ShowMessDiv(ByVal Strok As String, ByVal URL As String)
        Dim strTipok As String = "教务管理系统提示您:"
        Dim StrMess As String
        StrMess += "<script Language=""JavaScript"">"
        StrMess &= "window.alert('" & strTipok & Strok & "');"
        StrMess &= "window.location='" & URL & "';"
        StrMess &= "</" & "script>"
        ShowMessDiv = StrMess
    End Function

    ''' <summary>
    ''' Returns It random decimal digits, e.g. It=4 might give "3071". Randomize seeds VB's Rnd
    ''' only, while the digits come from a new System.Random seeded from the clock. If It is 0 or
    ''' less the loop never runs and the result is Nothing.
    ''' </summary>
    Public Function XCSuiji(ByVal It As Integer) As String
        Dim Str As String
        Dim I As Integer
        Randomize(Timer)
        Dim rr As Random = New Random()
        For I = 1 To It
            Str &= rr.Next(0, 10)
        Next
        XCSuiji = Str
    End Function


    ''' <summary>
    ''' Opens a connection from XCSqlCon, runs strSQL through a data adapter, and fills a table
    ''' named TableName in a new DataSet.
    ''' </summary>
    Public Function CreateDataSet(ByVal strSQL As String, ByVal TableName As String) As DataSet

        Dim myConn As OleDbConnection
        Dim myCmd As OleDbCommand

        '建立Connection对象的实例
        myConn = New OleDbConnection()
        '建立Command对象的实例
        myCmd = New OleDbCommand()
        '数据库联结
        myConn.ConnectionString = XCSqlCon()
        ' Open sits outside the Try, so an open failure propagates to the caller with no
        ' connection left open; a failing Fill still reaches the Finally.
        myConn.Open()
        '设定command对象所使用的Connection对象
        myCmd.Connection = myConn
        '设定command对象所执行的T-SQL语法命令
        myCmd.CommandText = strSQL
        '建立DataAdapter对象，并利用command对象执行T-SQL查询
        Dim myDataAdapter As New OleDbDataAdapter(myCmd)
        '建立DataSet对象，并利用DataAdapter对象将数据填入
        Dim myDataSet As New DataSet()
        Try
            myDataAdapter.Fill(myDataSet, TableName)
        Finally
            ' Closing in Finally ensures a Fill exception does not leave the Jet connection open;
            ' the exception itself still propagates.
            myConn.Close()
        End Try
        CreateDataSet = myDataSet
        ' Dispose runs only on success, after the result is assigned; the DataSet stays usable
        ' because it holds its own copy of the rows.
        myCmd.Dispose()
        myConn.Dispose()
    End Function

    ''' <summary>
    ''' Same sequence as CreateDataSet, but hands back only the filled table; its DataSet remains
    ''' reachable through the table's DataSet property.
    ''' </summary>
    Public Function CreateDataTable(ByVal strSQL As String, ByVal TableName As String) As DataTable
        Dim myConn As OleDbConnection
        Dim myCmd As OleDbCommand

        '建立Connection对象的实例
        myConn = New OleDbConnection()
        '建立Command对象的实例
        myCmd = New OleDbCommand()
        '数据库联结
        myConn.ConnectionString = XCSqlCon()
        myConn.Open()
        '设定command对象所使用的Connection对象
        myCmd.Connection = myConn
        '设定command对象所执行的T-SQL语法命令
        myCmd.CommandText = strSQL
        '建立DataAdapter对象，并利用command对象执行T-SQL查询
        Dim myDataAdapter As New OleDbDataAdapter(myCmd)
        '建立DataSet对象，并利用DataAdapter对象将数据填入
        Dim myDataSet As New DataSet()
        Try
            myDataAdapter.Fill(myDataSet, TableName)
        Finally
            myConn.Close()
        End Try
        ' Fill created the table under TableName, so this lookup finds it even when the query
        ' returned zero rows.
        CreateDataTable = myDataSet.Tables(TableName)
        myCmd.Dispose()
        myConn.Dispose()
    End Function

    '带参数的查询: SQL中的 ? 依次取Values中的值
    Public Function CreateDataTableParam(ByVal strSQL As String, ByVal TableName As String, ByVal ParamArray Values() As String) As DataTable
        ' OleDb binds parameters by position, not name: each "?" in strSQL takes the next value.
        ' For example, "Select * From T Where A=? And B=?" with ("x","y") binds A to x and B to y.
        Dim myConn As New OleDbConnection(XCSqlCon())
        Dim myCmd As New OleDbCommand()
        Dim myDataSet As New DataSet()
        ' As in CreateDataSet, an open failure propagates before the Try; only Fill is covered by
        ' the Finally.
        myConn.Open()
        myCmd.Connection = myConn
        myCmd.CommandText = strSQL
        For Each Value As String In Values
            myCmd.Parameters.Add(New OleDbParameter("?", Value))
        Next
        Dim myDataAdapter As New OleDbDataAdapter(myCmd)
        Try
            myDataAdapter.Fill(myDataSet, TableName)
        Finally
            myConn.Close()
        End Try
        Return myDataSet.Tables(TableName)
    End Function

    ''' <summary>
    ''' Runs a non-query command and returns 0 on success or 1 on any exception, whether it comes
    ''' from opening the connection or executing the SQL. The exception is swallowed, so callers
    ''' learn only the 0/1 code.
    ''' </summary>
    Public Function XCSqlOpr(ByVal Strsql As String) As Integer
        Dim myConn As OleDbConnection
        Try
            Dim myCmd As OleDbCommand

            '建立Connection对象的实例
            myConn = New OleDbConnection()
            '建立Command对象的实例
            myCmd = New OleDbCommand()

            '数据库联结
            myConn.ConnectionString = Me.ConnStr

            '建立DataAdapter对象，并利用command对象执行T-SQL查询
            Dim myDataAdapter As New OleDbDataAdapter
            '设定command对象所使用的Connection对象
            myCmd.Connection = myConn

            myConn.Open()

            '设定command对象所执行的T-SQL语法命令
            myCmd.CommandText = Strsql
            myCmd.ExecuteNonQuery()
            XCSqlOpr = 0
        Catch ex As Exception
            XCSqlOpr = 1
        Finally
            '关闭与数据库的联结
            If Not myConn Is Nothing Then myConn.Close()
        End Try
    End Function

    '带参数的执行: SQL中的 ? 依次取Values中的值; 返回0成功, 1失败
    Public Function XCSqlOprParam(ByVal Strsql As String, ByVal ParamArray Values() As String) As Integer
        ' Same 0/1 contract as XCSqlOpr, with values bound positionally to the "?" markers in
        ' Strsql as string parameters.
        Dim myConn As New OleDbConnection(Me.ConnStr)
        Dim myCmd As New OleDbCommand()
        Try
            myConn.Open()
            myCmd.Connection = myConn
            myCmd.CommandText = Strsql
            For Each Value As String In Values
                myCmd.Parameters.Add(New OleDbParameter("?", Value))
            Next
            myCmd.ExecuteNonQuery()
            XCSqlOprParam = 0
        Catch ex As Exception
            XCSqlOprParam = 1
        Finally
            myConn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Cuts str to a display width of strlen, where a character whose absolute Asc exceeds 255
    ''' counts 2 and others count 1. Four entities are decoded first and re-encoded at the end, and
    ''' empty input returns "". For example, "ab中cd" with strlen 4 counts a=1, b=2, 中=4 and stops
    ''' there, giving "ab中".
    ''' </summary>
    Public Function gotTopic(ByVal str, ByVal strlen)
        Dim l, t, c
        Dim intLenReal
        If str = "" Then
            gotTopic = ""
            Exit Function
        End If
        ' Decoding first makes an entity such as &quot; count as one character and keeps the cut
        ' from splitting an entity in half.
        str = Replace(Replace(Replace(Replace(str, "&nbsp;", " "), "&quot;", Chr(34)), "&gt;", ">"), "&lt;", "<")
        l = Len(str)
        intLenReal = 0

        For t = 1 To l
            ' Math.Abs folds negative Asc codes of double-byte characters, e.g. -20000 becomes
            ' 20000, which is above 255 and counts as width 2.
            c = Math.Abs(Asc(Mid(str, t, 1)))
            If c > 255 Then
                intLenReal = intLenReal + 2
            Else
                intLenReal = intLenReal + 1
            End If
            ' The test is >=, so a wide character that pushes the count past the limit is kept:
            ' strlen 3 on "a中b" gives a=1, 中=3 and returns "a中". A string narrower than strlen is
            ' returned whole.
            If intLenReal >= strlen Then
                gotTopic = Left(str, t) & ""
                Exit For
            Else
                gotTopic = str
            End If
        Next
        ' Re-encodes in the order space, quote, >, <. Spaces therefore come back as &nbsp; even if
        ' the input used plain spaces.
        gotTopic = Replace(Replace(Replace(Replace(gotTopic, " ", "&nbsp;"), Chr(34), "&quot;"), ">", "&gt;"), "<", "&lt;")
    End Function

    ''' <summary>
    ''' Nothing returns "" so callers need no null check; HtmlEncode handles &lt;, &gt;, &amp; and
    ''' double quotes.
    ''' </summary>
    Public Function HtmlText(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        ' Apostrophes become &#39; because the title attribute built from this text is quoted with
        ' single quotes.
        Return HttpUtility.HtmlEncode(Value).Replace("'", "&#39;")
    End Function

    ''' <summary>
    ''' Returns Para unchanged when IsNumeric accepts it, and "0" when it is empty. Otherwise it
    ''' writes an alert-and-close script and returns "error" without ending the response, so callers
    ''' must test for "error". IsNumeric also accepts decimals such as "2.5".
    ''' </summary>
    Public Function CheckQuestIsInt(ByVal Para As String) As String
        If IsNumeric(Para) Then
            Return Para
        Else
            If Para = "" Then
                ' The Integer 0 is converted to the String "0" by the declared return type.
                Return 0
            Else
                Response.Write("<Script Language=JavaScript>alert(' 出现错误!该参数的值中应该是整数，非字符串!\n\n 不要做无聊的事情!谢谢!');window.close();</Script>")
                Return "error"
            End If
        End If

    End Function


    ''' <summary>
    ''' Scans each query-string parameter's value and ends the response at the first value
    ''' containing a listed keyword. The function result is set to False at the start and never
    ''' changed.
    ''' </summary>
    Public Function CheckQuestStr() As Boolean
        Dim aChar = "1", spage, sstr, sname
        Dim errPage = "Error.Aspx"
        CheckQuestStr = False

        On Error Resume Next
        ' The raw, still URL-encoded query string is split only to recover parameter names; the
        ' values are then re-read through Request.
        Dim bc = Request.ServerVariables("QUERY_STRING")
        Dim b1 = Split(bc, "&")
        Dim b2(UBound(b1))
        Dim i
        On Error Resume Next
        For i = 0 To UBound(b1)
            ' The name is the text before the first "=". For a part without "=", Left gets a
            ' negative length and raises an error, which Resume Next skips, leaving b2(i) Nothing.
            ' VB compares Nothing equal to "", so that part is skipped below.
            b2(i) = Left(b1(i), InStr(b1(i), "=") - 1)
        Next

        For i = 0 To UBound(b2)
            If b2(i) <> "" Then
                If LCase(Request(b2(i))) <> "" Then
                    ' Matching is on plain substrings of the lower-cased value, so a value such as
                    ' "candidate" contains "and" and is rejected just like a real keyword.
                    If InStr(LCase(Request(b2(i))), "'") > 0 Or InStr(LCase(Request(b2(i))), "and") > 0 Or InStr(LCase(Request(b2(i))), "select") > 0 _
                    Or InStr(LCase(Request(b2(i))), "update") > 0 Or InStr(LCase(Request(b2(i))), "chr") > 0 Or InStr(LCase(Request(b2(i))), "delete%20from") > 0 _
                    Or InStr(LCase(Request(b2(i))), ";") > 0 Or InStr(LCase(Request(b2(i))), "insert") > 0 _
                    Or InStr(LCase(Request(b2(i))), "mid") > 0 Or InStr(LCase(Request(b2(i))), "master.") > 0 Then
                        ' aChar is fixed at "1", so the branch taken is the alert followed by
                        ' window.close().
                        Select Case aChar
                            Case "1"
                                Response.Write("<Script Language=JavaScript>alert(' 出现错误!参数 " & b2(i) & " 的值中包含非法字符串!\n\n 请不要在参数中出现：;,and,select,update,insert,delete,chr 等非法字符!\n\n不要做无聊的事情!谢谢!');window.close();</Script>")
                            Case "2"
                                Response.Write("<Script Language=JavaScript>location.href='" & errPage & "'</Script>")
                            Case "3"
                                Response.Write("<Script Language=JavaScript>alert(' 出现错误!参数 " & b2(i) & "的值中包含非法字符串!\n\n 请不要在参数中出现：;,and,select,update,insert,delete,chr 等非法字符!\n\n不要做无聊的事情!谢谢!');location.href='" & errPage & "';</Script>")
                        End Select
                        ' Ends the response after the first offending parameter, so later
                        ' parameters are not checked.
                        Response.End()
                    End If

                End If
            End If
        Next

    End Function


    ''' <summary>
    ''' Builds a table of links to travel_show.aspx?SID=ID, one nested row per DataRow, using the
    ''' Mtitle, MCLR and ID columns. The visible text is Mtitle cut by gotTopic to LFont width, and
    ''' an empty array returns "暂无信息".
    ''' </summary>
    Public Function FcInfoList(ByVal R() As DataRow, ByVal LFont As Integer, ByVal IMG As String) As String
        Dim htmlOne, htmlTwo, htmlThree, strHtml, strTitle, strSum As String
        Dim strTopic As String
        Dim str As String
        Dim strFC(3) As String
        Dim strColor As String
        ' UBound of a zero-length array is -1, which is how the no-data case is detected.
        If UBound(R) < 0 Then
            FcInfoList = "暂无信息"
            Exit Function
        End If
        '............................................................................
        strHtml = "<TABLE cellSpacing=0 cellPadding=0 width=98% align=center border=0>"
        strSum = "</TABLE>"

        htmlOne = "<TR><TD><TABLE cellSpacing=0 cellPadding=3 width=100% align=center border=0><TR><TD vAlign=center width=5%>"
        htmlTwo = " </TD><TD vAlign=center width=95%>"
        htmlThree = " </TD></TR></TABLE></TD></TR>"
        strFC(1) = "<DIV align=left><A href=travel_show.aspx?SID="
        strFC(2) = "  target=_blank>"
        strFC(3) = "</A></DIV>"
        '.............................................
        Dim strUrlOr As String
        strHtml &= ""
        For I As Integer = 0 To UBound(R)
            ' The full title goes into the link's title attribute while the shortened topic is the
            ' visible text.
            strTitle = CStr(R(I).Item("Mtitle"))
            strTopic = gotTopic(strTitle, LFont)

            str = htmlOne & "<IMG Src=" & IMG & ">" & htmlTwo

            '.........................
            strColor = CStr(R(I).Item("MCLR"))
            ' An MCLR value of "#" means no colour, so the text is not wrapped in a FONT tag.
            If strColor = "#" Then
                strUrlOr = strFC(1) & CStr(R(I).Item("ID")) & " title=" & strTitle & strFC(2)
                strUrlOr &= strTopic & strFC(3)
            Else
                strUrlOr = strFC(1) & CStr(R(I).Item("ID")) & " title=" & strTitle & strFC(2) & "<FONT color='"
                strUrlOr &= strColor & "'>" & strTopic & "</FONT>" & strFC(3)
            End If
            '.........................................................
            str &= strUrlOr & htmlThree
            strHtml &= str
        Next
        strHtml = strHtml & strSum
        '.........................................................
        FcInfoList = strHtml
    End Function

    ''' <summary>
    ''' Like FcInfoList, but the visible title is "[HType]HName", links go to Sfyf_show.aspx?ID=,
    ''' rows carry class Myline, and there is no per-row colour.
    ''' </summary>
    Public Function FcInfoOther(ByVal R() As DataRow, ByVal LFont As Integer, ByVal IMG As String) As String
        Dim htmlOne, htmlTwo, htmlThree, strHtml, strTitle, strSum As String
        Dim strTopic As String
        Dim str As String
        Dim strFC(3) As String
        If UBound(R) < 0 Then
            FcInfoOther = "暂无信息"
            Exit Function
        End If
        '............................................................................
        strHtml = "<TABLE cellSpacing=0 cellPadding=0 width=98% align=center border=0>"
        strSum = "</TABLE>"

        htmlOne = "<TR  Class=Myline><TD><TABLE cellSpacing=0 cellPadding=3 width=100% align=center border=0><TR><TD vAlign=center width=5%>"
        htmlTwo = " </TD><TD vAlign=center width=95%>"
        htmlThree = " </TD></TR></TABLE></TD></TR>"
        strFC(1) = "<DIV align=left><A href=Sfyf_show.aspx?ID="
        strFC(2) = "  target=_blank>"
        strFC(3) = "</A></DIV>"
        '.............................................
        Dim strUrlOr As String
        strHtml &= ""
        For I As Integer = 0 To UBound(R)
            ' + on row items typed as Object concatenates when both sides are strings; the
            ' bracketed type prefix also counts toward the gotTopic width.
            strTitle = "[" + R(I).Item("HType") + "]" + R(I).Item("HName")
            strTopic = gotTopic(strTitle, LFont)

            str = htmlOne & "<IMG Src=" & IMG & ">" & htmlTwo

            '.........................
            strUrlOr = strFC(1) & CStr(R(I).Item("ID")) & " title=" & strTitle & strFC(2)
            strUrlOr &= strTopic & strFC(3)
            '.........................................................
            str &= strUrlOr & htmlThree
            strHtml &= str
        Next
        strHtml = strHtml & strSum
        '.........................................................
        FcInfoOther = strHtml
    End Function

    ''' <summary>
    ''' Same as FcInfoOther but the link page comes from Url, e.g. Url "news.aspx" and ID 7 give
    ''' href=news.aspx?ID=7.
    ''' </summary>
    Public Function FcInfoOtherurl(ByVal R() As DataRow, ByVal LFont As Integer, ByVal IMG As String, ByVal Url As String) As String
        Dim htmlOne, htmlTwo, htmlThree, strHtml, strTitle, strSum As String
        Dim strTopic As String
        Dim str As String
        Dim strFC(3) As String
        If UBound(R) < 0 Then
            FcInfoOtherurl = "暂无信息"
            Exit Function
        End If
        '............................................................................
        strHtml = "<TABLE cellSpacing=0 cellPadding=0 width=98% align=center border=0>"
        strSum = "</TABLE>"

        htmlOne = "<TR  Class=Myline><TD><TABLE cellSpacing=0 cellPadding=3 width=100% align=center border=0><TR><TD vAlign=center width=5%>"
        htmlTwo = " </TD><TD vAlign=center width=95%>"
        htmlThree = " </TD></TR></TABLE></TD></TR>"
        strFC(1) = "<DIV align=left><A href=" & Url & "?ID="
        strFC(2) = "  target=_blank>"
        strFC(3) = "</A></DIV>"
        '.............................................
        Dim strUrlOr As String
        strHtml &= ""
        For I As Integer = 0 To UBound(R)
            strTitle = "[" + R(I).Item("HType") + "]" + R(I).Item("HName")
            strTopic = gotTopic(strTitle, LFont)

            str = htmlOne & "<IMG Src=" & IMG & ">" & htmlTwo

            '.........................
            strUrlOr = strFC(1) & CStr(R(I).Item("ID")) & " title=" & strTitle & strFC(2)
            strUrlOr &= strTopic & strFC(3)
            '.........................................................
            str &= strUrlOr & htmlThree
            strHtml &= str
        Next
        strHtml = strHtml & strSum
        '.........................................................
        FcInfoOtherurl = strHtml
    End Function
    ''' <summary>
    ''' Same as FcInfoOtherurl except the bracketed type is followed by the HLD column instead of
    ''' HName.
    ''' </summary>
    Public Function FcInfoOtherurl1(ByVal R() As DataRow, ByVal LFont As Integer, ByVal IMG As String, ByVal Url As String) As String
        Dim htmlOne, htmlTwo, htmlThree, strHtml, strTitle, strSum As String
        Dim strTopic As String
        Dim str As String
        Dim strFC(3) As String
        If UBound(R) < 0 Then
            FcInfoOtherurl1 = "暂无信息"
            Exit Function
        End If
        '............................................................................
        strHtml = "<TABLE cellSpacing=0 cellPadding=0 width=98% align=center border=0>"
        strSum = "</TABLE>"

        htmlOne = "<TR  Class=Myline><TD><TABLE cellSpacing=0 cellPadding=3 width=100% align=center border=0><TR><TD vAlign=center width=5%>"
        htmlTwo = " </TD><TD vAlign=center width=95%>"
        htmlThree = " </TD></TR></TABLE></TD></TR>"
        strFC(1) = "<DIV align=left><A href=" & Url & "?ID="
        strFC(2) = "  target=_blank>"
        strFC(3) = "</A></DIV>"
        '.............................................
        Dim strUrlOr As String
        strHtml &= ""
        For I As Integer = 0 To UBound(R)
            strTitle = "[" + R(I).Item("HType") + "]" + R(I).Item("HLD")
            strTopic = gotTopic(strTitle, LFont)

            str = htmlOne & "<IMG Src=" & IMG & ">" & htmlTwo

            '.........................
            strUrlOr = strFC(1) & CStr(R(I).Item("ID")) & " title=" & strTitle & strFC(2)
            strUrlOr &= strTopic & strFC(3)
            '.........................................................
            str &= strUrlOr & htmlThree
            strHtml &= str
        Next
        strHtml = strHtml & strSum
        '.........................................................
        FcInfoOtherurl1 = strHtml
    End Function
    ''' <summary>
    ''' Returns the first column of the first row from ExecuteScalar, converted to a string (a count
    ''' of 42 becomes "42"); DBNull becomes "". With no rows, ExecuteScalar returns Nothing, which
    ''' VB string comparisons treat as "".
    ''' </summary>
    Public Function XCRetReGStep(ByVal Str As String) As String

        Dim objconn As OleDb.OleDbConnection
        Try
            Dim strConDB As String
            Dim objcmd As OleDb.OleDbCommand
            Dim Re As Object
            strConDB = XCSqlCon()
            objconn = New OleDb.OleDbConnection(strConDB)

            objconn.Open()

            objcmd = New OleDb.OleDbCommand
            objcmd.Connection = objconn
            objcmd.CommandText = Str
            Re = objcmd.ExecuteScalar

            If IsDBNull(Re) Then
                XCRetReGStep = ""
            Else
                XCRetReGStep = Re
            End If
            objcmd.Dispose()

            objconn.Dispose()
        Catch ex As Exception
            ' On any exception the SQL text is written into the page and the return value stays
            ' Nothing, which the paging methods then pass to CInt.
            Response.Write(Str)
        Finally
            ' Close after Dispose does no harm; the Finally also closes the connection when the
            ' command fails.
            If Not objconn Is Nothing Then objconn.Close()
        End Try
    End Function
    ''' <summary>
    ''' User gate keyed on the literal "MeUserID" rather than one of the Sky* key fields; a missing
    ''' entry alerts, redirects to index.aspx and ends the response.
    ''' </summary>
    Public Sub IsUserLogin()
        IsDomainGo()
        If Session("MeUserID") Is Nothing Then
            Response.Write(ShowMess("请登录之后操作!", "index.aspx"))
            Response.End()
        End If

    End Sub


    ''' <summary>
    ''' DBNull or empty returns a single space. Otherwise apostrophes are removed, commas become
    ''' "、", spaces and NUL characters are trimmed, and inner spaces are removed too, e.g. "a, b'c"
    ''' becomes "a、bc".
    ''' </summary>
    Public Function IsNullDate(ByVal s) As String
        Dim SS As String
        If IsDBNull(s) Then
            SS = ""
        Else
            ' Implicit conversion of the Object: Nothing becomes a Nothing string, which then
            ' compares equal to "" and yields the single space.
            SS = s
        End If
        If SS = "" Then
            IsNullDate = " "
        Else
            IsNullDate = SS.Replace("'", "").Replace(",", "、").Trim(" "c, Chr(0)).Replace(" ", "")
        End If
    End Function


    ''' <summary>
    ''' Like IsNullDate, but empty input returns "" and spaces are kept; only NUL characters are
    ''' trimmed, so "x, y" becomes "x、 y".
    ''' </summary>
    Public Function XcIsDBNull(ByVal s) As String
        Dim SS As String
        If IsDBNull(s) Then
            SS = ""
        Else
            SS = s
        End If
        If SS = "" Then
            XcIsDBNull = ""
        Else
            XcIsDBNull = SS.Replace("'", "").Replace(",", "、").Trim(Chr(0), Chr(0))
        End If
    End Function


    ''' <summary>
    ''' Maps the virtual path and reads the whole file in the system's default ANSI encoding; a
    ''' missing file gives "". InitUserRegInfoGet relies on that "" to fail its comparison.
    ''' </summary>
    Public Function XcReadTxt(ByVal FileName As String) As String
        Dim line As String
        FileName = Server.MapPath(FileName)
        ''判断文件时候存在
        If System.IO.File.Exists(FileName) = True Then
            ''创建流对象，指定文本文件以及编码方式
            Dim m_sr As New StreamReader(FileName, System.Text.Encoding.Default)
            ''读取所有
            line = m_sr.ReadToEnd()
            ''关闭对象
            m_sr.Close()
        Else
            line = ""
        End If
        XcReadTxt = line
    End Function

    ''' <summary>
    ''' Unlike XcReadTxt and Txt2008, FileName is used as given with no MapPath, so it must be a
    ''' physical path. An existing file is overwritten, and append mode on a missing file simply
    ''' creates it, so the file always ends up holding just Str. Returns 0 on success, or 1 after
    ''' writing the exception text to the page.
    ''' </summary>
    Public Function XcWriteTxt(ByVal FileName As String, ByVal Str As String) As Integer
        Try
            Dim sw As StreamWriter
            If System.IO.File.Exists(FileName) = True Then
                sw = New StreamWriter(FileName, False, Encoding.Default)
            Else
                sw = New StreamWriter(FileName, True, Encoding.Default)
            End If
            sw.Write(Str)

            ''关闭文本
            sw.Close()
            XcWriteTxt = 0
        Catch ex As Exception
            Response.Write(ex.ToString())
            XcWriteTxt = 1
        End Try
    End Function

    ''' <summary>
    ''' Single access point for the connection string; CreateDataSet, CreateDataTable, the paging
    ''' methods and XCRetReGStep all read ConnStr through here.
    ''' </summary>
    Public Function XCSqlCon() As String
        XCSqlCon = ConnStr
    End Function

    ''' <summary>
    ''' Turns Now.ToString into a compact stamp by removing spaces, the Chinese AM/PM markers,
    ''' colons and hyphens. A value shaped like Y-M-D 下午 h:mm:ss becomes YMDhmmss. Cultures that use
    ''' slashes keep them, since only hyphens are removed.
    ''' </summary>
    Public Function NowStr() As String
        Dim Str As String
        Str = Now.ToString
        Str = Str.Replace(" ", "").Replace("上午", "").Replace("下午", "")
        Str = Str.Replace(":", "")
        Str = Str.Replace("-", "")
        Return Str
    End Function


    ''' <summary>
    ''' Returns a head fragment: a skin script, a stylesheet link chosen by the XcStyleID cookie, a
    ''' movable-div script, and a setTexttoDiv call with the current page's help text when the
    ''' XcUMenu table has one.
    ''' </summary>
    Public Function CssAllUser() As String
        Dim StyleStr = "Style/01/Public.css"
        Dim HelpInfo As String
        Dim isHelp As Boolean
        Dim UrlLink() As String
        Dim Url, Str As String, Str1 As String, UrlH() As String
        Dim SqlInfo As String
        Dim coo As String = "XcStyleID"
        ' A present cookie supplies the stylesheet path as is; when it is absent, the default path
        ' is both used and stored in a cookie lasting ten years.
        If Not (Request.Cookies(coo) Is Nothing) Then
            StyleStr = Request.Cookies(coo).Value.ToString               '读取风格信息
        Else
            Dim Style_Cookie As New HttpCookie(coo)
            Style_Cookie.Value = StyleStr
            Style_Cookie.Expires = DateTime.Now.AddYears(10)
            Response.Cookies.Add(Style_Cookie)      '保存风格信息
        End If
        Str = "<script language='javascript' src='js/AdminSkinDot.js'></script>" & vbCr
        Str &= "<link href='" & StyleStr & "' rel='stylesheet' id='mainCss' type='text/css'>" & vbCr

        ReDim UrlLink(50)

        '读取帮助信息
        '..........................................................................
        Url = Request.CurrentExecutionFilePath.ToLower()
        Url = Url.Replace("\", "/").Trim("/"c)
        UrlH = Url.Split("/"c)
        Url = UrlH(UBound(UrlH))
        isHelp = False
        HelpInfo = Url
        Str &= "<script language='javascript' src='js/Move.js'></script>" & vbCr        '自由移动
        ' isHelp=True here means there is no help, and it suppresses the script below.
        If HelpInfo = "#" Or HelpInfo = "" Then
            HelpInfo = "此页无帮助信息"
            isHelp = True
        Else
            Dim TableName As String
            TableName = "XcUMenu"
            ' Doubling apostrophes keeps the file name a valid SQL literal; only rows with
            ' IsShow=0 are considered.
            SqlInfo = "Select HelpInfo From " & TableName & " Where IsShow=0 And Nurl='" & Replace(HelpInfo.ToString(), "'", "''") & "'"
            HelpInfo = XCRetReGStep(SqlInfo)
            isHelp = False
            If HelpInfo = "" Then
                isHelp = True
                HelpInfo = "此页无帮助信息"
            End If
        End If
        ' The empty Then branch means the help script is emitted only when a help text was found.
        If isHelp Then
        Else
            ' HelpInfo is placed inside a double-quoted JavaScript string as is.
            Str &= "<script language='javascript'>setTexttoDiv(""" & HelpInfo & """);</script>" & vbCr
        End If
        CssAllUser = Str
    End Function

    ''' <summary>
    ''' SqlAll uses indexes 1 to 4: count query, data query, table name and key field; index 0 is
    ''' ignored. The method writes page links and a page selector into LitPage, fills only the
    ''' current page's rows, and binds them to DataShow. It has no Return statement.
    ''' </summary>
    Public Function DataGridPage(ByRef DataShow As DataGrid, ByVal SqlAll() As String, ByRef LitPage As Literal, ByVal CPage As Integer)
        Dim myConn As OleDbConnection
        Dim myCmd As OleDbCommand
        myConn = New OleDbConnection
        myCmd = New OleDbCommand
        '数据库联结
        '建立Connection对象的实例
        Dim iPage As String
        Dim ispage As String
        Dim sNext As String
        Dim iLen1 As Integer, PSize As Integer
        Dim sStr As String
        Dim i As Integer
        Dim sUrl As String = "?"
        Dim iPCount As Integer  '总页数
        Dim nPage As Integer    '当前页 
        Dim allcount As String
        ConnStr = XCSqlCon()
        '读取SQL
        Dim SQL As String = SqlAll(1)
        Dim DsSQL As String = SqlAll(2)
        Dim sTable As String = SqlAll(3)
        Dim TheKey As String = SqlAll(4)
        '//读取全局页面显示尺寸

        Dim sSpace As String
        ' A session entry under the SkySpage key overrides the default. sSpace is a String, so the
        ' arithmetic below converts it to a number each time.
        sSpace = Session(SkySpage)
        If sSpace Is Nothing Then
            sSpace = PageSizeAll
        End If
        DataShow.PageSize = sSpace       '设定每页显示的个数
        PSize = 5   '每页个数
        nPage = CPage
        '.................................................................................
        allcount = XCRetReGStep(SQL)
        iLen1 = CInt(allcount)
        iPCount = iLen1
        ' Ceiling division: 23 rows at 10 per page gives 23 Mod 10 = 3, so 23\10+1 = 3 pages; 20
        ' rows gives 2; 0 rows gives 0, which the next check raises to 1.
        If (iLen1 Mod sSpace = 0) Then
            iPCount = iLen1 / sSpace
        Else
            iPCount = iLen1 \ sSpace + 1    '得到总页数
        End If
        If (iPCount = 0) Then
            iPCount = 1
        End If
        ' Only requests beyond the last page are pulled back; the nPage copy keeps the Fill offset
        ' in step with the clamped page.
        If CPage > iPCount Then
            CPage = iPCount
            nPage = CPage
        End If


        '.................................................................................

        sStr = Request.Url.ToString
        ' JoinChar returns the current URL ending in "currentpage=", so appending a page number
        ' forms each link target.
        sStr = JoinChar(sStr)
        sUrl = HttpUtility.HtmlAttributeEncode(sStr)
        Dim sQuote As String
        sQuote = """"

        ' Shows up to five earlier pages plus the current one in red, then up to five later pages
        ' capped at the page count. At page 8 of 20 that is links 3 to 8, then 9 to 13.
        For i = CPage - PSize To CPage
            If i > 0 Then
                If i = CPage Then
                    iPage &= "<a href=" & sQuote & sUrl & i.ToString & sQuote & "><font color='#FF0000'>[" & i.ToString & "]</Font></a>"
                Else
                    iPage &= "<a href=" & sQuote & sUrl & i.ToString & sQuote & ">[" & i.ToString & "]</a>"
                End If
            End If
        Next
        For i = CPage + 1 To CPage + PSize
            If i <= iPCount Then
                sNext &= "<a href=" & sQuote & sUrl & i.ToString & sQuote & ">[" & i.ToString & "]</a>"
            End If
        Next
        '...........................
        ispage = "<select class='XcSelect' name='pagef' size='1' " & "onchange=" & Chr(34) & "javascript:window.location='" & HttpUtility.HtmlAttributeEncode(HttpUtility.JavaScriptStringEncode(sStr)) & "'+this.options[this.selectedIndex].value;" & Chr(34) & ">"
        ' One option per page, with the current page marked selected.
        For i = 1 To iPCount
            ispage &= "<option value='" & i.ToString & "'"
            If CPage = i Then

                ispage &= " selected "
            End If
            ispage &= ">第" & i.ToString & "页</option>"
        Next
        ispage &= "</select>"

        LitPage.Text = iPage & sNext & " 页数:[" & CPage.ToString & "/" & iPCount.ToString & "] 转到:" & ispage
        '........................................................
        Dim myDataSet As New DataSet()
        '建立DataSet对象，并利用DataAdapter对象将数据填入
        '数据库联结
        myConn.ConnectionString = ConnStr
        SQL = DsSQL
        myConn.Open()
        '设定command对象所使用的Connection对象
        myCmd.Connection = myConn
        '设定command对象所执行的T-SQL语法命令
        myCmd.CommandText = SQL
        '建立DataAdapter对象，并利用command对象执行T-SQL查询
        Dim myDataAdapter As New OleDbDataAdapter(myCmd)

        ' Fill(dataset, startRecord, maxRecords, table) runs the whole data query and keeps only
        ' one page of rows, e.g. page 3 at 10 rows per page keeps records 20 to 29.
        myDataAdapter.Fill(myDataSet, CInt((nPage - 1) * CDbl(sSpace)), CInt(sSpace), sTable)
        myCmd.Dispose()
        myConn.Close()
        myConn.Dispose()

        ' DataKeyField lets handlers look up each row's key through DataKeys.
        DataShow.DataKeyField = TheKey    '按照门派ID行
        DataShow.DataSource = myDataSet.Tables(sTable)
        DataShow.DataBind()
        ' The grid's items were created by DataBind, so the DataSet can be cleared and disposed
        ' afterwards.
        myDataSet.Clear()
        myDataSet.Dispose()
    End Function


    ''' <summary>
    ''' Same paging and link building as DataGridPage, fixed at 8 rows per page; it returns the
    ''' page's table instead of binding a grid, and still fills LitPage.
    ''' </summary>
    Public Function DataGSetPage(ByVal SqlAll() As String, ByRef LitPage As Literal, ByVal CPage As Integer) As DataTable
        Dim myConn As OleDbConnection
        Dim myCmd As OleDbCommand
        myConn = New OleDbConnection
        myCmd = New OleDbCommand
        '数据库联结
        '建立Connection对象的实例
        Dim iPage As String
        Dim ispage As String
        Dim sNext As String
        Dim iLen1 As Integer, PSize As Integer
        Dim sStr As String
        Dim i As Integer
        Dim sUrl As String = "?"
        Dim iPCount As Integer  '总页数
        Dim nPage As Integer    '当前页 
        Dim allcount As String
        ConnStr = XCSqlCon()
        '读取SQL
        Dim SQL As String = SqlAll(1)
        Dim DsSQL As String = SqlAll(2)
        Dim sTable As String = SqlAll(3)
        Dim TheKey As String = SqlAll(4)
        '//读取全局页面显示尺寸

        Dim sSpace As String
        sSpace = 8
        PSize = 5   '每页个数
        nPage = CPage
        '.................................................................................
        allcount = XCRetReGStep(SQL)
        iLen1 = CInt(allcount)
        iPCount = iLen1
        If (iLen1 Mod sSpace = 0) Then
            iPCount = iLen1 / sSpace
        Else
            iPCount = iLen1 \ sSpace + 1    '得到总页数
        End If
        If (iPCount = 0) Then
            iPCount = 1
        End If
        If CPage > iPCount Then
            CPage = iPCount
            nPage = CPage
        End If


        '.................................................................................

        sStr = Request.Url.ToString
        sStr = JoinChar(sStr)
        sUrl = HttpUtility.HtmlAttributeEncode(sStr)
        Dim sQuote As String = """"

        For i = CPage - PSize To CPage
            If i > 0 Then
                If i = CPage Then
                    iPage &= "<a href=" & sQuote & sUrl & i.ToString & sQuote & "><font color='#FF0000'>[" & i.ToString & "]</Font></a>"
                Else
                    iPage &= "<a href=" & sQuote & sUrl & i.ToString & sQuote & ">[" & i.ToString & "]</a>"
                End If
            End If
        Next
        For i = CPage + 1 To CPage + PSize
            If i <= iPCount Then
                sNext &= "<a href=" & sQuote & sUrl & i.ToString & sQuote & ">[" & i.ToString & "]</a>"
            End If
        Next
        '...........................
        ispage = "<select class='XcSelect' name='pagef' size='1' " & "onchange=" & Chr(34) & "javascript:window.location='" & HttpUtility.HtmlAttributeEncode(HttpUtility.JavaScriptStringEncode(sStr)) & "'+this.options[this.selectedIndex].value;" & Chr(34) & ">"
        For i = 1 To iPCount
            ispage &= "<option value='" & i.ToString & "'"
            If CPage = i Then

                ispage &= " selected "
            End If
            ispage &= ">第" & i.ToString & "页</option>"
        Next
        ispage &= "</select>"

        LitPage.Text = iPage & sNext & " 页数:[" & CPage.ToString & "/" & iPCount.ToString & "] 转到:" & ispage
        '........................................................
        Dim myDataSet As New DataSet()
        '建立DataSet对象，并利用DataAdapter对象将数据填入
        '数据库联结
        myConn.ConnectionString = ConnStr
        SQL = DsSQL
        myConn.Open()
        '设定command对象所使用的Connection对象
        myCmd.Connection = myConn
        '设定command对象所执行的T-SQL语法命令
        myCmd.CommandText = SQL
        '建立DataAdapter对象，并利用command对象执行T-SQL查询
        Dim myDataAdapter As New OleDbDataAdapter(myCmd)

        myDataAdapter.Fill(myDataSet, CInt((nPage - 1) * CDbl(sSpace)), CInt(sSpace), sTable)
        myCmd.Dispose()
        myConn.Close()
        myConn.Dispose()

        DataGSetPage = myDataSet.Tables(sTable)

    End Function
    ''' <summary>
    ''' Returns the URL lower-cased, stripped of leading and trailing &amp; and ?, and ending with
    ''' "currentpage=". With no query it appends "?currentpage="; with a query but no page parameter
    ''' it appends "&amp;currentpage="; otherwise it removes the old page segment first. Because the
    ''' whole URL is lower-cased, other parameter values lose their case.
    ''' </summary>
    Public Function JoinChar(ByVal strUrl As String) As String
        Dim strUrlstr As String
        Dim st2, sl As String
        Dim l1, p1 As Integer

        Dim sPageCurrent As String
        sPageCurrent = PageCurrent

        strUrlstr = strUrl.Trim("&").Trim("?").ToLower
        If strUrlstr.LastIndexOf("?") <= 0 Then
            '................................................................................................
            strUrlstr &= "?" & sPageCurrent & "="
            '................................................................................................
        Else
            ' An existing page parameter is found by substring search, so any occurrence of
            ' "currentpage" in the URL counts.
            If strUrlstr.IndexOf(sPageCurrent) <= 0 Then
                '................................................................................................
                strUrlstr &= "&" & sPageCurrent & "="
                '................................................................................................
            Else
                '............................................................................................
                '开始计算剔除后继续连接字符串
                l1 = strUrlstr.IndexOf(sPageCurrent)
                ' For example, "/a.aspx?x=1&currentpage=3&y=2" gives st2 "currentpage=3&y=2" and
                ' sl "currentpage=3&"; removing sl and appending "&currentpage=" gives
                ' "/a.aspx?x=1&y=2&currentpage=".
                p1 = strUrlstr.Length
                '..............................................................................
                st2 = strUrlstr.Substring(l1, p1 - l1)
                p1 = st2.IndexOf("&")
                If p1 > 0 Then
                    sl = st2.Substring(0, p1 + 1)
                    st2 = st2.Replace(sl, "")
                    strUrlstr = strUrlstr.Replace(sl, "") + "&" + sPageCurrent + "="
                Else
                    ' When the page parameter is last, e.g. "/a.aspx?x=1&currentpage=3", the
                    ' segment is removed and the remaining "&" is reused, giving
                    ' "/a.aspx?x=1&currentpage=".
                    strUrlstr = strUrlstr.Replace(st2, "") + sPageCurrent + "="
                End If

            End If
            '..................................................................................................
        End If
        JoinChar = strUrlstr
    End Function

    ''' <summary>
    ''' Meant for a DataGrid ItemDataBound handler. Data rows get hover highlighting: the row's
    ''' colour is saved in a page-level JavaScript variable and restored on mouseout. Header and
    ''' footer rows are excluded by the index and type tests.
    ''' </summary>
    Public Function DataRowColorChange(ByRef e As System.Web.UI.WebControls.DataGridItemEventArgs)
        If e.Item.ItemIndex >= 0 Then
            If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
                e.Item.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#EEEEEE'")
                e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor")
            End If
        End If

    End Function


    '开始定义内部函数的开始
    Public Function JsScriptLR(ByVal S As String) As String
        ' "<br>" becomes the two characters backslash and n, which JavaScript reads as a line
        ' break inside the single-quoted string passed to showalertMess.
        S = S.Replace("<br>", "\n")
        Dim ALine As String = ""
        Dim ScriptHead As String
        ScriptHead = "<Script  Language=""JavaScript"">" & ALine
        ScriptHead &= " showalertMess('" & S & "');" & ALine
        ScriptHead &= "</Script>" & ALine
        JsScriptLR = ScriptHead
    End Function


    ''' <summary>
    ''' Returns the currentpage query value, or "1" when it is missing or not numeric, e.g.
    ''' "?currentpage=abc" gives "1". Numeric values pass unchanged, so "2.5" is returned as is.
    ''' </summary>
    Function DisPlayUrlPageCurrent() As String
        Dim sS As String
        sS = Request.QueryString(PageCurrent)
        If sS = "" Then
            sS = "1"
        End If
        If IsNumeric(sS) = False Then
            sS = 1
        End If

        DisPlayUrlPageCurrent = sS
    End Function

    ''' <summary>
    ''' The arrays are parallel: a(ii) is a column index and L(ii) its display width. Each listed
    ''' cell is padded or cut by JudgeLenRemove and keeps its full original text as a tooltip. L
    ''' needs at least as many elements as a.
    ''' </summary>
    Public Function GoJLeftL(ByRef e As System.Web.UI.WebControls.DataGridItemEventArgs, ByVal a() As String, ByVal L() As String)


        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim ii As Integer, jj As Integer
            Dim sBDR As String
            Dim LR As String

            For ii = 0 To UBound(a)
                jj = CInt(a(ii))
                sBDR = e.Item.Cells(jj).Text.ToString()
                LR = JudgeLenRemove(sBDR, CInt(L(ii)))
                e.Item.Cells(jj).Text = LR
                e.Item.Cells(jj).Attributes.Add("title", sBDR)
            Next

        End If

    End Function

    ''' <summary>
    ''' Returns an empty table with columns ID, dayName, dayvalue, daydiv and dayNum, for callers to
    ''' fill with rows.
    ''' </summary>
    Public Function CreateDataYMD(ByVal DName As String) As DataTable

        ' Creating   a   DataTable.
        Dim dtYMD As DataTable = New DataTable(DName)

        Dim dataColumn As DataColumn
        dataColumn = New DataColumn("ID", GetType(System.Int32))
        ' Adding the Column to the DataTable.
        dtYMD.Columns.Add(dataColumn)

        dataColumn = New DataColumn("dayName", GetType(System.String))
        ' Adding the Column to the DataTable.
        dtYMD.Columns.Add(dataColumn)

        dataColumn = New DataColumn("dayvalue", GetType(System.String))
        ' Adding the Column to the DataTable.
        dtYMD.Columns.Add(dataColumn)

        dataColumn = New DataColumn("daydiv", GetType(System.String))
        ' Adding the Column to the DataTable.
        dtYMD.Columns.Add(dataColumn)

        dataColumn = New DataColumn("dayNum", GetType(System.Int32))
        ' Adding the Column to the DataTable.
        dtYMD.Columns.Add(dataColumn)

        Return dtYMD
    End Function
    '结束定义内部函数的开始

    Public Function ButtonStyle(ByVal title As String, ByVal url As String) As String
        ' Builds a button that navigates to url on click and switches between the buttonclickblur
        ' and buttonclickfocus classes on mouse out and over; title appears unquoted in both the
        ' title and value attributes.
        Dim ButtonStyle1 As String

        ButtonStyle1 = "<input onClick=""window.location.href='" & url & "';" & """"
        ButtonStyle1 &= "  title=" & title & "  value=" & title & " "
        ButtonStyle1 &= " type='button' name='Submit1' onMouseOut=""this.className='buttonclickblur'"" onMouseOver=""this.className='buttonclickfocus'"""
        ButtonStyle1 &= " class='buttonclickblur'>"
        ButtonStyle = ButtonStyle1
    End Function

    '检测字符串的长度，如果该长度小于指定的长度，则参照居中排列的算法进行字符串的填充空格
    Public Function JudgeLenRemove(ByVal Str As String, ByVal LJ As Integer) As String
        ' Width is measured by strLength, where wide characters count 2. A shorter string gets
        ' half the gap as spaces on each side; a string at or over the width is cut by gotTopic.
        ' For example, "ab" at width 6 gives a gap of 4 and two spaces each side.
        Dim Lj1, L As Integer
        Dim Str1, Str2 As String
        Lj1 = LJ
        Str1 = Str
        L = strLength(Str)
        If L < Lj1 Then
            Lj1 = Lj1 - L
            ' Lj1 is an Integer, so an odd gap rounds to even: 5/2 = 2.5 becomes 2, while 3/2 =
            ' 1.5 becomes 2.
            Lj1 = Lj1 / 2
            Str1 = Space(Lj1) & Str & Space(Lj1)
        Else
            Str1 = gotTopic(Str, Lj1)
        End If

        JudgeLenRemove = Str1
    End Function

    ''' <summary>
    ''' Display width with characters whose Asc code exceeds 255 counting 2, e.g. "ab中" gives 4. The
    ''' result is returned as an Object.
    ''' </summary>
    Public Function strLength(ByVal str As String)
        On Error Resume Next
        ' Holds a boxed True for .NET strings, so the counting branch runs.
        Dim IsChinese As Object = (Len("中国") = 2)
        Dim c, i, l, t
        If IsChinese Then
            l = Len(str)
            t = l
            For i = 1 To l
                c = Asc(Mid(str, i, 1))
                If c < 0 Then
                    c = c + 65536
                End If
                If c > 255 Then
                    t = t + 1
                End If
            Next
            strLength = t
        Else
            strLength = Len(str)
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Stores the two SQL strings in session under the current file name plus "A" and "B", e.g.
    ''' "/list.aspxA", then redirects to the same URL, lower-cased and with a trailing # removed.
    ''' Response.Redirect ends the current request.
    ''' </summary>
    Public Function GoUrlSession(ByVal Sql As String, ByVal sql1 As String)
        Dim sUrl As String
        Dim sFile As String = GetUrlFile()
        Session(sFile & "A") = Sql
        Session(sFile & "B") = sql1
        sUrl = Request.Url.ToString.ToLower.Trim("#"c)
        Response.Redirect(sUrl)
    End Function

    ''' <summary>
    ''' Returns the last path segment with its leading slash and without the query, e.g.
    ''' ".../a/b.aspx?x=1" becomes "/b.aspx". GoUrlSession uses this to build its session keys.
    ''' </summary>
    Public Function GetUrlFile() As String
        Dim a As String
        Dim b, t As Integer
        a = Request.Url.ToString.ToLower.Trim("#")
        a = a.Replace("\", "/")

        b = a.LastIndexOf("/")
        t = a.Length - b
        a = a.Substring(b, t)
        b = a.LastIndexOf("?")
        If b >= 0 Then a = a.Substring(0, b)

        GetUrlFile = a
    End Function
    '保存Datagrid的数据到Excel
    Public Function DataGridToExcel(ByVal DS As DataGrid, ByVal Title As String)
        ' Writes visible columns as tab-separated text, a header line followed by one line per
        ' grid item, and serves it as an .xls download in GB2312. Headers are upper-cased and "ID"
        ' becomes "'ID", so "StuID" becomes "STU'ID"; an empty header becomes "无标题".
        Dim dataColumn As DataColumn
        Dim i, j As Integer
        Dim tStr As String
        Dim sw As New System.IO.StringWriter
        tStr = ""
        For i = 0 To DS.Columns.Count - 1
            If DS.Columns(i).Visible = True Then
                Dim a As String = DS.Columns(i).HeaderText.ToString.ToUpper.Replace("ID", "'ID")
                If a = "" Then
                    a = "无标题"
                End If
                tStr += a + Chr(9)
            End If
        Next
        sw.WriteLine(tStr)
        For j = 0 To DS.Items.Count - 1
            tStr = ""
            For i = 0 To DS.Columns.Count - 1
                If DS.Columns(i).Visible = True Then
                    ' Cell text is copied as rendered; a tab inside a cell would start a new
                    ' column in the output.
                    tStr += DS.Items(j).Cells(i).Text + Chr(9)

                End If
            Next
            sw.WriteLine(tStr)
        Next
        sw.Close()
        ' The download name comes from NowStr, so it is made of the current time's digits.
        Response.AddHeader("Content-Disposition", "attachment; filename=" + NowStr().ToLower + ".xls")
        Response.ContentType = "application/ms-excel"
        Response.ContentEncoding = System.Text.Encoding.GetEncoding("GB2312")        '解决了乱码问题
        ' Turning view state off keeps hidden form data out of the download.
        EnableViewState = False
        Response.Write(sw)
        ' Ends the response so no page markup follows the exported text.
        Response.End()
    End Function

    ''' <summary>
    ''' Starts the output with a blank line, then a header whose first three columns are always
    ''' renamed 编号, 学号 and 姓名, whatever their column names are; the other headers get the same
    ''' upper-case and "'ID" treatment.
    ''' </summary>
    Public Function DataTableToExcel(ByVal DS As DataTable, ByVal Title As String)
        Dim dataColumn As DataColumn
        Dim i, j As Integer
        Dim tStr As String
        Dim sw As New System.IO.StringWriter
        tStr = ""
        sw.WriteLine(tStr)
        For i = 0 To DS.Columns.Count - 1
            Dim a As String = DS.Columns(i).ColumnName.ToString.ToUpper.Replace("ID", "'ID")
            If a = "" Then
                a = "无标题"
            End If

            If i = 0 Then
                a = "编号"
            ElseIf i = 1 Then
                a = "学号"
            ElseIf i = 2 Then
                a = "姓名"
            End If

            tStr += a + Chr(9)
        Next
        sw.WriteLine(tStr)

        ' Each row's values are turned into strings with ToString, so DBNull becomes an empty
        ' cell.
        For j = 0 To DS.Rows.Count - 1
            tStr = ""
            For i = 0 To DS.Columns.Count - 1
                tStr += DS.Rows(j).Item(i).ToString + Chr(9)
            Next
            sw.WriteLine(tStr)
        Next
        sw.Close()
        Response.AddHeader("Content-Disposition", "attachment; filename=" + NowStr().ToLower + ".xls")
        Response.ContentType = "application/ms-excel"
        Response.ContentEncoding = System.Text.Encoding.GetEncoding("GB2312")        '解决了乱码问题
        EnableViewState = False
        Response.Write(sw)
        Response.End()
    End Function

    ''' <summary>
    ''' Writes data rows only, with no header. An InUserType column is translated, with "1" becoming
    ''' 学生 and any other value, including empty, becoming 教师.
    ''' </summary>
    Public Function DatasToExcel(ByVal DS As DataTable, ByVal Title As String)
        Dim dataColumn As DataColumn
        Dim i, j As Integer
        Dim tStr As String
        Dim sw As New System.IO.StringWriter
        tStr = ""

        Dim typeName As String
        For i = 0 To DS.Rows.Count - 1
            tStr = ""
            For j = 0 To DS.Columns.Count - 1
                If DS.Columns(j).ColumnName.ToLower = "InUserType".ToLower Then
                    typeName = DS.Rows(i).Item(j).ToString
                    If typeName = "1" Then
                        typeName = "学生"
                    Else
                        typeName = "教师"
                    End If
                    tStr += typeName + Chr(9)
                Else
                    tStr += DS.Rows(i).Item(j).ToString + Chr(9)
                End If

            Next
            sw.WriteLine(tStr)
        Next
        sw.Close()
        Response.AddHeader("Content-Disposition", "attachment; filename=" + NowStr().ToLower + ".xls")
        Response.ContentType = "application/ms-excel"
        Response.ContentEncoding = System.Text.Encoding.GetEncoding("GB2312")        '解决了乱码问题
        EnableViewState = False
        Response.Write(sw)
        Response.End()
    End Function


    ''' <summary>
    ''' Requires all four session entries. The Or operators evaluate every test, and any Nothing
    ''' triggers the alert and redirect to the absolute admin login path before the response ends.
    ''' </summary>
    Public Function JwcLogin()
        If Session(SchoolName) Is Nothing Or Session(SkyTermIDInfo) Is Nothing Or Session(SkyUserID) Is Nothing Or Session(SkyUserType) Is Nothing Then
            Response.Write(ShowMess("请不要非法登录到后台,或者您登录的时间太长,需要重新登录！", "/admin/admin_Login.aspx"))
            Response.End()
        End If

    End Function

    ''' <summary>
    ''' Same four-entry test as JwcLogin, but it redirects without an alert to a login page resolved
    ''' relative to the current folder; Redirect ends the request.
    ''' </summary>
    Public Sub GoJwcLogin()
        If Session(SchoolName) Is Nothing Or Session(SkyTermIDInfo) Is Nothing Or Session(SkyUserID) Is Nothing Or Session(SkyUserType) Is Nothing Then
            Response.Redirect("Admin_Login.aspx")
            Response.End()
        End If

    End Sub

    ''' <summary>
    ''' Runs JwcLogin first, then requires the session user type to equal 3, the value UserTypeToStr
    ''' names 超级管理员. Other users are alerted, sent to Admin_News.aspx, and the response ends.
    ''' </summary>
    Public Function MustAdminGL() As String
        JwcLogin()
        If Session(SkyUserType) = 3 Then

        Else
            Response.Write(ShowMess("系统提示您:对不起,该界面必须是管理员才能使用,您的权限不能操作！", "Admin_News.aspx"))
            Response.End()
        End If

    End Function
    Public Function ShowUrlDef() As String
        ShowUrlDef = Request.Url.ToString
    End Function

    ''' <summary>
    ''' Identical to DataGridPage except the page size is fixed at 6 and the session setting is
    ''' ignored.
    ''' </summary>
    Public Function DataGridPage1(ByRef DataShow As DataGrid, ByVal SqlAll() As String, ByRef LitPage As Literal, ByVal CPage As Integer)
        Dim myConn As OleDbConnection
        Dim myCmd As OleDbCommand
        myConn = New OleDbConnection
        myCmd = New OleDbCommand
        '数据库联结
        '建立Connection对象的实例
        Dim iPage As String
        Dim ispage As String
        Dim sNext As String
        Dim iLen1 As Integer, PSize As Integer
        Dim sStr As String
        Dim i As Integer
        Dim sUrl As String = "?"
        Dim iPCount As Integer  '总页数
        Dim nPage As Integer    '当前页 
        Dim allcount As String
        ConnStr = XCSqlCon()
        '读取SQL
        Dim SQL As String = SqlAll(1)
        Dim DsSQL As String = SqlAll(2)
        Dim sTable As String = SqlAll(3)
        Dim TheKey As String = SqlAll(4)
        '//读取全局页面显示尺寸

        Dim sSpace As String
        sSpace = 6
        DataShow.PageSize = sSpace       '设定每页显示的个数
        PSize = 5   '每页个数
        nPage = CPage
        '.................................................................................
        allcount = XCRetReGStep(SQL)
        iLen1 = CInt(allcount)
        iPCount = iLen1
        If (iLen1 Mod sSpace = 0) Then
            iPCount = iLen1 / sSpace
        Else
            iPCount = iLen1 \ sSpace + 1    '得到总页数
        End If
        If (iPCount = 0) Then
            iPCount = 1
        End If
        If CPage > iPCount Then
            CPage = iPCount
            nPage = CPage
        End If


        '.................................................................................

        sStr = Request.Url.ToString
        sStr = JoinChar(sStr)
        sUrl = HttpUtility.HtmlAttributeEncode(sStr)
        Dim sQuote As String
        sQuote = """"

        For i = CPage - PSize To CPage
            If i > 0 Then
                If i = CPage Then
                    iPage &= "<a href=" & sQuote & sUrl & i.ToString & sQuote & "><font color='#FF0000'>[" & i.ToString & "]</Font></a>"
                Else
                    iPage &= "<a href=" & sQuote & sUrl & i.ToString & sQuote & ">[" & i.ToString & "]</a>"
                End If
            End If
        Next
        For i = CPage + 1 To CPage + PSize
            If i <= iPCount Then
                sNext &= "<a href=" & sQuote & sUrl & i.ToString & sQuote & ">[" & i.ToString & "]</a>"
            End If
        Next
        '...........................
        ispage = "<select class='XcSelect' name='pagef' size='1' " & "onchange=" & Chr(34) & "javascript:window.location='" & HttpUtility.HtmlAttributeEncode(HttpUtility.JavaScriptStringEncode(sStr)) & "'+this.options[this.selectedIndex].value;" & Chr(34) & ">"
        For i = 1 To iPCount
            ispage &= "<option value='" & i.ToString & "'"
            If CPage = i Then

                ispage &= " selected "
            End If
            ispage &= ">第" & i.ToString & "页</option>"
        Next
        ispage &= "</select>"

        LitPage.Text = iPage & sNext & " 页数:[" & CPage.ToString & "/" & iPCount.ToString & "] 转到:" & ispage
        '........................................................
        Dim myDataSet As New DataSet()
        '建立DataSet对象，并利用DataAdapter对象将数据填入
        '数据库联结
        myConn.ConnectionString = ConnStr
        SQL = DsSQL
        myConn.Open()
        '设定command对象所使用的Connection对象
        myCmd.Connection = myConn
        '设定command对象所执行的T-SQL语法命令
        myCmd.CommandText = SQL
        '建立DataAdapter对象，并利用command对象执行T-SQL查询
        Dim myDataAdapter As New OleDbDataAdapter(myCmd)

        myDataAdapter.Fill(myDataSet, CInt((nPage - 1) * CDbl(sSpace)), CInt(sSpace), sTable)
        myCmd.Dispose()
        myConn.Close()
        myConn.Dispose()

        DataShow.DataKeyField = TheKey    '按照门派ID行
        DataShow.DataSource = myDataSet.Tables(sTable)
        DataShow.DataBind()
        myDataSet.Clear()
        myDataSet.Dispose()
    End Function

    ''' <summary>
    ''' Collects the host name, server IP and hardware address through GetIPNet, normalises each
    ''' with strCheck, and derives MarkString by chaining JM2 and JM3. That value is compared,
    ''' ignoring case, with the text of a file at the site root. On mismatch or a missing file it
    ''' writes NGG and returns False.
    ''' </summary>
    Public Function InitUserRegInfoGet() As Boolean
        Dim ServerName As String, US As String, hn As String, strTxt1 As String
        Dim myInfo As String

        ServerName = Request.ServerVariables("http_host").ToLower
        Dim CuIP As New GetIPNet
        ' This local WebUrl hides the class field for the rest of the method.
        Dim WebUrl As String, IPAddr As String, MacAddr As String
        Dim RegString, MarkString, strOK As String, ReReStr As String
        Dim ReString As String
        Dim strFile As String = ""
        Dim strReg As String

        WebUrl = ServerName
        If WebUrl.IndexOf(":") > 0 Then WebUrl = WebUrl.Substring(0, WebUrl.IndexOf(":"))
        IPAddr = CuIP.CareFGetIP
        MacAddr = CuIP.CareFGetMac
        '....................................................
        hn = vbCrLf
        myInfo = "网站域名:" & ServerName.ToString & hn
        myInfo &= "运行ＩＰ:" & IPAddr.ToString & hn
        myInfo &= "硬件特征:" & MacAddr.ToString & hn

        ' The three parts are normalised and lower-cased before any combination, so case
        ' differences in the host header do not change the result.
        IPAddr = CuIP.strCheck(IPAddr).ToLower

        ServerName = CuIP.strCheck(ServerName).ToLower
        MacAddr = CuIP.strCheck(MacAddr).ToLower


        strReg = IPAddr & ServerName & MacAddr
        ReString = CuIP.JM1(strReg)    '加密函数1
        myInfo &= "网站特征码:" & ReString.ToString() & hn
        myInfo &= hn
        myInfo &= hn
        '...................................proc
        RegString = CuIP.JM2(CuIP.strCheck(ServerName & IPAddr & MacAddr))
        MarkString = CuIP.JM3(CuIP.strCheck(RegString))


        strFile = "/lanvevan.Lic"

        ' XcReadTxt maps the virtual path and returns "" for a missing file, which fails the test
        ' below.
        strOK = XcReadTxt(strFile) '读取本地机器码	

        If strOK = "" Or strOK.ToLower <> MarkString.ToLower Then
            ' NGG is the meta-plus-iframe markup the constructor built.
            ReString = NGG

            Response.Write(ReString)
            InitUserRegInfoGet = False
            Exit Function

        End If

        InitUserRegInfoGet = True
    End Function

    ''' <summary>
    ''' A failed check produces two outputs: NGG from InitUserRegInfoGet, then NoReg shown through
    ''' ShowMessageDiv.
    ''' </summary>
    Public Sub IsUserUOK()
        If InitUserRegInfoGet() = False Then Response.Write(ShowMessageDiv(NoReg))
    End Sub

    ''' <summary>
    ''' Empty or single-space input becomes "0". Input of 8 or more characters is cut to its first 8
    ''' before CDbl, so "123456789" is read as 12345678. The number is formatted with the current
    ''' culture's currency pattern, and only the full-width ￥ sign is removed. Non-numeric text
    ''' makes CDbl throw.
    ''' </summary>
    Public Function String2Single(ByVal S) As String
        Dim sNum As String
        Dim dNum As Double
        sNum = S
        If sNum = "" Or sNum = " " Then
            sNum = "0"
        End If
        If sNum.Length() >= 8 Then
            sNum = sNum.Substring(0, 8)
        End If

        dNum = CDbl(sNum)
        sNum = String.Format("{0:c}", dNum).ToString
        String2Single = sNum.Replace("￥", "")

    End Function
    ''' <summary>
    ''' Fills Drp with a "请选择学期" placeholder of value 0, then one item per SkyTerm row (text
    ''' Skyterm, value ID), and selects the item matching the session's current term. The term table
    ''' is cached in Application state after the first load, and this class never refreshes it.
    ''' </summary>
    Public Function SkyInitTerm(ByRef Drp As DropDownList)
        Drp.Items.Clear()
        ' Overwrites the shared SkyTermID field. If the session entry is missing, SkyTermID
        ' becomes Nothing and the ToLower comparison below throws.
        SkyTermID = Session(SkyTermIDInfo)
        Dim k As Integer

        Dim llistinfo As ListItem


        llistinfo = New ListItem
        llistinfo.Text = "请选择学期"
        llistinfo.Value = "0"
        Drp.Items.Add(llistinfo)
        '-------------------------------
        TName = "SkyTerm"
        Dim ds_1 As DataSet
        If Application(TName) Is Nothing Then
            SQL = "Select * From " & TName & " Order by ShowID Asc"
            ds_1 = CreateDataSet(SQL, TName)
            Application(TName) = ds_1
        Else
            ds_1 = Application(TName)
        End If
        '//////////////////////////////////////////////////开始初始化每个单元学期
        For k = 0 To ds_1.Tables(TName).Rows.Count - 1
            llistinfo = New ListItem
            llistinfo.Text = ds_1.Tables(TName).Rows(k).Item("Skyterm")
            llistinfo.Value = ds_1.Tables(TName).Rows(k).Item("ID")
            Drp.Items.Add(llistinfo)
            '..................................................................
        Next
        Drp.ClearSelection()
        For k = 0 To Drp.Items.Count - 1
            ' Comparison ignores case; the first match is selected and the loop stops.
            If Drp.Items(k).Value.ToLower = SkyTermID.ToLower Then
                Drp.Items(k).Selected = True
                Exit For
            End If
        Next

    End Function


    ''' <summary>
    ''' Same Application-cached load as SkyInitTerm for the SkyRoom table, with RoomName as both
    ''' text and value; there is no placeholder item and nothing is preselected.
    ''' </summary>
    Public Function SkyInitRoom(ByRef Drp As DropDownList)
        Drp.Items.Clear()
        Dim k As Integer
        Dim llistinfo As ListItem
        '-------------------------------
        TName = "SkyRoom"
        Dim ds_1 As DataSet

        If Application(TName) Is Nothing Then
            SQL = "Select * From " & TName & " Order by ShowID Asc"
            ds_1 = CreateDataSet(SQL, TName)
            Application(TName) = ds_1
        Else
            ds_1 = Application(TName)
        End If

        '//////////////////////////////////////////////////开始初始化每个单元学期
        For k = 0 To ds_1.Tables(TName).Rows.Count - 1
            llistinfo = New ListItem
            llistinfo.Text = ds_1.Tables(TName).Rows(k).Item("RoomName")
            llistinfo.Value = ds_1.Tables(TName).Rows(k).Item("RoomName")
            Drp.Items.Add(llistinfo)
            '..................................................................
        Next

    End Function

    ''' <summary>
    ''' Returns an 8-by-3 array in which only rows 1 to 7 and columns 1 to 2 are written: column 1
    ''' holds a label and column 2 a value. Row 1 is always the version; rows for attributes the
    ''' assembly lacks stay Nothing.
    ''' </summary>
    Public Function GetCustomAssembly() As String(,)
        ' Create an array to hold the names and values of the attributes.
        Dim value(7, 2) As String

        ' Obtain the executing assembly and its version.
        Dim assy As [Assembly] = Assembly.GetExecutingAssembly()
        Dim name As AssemblyName = assy.GetName()

        Dim br As String = "<br>"
        Dim ver As Version = name.Version
        ' - Load the version information into the first two entries.
        value(1, 1) = "Version"
        value(1, 2) = ver.ToString()

        ' Obtain custom attributes 
        Dim items As System.Attribute() = _
            Attribute.GetCustomAttributes(assy)
        Dim counter As Integer = 0
        Dim txt As Reflection.AssemblyTitleAttribute
        Dim desc As Reflection.AssemblyDescriptionAttribute
        Dim cmp As Reflection.AssemblyCompanyAttribute
        Dim prd As Reflection.AssemblyProductAttribute
        Dim cpy As Reflection.AssemblyCopyrightAttribute
        Dim tdm As Reflection.AssemblyTrademarkAttribute
        Dim itm As System.Attribute
        For Each itm In items
            counter += 1
            ' Evaluated the type of attribute.
            If TypeOf itm Is Reflection.AssemblyTitleAttribute Then
                txt = CType(itm, Reflection.AssemblyTitleAttribute)
                value(2, 1) = "Title"
                value(2, 2) = txt.Title.ToString()

            ElseIf TypeOf itm Is Reflection.AssemblyDescriptionAttribute Then
                desc = CType(itm, Reflection.AssemblyDescriptionAttribute)
                value(3, 1) = "Description"
                value(3, 2) = desc.Description.ToString()

            ElseIf TypeOf itm Is Reflection.AssemblyCompanyAttribute Then
                cmp = CType(itm, Reflection.AssemblyCompanyAttribute)
                value(4, 1) = "Company"
                value(4, 2) = cmp.Company.ToString()

            ElseIf TypeOf itm Is Reflection.AssemblyProductAttribute Then
                prd = CType(itm, Reflection.AssemblyProductAttribute)
                value(5, 1) = "Product"
                value(5, 2) = prd.Product.ToString()

            ElseIf TypeOf itm Is Reflection.AssemblyCopyrightAttribute Then
                cpy = CType(itm, Reflection.AssemblyCopyrightAttribute)
                value(6, 1) = "Copyright"
                value(6, 2) = cpy.Copyright.ToString()

            ElseIf TypeOf itm Is Reflection.AssemblyTrademarkAttribute Then
                tdm = CType(itm, Reflection.AssemblyTrademarkAttribute)
                value(7, 1) = "Trademark"
                value(7, 2) = tdm.Trademark.ToString()
            End If
        Next itm

        Return value

    End Function

    ''' <summary>
    ''' Does what XcReplaceCharToData does and also removes %, &lt;, * and ;, e.g. "a b;&lt;c&gt;%"
    ''' becomes "abc&gt;".
    ''' </summary>
    Public Function SkyReplaceBadRequest(ByVal StrChar As String) As String
        Dim strRet As String
        If StrChar = "" Then
            SkyReplaceBadRequest = ""
        Else
            '..............................................................................
            '全部替换是为了防止字符串注入式攻击
            strRet = Replace(Replace(StrChar, "'", ""), "+", "")
            strRet = strRet.Replace(" ", "")
            SkyReplaceBadRequest = strRet.Trim(" ").Replace("%", "").Replace("<", "").Replace("*", "").Replace(";", "")
        End If
    End Function
    ''' <summary>
    ''' Body identical to SkyReplaceBadRequest, so both give the same output for any input.
    ''' </summary>
    Public Function SkyReplaceBad(ByVal StrChar As String) As String
        Dim strRet As String
        If StrChar = "" Then
            SkyReplaceBad = ""
        Else
            '..............................................................................
            '全部替换是为了防止字符串注入式攻击
            strRet = Replace(Replace(StrChar, "'", ""), "+", "")
            strRet = strRet.Replace(" ", "")
            SkyReplaceBad = strRet.Trim(" ").Replace("%", "").Replace("<", "").Replace("*", "").Replace(";", "")
        End If
    End Function

    ''' <summary>
    ''' Lower-cases the raw query string and tests each keyword in turn. On the first hit it logs
    ''' the request, writes the ChkC=3 alert-and-redirect script, and ends the response.
    ''' </summary>
    Public Sub Sql2008()
        ' Errors anywhere below, including inside the logging call, move on to the next statement
        ' instead of stopping the check.
        On Error Resume Next


        Dim errPage, CheckSQL, QStr As String

        Dim AllHy() As String, CheckQE As Boolean, ChkC As Integer, Es As Integer

        errPage = "/Error.aspx"

        QStr = Request.ServerVariables("QUERY_STRING")
        QStr = QStr.ToLower
        '过滤条件
        CheckSQL = "select,select,;,Insert,Update,delete,from,and,chr,',or"
        '初始化变量
        AllHy = CheckSQL.Split(","c)
        CheckQE = False
        ChkC = 3
        '过滤开始
        For Es = 0 To UBound(AllHy)
            Dim Pattern As String = Text.RegularExpressions.Regex.Escape(AllHy(Es).ToLower)
            ' Letter keywords must not touch other letters: "q=color" does not match "or", but the
            ' raw "q=1%20or%202" does, because digits surround it. ";" and "'" are not letters, so
            ' they match anywhere.
            If Char.IsLetter(AllHy(Es), 0) Then Pattern = "(?<![a-z])" & Pattern & "(?![a-z])" '字母关键字须是整词, 词中的字母不算
            If Text.RegularExpressions.Regex.IsMatch(QStr, Pattern) Then
                CheckQE = True
                Exit For
            End If
        Next
        '有过滤参数
        If CheckQE = True Then
            '过滤日志记录
            MySqlError("/SqlError.txt", QStr)
            Select Case ChkC
                Case 1
                    Response.Write("<Script Language=JavaScript>alert(' 出现错误！参数的值中包含非法字符串！\n\n 请不要在参数中出现：;,and,select,update,insert,delete,chr 等非法字符！\n\n不要做无聊的事情！谢谢！');window.close();</Script>")
                Case 2
                    Response.Write("<Script Language=JavaScript>location.href='" & errPage & "'</Script>")
                Case Else
                    Response.Write("<Script Language=JavaScript>alert(' 出现错误！参数的值中包含非法字符串！\n\n 请不要在参数中出现：;,and,select,update,insert,delete,chr 等非法字符！\n\n不要做无聊的事情！谢谢！');location.href='" & errPage & "';</Script>")
            End Select
            '出口
            Response.End()
        End If


    End Sub
    ''' <summary>
    ''' Builds a block of lines prefixed with an apostrophe, recording time, client IP, user agent
    ''' and request URL, and appends it to Addr through Txt2008.
    ''' </summary>
    Public Function MySqlError(ByVal Addr As String, ByVal Info As String)
        Dim VText, VDate, VIp, ViepText As String, VTemp As String

        VIp = Request.UserHostAddress.ToString
        Dim CC As String
        VDate = Now().ToString
        ViepText = Request.UserAgent.ToString
        VTemp = vbCrLf
        VText = "'#########################################################################" & VTemp
        CC = VText
        CC &= "'时间:" & VDate & VTemp
        CC &= "'IP  :" & VIp & VTemp
        CC &= "'IE  :" & ViepText & VTemp
        CC &= "'地址  :" & Request.Url.ToString() & VTemp
        CC &= "'#########################################################################" & VTemp
        Txt2008(Addr, CC)
    End Function

    ''' <summary>
    ''' Maps the virtual path and appends Str plus a line break. Both branches open in append mode,
    ''' which also creates a missing file. Returns 0, or 1 after writing the exception text to the
    ''' page.
    ''' </summary>
    Public Function Txt2008(ByVal FileName As String, ByVal Str As String) As Integer
        Try
            FileName = Server.MapPath(FileName)
            Dim sw As StreamWriter

            If System.IO.File.Exists(FileName) = True Then
                sw = New StreamWriter(FileName, True, Encoding.Default)
            Else
                sw = New StreamWriter(FileName, True, Encoding.Default)
            End If
            sw.WriteLine(Str)
            ''关闭文本
            sw.Close()
            Txt2008 = 0
        Catch ex As Exception
            Response.Write(ex.ToString())
            Txt2008 = 1
        End Try
    End Function


    ''' <summary>
    ''' Maps a trimmed admin type code to its name: "1", "2" and "3" are the three admin names, and
    ''' anything else gives "错误身份". A Nothing id makes Trim throw.
    ''' </summary>
    Public Function UserTypeToStr(ByVal id As String) As String
        Dim Str, idF As String
        idF = id.Trim

        If idF = "1" Then
            Return "信息管理员"
        ElseIf idF = "2" Then
            Return "系统管理员"
        ElseIf idF = "3" Then
            Return "超级管理员"
        Else
            Return "错误身份"
        End If


    End Function

    ''' <summary>
    ''' Fills Drp with the three admin types, values 1 to 3, matching the codes UserTypeToStr
    ''' translates.
    ''' </summary>
    Public Function InitUserAdminType(ByRef Drp As DropDownList)
        Drp.Items.Clear()

        Dim llistinfo As ListItem


        llistinfo = New ListItem
        llistinfo.Text = "信息管理员"
        llistinfo.Value = 1
        Drp.Items.Add(llistinfo)

        llistinfo = New ListItem
        llistinfo.Text = "系统管理员"
        llistinfo.Value = 2
        Drp.Items.Add(llistinfo)

        llistinfo = New ListItem
        llistinfo.Text = "超级管理员"
        llistinfo.Value = 3
        Drp.Items.Add(llistinfo)


        '-------------------------------

    End Function

    ''' <summary>
    ''' Single-argument overload: the title is also stored as the detail text.
    ''' </summary>
    Public Function UserOprLog(ByVal title As String)

        UserOprLogSQL(title, title)

    End Function
    Public Function UserOprLog(ByVal title As String, ByVal Info As String)
        UserOprLogSQL(title, Info)
    End Function

    ''' <summary>
    ''' Inserts one row into SkyOprLog with the session user ID, name and type, the current time,
    ''' the client IP, the title and the info. Apostrophes are doubled to keep the literals valid,
    ''' e.g. "O'Neil" becomes "O''Neil".
    ''' </summary>
    Public Function UserOprLogSQL(ByVal title As String, ByVal Info As String)
        Dim DS(7) As String

        Dim strTempOk As String
        ' This local TName hides the class field, so the field keeps whatever SkyInitTerm or
        ' SkyInitRoom last set.
        Dim TName As String
        TName = "SkyOprLog"
        DS(1) = Session(SkyUserID)
        DS(2) = Session(SkyUserName)
        DS(3) = Session(SkyUserType)
        DS(4) = Now().ToString
        DS(5) = Request.UserHostAddress.ToString
        DS(6) = title
        DS(7) = Info
        ' DS(0) is never filled; only indexes 1 to 7 are escaped and used.
        For i As Integer = 1 To 7
            DS(i) = Replace(DS(i), "'", "''")
        Next
        strTempOk = "Insert Into " & TName & "(UserID,UserName,UserType,SkyTime,SkyIp,OprTitle,OprInfo) values('"
        ' UserType is inserted without quotes, so the session value must be numeric text for the
        ' statement to be valid.
        strTempOk &= DS(1) & "','" & DS(2) & "'," & DS(3) & ",'" & DS(4) & "','" & DS(5) & "','" & DS(6) & "','" & DS(7) & "')"
        ' The 0/1 result of XCSqlOpr is not checked, so a failed insert goes unreported to the
        ' caller.
        XCSqlOpr(strTempOk)
    End Function

    ''' <summary>
    ''' Small holder for a query, table name, page size and page ID; PageSize is kept as the string
    ''' "20".
    ''' </summary>
    Public Class PageFy
        Public Sql, TName As String
        Public PageSize As String = "20"
        Public PID As String
    End Class

End Class
