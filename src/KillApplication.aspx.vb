Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Collections
Imports System.Data.OleDb
Imports System.Diagnostics
Imports System.Runtime.InteropServices

''' <summary>
''' Lists the names of processes running on the server and stops every process with the chosen name.
''' BtnList_Click fills the drop-down from Process.GetProcesses, and BtnDel_Click hands the selected
''' name to KillProc. KillProc first asks each matching process to close its main window and kills
''' it outright when that request is not sent. Page_Load adds a browser confirmation to the stop
''' button.
''' </summary>
Public Class Admin_KillApplication
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents BtnDel As System.Web.UI.WebControls.Button
    Protected WithEvents BtnList As System.Web.UI.WebControls.Button
    Protected WithEvents DrpList As System.Web.UI.WebControls.DropDownList
    Protected WithEvents LitMsg As System.Web.UI.WebControls.Literal

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        ' CODEGEN: This method call is required by the Web Form Designer
        ' Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then
            ' Cancelling the confirm dialog returns false, so no postback happens.
            BtnDel.Attributes.Add("onclick", "javascript:return confirm('您真的要停止这个进程吗?');")
        End If

    End Sub

    Private Sub BtnList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnList.Click
        '取得进程名称列表
        Dim al As New ArrayList()
        Dim test As String
        Dim str As String
        Dim process As Diagnostics.Process
        Dim nameStart, nameEnd As Integer
        For Each process In Diagnostics.Process.GetProcesses()
            Try
                str = process.ToString()
            Catch ex As InvalidOperationException
                process.Dispose()
                Continue For '列举后已经退出的进程(Mono下ToString读其名称时出错)
            End Try
            ' Process.ToString gives text like "System.Diagnostics.Process (w3wp)", and the part
            ' between the parentheses, here "w3wp", is the name.
            nameStart = str.IndexOf("(") + 1
            nameEnd = str.IndexOf(")")
            str = str.Substring(nameStart, nameEnd - nameStart)
            al.Add(str)
            process.Dispose()

        Next process
        ' A name appears once for each running process that has it.
        DrpList.DataSource = al
        DrpList.DataBind()
    End Sub

    Private Sub BtnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDel.Click
        'This code takes the name of the process and stops the process.
        If DrpList.SelectedItem Is Nothing Then Exit Sub '还没有列出进程
        ' The name, not a process id, is passed on, so every process with that name is targeted.
        KillProc(DrpList.SelectedItem.Text.ToString)
    End Sub

    Private Function KillProc(ByVal PName As String)
        Dim MyProcess As New Process()
        Try
            For Each MyProcess In Process.GetProcessesByName(PName)
                ' CloseMainWindow returns false when the process has no main window or the close
                ' request is not sent; only then is Kill called.
                If Not MyProcess.CloseMainWindow() Then
                    MyProcess.Kill()
                End If
                MyProcess.Dispose()
            Next
            ' The success message is shown even when no process with that name exists.
            LitMsg.Text = DrpList.SelectedItem.Text.ToString() & " 已经被杀死."
        Catch ex As Exception
            ' An exception on one process ends the loop, so the remaining matches are not handled,
            ' and the full exception text is shown.
            LitMsg.Text = "杀死" & DrpList.SelectedItem.Text & "失败!<br>" & ex.ToString()
        End Try
    End Function
End Class
