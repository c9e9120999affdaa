Imports RenleTro
Imports RenleTro.Extensions
Imports RenleTro.Utilities
Imports RenleTro.Warehouse
Imports RenleTro.RFID.EPCglobal
Imports RenleTro.BrivevikHandheldApp
Imports RenleTro.RFID.ThingMagic.LLRP
Imports System.Threading
Imports Westwind.Utilities
Imports RenroVo.Brivevik
Imports RenleTro.Logger
Imports DevExpress.XtraGrid.Views.Grid

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

#Region " Class Variables "
    '=========================================================================
    ' Variable to hold a reference to LLRP Control
    '=========================================================================

    '=========================================================================
    ' Holds whether or not the connection to core has been made
    '=========================================================================

    '=========================================================================
    ' Holds the reference to the Tag Manager class we will be using
    '=========================================================================

    '=========================================================================
    ' Holds a reference to the datatable we will be using
    '=========================================================================
    Private tagBindingData As DataTable

    '=========================================================================
    ' Holds a reference to the list of tags we need to check against the tag
    ' manager
    '=========================================================================
    Private TagList As List(Of LLRPControl.TagActivity)

    '=========================================================================
    ' Holds the following counters:
    '  - Number of read tags
    '  - Number of correct pallet tags
    '=========================================================================

    '=========================================================================
    ' Holds which pallet we're scanning
    '=========================================================================
    Private numCurrentPallet As Integer

    '=========================================================================
    ' Holds our current state
    '=========================================================================
    Private isReading As Boolean
    ''' <summary>
    ''' Set to True when a new scan is started.
    ''' </summary>
    Private isReadingRequested As Boolean
    Private isNewTagDetected As Boolean
    Private systemState As SysState
    ''' <summary>
    ''' Replaced with a new empty dictionary when a lost connection resets the scan.
    ''' </summary>
    Private oPartAndCounters As Dictionary(Of String, PartAndCounter)
#End Region

#Region " Controls "
#End Region

