' Wraps the CoreScanner COM object so the rest of the program can open the driver, send it
' commands and receive scanner plug, barcode and image events as .NET events. Open runs the driver
' open, event registration and a topology read in that order, stopping at the first failure, and
' only after that do the command methods act. Every command writes its reply XML and status into
' the shared sOutXml and iStatus fields, and each method's Boolean result is read from iStatus
' right after its call. m_ConnectedScanners, keyed by scanner ID, is rebuilt by topology reads and
' patched by plug events, and barcode events look up their scanner in it.
Imports System.Drawing
Imports System.IO
Imports CoreScanner
Imports RenleTro
Imports System.ComponentModel
Imports RenleTro.Logger
Public Class BarcodeEngine
    Private m_CoreScanner As CCoreScannerClass
    ''' <summary>
    ''' Set only from the status of the driver's Open and Close calls; ExecuteSimpleCommand and the
    ''' device reads skip the driver while it is False.
    ''' </summary>
    Private m_isOpen As Boolean = False
    ''' <summary>
    ''' Keyed by ScannerId, so each ID appears at most once and ConnectedScanners lists scanners in
    ''' ascending ID order.
    ''' </summary>
    Private m_ConnectedScanners As SortedList(Of Integer, Scanner)

    ''' <summary>
    ''' Reply XML and status of the most recent driver call, shared by every command; status zero
    ''' means success, and the catch blocks set it to 1 so a thrown call reads as a failure.
    ''' </summary>
    Private sOutXml As String
    Private iStatus As Integer
    Private m_imgScanToConnect As Image

    Public Delegate Sub ScannerConnectionChangeDelegate(Scanner As Scanner, IsConnected As Boolean)
    Public Delegate Sub BarcodeReadDelegate(Scanner As Scanner, Barcode As BarcodeScanData)
    Public Delegate Sub ScanToConnectImageRefreshDelegate(sender As Object, img As Image)

    Public Event ScannerConnectionChange As ScannerConnectionChangeDelegate
    Public Event BarcodeRead As BarcodeReadDelegate
    Public Event ScanToConnectImageRefresh As ScanToConnectImageRefreshDelegate

    Public ReadOnly Property NumberOfConnectedScanners As Integer
        Get
            Return m_ConnectedScanners.Count
        End Get
    End Property
    Public ReadOnly Property ConnectedScanners As List(Of Scanner)
        Get
            If m_ConnectedScanners.Count = 0 Then Return New List(Of Scanner)
            ' ToList builds a new list, so callers can change it without touching the internal
            ' SortedList.
            Return m_ConnectedScanners.Values.ToList
        End Get
    End Property
    Public ReadOnly Property ScanToConnectImage As Image
        Get
            If m_imgScanToConnect Is Nothing Then Return Nothing
            Return m_imgScanToConnect
        End Get
    End Property

    Public Sub New()
        m_ConnectedScanners = New SortedList(Of Integer, Scanner)
        Try
            m_CoreScanner = New CCoreScannerClass
            ' Driver callbacks for plug, barcode and image events are routed to the private
            ' handlers in the Scanner Interaction region.
            AddHandler m_CoreScanner.PNPEvent, AddressOf GotPnPEvent
            AddHandler m_CoreScanner.BarcodeEvent, AddressOf GotBarCodeData
            AddHandler m_CoreScanner.ImageEvent, AddressOf GotImage
        Catch ex As Exception
            ' Without the driver m_CoreScanner stays Nothing, and Open says so.
            m_CoreScanner = Nothing
            AppLogger.LogMsg(LogLevel.ERR1, "excNew", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the number of known scanners rather than a success flag; a failed step leaves the
    ''' later steps unrun, so the count can be zero or whatever the list held before.
    ''' </summary>
    Public Function Open() As Integer
        If m_CoreScanner Is Nothing Then Throw New Exception("Core Scanner not initialised - Ensure you haven't enabled the Barcode Scanner support in the Zebra Scanner Configurator application")

        Dim blnSuccess As Boolean = OpenScanner()
        If blnSuccess Then blnSuccess = SubscribeEvents()
        If blnSuccess Then blnSuccess = GetDeviceTopology()

        Return m_ConnectedScanners.Count
    End Function

    Public Sub Close()
        CloseScanner()
    End Sub

    Public Function ChangeScannerHostMode(ScannerID As Integer, ScannerMode As USBHostMode, Silent As Boolean, Permanent As Boolean) As Boolean
        Try
            Dim c As New CMDDeviceSwitchHostMode(ScannerID, ScannerMode, Silent, Permanent)
            m_CoreScanner.ExecCommand(6200, c.GetXml, sOutXml, iStatus)
        Catch ex As Exception
            iStatus = 1
            AppLogger.LogMsg(LogLevel.ERR1, "excGetScanToPairImage", ex)
        End Try
        Return iStatus = 0
    End Function

    ''' <summary>
    ''' Sends the pairing-barcode request; no image is read from the reply here, and
    ''' ScanToConnectImage changes only when GotImage runs.
    ''' </summary>
    Public Function UpdateScanToConnectImage(Prot As CMDGetPairingBarcode.Protocol, dOption As CMDGetPairingBarcode.DefaultOption, Size As CMDGetPairingBarcode.ImageSize) As Boolean
        Try
            Dim c As New CMDGetPairingBarcode(Prot, dOption, Size)
            m_CoreScanner.ExecCommand(1005, c.GetXml, sOutXml, iStatus)
        Catch ex As Exception
            iStatus = 1
            AppLogger.LogMsg(LogLevel.ERR1, "excGetScanToPairImage", ex)
        End Try
        Return iStatus = 0
    End Function

    ''' <summary>
    ''' The ScannerId commands below differ only in the command number each passes to
    ''' ExecuteSimpleCommand, and all return False while the driver is closed.
    ''' </summary>
    Public Function DeviceClaim(ScannerId As Integer) As Boolean
        Return ExecuteSimpleCommand(1500, ScannerId)
    End Function
    Public Function DeviceRelease(ScannerId As Integer) As Boolean
        Return ExecuteSimpleCommand(1501, ScannerId)
    End Function
    Public Function AIMOff(ScannerId As Integer) As Boolean
        Return ExecuteSimpleCommand(2002, ScannerId)
    End Function
    Public Function AIMOn(ScannerId As Integer) As Boolean
        Return ExecuteSimpleCommand(2003, ScannerId)
    End Function
    Public Function TriggerRelease(ScannerId As Integer) As Boolean
        Return ExecuteSimpleCommand(2012, ScannerId)
    End Function
    Public Function TriggerPull(ScannerId As Integer) As Boolean
        Return ExecuteSimpleCommand(2011, ScannerId)
    End Function
    Public Function ScanDisable(ScannerID As Integer) As Boolean
        Return ExecuteSimpleCommand(2013, ScannerID)
    End Function
    Public Function ScanEnable(ScannerID As Integer) As Boolean
        Return ExecuteSimpleCommand(2014, ScannerID)
    End Function
    Public Function SetParameterDefaults(ScannerId As Integer) As Boolean
        Return ExecuteSimpleCommand(2015, ScannerId)
    End Function
    Public Function RebootScanner(ScannerId As Integer) As Boolean
        Return ExecuteSimpleCommand(2019, ScannerId)
    End Function
    Public Function SetAction(ScannerId As Integer, Action As ActionCommand) As Boolean
        Try
            Dim setActionCmd As New CMDSetAction(ScannerId, Action)
            m_CoreScanner.ExecCommand(6000, setActionCmd.GetXml, sOutXml, iStatus)

        Catch ex As Exception
            iStatus = 1
            AppLogger.LogMsg(LogLevel.ERR1, "excSetAction", ex)
        End Try
        Return iStatus = 0
    End Function
#Region "Device Interaction"

    ''' <summary>
    ''' Replaces the whole scanner list with the first-tier scanners from the reply and raises
    ''' ScannerConnectionChange with True for each, including scanners that were already known. A
    ''' repeated ScannerId makes Add throw, which is logged and leaves the list holding only the
    ''' scanners added before it.
    ''' </summary>
    Public Function GetDeviceTopology() As Boolean
        Dim topologyRequest As New CMDGetDeviceTopology
        If m_isOpen Then
            Try
                m_CoreScanner.ExecCommand(5006, topologyRequest.GetXml, sOutXml, iStatus)
                Dim topology As ScannerTopology = Utility.XmlHelper.XmlDeserialize(Of ScannerTopology)(sOutXml)
                m_ConnectedScanners.Clear()
                For Each s As Scanner In topology.FirstTier.scanners
                    m_ConnectedScanners.Add(s.ScannerId, s)
                    RaiseEvent ScannerConnectionChange(s, True)
                Next
            Catch ex As Exception
                iStatus = 1
                AppLogger.LogMsg(LogLevel.ERR1, "excGetDeviceTopology", ex)
            End Try
        End If
        Return iStatus = 0
    End Function
    ''' <summary>
    ''' Wraps the scanner ID in CMDScannerID XML and sends it under the given command number. The
    ''' result needs both m_isOpen and a zero status, so a zero status left by an earlier call can't
    ''' count as success while closed.
    ''' </summary>
    Private Function ExecuteSimpleCommand(CmdID As Integer, ScannerId As Integer) As Boolean
        If m_isOpen Then
            Try
                Dim sdc As New CMDScannerID(ScannerId)
                m_CoreScanner.ExecCommand(CmdID, Utility.XmlHelper.XmlSerialize(Of CMDScannerID)(sdc), sOutXml, iStatus)
            Catch ex As Exception
                iStatus = 1
                AppLogger.LogMsg(LogLevel.ERR1, "excExecuteSimpleCommand", ex)
            End Try
        End If
        Return m_isOpen AndAlso iStatus = 0
    End Function
#End Region

#Region "Scanner Interaction"
    Private Function OpenScanner() As Boolean
        ' Returning at once when already open means a second Open only re-registers events and
        ' re-reads the topology.
        If m_isOpen Then Return True
        Dim scannerTypes() As Short = {1}
        Try
            ' A single scanner type is passed, and the count argument matches that one-element
            ' array.
            m_CoreScanner.Open(0, scannerTypes, 1, iStatus)
            ' An exception here leaves m_isOpen False, so Open skips event registration and the
            ' topology read.
            m_isOpen = iStatus = 0
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ERR1, "excOpenScanner", ex)
        End Try
        Return m_isOpen
    End Function
    Private Sub CloseScanner()
        ' While the debug flag is set, the driver is never closed and the list is kept.
        If CoreScannerConstants.DEBUG_PROGRAM Then Return
        If m_isOpen Then
            Try
                m_CoreScanner.Close(0, iStatus)
                ' A non-zero status keeps the engine marked open, and the scanner list is cleared
                ' only when the close succeeded.
                m_isOpen = iStatus <> 0
                If Not m_isOpen Then
                    m_ConnectedScanners.Clear()
                End If
            Catch ex As Exception
                iStatus = 1
                AppLogger.LogMsg(LogLevel.ERR1, "excCloseScanner", ex)
            End Try
        End If
    End Sub
    Private Function SubscribeEvents() As Boolean

        Dim EventReg As New CMDRegisterForEvents
        EventReg.cmdArgs = New List(Of String)
        ' Only plug and image notifications are named in this registration.
        EventReg.cmdArgs.Add(CoreScannerConstants.MSG_PNP)
        EventReg.cmdArgs.Add(CoreScannerConstants.MSG_IMAGE)

        Try
            m_CoreScanner.ExecCommand(1001, Utility.XmlHelper.XmlSerialize(Of CMDRegisterForEvents)(EventReg), sOutXml, iStatus)
        Catch ex As Exception
            iStatus = 1
            AppLogger.LogMsg(LogLevel.ERR1, "excSubscribeEvents", ex)
        End Try
        Return iStatus = 0
    End Function
    Private Function GetScanners() As Boolean
        Dim NumOfScanners As Short = 0
        ' Room for 255 IDs is passed to the driver, but the list below is built from the XML reply
        ' alone.
        Dim ScannerList(254) As Integer
        If m_isOpen Then
            Try
                m_CoreScanner.GetScanners(NumOfScanners, ScannerList, sOutXml, iStatus)
                Dim slist As ScannersList = Utility.XmlHelper.XmlDeserialize(Of ScannersList)(sOutXml)
                m_ConnectedScanners.Clear()
                ' Like GetDeviceTopology, this clears the list and reports every scanner returned
                ' as connected.
                For Each s As Scanner In slist
                    m_ConnectedScanners.Add(s.ScannerId, s)
                    RaiseEvent ScannerConnectionChange(s, True)
                Next
            Catch ex As Exception
                iStatus = 1
                AppLogger.LogMsg(LogLevel.ERR1, "excGetScanners", ex)
            End Try
        End If
        Return iStatus = 0
    End Function

    ''' <summary>
    ''' Keeps the scanner list in step with plug and unplug notifications; a reply that deserialises
    ''' to Nothing is ignored, and an exception stops the remaining scanners of that event and is
    ''' logged.
    ''' </summary>
    Private Sub GotPnPEvent(eventType As Short, ByRef pEventInXML As String)
        If CoreScannerConstants.DEBUG_PROGRAM Then Return
        Try
            Dim e As ScannerPNPEvent = Utility.XmlHelper.XmlDeserialize(Of ScannerPNPEvent)(pEventInXML)
            If e Is Nothing Then Return
            For Each sc As Scanner In e.EventData.scanners
                ' The event is raised after the list below is updated, so a handler that
                ' reads ConnectedScanners sees the state after this plug or unplug.
                If e.EventData.IsConnected Then
                    ' A reconnect of a known ID replaces the stored scanner instead of adding a
                    ' second entry.
                    If m_ConnectedScanners.ContainsKey(sc.ScannerId) Then
                        m_ConnectedScanners(sc.ScannerId) = sc
                    Else
                        m_ConnectedScanners.Add(sc.ScannerId, sc)
                    End If
                Else
                    If m_ConnectedScanners.ContainsKey(sc.ScannerId) Then
                        ' On unplug, an event listing as many cascaded scanners as the stored
                        ' entry holds removes the whole entry; otherwise only the listed cascaded
                        ' scanners are taken out of it. For example, stored 3 and event 3 removes
                        ' the scanner, while stored 3 and event 1 only tries to remove that one
                        ' from the stored three.
                        If sc.cascadedScanners.Count = m_ConnectedScanners(sc.ScannerId).cascadedScanners.Count Then
                            m_ConnectedScanners.Remove(sc.ScannerId)
                        Else
                            For Each csc In sc.cascadedScanners
                                m_ConnectedScanners(sc.ScannerId).cascadedScanners.Remove(csc)
                            Next
                        End If
                    End If
                End If
                RaiseEvent ScannerConnectionChange(sc, e.EventData.IsConnected)
            Next
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ERR1, "excGotPnPEvent", ex)
        End Try
    End Sub
    Private Sub GotBarCodeData(eventType As Short, ByRef pEventInXML As String)
        Try
            Dim bcEvent As BarCodeDataEvent = Utility.XmlHelper.XmlDeserialize(Of BarCodeDataEvent)(pEventInXML)
            If bcEvent IsNot Nothing Then
                ' The indexer throws for an ID not in the list, so such a read is logged and
                ' BarcodeRead is not raised.
                RaiseEvent BarcodeRead(m_ConnectedScanners(bcEvent.scannerID), bcEvent.Data.scandata)
            End If
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ERR1, "excGotBarCodeData", ex)
        End Try

    End Sub
    Private Sub GotImage(EventType As Short, size As Integer, imageFormat As Short, ByRef pImageData As Object, ByRef pEventInXML As String)
        ' Only event type 1 is handled; other image events are ignored.
        If EventType = 1 Then
            '--- Cast received object to byte array 
            Dim vArr As Byte() = DirectCast(pImageData, Byte())
            '--- Create Memorstream with the array 
            Dim ms As New MemoryStream(vArr, False)
            '--- Create image with memory stream 
            Dim OldImage As Image = m_imgScanToConnect
            ' The MemoryStream is left open because an Image made with Image.FromStream needs its
            ' stream for as long as the image is used.
            m_imgScanToConnect = Image.FromStream(ms)
            ' Handlers get the same object held in m_imgScanToConnect, which is disposed when the
            ' next image arrives, so they must copy it to keep it longer.
            RaiseEvent ScanToConnectImageRefresh(Me, m_imgScanToConnect)
            ' The image it replaces is released once the new one has been handed on.
            If OldImage IsNot Nothing Then OldImage.Dispose()
        End If
    End Sub

#End Region
End Class
