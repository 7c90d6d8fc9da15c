' Stand-in for the host's SQL Server database (TDS server for the KinderConnect program's calls); not the real product.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program
    Function Main(args As String()) As Integer
        Dim port As Integer
        If args.Length <> 2 OrElse Not Integer.TryParse(args(0), port) OrElse port < 1 OrElse port > 65535 Then
            Console.Error.WriteLine("usage: mono HostDatabase.exe <port> <data file>")
            Return 2
        End If
        Try
            Store.Load(args(1))
        Catch ex As Exception
            Console.Error.WriteLine("HostDatabase: cannot load data file " & args(1) & ": " & ex.Message)
            Return 1
        End Try

        ' Bound to the loopback address only, so only clients on this machine can connect.
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("HostDatabase listening on 127.0.0.1:" & port.ToString())
        Console.Out.Flush()
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Thread(Sub() Call New Session(client).Run())
            worker.IsBackground = True
            worker.Start()
        Loop
    End Function
End Module