#Region " RFID Reading Functions "
    ''' <summary>
    ''' Starts a scan only when the reader is connected. The flags above are set first, so isReading
    ''' is True even when the reader is not connected.
    ''' </summary>
    Private Sub EnableRFIDReading()
        Try
            isNewTagDetected = False
            isReading = True
            If mRFIDCtrl IsNot Nothing AndAlso mRFIDCtrl.IsConnected Then
                ' The device status check is paused while reading. EnableAndStartNewScan turns it
                ' back on when the scan is reset.
                tmrDeviceStatusCheck.Stop()
                tmrDeviceStatusCheck.Enabled = False
                RFIDCtrlState = LLRPControl.CtrlState.Running

                ActivityLogger.Log("RFID started reading")

                '=====================================================================
                ' Clear any old tags
                '=====================================================================
                ClearRFIDScannerLists()

                '=====================================================================
                ' Set our scanned pallets back to 1
                '=====================================================================
                If mSysState <> SysState.ScannerMode And mSysState <> SysState.NewPart Then
                    ThePallet = 1
                    lblCurrentPallet.Text = "Bin #1"

                    '=====================================================================
                    ' Display the next/rescan buttons
                    '=====================================================================
                    btnNextPallet.Visible = True
                    btnRescanPallet.Visible = True
                End If

                '=====================================================================
                ' Reset the unexpected label
                '=====================================================================
                lblUnexpected.Text = "None"

                '=====================================================================
                ' Hide the unexpected label visibility
                '=====================================================================
                lblUnexpectedHeader.Visible = False
                lblUnexpected.Visible = False

                '=====================================================================
                ' Start our timer to toggle the reader status so we know its reading
                '=====================================================================
                tmrReaderFlash.Enabled = True
                tmrReaderFlash.Start()
                lblReaderActivity.BackColor = Color.LimeGreen
                lblReaderActivity.Text = "Reading..."

                '=====================================================================
                ' Show the stop button only
                '=====================================================================
                btnReset.Location = New Point(btnStopReader.Location.X - 120, btnStopReader.Location.Y)
                btnStopReader.Visible = True
                btnReset.Visible = True

                '=====================================================================
                ' Finally, enable reading
                '=====================================================================
                mRFIDCtrl.EnableRead()

                AppLogger.LogMsg(LogLevel.Info, "Enabling reader read")
            End If
        Catch ex As Exception
            ' Errors are only logged. The caller is not told that reading failed to start.
            AppLogger.LogMsg(LogLevel.Error, "EnableRFIDReading(): Unable to enable the RFID reader [{0}]", ex)
        End Try
    End Sub

    Private Sub EnableDisableInput(ByVal enable As Boolean)
        Try
            oskbBarcode.Visible = enable
            txtBarcode.Visible = enable
            lblBarcode.Visible = enable
            btnLookup.Visible = enable
            ' When flat file reading is off in the configuration, this button's visibility is left
            ' as it is.
            If App.Configuration.EnableFlatFileReading Then
                btnFlatFile.Visible = enable
            End If
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "Unable to enable or disable input labels [{0}]", ex)
        End Try
    End Sub

    Private Sub EnableDisableReader(ByVal enable As Boolean)
        Try
            ' The label colours act as the connection state here, and mCoreConnected must also be
            ' set. When enable is False and both labels are green, nothing happens.
            If enable = True And lblReaderStatus.BackColor = Color.LimeGreen AndAlso mCoreConnected Then
                '=====================================================================
                ' Enable the flag to allow free scanning on a regular screen
                '=====================================================================
                lblFreeScan.Visible = True
                tsFreeScan.Visible = True
                '=====================================================================
                ' Force the reader_reading to be turned off if this is being called
                ' from a location where it was active
                '=====================================================================
                If Not isReading Then
                    tmrReaderFlash.Stop()
                    lblReaderActivity.BackColor = Color.Yellow
                    lblReaderActivity.Text = "Not Reading"
                End If

                '=====================================================================
                ' Check to see if we're in any free scan mode
                '=====================================================================
                If mSysState <> SysState.ScannerMode Then
                    ' The free scan toggle is forced off in every state but scanner mode.
                    tsFreeScan.IsOn = False
                End If

                '=====================================================================
                ' Only enable the input if we're connected to the core
                '=====================================================================
                If lblCoreStatus.BackColor = Color.LimeGreen And mSysState <> SysState.ScannerMode Then
                    EnableDisableInput(True)
                End If

                '=====================================================================
                ' Finally, start scanning, if we're not in freescan
                '=====================================================================
                If mSysState = SysState.NewPart Then
                    EnableRFIDReading()
                    ShowMessage("Scan your tag to update it to the current part", Color.Black, 86400)
                End If
            ElseIf (lblReaderStatus.BackColor = Color.Red Or lblCoreStatus.BackColor = Color.Red) AndAlso isReading = False Then
                ClearRFIDScannerLists()
                If lblReaderStatus.BackColor = Color.Red Then
                    'this should only show once, all prior will indicate the same issue as this is an abort scan due to a reader issue
                    ShowMessage("Reader was disconnected, bins have reset.", Color.Red, 7)
                End If
                If lblCoreStatus.BackColor = Color.Red Then
                    'this should only show once, all prior will indicate the same issue as this is an abort scan due to a core disconnect
                    ShowMessage("Access to the warehouse has been lost, bins have reset.", Color.Red, 7)
                End If
                ' The part counters are replaced with a new empty dictionary, so no counts carry
                ' over into the fault screen.
                dictPartCounters = New Dictionary(Of String, PartAndCounter)
                Call ChangeState(SysState.RFIDReaderFault)
            ElseIf lblReaderStatus.BackColor = Color.Red Then
                'Somehow reader disconnected, not managed as above
                ShowMessage("Reader was disconnected, bins have reset.", Color.Red, 7)
            ElseIf lblCoreStatus.BackColor = Color.Red Then
                'Somehow system lost access to core
                ShowMessage("Access to the warehouse has been lost, bins have reset.", Color.Red, 7)
            End If
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "Unable to enable or disable the update reader labels [{0}]", ex)
        End Try

    End Sub
    ''' <summary>
    ''' Returns the station to a stopped state. When bypass is True, the current screen is kept and
    ''' not replaced by the idle screen. Flat file mode uses this.
    ''' </summary>
    Private Sub EnableAndStartNewScan(Optional ByVal bypass As Boolean = False)
        Try
            ' The flags, the process timer and TagList are reset even when the reader is not
            ' connected. The rest of the reset needs a connected reader.
            isReading = False
            tmrProcessTags.Enabled = False
            aTagActivity.Clear()

            '=====================================================================
            ' Disable the input and change the label
            '=====================================================================

            If bypass = False Then
                Call ChangeState(SysState.Idle)
            End If

            If mRFIDCtrl IsNot Nothing AndAlso mRFIDCtrl.IsConnected Then
                tmrDeviceStatusCheck.Enabled = True
                tmrDeviceStatusCheck.Start()

                '=====================================================================
                ' Reset the bins counters
                '=====================================================================
                If mSysState <> SysState.ScannerMode Then
                    numCorrectTagsFound = 0
                    numTagsRead = 0

                    '=====================================================================
                    ' Reset unexpected tags
                    '=====================================================================
                    lblUnexpected.Visible = False
                    lblUnexpectedHeader.Visible = False

                    '=====================================================================
                    ' Stop the timer
                    '=====================================================================
                    tmrReaderFlash.Enabled = False
                    tmrReaderFlash.Stop()
                    lblReaderActivity.BackColor = Color.Yellow
                    lblReaderActivity.Text = "Not Reading"

                    '=====================================================================
                    ' Hide the stop button and show the reset button in its place
                    '=====================================================================
                    btnReset.Location = New Point(lblReaderActivity.Location.X - 126, lblReaderActivity.Location.Y)
                    '=====================================================================
                    ' Hide the input
                    '=====================================================================
                    btnStopReader.Visible = False
                    btnNextPallet.Visible = False
                    btnRescanPallet.Visible = False
                End If
                AppLogger.LogMsg(LogLevel.Info, "EnableAndStartNewScan(): Clearing TagManager")

                If bypass = False Then
                    ActivityLogger.Log("Manually reset the reader")
                Else
                    ActivityLogger.Log("Manually reset the reader due to flat file mode")
                End If

                '=====================================================================
                ' Reset flag to indicate we've detected a new tag
                '=====================================================================
                isNewTagDetected = False
                ' isReadingRequested is set here before the reader is disabled.
                isReadingRequested = True

                '=====================================================================
                ' Finally, Disable reading
                '=====================================================================
                mRFIDCtrl.DisableReadWithWait(1500)

            End If
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "EnableAndStartNewScan(): Unable to start the new scan [{0}]", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The reader is first reset to a stopped scan and then started again, so reading resumes with
    ''' empty lists. Flat file mode passes bypass so its screen is not swapped for the idle screen.
    ''' </summary>
    Private Sub TryToReEnableReadAfterReaderReconnect()
        Try
            If mSysState = SysState.FlatFile Then
                EnableAndStartNewScan(True)
            Else
                EnableAndStartNewScan(False)
            End If
            EnableRFIDReading()
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "TryToReEnableReadAfterReaderReconnect(): Unable to enable the reader after reconnect [{0}]", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Empties every per-scan record: the counters, the grid, the tag manager and the expected
    ''' parts. A failure in any step skips the steps after it, and the error is only logged.
    ''' </summary>
    Private Sub ClearRFIDScannerLists()
        Try
            numTagsRead = 0
            numCorrectTagsFound = 0
            lblFound.Text = "None"
            dtaTagList.Clear()
            ' The grid is refreshed after its table is cleared so the emptied list shows at once.
            gcTagList.RefreshDataSource()
            ' mTagMgr is Shared, so this clears the tag manager for every instance of the form.
            mTagMgr.Clear()
            ClearExpectedParts()
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "ClearRFIDScannerLists(): Unable to clear the scanner lists [{0}]", ex)
        End Try
    End Sub
#End Region

End Class
