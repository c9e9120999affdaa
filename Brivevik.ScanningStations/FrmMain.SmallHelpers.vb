''' <summary>
''' Small helpers of FrmMain: form set-up, clearing the order, tag and part lists, the scan button and the counters.
''' </summary>
Partial Public Class FrmMain

    ''' <summary>Shows the station name from the settings.</summary>
    Private Sub SetFormState()
        RestoreWindowState()
        lblStationName.Visible = True
    End Sub

    ''' <summary>Starts the barcode scanner and the repeater and shows the scanner's status.</summary>
    Private Sub SetupGlobalForm()
        SetupBarcodeScanner()
        InitializeBarcodeRepeater()
        UpdateBarcodeStatusLabel()
    End Sub

    ''' <summary>Drops the repeater, so the one started after the options dialog uses the saved port.</summary>
    Private Sub ApplyOptions()
        DisposeBarcodeRepeater()
    End Sub

    ''' <summary>Forgets the current order: its lines, its part counters and its grid rows.</summary>
    Private Sub ClearOrder()
        lstSalesOrderDetls = Nothing
        dictPartCounters.Clear()
        lblSalesOrder.Text = "-"
        ClearTagList()
    End Sub

    Private Sub ClearTagList()
        dtaTagList.Clear()
        gcTagList.RefreshDataSource()
    End Sub

    ''' <summary>The expected parts start again at nothing found, and their grid rows are rebuilt.</summary>
    Private Sub ClearExpectedParts()
        For Each Counter As PartAndCounter In dictPartCounters.Values
            Counter.partCount.FoundCount = 0
        Next
        BuildMasterPartsListView()
    End Sub

    ''' <summary>False stops the tag reading that the reader buttons started; True starts it.</summary>
    Private Sub ConnectBarcodeReader(Connect As Boolean)
        If Connect Then EnableRFIDReading() Else EnableAndStartNewScan()
    End Sub

    ''' <summary>False leaves the current order for the idle screen.</summary>
    Private Sub DisplayMainForm(Show As Boolean)
        If Not Show Then EnableAndStartNewScan()
    End Sub

    Private Sub FinishStartupSetScanButtonState(Enabled As Boolean)
        btnReset.Enabled = Enabled
    End Sub

    Private Sub RefreshGridView()
        gcTagList.RefreshDataSource()
    End Sub

    ''' <summary>Hiding the add-item-reference step stops reading, so no further tag is taken for the part.</summary>
    Private Sub ShowAddItemRefPanel(Show As Boolean)
        If Not Show AndAlso mRFIDCtrl IsNot Nothing Then mRFIDCtrl.DisableRead()
    End Sub

    Private Sub TakeWriteMode(Enable As Boolean)
        WriterMode = Enable
    End Sub

    Private Sub UpdateCounters()
        lblFound.Text = numTagsRead.ToString()
        lblExpected.Text = numTagsExpected.ToString()
    End Sub

End Class
