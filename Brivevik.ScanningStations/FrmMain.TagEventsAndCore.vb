' Handles RFID tag reads and the connection to the core service for the main form. Reader batches
' arrive in mRFIDCtrl_TagsObserved, are moved onto the UI thread, filtered by hex prefix and
' deduplicated through mTagMgr. Each new tag is then either queued for the process-tags timer or,
' in NewPart state, used to register a part's item reference. StartRFIDCoreClient builds a
' CoreClientControl and wires its connection and authentication events, and ShutdownClient
' detaches and stops it. The two event handlers keep mCoreConnected and mCoreAuthenticated
' current, and tag batches are dropped until authentication succeeds.
Imports RenroVo.Brivevik.TagStructure
Imports Brivevik.ScanningStations.LLRPControl
Imports Westwind.Utilities
Imports RenleTro
Imports RenleTro.Common
Imports RenleTro.Extensions
Imports RenleTro.Logger
Imports RenleTro.Threading
Imports RenleTro.Brivevik.Core
Imports RenleTro.Zebra.BarcodeEngine
Imports System.Xml.Serialization
Imports System.Net.Http
Imports System.Threading
Imports RenleTro.RFID.EPCglobal

Partial Public Class FrmMain
    Inherits Form

#Region " RFID Code "

    '**********************************
    ' RFID Stuff
    '**********************************

    Private mClient As CoreClientControl

    ''' <summary>
    ''' Set only from Client_AuthenticatedChanged; while False, mRFIDCtrl_TagsObserved discards
    ''' every incoming batch.
    ''' </summary>
    Private mCoreAuthenticated As Boolean
    Private mBarcodeCtrl As BarcodeEngine

    Private tagActivities As List(Of LLRPControl.TagActivity)
    Private mIsScanning As Boolean
    Private mCurrentState As SysState
    Private mDwellTagList As List(Of String)

    ''' <summary>
    ''' May be raised on the reader's thread, so it re-posts itself to the UI thread before touching
    ''' controls or shared lists.
    ''' </summary>
    Private Sub mRFIDCtrl_TagsObserved(sender As Object, e As List(Of LLRPControl.TagActivity))

        Try

            ' Checked before marshalling, so batches that arrive while not reading or not
            ' authenticated are dropped, not queued. The re-posted call checks again on the UI
            ' thread.
            If Not isReading OrElse Not mCoreAuthenticated Then
                Return
            End If

            Dim ob As New Observation()
            Dim brivevikTag As Brivevik96 = Nothing


            ' BeginInvoke does not wait, so the reader thread is not held up by UI work. This call
            ' then returns, and the posted call processes the same list e.
            If InvokeRequired Then
                BeginInvoke(New TagObservedDelegate(AddressOf mRFIDCtrl_TagsObserved), sender, e)
            Else
                For Each item As TagActivity In e

                    ' tagHex keeps the full hex string for the rest of this iteration.
                    Dim tagHex As String = item.EPCTag.GetHexStringFull()
                    ' Only tags whose full hex starts with one of these two prefixes are handled
                    ' here; any other tag drops to the Else branch at the bottom and is only
                    ' logged.
                    If item.EPCTag.GetHexStringFull.StartsWith(DOOO0OO00(-92, 59654, 59675, 59662, 59678)) _
                    OrElse item.EPCTag.GetHexStringFull.StartsWith(DOOO0OO00(-79, 59692, 59675, 59662, 59678)) Then

                        ' A tag already known to mTagMgr is skipped entirely, so a tag seen in
                        ' many batches is added and counted once.
                        If mTagMgr.isTagInList(tagHex) Then
                            Continue For
                        End If

                        ' EPCList receives the hex whatever status AddTag returns, but only a
                        ' status of New leads to further processing.
                        Dim status As TagManager.TagStatus = mTagMgr.AddTag(tagHex)
                        EPCList.Add(tagHex)

                        If status = TagManager.TagStatus.[New] Then


                            ' Outside NewPart the tag is queued for the timer-driven processing;
                            ' in NewPart it supplies the item reference for a part being added.
                            If mSysState <> SysState.NewPart Then


                                ' The activity is queued before conversion is tried, so a tag that
                                ' fails to convert to Brivevik96 still stays in aTagActivity.
                                aTagActivity.Add(item)

                                brivevikTag = Brivevik96.TryConvertTagHexToBrivevik96(tagHex)
                                If brivevikTag IsNot Nothing Then

                                    ' Stop followed by re-enabling restarts the interval, so the
                                    ' timer fires only after a quiet spell. For example, with a
                                    ' 1000 ms interval, tags converted at 0 ms and 600 ms make the
                                    ' tick come at 1600 ms.
                                    tmrProcessTags.Stop()
                                    tmrProcessTags.Enabled = False
                                    tmrProcessTags.Enabled = True

                                    ' The count covers only tags that convert to Brivevik96, so it
                                    ' can be lower than tagActivities.Count.
                                    numTagsRead += 1
                                    lblFound.Text = numTagsRead.ToString

                                Else
                                    ' we have an accepted tag that is not a valid Brivevik tag
                                    ActivityLogger.Log(DOOO0OO00(-2, 59765, 59744, 59730, 59730) & item.EPCTag.GetHexStringFull)
                                    AppLogger.LogMsg(LogLevel.Warning, DOOO0OO00(10, 59829, "sc_dfRWfFa6pTr", 59763, 59776) & item.EPCTag.GetHexStringFull)
                                    ' Only this tag is skipped; the later tags in e are still
                                    ' processed.
                                    Continue For

                                End If
                            Else
                                'we are trying to add a new part 
                                brivevikTag = Brivevik96.TryConvertTagHexToBrivevik96(tagHex)
                                If brivevikTag IsNot Nothing Then
                                    Dim exists As Boolean = False

                                    ' The whole dictionary is scanned and the loop does not break.
                                    ' Each part with the same item reference shows its own
                                    ' message, hides the panel and returns the state to Idle.
                                    For Each item2 As KeyValuePair(Of String, Part) In MasterPartDictionary

                                        Dim p As Part
                                        p = item2.Value
                                        If p.ItemReference = brivevikTag.ItemReference Then
                                            exists = True
                                            ShowMessage(DOOO0OO00(3, 59796, "sc_dfRWfFa6pTr", 59850, 59857) & p.PartNumber, Color.Red, 5)
                                            ActivityLogger.Log(DOOO0OO00(-58, 59859, 59884, "sc_dfRWfFa6pTr", 59871) & p.ItemReference & DOOO0OO00(-23, 59919, 59878, 59874, 59889) & p.PartNumber)

                                            ShowAddItemRefPanel(False)
                                            ChangeState(SysState.Idle)
                                        End If
                                    Next
                                    ' ItemRef holds the tag's item reference while AddNewPart
                                    ' runs, and is cleared again a few lines below.
                                    If Not exists Then
                                        ItemRef = brivevikTag.ItemReference
                                        AddNewPart()
                                    End If

                                    If ob IsNot Nothing Then ob.Notes = DOOO0OO00(4, 59938, "sc_dfRWfFa6pTr", 59908, 59942)

                                    ' Cleared after either outcome, so the next tag read in
                                    ' NewPart state starts with no pending part or item reference.
                                    PartToAdd = Nothing
                                    ItemRef = Nothing
                                    ActivityLogger.Log(DOOO0OO00(-57, 59960, 59920, "sc_dfRWfFa6pTr", 59956))

                                    ShowAddItemRefPanel(False)

                                Else
                                    ' we have tag we are trying to add to scanning station but does not match the tag type
                                    Continue For
                                End If
                            End If

                        End If
                    Else
                        ' Foreign tags are never added to mTagMgr, so the same one is logged again
                        ' in every batch that contains it.
                        ActivityLogger.Log(DOOO0OO00(-10, 59984, 59927, "sc_dfRWfFa6pTr", 59981) + tagHex)
                        AppLogger.LogMsg(LogLevel.Warning, DOOO0OO00(23, 60000, "sc_dfRWfFa6pTr", 59996, 59996), tagHex)
                    End If

                Next


            End If


        Catch ex As Exception

            ' An exception ends the rest of the batch. Tags handled before it stay in mTagMgr and
            ' EPCList, and the exception is logged, not rethrown.
            AppLogger.LogMsg(LogLevel.Error, DOOO0OO00(21, 60024, "sc_dfRWfFa6pTr", 60020, 60017), ex)
        End Try


    End Sub

    ''' <summary>
    ''' Replaces any running client with one built from the configured endpoint and the given MAC
    ''' address. Errors are logged and swallowed.
    ''' </summary>
    Private Sub StartRFIDCoreClient(macAddress As String)

        Try

            ' The old client is shut down and dropped so only one client runs at a time, and its
            ' late events no longer reach this form.
            If mClient IsNot Nothing Then
                RemoveHandler mClient.ConnectionStatusChanged, AddressOf Client_ConnectionStatusChanged
                RemoveHandler mClient.AuthenticationChanged, AddressOf Client_AuthenticatedChanged
                mClient.Shutdown()
                ' Blocks the calling thread for 500 ms after Shutdown, before the replacement
                ' client is built.
                Thread.Sleep(500)
                mClient = Nothing
            End If

            AppLogger.LogMsg(LogLevel.Info, DOOO0OO00(-67, 60036, 60009, 60026, 60054), Me.Name, App.Configuration.CoreEndPointName)

            mClient = New CoreClientControl(App.Configuration.CoreEndPointName, macAddress)
            ' Both handlers are attached before Start, so status changes raised from the moment
            ' the client starts reach this form.
            AddHandler mClient.ConnectionStatusChanged, AddressOf Client_ConnectionStatusChanged
            AddHandler mClient.AuthenticationChanged, AddressOf Client_AuthenticatedChanged

            AppLogger.LogMsg(LogLevel.Info, DOOO0OO00(-9, 60081, 60059, 60055, 60079))
            mClient.Start()

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, DOOO0OO00(18, 60194, "sc_dfRWfFa6pTr", 60097, 60187), ex.Message & DOOO0OO00(19, 60171, "sc_dfRWfFa6pTr", 60202, 60190) & ex.ToString())

        End Try

    End Sub

    ''' <summary>
    ''' Handlers are removed first, so no late status event can recolour the label after it is
    ''' forced to red below.
    ''' </summary>
    Private Sub ShutdownClient()

        Try
            If mClient IsNot Nothing Then
                RemoveHandler mClient.ConnectionStatusChanged, AddressOf Client_ConnectionStatusChanged
                RemoveHandler mClient.AuthenticationChanged, AddressOf Client_AuthenticatedChanged

                ' The caller is blocked for at least 2.5 s plus however long ShutdownWithWait
                ' takes, and Shutdown is then called once more.
                mClient.ShutdownWithWait(2000)
                Thread.Sleep(2500)
                mClient.Shutdown()

            End If

            ' mCoreConnected and mCoreAuthenticated keep their last values here, since the
            ' handlers that set them were detached above.
            mClient = Nothing

            ' The label's Tag holds a format string, and the status text is placed into it; the
            ' handlers below build the label text the same way.
            lblCoreStatus.Text = String.Format(lblCoreStatus.Tag.ToString, DOOO0OO00(46, 59814, 60256, 60216, 60251))
            lblCoreStatus.BackColor = Color.Red
            lblCoreStatus.ForeColor = Color.White

            ActivityLogger.Log(DOOO0OO00(56, 60294, 60220, 60288, 60270))


        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, DOOO0OO00(42, 18762, "sc_dfRWfFa6pTr", 60305, 60358), ex.Message & DOOO0OO00(55, 18856, "sc_dfRWfFa6pTr", 60202, 60190) & ex.ToString())

        End Try

    End Sub

    ''' <summary>
    ''' Authentication results from the client; posted to the UI thread like the other handlers.
    ''' </summary>
    Private Sub Client_AuthenticatedChanged(sender As Object, e As CoreAuthResponse)

        Try


            If InvokeRequired Then
                BeginInvoke(New CoreClientControl.AuthenticationChangedDelegate(AddressOf Client_AuthenticatedChanged), sender, e)
            Else


                ' A missing response is replaced with an Uninitialized one, so the code below can
                ' read ErrMsg and IsError without null checks.
                If e Is Nothing Then
                    e = New CoreAuthResponse(ErrorCode.Uninitialized, DOOO0OO00(20, 60398, "sc_dfRWfFa6pTr", 60410, 60458))
                End If

                AppLogger.LogMsg(LogLevel.Info, DOOO0OO00(5, 60466, "sc_dfRWfFa6pTr", 60459, 60509), e.ErrMsg.ToString)

                If Not mCoreConnected Then
                    e.ErrMsg &= DOOO0OO00(62, 60523, 60300, 60521, 60574)
                End If

                ' This flag opens or closes the gate at the top of mRFIDCtrl_TagsObserved.
                mCoreAuthenticated = Not e.IsError


                If mCoreAuthenticated Then

                    ' The label colour serves as the last known state, so the activity log gets
                    ' one entry per change to authenticated, not one per response.
                    If lblCoreStatus.BackColor <> Color.LimeGreen Then
                        ActivityLogger.Log(DOOO0OO00(6, 60606, "sc_dfRWfFa6pTr", 60560, 60600))
                    End If
                    lblCoreStatus.Text = String.Format(lblCoreStatus.Tag.ToString, DOOO0OO00(-9, 19064, "sc_dfRWfFa6pTr", 60613, 60638))
                    lblCoreStatus.BackColor = Color.LimeGreen
                    lblCoreStatus.ForeColor = Color.Black
                    ' The message line is cleared only when it holds this particular text; any
                    ' other message is left in place.
                    If Me.lblMessage.Text.Contains(DOOO0OO00(-40, 10661, "sc_dfRWfFa6pTr", 60619, 60626)) Then
                        lblMessage.Text = ""
                    End If


                    ' Only Startup, or a reader fault while a reader object exists, moves to Idle.
                    ' Any other state, such as NewPart, is kept.
                    If mSysState = SysState.Startup Or (mSysState = SysState.RFIDReaderFault AndAlso mRFIDCtrl IsNot Nothing) Then
                        ChangeState(SysState.Idle)
                    End If
                    ' Parts are fetched again on every successful authentication, not only the
                    ' first.
                    RetrieveParts()

                    ' The scan button is enabled only when the reader is also connected; the
                    ' failure branch disables it regardless.
                    If mRFIDCtrl IsNot Nothing AndAlso mRFIDCtrl_isConnected Then
                        FinishStartupSetScanButtonState(True)
                    End If

                    Dim eventMessageSuccess As String = DOOO0OO00(51, 60647, 60388, 60652, 60666) & App.Configuration.StationName & DOOO0OO00(62, 60662, 60658, 60650, 60698)
                    ' Success and failure both go to the Windows event log as Information entries,
                    ' with event IDs 1 and 2 telling them apart.
                    EventLog.WriteEntry(elog.Source, eventMessageSuccess, EventLogEntryType.Information, 1)
                Else
                    If lblCoreStatus.BackColor <> Color.Red Then
                        ActivityLogger.Log(DOOO0OO00(49, 60560, "sc_dfRWfFa6pTr", 60657, 60604))
                    End If
                    lblCoreStatus.Text = String.Format(lblCoreStatus.Tag.ToString, DOOO0OO00(37, 59814, 60606, 60229, 60639))
                    lblCoreStatus.BackColor = Color.Red
                    lblCoreStatus.ForeColor = Color.White
                    ActivityLogger.Log(DOOO0OO00(49, 60560, "sc_dfRWfFa6pTr", 60657, 60604))
                    FinishStartupSetScanButtonState(False) '' may want to disable the start station button because we can not validate credentials
                    Dim eventMessageFailure = DOOO0OO00(27, 60280, 60383, 60234, 60266) & App.Configuration.StationName & DOOO0OO00(42, 60687, 60252, 60225, 60266)
                    EventLog.WriteEntry(elog.Source, eventMessageFailure, EventLogEntryType.Information, 2)
                End If


            End If


        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, DOOO0OO00(34, 60742, "sc_dfRWfFa6pTr", 60735, 60693), ex.Message & DOOO0OO00(69, 60813, "sc_dfRWfFa6pTr", 60202, 60190) & ex.ToString())
        End Try


    End Sub

    ''' <summary>
    ''' Unlike the authentication handler, this enables the scan button on connect without checking
    ''' the reader or authentication.
    ''' </summary>
    Private Sub Client_ConnectionStatusChanged(sender As Object, e As Boolean)

        Try


            If InvokeRequired Then
                BeginInvoke(New CoreClientControl.ConnectionStatusChangedDelegate(AddressOf Client_ConnectionStatusChanged), sender, e)
            Else
                AppLogger.LogMsg(LogLevel.Info, DOOO0OO00(44, 60848, "sc_dfRWfFa6pTr", 60814, 60868), e.ToString)

                ' Read by Client_AuthenticatedChanged, which appends extra text to the response
                ' message while this is False.
                mCoreConnected = e

                If mCoreConnected Then
                    If lblCoreStatus.BackColor <> Color.LimeGreen Then
                        ActivityLogger.Log(DOOO0OO00(37, 60560, "sc_dfRWfFa6pTr", 60560, 60600))
                    End If
                    lblCoreStatus.Text = String.Format(lblCoreStatus.Tag.ToString, DOOO0OO00(31, 60971, "sc_dfRWfFa6pTr", 60613, 60638))
                    lblCoreStatus.BackColor = Color.LimeGreen
                    lblCoreStatus.ForeColor = Color.Black
                    If mSysState = SysState.Startup Or (mSysState = SysState.RFIDReaderFault AndAlso mRFIDCtrl IsNot Nothing) Then
                        ChangeState(SysState.Idle)

                    End If

                    RetrieveParts()
                    FinishStartupSetScanButtonState(True)

                Else
                    FinishStartupSetScanButtonState(False)
                    If lblCoreStatus.BackColor <> Color.Red Then
                        ActivityLogger.Log(DOOO0OO00(1, 60560, "sc_dfRWfFa6pTr", 60657, 60604))
                    End If
                    lblCoreStatus.Text = String.Format(lblCoreStatus.Tag.ToString, DOOO0OO00(19, 59814, 60606, 60229, 60639))
                    lblCoreStatus.BackColor = Color.Red
                    lblCoreStatus.ForeColor = Color.White

                End If

            End If


        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, DOOO0OO00(22, 60999, "sc_dfRWfFa6pTr", 60969, 60910), ex.Message & DOOO0OO00(-36, 60168, "sc_dfRWfFa6pTr", 60202, 60190) & ex.ToString())

        End Try


    End Sub


#End Region

    ''' <summary>
    ''' Polls device status and rebuilds the barcode scanner setup when its label shows a particular
    ''' text or the engine has no scanners.
    ''' </summary>
    Private Sub tmrDeviceStatusCheck_Tick(sender As Object, e As EventArgs) Handles tmrDeviceStatusCheck.Tick

        Try
            UpdateConnectionStatus()

            If lblBarcodeStatus.Text = dl4pTOyHsMQbSo8Rxd.bymALRf1lpiBkvXQPs.SrRdHA1ULg(17138) Then
                SetupBarcodeScanner()
            End If

            ' Before an engine exists, only the label test above can trigger setup. Both tests can
            ' pass in one tick, running SetupBarcodeScanner twice.
            If mBarcodeEngine IsNot Nothing AndAlso mBarcodeEngine.ConnectedScanners.Count = 0 Then
                SetupBarcodeScanner()
            End If

            ' Re-enables the timer in case it was stopped. If anything above throws, this line is
            ' skipped and the timer keeps its current Enabled state.
            tmrDeviceStatusCheck.Start()

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, dl4pTOyHsMQbSo8Rxd.bymALRf1lpiBkvXQPs.SrRdHA1ULg(17184), ex)
        End Try

    End Sub

End Class
