''' <summary>
''' Opens three front pages with no login and requires each to begin with the expiry notice and
''' contain no form.
''' </summary>
Public Class FrontPageTests
    <Fact>
    Public Sub FrontPagesAnswerTheExpiryMessage()
        For Each Page As String In {"/admin/Default.aspx", "/admin/Index1.aspx", "/admin/Main.aspx"}
            Dim Html As String = New Browser().Open(Page)
            Assert.StartsWith("系统提示您: 该软件只能运行到:", Html)
            Assert.DoesNotContain("<form", Html)
        Next
    End Sub
End Class
