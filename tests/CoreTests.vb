Imports System.Collections.Concurrent
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Threading
Imports Brivevik.CoreService
Imports RenleTro.Brivevik.Core
Imports RenleTro.RFID.EPCglobal.TDS
Imports Xunit

Namespace Brivevik.Tests

    ''' <summary>
    ''' The Core library's clients against the Core service stand-in, started in-process on 127.0.0.1:18731-18733
    ''' (the endpoints of tests/App.config). One class, so these tests never share the ports or the
    ''' local observation store at the same time.
    ''' </summary>
    Public Class CoreTests
        Implements IDisposable

        ''' <summary>
        ''' Activation key listed on TestStation in DATA. StartConnectedStation signs in with it,
        ''' and Key64 encodes it for the embedded client's sign-in calls; the refused-sign-in tests
        ''' use keys that DATA does not list.
        ''' </summary>
        Private Const STATION_KEY As String = "370000000001:00:16:25:00:00:01"
        ''' <summary>
        ''' First port handed to CoreServiceHost with the data file. The client endpoints
        ''' "CoreService", "CoreUIService" and "CoreServiceEmbedded" come from the test
        ''' configuration, so this number has to agree with them or no client reaches the host.
        ''' </summary>
        Private Const BASE_PORT As Integer = 18731
        ''' <summary>SGTIN-96 tag hex with its PC word (6 EPC words).</summary>
        Private Const TAG_HEX As String = "30003074257BF7194E4000001A85"
        ''' <summary>
        ''' Seed data for the service: one station with a single enabled antenna on TestPortal, one
        ''' part with item reference 1001, and open order SO-5001 with one line and one matching
        ''' customer order. Tests count on these exact contents: GetAll reaching 2 after one added
        ''' part, a single antenna in the sign-in reply, Insert of SO-5001 answering RecordExists,
        ''' and CustomerSalesOrder_GetAll counting 2.
        ''' </summary>
        Private Const DATA As String =
            "<CoreData>" &
            "<Station Name='TestStation' StationType='ScanningStation' Description='Test' IPAddress='127.0.0.1' ActivationKey='" & STATION_KEY & "'>" &
            "<Antenna AntennaID='1' RFIDAntenna='1' PortalName='TestPortal' TxPower='30' RxSensitivity='-70' Enabled='true' /></Station>" &
            "<Part PartNumber='PN-1001' ItemReference='1001' Description='Pallet frame' />" &
            "<SalesOrder SalesOrderID='SO-5001' CustomerName='Customer' AssetQTY='1' Status='Open'><Line PartNumber='PN-1001' Qty='1' /></SalesOrder>" &
            "<CustomerSalesOrder SalesOrderID='SO-5001' PartNumber='PN-1001' Qty='1' Serial='1' Status='Open' />" &
            "</CoreData>"

        ''' <summary>
        ''' A fresh GUID per instance gives each test its own copy of DATA, which the constructor
        ''' writes and Dispose deletes. The UI test rewrites this file to add a second station.
        ''' </summary>
        Private ReadOnly m_DataFile As String = Path.Combine(Path.GetTempPath(), "CoreTests." & Guid.NewGuid().ToString("N") & ".xml")
        ''' <summary>
        ''' Folder under the common app-data path where a station keeps observations it could not
        ''' deliver. It is not per test, so it is emptied in the constructor and in Dispose, and the
        ''' observation tests count its files.
        ''' </summary>
        Private ReadOnly m_StorePath As String = Path.Combine(CoreClientControl.GetCommonAppDataPath(), "ObsStore")
        ''' <summary>
        ''' Set by StartService, so Dispose only stops a host that a test actually started.
        ''' </summary>
        Private m_Host As CoreServiceHost
        ''' <summary>
        ''' Every station a test creates, so Dispose shuts each one down even when an assertion
        ''' failed partway through the test.
        ''' </summary>
        Private ReadOnly m_Stations As New List(Of CoreClientControl)
        ''' <summary>
        ''' Each sign-in reply raised by AuthenticationChanged, in arrival order. The events come
        ''' from the control's own thread, hence the concurrent queue. Tests take Count at some
        ''' moment and Skip that many to look only at later replies.
        ''' </summary>
        Private ReadOnly m_AuthReplies As New ConcurrentQueue(Of CoreAuthResponse)
        ''' <summary>
        ''' Each value raised by ConnectionStatusChanged, in order; Last gives the most recent state
        ''' and Contains(True) tells whether the station ever connected.
        ''' </summary>
        Private ReadOnly m_Connections As New ConcurrentQueue(Of Boolean)

        ''' <summary>
        ''' xUnit builds a new instance for each test, so every test starts with its own data file
        ''' and an empty local store.
        ''' </summary>
        Public Sub New()
            File.WriteAllText(m_DataFile, DATA)
            ClearStore()
        End Sub

        ''' <summary>
        ''' Stations are shut down first, then the host is stopped, then the data file and the local
        ''' store are removed, so files written by this test's stations are not seen by the next
        ''' one.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Under Mono the close of a duplex client only ends at its close timeout (60 s), on
            ' the control's background thread; the tests do not wait for it.
            For Each Station As CoreClientControl In m_Stations
                Station.ShutdownWithWait(500)
            Next
            ' m_Host stays Nothing in tests that never call StartService, such as the queue-limit
            ' test.
            If m_Host IsNot Nothing Then m_Host.Stop()
            File.Delete(m_DataFile)
            ClearStore()
        End Sub

