' Stand-in for System.Data.SqlServerCe (SQL Server Compact): the connection and the engine, on a
' SQLite file through Mono.Data.Sqlite.

Public Class SqlCeConnection
    Implements IDisposable

    Friend Inner As SqliteConnection
    Private ReadOnly dataSource As String

    Shared Sub New()
        TSql.Register()
    End Sub

    Public Sub New(ByVal connectionString As String)
        dataSource = DataSourceOf(connectionString)
    End Sub

    ''' <summary>As SQL Server Compact does, a file that does not exist is not made here: only SqlCeEngine.CreateDatabase makes one.</summary>
    Public Sub Open()
        If Not File.Exists(dataSource) Then Throw New SqlCeException("The database file cannot be found: " & dataSource)
        Inner = New SqliteConnection("Data Source=" & dataSource)
        Try
            Inner.Open()
        Catch ex As SqliteException
            Throw New SqlCeException(ex.Message)
        End Try
    End Sub

    Public Sub Close()
        If Inner IsNot Nothing Then Inner.Dispose()
        Inner = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Close()
    End Sub

    ''' <summary>The file named by Data Source, with the device's backslashes turned into this system's separator.</summary>
    Friend Shared Function DataSourceOf(ByVal connectionString As String) As String
        For Each part As String In connectionString.Split(";"c)
            Dim pair() As String = part.Split("="c)
            If pair.Length = 2 AndAlso pair(0).Trim.Equals("Data Source", StringComparison.OrdinalIgnoreCase) Then
                Return pair(1).Trim.Replace("\"c, Path.DirectorySeparatorChar)
            End If
        Next
        Throw New ArgumentException("Data Source is missing: " & connectionString)
    End Function
End Class

Public Class SqlCeEngine
    Implements IDisposable

    Private ReadOnly dataSource As String

    Public Sub New(ByVal connectionString As String)
        dataSource = SqlCeConnection.DataSourceOf(connectionString)
    End Sub

    Public Sub CreateDatabase()
        If File.Exists(dataSource) Then Throw New SqlCeException("The database file already exists: " & dataSource)
        Try
            Using cn As New SqliteConnection("Data Source=" & dataSource)
                cn.Open()
                Using cmd As SqliteCommand = cn.CreateCommand()
                    cmd.CommandText = "PRAGMA user_version=1"
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As SqliteException
            Throw New SqlCeException(ex.Message)
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
