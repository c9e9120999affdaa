Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports Brivevik.ScanningStations
Imports Xunit

Namespace Brivevik.Tests

    ''' <summary>
    ''' The station's window as the program starts it: start, connections and exit.
    ''' </summary>
    Public Class StationTests

        ''' <summary>
        ''' With StartCore and StartDevices both False, no Core host or device listener runs, yet
        ''' the LineServer constructors have already picked loopback ports and the window is pointed
        ''' at them. Every connection the window tries is therefore refused, which is why all three
        ''' status labels must stay red.
        ''' </summary>
        <Fact>
        Public Sub Start_WithNothingRunning_OpensTheWindowWithRedLabelsAndExitCloses()
            Using Rig As New StationRig(StartCore:=False, StartDevices:=False)
                ' Pump never ends early because its condition is always False, so the window gets
                ' a full 1.5 s of message processing to run its start-up before anything is
                ' checked.
                StationRig.Pump(1500)
                Assert.Equal("Scanning Station", Rig.Form.Text)
                Assert.True(Rig.Form.lblStationName.Visible)
                Assert.Equal(App.Configuration.StationName, Rig.Form.lblStationName.Text)
                For Each Status As Label In {Rig.Form.lblReaderStatus, Rig.Form.lblCoreStatus, Rig.Form.lblBarcodeStatus}
                    Assert.Equal(Color.Red, Status.BackColor)
                Next
                Assert.True(Rig.Form.gcTagList.Visible)
                ' This takes the first .log file under Logs beside the test binaries whose name
                ' does not start with "Activity". First throws if there is none, which also fails
                ' the test.
                Dim LogFile As String = Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Logs"), "*.log").First(Function(F) Not Path.GetFileName(F).StartsWith("Activity"))
                Assert.Contains("Application Initializing", File.ReadAllText(LogFile))

                Rig.Form.mnuExit.PerformClick()
                ' PerformClick runs the Exit handler on the test thread, and WaitFor keeps pumping
                ' until the window is disposed. An OpenForms count of 0 then shows that no dialog
                ' or other window outlived it.
                Assert.True(StationRig.WaitFor(Function() Rig.Form.IsDisposed, 20000))
                Assert.Equal(0, Application.OpenForms.Count)
            End Using
        End Sub

        <Fact>
        Public Sub Start_WithStandIns_ConnectsReaderCoreAndScannerAndFetchesParts()
            Using Rig As New StationRig()
                ' WaitReady waits up to 40 s for green reader and Core labels, a non-empty part
                ' dictionary and the Idle state. It throws a TimeoutException quoting the labels
                ' if any of these is missing.
                Rig.WaitReady()
                Assert.StartsWith("Reader is ", Rig.Form.lblReaderStatus.Text)
                ' The count of 3 and the "100002" to "PN-1002" entry come from CoreData.xml beside
                ' the tests, so editing that file changes these expectations.
                Assert.Equal(3, Rig.Form.MasterPartDictionary.Count)
                Assert.Equal("PN-1002", Rig.Form.MasterPartDictionary("100002").PartNumber)
                Assert.True(StationRig.WaitFor(Function() Rig.Form.lblBarcodeStatus.Text = "Scanner: Connected"))

                ' The on-screen keyboard button puts the typing into the barcode box.
                Rig.Form.btnLookup.Select()
                ' The first child of oskbBarcode is cast to Button, and the cast throws if it is
                ' anything else. btnLookup was selected beforehand, so ActiveControl becoming
                ' txtBarcode proves the click moved the focus.
                CType(Rig.Form.oskbBarcode.Controls(0), Button).PerformClick()
                Assert.Same(Rig.Form.txtBarcode, Rig.Form.ActiveControl)
            End Using
        End Sub

        <Fact>
        Public Sub Start_WithTheStationMissingFromTheCoreList_LeavesTheCoreLabelRed()
            ' Every occurrence of STATION_KEY in the Core data is replaced, so the key the station
            ' signs in with no longer matches any station there.
            Dim Data As String = StationRig.DefaultData().Replace(StationRig.STATION_KEY, "999:00:00:00:00:00:00")
            Using Rig As New StationRig(Data)
                Assert.True(StationRig.WaitFor(Function() StationRig.IsGreen(Rig.Form.lblReaderStatus)))
                ' The reader does not depend on Core, so it goes green first. The 10 s pump then
                ' gives the window time for Core attempts; a pass shows only that the label stayed
                ' red and no parts arrived during that time.
                StationRig.Pump(10000)
                Assert.Equal(Color.Red, Rig.Form.lblCoreStatus.BackColor)
                Assert.Empty(Rig.Form.MasterPartDictionary)
            End Using
        End Sub

        <Fact>
        Public Sub Connections_ReaderAndCoreGoingAwayTurnRedAndComeBackGreen()
            Using Rig As New StationRig()
                Rig.WaitReady()
                ' Stop closes the listener and every client. Start listens again on the same Port,
                ' which is fixed in the constructor. The assert message is read after WaitFor
                ' returns, so a failure shows the label's final text.
                Rig.Reader.Stop()
                Assert.True(StationRig.WaitFor(Function() Rig.Form.lblReaderStatus.BackColor = Color.Red, 30000), Rig.Form.lblReaderStatus.Text)
                Rig.Reader.Start()
                Assert.True(StationRig.WaitFor(Function() StationRig.IsGreen(Rig.Form.lblReaderStatus), 30000), Rig.Form.lblReaderStatus.Text)
                ' After the reconnect, antenna 1's transmit power is read through the private
                ' mRFIDCtrl field and must equal the configured value.
                Assert.Equal(App.Configuration.Ant1TxPower_dBm, Rig.Field(Of LLRPControl)("mRFIDCtrl").GetAntennaTxPower(1))

                ' StartCoreService builds a new host on the same CORE_PORT and DataFile, so the
                ' window reconnects to the same address and data it used before the stop.
                Rig.Core.Stop()
                Assert.True(StationRig.WaitFor(Function() Rig.Form.lblCoreStatus.BackColor = Color.Red, 60000), Rig.Form.lblCoreStatus.Text)
                Rig.StartCoreService()
                Assert.True(StationRig.WaitFor(Function() StationRig.IsGreen(Rig.Form.lblCoreStatus), 60000), Rig.Form.lblCoreStatus.Text)
            End Using
        End Sub

        <Fact>
        Public Sub Exit_ShutsDownReaderCoreClientScannerAndRepeater()
            Using Rig As New StationRig()
                Rig.WaitReady()
                Rig.Form.mnuExit.PerformClick()
                Assert.True(StationRig.WaitFor(Function() Rig.Form.IsDisposed, 20000))
                ' Reflection still reads private fields after the window is disposed. The rig's
                ' Dispose then skips Close because IsDisposed is already True.
                Assert.Null(Rig.Field(Of LLRPControl)("mRFIDCtrl"))
                Assert.Null(Rig.Field(Of Object)("mClient"))
                Assert.Null(Rig.Field(Of Object)("mBarcodeRepeater"))
            End Using
        End Sub

    End Class

End Namespace
