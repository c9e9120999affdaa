' Keeps a worker thread connected to an LLRP RFID reader, configures the reader, and turns its tag
' reports into TagActivity lists raised through TagObserved. The public methods EnableRead,
' DisableRead, SetRFIDConfig and ChangeAntennaConfig do no reader I/O themselves; they only
' enqueue CtrlEvent commands. ThreadMain drains those commands together with mTagEventQueue, which
' the LLRPComm report callback fills from its own thread. When the link is down,
' InitiateConnection resets the reader, reads its capabilities and identity, and applies a base
' configuration. Later commands rebuild the ROSpec from mConfig and mAntennaConfig. Every state
' change goes through ChangeState, and entering Faulted closes the connection so the next loop
' pass reconnects.
Imports System.Threading
Imports RenleTro.Logger
Imports RenleTro.RFID.EPCglobal.LLRP
Imports RenleTro.Threading
Imports RenleTro.Utility
Imports RenleTro.RFID.Impinj.LLRP
Imports RenleTro.RFID.EPCglobal.TDS
Imports RenroVo.Brivevik.TagStructure


Partial Public Class LLRPControl
    Inherits ThreadManager

    ''' <summary>
    ''' Runs once, before any instance is used, so every connection this class opens can decode the
    ''' Impinj messages and parameters that later code casts to, such as
    ''' IMPINJ_ENABLE_EXTENSIONS_RESPONSE and ImpinjDetailedVersion.
    ''' </summary>
    Shared Sub New()
        'Register the Impinj Extensions

        Call RenleTro.RFID.Impinj.LLRP.ParameterFactory.Register()
        Call RenleTro.RFID.Impinj.LLRP.MessageFactory.Register()

    End Sub

#Region "Data Structures"

    ''' <summary>
    ''' Command item that the public methods put on mCommandQueue and that ProcessCommand consumes
    ''' on the worker thread; Data is optional and only ToString reads it here.
    ''' </summary>
    Public Class CtrlEvent
        Public EventId As CtrlEventId
        Public Data As Object

        Public Sub New(EventId As CtrlEventId)
            Me.New(EventId, Nothing)
        End Sub
        Public Sub New(EventId As CtrlEventId, Data As Object)
            Me.EventId = EventId
            Me.Data = Data
        End Sub

        ''' <summary>
        ''' Produces the event name, plus two spaces and Data's text when Data is set, e.g.
        ''' "EnableRead" or "ReaderFault  &lt;data&gt;".
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim txt As String

            txt = EventId.ToString()

            If Data IsNot Nothing Then txt &= "  " & Data.ToString
            Return txt
        End Function
    End Class

    ''' <summary>
    ''' Plain holder of one antenna's active flag, transmit power in dBm and receive sensitivity in
    ''' dBm.
    ''' </summary>
    Public Class AntennaStatus

        Public Sub New(Active As Boolean, TxPower_dBm As Double, RxSens_dBm As Integer)
            Me.Active = Active
            Me.TxPower_dBm = TxPower_dBm
            Me.RxSensitivity_dBm = RxSens_dBm
        End Sub

        Public Active As Boolean
        Public TxPower_dBm As Double
        Public RxSensitivity_dBm As Integer
    End Class

    Partial Public Class AntennaControl

        ''' <summary>
        ''' Per-antenna settings kept in mAntennaConfig under the antenna id. BuildROSpec reads
        ''' Enabled to decide whether the antenna goes into the AISpec, while Active separately
        ''' gates EnqueueTag; SetAntennaConfiguration creates new entries with Active False.
        ''' </summary>
        Public Sub New(Enabled As Boolean, Active As Boolean, TxPower_dBm As Double, RxSens_dBm As Integer)
            Me.Enabled = Enabled
            Me.Active = Active
            Me.TxPower_dBm = TxPower_dBm
            Me.RxSensitivity_dBm = RxSens_dBm
        End Sub

        Public Function Clone() As AntennaControl
            Return New AntennaControl(Me)
        End Function

        Public Enabled As Boolean
        Public Active As Boolean
        Public TxPower_dBm As Double
        Public RxSensitivity_dBm As Integer
        ''' <summary>
        ''' Each antenna gets its own bounded queue created with a capacity argument of 100.
        ''' </summary>
        Public TagQueue As BlockingQueue(Of TagActivity) = New BlockingQueue(Of TagActivity)(100)

        ''' <summary>
        ''' A tag is accepted only while the antenna is Active and its queue has room; otherwise it
        ''' is dropped and logged at Information level, so this call does not block waiting for
        ''' space.
        ''' </summary>
        Public Sub EnqueueTag(TagAct As TagActivity)
            If Me.Active Then
                If TagQueue.IsFull = False Then
                    Call TagQueue.Enqueue(TagAct, 100)
                Else
                    Call AppLogger.LogMsg(LogLevel.Information, "Add tag to queue failed: Queue Full  {0}, {1}", TagAct.Antenna, TagAct.ToString())
                End If
            Else
                Call AppLogger.LogMsg(LogLevel.Information, "Received tag but antenna deactivated: {0}", TagAct.ToString())
            End If
        End Sub

        Public Sub ClearTagQueue()
            Call TagQueue.Clear()
        End Sub
    End Class

    ''' <summary>
    ''' One tag sighting. The constructors decode raw EPC memory through EPCEncodingFactory and
    ''' decode user memory only when it is supplied, so UserMem stays Nothing for the three-argument
    ''' form.
    ''' </summary>
    Public Class TagActivity
        Public EPCTag As EPCEncoding
        Public Antenna As Integer
        Public RSSI As SByte
        Public SerializedTID As List(Of UShort)
        Public UserMem As UserEncoding

        Public Sub New(Tag As EPCMemory, Ant As Integer, RSSI As SByte)
            Me.New(Tag, Ant, RSSI, Nothing)
        End Sub
        Public Sub New(Tag As EPCMemory, Ant As Integer, RSSI As SByte, UserMem As UserMemory)
            Me.EPCTag = EPCEncodingFactory.Create(Tag)
            Me.Antenna = Ant
            Me.RSSI = RSSI

            If UserMem IsNot Nothing Then
                Me.UserMem = UserEncodingFactory.Create(UserMem)
            End If
        End Sub

        ''' <summary>
        ''' Returns Nothing when the decoded EPC is some other encoding than Brivevik96.
        ''' </summary>
        Public Function BrivevikTag() As Brivevik96
            Return TryCast(Me.EPCTag, Brivevik96)
        End Function

        ''' <summary>
        ''' Formats as "&lt;epc&gt;  A:&lt;antenna&gt; RSSI:&lt;rssi&gt;", with "
        ''' UserMem:[&lt;hex&gt;]" appended when user memory exists, e.g. "&lt;epc&gt;  A:2
        ''' RSSI:-55". A missing EPC or any exception yields "NULL", so log calls that use this
        ''' never throw from here.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim txt As String = ""

            Try
                If Me.EPCTag IsNot Nothing Then
                    txt = String.Format("{0}  A:{1} RSSI:{2}", EPCTag.ToString, Antenna.ToString, RSSI.ToString)
                    If Me.UserMem IsNot Nothing Then
                        txt = txt & "  UserMem:[" & UserMem.GetHexString & "]"
                    End If
                Else
                    txt = "NULL"
                End If
            Catch ex As Exception
                txt = "NULL"
            End Try

            Return txt
        End Function
    End Class

    ''' <summary>
    ''' Container for reader facts; GetReaderCapabilities fills DetailedVersion, and SerialNumber
    ''' reads it.
    ''' </summary>
    Public Class ReaderCapabilities
        Public MaxSupportedAntennas As Integer
        Public DeviceManufacturer As UInteger
        Public ModelName As UInteger
        Public FirmwareVersion As String
        Public DetailedVersion As ImpinjDetailedVersion
    End Class

    ''' <summary>
    ''' Holds a tag timeout in milliseconds for an inventory request.
    ''' </summary>
    Protected Class InventoryRequest
        Public TagTimeout_ms As Integer

        Public Sub New(TagTimeout_ms As Integer)
            Me.TagTimeout_ms = TagTimeout_ms
        End Sub
    End Class

    ''' <summary>
    ''' Describes a read on one antenna that collects EPC memories for DurationTime_ms (1000 unless
    ''' the constructor sets it). Completion is a manual-reset event, so once SetComplete is called,
    ''' IsComplete and every later wait return True until a new request is created.
    ''' </summary>
    Protected Class ReadTagRequest
        Public AntennaId As Integer
        Public TagDataList As List(Of EPCMemory)
        Public DurationTime_ms As UInteger = 1000
        Protected mReadCompleteEvent As ManualResetEvent

        Public Sub New(DurationTime_ms As UInteger)
            Me.DurationTime_ms = DurationTime_ms
            TagDataList = New List(Of EPCMemory)
            Me.mReadCompleteEvent = New ManualResetEvent(False)
        End Sub

        Public ReadOnly Property IsComplete As Boolean
            Get
                ' A zero timeout polls the event without blocking.
                Return mReadCompleteEvent.WaitOne(0)
            End Get
        End Property

        Public ReadOnly Property WaitHandle As WaitHandle
            Get
                Return mReadCompleteEvent
            End Get
        End Property

        Public Function WaitForComplete(Timeout_ms As Integer) As Boolean
            Return mReadCompleteEvent.WaitOne(Timeout_ms)
        End Function

        Public Sub SetComplete()
            mReadCompleteEvent.Set()
        End Sub
    End Class

    ''' <summary>
    ''' Serializable trio of reader mode, search mode and session. BuildROSpec sends ReaderMode as a
    ''' UShort to C1G2RFControl and Session as a Byte to C1G2SingulationControl, and maps SearchMode
    ''' onto ImpinjInventorySearchType.
    ''' </summary>
    <Serializable>
    Public Class RFIDMode
        ''' <summary>
        ''' BuildROSpec passes these numeric values to the reader unchanged, so renumbering a member
        ''' changes what the reader is asked to do.
        ''' </summary>
        Public Enum RFIDModeIdentifier As Integer
            MaxThroughput = 0
            HybridMode = 1
            DenseReader_M4 = 2
            DenseReader_M8 = 3
            MaxMiller = 4
            ' The AutoSet modes tell the reader to automatically select a mode based on the
            ' appropriate Performance Metric
            AutoSet = 1000
            AutoSet_Static = 1002
            AutoSet_Static_Fast = 1003
            AutoSet_Static_DRM = 1004
        End Enum

        Public Enum RFIDSearchMode As Integer
            Reader_Selected = 0
            Single_Target = 1
            Dual_Target = 2
            Single_Target_With_Suppression = 3
        End Enum

        Public Enum RFIDSession As Integer
            Session0 = 0
            Session1 = 1
            Session2 = 2
            Session3 = 3
        End Enum

        Public ReaderMode As RFIDModeIdentifier
        Public SearchMode As RFIDSearchMode
        Public Session As RFIDSession

        ''' <summary>
        ''' Defaults are AutoSet mode, Single_Target search and Session0.
        ''' </summary>
        Public Sub New()
            'Default constructor
            ReaderMode = RFIDModeIdentifier.AutoSet
            SearchMode = RFIDSearchMode.Single_Target
            Session = RFIDSession.Session0
        End Sub
        Public Sub New(ReaderMode As RFIDModeIdentifier, SearchMode As RFIDSearchMode, Session As RFIDSession)
            Me.ReaderMode = ReaderMode
            Me.SearchMode = SearchMode
            Me.Session = Session
        End Sub
        ''' <summary>
        ''' Copy constructor; GetRFIDConfig uses it so callers cannot change mConfig through the
        ''' returned object.
        ''' </summary>
        Public Sub New(NewValue As RFIDMode)
            ReaderMode = NewValue.ReaderMode
            SearchMode = NewValue.SearchMode
            Session = NewValue.Session
        End Sub

        Public Overrides Function ToString() As String
            Return String.Format("Mode: {0}, Search: {1}, Session: {2}", ReaderMode.ToString, SearchMode.ToString, Session.ToString)
        End Function
    End Class

