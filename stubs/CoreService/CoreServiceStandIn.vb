' Stand-in for the Core service (a server that cannot be had): the operations of ICoreService,
' ICoreUIService and ICoreServiceEmbedded that the station's code calls, done on the data in memory,
' with sign-in by listed activation key, a token per sign-in and the callbacks to subscribers.
Imports System.Collections.Concurrent
Imports System.ServiceModel
Imports System.Threading
Imports RenleTro.Brivevik.Core

Namespace Brivevik.CoreService

    <ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, ConcurrencyMode:=ConcurrencyMode.Multiple)>
    Public Class CoreServiceStandIn
        Implements ICoreService, ICoreUIService, ICoreServiceEmbedded

        Private Const NOT_AUTHORIZED As String = "Not authorized: the token is not signed in."

        Private ReadOnly m_Lock As New Object
        Private ReadOnly m_DataFile As String
        Private ReadOnly m_Data As CoreData
        ''' <summary>Station name to its info (status, logon times).</summary>
        Private ReadOnly m_Stations As New Dictionary(Of String, StationInfo)
        ''' <summary>Token to the name of the station it was handed to.</summary>
        Private ReadOnly m_Tokens As New Dictionary(Of String, String)
        Private ReadOnly m_Observations As New List(Of Observation)
        Private ReadOnly m_StationSubscribers As New List(Of ICoreServiceEvents)
        Private ReadOnly m_UISubscribers As New List(Of ICoreUIServiceEvents)
        ''' <summary>Callbacks go out in order on one thread, after the call that caused them.</summary>
        Private ReadOnly m_Outbox As New BlockingCollection(Of Action)
        Private m_LastRecordId As Long = 1000

        ''' <summary>Set by CoreServiceHost; GetServiceStatuses reports their endpoints.</summary>
        Friend Hosts As ServiceHost()
        ''' <summary>Where each call is written, when set.</summary>
        Public Log As IO.TextWriter

        Public Sub New(ByVal DataFile As String)
            m_DataFile = DataFile
            ' Each call below changes only these lists in memory and never writes back to
            ' DataFile, so saved parts, orders and observations last only as long as this object,
            ' unlike records kept in the Core service's database.
            m_Data = CoreData.Load(DataFile)
            LoadStations()
            Dim Sender As New Thread(AddressOf SendCallbacks) With {.IsBackground = True, .Name = "CoreService callbacks"}
            Sender.Start()
        End Sub

        ''' <summary>The observations received so far, in the order they came.</summary>
        Public Function GetObservations() As List(Of Observation)
            SyncLock m_Lock
                Return New List(Of Observation)(m_Observations)
            End SyncLock
        End Function

