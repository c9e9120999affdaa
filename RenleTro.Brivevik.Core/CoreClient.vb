' A duplex service client lets a station call the core service and receive calls pushed back from
' it. CoreClient sends each ICoreService operation, unchanged, through the channel that
' DuplexClientBase manages. The InstanceContext given to its constructor wraps the object that the
' service calls back into. CoreCallbackHandler is that object: it implements ICoreServiceEvents,
' re-raises each callback as a Shared event, then writes a debug log line. Code that wants tag
' reads or load status changes handles the Shared events and does not need a reference to the
' handler instance.
Imports System.ServiceModel
Imports RenleTro
Imports RenleTro.Logger

''' <summary>
''' Client proxy whose members only delegate to the channel. Shared state and sessions belong to the
''' DuplexClientBase base class. Once the channel faults, WCF rejects further calls on this
''' instance, so a new CoreClient is needed.
''' </summary>
Public Class CoreClient
    Inherits DuplexClientBase(Of ICoreService)
    Implements ICoreService

    ''' <summary>
    ''' Takes the endpoint from the application configuration. WCF uses the only endpoint configured
    ''' for ICoreService and throws if there is none or more than one. callbackInstance should wrap
    ''' a CoreCallbackHandler, or another ICoreServiceEvents implementation, so that server calls
    ''' have a target.
    ''' </summary>
    Public Sub New(ByVal callbackInstance As InstanceContext)
        MyBase.New(callbackInstance)
    End Sub

    ''' <summary>
    ''' endpointConfigurationName picks a named client endpoint from configuration, which removes
    ''' the single-endpoint requirement of the shorter overload.
    ''' </summary>
    Public Sub New(ByVal callbackInstance As InstanceContext, ByVal endpointConfigurationName As String)
        MyBase.New(callbackInstance, endpointConfigurationName)
    End Sub

    ''' <summary>
    ''' Keeps the binding from the named configuration but connects to remoteAddress. This lets one
    ''' configuration entry serve stations that reach the core at different URIs.
    ''' </summary>
    Public Sub New(ByVal callbackInstance As InstanceContext, ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(callbackInstance, endpointConfigurationName, remoteAddress)
    End Sub

    ''' <summary>
    ''' Same as the string overload, but takes an EndpointAddress, which can also carry identity or
    ''' headers.
    ''' </summary>
    Public Sub New(ByVal callbackInstance As InstanceContext, ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(callbackInstance, endpointConfigurationName, remoteAddress)
    End Sub

    ''' <summary>
    ''' Sets up the endpoint entirely in code, with no configuration file entry. The binding must
    ''' support duplex contracts, or the channel cannot be created.
    ''' </summary>
    Public Sub New(ByVal callbackInstance As InstanceContext, ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(callbackInstance, binding, remoteAddress)
    End Sub

    ''' <summary>
    ''' Plain forwarding. Whether callbacks start flowing depends on the service. The base class
    ''' opens the channel on first use if Open was not called first.
    ''' </summary>
    Public Sub Subscribe() Implements ICoreService.Subscribe
        MyBase.Channel.Subscribe()
    End Sub

    Public Sub Unsubscribe() Implements ICoreService.Unsubscribe
        MyBase.Channel.Unsubscribe()
    End Sub

    ''' <summary>
    ''' Needs no AuthToken, so it can be called before AuthenticateStation, for example to check the
    ''' connection.
    ''' </summary>
    Public Function GetVersion() As String Implements ICoreService.GetVersion
        Return MyBase.Channel.GetVersion
    End Function

    ''' <summary>
    ''' ActivationKey goes through unchanged. The CoreAuthResponse is returned as received, with no
    ''' local checks.
    ''' </summary>
    Public Function AuthenticateStation(ActivationKey As String) As CoreAuthResponse Implements ICoreService.AuthenticateStation
        Return MyBase.Channel.AuthenticateStation(ActivationKey)
    End Function

    ''' <summary>
    ''' Every method from here on takes an AuthToken string as its first argument and passes it to
    ''' the service without checking it. An empty or stale token is rejected only by the service, if
    ''' at all.
    ''' </summary>
    Public Sub StationLogOff(AuthToken As String) Implements ICoreService.StationLogOff
        MyBase.Channel.StationLogOff(AuthToken)
    End Sub

    ''' <summary>
    ''' Calls that return CoreResponse hand back the service result as is. Callers must read it to
    ''' learn whether the operation succeeded, because this class throws only on transport or fault
    ''' errors.
    ''' </summary>
    Public Function SetStationStatus(AuthToken As String, Status As StationStatus) As CoreResponse Implements ICoreService.SetStationStatus
        Return MyBase.Channel.SetStationStatus(AuthToken, Status)
    End Function

    Public Function StationMaster_Update(AuthToken As String, _StationMaster As StationMaster) As CoreResponse Implements ICoreService.StationMaster_Update
        Return MyBase.Channel.StationMaster_Update(AuthToken, _StationMaster)
    End Function

    ''' <summary>
    ''' Station names the station whose activity is asked for, separate from the station implied by
    ''' AuthToken.
    ''' </summary>
    Public Function GetStationActivity(AuthToken As String, Station As String) As RFIDTagReadInfoResponse Implements ICoreService.GetStationActivity
        Return MyBase.Channel.GetStationActivity(AuthToken, Station)
    End Function

    ''' <summary>
    ''' Antenna is sent as an Integer key. If no matching antenna exists, the result is whatever the
    ''' service returns.
    ''' </summary>
    Public Function GetAntennaMaster(AuthToken As String, Antenna As Integer) As AntennaMaster Implements ICoreService.GetAntennaMaster
        Return MyBase.Channel.GetAntennaMaster(AuthToken, Antenna)
    End Function

    Public Function StationMaster_GetAll(Authtoken As String) As StationMasterListResponse Implements ICoreService.StationMaster_GetAll
        Return MyBase.Channel.StationMaster_GetAll(Authtoken)
    End Function

    Public Function LogObservation(AuthToken As String, Obs As Observation) As CoreResponse Implements ICoreService.LogObservation
        Return MyBase.Channel.LogObservation(AuthToken, Obs)
    End Function

    Public Function PartMaster_Delete(AuthToken As String, ItemReference As String) As CoreResponse Implements ICoreService.PartMaster_Delete
        Return MyBase.Channel.PartMaster_Delete(AuthToken, ItemReference)
    End Function

    Public Function PartMaster_Upsert(AuthToken As String, _Part As Part) As CoreResponse Implements ICoreService.PartMaster_Upsert
        Return MyBase.Channel.PartMaster_Upsert(AuthToken, _Part)
    End Function

    Public Function SalesOrderMstr_Upsert(AuthToken As String, _SalesOrderMstr As SalesOrderMstr) As CoreResponse Implements ICoreService.SalesOrderMstr_Upsert
        Return MyBase.Channel.SalesOrderMstr_Upsert(AuthToken, _SalesOrderMstr)
    End Function

    Public Function SalesOrderMstr_Insert(AuthToken As String, _SalesOrderMstr As SalesOrderMstr) As CoreResponse Implements ICoreService.SalesOrderMstr_Insert
        Return MyBase.Channel.SalesOrderMstr_Insert(AuthToken, _SalesOrderMstr)
    End Function

    Public Function SalesOrderDetl_Insert(AuthToken As String, _SalesOrderDetl As SalesOrderDetl) As CoreResponse Implements ICoreService.SalesOrderDetl_Insert
        Return MyBase.Channel.SalesOrderDetl_Insert(AuthToken, _SalesOrderDetl)
    End Function

    Public Function CustomerSalesOrder_Insert(AuthToken As String, _CustomerSalesOrder As CustomerSalesOrder) As CoreResponse Implements ICoreService.CustomerSalesOrder_Insert
        Return MyBase.Channel.CustomerSalesOrder_Insert(AuthToken, _CustomerSalesOrder)
    End Function

    Public Function CustomerSalesOrder_Upsert(AuthToken As String, _CustomerSalesOrder As CustomerSalesOrder) As CoreResponse Implements ICoreService.CustomerSalesOrder_Upsert
        Return MyBase.Channel.CustomerSalesOrder_Upsert(AuthToken, _CustomerSalesOrder)
    End Function

    Public Function SalesOrderDetl_Upsert(AuthToken As String, _SalesOrderDetl As SalesOrderDetl) As CoreResponse Implements ICoreService.SalesOrderDetl_Upsert
        Return MyBase.Channel.SalesOrderDetl_Upsert(AuthToken, _SalesOrderDetl)
    End Function

    ''' <summary>
    ''' Looks up a detail line by a two-part key of sales order ID and part number. Both strings are
    ''' sent as given, with no trimming or case changes.
    ''' </summary>
    Public Function SalesOrderDetl_GetByIDandPartNum(AuthToken As String, SalesOrderID As String, PartNumber As String) As SalesOrderDetl Implements ICoreService.SalesOrderDetl_GetByIDandPartNum
        Return MyBase.Channel.SalesOrderDetl_GetByIDandPartNum(AuthToken, SalesOrderID, PartNumber)
    End Function

    Public Function CustomerSalesOrder_GetByIDandPartNum(AuthToken As String, SalesOrderID As String, PartNumber As String) As CustomerSalesOrder Implements ICoreService.CustomerSalesOrder_GetByIDandPartNum
        Return MyBase.Channel.CustomerSalesOrder_GetByIDandPartNum(AuthToken, SalesOrderID, PartNumber)
    End Function

    Public Function PartMaster_GetAll(AuthToken As String) As PartListResp Implements ICoreService.PartMaster_GetAll
        Return MyBase.Channel.PartMaster_GetAll(AuthToken)
    End Function

    Public Function SalesOrderDetl_GetAllBySalesOrderID(AuthToken As String, SalesOrderID As String) As SalesOrderDetlListResp Implements ICoreService.SalesOrderDetl_GetAllBySalesOrderID
        Return MyBase.Channel.SalesOrderDetl_GetAllBySalesOrderID(AuthToken, SalesOrderID)
    End Function

    Public Function CustomerSalesOrder_GetAll(AuthToken As String) As CustomerSalesOrderListResp Implements ICoreService.CustomerSalesOrder_GetAll
        Return MyBase.Channel.CustomerSalesOrder_GetAll(AuthToken)
    End Function

    Public Function CustomerSalesOrder_GetAllBySalesOrderID(AuthToken As String, SalesOrderID As String) As CustomerSalesOrderListResp Implements ICoreService.CustomerSalesOrder_GetAllBySalesOrderID
        Return MyBase.Channel.CustomerSalesOrder_GetAllBySalesOrderID(AuthToken, SalesOrderID)
    End Function

    Public Function SalesOrderMstr_GetBySalesOrderID(AuthToken As String, SalesOrderID As String) As SalesOrderMstr Implements ICoreService.SalesOrderMstr_GetBySalesOrderID
        Return MyBase.Channel.SalesOrderMstr_GetBySalesOrderID(AuthToken, SalesOrderID)
    End Function

    Public Function PrintLabel_Insert(AuthToken As String, TheLabel As LabelPrint) As CoreResponse Implements ICoreService.PrintLabel_Insert
        Return MyBase.Channel.PrintLabel_Insert(AuthToken, TheLabel)
    End Function

    Public Function PrintLabel_Update(AuthToken As String, TheLabel As LabelPrint) As CoreResponse Implements ICoreService.PrintLabel_Update
        Return MyBase.Channel.PrintLabel_Update(AuthToken, TheLabel)
    End Function

    Public Function PrintLabel_Delete(AuthToken As String, AssetId As String) As CoreResponse Implements ICoreService.PrintLabel_Delete
        Return MyBase.Channel.PrintLabel_Delete(AuthToken, AssetId)
    End Function

    ''' <summary>
    ''' The Boolean is sent as a filter value, so passing False asks the service for records whose
    ''' print flag is False, not for all records.
    ''' </summary>
    Public Function PrintLabel_GetByPrintLabel(ByVal AuthToken As String, ByVal _PrintLabel As Boolean) As LabelPrintListResp Implements ICoreService.PrintLabel_GetByPrintLabel
        Return MyBase.Channel.PrintLabel_GetByPrintLabel(AuthToken, _PrintLabel)
    End Function

    ''' <summary>
    ''' Works like PrintLabel_GetByPrintLabel, but filters on the reprint flag.
    ''' </summary>
    Public Function PrintLabel_GetByReprintLabel(ByVal AuthToken As String, ByVal _RePrintLabel As Boolean) As LabelPrintListResp Implements ICoreService.PrintLabel_GetByReprintLabel
        Return MyBase.Channel.PrintLabel_GetByReprintLabel(AuthToken, _RePrintLabel)
    End Function

    ''' <summary>
    ''' Returns a list response even though it filters by asset ID, so the caller must handle zero
    ''' or several matches.
    ''' </summary>
    Public Function PrintLabel_GetByAssetId(ByVal AuthToken As String, ByVal _AssetId As String) As LabelPrintListResp Implements ICoreService.PrintLabel_GetByAssetId
        Return MyBase.Channel.PrintLabel_GetByAssetId(AuthToken, _AssetId)
    End Function