#End Region

#Region "Events"

    ''' <summary>
    ''' Raised with True after InitDevice succeeds and with False on every CloseConnection call,
    ''' including calls made when no reader was connected. It may therefore report False twice in a
    ''' row.
    ''' </summary>
    Public Delegate Sub ConnectionStatusChangedDelegate(IsConnected As Boolean)
    Public Event ConnectionStatusChanged As ConnectionStatusChangedDelegate

    ''' <summary>
    ''' Raised on the worker thread, once per tag report batch handled while Running, and only when
    ''' the batch produced at least one decodable tag.
    ''' </summary>
    Public Delegate Sub TagObservedDelegate(sender As Object, TagList As List(Of TagActivity))
    Public Event TagObserved As TagObservedDelegate

#End Region

#Region "Public Access Methods"

    ''' <summary>
    ''' Raised by ChangeState for each real transition, even if a state exit or entry action threw.
    ''' </summary>
    Public Delegate Sub StatusChangeDelegate(sender As Object, Status As CtrlState)
    Public Event StatusChange As StatusChangeDelegate

    ''' <summary>
    ''' ProcessCommand acts on every member except GetReaderStatus, which reaches its Case Else and
    ''' changes nothing.
    ''' </summary>
    Public Enum CtrlEventId As Integer
        ChangeConfigSettings
        EnableRead
        DisableRead
        ReaderFault
        GetReaderStatus
    End Enum

    ''' <summary>
    ''' Initializing covers a connection attempt. Idle and Running follow the requested read state.
    ''' Entering Faulted closes the connection. Stopped is set once ThreadMain exits.
    ''' </summary>
    Public Enum CtrlState As Integer
        Initializing
        Idle
        Running
        Stopped
        Faulted
    End Enum

#End Region