#Region "Sign-in"
        Public Function GetVersion() As String Implements ICoreService.GetVersion, ICoreUIService.GetVersion, ICoreServiceEmbedded.GetVersion
            Return "Core service stand-in " & GetType(CoreServiceStandIn).Assembly.GetName().Version.ToString()
        End Function

        ''' <summary>The key comes as Base64 of its UTF-8 text, as the station sends it.</summary>
        Public Function AuthenticateStation(ByVal ActivationKey As String) As CoreAuthResponse Implements ICoreService.AuthenticateStation, ICoreServiceEmbedded.AuthenticateStation
            Dim Stn As StationMaster = Nothing
            Dim Token As String = SignIn(ActivationKey, Stn)
            If Token Is Nothing Then Return New CoreAuthResponse(ErrorCode.InvalidActivationKey, "The activation key is not listed.")
            Return New CoreAuthResponse(Token, AntennasOf(Stn.Name)) With {.StationType = Stn.StationType}
        End Function

        Public Function AuthenticateStationDorado(ByVal ActivationKey As String) As CoreAuthResponseDorado Implements ICoreServiceEmbedded.AuthenticateStationDorado
            Dim Stn As StationMaster = Nothing
            Dim Token As String = SignIn(ActivationKey, Stn)
            If Token Is Nothing Then Return New CoreAuthResponseDorado(ErrorCode.InvalidActivationKey, "The activation key is not listed.")
            Dim Antennas As String = String.Join(";", AntennasOf(Stn.Name).Select(Function(A) A.ToString()))
            Return New CoreAuthResponseDorado(Token, Antennas) With {.StationType = Stn.StationType}
        End Function

        Public Sub StationLogOff(ByVal AuthToken As String) Implements ICoreService.StationLogOff, ICoreServiceEmbedded.StationLogOff
            Dim Info As StationInfo = StationOf(AuthToken)
            If Info Is Nothing Then Return
            SyncLock m_Lock
                m_Tokens.Remove(AuthToken)
                Info.StationLoggedOff()
            End SyncLock
            Write("StationLogOff {0}", Info.Name)
            NotifyUI(StationEventType.ConnectionStatusChanged, Info)
        End Sub

        Public Function SetStationStatus(ByVal AuthToken As String, ByVal Status As StationStatus) As CoreResponse Implements ICoreService.SetStationStatus, ICoreServiceEmbedded.SetStationStatus
            Dim Info As StationInfo = StationOf(AuthToken)
            If Info Is Nothing Then Return New CoreResponse(ErrorCode.NotAuthorized, NOT_AUTHORIZED)
            SyncLock m_Lock
                Info.StnStatus.Copy(Status)
                Info.LogTransaction("SetStationStatus")
            End SyncLock
            Write("SetStationStatus {0}: {1}", Info.Name, Status)
            NotifyUI(StationEventType.StatusChanged, Info)
            Return New CoreResponse()
        End Function

        Public Function GetAntennaMaster(ByVal AuthToken As String, ByVal AntennaId As Integer) As AntennaMaster Implements ICoreService.GetAntennaMaster, ICoreServiceEmbedded.GetAntennaMaster
            Dim Info As StationInfo = StationOf(AuthToken)
            If Info Is Nothing Then Return New AntennaMaster(ErrorCode.NotAuthorized, NOT_AUTHORIZED)
            Dim Antenna As AntennaMaster = AntennasOf(Info.Name).FirstOrDefault(Function(A) A.AntennaID = AntennaId)
            If Antenna Is Nothing Then Return New AntennaMaster(ErrorCode.NotFound, "No such antenna on " & Info.Name)
            Return Antenna
        End Function

        ''' <summary>Stores the observation and sends it as RFIDTagRead to every subscribed station.</summary>
        Public Function LogObservation(ByVal AuthToken As String, ByVal Obs As Observation) As CoreResponse Implements ICoreService.LogObservation, ICoreServiceEmbedded.LogObservation
            Dim Info As StationInfo = StationOf(AuthToken)
            If Info Is Nothing Then Return New CoreResponse(ErrorCode.NotAuthorized, NOT_AUTHORIZED)
            Dim StationName As String = If(Obs.StationName, Info.Name)
            Dim Read As New RFIDTagReadInfo With {.ObservationTime = Obs.ObservationTime, .EPCData = Obs.EPCData,
                .SerializedTID = Obs.SerializedTID, .StationName = StationName, .Antenna = Obs.Antenna,
                .ErrorCode = Obs.ErrorCode, .UserId = Obs.UserId, .Status = Obs.Status,
                .Location = AntennasOf(Info.Name).Where(Function(A) A.AntennaID = Obs.Antenna).Select(Function(A) A.PortalName).FirstOrDefault()}
            Read.SetObsType(Observation.ObservationTypeToString(Obs.ObsType))
            SyncLock m_Lock
                m_LastRecordId += 1
                Obs.RecordId = m_LastRecordId
                m_Observations.Add(Obs)
                Info.LogTransaction("LogObservation")
            End SyncLock
            Write("LogObservation {0}: {1}", Info.Name, Obs.EPCData)
            Notify(m_StationSubscribers, Sub(S) S.RFIDTagRead(Read))
            Return New CoreResponse()
        End Function

        Public Sub Subscribe() Implements ICoreService.Subscribe
            AddSubscriber(m_StationSubscribers, OperationContext.Current.GetCallbackChannel(Of ICoreServiceEvents)())
        End Sub

        Public Sub Unsubscribe() Implements ICoreService.Unsubscribe
            SyncLock m_Lock
                m_StationSubscribers.Remove(OperationContext.Current.GetCallbackChannel(Of ICoreServiceEvents)())
            End SyncLock
        End Sub

        ''' <summary>The station whose key decodes to a listed activation key gets a new token.</summary>
        Private Function SignIn(ByVal ActivationKey As String, ByRef Stn As StationMaster) As String
            Dim Key As String
            Try
                Key = Text.Encoding.UTF8.GetString(Convert.FromBase64String(ActivationKey))
            Catch ex As Exception
                Key = Nothing
            End Try
            Dim Token As String
            Dim Info As StationInfo
            SyncLock m_Lock
                Stn = m_Data.Stations.FirstOrDefault(Function(S) Not String.IsNullOrEmpty(Key) AndAlso String.Equals(S.ActivationKey, Key))
                If Stn Is Nothing Then
                    Write("AuthenticateStation refused key {0}", Key)
                    Return Nothing
                End If
                Token = Guid.NewGuid().ToString("N")
                m_Tokens(Token) = Stn.Name
                Stn.AuthToken = Token
                Stn.AuthTimestamp = DateTime.Now
                Info = m_Stations(Stn.Name)
                Info.StationLoggedOn()
            End SyncLock
            Write("AuthenticateStation {0} signed in", Stn.Name)
            NotifyUI(StationEventType.ConnectionStatusChanged, Info)
            Return Token
        End Function

        ''' <summary>Nothing when the token was not handed out, was logged off or its station is no longer listed.</summary>
        Private Function StationOf(ByVal AuthToken As String) As StationInfo
            Dim Name As String = Nothing
            Dim Info As StationInfo = Nothing
            SyncLock m_Lock
                If AuthToken IsNot Nothing AndAlso m_Tokens.TryGetValue(AuthToken, Name) AndAlso m_Stations.TryGetValue(Name, Info) Then Return Info
            End SyncLock
            Return Nothing
        End Function

        Private Function AntennasOf(ByVal StationName As String) As List(Of AntennaMaster)
            SyncLock m_Lock
                Return m_Data.Antennas.Where(Function(A) A.StationName = StationName).ToList()
            End SyncLock
        End Function