End Class

''' <summary>
''' Callback target that WCF runs when the service calls ICoreServiceEvents. The events are Shared,
''' so every handler instance raises the same events. A subscriber stays referenced by the type
''' until it removes its handler.
''' </summary>
Public Class CoreCallbackHandler
    Implements ICoreServiceEvents

    Public Shared Event RFIDTagReadEvent As RFIDTagReadDelegate
    Public Shared Event LoadStatusChangedEvent As LoadStatusChangedDelegate


    Public Sub New()
    End Sub

    Public Sub placeholder() Implements ICoreServiceEvents.placeholder

    End Sub

    Public Sub RFIDTagRead(RFIDTagRead_Info As RFIDTagReadInfo) Implements ICoreServiceEvents.RFIDTagRead
        ' RaiseEvent does nothing when no handler is attached. Handlers run on the callback
        ' dispatch thread before the log line, so an exception in a handler skips the log and goes
        ' back into WCF's callback processing.
        RaiseEvent RFIDTagReadEvent(RFIDTagRead_Info)
        ' EPCData is read only after the event is raised. If RFIDTagRead_Info is Nothing,
        ' subscribers still receive it, and this line then throws.
        AppLogger.LogMsg(LogLevel.Debug, "Service Callback RFIDTagRead EPC: {0}", RFIDTagRead_Info.EPCData)
    End Sub

    Public Sub LoadStatusChanged(NewLoadStatus As LoadStatus) Implements ICoreServiceEvents.LoadStatusChanged
        ' Same order as RFIDTagRead: subscribers first, then the debug log.
        RaiseEvent LoadStatusChangedEvent(NewLoadStatus)
        ' NewLoadStatus itself fills the {0} placeholder, so the logged text is however the logger
        ' formats that value.
        AppLogger.LogMsg(LogLevel.Debug, "Service Callback LoadStatusChanged EPC: {0}", NewLoadStatus)
    End Sub

End Class
