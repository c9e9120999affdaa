' Partial form logic that drives the station's screen through a state machine and feeds scanned
' barcodes into the lookup flow. ChangeState runs ExitState on the current state, records it in
' lastSysState, switches mSysState and then runs EnterState, which shows or hides labels, resets
' counters and starts RFID reading to suit the new state. Entering Idle depends on lastSysState,
' so the order of steps in ChangeState matters. UpdateConnectionStatus refreshes the reader and
' Core status labels. Scanner events reach ProcessBarcode on the UI thread through cbBarcodeRead,
' and the mBarcodeProcessingState flag blocks further scans while it is set.
Imports System.Threading
Imports System.Windows
Imports RenroVo.Brivevik.TagStructure
Imports RenleTro
Imports RenleTro.Logger
Imports RenleTro.Brivevik
Imports RenleTro.Brivevik.Core
Imports RenleTro.RFID.EPCglobal
Imports RenleTro.Zebra.BarcodeEngine

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    '--------------------------------------------------------------------------------
    '--- Old definitions
    '--------------------------------------------------------------------------------

    '--- Core definitions
    Private mCoreCtrl As CoreClientControl

    '--- Barcode scanner
    Private mScanner As Scanner

    '--- Serial port for the flatfile
    Private mSerialPort As RenleTro.Communications.SerialConnection

    '--- Datatable for the tag list
    Private mTagListDT As DataTable

    '--- The counters

    '--- List of SalesOrderDetls returned by a CDS
    Private mSalesOrderDetls As List(Of SalesOrderDetl)

    '--- Flags for the various state machine triggers
    Private mUseScanningBox As Boolean
    ''' <summary>
    ''' A one-shot flag: the next entry into Idle clears it and returns before any per-state UI
    ''' reset.
    ''' </summary>
    Private requires_reset_event As Boolean
    ''' <summary>
    ''' While True, ProcessBarcode ignores every incoming barcode. It is set together with starting
    ''' tmrBarcodeDebounce.
    ''' </summary>
    Private mBarcodeProcessingState As Boolean

    '--- The various states used in the application
    Private mSysState As SysState
    ''' <summary>
    ''' The state that was active before the latest ChangeState. Only the Idle entry branch reads
    ''' it, to pick which screen reset to apply.
    ''' </summary>
    Private lastSysState As SysState

    Private mPartCounter As Dictionary(Of String, PartAndCounter)
    Private mPartCounters As List(Of PartAndCounter)

    '-- For the barcode match on the UI replacement for a keyboard
    Dim frmBarcodes As FrmTextInput

    ''' <summary>
    ''' This and oldSalesOrderNumber are set to 0 when EmptySalesOrder or RFIDReaderFault is
    ''' entered.
    ''' </summary>
    Private oldPalletSerial As Integer
    Private oldSalesOrderNumber As Integer

    '===[ State Machine ]=============================================================================================================

    '----[ EnterState ]-----------------------------------------------------------------------------------------------------------------

    Private Sub EnterState()

        ' Any exception from a UI update is caught and logged, so ChangeState has already
        ' committed mSysState even if the new state's entry work did not finish.
        Try
            Select Case mSysState

                Case SysState.Startup
                    AppLogger.LogMsg(LogLevel.Debug, "Entering state: {0}", "Startup")

                Case SysState.Idle
                    AppLogger.LogMsg(LogLevel.Debug, "Entering state: {0}", "Idle")

                    ' The Return inside the Try skips the "State entry complete" log at the end,
                    ' and lastSysState is not used for this entry.
                    If requires_reset_event Then
                        requires_reset_event = False
                        Return
                    End If

                    ' Coming back from ScannerMode puts back the pallet and sales-order labels
                    ' hidden on ScannerMode entry. Input is re-enabled only while the client is
                    ' connected, because ScannerMode entry disabled it.
                    If lastSysState = SysState.ScannerMode Then
                        If mClient.IsConnected Then
                            EnableDisableInput(True)
                        End If
                        lblCurrentPalletHeader.Visible = True
                        lblCurrentPallet.Visible = True
                        lblSalesOrderHeader.Visible = True
                        lblSalesOrder.Visible = True
                        lblFound.Text = "0"
                        numTagsExpected = 0
                        numCorrectTagsFound = 0
                        lblReaderActivity.Visible = True
                        lblReaderActivity.BackColor = Color.Yellow
                        lblReaderActivity.Text = "Idle"
                        ' Places the reset button 126 pixels to the left of the reader activity
                        ' label, on the same row.
                        btnReset.Location = New Point(lblReaderActivity.Location.X - 126, lblReaderActivity.Location.Y)
                        btnStopReader.Visible = False
                        lblExpected.Visible = True
                        lblTagsExpected.Visible = True
                        tsFreeScan.IsOn = False
                        ShowMessage("Scanner mode ended", Color.Black, 5)

                    ElseIf lastSysState = SysState.EmptySalesOrder Then
                        lblExpected.Visible = False
                        lblTagsExpected.Visible = False
                        lblUnexpected.Visible = False
                        lblUnexpectedHeader.Visible = False

                    ElseIf lastSysState = SysState.SalesOrder Then

                    ElseIf lastSysState = SysState.NewPart Then
                        ' Full reset after a NewPart run: the expected and unexpected counts are
                        ' zeroed and hidden, the sales-order detail list is dropped, the tag list
                        ' is cleared and free scan is switched off.
                        btnReset.Visible = True
                        lblExpected.Visible = False
                        lblTagsExpected.Visible = False
                        numTagsExpected = 0
                        lblExpected.Text = "0"
                        lblSalesOrder.Text = "-"
                        lblCurrentPallet.Text = "-"
                        btnNextPallet.Visible = False
                        btnRescanPallet.Visible = False
                        lstSalesOrderDetls = Nothing
                        lblUnexpected.Text = "0"
                        lblUnexpected.Visible = False
                        lblUnexpectedHeader.Visible = False
                        EnableDisableInput(True)
                        lblCurrentPalletHeader.Visible = False
                        lblCurrentPallet.Visible = False
                        lblSalesOrderHeader.Visible = False
                        lblSalesOrder.Visible = False
                        ClearTagList()
                        tsFreeScan.IsOn = False
                        tsFreeScan.Visible = True
                        lblFreeScan.Visible = True
                        lblReaderActivity.Visible = True
                        lblReaderActivity.Text = "Idle"
                        lblReaderActivity.BackColor = Color.Yellow
                        lblReadStatusHeader.Visible = True

                    Else
                        lblMessage.Text = ""
                        btnReset.Visible = True
                        lblExpected.Visible = False
                        lblTagsExpected.Visible = False
                        numTagsExpected = 0
                        lblExpected.Text = "0"
                        lblSalesOrder.Text = "-"
                        lblCurrentPallet.Text = "-"
                        btnNextPallet.Visible = False
                        btnRescanPallet.Visible = False
                        lstSalesOrderDetls = Nothing
                        lblUnexpected.Text = "0"
                        lblUnexpected.Visible = False
                        lblUnexpectedHeader.Visible = False
                        EnableDisableInput(True)
                        lblCurrentPalletHeader.Visible = False
                        lblCurrentPallet.Visible = False
                        lblSalesOrderHeader.Visible = False
                        lblSalesOrder.Visible = False
                        ClearTagList()
                        tsFreeScan.IsOn = False
                        tsFreeScan.Visible = True
                        lblFreeScan.Visible = True
                        lblReaderActivity.Visible = True
                        lblReaderActivity.Text = "Idle"
                        lblReaderActivity.BackColor = Color.Yellow
                        lblReadStatusHeader.Visible = True
                    End If

                ' Hides all sales-order and pallet labels and zeroes the found count. RFID reading
                ' starts here without the connection check that EmptySalesOrder makes.
                Case SysState.NewPart
                    AppLogger.LogMsg(LogLevel.Debug, "Entering state: {0}", "NewPart")
                    lblUnexpected.Text = "0"
                    lblUnexpected.Visible = False
                    lblUnexpectedHeader.Visible = False
                    lblExpected.Visible = False
                    lblTagsExpected.Visible = False
                    lblSalesOrderHeader.Visible = False
                    lblSalesOrder.Visible = False
                    lblCurrentPallet.Visible = False
                    lblCurrentPalletHeader.Visible = False
                    lblFound.Text = "0"
                    EnableRFIDReading()

                ' Resets every count and part counter for a sales order with no details. The order
                ' number logged is taken from txtBarcode, so that text must still hold the scanned
                ' value when this state is entered.
                Case SysState.EmptySalesOrder
                    AppLogger.LogMsg(LogLevel.Debug, "Entering state: {0}", "EmptySalesOrder")
                    AppLogger.LogMsg(LogLevel.Debug, "Sales order " & txtBarcode.Text & " has no details")
                    dtaTagList.Clear()
                    gcTagList.RefreshDataSource()
                    lblUnexpected.Text = "0"
                    lblUnexpected.Visible = False
                    lblUnexpectedHeader.Visible = False
                    oldSalesOrderNumber = 0
                    oldPalletSerial = 0
                    ' The list is replaced with a new one instead of being cleared.
                    listPartCounters = New List(Of PartAndCounter)()
                    numTagsExpected = 0
                    lblExpected.Text = "0"
                    numTagsRead = 0
                    lblFound.Text = "0"
                    numCorrectTagsFound = 0
                    lblSalesOrder.Text = "-"
                    lblCurrentPalletHeader.Visible = True
                    lblCurrentPallet.Visible = True
                    lblSalesOrder.Visible = True
                    lblSalesOrderHeader.Visible = True
                    dictPartCounters.Clear()
                    lblExpected.Visible = False
                    lblTagsExpected.Visible = False
                    ActivityLogger.Log("Empty sales order scanned")
                    ShowMessage("Sales order has no items", Color.Black, 15)
                    ' Called after all counters have been zeroed, so the display shows the reset
                    ' values.
                    UpdateCounters()
                    AppLogger.LogMsg(LogLevel.Debug, "Starting reader for empty sales order")
                    ' The reader is started only when mRFIDCtrl_isConnected is set. Otherwise the
                    ' state is entered with reading off.
                    If mRFIDCtrl_isConnected Then
                        EnableRFIDReading()
                    End If

                ' FlatFile and SalesOrder only make the pallet, sales-order and expected-count
                ' labels visible. They neither reset counters nor start reading.
                Case SysState.FlatFile
                    AppLogger.LogMsg(LogLevel.Debug, "Entering state: {0}", "FlatFile")
                    lblCurrentPalletHeader.Visible = True
                    lblCurrentPallet.Visible = True
                    lblSalesOrder.Visible = True
                    lblSalesOrderHeader.Visible = True
                    lblExpected.Visible = True
                    lblTagsExpected.Visible = True

                Case SysState.SalesOrder
                    AppLogger.LogMsg(LogLevel.Debug, "Entering state: {0}", "SalesOrder")
                    lblCurrentPalletHeader.Visible = True
                    lblCurrentPallet.Visible = True
                    lblSalesOrder.Visible = True
                    lblSalesOrderHeader.Visible = True
                    lblExpected.Visible = True
                    lblTagsExpected.Visible = True

                ' Free-scan mode. Barcode and lookup input is disabled here and only re-enabled
                ' when Idle is entered after ScannerMode. The message stays up with a far longer
                ' duration argument than the other messages.
                Case SysState.ScannerMode
                    AppLogger.LogMsg(LogLevel.Debug, "Entering state: {0}", "ScannerMode")
                    AppLogger.LogMsg(LogLevel.Debug, "Scanner mode enabled")
                    ActivityLogger.Log("Scanner mode started")
                    btnReset.Visible = True
                    lblExpected.Visible = False
                    lblTagsExpected.Visible = False
                    numCorrectTagsFound = 0
                    numTagsExpected = 0
                    lblExpected.Text = "0"
                    lblSalesOrder.Text = "-"
                    lblCurrentPallet.Text = "-"
                    btnNextPallet.Visible = False
                    btnRescanPallet.Visible = False
                    lstSalesOrderDetls = Nothing
                    lblReaderActivity.Visible = True
                    lblReadStatusHeader.Visible = True
                    lblUnexpected.Text = "0"
                    lblUnexpected.Visible = False
                    lblUnexpectedHeader.Visible = False
                    EnableDisableInput(False)
                    lblCurrentPalletHeader.Visible = False
                    lblCurrentPallet.Visible = False
                    lblSalesOrderHeader.Visible = False
                    lblSalesOrder.Visible = False
                    ClearTagList()
                    ShowMessage("Scanner mode", Color.Black, 86400)
                    EnableRFIDReading()

                ' Hides nearly every operating control, including the barcode box, lookup and
                ' reset buttons, so the operator can't go on while the reader is faulted. Unlike
                ' the other cases, this one writes no entry log.
                Case SysState.RFIDReaderFault
                    lblUnexpected.Text = "0"
                    lblUnexpectedHeader.Visible = False
                    lblUnexpected.Visible = False
                    lblTagsExpected.Visible = False
                    lblExpected.Text = "0"
                    lblExpected.Visible = False
                    lblFound.Text = "0"
                    oldSalesOrderNumber = 0
                    oldPalletSerial = 0
                    lblCurrentPallet.Visible = False
                    lblCurrentPalletHeader.Visible = False
                    lblCurrentPallet.Text = "-"
                    lblSalesOrder.Visible = False
                    lblSalesOrderHeader.Visible = False
                    lblSalesOrder.Text = "-"
                    btnFlatFile.Visible = False
                    lblFreeScan.Visible = False
                    tsFreeScan.Visible = False
                    lblReaderActivity.Visible = False
                    lblReadStatusHeader.Visible = False
                    btnReset.Visible = False
                    btnStopReader.Visible = False
                    btnRescanPallet.Visible = False
                    btnNextPallet.Visible = False
                    oskbBarcode.Visible = False
                    lblBarcode.Visible = False
                    btnLookup.Visible = False
                    txtBarcode.Visible = False

                Case SysState.Fault
                    AppLogger.LogMsg(LogLevel.Debug, "Entering state: {0}", "Fault")

            End Select

            ' Reached after every case except the early return in Idle.
            AppLogger.LogMsg(LogLevel.Debug, "State entry complete")

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ErrorLevel, "Error entering state: {0}", ex)
        End Try

    End Sub

    '----[ ExitState ]------------------------------------------------------------------------------------------------------------------

    Private Sub ExitState()

        Try
            AppLogger.LogMsg(LogLevel.Debug, "Leaving state {0}", mSysState.ToString())

            ' SalesOrder and RFIDReaderFault have no case here, so leaving them writes only the
            ' generic "Leaving" and "complete" lines.
            Select Case mSysState
                Case SysState.Startup
                    AppLogger.LogMsg(LogLevel.Debug, "Exit state: {0}", "Startup")
                Case SysState.Idle
                    AppLogger.LogMsg(LogLevel.Debug, "Exit state: {0}", "Idle")
                Case SysState.NewPart
                    AppLogger.LogMsg(LogLevel.Debug, "Exit state: {0}", "NewPart")
                Case SysState.EmptySalesOrder
                    AppLogger.LogMsg(LogLevel.Debug, "Exit state: {0}", "EmptySalesOrder")
                Case SysState.FlatFile
                    AppLogger.LogMsg(LogLevel.Debug, "Exit state: {0}", "FlatFile")
                Case SysState.ScannerMode
                    AppLogger.LogMsg(LogLevel.Debug, "Exit state: {0}", "ScannerMode")
                Case SysState.Fault
                    AppLogger.LogMsg(LogLevel.Debug, "Exit state: {0}", "Fault")
            End Select

            AppLogger.LogMsg(LogLevel.Debug, "State exit complete")

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ErrorLevel, "Error leaving state: {0}", ex)
        End Try

    End Sub

    '----[ ChangeState ]----------------------------------------------------------------------------------------------------------------

    Private Sub ChangeState(ByVal newState As SysState)

        ' The order is needed: ExitState must still see the old mSysState, and lastSysState must
        ' be captured before the overwrite so EnterState's Idle branch knows where it came from.
        Try
            AppLogger.LogMsg(LogLevel.Debug, "Changing state to {0}", newState.ToString())
            ExitState()
            lastSysState = mSysState
            mSysState = newState
            EnterState()
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ErrorLevel, "Error changing state: {0}", ex)
        End Try

    End Sub

    '----[ UpdateConnectionStatus ]-----------------------------------------------------------------------------------------------------

    Private Function UpdateConnectionStatus() As Boolean

        ' The reader is shown as Connected only when mRFIDCtrl exists and reports IsConnected.
        ' Otherwise it is shown as Disconnected and reader controls are disabled.
        Try
            If mRFIDCtrl IsNot Nothing AndAlso mRFIDCtrl.IsConnected Then
                ' The label's Tag holds a format string, and "Connected" or "Disconnected" fills
                ' its {0}. For example, a Tag of "Reader: {0}" gives "Reader: Connected".
                lblReaderStatus.Text = String.Format(lblReaderStatus.Tag.ToString(), "Connected")
                lblReaderStatus.BackColor = Color.LimeGreen
                lblReaderStatus.ForeColor = Color.Black
                EnableDisableReader(True)
            Else
                lblReaderStatus.Text = String.Format(lblReaderStatus.Tag.ToString(), "Disconnected")
                lblReaderStatus.BackColor = Color.Red
                lblReaderStatus.ForeColor = Color.White
                EnableDisableReader(False)
            End If

            If mClient IsNot Nothing AndAlso mCoreConnected Then
                lblCoreStatus.Text = String.Format(lblCoreStatus.Tag.ToString(), "Connected")
                lblCoreStatus.BackColor = Color.LimeGreen
                lblCoreStatus.ForeColor = Color.Black
            Else
                lblCoreStatus.Text = String.Format(lblCoreStatus.Tag.ToString(), "Disconnected")
                lblCoreStatus.BackColor = Color.Red
                lblCoreStatus.ForeColor = Color.White
                ' While Core is down but the reader is up, each refresh starts the Core client
                ' again with the reader's activation key. Repeated calls repeat the attempt.
                If mRFIDCtrl IsNot Nothing AndAlso mRFIDCtrl.IsConnected Then
                    StartRFIDCoreClient(mRFIDCtrl.ActivationKey)
                End If
            End If

            ' The function returns False on both the normal and the exception path, since a
            ' Boolean Function's unset result is False.
            UpdateConnectionStatus = False

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ErrorLevel, "Error updating connection status: {0}", ex)
        End Try

    End Function

    '===[ Barcode Scanner ]===========================================================================================================

    Private Sub ProcessBarcode(ByVal barcodeData As String)

        Try
            ' Debounce guard: scans that arrive while the flag is set are dropped entirely, so
            ' they are neither echoed nor looked up.
            If Not mBarcodeProcessingState Then

                ' Echoes the raw barcode followed by CR LF to the repeater before any local
                ' handling.
                If BarcodeRepeaterConnected Then
                    mBarcodeRepeater.Send($"{barcodeData}{vbCrLf}")
                End If

                ' mUseScanningBox picks the target: the main barcode box and its lookup button, or
                ' the text input form's sales-order field and its OK button. The click is
                ' performed only while Core is connected. Otherwise the text is just filled in.
                If Not mUseScanningBox Then
                    '--- PERFORM A LOOKUP
                    txtBarcode.Text = barcodeData
                    If mCoreConnected Then btnLookup.PerformClick()
                Else
                    fmTextInputForm.txtSalesOrder.Text = barcodeData
                    If mCoreConnected Then fmTextInputForm.btnOK.PerformClick()
                End If

                '--- Prevent any more reads for a short period
                mBarcodeProcessingState = True
                ' Reached even when no lookup was clicked, so scans are also blocked after a scan
                ' that arrived while Core was disconnected.
                tmrBarcodeDebounce.Enabled = True
                tmrBarcodeDebounce.Start()
            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ErrorLevel, "{0}", ex)
        End Try

    End Sub

    '----[ SetupBarcodeScanner ]--------------------------------------------------------------------------------------------------------

    Private Sub SetupBarcodeScanner()

        Try

            ' The event handlers are attached before scanners are enumerated, so connection
            ' changes and reads raised afterwards are handled.
            mBarcodeEngine = New BarcodeEngine()

            '--- Open the Barcode Engine Libraries
            mBarcodeEngine.Open()

            '--- The scan and events to a handler
            AddHandler mBarcodeEngine.ScannerConnectionChange, AddressOf ScannerConnectionChanged

            AddHandler mBarcodeEngine.BarcodeRead, AddressOf cbBarcodeRead

            ' With zero scanners connected, nothing is configured and the barcode status label is
            ' not updated here.
            If mBarcodeEngine.NumberOfConnectedScanners > 0 Then

                ' Each connected scanner is switched to USB keyboard-wedge mode and enabled.
                ' mBarcodeScanner ends up holding the last scanner in the enumeration.
                For Each scannerFound As Scanner In mBarcodeEngine.ConnectedScanners

                    mBarcodeScanner = scannerFound

                    '--- Set it to keyboard wedge mode
                    mBarcodeEngine.ChangeScannerHostMode(mBarcodeScanner.ScannerId, USBHostMode.HostUsbKeyboardWedge, True, True)

                    '--- Enable scanning on that scanner
                    mBarcodeEngine.ScanEnable(mBarcodeScanner.ScannerId)

                Next

                '--- Set the correct information on the control panel...
                UpdateBarcodeStatusLabel()

            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ErrorLevel, "{0}", ex)
        End Try

    End Sub

    '----[ HandleBarcodeRead ]----------------------------------------------------------------------------------------------------------

    Private Sub cbBarcodeRead(ByVal scanner As Scanner, ByVal scandata As BarcodeScanData)

        Try
            ' The engine may raise BarcodeRead off the UI thread. BeginInvoke queues this same
            ' method on the UI thread without waiting, so ProcessBarcode only ever touches the
            ' controls from the UI thread.
            If Me.InvokeRequired Then
                Me.BeginInvoke(New BarcodeEngine.BarcodeReadDelegate(AddressOf cbBarcodeRead), scanner, scandata)
            Else
                ProcessBarcode(scandata.BarcodeData())
            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ErrorLevel, "{0}", ex)
        End Try

    End Sub

End Class