#End Region

#Region "Parts and sales orders"
        Public Function PartMaster_Upsert(ByVal AuthToken As String, ByVal _PartMaster As Part) As CoreResponse Implements ICoreService.PartMaster_Upsert
            _PartMaster.LastModified = DateTime.Now
            Return Save(AuthToken, m_Data.Parts, _PartMaster, Function(P) String.Equals(P.ItemReference, _PartMaster.ItemReference), False,
                        Function(P) P.RecordID, Sub(Id) _PartMaster.RecordID = Id)
        End Function

        Public Function PartMaster_Delete(ByVal AuthToken As String, ByVal ItemReference As String) As CoreResponse Implements ICoreService.PartMaster_Delete
            If StationOf(AuthToken) Is Nothing Then Return New CoreResponse(ErrorCode.NotAuthorized, NOT_AUTHORIZED)
            SyncLock m_Lock
                If m_Data.Parts.RemoveAll(Function(P) String.Equals(P.ItemReference, ItemReference)) = 0 Then Return New CoreResponse(ErrorCode.ItemDoesNotExist, "No part has item reference " & ItemReference)
            End SyncLock
            Return New CoreResponse()
        End Function

        Public Function PartMaster_GetAll(ByVal AuthToken As String) As PartListResp Implements ICoreService.PartMaster_GetAll
            If StationOf(AuthToken) Is Nothing Then Return New PartListResp(ErrorCode.NotAuthorized, NOT_AUTHORIZED)
            SyncLock m_Lock
                Return New PartListResp With {.PartList = m_Data.Parts.ToList(), .PartListCnt = m_Data.Parts.Count}
            End SyncLock
        End Function

        Public Function SalesOrderMstr_Insert(ByVal AuthToken As String, ByVal _SalesOrderMstr As SalesOrderMstr) As CoreResponse Implements ICoreService.SalesOrderMstr_Insert
            Return Save(AuthToken, m_Data.SalesOrders, _SalesOrderMstr, Function(S) S.SalesOrderID = _SalesOrderMstr.SalesOrderID, True,
                        Function(S) S.RecordId, Sub(Id) _SalesOrderMstr.RecordId = Id)
        End Function

        ''' <summary>A changed status of an existing master goes to the subscribed stations as LoadStatusChanged.</summary>
        Public Function SalesOrderMstr_Upsert(ByVal AuthToken As String, ByVal _SalesOrderMstr As SalesOrderMstr) As CoreResponse Implements ICoreService.SalesOrderMstr_Upsert
            Dim Old As SalesOrderMstr
            SyncLock m_Lock
                Old = m_Data.SalesOrders.FirstOrDefault(Function(S) S.SalesOrderID = _SalesOrderMstr.SalesOrderID)
            End SyncLock
            Dim Reply As CoreResponse = Save(AuthToken, m_Data.SalesOrders, _SalesOrderMstr, Function(S) S.SalesOrderID = _SalesOrderMstr.SalesOrderID, False,
                                             Function(S) S.RecordId, Sub(Id) _SalesOrderMstr.RecordId = Id)
            If Not Reply.IsError AndAlso Old IsNot Nothing AndAlso Not String.Equals(Old.Status, _SalesOrderMstr.Status) Then
                Dim Status As New LoadStatus(_SalesOrderMstr.SalesOrderID, _SalesOrderMstr.Status)
                Notify(m_StationSubscribers, Sub(S) S.LoadStatusChanged(Status))
            End If
            Return Reply
        End Function

        Public Function SalesOrderMstr_GetBySalesOrderID(ByVal AuthToken As String, ByVal SalesOrderID As String) As SalesOrderMstr Implements ICoreService.SalesOrderMstr_GetBySalesOrderID
            If StationOf(AuthToken) Is Nothing Then Return New SalesOrderMstr(ErrorCode.NotAuthorized, NOT_AUTHORIZED)
            SyncLock m_Lock
                Dim Found As SalesOrderMstr = m_Data.SalesOrders.FirstOrDefault(Function(S) S.SalesOrderID = SalesOrderID)
                If Found Is Nothing Then Return New SalesOrderMstr(ErrorCode.NotFound, "No sales order " & SalesOrderID)
                Return Found.Clone()
            End SyncLock
        End Function

        Public Function SalesOrderDetl_Insert(ByVal AuthToken As String, ByVal _SalesOrderDetl As SalesOrderDetl) As CoreResponse Implements ICoreService.SalesOrderDetl_Insert
            Return Save(AuthToken, m_Data.SalesOrderLines, _SalesOrderDetl, Function(D) SameLine(D.SalesOrderID, D.PartNumber, _SalesOrderDetl.SalesOrderID, _SalesOrderDetl.PartNumber), True,
                        Function(D) D.DtlRecordId, Sub(Id) _SalesOrderDetl.DtlRecordId = Id)
        End Function

        Public Function SalesOrderDetl_Upsert(ByVal AuthToken As String, ByVal _SalesOrderDetl As SalesOrderDetl) As CoreResponse Implements ICoreService.SalesOrderDetl_Upsert
            Return Save(AuthToken, m_Data.SalesOrderLines, _SalesOrderDetl, Function(D) SameLine(D.SalesOrderID, D.PartNumber, _SalesOrderDetl.SalesOrderID, _SalesOrderDetl.PartNumber), False,
                        Function(D) D.DtlRecordId, Sub(Id) _SalesOrderDetl.DtlRecordId = Id)
        End Function

        Public Function SalesOrderDetl_GetAllBySalesOrderID(ByVal AuthToken As String, ByVal SalesOrderID As String) As SalesOrderDetlListResp Implements ICoreService.SalesOrderDetl_GetAllBySalesOrderID
            If StationOf(AuthToken) Is Nothing Then Return New SalesOrderDetlListResp(ErrorCode.NotAuthorized, NOT_AUTHORIZED)
            SyncLock m_Lock
                Dim Lines As List(Of SalesOrderDetl) = m_Data.SalesOrderLines.Where(Function(D) D.SalesOrderID = SalesOrderID).ToList()
                Return New SalesOrderDetlListResp With {.SalesOrderDetlList = Lines, .SalesOrderDetlListCnt = Lines.Count}
            End SyncLock
        End Function

        Public Function CustomerSalesOrder_Insert(ByVal AuthToken As String, ByVal _CustomerSalesOrder As CustomerSalesOrder) As CoreResponse Implements ICoreService.CustomerSalesOrder_Insert
            Return Save(AuthToken, m_Data.CustomerSalesOrders, _CustomerSalesOrder, Function(C) SameLine(C.SalesOrderID, C.PartNumber, _CustomerSalesOrder.SalesOrderID, _CustomerSalesOrder.PartNumber), True,
                        Function(C) C.RecordId, Sub(Id) _CustomerSalesOrder.RecordId = Id)
        End Function

        Public Function CustomerSalesOrder_Upsert(ByVal AuthToken As String, ByVal _CustomerSalesOrder As CustomerSalesOrder) As CoreResponse Implements ICoreService.CustomerSalesOrder_Upsert
            Return Save(AuthToken, m_Data.CustomerSalesOrders, _CustomerSalesOrder, Function(C) SameLine(C.SalesOrderID, C.PartNumber, _CustomerSalesOrder.SalesOrderID, _CustomerSalesOrder.PartNumber), False,
                        Function(C) C.RecordId, Sub(Id) _CustomerSalesOrder.RecordId = Id)
        End Function

        Public Function CustomerSalesOrder_GetAll(ByVal AuthToken As String) As CustomerSalesOrderListResp Implements ICoreService.CustomerSalesOrder_GetAll
            Return CustomerSalesOrders(AuthToken, Function(C) True)
        End Function

        Public Function CustomerSalesOrder_GetAllBySalesOrderID(ByVal AuthToken As String, ByVal SalesOrderID As String) As CustomerSalesOrderListResp Implements ICoreService.CustomerSalesOrder_GetAllBySalesOrderID
            Return CustomerSalesOrders(AuthToken, Function(C) C.SalesOrderID = SalesOrderID)
        End Function

        Private Function CustomerSalesOrders(ByVal AuthToken As String, ByVal Matches As Func(Of CustomerSalesOrder, Boolean)) As CustomerSalesOrderListResp
            If StationOf(AuthToken) Is Nothing Then Return New CustomerSalesOrderListResp(ErrorCode.NotAuthorized, NOT_AUTHORIZED)
            SyncLock m_Lock
                Dim Orders As List(Of CustomerSalesOrder) = m_Data.CustomerSalesOrders.Where(Matches).ToList()
                Return New CustomerSalesOrderListResp With {.CustomerSalesOrderList = Orders, .CustomerSalesOrderListCnt = Orders.Count}
            End SyncLock
        End Function

        Private Shared Function SameLine(ByVal SalesOrderID1 As String, ByVal PartNumber1 As String, ByVal SalesOrderID2 As String, ByVal PartNumber2 As String) As Boolean
            Return String.Equals(SalesOrderID1, SalesOrderID2) AndAlso String.Equals(PartNumber1, PartNumber2)
        End Function

        ''' <summary>
        ''' Replaces the record IsSame finds (it keeps that record's id) or adds Item with a new id.
        ''' With InsertOnly an existing record is refused with RecordExists.
        ''' </summary>
        Private Function Save(Of T)(ByVal AuthToken As String, ByVal Records As List(Of T), ByVal Item As T, ByVal IsSame As Func(Of T, Boolean),
                                    ByVal InsertOnly As Boolean, ByVal IdOf As Func(Of T, Long), ByVal SetId As Action(Of Long)) As CoreResponse
            Dim Info As StationInfo = StationOf(AuthToken)
            If Info Is Nothing Then Return New CoreResponse(ErrorCode.NotAuthorized, NOT_AUTHORIZED)
            SyncLock m_Lock
                Dim Index As Integer = Records.FindIndex(Function(R) IsSame(R))
                If Index >= 0 AndAlso InsertOnly Then Return New CoreResponse(ErrorCode.RecordExists, "The record exists.")
                If Index >= 0 Then
                    SetId(IdOf(Records(Index)))
                    Records(Index) = Item
                Else
                    m_LastRecordId += 1
                    SetId(m_LastRecordId)
                    Records.Add(Item)
                End If
                Info.LogTransaction(GetType(T).Name)
            End SyncLock
            Write("{0} {1} saved by {2}", GetType(T).Name, IdOf(Item), Info.Name)
            Return New CoreResponse()
        End Function
#End Region

#Region "UI service"
        Public Sub UISubscribe() Implements ICoreUIService.Subscribe
            AddSubscriber(m_UISubscribers, OperationContext.Current.GetCallbackChannel(Of ICoreUIServiceEvents)())
        End Sub

        Public Sub UIUnsubscribe() Implements ICoreUIService.Unsubscribe
            SyncLock m_Lock
                m_UISubscribers.Remove(OperationContext.Current.GetCallbackChannel(Of ICoreUIServiceEvents)())
            End SyncLock
        End Sub

        Public Function GetAllStations() As List(Of StationInfo) Implements ICoreUIService.GetAllStations
            SyncLock m_Lock
                Return m_Stations.Values.ToList()
            End SyncLock
        End Function

        ''' <summary>Reads the stations and their antennas from the data file again.</summary>
        Public Function UpdateStationList() As Boolean Implements ICoreUIService.UpdateStationList
            Dim Fresh As CoreData = CoreData.Load(m_DataFile)
            SyncLock m_Lock
                m_Data.Stations.Clear()
                m_Data.Stations.AddRange(Fresh.Stations)
                m_Data.Antennas.Clear()
                m_Data.Antennas.AddRange(Fresh.Antennas)
                LoadStations()
            End SyncLock
            Write("UpdateStationList: {0} stations", Fresh.Stations.Count)
            Return True
        End Function

        ''' <summary>One status per service endpoint: its contract, whether its host is open, its address.</summary>
        Public Function GetServiceStatuses() As List(Of ServiceStatus) Implements ICoreUIService.GetServiceStatuses
            Return Hosts.SelectMany(Function(H) H.Description.Endpoints.Select(Function(E) New ServiceStatus(E.Contract.Name, H.State = CommunicationState.Opened, E.Address.ToString()) With {
                .state = If(H.State = CommunicationState.Opened, ServiceStatus.ServiceState.Open, ServiceStatus.ServiceState.Closed)})).ToList()
        End Function

        ''' <summary>Keeps the info (status, logon times) of the stations still listed.</summary>
        Private Sub LoadStations()
            Dim Old As New Dictionary(Of String, StationInfo)(m_Stations)
            m_Stations.Clear()
            For Each Stn As StationMaster In m_Data.Stations
                Dim Info As StationInfo = Nothing
                If Old.TryGetValue(Stn.Name, Info) Then
                    Info.StnMaster = Stn
                Else
                    Info = New StationInfo(Stn, New StationStatus())
                End If
                m_Stations(Stn.Name) = Info
            Next
        End Sub
