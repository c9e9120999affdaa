' Stand-in for the Zebra CoreScanner driver (the COM server CoreScanner.CCoreScanner), a device driver
' that is not here. It presents one scanner while it holds a TCP link to the devices stand-in's scanner
' port (127.0.0.1:5085, or the port in BRIVEVIK_SCANNER_PORT), raises BarcodeEvent for each
' "barcode <text>" line sent on it and PNPEvent when the link comes or goes, and answers in the
' driver's XML formats.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace CoreScanner

    Public Class CCoreScannerClass

        ' Driver status codes
        Private Const SUCCESS As Integer = 0
        Private Const STATUS_ERROR As Integer = 1
        Private Const ERROR_INVALID_ARG As Integer = 107
        Private Const ERROR_INVALID_SCANNERID As Integer = 108
        Private Const ERROR_INVALID_OPCODE As Integer = 113

        ' Opcodes this stand-in answers
        Private Const REGISTER_FOR_EVENTS As Integer = 1001
        Private Const GET_PAIRING_BARCODE As Integer = 1005
        Private Const GET_DEVICE_TOPOLOGY As Integer = 5006
        Private Const SET_ACTION As Integer = 6000
        Private Const DEVICE_SWITCH_HOST_MODE As Integer = 6200
        Private Shared ReadOnly SCANNER_OPCODES As Integer() = {1500, 1501, 2002, 2003, 2011, 2012, 2013, 2014, 2015, 2019}

        ' Event types and image format
        Private Const SCANNER_ATTACHED As Short = 0
        Private Const SCANNER_DETACHED As Short = 1
        Private Const SUBSCRIBE_BARCODE As Short = 1
        Private Const IMAGE_COMPLETE As Short = 1
        Private Const IMAGE_FORMAT_PNG As Short = 5

        ' The one scanner. Its symbology is not known from a text line, so reads report Code 128.
        Private Const SCANNER_ID As Integer = 1
        Private Const MODEL_NUMBER As String = "DS2208-STANDIN"
        Private Const SERIAL_NUMBER As String = "STANDIN0001"
        Private Const SCANNER_GUID As String = "0000STANDIN0001"
        Private Const ST_CODE_128 As Integer = 3

        Private Const DEFAULT_PORT As Integer = 5085
        Private Const RECONNECT_MS As Integer = 500

        Public Event PNPEvent(eventType As Short, ByRef ppnpData As String)
        Public Event BarcodeEvent(eventType As Short, ByRef pscanData As String)
        Public Event ImageEvent(eventType As Short, size As Integer, imageFormat As Short, ByRef sfImageData As Object, ByRef pScannerData As String)

        Private ReadOnly m_Lock As New Object
        Private ReadOnly m_Stop As New ManualResetEvent(False)
        Private m_Open As Boolean
        ' The scanner's link; Nothing while no scanner is attached.
        Private m_Client As TcpClient
        Private m_Reader As Thread

        Public Sub Open(appHandle As Integer, sfScannerTypes() As Short, sfNumScannerTypes As Short, ByRef status As Integer)
            SyncLock m_Lock
                If m_Open Then
                    status = STATUS_ERROR
                    Return
                End If
                m_Open = True
                m_Stop.Reset()
                ' The first connect is made here, so a scanner already there is listed by the topology.
                m_Client = Connect()
                m_Reader = New Thread(AddressOf ReadScanner) With {.IsBackground = True, .Name = "CoreScanner stand-in"}
                m_Reader.Start()
            End SyncLock
            status = SUCCESS
        End Sub

        Public Sub Close(appHandle As Integer, ByRef status As Integer)
            Dim reader As Thread
            SyncLock m_Lock
                If Not m_Open Then
                    status = STATUS_ERROR
                    Return
                End If
                m_Open = False
                m_Stop.Set()
                If m_Client IsNot Nothing Then m_Client.Close()
                m_Client = Nothing
                reader = m_Reader
            End SyncLock
            If reader IsNot Thread.CurrentThread Then reader.Join(2000)
            status = SUCCESS
        End Sub

        Public Sub GetScanners(ByRef numberOfScanners As Short, scannerIDList() As Integer, ByRef outXML As String, ByRef status As Integer)
            If Not m_Open Then
                status = STATUS_ERROR
                Return
            End If
            Dim attached As Boolean = m_Client IsNot Nothing
            numberOfScanners = If(attached, 1S, 0S)
            If attached Then scannerIDList(0) = SCANNER_ID
            outXML = "<scanners>" & If(attached, ScannerXml(), "") & "</scanners>"
            status = SUCCESS
        End Sub

        Public Sub ExecCommand(opcode As Integer, ByRef inXML As String, ByRef outXML As String, ByRef status As Integer)
            outXML = ""
            If Not m_Open Then
                status = STATUS_ERROR
                Return
            End If
            Dim args As XElement
            Try
                args = XElement.Parse(inXML)
            Catch ex As Xml.XmlException
                status = ERROR_INVALID_ARG
                Return
            End Try
            Dim ints As List(Of Integer) = IntArgs(args)

            If SCANNER_OPCODES.Contains(opcode) Then
                status = ScannerStatus(args)
                Return
            End If
            Select Case opcode
                Case REGISTER_FOR_EVENTS
                    status = If(ints Is Nothing OrElse ints.Count = 0, ERROR_INVALID_ARG, SUCCESS)
                Case GET_DEVICE_TOPOLOGY
                    outXML = "<outArgs><arg-xml><scanners>" & If(m_Client IsNot Nothing, ScannerXml(), "") & "</scanners></arg-xml></outArgs>"
                    status = SUCCESS
                Case SET_ACTION
                    status = ScannerStatus(args)
                    If status = SUCCESS AndAlso (ints Is Nothing OrElse ints.Count <> 1) Then status = ERROR_INVALID_ARG
                Case DEVICE_SWITCH_HOST_MODE
                    status = ScannerStatus(args)
                    Dim flag As Boolean
                    Dim bools = args.Descendants("arg-bool").ToList()
                    If status = SUCCESS AndAlso (String.IsNullOrEmpty(args.Descendants("arg-string").FirstOrDefault()?.Value) OrElse
                        bools.Count <> 2 OrElse Not bools.All(Function(b) Boolean.TryParse(b.Value, flag))) Then status = ERROR_INVALID_ARG
                Case GET_PAIRING_BARCODE
                    ' Scale multiplier, protocol, default option and image size. The image comes later,
                    ' by ImageEvent, as it does from the driver.
                    If ints Is Nothing OrElse ints.Count <> 4 Then
                        status = ERROR_INVALID_ARG
                    Else
                        status = SUCCESS
                        ThreadPool.QueueUserWorkItem(Sub(state) RaisePairingImage(ints))
                    End If
                Case Else
                    status = ERROR_INVALID_OPCODE
            End Select
        End Sub

        ''' <summary>The arg-int values of a command, or Nothing if one is not a number.</summary>
        Private Function IntArgs(args As XElement) As List(Of Integer)
            Dim values As New List(Of Integer)
            For Each arg As XElement In args.Descendants("arg-int")
                Dim value As Integer
                If Not Integer.TryParse(arg.Value, value) Then Return Nothing
                values.Add(value)
            Next
            Return values
        End Function

        ''' <summary>A command for a scanner needs the scannerID of an attached scanner.</summary>
        Private Function ScannerStatus(args As XElement) As Integer
            Dim id As Integer
            If Not Integer.TryParse(args.Element("scannerID")?.Value, id) Then Return ERROR_INVALID_ARG
            If m_Client Is Nothing OrElse id <> SCANNER_ID Then Return ERROR_INVALID_SCANNERID
            Return SUCCESS
        End Function

        Private Function ScannerXml() As String
            Return String.Format("<scanner type=""SNAPI""><scannerID>{0}</scannerID><serialnumber>{1}</serialnumber><GUID>{2}</GUID><modelnumber>{3}</modelnumber></scanner>",
                                 SCANNER_ID, SERIAL_NUMBER, SCANNER_GUID, MODEL_NUMBER)
        End Function

        Private Function Connect() As TcpClient
            Dim port As Integer = DEFAULT_PORT
            Dim setting As String = Environment.GetEnvironmentVariable("BRIVEVIK_SCANNER_PORT")
            If Not String.IsNullOrEmpty(setting) Then port = CInt(setting)
            Dim client As New TcpClient()
            Try
                client.Connect("127.0.0.1", port)
                Return client
            Catch ex As SocketException
                client.Close()
                Return Nothing
            End Try
        End Function

        ''' <summary>Holds the scanner link while open: reads its lines, and attaches and detaches the scanner as it comes and goes.</summary>
        Private Sub ReadScanner()
            Do
                Dim client As TcpClient
                SyncLock m_Lock
                    If Not m_Open Then Return
                    client = m_Client
                End SyncLock
                If client Is Nothing Then
                    If m_Stop.WaitOne(RECONNECT_MS) Then Return
                    client = Connect()
                    If client Is Nothing Then Continue Do
                    SyncLock m_Lock
                        If Not m_Open Then
                            client.Close()
                            Return
                        End If
                        m_Client = client
                    End SyncLock
                    RaisePnP(SCANNER_ATTACHED, 1)
                End If

                ReadLines(client)

                SyncLock m_Lock
                    If Not m_Open Then Return
                    m_Client = Nothing
                End SyncLock
                client.Close()
                RaisePnP(SCANNER_DETACHED, 0)
            Loop
        End Sub

        Private Sub ReadLines(client As TcpClient)
            Try
                Dim reader As New StreamReader(client.GetStream(), Encoding.UTF8)
                Dim line As String = reader.ReadLine()
                Do While line IsNot Nothing
                    If line.StartsWith("barcode ") Then RaiseBarcode(line.Substring(8))
                    line = reader.ReadLine()
                Loop
            Catch ex As Exception
                ' A link that fails ends like one that is closed.
            End Try
        End Sub

        Private Sub RaisePnP(eventType As Short, status As Integer)
            Dim xml As String = "<outArgs><arg-xml><scanners>" & ScannerXml() & "</scanners><status>" & status & "</status></arg-xml></outArgs>"
            RaiseEvent PNPEvent(eventType, xml)
        End Sub

        ''' <summary>The label goes out as the driver sends it: each character as a hex code, "0x41 0x42 ...".</summary>
        Private Sub RaiseBarcode(text As String)
            Dim codes As String = String.Join(" ", text.Select(Function(c) "0x" & AscW(c).ToString("X2")))
            Dim xml As String = String.Format("<outArgs><scannerID>{0}</scannerID><arg-xml><scandata><modelnumber>{1}</modelnumber><serialnumber>{2}</serialnumber><GUID>{3}</GUID><datatype>{4}</datatype><datalabel>{5}</datalabel><rawdata>{5}</rawdata></scandata></arg-xml></outArgs>",
                                              SCANNER_ID, MODEL_NUMBER, SERIAL_NUMBER, SCANNER_GUID, ST_CODE_128, codes)
            RaiseEvent BarcodeEvent(SUBSCRIBE_BARCODE, xml)
        End Sub

        ''' <summary>
        ''' Draws the pairing barcode: the protocol and default option codes as 16 bars between two guard
        ''' bars, each bar as wide as the scale multiplier times the image size, as a PNG file.
        ''' </summary>
        Private Sub RaisePairingImage(ints As List(Of Integer))
            Dim moduleWidth As Integer = Math.Max(1, ints(0) * ints(3))
            Dim bits As Integer = ((ints(1) And &HFF) << 8) Or (ints(2) And &HFF)
            Dim data As Object
            Using bmp As New Bitmap(22 * moduleWidth, 20 * moduleWidth)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    For i As Integer = 0 To 17
                        Dim bar As Boolean = (i = 0) OrElse (i = 17) OrElse ((bits >> (16 - i)) And 1) = 1
                        If bar Then g.FillRectangle(Brushes.Black, (i + 2) * moduleWidth, 2 * moduleWidth, moduleWidth, 16 * moduleWidth)
                    Next
                End Using
                Using ms As New MemoryStream()
                    bmp.Save(ms, ImageFormat.Png)
                    data = ms.ToArray()
                End Using
            End Using
            Dim xml As String = "<outArgs><scannerID>0</scannerID></outArgs>"
            RaiseEvent ImageEvent(IMAGE_COMPLETE, DirectCast(data, Byte()).Length, IMAGE_FORMAT_PNG, data, xml)
        End Sub

    End Class

End Namespace