#Region "Class Variables"

    ''' <summary>
    ''' Fixed id for the single ROSpec that BuildROSpec creates and HandleEnableRead enables.
    ''' </summary>
    Protected Const ROSPEC_ID As UInteger = 14220

    ''' <summary>
    ''' mWakeupInterval is the WaitAny timeout in ThreadMain; when it expires with no traffic, the
    ''' reader link is probed.
    ''' </summary>
    Protected Const MIN_WAKEUP_INTERVAL_MS As Integer = 5000
    Protected Const MAX_WAKEUP_INTERVAL_MS As Integer = 15000
    Protected Const DEFAULT_WAKEUP_INTERVAL_MS As Integer = 10000
    Protected mWakeupInterval As Integer
    ''' <summary>
    ''' Set True after the first successful initialisation; nothing in this class clears it.
    ''' </summary>
    Protected mWasConnected As Boolean
    ''' <summary>
    ''' Upper bound applied to the antenna count the reader reports; e.g. a report of 32 yields
    ''' mNumAntennas 18.
    ''' </summary>
    Protected Const MAX_ANTENNAS As Integer = 18

    Protected mLLRPComm As LLRPComm
    Protected mIPAddress As String
    Protected mPortName As String
    Protected mBaudRate As Integer
    Protected mRdrCap As ReaderCapabilities
    Protected mId As String
    Protected mMfrNameCode As UInteger
    Protected mModelNameCode As UInteger
    Protected mFirmwareVersion As String
    Protected mNumAntennas As Integer
    ''' <summary>
    ''' Reader tables that GetReaderCapabilities rebuilds, holding table indices and their values.
    ''' The dBm settings are translated through them into the indices LLRP expects.
    ''' </summary>
    Protected mTxPowerList As TransmitPowerTable
    Protected mRxSensitivityList As ReceiveSensitivityTable

    Protected mROSpec As ROSpec
    ''' <summary>
    ''' Callers enqueue commands from any thread, and the LLRPComm report callback enqueues tag
    ''' report lists; only ThreadMain dequeues from either queue.
    ''' </summary>
    Protected mCommandQueue As BlockingQueue(Of CtrlEvent)
    Protected mTagEventQueue As BlockingQueue(Of List(Of TagReportData))
    Protected mPrevState As CtrlState
    Protected mCurState As CtrlState
    Protected mTxPower_dBm As Double
    Protected mRxSensitivity_dBm As Integer
    ''' <summary>
    ''' Sorted by antenna id, so BuildROSpec lists the antennas in ascending order.
    ''' </summary>
    Protected mAntennaConfig As SortedList(Of Integer, AntennaControl)
    ''' <summary>
    ''' SetRFIDConfig writes this on the caller's thread; BuildROSpec reads it on the worker thread.
    ''' </summary>
    Protected mConfig As RFIDMode

    ''' <summary>
    ''' Auto-reset event that HandleDisableRead and HandleCancelReadTagRequest set; each Set
    ''' releases one DisableReadWithWait caller.
    ''' </summary>
    Protected mReadDisabled As AutoResetEvent
    ''' <summary>
    ''' Requested read state, kept across reconnects. InitiateConnection uses it to choose Running
    ''' or Idle, and HandleChangeAntennaSettings enables the ROSpec only while it is True.
    ''' </summary>
    Protected mReadEnabled As Boolean
    ''' <summary>
    ''' Passed as the second argument when report lists are enqueued.
    ''' </summary>
    Protected Const ThreadSleep As Integer = 250

#End Region

    '---------------------------------------------------------------------------
    '                          Public Access Properties
    '---------------------------------------------------------------------------

#Region "Public Access Properties"

    Public Property IPAddress As String
        Get
            Return mIPAddress
        End Get
        Set(value As String)
            mIPAddress = value
        End Set
    End Property


    Public ReadOnly Property IsConnected() As Boolean
        Get
            ' False whenever no LLRPComm object exists; CloseConnection sets it to Nothing.
            Return mLLRPComm IsNot Nothing AndAlso mLLRPComm.IsConnected
        End Get
    End Property

    Public ReadOnly Property Id As String
        Get
            Return mId
        End Get
    End Property
    ''' <summary>
    ''' Maps the manufacturer code from the capabilities reply to display text. 0 means the reader
    ''' did not report one, and any code not listed is shown as its number.
    ''' </summary>
    Public ReadOnly Property MfrName As String
        Get
            Select Case mMfrNameCode
                Case 0
                    Return "[Not Supported]"
                Case 25882
                    Return "IMPINJ, INC"
                Case 161
                    Return "DORMEC"
                Case Else
                    Return mMfrNameCode.ToString
            End Select
        End Get
    End Property
    Public ReadOnly Property ModelName As String
        Get
            ' Same scheme as MfrName: 0 gives "[Not Supported]" and unlisted model codes are
            ' returned as their number.
            Select Case mModelNameCode
                Case 0
                    Return "[Not Supported]"
                Case 1000000
                    Return "Indy R1000"
                Case 1005000
                    Return "LRP1005"
                Case 2001001
                    Return "R100-2R1-OPT"
                Case 2001002
                    Return "R100-4R2-PRO"
                Case 2001003
                    Return "R100-0R0-ENT"
                Case Else
                    Return mModelNameCode.ToString
            End Select
        End Get
    End Property

    Public ReadOnly Property FirmwareVersion As String
        Get
            ' An unset or empty firmware string is shown as "[Not Supported]".
            If String.IsNullOrEmpty(mFirmwareVersion) = False Then
                Return mFirmwareVersion
            Else
                Return "[Not Supported]"
            End If
        End Get
    End Property
    Public ReadOnly Property NumAntennas As Integer
        Get
            Return mNumAntennas
        End Get
    End Property

    ''' <summary>
    ''' Overrides the thread name that ThreadManager exposes.
    ''' </summary>
    Public Overrides ReadOnly Property Name As String
        Get
            Return "LLRP"
        End Get
    End Property

    Public ReadOnly Property IsIdle As Boolean
        Get
            Return mCurState = CtrlState.Idle
        End Get
    End Property

    Public ReadOnly Property SerialNumber() As String
        Get
            ' Empty until a capabilities reply has supplied the detailed version parameter.
            If mRdrCap Is Nothing OrElse mRdrCap.DetailedVersion Is Nothing Then
                Return ""
            End If
            Return mRdrCap.DetailedVersion.SerialNumber
        End Get
    End Property
    Public ReadOnly Property ActivationKey() As String
        Get
            ' Joins serial number and reader id with a colon. Before either is known the result is
            ' just ":".
            Return SerialNumber & ":" & Id
        End Get
    End Property

    Public Sub ChangeAntennaConfig()
        ' Antenna changes made through SetAntennaConfiguration reach the reader only when this
        ' queued command rebuilds the ROSpec.
        Call mCommandQueue.Enqueue(New CtrlEvent(CtrlEventId.ChangeConfigSettings))
    End Sub

    Public Sub ClearAntennaConfiguration()
        ' Unlike the command methods, this changes mAntennaConfig directly on the caller's thread.
        Call mAntennaConfig.Clear()
    End Sub
    Public Function IsValidAntennaId(AntennaId As Integer) As Boolean
        ' Ids are 1-based and limited by mNumAntennas. Before InitDevice has run, mNumAntennas is
        ' 0, so every id is rejected.
        Return 1 <= AntennaId AndAlso AntennaId <= mNumAntennas
    End Function
    ''' <summary>
    ''' An existing entry is updated in place and keeps its Active flag; a new entry starts
    ''' inactive. Nothing is sent to the reader and the id is not range-checked here.
    ''' </summary>
    Public Sub SetAntennaConfiguration(AntennaId As Integer, Enabled As Boolean, TxPower_dBm As Double, RxSensitivity_dBm As Integer)
        If mAntennaConfig.ContainsKey(AntennaId) Then
            mAntennaConfig(AntennaId).Enabled = Enabled
            mAntennaConfig(AntennaId).TxPower_dBm = TxPower_dBm
            mAntennaConfig(AntennaId).RxSensitivity_dBm = RxSensitivity_dBm
        Else
            Call mAntennaConfig.Add(AntennaId, New AntennaControl(Enabled, False, TxPower_dBm, RxSensitivity_dBm))
        End If

    End Sub

    ''' <summary>
    ''' An unknown id returns 0, which looks the same as an antenna configured at 0 dBm.
    ''' </summary>
    Public Function GetAntennaTxPower(AntennaId As Integer) As Double
        If mAntennaConfig.ContainsKey(AntennaId) Then
            Return mAntennaConfig(AntennaId).TxPower_dBm
        Else
            Return 0
        End If
    End Function
    Public Function GetAntennaRxSensitivity(AntennaId As Integer) As Integer
        If mAntennaConfig.ContainsKey(AntennaId) Then
            Return mAntennaConfig(AntennaId).RxSensitivity_dBm
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Builds a new list of AntennaConfig snapshots in ascending id order; later edits to
    ''' mAntennaConfig do not change it.
    ''' </summary>
    Public Function GetAntennaList() As List(Of AntennaConfig)
        Dim output As List(Of AntennaConfig) = New List(Of AntennaConfig)

        For Each antennaInfo As KeyValuePair(Of Integer, AntennaControl) In mAntennaConfig
            Call output.Add(New AntennaConfig(antennaInfo.Key, antennaInfo.Value.TxPower_dBm, antennaInfo.Value.RxSensitivity_dBm, antennaInfo.Value.Enabled))
        Next

        Return output

    End Function
    '' <summary>
    '' Configure this control instance with specified mode, search, and session values, passed as
    ''     integer values. See Impinj MultiReaderMode Help document
    '' </summary>
    '' <param name="ReaderMode">Enumerated mode parameters 1000, 1002, 1003, 1004</param>
    '' <param name="Session">Enumerated mode parameters 0-3</param>
    '' <param name="SearchMode">Enumerated mode parameters 0-3 (see definitions at the top of this file)</param>
    '' <remarks>Use value 1003 for highest read rate, intended for portals reading baggage (often allows reading tags on bags moving at 1.5m/s)</remarks>
    Public Sub SetRFIDConfig(ReaderMode As RFIDMode.RFIDModeIdentifier, Session As RFIDMode.RFIDSession, SearchMode As RFIDMode.RFIDSearchMode)
        ' The three fields are written first, and the queued ChangeConfigSettings then makes the
        ' worker build a new ROSpec from them.
        mConfig.ReaderMode = ReaderMode
        mConfig.Session = Session
        mConfig.SearchMode = SearchMode
        Call mCommandQueue.Enqueue(New CtrlEvent(CtrlEventId.ChangeConfigSettings))
    End Sub
    Public Function GetRFIDConfig() As RFIDMode
        ' Returns a copy, so the caller's changes take effect only through SetRFIDConfig.
        Return New RFIDMode(mConfig)
    End Function
    '---------------------------------------------------------------------------
    '                             Control Commands
    '---------------------------------------------------------------------------
    Public Sub EnableRead()
        ' Asynchronous; the outcome appears later as a StatusChange to Running or to Faulted.
        Call mCommandQueue.Enqueue(New CtrlEvent(CtrlEventId.EnableRead))
    End Sub

    Public Sub DisableRead()
        Call mCommandQueue.Enqueue(New CtrlEvent(CtrlEventId.DisableRead))
    End Sub
    ''' <summary>
    ''' Returns True once the worker has processed a DisableRead, whether or not deleting the specs
    ''' succeeded. Commands are drained only while connected, so during a reconnect the wait can run
    ''' out its default 1500 ms.
    ''' </summary>
    Public Function DisableReadWithWait(Optional Timeout_ms As Integer = 1500) As Boolean
        Dim completed As Boolean = False
        Call DisableRead()
        If mReadDisabled.WaitOne(Timeout_ms, False) Then
            completed = True
        Else
            AppLogger.LogMsgUncond(LogLevel.Warning, "Disable with wait failed - Timeout")
        End If

        Return completed
    End Function

#End Region

    '************************************************************************************************
    'region Thread Main
    '************************************************************************************************
