''' <summary>What the VB tests share: the SQL Server stand-in and waiting for a condition.</summary>
Public Module TestSupport
    ''' <summary>The project's root, the folder that holds FR.sln.</summary>
    Public Function RepoRoot() As String
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until IO.File.Exists(IO.Path.Combine(root, "FR.sln"))
            root = IO.Path.GetDirectoryName(root.TrimEnd("/"c))
        Loop
        Return root
    End Function

    Public Function FreePort() As Integer
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
    End Function

    ''' <summary>Starts the SQL Server stand-in on a free port with a new database file.</summary>
    Public Function StartSqlStandIn(ByRef conn As String) As Process
        Dim port As Integer = FreePort()
        Dim db As String = IO.Path.Combine(IO.Path.GetTempPath(), "mcu-" & Guid.NewGuid().ToString("N") & ".db")
        Dim sql As Process = Process.Start(New ProcessStartInfo("dotnet", """" & IO.Path.Combine(RepoRoot(), "stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll") & """ --port " & port & " --db " & db) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        sql.StandardOutput.ReadLine()
        conn = "Data Source=127.0.0.1," & port & ";Initial Catalog=MCU;User ID=sa;Password=sa;"
        Return sql
    End Function

    Public Function ExecSql(conn As String, q As String) As Object
        Dim cn As New SqlClient.SqlConnection(conn)
        cn.Open()
        Try
            Return New SqlClient.SqlCommand(q, cn).ExecuteScalar()
        Finally
            cn.Close()
        End Try
    End Function

    ''' <summary>Waits until the condition holds, 20 s at most.</summary>
    Public Sub WaitFor(cond As Func(Of Boolean))
        Dim until As Date = Now.AddSeconds(20)
        Do Until cond()
            If Now > until Then Throw New TimeoutException()
            Threading.Thread.Sleep(100)
        Loop
    End Sub
End Module