#Region "Helpers"
        ''' <summary>
        ''' Only the files are deleted and the folder is kept; a folder that does not exist yet is
        ''' skipped.
        ''' </summary>
        Private Sub ClearStore()
            If Directory.Exists(m_StorePath) Then
                For Each StoredFile As String In Directory.GetFiles(m_StorePath)
                    File.Delete(StoredFile)
                Next
            End If
        End Sub

        ''' <summary>
        ''' The host is kept in m_Host so tests can stop and restart it, read its Service directly,
        ''' and leave stopping it to Dispose.
        ''' </summary>
        Private Function StartService() As CoreServiceHost
            m_Host = New CoreServiceHost(m_DataFile, BASE_PORT)
            m_Host.Start()
            Return m_Host
        End Function

        ''' <summary>
        ''' A station as FrmMain starts it. The status set before Start keeps the worker's first
        ''' passes awake, so it signs in at once instead of after its 5 s idle wait.
        ''' </summary>
        Private Function StartStation(ByVal ActivationKey As String) As CoreClientControl
            ' "CoreService" is the client endpoint name. The station is added to m_Stations and
            ' both handlers are attached before Start, so no early event is missed and Dispose
            ' always reaches it.
            Dim Station As New CoreClientControl("CoreService", ActivationKey)
            m_Stations.Add(Station)
            AddHandler Station.AuthenticationChanged, Sub(Sender, Reply) m_AuthReplies.Enqueue(Reply)
            AddHandler Station.ConnectionStatusChanged, Sub(Sender, IsConnected) m_Connections.Enqueue(IsConnected)
            Station.SetStationStatus(True, True)
            Station.Start()
            Return Station
        End Function

        ''' <summary>
        ''' Starts the service and a station with the listed key, and fails the test with "station
        ''' did not connect" if IsConnected is not True within WaitFor's default 10 s.
        ''' </summary>
        Private Function StartConnectedStation() As CoreClientControl
            StartService()
            Dim Station As CoreClientControl = StartStation(STATION_KEY)
            Assert.True(WaitFor(Function() Station.IsConnected), "station did not connect")
            Return Station
        End Function

        ''' <summary>
        ''' Polls Condition until it holds or TimeoutMs passes and returns False instead of
        ''' throwing, so callers wrap it in Assert.True. The default is 10000 ms.
        ''' </summary>
        Private Shared Function WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal TimeoutMs As Integer = 10000) As Boolean
            Return StationRig.WaitFor(Condition, TimeoutMs)
        End Function

        ''' <summary>
        ''' The embedded client's sign-in calls take the key as Base64 of its UTF-8 bytes; for
        ''' example, "k2" (bytes 0x6B 0x32) becomes "azI=".
        ''' </summary>
        Private Shared Function Key64(ByVal Key As String) As String
            Return Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(Key))
        End Function

        ''' <summary>
        ''' Every observation carries the same tag on antenna 1 as ItemAdded, stamped with the
        ''' current time. Notes is the only field that differs, and tests use it to check which
        ''' observations arrived and in what order.
        ''' </summary>
        Private Shared Function NewObservation(ByVal Notes As String) As Observation
            Return New Observation With {.ObservationTime = DateTime.Now, .EPCData = TAG_HEX, .Antenna = 1, .Notes = Notes,
                                         .ObsType = Observation.ObservationType.ItemAdded}
        End Function

        ''' <summary>
        ''' Reads the service's own record of TestStation through m_Host.Service, not through a
        ''' client. Single throws if the station is missing or listed twice.
        ''' </summary>
        Private Function ServiceStation() As StationInfo
            Return m_Host.Service.GetAllStations().Single(Function(S) S.Name = "TestStation")
        End Function

        ''' <summary>
        ''' Serializes Value with a DataContractSerializer built for T and reads it back as a new
        ''' instance, so assertions see only what survives the wire format.
        ''' </summary>
        Private Shared Function RoundTrip(Of T)(ByVal Value As T) As T
            Dim Serializer As New DataContractSerializer(GetType(T))
            Using Stream As New MemoryStream()
                Serializer.WriteObject(Stream, Value)
                ' The stream is rewound after writing; otherwise ReadObject would start reading at
                ' the end of the stream.
                Stream.Position = 0
                Return CType(Serializer.ReadObject(Stream), T)
            End Using
        End Function
#End Region

#Region "Station session"
        <Fact>
        Public Sub Station_WithListedKey_SignsInSubscribesAndSendsItsStatus()
            Dim Station As CoreClientControl = StartConnectedStation()

            ' ConnectionStatusChanged must have reported True at least once, not just IsConnected
            ' being set.
            Assert.True(WaitFor(Function() m_Connections.Contains(True)))
            ' Last throws when no sign-in reply is free of error, which fails the test.
            Dim Reply As CoreAuthResponse = m_AuthReplies.Last(Function(R) Not R.IsError)
            Assert.False(String.IsNullOrEmpty(Reply.AuthToken))
            ' Single also proves that the reply lists exactly the one antenna from DATA.
            Assert.Equal("TestPortal", Reply.AntennaList.Single().PortalName)
            ' Polled because the status reaches the service after sign-in. Enabled and running
            ' come from the SetStationStatus(True, True) call in StartStation.
            Assert.True(WaitFor(Function() ServiceStation().IsOnLine AndAlso ServiceStation().StnStatus.IsEnabled AndAlso ServiceStation().StnStatus.IsRunning))
            Assert.StartsWith("Core service stand-in", Station.GetVersion())
        End Sub

        <Fact>
        Public Sub Station_PartAndSalesOrderCalls_ReachTheServiceAndComeBack()
            Dim Station As CoreClientControl = StartConnectedStation()
            Dim Reply As CoreResponse = Nothing

            ' The second Upsert has the same item reference, so it replaces the description
            ' instead of adding a part. GetAll then counts 2: PN-1001 from DATA plus PN-2002.
            Assert.True(Station.PartMaster_Upsert(New Part("PN-2002", "Side panel", "2002"), Reply))
            Assert.True(Station.PartMaster_Upsert(New Part("PN-2002", "Side panel, blue", "2002"), Reply))
            Dim Parts As PartListResp = Nothing
            Assert.True(Station.PartMaster_GetAll(Parts))
            Assert.Equal(2, Parts.PartListCnt)
            Assert.Equal("Side panel, blue", Parts.PartList.Single(Function(P) P.ItemReference = "2002").Description)
            ' Delete takes the item reference ("2002"), not the part number.
            Assert.True(Station.PartMaster_Delete("2002", Reply))
            Assert.True(Station.PartMaster_GetAll(Parts))
            Assert.DoesNotContain(Parts.PartList, Function(P) P.ItemReference = "2002")

            ' Insert then Upsert on the same SalesOrderID changes AssetQTY from 2 to 3 on the one
            ' master, as GetBySalesOrderID shows.
            Assert.True(Station.SalesOrderMstr_Insert(New SalesOrderMstr(0, "SO-6001", "Customer", 2, Date.Today, "Open", DateTime.Now), Reply))
            Assert.True(Station.SalesOrderMstr_Upsert(New SalesOrderMstr(0, "SO-6001", "Customer", 3, Date.Today, "Open", DateTime.Now), Reply))
            Dim Master As SalesOrderMstr = Nothing
            Assert.True(Station.SalesOrderMstr_GetBySalesOrderID("SO-6001", Master))
            Assert.Equal(3, Master.AssetQTY)

            ' The Upsert for PN-1001 raises that line's Qty from 1 to 2, and the PN-2002 Insert
            ' adds a second line. The list must come back in this order, as "PN-1001:2",
            ' "PN-2002:1".
            Assert.True(Station.SalesOrderDetl_Insert(New SalesOrderDetl(0, "SO-6001", "PN-1001", 1, "Pallet frame", Nothing, Nothing, True, Nothing, DateTime.Now), Reply))
            Assert.True(Station.SalesOrderDetl_Upsert(New SalesOrderDetl(0, "SO-6001", "PN-1001", 2, "Pallet frame", Nothing, Nothing, True, Nothing, DateTime.Now), Reply))
            Assert.True(Station.SalesOrderDetl_Insert(New SalesOrderDetl(0, "SO-6001", "PN-2002", 1, "Side panel", Nothing, Nothing, True, Nothing, DateTime.Now), Reply))
            Dim Lines As SalesOrderDetlListResp = Nothing
            Assert.True(Station.SalesOrderDetl_GetAllBySalesOrderID("SO-6001", Lines))
            Assert.Equal({"PN-1001:2", "PN-2002:1"}, Lines.SalesOrderDetlList.Select(Function(D) D.PartNumber & ":" & D.Qty).ToArray())

            ' After the status change, the Upsert updates the record the Insert made, so SO-6001
            ' has a single customer order with status "Scanned". GetAll counts 2 together with
            ' DATA's SO-5001 order.
            Dim Order As New CustomerSalesOrder(0, "SO-6001", "PN-1001", 1, "1001", "Pallet frame", "7", "Open", Date.MinValue, Nothing, DateTime.Now, DateTime.Now)
            Assert.True(Station.CustomerSalesOrder_Insert(Order, Reply))
            Order.Status = "Scanned"
            Assert.True(Station.CustomerSalesOrder_Upsert(Order, Reply))
            Dim Orders As CustomerSalesOrderListResp = Nothing
            Assert.True(Station.CustomerSalesOrder_GetAllBySalesOrderID("SO-6001", Orders))
            Assert.Equal("Scanned", Orders.CustomerSalesOrderList.Single().Status)
            Assert.True(Station.CustomerSalesOrder_GetAll(Orders))
            Assert.Equal(2, Orders.CustomerSalesOrderListCnt)
        End Sub

        <Fact>
        Public Sub Station_ServiceErrorReplies_ReturnFalseWithTheReply()
            Dim Station As CoreClientControl = StartConnectedStation()

            ' The station reads an unknown order as a reply without SalesOrderID.
            Dim Master As SalesOrderMstr = Nothing
            Assert.False(Station.SalesOrderMstr_GetBySalesOrderID("SO-0000", Master))
            ' Master is filled in even though the call returned False, or this line would throw;
            ' only its SalesOrderID is empty.
            Assert.Null(Master.SalesOrderID)
            Dim Reply As CoreResponse = Nothing
            ' SO-5001 is seeded in DATA, so Insert answers RecordExists. The code appears both in
            ' the reply and in the station's LastErrorCode.
            Assert.False(Station.SalesOrderMstr_Insert(New SalesOrderMstr(0, "SO-5001", "Customer", 1, Date.Today, "Open", DateTime.Now), Reply))
            Assert.Equal(ErrorCode.RecordExists, Reply.ErrCode)
            Assert.Equal(ErrorCode.RecordExists, Station.LastErrorCode)
            ' No part in DATA has item reference "9999", so the delete comes back as an error
            ' reply.
            Assert.False(Station.PartMaster_Delete("9999", Reply))
            Assert.True(Reply.IsError)
            ' The session is still up after error replies.
            Assert.True(Station.IsConnected)
        End Sub

        <Fact>
        Public Sub Station_WithUnlistedKey_StaysUnauthenticatedAndCallsAnswerNotAuthorized()
            StartService()
            ' This key is not listed in DATA, so the service refuses the sign-in.
            Dim Station As CoreClientControl = StartStation("370000000009:00:16:25:00:00:09")

            ' Waits for the service's refusal. The station never reports itself connected, and the
            ' service keeps it offline.
            Assert.True(WaitFor(Function() m_AuthReplies.Any(Function(R) R.ErrCode = ErrorCode.InvalidActivationKey)))
            Assert.False(Station.IsConnected)
            Assert.DoesNotContain(True, m_Connections)
            Assert.False(ServiceStation().IsOnLine)

            ' Taken from GetVersion instead of being hard-coded. The calls below answer
            ' NotAuthorized and carry this same text as ErrMsg, in the plain reply and in the list
            ' replies alike.
            Dim ConnectionError As String = Station.GetVersion()
            Dim Reply As CoreResponse = Nothing
            Assert.False(Station.PartMaster_Upsert(New Part("PN-2002", "Side panel", "2002"), Reply))
            Assert.Equal(ErrorCode.NotAuthorized, Reply.ErrCode)
            Assert.Equal(ConnectionError, Reply.ErrMsg)
            ' LastErrorCode follows the refused call just as it follows service error replies.
            Assert.Equal(ErrorCode.NotAuthorized, Station.LastErrorCode)
            Dim Parts As PartListResp = Nothing
            Assert.False(Station.PartMaster_GetAll(Parts))
            Assert.Equal(ErrorCode.NotAuthorized, Parts.ErrCode)
            Dim Lines As SalesOrderDetlListResp = Nothing
            Assert.False(Station.SalesOrderDetl_GetAllBySalesOrderID("SO-5001", Lines))
            Assert.Equal(ConnectionError, Lines.ErrMsg)
        End Sub
#End Region

#Region "Observations"
        <Fact>
        Public Sub Observations_WhileServiceIsDown_AreStoredLocallyAndReachItFirstWhenItIsBack()
            Dim Station As CoreClientControl = StartConnectedStation()
            ' LogObservation returns True once it has accepted the observation; delivery is
            ' asynchronous, so the service side is polled.
            Assert.True(Station.LogObservation(NewObservation("before")))
            Assert.True(WaitFor(Function() m_Host.Service.GetObservations().Count = 1))

            ' With the host stopped, each observation lands as its own file in the local store:
            ' two observations, two files.
            m_Host.Stop()
            Assert.True(Station.LogObservation(NewObservation("down 1")))
            Assert.True(Station.LogObservation(NewObservation("down 2")))
            Assert.True(WaitFor(Function() Directory.GetFiles(m_StorePath).Length = 2), "not in the local store")
            Assert.False(Station.IsConnected)
            ' The most recent connection event reported the drop.
            Assert.Equal(False, m_Connections.Last())
            ' While the service is down, no sign-in reply may say the station is signed in.
            Dim RepliesWhileDown As Integer = m_AuthReplies.Count

            ' The host is restarted on the same data file and port. One more observation is
            ' logged, and the status is set as in StartStation so the station signs in again
            ' without the idle wait.
            m_Host.Start()
            Assert.True(Station.LogObservation(NewObservation("back")))
            Station.SetStationStatus(True, True)
            ' The count is 4, not 3, because the host keeps what it received before Stop.
            Assert.True(WaitFor(Function() m_Host.Service.GetObservations().Count = 4), "did not reach the service")
            ' The stored observations reach the service before "back", which was logged after the
            ' restart, so arrival order matches the order they were logged in.
            Assert.Equal({"before", "down 1", "down 2", "back"}, m_Host.Service.GetObservations().Select(Function(O) O.Notes).ToArray())
            ' Each stored file is removed once its observation has been delivered.
            Assert.True(WaitFor(Function() Directory.GetFiles(m_StorePath).Length = 0), "still in the local store")
            ' Index 1 is "down 1", read back from the local store, and it still carries the tag
            ' hex it was logged with.
            Assert.Equal(TAG_HEX, m_Host.Service.GetObservations()(1).EPCData)
            ' At least one successful sign-in has happened since the restart.
            Assert.True(m_AuthReplies.Skip(RepliesWhileDown).Any(Function(R) Not R.IsError))
        End Sub

        <Fact>
        Public Sub Observations_AfterAFailedSignInCall_DoNotCountAsSignedIn()
            Dim Station As CoreClientControl = StartConnectedStation()
            m_Host.Stop()
            ' Replies from this index on are the ones raised after the service went down.
            Dim Before As Integer = m_AuthReplies.Count
            Assert.True(Station.LogObservation(NewObservation("down")))
            ' Setting the status makes the worker try to sign in again while the host is still
            ' stopped.
            Station.SetStationStatus(True, False)

            ' The dropped client is rebuilt and the sign-in call fails: that reply is an error.
            Assert.True(WaitFor(Function() m_AuthReplies.Skip(Before).Any(Function(R) R.ErrCode = ErrorCode.NoResponse)))
            ' No reply since the stop reports success, so the station cannot count itself signed
            ' in.
            Assert.All(m_AuthReplies.Skip(Before), Sub(R) Assert.True(R.IsError))
            Assert.False(Station.IsConnected)
        End Sub

        <Fact>
        Public Sub LogObservation_QueueHolds1000_ThenReturnsFalse()
            ' This station is never started and no service runs, so nothing drains its queue. The
            ' first 1000 observations are accepted and the 1001st returns False.
            Dim Station As New CoreClientControl("CoreService", STATION_KEY)
            m_Stations.Add(Station)

            For Count As Integer = 1 To 1000
                Assert.True(Station.LogObservation(NewObservation(Count.ToString())))
            Next
            Assert.False(Station.LogObservation(NewObservation("1001")))
        End Sub
#End Region

#Region "Callbacks"
        <Fact>
        Public Sub Callbacks_TagReadAndLoadStatus_ReachCoreCallbackHandlerEvents()
            ' The handlers go on CoreCallbackHandler's shared events, so they are removed in
            ' Finally; otherwise later tests would keep feeding these queues.
            Dim Reads As New ConcurrentQueue(Of RFIDTagReadInfo)
            Dim Loads As New ConcurrentQueue(Of LoadStatus)
            Dim OnRead As RFIDTagReadDelegate = Sub(Info) Reads.Enqueue(Info)
            Dim OnLoad As LoadStatusChangedDelegate = Sub(Status) Loads.Enqueue(Status)
            AddHandler CoreCallbackHandler.RFIDTagReadEvent, OnRead
            AddHandler CoreCallbackHandler.LoadStatusChangedEvent, OnLoad
            Try
                Dim Station As CoreClientControl = StartConnectedStation()
                ' Logging an observation brings a tag read back to the station through the
                ' callback. It carries the hex as logged, a parsed SGTIN96, the observation type
                ' and the station's name.
                Assert.True(Station.LogObservation(NewObservation("read")))
                Assert.True(WaitFor(Function() Reads.Count = 1))
                Dim Read As RFIDTagReadInfo = Reads.Single()
                Assert.Equal(TAG_HEX, Read.EPCData)
                Assert.NotNull(Read.SGTIN96Tag)
                Assert.Equal(RFIDTagReadInfo.ObservationType.ItemAdded, Read.ObsType)
                Assert.Equal("TestStation", Read.StationName)

                Dim Reply As CoreResponse = Nothing
                ' The first Upsert keeps the status "Open" that DATA already has. The test then
                ' expects a single load event, from the change to "Complete", naming SO-5001.
                Assert.True(Station.SalesOrderMstr_Upsert(New SalesOrderMstr(0, "SO-5001", "Customer", 1, Date.Today, "Open", DateTime.Now), Reply))
                Assert.True(Station.SalesOrderMstr_Upsert(New SalesOrderMstr(0, "SO-5001", "Customer", 1, Date.Today, "Complete", DateTime.Now), Reply))
                Assert.True(WaitFor(Function() Loads.Count = 1))
                Assert.Equal("SO-5001", Loads.Single().AssetId)
                Assert.Equal("Complete", Loads.Single()._loadStatusText)
            Finally
                RemoveHandler CoreCallbackHandler.RFIDTagReadEvent, OnRead
                RemoveHandler CoreCallbackHandler.LoadStatusChangedEvent, OnLoad
            End Try
        End Sub
#End Region

#Region "UI client and embedded client"
        <Fact>
        Public Sub UIClient_ConnectsReadsStationsAndStatusesAndHearsStationSignInAndOff()
            StartService()
            ' Collects every StationEvent the UI callback raises; the handler is removed in
            ' Finally because the event is shared.
            Dim Changes As New ConcurrentQueue(Of Tuple(Of StationEventType, StationInfo))
            Dim OnChange As StationChangedDelegate = Sub(EventType, Info) Changes.Enqueue(Tuple.Create(EventType, Info))
            AddHandler CoreUICallbackHandler.StationEvent, OnChange
            Dim UI As New CoreUIClientControl("CoreUIService")
            ' Set on the first connected report so the test can block until the UI client is up.
            Dim Connected As New ManualResetEvent(False)
            AddHandler UI.ConnectionStatusChanged, Sub(Sender, IsConnected) If IsConnected Then Connected.Set()
            Try
                UI.Start()
                Assert.True(Connected.WaitOne(10000))
                ' The UI client sees exactly the stations in DATA, and the host reports its three
                ' services in this order, each open.
                Assert.Equal({"TestStation"}, UI.GetAllStations().Select(Function(S) S.Name).ToArray())
                Dim Statuses As List(Of ServiceStatus) = UI.GetServiceStatuses()
                Assert.Equal({"ICoreService", "ICoreUIService", "ICoreServiceEmbedded"}, Statuses.Select(Function(S) S.ServiceName).ToArray())
                Assert.All(Statuses, Sub(S) Assert.True(S.IsOpen))

                ' Rewriting the data file adds SecondStation; after UpdateStationList the UI
                ' client lists 2 stations.
                File.WriteAllText(m_DataFile, DATA.Replace("</CoreData>", "<Station Name='SecondStation' IPAddress='127.0.0.1' ActivationKey='k2' /></CoreData>"))
                UI.UpdateStationList()
                Assert.Equal(2, UI.GetAllStations().Count)

                ' Signing in through the embedded client brings TestStation online, which the UI
                ' callback hears. Logging off and closing take it offline again. Only TestStation
                ' signs in, so every change names it and each is a ConnectionStatusChanged event.
                Dim Embedded As New CoreServiceEmbeddedClient("CoreServiceEmbedded")
                Dim Auth As CoreAuthResponse = Embedded.AuthenticateStation(Key64(STATION_KEY))
                Assert.True(WaitFor(Function() Changes.Any(Function(C) C.Item2.IsOnLine)))
                Embedded.StationLogOff(Auth.AuthToken)
                Embedded.Close()
                Assert.True(WaitFor(Function() Changes.Count >= 2 AndAlso Not Changes.Last().Item2.IsOnLine))
                Assert.All(Changes, Sub(C) Assert.Equal(StationEventType.ConnectionStatusChanged, C.Item1))
                Assert.All(Changes, Sub(C) Assert.Equal("TestStation", C.Item2.Name))
            Finally
                RemoveHandler CoreUICallbackHandler.StationEvent, OnChange
                ' The UI client is shut down even when an assertion failed, waiting 500 ms as for
                ' the stations.
                UI.ShutdownWithWait(500)
            End Try
        End Sub

        <Fact>
        Public Sub EmbeddedClient_SignsInWorksWithItsTokenAndLogsOff()
            StartService()
            Dim Embedded As New CoreServiceEmbeddedClient("CoreServiceEmbedded")
            Try
                Assert.StartsWith("Core service stand-in", Embedded.GetVersion())
                ' Sign-in takes the Base64 key; the reply gives the station type from DATA and a
                ' token for the later calls.
                Dim Auth As CoreAuthResponse = Embedded.AuthenticateStation(Key64(STATION_KEY))
                Assert.False(Auth.IsError)
                Assert.Equal("ScanningStation", Auth.StationType)
                ' The second sign-in call carries the antenna list as a string. An unlisted key
                ' gets InvalidActivationKey here too.
                Dim Dorado As CoreAuthResponseDorado = Embedded.AuthenticateStationDorado(Key64(STATION_KEY))
                Assert.False(Dorado.IsError)
                Assert.Contains("TestPortal", Dorado.AntennaListString)
                Assert.Equal(ErrorCode.InvalidActivationKey, Embedded.AuthenticateStationDorado(Key64("unlisted")).ErrCode)

                ' The status sent here is (TimeSpan.Zero, True, False), and the service's record
                ' of the station then reports IsEnabled.
                Assert.False(Embedded.SetStationStatus(Auth.AuthToken, New StationStatus(TimeSpan.Zero, True, False)).IsError)
                Assert.True(ServiceStation().StnStatus.IsEnabled)
                ' Antenna 1 is the only antenna in DATA, so 1 gives TestPortal and 4 gives
                ' NotFound.
                Assert.Equal("TestPortal", Embedded.GetAntennaMaster(Auth.AuthToken, 1).PortalName)
                Assert.Equal(ErrorCode.NotFound, Embedded.GetAntennaMaster(Auth.AuthToken, 4).ErrCode)
                ' The token from the second sign-in is accepted as well, and the service then
                ' holds exactly this one observation.
                Assert.False(Embedded.LogObservation(Dorado.AuthToken, NewObservation("embedded")).IsError)
                Assert.Equal("embedded", m_Host.Service.GetObservations().Single().Notes)

                ' After StationLogOff the token is refused with NotAuthorized, and so is a call
                ' with no token at all.
                Embedded.StationLogOff(Auth.AuthToken)
                Assert.Equal(ErrorCode.NotAuthorized, Embedded.LogObservation(Auth.AuthToken, NewObservation("late")).ErrCode)
                Assert.Equal(ErrorCode.NotAuthorized, Embedded.GetAntennaMaster(Nothing, 1).ErrCode)
            Finally
                Embedded.Close()
            End Try
        End Sub
#End Region

#Region "Data contracts"
        <Fact>
        Public Sub DataContracts_MessagesRoundTripThroughDataContractSerializer()
            ' The error is set after construction; the round trip must keep the error code,
            ' message, CurrentTime, token and the antenna's fields.
            Dim Auth As New CoreAuthResponse("token", New List(Of AntennaMaster) From {New AntennaMaster With {.StationName = "S", .AntennaID = 2, .TxPower = 27.5}})
            Auth.SetError(ErrorCode.NotFound, "text")
            Dim AuthBack As CoreAuthResponse = RoundTrip(Auth)
            Assert.Equal(ErrorCode.NotFound, AuthBack.ErrCode)
            Assert.Equal("text", AuthBack.ErrMsg)
            Assert.Equal(Auth.CurrentTime, AuthBack.CurrentTime)
            Assert.Equal("token", AuthBack.AuthToken)
            Assert.True(AntennaMaster.Compare(Auth.AntennaList(0), AuthBack.AntennaList(0)))

            Dim Obs As Observation = NewObservation("n")
            Dim ObsBack As Observation = RoundTrip(Obs)
            Assert.Equal(TAG_HEX, ObsBack.EPCData)
            ' TagId is not compared as a value: it is parsed again from EPCData on the read side
            ' and comes back as an SGTIN96.
            Assert.IsType(Of SGTIN96)(ObsBack.TagId)
            Assert.Equal(Observation.ObservationType.ItemAdded, ObsBack.ObsType)

            ' Clone keeps RecordId.
            Obs.RecordId = 42
            Assert.Equal(42L, Obs.Clone().RecordId)
        End Sub

        <Fact>
        Public Sub DataContracts_EPCDataIsParsedIntoTagIdAndKeptAsGiven()
            ' Lowercase hex still parses into an SGTIN96, but EPCData keeps the text exactly as it
            ' was set.
            Dim Obs As New Observation With {.EPCData = TAG_HEX.ToLowerInvariant()}
            Assert.IsType(Of SGTIN96)(Obs.TagId)
            Assert.Equal(TAG_HEX.ToLowerInvariant(), Obs.EPCData)
            Assert.StartsWith("urn:epc:tag:sgtin-96:", Obs.TagAsString)
            ' Text that is not a tag leaves TagId as Nothing, and TagAsString falls back to the
            ' text itself. An empty string turns EPCData into Nothing.
            Obs.EPCData = "not a tag"
            Assert.Null(Obs.TagId)
            Assert.Equal("not a tag", Obs.TagAsString)
            Obs.EPCData = ""
            Assert.Null(Obs.EPCData)

            ' The hex-string constructor parses TagId in the same way and keeps EPCData as given.
            Dim Read As New RFIDTagReadInfo(DateTime.Now, TAG_HEX.ToLowerInvariant(), Nothing, Nothing, "L", "S", 1, RFIDTagReadInfo.ObservationType.Visibility, 0, Nothing, 0, Nothing, 0)
            Assert.IsType(Of SGTIN96)(Read.TagId)
            Assert.Equal(TAG_HEX.ToLowerInvariant(), Read.EPCData)
            Dim FromTag As New RFIDTagReadInfo(DateTime.Now, Read.TagId, 2, RFIDTagReadInfo.ObservationType.ItemAdded)
            ' Built from a tag, EPCData is the tag's GetHexStringFull, not Read's lowercase text,
            ' so the comparison is with GetHexStringFull.
            Assert.Equal(Read.TagId.GetHexStringFull(), FromTag.EPCData)
            Assert.Equal(2, FromTag.Antenna)
            Assert.Equal(Read.TagAsString, FromTag.TagAsString)
        End Sub

        <Fact>
        Public Sub DataContracts_ObservationTypeNamesMapBothWays()
            Dim Obs As New Observation
            ' Every enum name maps to its member and back, both through ToString and through
            ' ObservationTypeToString.
            For Each Name As String In [Enum].GetNames(GetType(Observation.ObservationType))
                Obs.SetObsType(Name)
                Assert.Equal(Name, Obs.ObsType.ToString())
                Assert.Equal(Name, Observation.ObservationTypeToString(Obs.ObsType))
            Next
            ' Names are matched by case, so "itemadded" gives Unknown; so does Nothing. A cast
            ' value with no matching name converts to "Unknown".
            Obs.SetObsType("itemadded")
            Assert.Equal(Observation.ObservationType.Unknown, Obs.ObsType)
            Obs.SetObsType(Nothing)
            Assert.Equal("Unknown", Obs.ObsTypeAsString)
            Assert.Equal("Unknown", Observation.ObservationTypeToString(CType(99, Observation.ObservationType)))

            Dim Read As New RFIDTagReadInfo
            ' A name produced by Observation is accepted by RFIDTagReadInfo.SetObsType, and
            ' ObservationTypeToCode gives each RFIDTagReadInfo member's name back.
            Read.SetObsType(Observation.ObservationTypeToString(Observation.ObservationType.ItemAdded))
            Assert.Equal(RFIDTagReadInfo.ObservationType.ItemAdded, Read.ObsType)
            For Each Name As String In [Enum].GetNames(GetType(RFIDTagReadInfo.ObservationType))
                Read.SetObsType(Name)
                Assert.Equal(Name, RFIDTagReadInfo.ObservationTypeToCode(Read.ObsType))
            Next
        End Sub
#End Region

    End Class

End Namespace