#Region "Thread Main"

    ''' <summary>
    ''' Worker loop: reconnect when the link is down, otherwise run all pending commands, then a
    ''' bounded batch of tag reports, then wait for new work. The loop exits only on shutdown.
    ''' </summary>
    Protected Overrides Sub ThreadMain()
        Dim bShutdown As Boolean
        ' WaitAny returns the array index of the handle that fired, so this order must match the
        ' Case values below: 0 shutdown, 1 commands, 2 tag reports.
        Dim [handles] As WaitHandle() = New WaitHandle() {Me.ShutdownEvent, Me.mCommandQueue.WaitDequeue, Me.mTagEventQueue.WaitDequeue}
        Dim nWait As Integer = -1
        Dim nCount As Integer = 0
        Const MaxRxMessagesBeforeLoop As Integer = 100
        bShutdown = False

        Do
            Try

                ' Besides detecting shutdown, this 100 ms wait slows each pass, including
                ' reconnect retries that fail fast.
                If Me.ShutdownEvent.WaitOne(100, False) Then

                    bShutdown = True

                ElseIf IsConnected = False Then
                    AppLogger.LogMsg(LogLevel.Debug_, "Device is not connected, restarting connection.")
                    Call InitiateConnection()

                Else
                    ' All queued commands run before any tag reports, so an enable, disable or
                    ' configuration change is in effect before further reports are handled.
                    nCount = 0
                    Do While mCommandQueue.IsEmpty = False
                        Call ProcessCommand(mCommandQueue.Dequeue())
                    Loop

                    'Throttle the tag messages - Dequeue and process at least one, loop back at most 100
                    Do While mTagEventQueue.IsEmpty = False AndAlso nCount <= MaxRxMessagesBeforeLoop
                        ' nCount starts at 0 and the limit test is "<= 100", so at most 101 report
                        ' lists are handled per pass; the rest wait for the next pass so commands
                        ' are not starved.
                        Call HandleTagReport(mTagEventQueue.Dequeue())
                        nCount += 1
                    Loop

                    ' Blocks until shutdown, a command or a report arrives, or mWakeupInterval
                    ' milliseconds pass.
                    nWait = WaitHandle.WaitAny([handles], mWakeupInterval, False)
                    Select Case nWait
                        ' No action here; the WaitOne at the top of the loop sees the event on the
                        ' next pass and ends the loop.
                        Case 0 'ShutdownEvent
                            'Stay in the loop until shutdown completed
                        Case 1  'CommandQueue
                        Case 2 'TagEventQueue
                        ' A full interval with no traffic makes the loop ask the reader for its
                        ' supported version as a liveness check. On failure, entering Faulted
                        ' already closes the connection, so the extra CloseConnection finds no
                        ' LLRPComm and only raises ConnectionStatusChanged(False) again. The next
                        ' pass then reconnects.
                        Case WaitHandle.WaitTimeout 'Wakeup
                            If mLLRPComm IsNot Nothing Then
                                Dim major As UShort = 0, minor As UShort = 0
                                If mLLRPComm.GetSupportedVersion(major, minor) = False Then
                                    AppLogger.LogMsg(LogLevel.Debug_, "GetSupportedVersion() failed, reader connection failure")
                                    Call ChangeState(CtrlState.Faulted)
                                    Call CloseConnection()

                                End If
                            End If
                        Case Else

                    End Select

                End If
            Catch ex As Exception
                ' Any exception marks the controller Faulted, which closes the connection, and the
                ' loop keeps running so the next pass reconnects.
                Call ChangeState(CtrlState.Faulted)
                AppLogger.LogMsg(LogLevel.Error, "***** EXCEPTION in LLRP threadmain: {0}", ex.Message & ex.ToString)
            End Try

        Loop Until bShutdown

        ' After shutdown the reader is reset and disconnected before Stopped is announced.
        Call CloseConnection()
        Call ChangeState(CtrlState.Stopped)

    End Sub

#End Region

    '************************************************************************************************
    'region Thread Message Handlers
    '************************************************************************************************