#End Region

#Region "Callbacks"
        Private Sub AddSubscriber(Of T)(ByVal Subscribers As List(Of T), ByVal Callback As T)
            SyncLock m_Lock
                If Not Subscribers.Contains(Callback) Then Subscribers.Add(Callback)
            End SyncLock
            Write("Subscribe {0}", GetType(T).Name)
        End Sub

        Private Sub NotifyUI(ByVal EventType As StationEventType, ByVal Info As StationInfo)
            Notify(m_UISubscribers, Sub(U) U.StationChanged(EventType, Info))
        End Sub

        ''' <summary>A subscriber whose call fails (its channel is gone) is dropped.</summary>
        Private Sub Notify(Of T)(ByVal Subscribers As List(Of T), ByVal Send As Action(Of T))
            Dim Targets As T()
            SyncLock m_Lock
                Targets = Subscribers.ToArray()
            End SyncLock
            m_Outbox.Add(Sub()
                             For Each Target As T In Targets
                                 Try
                                     Send(Target)
                                 Catch ex As Exception
                                     SyncLock m_Lock
                                         Subscribers.Remove(Target)
                                     End SyncLock
                                 End Try
                             Next
                         End Sub)
        End Sub

        Private Sub SendCallbacks()
            For Each Send As Action In m_Outbox.GetConsumingEnumerable()
                Send()
            Next
        End Sub
#End Region

        Private Sub Write(ByVal Format As String, ByVal ParamArray Args() As Object)
            If Log IsNot Nothing Then Log.WriteLine(DateTime.Now.ToString("HH:mm:ss.fff ") & String.Format(Format, Args))
        End Sub

#Region "Not called by the station's code"
        Private Shared Function NotInStandIn() As Exception
            Return New NotSupportedException("This operation is not part of the Core service stand-in.")
        End Function

        Public Function StationMaster_Update(ByVal AuthToken As String, ByVal _StationMaster As StationMaster) As CoreResponse Implements ICoreService.StationMaster_Update
            Throw NotInStandIn()
        End Function

        Public Function GetStationActivity(ByVal Authtoken As String, ByVal Station As String) As RFIDTagReadInfoResponse Implements ICoreService.GetStationActivity
            Throw NotInStandIn()
        End Function

        Public Function StationMaster_GetAll(ByVal Authtoken As String) As StationMasterListResponse Implements ICoreService.StationMaster_GetAll
            Throw NotInStandIn()
        End Function

        Public Function SalesOrderDetl_GetByIDandPartNum(ByVal AuthToken As String, ByVal SalesOrderID As String, ByVal PartNumber As String) As SalesOrderDetl Implements ICoreService.SalesOrderDetl_GetByIDandPartNum
            Throw NotInStandIn()
        End Function

        Public Function CustomerSalesOrder_GetByIDandPartNum(ByVal AuthToken As String, ByVal SalesOrderID As String, ByVal PartNumber As String) As CustomerSalesOrder Implements ICoreService.CustomerSalesOrder_GetByIDandPartNum
            Throw NotInStandIn()
        End Function

        Public Function PrintLabel_Insert(ByVal AuthToken As String, ByVal TheLabel As LabelPrint) As CoreResponse Implements ICoreService.PrintLabel_Insert
            Throw NotInStandIn()
        End Function

        Public Function PrintLabel_Update(ByVal AuthToken As String, ByVal TheLabel As LabelPrint) As CoreResponse Implements ICoreService.PrintLabel_Update
            Throw NotInStandIn()
        End Function

        Public Function PrintLabel_Delete(ByVal AuthToken As String, ByVal AssetId As String) As CoreResponse Implements ICoreService.PrintLabel_Delete
            Throw NotInStandIn()
        End Function

        Public Function PrintLabel_GetByPrintLabel(ByVal AuthToken As String, ByVal _PrintLabel As Boolean) As LabelPrintListResp Implements ICoreService.PrintLabel_GetByPrintLabel
            Throw NotInStandIn()
        End Function

        Public Function PrintLabel_GetByReprintLabel(ByVal AuthToken As String, ByVal _RePrintLabel As Boolean) As LabelPrintListResp Implements ICoreService.PrintLabel_GetByReprintLabel
            Throw NotInStandIn()
        End Function

        Public Function PrintLabel_GetByAssetId(ByVal AuthToken As String, ByVal _AssetId As String) As LabelPrintListResp Implements ICoreService.PrintLabel_GetByAssetId
            Throw NotInStandIn()
        End Function

        Public Function GetStationList() As List(Of StationMaster) Implements ICoreUIService.GetStationList
            Throw NotInStandIn()
        End Function

        Public Function UpdateStation(ByVal StnMaster As StationMaster) As Boolean Implements ICoreUIService.UpdateStation
            Throw NotInStandIn()
        End Function

        Public Function InsertStation(ByVal StnMaster As StationMaster) As Boolean Implements ICoreUIService.InsertStation
            Throw NotInStandIn()
        End Function

        Public Function DeleteStation(ByVal LineNumber As String) As Boolean Implements ICoreUIService.DeleteStation
            Throw NotInStandIn()
        End Function

        Public Function GetAntennaMasterList(ByVal StationName As String) As List(Of AntennaMaster) Implements ICoreUIService.GetAntennaMasterList
            Throw NotInStandIn()
        End Function

        Public Function UpdateAntennaMaster(ByVal AntMaster As AntennaMaster) As Boolean Implements ICoreUIService.UpdateAntennaMaster
            Throw NotInStandIn()
        End Function

        Public Function InsertAntennaMaster(ByVal AntMaster As AntennaMaster) As Boolean Implements ICoreUIService.InsertAntennaMaster
            Throw NotInStandIn()
        End Function

        Public Function DeleteAntennaMaster(ByVal StationName As String, ByVal AntID As Integer) As Boolean Implements ICoreUIService.DeleteAntennaMaster
            Throw NotInStandIn()
        End Function
#End Region

    End Class

End Namespace
