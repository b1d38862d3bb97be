' Stand-in for Microsoft SQL Server, which can't be had on these machines: a small program that listens on
' 127.0.0.1 (port 1433 unless --port says otherwise), speaks the part of TDS that System.Data.SqlClient sends,
' and keeps each database as one SQLite file in the data folder (--data, default ./SqlServerData).
' Usage: mono SqlServer.exe [--port 1433] [--data DIR]
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Mono.Data.Sqlite

Module Program
    Function Main(args As String()) As Integer
        Dim port = 1433
        Dim data = IO.Path.Combine(Environment.CurrentDirectory, "SqlServerData")
        Dim i = 0
        While i < args.Length
            Select Case args(i).ToLowerInvariant()
                Case "--port" : i += 1 : port = CInt(args(i))
                Case "--data" : i += 1 : data = IO.Path.GetFullPath(args(i))
                Case Else
                    Console.Error.WriteLine("usage: SqlServer.exe [--port 1433] [--data DIR]")
                    Return 2
            End Select
            i += 1
        End While
        SqliteFunction.RegisterFunction(GetType(TsqlFunction))
        SqliteFunction.RegisterFunction(GetType(TsqlAdd))
        SqliteFunction.RegisterFunction(GetType(TsqlSub))
        SqliteFunction.RegisterFunction(GetType(TsqlSum))
        Catalog.Init(data)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & port & ", data in " & data)
        Do
            Dim client = listener.AcceptTcpClient()
            client.NoDelay = True
            Dim s As New Session(client)
            Dim t As New Thread(AddressOf s.Run) With {.IsBackground = True}
            t.Start()
        Loop
    End Function
End Module
