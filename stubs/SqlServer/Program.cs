// Stand-in for SQL Server: a TDS server on 127.0.0.1 that speaks what Mono's System.Data.SqlClient
// sends (PRELOGIN without encryption, LOGIN7, SQL batches, sp_executesql RPCs, attention) and hands
// the SQL on to SQLite (Microsoft.Data.Sqlite) in one database file, translating the T-SQL the
// programs use (TOP n, GETDATE(), DATEADD, N'' literals, SET FMTONLY / NO_BROWSETABLE) and
// reporting errors with SQL Server's numbers and words.
//   dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll [--port 1433] [--db mcu.db]
using System.Net;
using System.Net.Sockets;
using System.Text;
using Microsoft.Data.Sqlite;

public static class Program
{
    public static int Main(string[] args)
    {
        int port = 1433;
        string db = "mcu.db";
        for (int i = 0; i + 1 < args.Length; i += 2)
        {
            if (args[i] == "--port") port = int.Parse(args[i + 1]);
            else if (args[i] == "--db") db = args[i + 1];
        }
        using (var c = new SqliteConnection("Data Source=" + db))
        {
            c.Open();
            new SqliteCommand("PRAGMA journal_mode=WAL", c).ExecuteNonQuery();
        }
        var listener = new TcpListener(IPAddress.Loopback, port);
        listener.Start();
        Console.WriteLine("SQL Server stand-in on 127.0.0.1:" + port + ", database file " + Path.GetFullPath(db));
        while (true)
        {
            TcpClient client = listener.AcceptTcpClient();
            new Thread(() => new TdsSession(client, db).Run()) { IsBackground = true }.Start();
        }
    }
}
