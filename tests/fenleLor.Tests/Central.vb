''' <summary>The test's own SQL Server stand-in: a new database on a free loopback port.</summary>
Public NotInheritable Class Central
    Implements IDisposable

    Private ReadOnly database As String = Path.Combine(Path.GetTempPath(), "central-" & Guid.NewGuid().ToString("N") & ".db")
    Private ReadOnly listener As Sockets.TcpListener

    Public Sub New()
        SqlServer.Server.Prepare(database, Nothing)
        listener = SqlServer.Server.Start(database, 0)
    End Sub

    ''' <summary>What the settings screen takes as 主機 IP.</summary>
    Public ReadOnly Property Address As String
        Get
            Return "127.0.0.1," & CType(listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    ''' <summary>Points the handheld's settings at this server.</summary>
    Public Sub Serve()
        Handheld.Local("update U50 set U50_01=@p0,U50_02='cmartdat'", Address)
    End Sub

    Public Sub Exec(ByVal sql As String)
        Handheld.Run("Data Source=" & database, sql)
    End Sub

    Public Function Rows(ByVal sql As String) As String
        Return Handheld.Query("Data Source=" & database, sql)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Stop()
        Data.SqlClient.SqlConnection.ClearAllPools()
    End Sub
End Class