#Region "Thread Message Handlers"

    ''' <summary>
    ''' mReadEnabled is updated before the reader call, so a failed enable or disable still records
    ''' the requested state, and InitiateConnection applies it after the next reconnect.
    ''' </summary>
    Private Sub ProcessCommand(c As CtrlEvent)
        Select Case c.EventId
            Case CtrlEventId.ChangeConfigSettings
                ' A False result here always ends in Faulted. If HandleChangeAntennaSettings
                ' already switched to Faulted itself, this second call does nothing.
                If HandleChangeAntennaSettings() = False Then
                    Call ChangeState(CtrlState.Faulted)
                End If
            Case CtrlEventId.EnableRead
                mReadEnabled = True
                If Me.HandleEnableRead() Then
                    Call ChangeState(CtrlState.Running)
                Else
                    Call ChangeState(CtrlState.Faulted)
                End If
            Case CtrlEventId.DisableRead
                ' Idle also makes HandleTagReport discard any reports still arriving.
                mReadEnabled = False
                If HandleDisableRead() Then
                    Call ChangeState(CtrlState.Idle)
                Else
                    Call ChangeState(CtrlState.Faulted)
                End If
            Case CtrlEventId.ReaderFault
                Call ChangeState(CtrlState.Faulted)
            Case Else

        End Select

    End Sub

    '''' <summary>
    '''' Update the current state, perform any necessary state exit actions, execute state transition
    '''' action, and perform any necessary state entry actions.
    '''' </summary>
    '''' <param name="NewState">New state</param>
    Protected Sub ChangeState(NewState As CtrlState)
        ' Repeating the current state runs no exit or entry action and raises no event.
        If Me.mCurState = NewState Then
            Exit Sub
        End If

        Try
            ' Order matters: the exit action sees the old state, mPrevState records it, then the
            ' entry action runs for the new state. An exception is logged and the event below is
            ' still raised.
            Call OnStateExit(Me.mCurState)
            Me.mPrevState = Me.mCurState
            Me.mCurState = NewState
            Call OnStateEntry(Me.mCurState)

        Catch ex As Exception
            Call AppLogger.LogMsg(LogLevel.Error, "***** EXCEPTION in LLRP Change State EXCEPTION: {0}", ex)

        End Try
        RaiseEvent StatusChange(Me, NewState)
    End Sub

    Protected Sub OnStateEntry(EnteringState As CtrlState)
        Try
            Select Case EnteringState

                Case CtrlState.Faulted
                    ' Closing here leaves IsConnected False, which is what makes ThreadMain start
                    ' a new connection on its next pass.
                    Call CloseConnection()
                Case CtrlState.Initializing
                Case CtrlState.Idle
                Case CtrlState.Running
                Case CtrlState.Stopped

            End Select
        Catch ex As Exception
            Call AppLogger.LogMsg(LogLevel.Error, "***** EXCEPTION in LLRP on state entry: {0}", ex)

        End Try
    End Sub
    Protected Sub OnStateExit(ExitingState As CtrlState)
        Try
            Select Case ExitingState
                Case CtrlState.Initializing
                Case CtrlState.Idle
                Case CtrlState.Running
                Case CtrlState.Stopped
                Case CtrlState.Faulted
            End Select
        Catch ex As Exception
            Call AppLogger.LogMsg(LogLevel.Error, "***** EXCEPTION in LLRP on state exit: {0}", ex)

        End Try

    End Sub

#End Region

    '************************************************************************************************
    'region Class Methods 
    '************************************************************************************************
#Region "Class Methods"

    ''' <summary>
    ''' Connects and initialises the reader, then settles into Running or Idle. Without an IP
    ''' address, or when the connection attempt fails, the state goes to Faulted and the thread
    ''' sleeps one second before the loop retries.
    ''' </summary>
    Private Sub InitiateConnection()
        Try

            Call ChangeState(CtrlState.Initializing)

            Dim success As Boolean = False

            If String.IsNullOrEmpty(mIPAddress) = False Then
                success = OpenNetworkConnection(mIPAddress)
            End If
            If success = False Then
                Call ChangeState(CtrlState.Faulted)
                Call Thread.Sleep(1000)
            Else
                If InitDevice() = False Then
                    ' A failed initialisation closes the link but leaves the state at Initializing
                    ' until the next attempt.
                    Call CloseConnection()
                Else
                    mWasConnected = True
                    RaiseEvent ConnectionStatusChanged(True)
                    ' Restores the read state that was requested before the connection was lost.
                    If mReadEnabled Then
                        Call ChangeState(CtrlState.Running)
                    Else
                        Call ChangeState(CtrlState.Idle)
                    End If
                End If

            End If

        Catch ex As Exception
            ' The state stays as last set. A connection left open by a failed initialisation is
            ' closed, so the main loop retries on its next pass while IsConnected is False.
            AppLogger.LogMsg(LogLevel.Warning, "Connection failed  {0}", ex)
            If IsConnected Then Call CloseConnection()

        End Try
    End Sub

    ''' <summary>
    ''' Creates LLRPComm only when none exists and wires its three callbacks once. An existing
    ''' object is disconnected and reused with its handlers still attached. The result is whatever
    ''' ConnectAndWait reports.
    ''' </summary>
    Private Function OpenNetworkConnection(IpAddress As String) As Boolean
        If mLLRPComm Is Nothing Then
            mLLRPComm = New LLRPComm
            AddHandler mLLRPComm.OnRoAccessReportReceived, AddressOf mLLRPComm_OnROAccessReportReceived
            AddHandler mLLRPComm.OnReaderEventNotification, AddressOf mLLRPComm_OnReaderEventNotification
            AddHandler mLLRPComm.OnKeepAlive, AddressOf mLLRPComm_OnKeepAlive
        Else
            Call mLLRPComm.Disconnect()
        End If

        Return Me.mLLRPComm.ConnectAndWait(IpAddress)

    End Function

    Private Sub CloseConnection()
        ' Raised first and unconditionally, so listeners hear False even when there was no
        ' connection.
        RaiseEvent ConnectionStatusChanged(False)
        If mLLRPComm IsNot Nothing Then
            ' Handlers are removed before the reset, so reports produced while shutting down are
            ' no longer queued.
            RemoveHandler mLLRPComm.OnRoAccessReportReceived, AddressOf mLLRPComm_OnROAccessReportReceived
            RemoveHandler mLLRPComm.OnReaderEventNotification, AddressOf mLLRPComm_OnReaderEventNotification
            RemoveHandler mLLRPComm.OnKeepAlive, AddressOf mLLRPComm_OnKeepAlive

            If mLLRPComm.IsConnected Then
                ' Resetting before disconnecting stops the reader from continuing to run the
                ' inventory spec after the link is gone.
                Call ResetDevice()
                Call mLLRPComm.Disconnect()
            End If

            ' Dropping the object forces OpenNetworkConnection to build a fresh one with newly
            ' attached handlers.
            mLLRPComm = Nothing

        End If

    End Sub

    '''' <summary>
    ''''  Initialize the reader, query its capabilities and gather control info
    '''' </summary>
    Protected Function InitDevice() As Boolean
        ' Cleared first so the antenna check below fails unless this connection's capabilities
        ' reply reports antennas. Each later step runs only after the previous one succeeded, so
        ' the first failure stops the sequence.
        mNumAntennas = 0

        Dim success As Boolean = ResetDevice()
        If success Then
            success = EnableImpinjExtensions()
        End If
        If success Then
            success = GetReaderCapabilities()
        End If
        If success Then
            success = GetReaderIdentification()
        End If
        If success Then
            ' Requires at least one antenna and at least one transmit power entry; the
            ' power-to-index lookups in SetReaderConfiguration and BuildAntennaConfiguration rely
            ' on that table.
            success = (mNumAntennas > 0 AndAlso mTxPowerList.Count > 0)
        End If
        If success Then
            success = SetReaderConfiguration()
        End If
        If success Then
            success = mLLRPComm.EnableEventsAndReports
        End If

        Return success
    End Function


    ''' <summary>
    ''' Factory reset, then DeleteROSpec(0); in LLRP an id of 0 selects all ROSpecs. The delete is
    ''' skipped if the reset fails.
    ''' </summary>
    Protected Function ResetDevice() As Boolean
        Dim success As Boolean = mLLRPComm.ResetToFactoryDefaults()
        If success Then
            success = mLLRPComm.DeleteROSpec(0)
        Else
            AppLogger.LogMsg(LogLevel.Debug_, "Failed to reset reader to factory defaults")
        End If

        Return success
    End Function

    ''' <summary>
    ''' Sends the Impinj enable-extensions message. Success requires a reply of exactly the expected
    ''' response type with status M_Success. A reply of another type returns False without logging,
    ''' an ERROR_MESSAGE is logged with its status, and no reply at all is logged as an error.
    ''' </summary>
    Protected Function EnableImpinjExtensions() As Boolean
        Dim rsp As Message
        Dim err As ERROR_MESSAGE
        Dim iErp As IMPINJ_ENABLE_EXTENSIONS
        Dim success As Boolean = False
        Dim response As IMPINJ_ENABLE_EXTENSIONS_RESPONSE

        iErp = New IMPINJ_ENABLE_EXTENSIONS(0)
        rsp = Nothing
        err = Nothing

        Call mLLRPComm.SendMessage(iErp, rsp, err)

        If rsp IsNot Nothing Then
            response = TryCast(rsp, IMPINJ_ENABLE_EXTENSIONS_RESPONSE)
            If response IsNot Nothing Then
                If response.LLRPStatus.StatusCode = StatusCode.M_Success Then
                    success = True
                Else
                    AppLogger.LogMsg(LogLevel.Warning, "Impinj Extensions Disabled {0}", response.LLRPStatus.ToString)
                End If
            End If
        ElseIf err IsNot Nothing Then
            AppLogger.LogMsg(LogLevel.Warning, "Error response from IMPINJ_ENABLE_EXTENSIONS {0}, {1} {2}", CUShort(err.LLRPStatus.StatusCode), err.LLRPStatus.StatusCode.ToString(), err.LLRPStatus.ErrorDescription)
        Else
            AppLogger.LogMsg(LogLevel.Error, "Failed to set configuration")
        End If

        Return success

    End Function

    ''' <summary>
    ''' Reads the Identification parameter into mId. MAC addresses are joined with ":", EPC ids
    ''' become "EPC[&lt;bits&gt;] - &lt;bytes&gt;" with bits = entry count × 8 (12 entries gives
    ''' EPC[96]), and other types are joined with "-".
    ''' </summary>
    Protected Function GetReaderIdentification() As Boolean
        Dim success As Boolean
        Dim params As List(Of Parameter) = Nothing

        If mLLRPComm.GetReaderConfig(GetReaderConfigRequestedData.Identification, params, 0, 0, 0) Then
            For Each param As Parameter In params
                Select Case param.Type
                    Case ParameterType.Identification
                        With DirectCast(param, Identification)
                            Select Case .IDType
                                Case IdentificationType.MACAddress
                                    mId = ArrayEx.AsString(.ReaderID.ToArray, "", ":")
                                Case IdentificationType.EPC
                                    mId = String.Format("EPC[{0}] - {1}", .ReaderID.Count * 8, ArrayEx.AsString(.ReaderID.ToArray, "", ""))
                                Case Else
                                    mId = ArrayEx.AsString(.ReaderID.ToArray, "", "-")
                            End Select
                        End With
                End Select
            Next

            ' Success does not depend on an Identification parameter being present; without one,
            ' mId keeps its earlier value.
            success = True
        Else
            AppLogger.LogMsg(LogLevel.Error, "Failed to get reader capabilities")
            success = False

        End If

        Return success

    End Function

    Protected Function GetReaderCapabilities() As Boolean
        ' Clearing first keeps a reconnect from mixing table entries from an earlier session or
        ' reader.
        mTxPowerList.Clear()
        mRxSensitivityList.Clear()

        Dim success As Boolean
        Dim params As List(Of Parameter) = Nothing

        If mLLRPComm.GetReaderCapabilities(GetReaderCapabilitiesRequestedData.All, params) Then
            For Each param As Parameter In params
                Select Case param.Type
                    Case ParameterType.GeneralDeviceCapabilities

                        With DirectCast(param, GeneralDeviceCapabilities)
                            mMfrNameCode = .DeviceManufacturerName
                            mModelNameCode = .ModelName
                            mFirmwareVersion = .ReaderFirmwareVersion
                            ' The reported antenna count is capped by MAX_ANTENNAS, e.g. 4 stays 4
                            ' and 32 becomes 18.
                            mNumAntennas = Math.Min(CInt(.MaxNumberOfAntennaSupported), MAX_ANTENNAS)

                            For Each subParam As Parameter In .SubParameters
                                ' Receive sensitivity entries come from subparameters of
                                ' GeneralDeviceCapabilities, while transmit power entries are
                                ' nested under RegulatoryCapabilities and UHFBandCapabilities
                                ' below.
                                If subParam.Type = ParameterType.ReceiveSensitivityTableEntry Then
                                    With DirectCast(subParam, ReceiveSensitivityTableEntry)
                                        mRxSensitivityList.Add(.Index, .ReceiveSensitivityValue)
                                    End With
                                End If
                            Next
                        End With

                    Case ParameterType.RegulatoryCapabilities

                        With DirectCast(param, RegulatoryCapabilities)

                            For Each subParam As Parameter In .SubParameters
                                If subParam.Type = ParameterType.UHFBandCapabilities Then

                                    With DirectCast(subParam, UHFBandCapabilities)

                                        For Each bandParam As Parameter In .SubParameters
                                            If bandParam.Type = ParameterType.TransmitPowerLevelTableEntry Then
                                                With DirectCast(bandParam, TransmitPowerLevelTableEntry)
                                                    mTxPowerList.Add(.Index, .TransmitPowerValue)
                                                End With
                                            End If
                                        Next 'TxPower subparams
                                    End With 'UHFBandCapabilities

                                End If
                            Next 'Band subparams

                        End With 'RegulatoryCapabilities

                    Case ParameterType.Custom
                        Select Case DirectCast(param, CustomParameter).ParameterSubtype
                            ' A custom parameter with subtype 29 is cast to ImpinjDetailedVersion
                            ' and stored for SerialNumber; any other custom subtype is ignored.
                            Case 29
                                mRdrCap.DetailedVersion = DirectCast(param, ImpinjDetailedVersion)
                        End Select

                    Case ParameterType.C1G2LLRPCapabilities

                    Case ParameterType.LLRPCapabilities
                    Case Else


                End Select
            Next

            success = True
        Else
            AppLogger.LogMsg(LogLevel.Error, "Failed to get reader capabilities")
            success = False
        End If

        Return success
    End Function

    ''' <summary>
    ''' Sends SET_READER_CONFIG without a factory reset. Buffer-level warnings, reader exceptions
    ''' and antenna events are reported, while ROSpec and AISpec events are switched off. A baseline
    ''' AntennaConfiguration is included for antenna id 0, which in LLRP applies to all antennas.
    ''' Its inventory settings are fixed (AutoSet mode, session 1, tag population 36, Dual_Target)
    ''' and do not read mConfig; BuildROSpec later supplies per-antenna settings from mConfig for
    ''' the actual inventory.
    ''' </summary>
    Protected Function SetReaderConfiguration() As Boolean
        Dim rrs As ReaderEventNotificationSpec
        Dim MyAntenna_TxPower As UInt16
        Dim ac As AntennaConfiguration
        Dim ptCmd1 As C1G2InventoryCommand
        Dim rospec As SET_READER_CONFIG

        rrs = New ReaderEventNotificationSpec
        rrs.EventNotificationState.Add(New EventNotificationState(NotificationEventType.ROSpecEvent, False))
        rrs.EventNotificationState.Add(New EventNotificationState(NotificationEventType.ReportBufferLevelWarningEvent, True))
        rrs.EventNotificationState.Add(New EventNotificationState(NotificationEventType.ReaderExceptionEvent, True))
        rrs.EventNotificationState.Add(New EventNotificationState(NotificationEventType.AISpecEvent, False))
        rrs.EventNotificationState.Add(New EventNotificationState(NotificationEventType.AntennaEvent, True))

        ' Converts the class-level dBm setting to the reader's power table index, since
        ' RFTransmitter takes an index rather than dBm.
        MyAntenna_TxPower = Me.mTxPowerList.GetTxPowerIndex(mTxPower_dBm)
        Dim MyAntenna_RxSens As UInt16 = mRxSensitivityList.GetRxSensitivityIndex(mRxSensitivity_dBm)

        ac = New AntennaConfiguration(0)
        ac.RFReceiver.Add(New RFReceiver(1))
        ac.RFTransmitter.Add(New RFTransmitter(1, 0, MyAntenna_TxPower))

        ptCmd1 = New C1G2InventoryCommand(False)
        ptCmd1.SubParameters.Add(New C1G2RFControl(CUShort(RFIDMode.RFIDModeIdentifier.AutoSet), 0))
        ptCmd1.SubParameters.Add(New C1G2SingulationControl(1, 36, 0))
        ptCmd1.SubParameters.Add(New ImpinjInventorySearchMode(ImpinjInventorySearchType.Dual_Target))
        ac.AirProtocolInventoryCommandSettings.Add(ptCmd1)

        rospec = New SET_READER_CONFIG(0, False)
        rospec.SubParameters.Add(rrs)
        rospec.SubParameters.Add(ac)

        Dim rsp As Message = Nothing
        Dim err As ERROR_MESSAGE = Nothing
        Call mLLRPComm.SendMessage(rospec, rsp, err)

        ' Same reply handling as EnableImpinjExtensions: only a SET_READER_CONFIG_RESPONSE with
        ' M_Success counts as success.
        Dim success As Boolean = False
        If rsp IsNot Nothing Then
            Dim response As SET_READER_CONFIG_RESPONSE = TryCast(rsp, SET_READER_CONFIG_RESPONSE)
            If response IsNot Nothing Then
                If response.LLRPStatus.StatusCode = StatusCode.M_Success Then
                    success = True
                Else
                    AppLogger.LogMsg(LogLevel.Warning, "Reader configuration rejected {0}", response.LLRPStatus.ToString)
                End If
            End If
        ElseIf err IsNot Nothing Then
            AppLogger.LogMsg(LogLevel.Warning, "Error response from SET_READER_CONFIG {0}, {1} {2}", CUShort(err.LLRPStatus.StatusCode), err.LLRPStatus.StatusCode.ToString(), err.LLRPStatus.ErrorDescription)
        Else
            AppLogger.LogMsg(LogLevel.Error, "Failed to set reader configuration")
        End If

        Return success
    End Function

    ''' <summary>
    ''' Deletes all AccessSpecs and then all ROSpecs (id 0 means all), trying both even if the first
    ''' fails. The result reflects only the ROSpec delete. With no LLRPComm it returns True, so
    ''' callers still go on to build a spec.
    ''' </summary>
    Protected Function DeleteAllSpecs() As Boolean
        Dim success As Boolean = False

        If mLLRPComm IsNot Nothing Then
            success = mLLRPComm.DeleteAccessSpec(0)
            If success = False Then
                AppLogger.LogMsg(LogLevel.Debug_, "Failed to delete AccessSpecs")
            End If
            success = mLLRPComm.DeleteROSpec(0)
            If success = False Then
                AppLogger.LogMsg(LogLevel.Debug_, "Failed to delete ROSpecs")
            End If
            Return success
        Else
            Return True
        End If
    End Function

    '''' <summary>
    '''' Set the RF configuration on a particular antenna.
    '''' </summary>
    Protected Function BuildAntennaConfiguration(AntennaId As UInt16, TxPower_dBm As Double, RxSensitivity_dBm As Integer, C1G2IC As C1G2InventoryCommand) As AntennaConfiguration
        ' Requested values are first passed through the tables' FindClosest lookups and then
        ' converted to table indices, so RFReceiver and RFTransmitter carry indices, not dBm. The
        ' transmitter uses hop table 1 and channel 0.
        TxPower_dBm = mTxPowerList.FindClosestTxPower(TxPower_dBm)
        RxSensitivity_dBm = mRxSensitivityList.FindClosestRxSensitivity(RxSensitivity_dBm)

        Dim AntennaConfig As AntennaConfiguration = New AntennaConfiguration(AntennaId)
        AntennaConfig.RFReceiver.Add(New RFReceiver(mRxSensitivityList.GetRxSensitivityIndex(RxSensitivity_dBm)))
        AntennaConfig.RFTransmitter.Add(New RFTransmitter(1, 0, mTxPowerList.GetTxPowerIndex(TxPower_dBm)))
        AntennaConfig.AirProtocolInventoryCommandSettings.Add(C1G2IC)

        Return AntennaConfig
    End Function

    ''' <summary>
    ''' Build a simple ROSpec with an immediate start trigger and a null stop trigger. Get the RF
    ''' C1G2InventoryCommand and add it to the spec. Add an AISpec covering each enabled antenna
    ''' with properly configured RFTransmitter and RFReceiver objects. Configure the ROReportSpec
    ''' to trigger a report upon the end of each AISpec.
    ''' </summary>
    ''' <returns>A new, simple ROSpec based on the current configuration parameters</returns>
    Protected Function BuildROSpec(Config As RFIDMode) As ROSpec

        Dim roSpec As ROSpec

        ' Setup ROBoundarySpec : start trigger, stop trigger
        Dim rospecBound As ROBoundarySpec = New ROBoundarySpec()
        ' Immediate start means the spec runs as soon as it is enabled; the Null stop trigger
        ' keeps it running until it is disabled or deleted.
        rospecBound.ROSpecStartTrigger = New ROSpecStartTrigger(ROSpecStartTriggerType.Immediate)
        rospecBound.ROSpecStopTrigger = New ROSpecStopTrigger(ROSpecStopTriggerType.Null, 0)

        'Define an AIStop trigger, but use it set to the null option
        Dim aistoptrigger As AISpecStopTrigger = New AISpecStopTrigger(AISpecStopTriggerType.Null, 0)

        Dim ic As C1G2InventoryCommand
        ic = New C1G2InventoryCommand(False)
        ic.SubParameters.Add(New C1G2RFControl(CUShort(Config.ReaderMode), 0))
        ' Session comes from Config, and the tag population estimate is 300, unlike the 36 used in
        ' SetReaderConfiguration.
        ic.SubParameters.Add(New C1G2SingulationControl(CByte(Config.Session), 300, 0))

        'Set the search mode
        Select Case Config.SearchMode
            Case RFIDMode.RFIDSearchMode.Dual_Target
                ic.SubParameters.Add(New ImpinjInventorySearchMode(ImpinjInventorySearchType.Dual_Target))
            Case RFIDMode.RFIDSearchMode.Reader_Selected
                ic.SubParameters.Add(New ImpinjInventorySearchMode(ImpinjInventorySearchType.Reader_Selected))
            Case RFIDMode.RFIDSearchMode.Single_Target
                ic.SubParameters.Add(New ImpinjInventorySearchMode(ImpinjInventorySearchType.Single_Target))
            Case RFIDMode.RFIDSearchMode.Single_Target_With_Suppression
                ic.SubParameters.Add(New ImpinjInventorySearchMode(ImpinjInventorySearchType.Single_Target_With_Suppression))
            ' Any SearchMode value outside the four enum members falls back to Reader_Selected.
            Case Else
                ic.SubParameters.Add(New ImpinjInventorySearchMode(ImpinjInventorySearchType.Reader_Selected))
        End Select


        Dim aispec As New AISpec()
        Dim Antennaconfig As InventoryParameterSpec
        ' A single Gen2 InventoryParameterSpec with id 1 holds every enabled antenna's
        ' configuration, and all of them share the same inventory command object ic.
        Antennaconfig = New InventoryParameterSpec(1, AirProtocols.EPCGlobalClass1Gen2)
        ' Only Enabled antennas are included; with none enabled, the AISpec has an empty antenna
        ' list.
        For Each kvp In Me.mAntennaConfig
            If kvp.Value.Enabled = True Then
                aispec.AntennaIDs.Add(CUShort(kvp.Key))
                Antennaconfig.SubParameters.Add(BuildAntennaConfiguration(CUShort(kvp.Key), kvp.Value.TxPower_dBm, kvp.Value.RxSensitivity_dBm, ic))
            End If
        Next
        aispec.SubParameters.Add(aistoptrigger)
        aispec.SubParameters.Add(Antennaconfig)


        ' Reports include antenna id, peak RSSI and AccessSpec id, which HandleTagReport reads;
        ' timestamps, channel, seen count and spec ids are left out.
        Dim tagReportContentSelector As TagReportContentSelector
        tagReportContentSelector = New TagReportContentSelector()
        tagReportContentSelector.EnableAccessSpecID = True
        tagReportContentSelector.EnableAntennaID = True
        tagReportContentSelector.EnableChannelIndex = False
        tagReportContentSelector.EnableFirstSeenTimestamp = False
        tagReportContentSelector.EnableInventoryParameterSpecID = False
        tagReportContentSelector.EnableLastSeenTimestamp = False
        tagReportContentSelector.EnablePeakRSSI = True
        tagReportContentSelector.EnableROSpecID = False
        tagReportContentSelector.EnableSpecIndex = False
        tagReportContentSelector.EnableTagSeenCount = False

        Dim c1g2EpcMemorySelector As C1G2EPCMemorySelector
        ' CRC off and PC bits on, so the C1G2PC parameter arrives and HandleTagReport can pass
        ' pcBits to EPCEncodingFactory.
        c1g2EpcMemorySelector = New C1G2EPCMemorySelector(False, True)
        tagReportContentSelector.SubParameters.Add(c1g2EpcMemorySelector)

        ' Set the trigger to report upon N tags or at the end of each AISpec
        Dim Reports As ImpinjTagReportContentSelector
        Reports = New ImpinjTagReportContentSelector()

        Dim spec As ROReportSpec
        ' With N = 1, the reader sends a report for every tag observed.
        spec = New ROReportSpec(ROReportTriggerType.Upon_N_Tags_Or_End_Of_AISpec, 1)
        spec.SubParameters.Add(tagReportContentSelector)
        spec.SubParameters.Add(Reports)

        ' Created Disabled with priority 0, so callers must add it with AddROSpec and then call
        ' EnableROSpec before any tags are reported.
        roSpec = New ROSpec(ROSPEC_ID, 0, ROSpecState.Disabled)
        roSpec.SubParameters.Add(rospecBound)
        roSpec.SubParameters.Add(aispec)
        roSpec.SubParameters.Add(spec)
        Return roSpec

    End Function

    '************************************************************************************************
    'region Thread Message Handlers 
    '************************************************************************************************

    Protected Sub HandleTagReport(TRDList As List(Of TagReportData))
        ' Converts one batch of TagReportData into TagActivity items and raises them together
        ' through HandleProductTags, but only while Running. A Nothing list is logged and ignored.
        If TRDList Is Nothing Then
            AppLogger.LogMsg(LogLevel.Error, "NULL object passed")
            Exit Sub
        End If

        Try
            Dim antennaId As UShort
            Dim pcBits As UShort = 0
            Dim arrEpcWords As UShort() = Nothing
            Dim rssi As SByte = 0
            Dim tagActivityList As List(Of TagActivity) = New List(Of TagActivity)

            For Each tagReportData As TagReportData In TRDList
                ' Reset for every tag, so an antenna, RSSI, PC bits or EPC from the previous tag
                ' never carries over; a tag whose report omits AntennaID gets antenna 0.
                antennaId = 0
                pcBits = 0
                arrEpcWords = Nothing
                rssi = 0
                For Each param As Parameter In tagReportData.SubParameters
                    Select Case param.Type
                        Case ParameterType.AntennaID
                            antennaId = CType(param, AntennaID).AntennaID

                        ' EPC96 and EPCData both produce the EPC as 16-bit words. A failure to
                        ' read one is logged and leaves arrEpcWords Nothing, so that tag is
                        ' skipped.
                        Case ParameterType.EPC96
                            Try
                                arrEpcWords = CType(param, EPC96).EPCAsWords
                                AppLogger.LogMsg(LogLevel.Debug_, "Received Tag EPC96[Length:{0}] {1}", arrEpcWords.Length.ToString, param.GetXml())
                            Catch ex As Exception
                                AppLogger.LogMsg(LogLevel.Warning, "Exception attempting tag read: {0}", ex.Message & vbCrLf & ex.ToString)
                            End Try
                        Case ParameterType.EPCData
                            Try
                                arrEpcWords = CType(param, EPCData).EPCAsWords
                                AppLogger.LogMsg(LogLevel.Debug_, "Received Tag EPCData[Length:{0}] {1}", arrEpcWords.Length.ToString, param.GetXml())
                            Catch ex As Exception
                                AppLogger.LogMsg(LogLevel.Warning, "Exception attempting tag read: {0}", ex.Message & vbCrLf & ex.ToString)
                            End Try
                        Case ParameterType.PeakRSSI
                            rssi = CType(param, PeakRSSI).PeakRSSI

                        Case ParameterType.C1G2PC
                            'Not all readers send this param.
                            'If you need the pcbits, then check for availability and use this.
                            Try
                                pcBits = CType(param, C1G2PC).PCBits
                                AppLogger.LogMsg(LogLevel.Debug_, "Received Tag C1G2PC: {0}", pcBits.ToString)
                            Catch ex As Exception
                                AppLogger.LogMsg(LogLevel.Warning, "Exception attempting tag read: {0}", ex.Message & vbCrLf & ex.ToString)
                            End Try
                        Case ParameterType.AccessSpecID
                            Try
                                Dim accessSpec As AccessSpecID = TryCast(param, AccessSpecID)
                                If accessSpec IsNot Nothing Then
                                End If
                            Catch ex As Exception
                                AppLogger.LogMsg(LogLevel.Warning, "Exception attempting tag read: {0}", ex.Message & vbCrLf & ex.ToString)
                            End Try
                        Case ParameterType.Custom
                            Select Case CType(param, CustomParameter).ParameterSubtype

                                Case 1023

                            End Select

                    End Select
                Next
                Dim epcTag As EPCEncoding = Nothing

                ' A tag with no EPC words, or one the factory cannot decode, produces no
                ' TagActivity.
                If arrEpcWords IsNot Nothing AndAlso arrEpcWords.Length > 0 Then
                    Try
                        epcTag = EPCEncodingFactory.Create(pcBits, arrEpcWords)
                    Catch ex As Exception
                        AppLogger.LogMsg(LogLevel.Debug_, "Creating Brivevik Tag faulted - unrecogonized tagtype. Tag will be ignored")
                    End Try
                End If

                Select Case Me.mCurState
                    ' Return leaves the whole method, not just this tag, so when Idle the entire
                    ' batch is discarded. In states other than Idle and Running, tags are simply
                    ' not collected.
                    Case CtrlState.Idle
                        'Leave the tag data alone, Don't enqueue it
                        Return
                    Case CtrlState.Running

                        If epcTag IsNot Nothing Then
                            Call tagActivityList.Add(New TagActivity(epcTag, antennaId, rssi))
                        End If

                End Select

            Next

            ' The event fires once per batch and only when at least one tag decoded.
            Select Case mCurState
                Case CtrlState.Running
                    If tagActivityList.Count > 0 Then
                        Call HandleProductTags(tagActivityList)
                    End If
                Case Else

            End Select


        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Warning, "Exception attempting to handle tag report. {0}", ex.Message & vbCrLf & ex.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Replaces the reader's specs with a new ROSpec built from mConfig and mAntennaConfig. It is
    ''' enabled only when reading is wanted, so a change made while idle leaves the spec added but
    ''' disabled. A failed delete enters Faulted here and returns False.
    ''' </summary>
    Protected Function HandleChangeAntennaSettings() As Boolean
        Dim success As Boolean = False

        If DeleteAllSpecs() Then

            mROSpec = BuildROSpec(mConfig)
            success = mLLRPComm.AddROSpec(mROSpec)
            If success = False Then
                AppLogger.LogMsg(LogLevel.Debug_, "Problem Adding Spec")
            End If

        Else
            Call ChangeState(CtrlState.Faulted)
        End If

        If mReadEnabled AndAlso success Then

            success = mLLRPComm.EnableROSpec(Me.mROSpec.ROSpecID)

            If success = False Then
                AppLogger.LogMsg(LogLevel.Debug_, "problem enabling the spec - should be on to read")
            End If
        End If

        Return success

    End Function

    ''' <summary>
    ''' Deletes all specs, builds a fresh ROSpec, then adds and enables it; a failed delete returns
    ''' False. With no LLRPComm it returns True without contacting the reader, although the spec is
    ''' still built and stored in mROSpec.
    ''' </summary>
    Protected Function HandleEnableRead() As Boolean
        Dim success As Boolean = False
        If Me.DeleteAllSpecs() = True Then

            mROSpec = BuildROSpec(Me.mConfig)

            If Me.mLLRPComm IsNot Nothing Then

                success = mLLRPComm.AddROSpec(mROSpec)

                If success Then
                    success = Me.mLLRPComm.EnableROSpec(mROSpec.ROSpecID)
                    If success = False Then
                        AppLogger.LogMsg(LogLevel.Debug_, "problem enabling the spec - should be on to read")
                    End If
                Else
                    AppLogger.LogMsg(LogLevel.Debug_, "Problem Adding Spec")
                End If

            Else
                Return True
            End If
        End If

        Return success
    End Function

    Protected Function HandleDisableRead() As Boolean
        ' mReadDisabled is set even when the delete fails, so a DisableReadWithWait caller is
        ' released either way.
        Dim success As Boolean = DeleteAllSpecs()
        mReadDisabled.Set()
        Return success
    End Function

    Protected Sub HandleProductTags(TagList As List(Of TagActivity))
        ' Handlers run synchronously on the worker thread, so slow subscribers delay command
        ' processing and further reports.
        RaiseEvent TagObserved(Me, TagList)
    End Sub

    Protected Sub OnTagRead(TagAct As TagActivity)

    End Sub
    ''' <summary>
    ''' Deletes all ROSpecs and AccessSpecs without checking the results, signals mReadDisabled, and
    ''' always returns True; the request argument is not read.
    ''' </summary>
    Protected Function HandleCancelReadTagRequest(ReadTagReq As ReadTagRequest) As Boolean
        mLLRPComm.DeleteROSpec(0)
        mLLRPComm.DeleteAccessSpec(0)
        mReadDisabled.Set()
        Return True
    End Function
    '************************************************************************************************
    'endregion
    '************************************************************************************************


    '************************************************************************************************
    'region LLRP Message Event Handlers
    '************************************************************************************************

    '''' <summary>
    '''' Handle an incoming ROAccessReport messages.
    '''' </summary>
    '''' <param name="sender">The LLRPComm object that sent the message.</param>
    '''' <param name="ROAccessReport">The ROAccessReport message object containing the tag and status data.</param>
    Protected Sub mLLRPComm_OnROAccessReportReceived( _
     ByVal sender As LLRPComm, _
     ByVal ROAccessReport As RO_ACCESS_REPORT)
        ' Runs on LLRPComm's thread. It only queues the report's TagReportData list so that all
        ' parsing and event raising happen on the worker thread in ThreadMain.
        AppLogger.LogMsg(LogLevel.Debug_, "ROAcces Report received: {0}", ROAccessReport.GetXml)
        If ROAccessReport IsNot Nothing Then
            mTagEventQueue.Enqueue(ROAccessReport.TagReportData, ThreadSleep)
        End If
    End Sub

    '''' <summary>
    ''''  Handle an incoming ReaderEventNotification message.
    '''' </summary>
    '''' <param name="sender">The LLRPComm object that sent the message.</param>
    '''' <param name="ReaderEventNtfData">The ReaderEventNotificationData parameter to the message that contains the event information.</param>
    Protected Sub mLLRPComm_OnReaderEventNotification(ByVal sender As LLRPComm, _
      ByVal ReaderEventNtfData As ReaderEventNotificationData)
        ' Only logs the notification contents at Debug level; AISpec events are skipped to keep
        ' the log readable, and subparameter types not listed are logged through their ToString.
        AppLogger.LogMsg(LogLevel.Debug_, "ReaderEventNtfData Received, Sub Parameter count:  {0}", ReaderEventNtfData.SubParameters.Count.ToString)

        For Each subParam As Parameter In ReaderEventNtfData.SubParameters
            Dim msg As String = Nothing
            Select Case subParam.Type
                Case ParameterType.ROSpecEvent
                    With CType(subParam, ROSpecEvent)
                        msg = String.Format("ROSpecEvent - ROSpec:{0}  Event:{1}  Preempting:{2}", .ROSpecID, .EventType, .PreemptingROSpecID)
                        If .ROSpecID = Me.mROSpec.ROSpecID AndAlso .EventType = ROSpecEventType.End_Of_ROSpec Then
                        End If
                    End With

                Case ParameterType.AntennaEvent
                    With CType(subParam, AntennaEvent)
                        msg = String.Format("AntennaEvent - Id:{0}  Event:{1}", .AntennaID, .EventType)
                    End With

                Case ParameterType.ConnectionAttemptEvent
                    With CType(subParam, ConnectionAttemptEvent)
                        msg = String.Format("ConnectionAttemptEvent - Status = {0}", .Status)
                    End With

                Case ParameterType.ConnectionCloseEvent
                    With CType(subParam, ConnectionCloseEvent)
                        msg = String.Format("ConnectionCloseEvent")
                    End With

                Case ParameterType.AISpecEvent
                    'Let these go to bitty bin, they clutter the desired logs

                Case Else
                    msg = subParam.ToString
            End Select
            If msg IsNot Nothing Then
                AppLogger.LogMsg(LogLevel.Debug_, "Received Event Notification: {0}", msg)
            End If
        Next

    End Sub

    '''' <summary>
    '''' Handle an incoming Keepalive message.
    '''' </summary>
    '''' <param name="sender">The LLRPComm object that sent the message.</param>
    Protected Sub mLLRPComm_OnKeepAlive(ByVal sender As LLRPComm)
    End Sub

    '************************************************************************************************
    'endregion
    '************************************************************************************************

#End Region

#Region "Debug"

    ''' <summary>
    ''' Writes only section headers for general and regulatory capabilities, plus one line per UHF
    ''' band, to the debug output; other parameter types print nothing.
    ''' </summary>
    Protected Shared Sub DebugPrintReaderCapabilities(ByVal Caps As List(Of Parameter))
        For Each param As Parameter In Caps
            Select Case param.Type

                Case ParameterType.GeneralDeviceCapabilities
                    Call Debug.Print("IndyDB->GENERAL_DEVICE_CAPABILITIES")
                Case ParameterType.RegulatoryCapabilities
                    Dim rc As RegulatoryCapabilities = CType(param, RegulatoryCapabilities)
                    Call Debug.Print("IndyDB->REGULATORY_CAPABILITIES ")
                    For Each subParam As Parameter In rc.SubParameters
                        Select Case subParam.Type
                            Case ParameterType.UHFBandCapabilities
                                Call Debug.Print("IndyDB->UHFBAND_CAPABILITIES")
                        End Select
                    Next
                Case ParameterType.C1G2LLRPCapabilities
                Case ParameterType.LLRPCapabilities
                Case Else
            End Select

        Next
    End Sub
#End Region
End Class
