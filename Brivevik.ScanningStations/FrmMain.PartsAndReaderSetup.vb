' Keeps the station's local part master in step with the core service and runs the Impinj RFID
' reader over LLRP. RetrieveParts rebuilds MasterPartDictionary from core, AddNewPart adds a part
' both locally and in core, and RemovePartInCore and EditPartInCore change core only.
' StartupRFIDReader builds the reader from configuration and wires three event handlers, which
' ShutdownRFIDReader unhooks before stopping it. The handlers run on the UI thread and share state
' with the rest of the form: label colours, isReading, mSysState, and the flags
' ReaderConnectionStatusWasConnected and ReaderNotFound. The core client is only started once the
' connected reader reports Idle.
Imports System.ComponentModel
Imports System.Threading
Imports DevExpress.XtraEditors
Imports RenroVo.Brivevik.TagStructure
Imports RenleTro.Brivevik.Core
Imports RenleTro.Logger
Imports RenleTro.RFID.Impinj
Imports Westwind.Utilities

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    Private CoreClient As CoreClientControl

    Private coreSo As List(Of SalesOrderDetl)
    ''' <summary>
    ''' Checked when the reader drops; if True, the station is put back into read mode with
    ''' TakeWriteMode(False).
    ''' </summary>
    Private WriterMode As Boolean
    ''' <summary>
    ''' While True, disconnect events are ignored by mRFIDCtrl_ConnectionStatusChanged; a successful
    ''' connect sets it back to False.
    ''' </summary>
    Private ReaderNotFound As Boolean


#Region "Sscc/Container Handler Functions"

    ''' <summary>
    ''' Does nothing unless the core client exists and is connected.
    ''' </summary>
    Public Sub RetrieveParts()

        Try
            If mClient IsNot Nothing AndAlso mClient.IsConnected Then
                Dim ResponseList As PartListResp
                If mClient.PartMaster_GetAll(ResponseList) = False Then
                    AppLogger.LogMsg(LogLevel.Error, $"Part Get all from core : {ResponseList.ErrMsg}")
                    Exit Sub
                End If
                ' An empty reply leaves the previous dictionary untouched rather than clearing it.
                If ResponseList Is Nothing OrElse ResponseList.PartList.Count = 0 Then
                    Exit Sub
                End If
                ' The dictionary is cleared and refilled, not merged. A repeated ItemReference in
                ' the reply makes Add throw, so the Catch logs it and only the entries added
                ' before it remain.
                MasterPartDictionary.Clear()
                For Each p In ResponseList.PartList
                    MasterPartDictionary.Add(p.ItemReference, p)
                Next
            End If
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Warning, $"Refine Parts Failed", {ex})
        End Try
    End Sub

    Public Sub ScanNewPart()
        Try
            ActivityLogger.Log($"Cycling to scan item reference of new part")
            ' Dropping the old scanner lists and sales order details means the next scan in the
            ' NewPart state starts without leftovers from earlier scans.
            ClearRFIDScannerLists()
            lstSalesOrderDetls = Nothing
            ChangeState(SysState.NewPart)
            AppLogger.LogMsg(LogLevel.Info, "Initializing the Scanning of New Part")
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Warning, $"Scan new part failed", {ex})
        End Try
    End Sub

    ''' <summary>
    ''' Deletes by ItemReference in core only; MasterPartDictionary keeps its entry.
    ''' </summary>
    Public Sub RemovePartInCore(part As Part)
        Try
            Dim response As CoreResponse

            If mClient.PartMaster_Delete(part.ItemReference, response) = False Then
                AppLogger.LogMsg(LogLevel.Error, $"Part remove with core: {response.ErrMsg}")
            Else
                ActivityLogger.Log(($"Removed part number {part.PartNumber} with Item reference {part.ItemReference} from core"))
            End If
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Warning, $"Remove part failed", {ex})
        End Try
    End Sub
    Public Sub EditPartInCore(part As Part)
        Try
            Dim response As CoreResponse
            ' Upsert means the same call adds or replaces the part in core; the local dictionary
            ' is not changed here.
            If mClient.PartMaster_Upsert(part, response) = False Then
                AppLogger.LogMsg(LogLevel.Error, $"Part edit with core : {response.ErrMsg}")
                Exit Sub
            End If
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Warning, $"Edit part with core failed", {ex})
        End Try
    End Sub
    ''' <summary>
    ''' Builds the part from the PartToAdd fields plus the scanned ItemRef, so both must be set
    ''' before this is called.
    ''' </summary>
    Public Sub AddNewPart()
        Try
            Dim newPart As Part
            Dim response As CoreResponse
            newPart = New Part(PartToAdd.PartNumber, PartToAdd.Description, ItemRef)
            ' The local entry is added before the core call, so a duplicate ItemRef throws before
            ' core is contacted. The entry is dropped again if the upsert fails.
            MasterPartDictionary.Add(newPart.ItemReference, newPart)
            If mClient.PartMaster_Upsert(newPart, response) = False Then
                MasterPartDictionary.Remove(newPart.ItemReference)
                AppLogger.LogMsg(LogLevel.Error, $"Part add to core failed: {response.ErrMsg}")
                ShowMessage("Part add to core Failed", Color.Red, 30)
            Else
                ActivityLogger.Log($"Added new part: {ItemRef} to Master : {PartToAdd.PartNumber}")
                ShowMessage($"Added New Part: {PartToAdd.PartNumber}", Color.LimeGreen, 10)
                AppLogger.LogMsg(LogLevel.Info, $"Added to part master {PartToAdd.PartNumber} the item reference {ItemRef}")
            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Warning, "Add new part failed", {ex})
        End Try
    End Sub

