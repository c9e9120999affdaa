' Stand-in for RenleTro.RFID.EPCglobal.LLRP's LLRPComm, the LLRP connection to the Impinj reader. The reader is a
' device and is not rebuilt: this connects over TCP to the reader address ("host", port 5084, or "host:port") where
' the devices stand-in listens. Commands succeed while the socket is open; capabilities and identification are those
' of one fixed 4-antenna reader; each line "tag <PC word and EPC hex> [antenna] [rssi]" the stand-in sends becomes an
' RO_ACCESS_REPORT while an enabled ROSpec covers that antenna. Once the socket is closed every command fails
' (IsConnected stays True until Disconnect).
Imports System.IO
Imports System.Net.Sockets
Imports System.Threading

Namespace RenleTro.RFID.EPCglobal.LLRP

    <CLSCompliant(False)>
    Public Class LLRPComm

        Private Const DEFAULT_PORT As Integer = 5084
        Private Const CONNECT_TIMEOUT_MS As Integer = 3000

        ' The one reader this stands in for.
        Private Const READER_SERIAL_NUMBER As String = "370000000001"
        Private Shared ReadOnly READER_MAC As Byte() = {&H0, &H16, &H25, &H0, &H0, &H1}
        Private Const READER_ANTENNAS As UShort = 4
        Private Const IMPINJ_VENDOR As UInteger = 25882
        Private Const READER_MODEL As UInteger = 2001002
        Private Const READER_FIRMWARE As String = "5.12.0"
        ' Receive sensitivity entries are dB above the reader's best sensitivity (0 to 50); transmit power entries
        ' are dBm*100 (10.00 to 32.50 dBm in 0.25 dB steps).
        Private Const RX_SENSITIVITY_ENTRIES As UShort = 51
        Private Const TX_POWER_ENTRIES As UShort = 91
        Private Const DEFAULT_ANTENNA As UShort = 1
        Private Const DEFAULT_RSSI As SByte = -60

        Public Event OnRoAccessReportReceived(sender As LLRPComm, ROAccessReport As RO_ACCESS_REPORT)
        Public Event OnReaderEventNotification(sender As LLRPComm, ReaderEventNtfData As ReaderEventNotificationData)
        Public Event OnKeepAlive(sender As LLRPComm)

        Private mClient As TcpClient
        ' False once the socket is closed, here or by the reader; commands then fail.
        Private mSocketOpen As Boolean
        ' The reader's ROSpecs by ID, and the IDs of those enabled.
        Private ReadOnly mROSpecs As New Dictionary(Of UInteger, ROSpec)
        Private ReadOnly mEnabledROSpecs As New HashSet(Of UInteger)

        ''' <summary>True from a successful connect until Disconnect, even when the reader has gone since.</summary>
        Public ReadOnly Property IsConnected As Boolean
            Get
                Return mClient IsNot Nothing
            End Get
        End Property

        ''' <summary>Connects to "host" (port 5084) or "host:port"; the reader then tells of the connection.</summary>
        Public Function ConnectAndWait(Address As String) As Boolean
            Call Disconnect()
            Dim Host As String = Address
            Dim Port As Integer = DEFAULT_PORT
            Dim Colon As Integer = Address.LastIndexOf(":"c)
            If Colon > 0 Then
                Host = Address.Substring(0, Colon)
                Port = Integer.Parse(Address.Substring(Colon + 1))
            End If

            Dim Client As New TcpClient()
            Try
                Dim Pending As IAsyncResult = Client.BeginConnect(Host, Port, Nothing, Nothing)
                If Not Pending.AsyncWaitHandle.WaitOne(CONNECT_TIMEOUT_MS) Then
                    Client.Close()
                    Return False
                End If
                Client.EndConnect(Pending)
            Catch ex As SocketException
                Client.Close()
                Return False
            End Try

            mClient = Client
            mSocketOpen = True
            Dim Reader As New Thread(AddressOf ReadLines) With {.IsBackground = True, .Name = "LLRPComm"}
            Reader.Start(Client)
            RaiseEvent OnReaderEventNotification(Me, New ReaderEventNotificationData(New ConnectionAttemptEvent(ConnectionAttemptStatusType.Success)))
            Return True
        End Function

        Public Sub Disconnect()
            Dim Client As TcpClient = mClient
            mClient = Nothing
            mSocketOpen = False
            If Client IsNot Nothing Then Client.Close()
        End Sub

        ''' <summary>LLRP version 1.1; fails once the socket is closed.</summary>
        Public Function GetSupportedVersion(ByRef Major As UShort, ByRef Minor As UShort) As Boolean
            If Not mSocketOpen Then Return False
            Major = 1
            Minor = 1
            Return True
        End Function

        Public Function ResetToFactoryDefaults() As Boolean
            Return DeleteROSpec(0)
        End Function

        ''' <summary>ID 0 deletes every ROSpec.</summary>
        Public Function DeleteROSpec(ROSpecID As UInteger) As Boolean
            If Not mSocketOpen Then Return False
            SyncLock mROSpecs
                If ROSpecID = 0 Then
                    mROSpecs.Clear()
                    mEnabledROSpecs.Clear()
                    Return True
                End If
                mEnabledROSpecs.Remove(ROSpecID)
                Return mROSpecs.Remove(ROSpecID)
            End SyncLock
        End Function

        ''' <summary>No AccessSpec is ever added, so there is none to delete.</summary>
        Public Function DeleteAccessSpec(AccessSpecID As UInteger) As Boolean
            Return mSocketOpen
        End Function

        Public Function AddROSpec(Spec As ROSpec) As Boolean
            If Not mSocketOpen Then Return False
            SyncLock mROSpecs
                If mROSpecs.ContainsKey(Spec.ROSpecID) Then Return False
                mROSpecs.Add(Spec.ROSpecID, Spec)
                Return True
            End SyncLock
        End Function

        Public Function EnableROSpec(ROSpecID As UInteger) As Boolean
            If Not mSocketOpen Then Return False
            SyncLock mROSpecs
                If Not mROSpecs.ContainsKey(ROSpecID) Then Return False
                mEnabledROSpecs.Add(ROSpecID)
                Return True
            End SyncLock
        End Function

        Public Function EnableEventsAndReports() As Boolean
            Return mSocketOpen
        End Function

        ''' <summary>Response is the message's own response, or ErrorMsg when the message is not understood.</summary>
        Public Sub SendMessage(Msg As Message, ByRef Response As Message, ByRef ErrorMsg As ERROR_MESSAGE)
            Response = Nothing
            ErrorMsg = Nothing
            If Not mSocketOpen Then Return
            Response = Msg.CreateResponse()
            If Response Is Nothing Then ErrorMsg = New ERROR_MESSAGE(New LLRPStatus(StatusCode.M_UnsupportedMessage, Msg.GetType().Name))
        End Sub

        Public Function GetReaderCapabilities(RequestedData As GetReaderCapabilitiesRequestedData, ByRef Capabilities As List(Of Parameter)) As Boolean
            Capabilities = Nothing
            If Not mSocketOpen Then Return False

            Dim General As New GeneralDeviceCapabilities(READER_ANTENNAS, IMPINJ_VENDOR, READER_MODEL, READER_FIRMWARE)
            For Index As UShort = 1 To RX_SENSITIVITY_ENTRIES
                General.SubParameters.Add(New ReceiveSensitivityTableEntry(Index, CShort(Index - 1)))
            Next
            Dim Band As New UHFBandCapabilities()
            For Index As UShort = 1 To TX_POWER_ENTRIES
                Band.SubParameters.Add(New TransmitPowerLevelTableEntry(Index, CShort(1000 + (Index - 1) * 25)))
            Next
            Dim Regulatory As New RegulatoryCapabilities()
            Regulatory.SubParameters.Add(Band)

            ' The Impinj detailed version is a custom parameter; it is decoded only once the Impinj parameters are registered.
            Dim DetailedVersion As CustomParameter
            If Impinj.LLRP.ParameterFactory.Registered Then
                DetailedVersion = New Impinj.LLRP.ImpinjDetailedVersion(READER_SERIAL_NUMBER)
            Else
                DetailedVersion = New CustomParameter(IMPINJ_VENDOR, 29)
            End If

            Capabilities = New List(Of Parameter) From {General, Regulatory, DetailedVersion}
            Return True
        End Function

        Public Function GetReaderConfig(RequestedData As GetReaderConfigRequestedData, ByRef Config As List(Of Parameter), AntennaID As UShort, GPIPortNum As UShort, GPOPortNum As UShort) As Boolean
            Config = Nothing
            If Not mSocketOpen Then Return False
            Config = New List(Of Parameter) From {New Identification(IdentificationType.MACAddress, READER_MAC)}
            Return True
        End Function

        Private Sub ReadLines(State As Object)
            Dim Client As TcpClient = DirectCast(State, TcpClient)
            Try
                Using Reader As New StreamReader(Client.GetStream(), System.Text.Encoding.ASCII)
                    Dim Line As String = Reader.ReadLine()
                    Do While Line IsNot Nothing
                        Call HandleLine(Line)
                        Line = Reader.ReadLine()
                    Loop
                End Using
            Catch ex As Exception
                ' The socket was closed, here or by the other end.
            End Try
            If Client Is mClient Then mSocketOpen = False
        End Sub

        ''' <summary>"tag &lt;PC word and EPC hex&gt; [antenna] [rssi]"; other lines are ignored.</summary>
        Private Sub HandleLine(Line As String)
            Dim Fields As String() = Line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If Fields.Length < 2 OrElse Fields(0) <> "tag" Then Return
            Dim Hex As String = Fields(1)
            If Hex.Length < 8 OrElse Hex.Length Mod 4 <> 0 Then Return
            Dim Words(Hex.Length \ 4 - 1) As UShort
            For i As Integer = 0 To Words.Length - 1
                If Not UShort.TryParse(Hex.Substring(i * 4, 4), Globalization.NumberStyles.AllowHexSpecifier, Nothing, Words(i)) Then Return
            Next
            Dim Antenna As UShort = DEFAULT_ANTENNA
            Dim RSSI As SByte = DEFAULT_RSSI
            If Fields.Length > 2 AndAlso Not UShort.TryParse(Fields(2), Antenna) Then Return
            If Fields.Length > 3 AndAlso Not SByte.TryParse(Fields(3), RSSI) Then Return
            If Not IsInventoried(Antenna) Then Return

            Dim EPCWords As UShort() = Words.Skip(1).ToArray()
            Dim Tag As New TagReportData()
            If EPCWords.Length = 6 Then
                Tag.SubParameters.Add(New EPC96(EPCWords))
            Else
                Tag.SubParameters.Add(New EPCData(EPCWords))
            End If
            Tag.SubParameters.Add(New AntennaID(Antenna))
            Tag.SubParameters.Add(New PeakRSSI(RSSI))
            Tag.SubParameters.Add(New C1G2PC(Words(0)))
            Dim Report As New RO_ACCESS_REPORT()
            Report.TagReportData.Add(Tag)
            RaiseEvent OnRoAccessReportReceived(Me, Report)
        End Sub

        ''' <summary>True when an enabled ROSpec has an AISpec listing the antenna (or antenna 0, all antennas).</summary>
        Private Function IsInventoried(Antenna As UShort) As Boolean
            SyncLock mROSpecs
                For Each Id As UInteger In mEnabledROSpecs
                    For Each Spec As AISpec In mROSpecs(Id).SubParameters.OfType(Of AISpec)()
                        If Spec.AntennaIDs.Contains(Antenna) OrElse Spec.AntennaIDs.Contains(0US) Then Return True
                    Next
                Next
            End SyncLock
            Return False
        End Function

    End Class

End Namespace
