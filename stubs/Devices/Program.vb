' Stand-in for the station's devices (the Impinj RFID reader and the Zebra barcode scanner), which are
' not here. Listens on 127.0.0.1:5084 (reader) and 127.0.0.1:5085 (scanner) and reads lines from
' standard input: "tag <EPC hex with PC> [antenna] [rssi]" goes to every reader client and
' "barcode <text>" to every scanner client, each as the same line. Ends on end of input or "quit".
' An optional first argument gives another reader port; the scanner port is the next one.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace Devices

    Module Program

        Function Main(args() As String) As Integer
            Dim basePort As Integer = 5084
            If args.Length > 0 Then basePort = Integer.Parse(args(0))
            Dim reader As New Port("reader", basePort)
            Dim scanner As New Port("scanner", basePort + 1)
            Console.WriteLine("reader on 127.0.0.1:{0}, scanner on 127.0.0.1:{1}", basePort, basePort + 1)

            Dim line As String = Console.ReadLine()
            Do While line IsNot Nothing AndAlso line.Trim() <> "quit"
                Select Case line.Trim().Split(" "c)(0)
                    Case "tag" : reader.Send(line.TrimStart())
                    Case "barcode" : scanner.Send(line.TrimStart())
                    Case ""
                    Case Else : Console.WriteLine("unknown line: {0}", line)
                End Select
                line = Console.ReadLine()
            Loop

            reader.Close()
            scanner.Close()
            Console.WriteLine("stopped")
            Return 0
        End Function

        ''' <summary>One listening port and the clients connected to it.</summary>
        Private Class Port
            Private ReadOnly m_Name As String
            Private ReadOnly m_Listener As TcpListener
            Private ReadOnly m_Clients As New List(Of TcpClient)

            Public Sub New(Name As String, Number As Integer)
                m_Name = Name
                m_Listener = New TcpListener(IPAddress.Loopback, Number)
                m_Listener.Start()
                Call New Thread(AddressOf AcceptClients) With {.IsBackground = True}.Start()
            End Sub

            Private Sub AcceptClients()
                Do
                    Dim client As TcpClient
                    Try
                        client = m_Listener.AcceptTcpClient()
                    Catch ex As Exception
                        Return  ' the listener was stopped
                    End Try
                    SyncLock m_Clients
                        m_Clients.Add(client)
                    End SyncLock
                    Console.WriteLine("{0}: connected {1}", m_Name, client.Client.RemoteEndPoint)
                    Call New Thread(Sub() WatchClient(client)) With {.IsBackground = True}.Start()
                Loop
            End Sub

            ''' <summary>Reads and drops what a client sends, so a client that goes away is seen and let go.</summary>
            Private Sub WatchClient(client As TcpClient)
                Dim buffer(1023) As Byte
                Try
                    Do While client.GetStream().Read(buffer, 0, buffer.Length) > 0
                    Loop
                Catch ex As Exception
                End Try
                Drop(client)
            End Sub

            Private Sub Drop(client As TcpClient)
                SyncLock m_Clients
                    If Not m_Clients.Remove(client) Then Return
                End SyncLock
                client.Close()
                Console.WriteLine("{0}: disconnected", m_Name)
            End Sub

            Public Sub Send(line As String)
                Dim data As Byte() = Encoding.UTF8.GetBytes(line & vbLf)
                Dim targets As TcpClient()
                SyncLock m_Clients
                    targets = m_Clients.ToArray()
                End SyncLock
                For Each client As TcpClient In targets
                    Try
                        client.GetStream().Write(data, 0, data.Length)
                    Catch ex As Exception
                        Drop(client)
                    End Try
                Next
                Console.WriteLine("{0}: sent ""{1}"" to {2} client(s)", m_Name, line, targets.Length)
            End Sub

            Public Sub Close()
                m_Listener.Stop()
                SyncLock m_Clients
                    For Each client As TcpClient In m_Clients
                        client.Close()
                    Next
                    m_Clients.Clear()
                End SyncLock
            End Sub
        End Class

    End Module

End Namespace
