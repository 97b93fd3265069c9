' Stand-in for System.Data.OleDb with the Jet 4.0 provider, compiled in only off Windows, where
' Mono has no OleDb. It holds only the members the project calls and hands the SQL to
' Mono.Data.Sqlite, so each database file is an SQLite file. A path beginning with c:\ or C:\
' maps into the folder named by DRIVE_C, as the kernel32 stand-in maps it.
Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly Sqlite As Mono.Data.Sqlite.SqliteConnection
        Private ReadOnly FilePath As String

        Public Sub New(ByVal connectionString As String)
            Dim source As String = Text.RegularExpressions.Regex.Match(connectionString, "Data Source\s*=\s*(['""]?)([^;]*?)\1\s*(;|$)", Text.RegularExpressions.RegexOptions.IgnoreCase).Groups(2).Value
            FilePath = MapPath(source)
            Sqlite = New Mono.Data.Sqlite.SqliteConnection("Data Source=" & FilePath)
        End Sub

        ' Each part of the path is matched without regard to case, as on drive C:.
        Private Shared Function MapPath(ByVal path As String) As String
            Dim mapped As String = Environment.GetEnvironmentVariable("DRIVE_C")
            If mapped Is Nothing OrElse Not path.StartsWith("c:\", StringComparison.OrdinalIgnoreCase) Then Return path
            For Each part As String In path.Substring(3).Split("\"c)
                Dim exact As String = mapped & "/" & part
                Dim match As String = If(IO.Directory.Exists(mapped), IO.Directory.GetFileSystemEntries(mapped).FirstOrDefault(Function(entry) String.Equals(IO.Path.GetFileName(entry), part, StringComparison.OrdinalIgnoreCase)), Nothing)
                mapped = If(IO.File.Exists(exact) OrElse IO.Directory.Exists(exact) OrElse match Is Nothing, exact, match)
            Next
            Return mapped
        End Function

        ' Jet does not create a missing database file, so neither does this.
        Public Sub Open()
            If Not IO.File.Exists(FilePath) Then Throw New IO.FileNotFoundException("Could not find file '" & FilePath & "'.", FilePath)
            Sqlite.Open()
        End Sub

        Public Sub Close()
            Sqlite.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Sqlite.Dispose()
        End Sub

    End Class

    Public Class OleDbCommand

        Private ReadOnly CommandText As String
        Private ReadOnly Connection As OleDbConnection

        Public Property CommandType As CommandType = CommandType.Text

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Using command As New Mono.Data.Sqlite.SqliteCommand(CommandText, Connection.Sqlite)
                Return command.ExecuteNonQuery()
            End Using
        End Function

    End Class

    Public Class OleDbDataAdapter

        Private ReadOnly SelectText As String
        Private ReadOnly Connection As OleDbConnection

        Public Property UpdateCommand As OleDbCommand

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            SelectText = selectCommandText
            Connection = selectConnection
        End Sub

        ' As in ADO.NET, a closed connection is opened for the fill and closed again; an open one
        ' stays open.
        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            Dim wasClosed As Boolean = Connection.Sqlite.State = ConnectionState.Closed
            If wasClosed Then Connection.Open()
            Try
                Using adapter As New Mono.Data.Sqlite.SqliteDataAdapter(SelectText, Connection.Sqlite)
                    Return adapter.Fill(dataSet, srcTable)
                End Using
            Finally
                If wasClosed Then Connection.Close()
            End Try
        End Function

    End Class

End Namespace
