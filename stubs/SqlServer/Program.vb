' SQL Server stand-in: entry point (dotnet SqlServer.dll --port 14330 [--db file] [--schema dir]).
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' Opens the engine under its lock, then accepts TCP clients on loopback only, running each through
''' a Tds instance on a background thread, until SIGTERM or SIGINT stops the listener and closes the
''' database.
''' </summary>
Module Program
    Function Main(args As String()) As Integer
        Dim port = 14330, db As String = Nothing, schema As String = Nothing
        For i = 0 To args.Length - 2
            Select Case args(i)
                Case "--port" : port = CInt(args(i + 1))
                Case "--db" : db = args(i + 1)
                Case "--schema" : schema = args(i + 1)
            End Select
        Next
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
        Tds.Ansi = Encoding.GetEncoding(936)
        SyncLock Engine.Lock
            Engine.Open(db, schema)
        End SyncLock
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim stopping = False
        Dim stopIt = Sub()
                         stopping = True
                         listener.Stop()
                         SyncLock Engine.Lock
                             Engine.Db.Close()
                         End SyncLock
                     End Sub
        Dim onSignal = Sub(c As PosixSignalContext)
                           c.Cancel = True
                           stopIt()
                       End Sub
        Using s1 = PosixSignalRegistration.Create(PosixSignal.SIGTERM, onSignal), s2 = PosixSignalRegistration.Create(PosixSignal.SIGINT, onSignal)
            Console.WriteLine("listening on 127.0.0.1:" & port)
            Console.Out.Flush()
            While Not stopping
                Dim c As TcpClient
                Try
                    c = listener.AcceptTcpClient()
                Catch ex As Exception When stopping
                    Exit While
                End Try
                Dim t As New Threading.Thread(Sub() Call New Tds(c).Run()) With {.IsBackground = True}
                t.Start()
            End While
        End Using
        Return 0
    End Function
End Module