#End Region

#Region "LLRP Reader Config"

    Public Sub StartupRFIDReader()
        Try
            mRFIDCtrl = New LLRPControl(App.Configuration.Impinj_Reader_Address)


            Dim vReaderMode = New LLRPControl.RFIDMode

            ' Configuration strings are matched exactly, including case. Any other text, for
            ' example "Dense Reader M16", falls back to AutoSet.
            Select Case App.Configuration.RFID_ReaderMode
                Case "Max Throughput"
                    vReaderMode.ReaderMode = LLRPControl.RFIDMode.RFIDModeIdentifier.MaxThroughput
                Case "Hybrid Mode"
                    vReaderMode.ReaderMode = LLRPControl.RFIDMode.RFIDModeIdentifier.HybridMode
                Case "Dense Reader M4"
                    vReaderMode.ReaderMode = LLRPControl.RFIDMode.RFIDModeIdentifier.DenseReader_M4
                Case "Dense Reader M8"
                    vReaderMode.ReaderMode = LLRPControl.RFIDMode.RFIDModeIdentifier.DenseReader_M8
                Case "Max Miller"
                    vReaderMode.ReaderMode = LLRPControl.RFIDMode.RFIDModeIdentifier.MaxMiller
                Case "Auto Set"
                    vReaderMode.ReaderMode = LLRPControl.RFIDMode.RFIDModeIdentifier.AutoSet
                Case "Auto Set Static"
                    vReaderMode.ReaderMode = LLRPControl.RFIDMode.RFIDModeIdentifier.AutoSet_Static
                Case "Auto Set Static Fast"
                    vReaderMode.ReaderMode = LLRPControl.RFIDMode.RFIDModeIdentifier.AutoSet_Static_Fast
                Case "Auto Set Static DRM"
                    vReaderMode.ReaderMode = LLRPControl.RFIDMode.RFIDModeIdentifier.AutoSet_Static_DRM
                Case Else
                    vReaderMode.ReaderMode = LLRPControl.RFIDMode.RFIDModeIdentifier.AutoSet
            End Select

            ' Unmatched search modes fall back to Single_Target.
            Select Case App.Configuration.RFID_SearchMode
                Case "Reader Selected"
                    vReaderMode.SearchMode = LLRPControl.RFIDMode.RFIDSearchMode.Reader_Selected
                Case "Single Target"
                    vReaderMode.SearchMode = LLRPControl.RFIDMode.RFIDSearchMode.Single_Target
                Case "Dual Target"
                    vReaderMode.SearchMode = LLRPControl.RFIDMode.RFIDSearchMode.Dual_Target
                Case "Single Target With Suppression"
                    vReaderMode.SearchMode = LLRPControl.RFIDMode.RFIDSearchMode.Single_Target_With_Suppression
                Case Else
                    vReaderMode.SearchMode = LLRPControl.RFIDMode.RFIDSearchMode.Single_Target
            End Select

            ' Unmatched sessions fall back to Session1; "Session 4", for example, gives Session1.
            Select Case App.Configuration.RFID_Session

                Case "Session 0"
                    vReaderMode.Session = LLRPControl.RFIDMode.RFIDSession.Session0
                Case "Session 1"
                    vReaderMode.Session = LLRPControl.RFIDMode.RFIDSession.Session1
                Case "Session 2"
                    vReaderMode.Session = LLRPControl.RFIDMode.RFIDSession.Session2
                Case "Session 3"
                    vReaderMode.Session = LLRPControl.RFIDMode.RFIDSession.Session3
                Case Else
                    vReaderMode.Session = LLRPControl.RFIDMode.RFIDSession.Session1
            End Select

            mRFIDCtrl.SetRFIDConfig(vReaderMode.ReaderMode, vReaderMode.Session,
                                    vReaderMode.SearchMode)

            ' The handlers are attached before Start so that events raised once Start runs reach
            ' the form.
            AddHandler mRFIDCtrl.ConnectionStatusChanged, AddressOf mRFIDCtrl_ConnectionStatusChanged
            AddHandler mRFIDCtrl.StatusChange, AddressOf mRFIDCtrl_StateChanged
            AddHandler mRFIDCtrl.TagObserved, AddressOf mRFIDCtrl_TagsObserved
            mRFIDCtrl.Start()
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Warning, "Core Ini RFID", {ex})
        End Try
    End Sub
    Private Sub ShutdownRFIDReader()
        Try
            If mRFIDCtrl IsNot Nothing Then
                ' The handlers are removed first, so no status or tag callbacks reach the form
                ' while the reader is going down.
                RemoveHandler mRFIDCtrl.ConnectionStatusChanged, AddressOf mRFIDCtrl_ConnectionStatusChanged
                RemoveHandler mRFIDCtrl.StatusChange, AddressOf mRFIDCtrl_StateChanged
                RemoveHandler mRFIDCtrl.TagObserved, AddressOf mRFIDCtrl_TagsObserved
                ' Asks for an orderly stop with a 2000 wait, then blocks the calling thread for
                ' 2.5 s in total before checking. A controller still running after that is stopped
                ' again with Shutdown.
                mRFIDCtrl.ShutdownWithWait(2000)
                Thread.Sleep(2500)
                If mRFIDCtrl.IsRunning Then
                    mRFIDCtrl.Shutdown()
                End If
            End If
            ' This line is inside the Try, so if shutdown throws, mRFIDCtrl keeps its old
            ' reference.
            mRFIDCtrl = Nothing
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Warning, "Shutdown RFID reader failed", ex.Message & "<br/>" & ex.ToString)
        End Try
        Return
    End Sub

    Private Sub mRFIDCtrl_ConnectionStatusChanged(isConnected As Boolean)
        Try

            ' Reader events come from another thread. The call is posted back to the UI thread and
            ' this same method runs again there with the same value.
            If Me.InvokeRequired Then
                Me.BeginInvoke(New LLRPControl.ConnectionStatusChangedDelegate(AddressOf mRFIDCtrl_ConnectionStatusChanged), isConnected)
            Else
                mRFIDCtrl_isConnected = isConnected

                AppLogger.LogMsg(LogLevel.Info, "mRFIDCtrl_ConnectionStatusChanged() --> ", mRFIDCtrl_isConnected.ToString)

                If isConnected Then
                    ' The label colour acts as the previous state, so the activity log records
                    ' only a change to online, not each repeat event.
                    If lblReaderStatus.BackColor <> Color.LimeGreen Then ActivityLogger.Log($"RFID Reader connected")
                    lblReaderStatus.Text = String.Format(lblReaderStatus.Tag.ToString(), "Online")
                    lblReaderStatus.BackColor = Color.LimeGreen
                    lblReaderStatus.ForeColor = Color.Black
                    ' Only this particular reader warning is cleared; other messages stay.
                    If lblMessage.Text.Contains("Reader might be offline or unable to find, View up screen for details") Then
                        lblMessage.Text = ""
                    End If
                    EnableDisableReader(True)
                    ' A connect stops the startup-expiry timer that a drop may have started.
                    tmrReaderStartupExpire.Enabled = False

                    If mRFIDCtrl IsNot Nothing Then
                        ' The antenna settings are sent again on every connect, not just at
                        ' startup.
                        UpdateRFIDCtrlFromAppSettings()
                    End If
                    ' A station that was reading when the reader went away starts reading again. A
                    ' new-part scan was started again by EnableDisableReader above.
                    If isReading AndAlso mSysState <> SysState.NewPart Then TryToReEnableReadAfterReaderReconnect()

                    ' This flag arms the startup-expiry timer for the next disconnect.
                    ReaderConnectionStatusWasConnected = True
                    ReaderNotFound = False
                    EventLog.WriteEntry(elog.Source,
                                        "Scanning Station " & App.Configuration.StationName & " connected to RFID reader.", EventLogEntryType.Information, 3)
                Else

                    ' With ReaderNotFound set, none of the offline handling runs: the label,
                    ' reader state and write mode stay as they are.
                    If ReaderNotFound = False Then
                        If lblReaderStatus.BackColor <> Color.Red Then ActivityLogger.Log($"RFID Reader Offline")
                        lblReaderStatus.Text = String.Format(lblReaderStatus.Tag.ToString(), "Offline")
                        lblReaderStatus.BackColor = Color.Red
                        lblReaderStatus.ForeColor = Color.White
                        EnableDisableReader(False)
                        If WriterMode = True Then
                            ActivityLogger.Log("Shifting to read mode as rfid reader offline without scan completion")
                            TakeWriteMode(False)
                        End If
                        ' The timer starts only on the first drop after a connection. The flag is
                        ' reset so repeated offline events do not restart it.
                        If ReaderConnectionStatusWasConnected Then
                            tmrReaderStartupExpire.Enabled = True
                            ReaderConnectionStatusWasConnected = False
                            AppLogger.LogMsg(LogLevel.Info, "tmrReaderStartupExpire.Enabled -->", ReaderConnectionStatusWasConnected.ToString)
                        End If
                        EventLog.WriteEntry(elog.Source,
                                            "Scanning Station " & App.Configuration.StationName & " cannot connect to RFID reader.", EventLogEntryType.Information, 4)
                    End If
                End If
            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Warning, "RFID connection status change failed", ex.Message & "<br/>" & ex.ToString)
        End Try
    End Sub
    Private Sub mRFIDCtrl_StateChanged(c As LLRPControl, e As LLRPControl.CtrlState)
        Try
            ' Posted back to the UI thread in the same way as the connection handler.
            If Me.InvokeRequired Then
                Me.BeginInvoke(New LLRPControl.StatusChangeDelegate(AddressOf mRFIDCtrl_StateChanged), c, e)
            Else
                Dim isCtrlConnected As Boolean = False
                If mRFIDCtrl IsNot Nothing Then
                    isCtrlConnected = mRFIDCtrl.IsConnected
                End If
                ' The new controller state is stored even when the reader is not connected.
                RFIDCtrlState = e

                If isCtrlConnected Then
                    Select Case RFIDCtrlState
                        Case LLRPControl.CtrlState.Idle
                            ' do nothing for now
                    End Select
                Else
                    ' While the controller is not connected, each process named "LLRP" whose main
                    ' window title is empty is killed; processes with a visible window are left
                    ' alone.
                    Dim Processes() = Process.GetProcessesByName("LLRP")
                    For Each process_ As Process In Processes
                        If process_.MainWindowTitle = "" Then
                            process_.Kill()
                        End If
                    Next
                End If

                ' The core client is created the first time the reader is both connected and Idle,
                ' using the activation key the reader control holds. It is never created while
                ' mClient already exists.
                If isCtrlConnected AndAlso RFIDCtrlState = LLRPControl.CtrlState.Idle Then
                    If mClient Is Nothing AndAlso mRFIDCtrl IsNot Nothing Then StartRFIDCoreClient(mRFIDCtrl.ActivationKey)
                End If

                ' The shared connection flag is refreshed from the controller itself, so it can
                ' differ from the last value the connection handler saw.
                mRFIDCtrl_isConnected = isCtrlConnected
            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Warning, "RFID state change failed", ex.Message & "<br/>" & ex.ToString)
        End Try

    End Sub

    Private Sub UpdateRFIDCtrlFromAppSettings()
        Try
            ' Clears all antenna settings before setting antennas 1 to 4 from configuration. If a
            ' later call throws, the antennas after it stay unset until the next connect runs this
            ' again.
            mRFIDCtrl.ClearAntennaConfiguration()

            mRFIDCtrl.SetAntennaConfiguration(1, App.Configuration.Ant1Enabled,
                App.Configuration.Ant1TxPower_dBm,
                App.Configuration.Ant1RxSens_dBm)
            mRFIDCtrl.SetAntennaConfiguration(2, App.Configuration.Ant2Enabled,
                App.Configuration.Ant2TxPower_dBm,
                App.Configuration.Ant2RxSens_dBm)
            mRFIDCtrl.SetAntennaConfiguration(3, App.Configuration.Ant3Enabled,
                App.Configuration.Ant3TxPower_dBm,
                App.Configuration.Ant3RxSens_dBm)
            mRFIDCtrl.SetAntennaConfiguration(4, App.Configuration.Ant4Enabled,
                App.Configuration.Ant4TxPower_dBm,
                App.Configuration.Ant4RxSens_dBm)
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Warning, "UpdateRFIDCtrlFromAppSettings()", {ex})
        End Try

    End Sub

#End Region

End Class
