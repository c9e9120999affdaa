' Stand-in for RenleTro.Communications.SerialConnection (the maker's library, not served by any
' registry): sends text out of a serial port. A port name that is a file path (e.g.
' /tmp/repeater.txt) is written like a port: the bytes sent are appended to that file.
Imports System.IO
Imports System.IO.Ports
Imports System.Text

Namespace RenleTro.Communications

    Public Class SerialConnection
        Implements IDisposable

        Private ReadOnly mPortName As String
        Private ReadOnly mPort As SerialPort
        Private mFile As FileStream

        Public Sub New(PortName As String, BaudRate As Integer, Parity As Parity, DataBits As Integer, StopBits As StopBits)
            mPortName = PortName
            If Not IsFilePath(PortName) Then mPort = New SerialPort(PortName, BaudRate, Parity, DataBits, StopBits)
        End Sub

        ''' <summary>A COM name or a /dev (or \\.\) device is a port; any other rooted or folder path is a file.</summary>
        Private Shared Function IsFilePath(name As String) As Boolean
            If name.StartsWith("/dev/") OrElse name.StartsWith("\\.\") Then Return False
            Return Path.IsPathRooted(name) OrElse name.IndexOfAny({Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar}) >= 0
        End Function

        Public ReadOnly Property IsConnected As Boolean
            Get
                If mPort IsNot Nothing Then Return mPort.IsOpen
                Return mFile IsNot Nothing
            End Get
        End Property

        Public Sub Connect()
            If IsConnected Then Return
            If mPort IsNot Nothing Then
                mPort.Open()
            Else
                mFile = New FileStream(mPortName, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
            End If
        End Sub

        ''' <summary>Writes Data (ASCII, as a serial port sends it); fails when not connected.</summary>
        Public Sub Send(Data As String)
            If Not IsConnected Then Throw New InvalidOperationException("SerialConnection " & mPortName & " is not connected.")
            If mPort IsNot Nothing Then
                mPort.Write(Data)
            Else
                Dim bytes As Byte() = Encoding.ASCII.GetBytes(Data)
                mFile.Write(bytes, 0, bytes.Length)
                mFile.Flush()
            End If
        End Sub

        Public Sub Disconnect()
            If mPort IsNot Nothing AndAlso mPort.IsOpen Then mPort.Close()
            If mFile IsNot Nothing Then
                mFile.Dispose()
                mFile = Nothing
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Disconnect()
            If mPort IsNot Nothing Then mPort.Dispose()
        End Sub
    End Class

End Namespace
