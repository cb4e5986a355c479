' Stand-in for Microsoft SQL Server: entry point. Listens on 127.0.0.1 and serves each TDS client on its own thread.
' Usage: SqlServer <tds port> [<PostgreSQL host> [<PostgreSQL port>]]  (or env PGHOST_STANDIN / PGPORT_STANDIN)
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program

#Region "Main"

    Public gstrPgHost As String = "127.0.0.1"
    Public gintPgPort As Integer = 55432

    Sub Main(args As String())
        AppContext.SetSwitch("Npgsql.EnableSqlRewriting", False)
        Dim intPort As Integer = If(args.Length > 0, CInt(args(0)), 51433)
        gstrPgHost = If(args.Length > 1, args(1), If(Environment.GetEnvironmentVariable("PGHOST_STANDIN"), gstrPgHost))
        Dim strPgPort = If(args.Length > 2, args(2), Environment.GetEnvironmentVariable("PGPORT_STANDIN"))
        If Not String.IsNullOrEmpty(strPgPort) Then gintPgPort = CInt(strPgPort)

        Dim cListener As New TcpListener(IPAddress.Loopback, intPort)
        cListener.Start()
        Console.WriteLine($"SQL Server stand-in on 127.0.0.1,{intPort} -> PostgreSQL {gstrPgHost}:{gintPgPort}")
        Do
            Dim cClient = cListener.AcceptTcpClient()
            Dim cThread As New Thread(Sub() Call New TdsSession(cClient).Run()) With {.IsBackground = True}
            cThread.Start()
        Loop
    End Sub

#End Region

End Module
