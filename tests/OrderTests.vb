Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports Brivevik.ScanningStations
Imports Xunit

Namespace Brivevik.Tests

    ''' <summary>
    ''' Sales orders, tag reading, pallets, scanner mode and flat files, through FrmMain's own controls
    ''' against the Core service stand-in's order SO-5001 (PN-1001 x1, PN-1002 x2).
    ''' </summary>
    Public Class OrderTests

        ''' <summary>
        ''' Each tag comes from StationRig.Tag with its own second argument, so PN1002a and PN1002b
        ''' are two distinct tags that both count toward PN-1002, which SO-5001 needs twice.
        ''' </summary>
        Private Shared ReadOnly PN1001 As String = StationRig.Tag(100001, 1)
        Private Shared ReadOnly PN1002a As String = StationRig.Tag(100002, 2)
        Private Shared ReadOnly PN1002b As String = StationRig.Tag(100002, 3)
        Private Shared ReadOnly PN1003 As String = StationRig.Tag(100003, 4)
        ''' <summary>
        ''' A raw hex tag not built by StationRig.Tag; the tests expect it to be neither counted for
        ''' an order nor listed in scanner mode.
        ''' </summary>
        Private Const FOREIGN_TAG As String = "30003074257BF7194E4000001A85"
        ' SO-5002 lists PN-1001 on two lines.
        Private Shared ReadOnly TWO_LINE_ORDER As String = StationRig.DefaultData().Replace("</CoreData>", "<SalesOrder SalesOrderID='SO-5002' CustomerName='C' AssetQTY='3' Status='Open'><Line PartNumber='PN-1001' Qty='1' /><Line PartNumber='PN-1002' Qty='1' /><Line PartNumber='PN-1001' Qty='1' /></SalesOrder></CoreData>")

        ''' <summary>
        ''' Waits until the rig is ready, types the order into the barcode box, clicks Lookup and
        ''' pumps for 500 ms so the lookup's effects reach the form before any assertion. It returns
        ''' the same rig, so it can wrap New StationRig(...) in a Using or be called again on a
        ''' running rig.
        ''' </summary>
        Private Shared Function Lookup(Rig As StationRig, Order As String) As StationRig
            Rig.WaitReady()
            Rig.Form.txtBarcode.Text = Order
            Rig.Form.btnLookup.PerformClick()
            StationRig.Pump(500)
            Return Rig
        End Function

        ''' <summary>
        ''' Reads the found column of the first Expected row with this part number; First throws
        ''' when the part is not on the order, which fails the test instead of yielding zero.
        ''' </summary>
        Private Shared Function Found(Rig As StationRig, PartNumber As String) As Integer
            Return CInt(Rig.Rows("Expected").First(Function(R) R("PartNumber").ToString() = PartNumber)("found"))
        End Function

        <Fact>
        Public Sub OrderRead_ExpectedTagsCountOnceAndCompleteTheOrder()
            ' TWO_LINE_ORDER keeps the default data and adds SO-5002, so both orders can be looked
            ' up one after the other on one rig.
            Using Rig As StationRig = Lookup(New StationRig(TWO_LINE_ORDER), "SO-5001")
                Assert.Equal(FrmMain.SysState.SalesOrder, Rig.State())
                ' Rows are one per part number, PN-1001 then PN-1002, even though PN-1002 is
                ' wanted twice; lblExpected shows the total, 1 + 2 = 3.
                Assert.Equal({"PN-1001", "PN-1002"}, Rig.Rows("Expected").Select(Function(R) R("PartNumber").ToString()).ToArray())
                Assert.Equal("3", Rig.Form.lblExpected.Text)
                Assert.Equal("SO-5001", Rig.Form.lblSalesOrder.Text)
                Assert.Equal("Reading...", Rig.Form.lblReaderActivity.Text)

                ' The repeated PN1001 counts once and FOREIGN_TAG not at all, so found is 1.
                Rig.SendTag(PN1001)
                Rig.SendTag(PN1001)
                Rig.SendTag(FOREIGN_TAG)
                Assert.Equal("1", Rig.Form.lblFound.Text)
                Assert.Equal(1, Found(Rig, "PN-1001"))

                Rig.SendTag(PN1002a)
                ' The third distinct expected tag makes found equal expected (3 = 3), which
                ' completes the order: Success, back to Idle, reading stopped.
                Rig.SendTag(PN1002b, 2)
                Assert.Equal("Success", Rig.Form.lblMessage.Text)
                Assert.Equal(2, Found(Rig, "PN-1002"))
                Assert.Equal(FrmMain.SysState.Idle, Rig.State())
                Assert.Equal("Not Reading", Rig.Form.lblReaderActivity.Text)
                ' Three observations, one per distinct expected tag, with the repeat and the
                ' foreign tag adding none; WaitFor polls because the report can arrive after this
                ' point.
                Assert.True(StationRig.WaitFor(Function() Rig.Core.Service.GetObservations().Count = 3))
                Assert.All(Rig.Core.Service.GetObservations(), Sub(O) Assert.Equal("expected", O.Status))
                Assert.Equal("complete", Rig.SalesOrderStatus("SO-5001"))

                ' A part on two lines of an order is expected as often as the lines add up to.
                Lookup(Rig, "SO-5002")
                ' SO-5002's first row is PN-1001 with expected 2, the sum of its two lines (1 +
                ' 1).
                Assert.Equal(2, CInt(Rig.Rows("Expected").First()("expected")))
                ' Fresh serials fill the order: two for PN-1001 and one for PN-1002 give 2 + 1 =
                ' 3.
                Rig.SendTag(StationRig.Tag(100001, 11))
                Rig.SendTag(StationRig.Tag(100002, 12))
                Rig.SendTag(StationRig.Tag(100001, 13))
                Assert.Equal("Success", Rig.Form.lblMessage.Text)
                Assert.Equal("complete", Rig.SalesOrderStatus("SO-5002"))
            End Using
        End Sub

        <Fact>
        Public Sub OrderRead_ReaderGoneAndBack_ReadingResumes()
            ' New StationRig() runs on the default data only.
            Using Rig As StationRig = Lookup(New StationRig(), "SO-5001")
                ' Stopping the reader must turn its status red and restarting it must turn it
                ' green; each wait allows 30 s and shows the label text on failure.
                Rig.Reader.Stop()
                Assert.True(StationRig.WaitFor(Function() Rig.Form.lblReaderStatus.BackColor = Color.Red, 30000), Rig.Form.lblReaderStatus.Text)
                Rig.Reader.Start()
                Assert.True(StationRig.WaitFor(Function() StationRig.IsGreen(Rig.Form.lblReaderStatus), 30000), Rig.Form.lblReaderStatus.Text)
                ' An extra second passes after the status turns green before any tag is sent.
                StationRig.Pump(1000)

                ' The order stays active through the outage: a tag after reconnection still counts
                ' and is reported.
                Rig.SendTag(PN1001)
                Assert.Equal("1", Rig.Form.lblFound.Text)
                Assert.True(StationRig.WaitFor(Function() Rig.Core.Service.GetObservations().Count = 1))
            End Using
        End Sub

        <Fact>
        Public Sub OrderRead_PartNotOnTheOrderAndOneTooMany_ShowUnexpected()
            Using Rig As StationRig = Lookup(New StationRig(), "SO-5001")
                ' PN1003 is not on SO-5001, so the form shows the unexpected message and a visible
                ' count of 1.
                Rig.SendTag(PN1003)
                Assert.Equal("Unexpected tag in field", Rig.Form.lblMessage.Text.Trim())
                Assert.True(Rig.Form.lblUnexpected.Visible)
                Assert.Equal("1", Rig.Form.lblUnexpected.Text)

                ' A tag of another kind in a batch does not stop the tags after it.
                Dim Batch As New List(Of LLRPControl.TagActivity) From {
                    New LLRPControl.TagActivity(RenroVo.Brivevik.TagStructure.Brivevik96.TryConvertTagHexToEPCEncoding("30003074257BF7194E4000001A86"), 1, -55),
                    New LLRPControl.TagActivity(RenroVo.Brivevik.TagStructure.Brivevik96.TryConvertTagHexToEPCEncoding(PN1001), 1, -55)}
                ' Invoking the private handler by reflection, with Nothing as sender, hands both
                ' tags over in one event, which SendTag cannot do; the line depends on the
                ' handler's name and its (sender, list) signature.
                GetType(FrmMain).GetMethod("mRFIDCtrl_TagsObserved", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Rig.Form, {Nothing, Batch})
                StationRig.Pump(2600)
                ' A second PN-1001 is one more than the order's 1, so unexpected becomes 2 (with
                ' PN1003), found for PN-1001 shows 2 (the batch tag plus this one), and the order
                ' stays open since PN-1002 is unread.
                Rig.SendTag(StationRig.Tag(100001, 9))
                Assert.Equal("2", Rig.Form.lblUnexpected.Text)
                Assert.Equal(2, Found(Rig, "PN-1001"))
                Assert.Equal(FrmMain.SysState.SalesOrder, Rig.State())
            End Using
        End Sub

        <Fact>
        Public Sub TagManager_AReadAgainIsAReRead_AlsoAfterTheTagWasPurged()
            ' As FrmMain builds it.
            Dim Manager As New TagManager(0UI, 300000, 150000)
            ' A second AddTag of the same EPC returns ReRead while the tag is still in the table.
            Assert.Equal(TagManager.TagStatus.[New], Manager.AddTag(PN1001))
            Assert.Equal(TagManager.TagStatus.ReRead, Manager.AddTag(PN1001))

            ' Purged from the table after 200 ms (passes every 10 ms), then read twice.
            Dim Purging As New TagManager(0UI, 300000, 40) With {.Remove_TimeOut = 200}
            ' Start is called before adding the tag so purging runs; ShutdownWithWait in Finally
            ' stops it even when an assertion fails.
            Purging.Start()
            Try
                Purging.AddTag(PN1002a)
                ' After the purge the next AddTag is New again, and the one after it is ReRead, so
                ' re-read detection still works for a purged tag.
                Assert.True(StationRig.WaitFor(Function() Not Purging.isTagInList(PN1002a), 5000))
                Assert.Equal(TagManager.TagStatus.[New], Purging.AddTag(PN1002a))
                Assert.Equal(TagManager.TagStatus.ReRead, Purging.AddTag(PN1002a))
            Finally
                Purging.ShutdownWithWait(1000)
            End Try
        End Sub

        <Fact>
        Public Sub Lookup_UnknownEmptyOrCoreDown_DoesNotStartAnOrder()
            ' SO-EMPTY has AssetQTY 0 and no lines.
            Dim Data As String = StationRig.DefaultData().Replace("</CoreData>", "<SalesOrder SalesOrderID='SO-EMPTY' CustomerName='C' AssetQTY='0' Status='Open' /></CoreData>")
            ' An unknown order leaves the form Idle with no rows.
            Using Rig As StationRig = Lookup(New StationRig(Data), "SO-UNKNOWN")
                Assert.Equal(FrmMain.SysState.Idle, Rig.State())
                Assert.Empty(Rig.Rows())
                ' The order request gets past its headers and stops at its hidden date (README).
                Assert.Throws(Of FormatException)(Function() Rig.Form.RequestSalesOrderDataFromRESTServer("SO-UNKNOWN"))

                ' Yes is queued before the lookup, so a dialog it shows is answered without a user
                ' and the form goes on to EmptySalesOrder.
                StationRig.Answer(DialogResult.Yes)
                Lookup(Rig, "SO-EMPTY")
                Assert.Equal(FrmMain.SysState.EmptySalesOrder, Rig.State())
                ' With an empty order, a tag for a part not on any order still adds a row: PN1003
                ' gives exactly one.
                Rig.SendTag(PN1003)
                Assert.Single(Rig.Rows())

                ' Once Core is stopped and its status is red (up to 60 s), Lookup fails at once;
                ' lblMessage is checked straight after the click, with no pumping.
                Rig.Core.Stop()
                Assert.True(StationRig.WaitFor(Function() Rig.Form.lblCoreStatus.BackColor = Color.Red, 60000))
                Rig.Form.txtBarcode.Text = "SO-5001"
                Rig.Form.btnLookup.PerformClick()
                Assert.Equal("Not connected to the server", Rig.Form.lblMessage.Text)
            End Using
        End Sub

        <Fact>
        Public Sub Pallets_NextSnapshotsAndRescanRestoresAndRemovesThePalletsTags()
            Using Rig As StationRig = Lookup(New StationRig(), "SO-5001")
                ' One tag on pallet 1, then Next Pallet, confirmed Yes, moves to pallet 2.
                Rig.SendTag(PN1002a)
                StationRig.Answer(DialogResult.Yes)
                Rig.Form.btnNextPallet.PerformClick()
                Assert.Equal("2", Rig.Form.lblCurrentPallet.Text)

                ' PN1001 is read on pallet 2, bringing found to 2.
                Rig.SendTag(PN1001)
                Assert.Equal("2", Rig.Form.lblFound.Text)
                StationRig.Answer(DialogResult.Yes)
                ' Rescanning pallet 2, confirmed Yes, removes only its tags: found falls back to
                ' 1, and PN1001 leaves the rows, the private mTagMgr table and the PN-1001 counter
                ' in dictPartCounters.
                Rig.Form.btnRescanPallet.PerformClick()
                StationRig.Pump(500)
                Assert.Equal("1", Rig.Form.lblFound.Text)
                Assert.DoesNotContain(Rig.Rows(), Function(R) R("epc").ToString() = PN1001)
                Assert.False(Rig.Field(Of TagManager)("mTagMgr").isTagInList(PN1001))
                Assert.Equal(0, Rig.Field(Of Dictionary(Of String, PartAndCounter))("dictPartCounters")("PN-1001").partCount.FoundCount)

                ' Because PN1001 left the tag table, reading it again counts as a new read, and
                ' found is 2 again.
                Rig.SendTag(PN1001)
                Assert.Equal("2", Rig.Form.lblFound.Text)
            End Using
        End Sub

        <Fact>
        Public Sub ResetAndStop_ClearTheCountsRestartReadingAndReturnToIdle()
            Using Rig As StationRig = Lookup(New StationRig(), "SO-5001")
                ' Reset keeps the order open but clears the unexpected count from PN1003,
                ' PN-1001's found count and the private aTagActivity list.
                Rig.SendTag(PN1003)
                Rig.SendTag(PN1001)
                Rig.Form.btnReset.PerformClick()
                StationRig.Pump(500)
                Assert.Equal(FrmMain.SysState.SalesOrder, Rig.State())
                Assert.False(Rig.Form.lblUnexpected.Visible)
                Assert.Equal(0, Found(Rig, "PN-1001"))
                Assert.Empty(Rig.Field(Of List(Of LLRPControl.TagActivity))("aTagActivity"))

                ' After Reset the same PN1001 counts again, so Reset also forgets which tags were
                ' read.
                Rig.SendTag(PN1001)
                Assert.Equal(1, Found(Rig, "PN-1001"))

                ' Stop Reader leaves the order: state Idle and activity Idle, unlike the Not
                ' Reading shown when an order completes.
                Rig.Form.btnStopReader.PerformClick()
                Assert.Equal(FrmMain.SysState.Idle, Rig.State())
                Assert.Equal("Idle", Rig.Form.lblReaderActivity.Text)
            End Using
        End Sub

        <Fact>
        Public Sub ScannerMode_ListsEveryBrivevikTagAndTurningItOffReturnsToIdle()
            Using Rig As New StationRig()
                Rig.WaitReady()
                ' Switching free scan on is confirmed Yes; the form enters ScannerMode and hides
                ' the barcode box.
                StationRig.Answer(DialogResult.Yes)
                Rig.Form.tsFreeScan.IsOn = True
                StationRig.Pump(500)
                Assert.Equal(FrmMain.SysState.ScannerMode, Rig.State())
                Assert.False(Rig.Form.txtBarcode.Visible)

                ' Scanner mode lists tags under SCANNER MODE in the order they were read, needing
                ' no sales order, and leaves FOREIGN_TAG out.
                Rig.SendTag(PN1003)
                Rig.SendTag(PN1001)
                Rig.SendTag(FOREIGN_TAG)
                Assert.Equal({PN1003, PN1001}, Rig.Rows("SCANNER MODE").Select(Function(R) R("epc").ToString()).ToArray())

                ' Switching free scan off returns to Idle and shows the barcode box again.
                Rig.Form.tsFreeScan.IsOn = False
                StationRig.Pump(500)
                Assert.Equal(FrmMain.SysState.Idle, Rig.State())
                Assert.True(Rig.Form.txtBarcode.Visible)
            End Using
        End Sub

        <Fact>
        Public Sub FlatFile_LoadsTheOrdersLinesOrSaysWhatIsMissing()
            ' A new folder under the temp path for each run, so no file from another run is found.
            Dim Folder As String = Path.Combine(Path.GetTempPath(), "FlatFile." & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(Folder)
            ' The file name carries today's date as yyyy-MM-dd; the form must look for this same
            ' name.
            Dim FileName As String = "Export " & DateTime.Now.ToString("yyyy-MM-dd") & ".csv"
            ' These settings are global, so Finally turns them off and deletes the folder for
            ' later tests.
            App.Configuration.EnableFlatFileReading = True
            App.Configuration.FlatFileFilepath = Folder
            Try
                Using Rig As New StationRig()
                    Rig.WaitReady()
                    Dim Message As String = Nothing
                    ' With no file yet, the click shows a message box; the callback captures its
                    ' text, which must name the expected file.
                    StationRig.Answer(DialogResult.OK, Sub(Dialog) Message = StationRig.DialogText(Dialog))
                    Rig.ClickFlatFile()
                    Assert.Contains(FileName, Message)

                    ' Two orders, each an SO: line followed by part, quantity lines, with and
                    ' without a space after the comma.
                    File.WriteAllLines(Path.Combine(Folder, FileName), {"SO: FF-1", "PN-1001, 2", "SO: FF-2", "PN-1003,1"})
                    ' The input dialog gets FF-1 before OK; only FF-1's single line loads, PN-1001
                    ' expected 2.
                    StationRig.Answer(DialogResult.OK, Sub(Dialog) CType(Dialog, FrmTextInput).txtSalesOrder.Text = "FF-1")
                    Rig.ClickFlatFile()
                    StationRig.Pump(500)
                    Assert.Equal(FrmMain.SysState.FlatFile, Rig.State())
                    Assert.Equal("FF-1", Rig.Form.lblSalesOrder.Text)
                    Assert.Equal(2, CInt(Rig.Rows("Expected").Single()("expected")))

                    ' For FF-9, which the file lacks, the callback fills the dialog and then
                    ' queues the next answer, so the message box that follows is captured too.
                    StationRig.Answer(DialogResult.OK,
                        Sub(Dialog)
                            CType(Dialog, FrmTextInput).txtSalesOrder.Text = "FF-9"
                            StationRig.Answer(DialogResult.OK, Sub(Box) Message = StationRig.DialogText(Box))
                        End Sub)
                    Rig.ClickFlatFile()
                    Assert.Contains("No part inventory data found", Message)
                End Using
            Finally
                App.Configuration.EnableFlatFileReading = False
                App.Configuration.FlatFileFilepath = ""
                Directory.Delete(Folder, True)
            End Try
        End Sub

    End Class

End Namespace
