' Stand-in for the central SQL Server that fenleLor downloads from and uploads to. It listens on a
' loopback TCP port, answers the TDS requests that System.Data.SqlClient sends (Session.vb), and runs
' the statements on a SQLite file through the SQL Server Compact stand-in's T-SQL translation.
'
'   SqlServer.exe <database file> [port, 1433 unless given] [file of statements for a new database]

Public Module Server
    Public Sub Main(ByVal args() As String)
        If args.Length = 0 Then
            Console.Error.WriteLine("usage: SqlServer.exe <database file> [port] [data file]")
            Environment.Exit(2)
        End If
        Prepare(args(0), If(args.Length > 2, args(2), Nothing))
        Dim port As Integer = If(args.Length > 1, CInt(args(1)), 1433)
        Start(args(0), port)
        Console.WriteLine("SQL Server stand-in on 127.0.0.1," & port & ", database " & args(0))
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ''' <summary>A database file that does not exist yet is made with the tables of schema.sql, then given the data file's rows.</summary>
    Public Sub Prepare(ByVal database As String, ByVal data As String)
        If File.Exists(database) Then Exit Sub
        Using engine As New SqlCeEngine("Data Source=" & database)
            engine.CreateDatabase()
        End Using
        Using cn As New SqlCeConnection("Data Source=" & database)
            cn.Open()
            ' Readers go on while another connection holds an open transaction.
            Run(cn, "PRAGMA journal_mode=WAL")
            RunFile(cn, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql"))
            If data IsNot Nothing Then RunFile(cn, data)
        End Using
    End Sub

    ''' <summary>Runs a file's statements, each ended by ";" at the end of a line; lines starting with -- are comments.</summary>
    Private Sub RunFile(ByVal cn As SqlCeConnection, ByVal file As String)
        Dim text As String = Regex.Replace(IO.File.ReadAllText(file), "^--.*$", "", RegexOptions.Multiline)
        For Each statement As String In Regex.Split(text, ";\s*$", RegexOptions.Multiline)
            If statement.Trim <> "" Then Run(cn, statement)
        Next
    End Sub

    Private Sub Run(ByVal cn As SqlCeConnection, ByVal sql As String)
        Using cmd As New SqlCeCommand(sql, cn)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Listens on 127.0.0.1 (port 0 takes a free one), each client on a thread and a database connection of its own.</summary>
    Public Function Start(ByVal database As String, ByVal port As Integer) As TcpListener
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim accepting As New Thread(Sub()
                                        Try
                                            Do
                                                Dim client As TcpClient = listener.AcceptTcpClient()
                                                Dim session As New Session(client, database)
                                                Dim serving As New Thread(AddressOf session.Serve) With {.IsBackground = True}
                                                serving.Start()
                                            Loop
                                        Catch ex As SocketException
                                            ' The listener was stopped.
                                        Catch ex As ObjectDisposedException
                                        End Try
                                    End Sub) With {.IsBackground = True}
        accepting.Start()
        Return listener
    End Function
End Module
