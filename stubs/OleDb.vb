' Stand-in for System.Data.OleDb and the Jet (Access) provider, which Mono does not have: the OleDb
' classes and members that the site calls, handing each call on to SQLite through Mono.Data.Sqlite.
' The connection string stays Jet's; its Data Source file is opened as a SQLite database.
Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable
        Public ConnectionString As String
        Friend Sqlite As Mono.Data.Sqlite.SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal ConnectionString As String)
            Me.ConnectionString = ConnectionString
        End Sub

        Public Sub Open()
            Dim Builder As New System.Data.Common.DbConnectionStringBuilder()
            Builder.ConnectionString = ConnectionString
            ' Only Data Source is read; Provider and every other key are ignored. The real
            ' OleDbConnection loads the provider that the string names.
            Sqlite = New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Builder("Data Source").ToString() & ";Version=3;FailIfMissing=True")
            Sqlite.Open()
        End Sub

        Public Sub Close()
            If Sqlite IsNot Nothing Then Sqlite.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Sqlite IsNot Nothing Then Sqlite.Dispose()
        End Sub
    End Class

    Public Class OleDbParameter
        Public Value As Object

        ''' <summary>
        ''' Name is discarded, unlike the real OleDbParameter, which keeps it as ParameterName. Only
        ''' the order in Parameters binds values to the ? marks.
        ''' </summary>
        Public Sub New(ByVal Name As String, ByVal Value As Object)
            Me.Value = Value
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable
        Public Connection As OleDbConnection
        Public CommandText As String
        '位置参数, 按SQL中 ? 的顺序
        Public ReadOnly Parameters As New Collections.Generic.List(Of OleDbParameter)

        Friend Function ToSqlite() As Mono.Data.Sqlite.SqliteCommand
            Dim Cmd As New Mono.Data.Sqlite.SqliteCommand(AccessToSqlite(CommandText), Connection.Sqlite)
            For Each P As OleDbParameter In Parameters
                Cmd.Parameters.AddWithValue(Nothing, P.Value)
            Next
            Return Cmd
        End Function

        'Access的 Select top N ... 在SQLite中写作 Select ... limit N
        Private Shared Function AccessToSqlite(ByVal Sql As String) As String
            Dim Top As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(Sql, "^\s*select\s+top\s+(\d+)\s+(.*)$", Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Singleline)
            If Top.Success Then Return "Select " & Top.Groups(2).Value & " limit " & Top.Groups(1).Value
            Return Sql
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using Cmd As Mono.Data.Sqlite.SqliteCommand = ToSqlite()
                Return Cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteScalar() As Object
            Using Cmd As Mono.Data.Sqlite.SqliteCommand = ToSqlite()
                Return Cmd.ExecuteScalar()
            End Using
        End Function

        ''' <summary>
        ''' This body is empty, whereas the real OleDbCommand releases its resources on Dispose.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Private Command As OleDbCommand

        Public Sub New()
        End Sub

        Public Sub New(ByVal Command As OleDbCommand)
            Me.Command = Command
        End Sub

        Public Function Fill(ByVal DataSet As DataSet, ByVal SrcTable As String) As Integer
            Using Adapter As New Mono.Data.Sqlite.SqliteDataAdapter(Command.ToSqlite())
                Return Adapter.Fill(DataSet, SrcTable)
            End Using
        End Function

        Public Function Fill(ByVal DataSet As DataSet, ByVal StartRecord As Integer, ByVal MaxRecords As Integer, ByVal SrcTable As String) As Integer
            Using Adapter As New Mono.Data.Sqlite.SqliteDataAdapter(Command.ToSqlite())
                Return Adapter.Fill(DataSet, StartRecord, MaxRecords, SrcTable)
            End Using
        End Function
    End Class
End Namespace
