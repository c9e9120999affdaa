Imports System.Drawing
Imports System.Reflection
Imports System.Text
Imports System.Threading
Imports RenleTro.Zebra.BarcodeEngine
Imports Xunit

Namespace Brivevik.Tests

    ''' <summary>
    ''' BarcodeEngine over the CoreScanner stand-in, which connects to the scanner port given in
    ''' BRIVEVIK_SCANNER_PORT. Each test opens its own listener there in place of the devices program.
    ''' </summary>
    Public Class BarcodeEngineTests

        Private Const WAIT_MS As Integer = 5000

        ''' <summary>Every scanner command, sent to the scanner with the given ID.</summary>
        Private Shared ReadOnly Commands As Func(Of BarcodeEngine, Integer, Boolean)() = {
            Function(e, id) e.ChangeScannerHostMode(id, USBHostMode.HostUsbKeyboardWedge, True, True),
            Function(e, id) e.ScanEnable(id),
            Function(e, id) e.ScanDisable(id),
            Function(e, id) e.DeviceClaim(id),
            Function(e, id) e.DeviceRelease(id),
            Function(e, id) e.AIMOn(id),
            Function(e, id) e.AIMOff(id),
            Function(e, id) e.TriggerPull(id),
            Function(e, id) e.TriggerRelease(id),
            Function(e, id) e.SetParameterDefaults(id),
            Function(e, id) e.RebootScanner(id),
            Function(e, id) e.SetAction(id, ActionCommand.GreenLEDOn)}

        <Fact>
        Public Sub Open_ListsTheScannerAndClose_ClosesIt()
            Using port As LineServer = ScannerPort()
                Dim engine As New BarcodeEngine()
                Dim changes As New List(Of String)
                ' Each change is recorded as "scannerId:connected", so one connected scanner 1
                ' shows as "1:True".
                AddHandler engine.ScannerConnectionChange, Sub(s, connected) changes.Add(s.ScannerId & ":" & connected)

                ' Open returns the number of scanners found. The change list is checked right
                ' after it returns with no wait, so the connection event must already have been
                ' raised inside Open.
                Assert.Equal(1, engine.Open())
                Assert.Equal({"1:True"}, changes)
                Assert.Equal(1, engine.ConnectedScanners.Single().ScannerId)

                engine.Close()
                ' Close empties the scanner list and makes commands fail, as they do before any
                ' Open.
                Assert.Equal(0, engine.NumberOfConnectedScanners)
                Assert.False(engine.ScanEnable(1))
                ' Once closed, the engine opens the driver again.
                Assert.Equal(1, engine.Open())
                engine.Close()
            End Using
        End Sub

        <Fact>
        Public Sub Open_WithNoScannerThere_ReturnsZero()
            PointAtFreePort()
            Dim engine As New BarcodeEngine()
            Dim changes As Integer = 0
            AddHandler engine.ScannerConnectionChange, Sub(s, connected) changes += 1
            ' With no listener the driver finds no scanner, so Open gives 0 and raises no
            ' connection event at all.
            Assert.Equal(0, engine.Open())
            Assert.Equal(0, changes)
            engine.Close()
        End Sub

        <Fact>
        Public Sub BarcodeSentToTheScanner_RaisesBarcodeRead()
            Using port As LineServer = ScannerPort()
                Dim engine As New BarcodeEngine()
                ' BarcodeRead comes from the engine's reading thread. The handler fills scanner
                ' and data before Set, so they are only read after Wait succeeds.
                Dim read As New ManualResetEventSlim()
                Dim scanner As Scanner = Nothing
                Dim data As BarcodeScanData = Nothing
                AddHandler engine.BarcodeRead, Sub(s, d)
                                                   scanner = s
                                                   data = d
                                                   read.Set()
                                               End Sub
                engine.Open()
                ' The "barcode " prefix marks the line as a scan, and the rest is the label. The Å
                ' checks that a non-ASCII character comes through unchanged.
                port.Send("barcode SO 4711-Å")

                Assert.True(read.Wait(WAIT_MS))
                Assert.Equal(1, scanner.ScannerId)
                Assert.Equal("SO 4711-Å", data.BarcodeData())
                engine.Close()
            End Using
        End Sub

        <Fact>
        Public Sub BarcodeScanData_DecodesHexCodesAndMapsUnknownTypesToUnknown()
            ' Each space-separated token is taken as a hex character code, with or without 0x:
            ' 0x41, 42 and 0x43 give "ABC". Type &HB (11) must map to EAN13.
            Dim data As New BarcodeScanData With {.datalabel = "0x41 42 0x43", .datatype = &HB}
            Assert.Equal("ABC", data.BarcodeData())
            Assert.Equal(BarcodeDataType.EAN13, data.BarcodeType())
            data.datatype = 250
            ' A type code with no matching BarcodeDataType value gives Unknown instead of failing.
            Assert.Equal(BarcodeDataType.Unknown, data.BarcodeType())
        End Sub

        <Fact>
        Public Sub UnplugAndPlug_RaiseTheChangeAfterTheListChanges()
            Using port As LineServer = ScannerPort()
                Dim engine As New BarcodeEngine()
                engine.Open()
                Dim changes As New List(Of String)
                ' AutoResetEvent lets each WaitOne below consume exactly one change, so two waits
                ' mean two separate events.
                Dim changed As New AutoResetEvent(False)
                ' Each change notes the scanner count the handler sees.
                AddHandler engine.ScannerConnectionChange, Sub(s, connected)
                                                               ' The count is read inside the handler, so "False:0"
                                                               ' then "True:1" proves the list is updated before
                                                               ' each event is raised.
                                                               changes.Add(connected & ":" & engine.NumberOfConnectedScanners)
                                                               changed.Set()
                                                           End Sub
                ' Dropping the clients is seen by the engine as the scanner being unplugged.
                port.DropClients()
                Assert.True(changed.WaitOne(WAIT_MS))
                ' The stand-in connects again by itself: the scanner is plugged back in.
                Assert.True(changed.WaitOne(WAIT_MS))
                Assert.Equal({"False:0", "True:1"}, changes)
                engine.Close()
            End Using
        End Sub

        <Fact>
        Public Sub UnplugOfCascadedScanners_RemovesThoseOrTheWholeEntry()
            ' The engine is never opened here, because SendPnP calls the driver's handler
            ' directly.
            Dim engine As New BarcodeEngine()
            ' Scanner 7 arrives with cascaded scanners 8, 9 and 10, and becomes one top-level
            ' entry holding all three in order.
            SendPnP(engine, 7, True, 8, 9, 10)
            Assert.Equal({8, 9, 10}, engine.ConnectedScanners.Single().cascadedScanners.Select(Function(s) s.ScannerId))
            ' A removal naming only some cascaded IDs takes just those out, leaving 8 and 10 under
            ' 7. Removing the last ones, 8 and 10, then drops entry 7 itself.
            SendPnP(engine, 7, False, 9)
            Assert.Equal({8, 10}, engine.ConnectedScanners.Single().cascadedScanners.Select(Function(s) s.ScannerId))
            SendPnP(engine, 7, False, 8, 10)
            Assert.Equal(0, engine.NumberOfConnectedScanners)
        End Sub

        <Fact>
        Public Sub Commands_OnAnOpenEngine_ReachTheScanner()
            Using port As LineServer = ScannerPort()
                Dim engine As New BarcodeEngine()
                engine.Open()
                For i As Integer = 0 To Commands.Length - 1
                    ' The index in the message shows which entry of Commands failed.
                    Assert.True(Commands(i)(engine, 1), "command " & i)
                Next
                engine.Close()
            End Using
        End Sub

        <Fact>
        Public Sub Commands_FailWhenNotOpenOrForAnotherScanner()
            Using port As LineServer = ScannerPort()
                Dim engine As New BarcodeEngine()
                For i As Integer = 0 To Commands.Length - 1
                    ' Before Open, every command fails even for scanner 1. After Open, scanner 2
                    ' is not connected, so every command sent to it fails too.
                    Assert.False(Commands(i)(engine, 1), "not open, command " & i)
                Next
                engine.Open()
                For i As Integer = 0 To Commands.Length - 1
                    Assert.False(Commands(i)(engine, 2), "scanner 2, command " & i)
                Next
                engine.Close()
            End Using
        End Sub

        <Fact>
        Public Sub UpdateScanToConnectImage_SetsTheImageWhenItArrives()
            PointAtFreePort()
            Dim engine As New BarcodeEngine()
            Dim refreshed As Image = Nothing
            Dim arrived As New ManualResetEventSlim()
            AddHandler engine.ScanToConnectImageRefresh, Sub(sender, img)
                                                             refreshed = img
                                                             arrived.Set()
                                                         End Sub
            Dim update = Function() engine.UpdateScanToConnectImage(CMDGetPairingBarcode.Protocol.HumanInterfaceDevice_HID, CMDGetPairingBarcode.DefaultOption.SetFactoryDefaults, CMDGetPairingBarcode.ImageSize.Medium)
            ' Before Open the request is refused. After Open it succeeds although no scanner
            ' listens, so the pairing image needs only the open driver.
            Assert.False(update())

            engine.Open()
            Assert.True(update())
            Assert.True(arrived.Wait(WAIT_MS))
            Assert.NotNull(refreshed)
            ' The property holds the same instance that the refresh event passed.
            Assert.Same(refreshed, engine.ScanToConnectImage)
            engine.Close()
        End Sub

        ''' <summary>A driver PNP event for one scanner and its cascaded scanners, in the driver's XML.</summary>
        Private Shared Sub SendPnP(engine As BarcodeEngine, id As Integer, connected As Boolean, ParamArray cascaded() As Integer)
            ' The driver's PnP XML nests the cascaded scanners' IDs in an inner scanners list
            ' under the outer scanner's ID.
            Dim xml As New StringBuilder("<outArgs><arg-xml><scanners><scanner type=""SNAPI""><scannerID>" & id & "</scannerID><scanners>")
            For Each c As Integer In cascaded
                xml.Append("<scanner type=""SNAPI""><scannerID>" & c & "</scannerID></scanner>")
            Next
            ' Status 1 reports the scanners as connected and 0 as removed.
            xml.Append("</scanners></scanner></scanners><status>" & If(connected, 1, 0) & "</status></arg-xml></outArgs>")
            ' The driver's event handler is private: it is called as the driver calls it.
            GetType(BarcodeEngine).GetMethod("GotPnPEvent", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(engine, New Object() {0S, xml.ToString()})
        End Sub

        ''' <summary>The devices program's scanner port, listening, with the stand-in pointed at it.</summary>
        Private Shared Function ScannerPort() As LineServer
            Dim port As New LineServer()
            port.Start()
            Environment.SetEnvironmentVariable("BRIVEVIK_SCANNER_PORT", port.Port.ToString())
            Return port
        End Function

        ''' <summary>Points the stand-in at a port where nothing listens.</summary>
        Private Shared Sub PointAtFreePort()
            Environment.SetEnvironmentVariable("BRIVEVIK_SCANNER_PORT", New LineServer().Port.ToString())
        End Sub

    End Class

End Namespace
