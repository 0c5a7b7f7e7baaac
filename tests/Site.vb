Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The running site (started by test.sh; SCHOOLJW_URL, SCHOOLJW_DB and SCHOOLJW_SITE say where) and a
''' browser on it that keeps cookies and posts forms back with their fields, as a user's browser does.
''' </summary>
Public Class Browser
    ''' <summary>
    ''' Without SCHOOLJW_URL the site is expected on the local port 8080.
    ''' </summary>
    Public Shared ReadOnly Root As String = If(Environment.GetEnvironmentVariable("SCHOOLJW_URL"), "http://127.0.0.1:8080")
    ''' <summary>
    ''' Relative default folder of the site's files, read by the tests that change style pictures.
    ''' </summary>
    Public Shared ReadOnly SiteDir As String = If(Environment.GetEnvironmentVariable("SCHOOLJW_SITE"), "../src")
    ''' <summary>
    ''' One HttpClient per Browser, so each Browser keeps its own cookies and therefore its own
    ''' login session.
    ''' </summary>
    Public ReadOnly Client As HttpClient
    ''' <summary>
    ''' Html and Url describe the last page received; Take and the upload helper overwrite both.
    ''' </summary>
    Public Html As String = ""
    Public Url As Uri

    Public Sub New()
        ' The cookie container carries the session cookie between requests; redirects are
        ' followed, so Url is the final page.
        Client = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer(), .AllowAutoRedirect = True})
    End Sub

    ''' <summary>Logs in through Admin_Login.aspx; UserType 1 student, 2 teacher, 3 administrator.</summary>
    Public Shared Function LoggedIn(ByVal User As String, ByVal Pwd As String, ByVal UserType As Integer) As Browser
        Dim B As New Browser()
        B.Open("/admin/Admin_Login.aspx")
        B.Submit("BtnLogin", "TxtUserName", User, "TxtUserPwd", Pwd, "DrpUserType", UserType.ToString())
        ' A successful login ends on an Index.aspx page after the redirect; any other page fails
        ' the assertion.
        Assert.Contains("Index.aspx", B.Url.AbsolutePath)
        Return B
    End Function

    Public Function Open(ByVal Path As String) As String
        ' A Path starting with "/" replaces the path of Root.
        Return Take(Client.GetAsync(New Uri(New Uri(Root), Path)).Result)
    End Function

    ''' <summary>Posts the page's form back, pressing Button (Nothing for none); Pairs are name, value, ...;
    ''' a value of Nothing leaves the field out (an unticked box).</summary>
    Public Function Submit(ByVal Button As String, ByVal ParamArray Pairs() As String) As String
        ' Starting from the page's own fields posts hidden state such as view state back
        ' unchanged.
        Dim Fields As Dictionary(Of String, String) = FormFields()
        If Button IsNot Nothing Then Fields(Button) = "x"
        ' Pairs come as name, value: an odd count makes Pairs(I + 1) out of range. Later pairs
        ' override earlier ones and page fields.
        For I As Integer = 0 To Pairs.Length - 1 Step 2
            If Pairs(I + 1) Is Nothing Then Fields.Remove(Pairs(I)) Else Fields(Pairs(I)) = Pairs(I + 1)
        Next
        ' The form action is HTML-decoded and resolved against the current Url; an empty action
        ' resolves to the current page.
        Dim Action As String = WebUtility.HtmlDecode(Regex.Match(Html, "<form[^>]*action=""([^""]*)""", RegexOptions.IgnoreCase).Groups(1).Value)
        Dim Body As New FormUrlEncodedContent(Fields)
        Return Take(Client.PostAsync(New Uri(Url, Action), Body).Result)
    End Function

    ''' <summary>A postback raised by a link or a list (__doPostBack(Target, Argument)).</summary>
    Public Function PostBack(ByVal Target As String, ByVal Argument As String, ByVal ParamArray Pairs() As String) As String
        ' __EVENTTARGET and __EVENTARGUMENT come first, so a later pair with the same name would
        ' override them.
        Dim All As New List(Of String) From {"__EVENTTARGET", Target, "__EVENTARGUMENT", Argument}
        All.AddRange(Pairs)
        Return Submit(Nothing, All.ToArray())
    End Function

    ''' <summary>The fields a browser would post: inputs, ticked boxes, selected options, text areas.</summary>
    Public Function FormFields() As Dictionary(Of String, String)
        Dim Fields As New Dictionary(Of String, String)
        For Each M As Match In Regex.Matches(Html, "<input\b[^>]*>", RegexOptions.IgnoreCase)
            Dim A As Dictionary(Of String, String) = Attributes(M.Value)
            ' Unnamed and disabled inputs are never posted; buttons are added only by Submit.
            If Not A.ContainsKey("name") OrElse A.ContainsKey("disabled") Then Continue For
            Dim Kind As String = If(A.ContainsKey("type"), A("type").ToLower(), "text")
            If Kind = "submit" OrElse Kind = "button" OrElse Kind = "image" OrElse Kind = "file" Then Continue For
            If (Kind = "checkbox" OrElse Kind = "radio") AndAlso Not A.ContainsKey("checked") Then Continue For
            ' A ticked box or radio without a value posts "on"; a text input without one posts "".
            Fields(A("name")) = If(A.ContainsKey("value"), A("value"), If(Kind = "checkbox" OrElse Kind = "radio", "on", ""))
        Next
        For Each M As Match In Regex.Matches(Html, "(<select\b[^>]*>)(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim A As Dictionary(Of String, String) = Attributes(M.Groups(1).Value)
            If Not A.ContainsKey("name") OrElse A.ContainsKey("disabled") Then Continue For
            Dim Options As MatchCollection = Regex.Matches(M.Groups(2).Value, "<option\b[^>]*>", RegexOptions.IgnoreCase)
            For Each O As Match In Options
                Dim OA As Dictionary(Of String, String) = Attributes(O.Value)
                ' The first option is the default and any selected option overrides it; with 6601
                ' unselected and 6602 selected, the list posts 6602.
                If OA.ContainsKey("selected") OrElse Not Fields.ContainsKey(A("name")) Then Fields(A("name")) = If(OA.ContainsKey("value"), OA("value"), "")
            Next
        Next
        For Each M As Match In Regex.Matches(Html, "(<textarea\b[^>]*>)(.*?)</textarea>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim A As Dictionary(Of String, String) = Attributes(M.Groups(1).Value)
            ' Leading CR/LF is trimmed, because a browser drops the newline right after the
            ' opening tag; the text is HTML-decoded.
            If A.ContainsKey("name") Then Fields(A("name")) = WebUtility.HtmlDecode(M.Groups(2).Value.TrimStart(ChrW(13), ChrW(10)))
        Next
        Return Fields
    End Function

    ''' <summary>The texts of the page's window.alert calls.</summary>
    Public Function Alerts() As List(Of String)
        ' The alert text is taken as written in the script, so "\n" stays as backslash and n,
        ' which is how the tests write their expected alerts.
        Return Regex.Matches(Html, "window\.alert\('(.*?)'\);").Select(Function(M) M.Groups(1).Value).ToList()
    End Function

    Private Shared Function Attributes(ByVal Tag As String) As Dictionary(Of String, String)
        Dim A As New Dictionary(Of String, String)
        ' Each attribute needs leading whitespace, so the tag name is never matched. Only one of
        ' groups 2 to 4 matches, so joining them gives the value; a bare attribute such as
        ' disabled maps to "", which is enough for ContainsKey.
        For Each M As Match In Regex.Matches(Tag, "\s([\w:$-]+)(?:\s*=\s*(?:""([^""]*)""|'([^']*)'|([^\s>]+)))?")
            A(M.Groups(1).Value.ToLower()) = WebUtility.HtmlDecode(M.Groups(2).Value & M.Groups(3).Value & M.Groups(4).Value)
        Next
        Return A
    End Function

    Private Function Take(ByVal Response As HttpResponseMessage) As String
        ' RequestMessage holds the URI after redirects, so Url is the page actually shown.
        Url = Response.RequestMessage.RequestUri
        Html = Response.Content.ReadAsStringAsync().Result
        Return Html
    End Function
End Class

''' <summary>The site's database, read and written through the sqlite3 command line.</summary>
Public Module Db
    ''' <summary>
    ''' Without SCHOOLJW_DB the database file is expected inside the relative site folder.
    ''' </summary>
    Public ReadOnly File As String = If(Environment.GetEnvironmentVariable("SCHOOLJW_DB"), "../src/DataBase/SchoolJw.db")

    ''' <summary>Runs SQL; returns its rows, one a line, fields separated by "|".</summary>
    Public Function Sql(ByVal Text As String) As String
        ' Each array item is one argument, so the file name and a whole SQL text with spaces and
        ' quotes reach sqlite3 intact.
        Dim Info As New ProcessStartInfo("sqlite3", New String() {File, Text}) With {.RedirectStandardOutput = True, .RedirectStandardError = True}
        Using P As Process = Process.Start(Info)
            Dim Output As String = P.StandardOutput.ReadToEnd()
            Dim Errors As String = P.StandardError.ReadToEnd()
            P.WaitForExit()
            ' A failing statement makes sqlite3 exit nonzero, and its error text becomes the
            ' exception message.
            If P.ExitCode <> 0 Then Throw New Exception(Errors)
            ' Trim removes the final newline, so a single value compares as "0", while several
            ' rows stay separated by line feeds.
            Return Output.Trim()
        End Using
    End Function
End Module
