' Stand-in for SQL Server: listens for TDS clients on a loopback address and keeps each database
' as one SQLite file. It is not SQL Server; it runs the SQL that CoinVault sends, for its tests and
' tries on machines where SQL Server cannot run.

Imports System.Configuration
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class Program

    ''' <summary>
    ''' Settings come from App.config (Address, Port, DataFolder); --address, --port and --data
    ''' on the command line override them. Port 0 takes a free port. The first line written is
    ''' "listening on ADDRESS:PORT".
    ''' </summary>
    Public Shared Sub Main(ByVal args() As String)
        Dim strAddress As String = If(ConfigurationManager.AppSettings("Address"), "127.0.0.1")
        Dim iPort As Integer = CInt(If(ConfigurationManager.AppSettings("Port"), "1433"))
        Dim strData As String = If(ConfigurationManager.AppSettings("DataFolder"), "data")
        For i As Integer = 0 To args.Length - 2 Step 2
            Select Case args(i)
                Case "--address" : strAddress = args(i + 1)
                Case "--port" : iPort = CInt(args(i + 1))
                Case "--data" : strData = args(i + 1)
            End Select
        Next

        Dim engine As New SqlEngine(Path.GetFullPath(strData))
        Dim listener As New TcpListener(IPAddress.Parse(strAddress), iPort)
        listener.Start()
        Console.WriteLine("listening on " & listener.LocalEndpoint.ToString())
        Console.Out.Flush()
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim session As New TdsSession(client, engine)
            Dim t As New Thread(AddressOf session.Run)
            t.IsBackground = True
            t.Start()
        Loop
    End Sub

End Class
