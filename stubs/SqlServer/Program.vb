' A SQL Server stand-in for this service's tests and runs: a TDS 7.4 server on 127.0.0.1 that hands
' each statement that Mono's System.Data.SqlClient sends on to PostgreSQL (one PostgreSQL connection
' per client connection), translating the T-SQL that this service and Mono's libraries write.
' Settings: port (argument "--port N" or SQLSERVER_STANDIN_PORT, default 1433) and the PostgreSQL
' connection string (SQLSERVER_STANDIN_PG). It logs each statement it gets and what it ran to stdout.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program
    Public PgConnectionString As String

    Sub Main(args As String())
        Dim port = 1433
        Dim fromEnv = Environment.GetEnvironmentVariable("SQLSERVER_STANDIN_PORT")
        If Not String.IsNullOrEmpty(fromEnv) Then port = Integer.Parse(fromEnv)
        Dim at = Array.IndexOf(args, "--port")
        If at >= 0 AndAlso at + 1 < args.Length Then port = Integer.Parse(args(at + 1))
        PgConnectionString = If(Environment.GetEnvironmentVariable("SQLSERVER_STANDIN_PG"),
                                "Host=127.0.0.1;Port=5432;Database=cube;Username=cube;Password=cube")

        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Log($"SQL Server stand-in listening on 127.0.0.1:{port}")
        Dim sessions = 0
        Do
            Dim client = listener.AcceptTcpClient()
            client.NoDelay = True
            sessions += 1
            Dim session As New Session(client, sessions)
            Dim thread As New Thread(AddressOf session.Run) With {.IsBackground = True}
            thread.Start()
        Loop
    End Sub

    Public Sub Log(message As String)
        Console.WriteLine($"{DateTime.Now:HH:mm:ss.fff} {message}")
    End Sub
End Module
