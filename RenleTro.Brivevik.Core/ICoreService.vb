' A duplex WCF service contract whose callbacks go through ICoreServiceEvents, so the binding must
' support a callback channel. Subscribe and Unsubscribe take no arguments and are separate from
' the data operations. A station presents its activation key to AuthenticateStation. Every later
' operation takes an auth token string as its first argument: station, antenna, observation, sales
' order, part and label-print operations. Writes report through CoreResponse, while single-record
' lookups return the entity itself.
Imports System.ServiceModel

<ServiceContract(CallbackContract:=GetType(ICoreServiceEvents))>
Public Interface ICoreService

    ''' <summary>
    ''' Request-reply rather than one-way, so the caller blocks until the service answers even
    ''' though nothing is returned.
    ''' </summary>
    <OperationContract()>
    Sub Subscribe()

    <OperationContract()>
    Sub Unsubscribe()

    <OperationContract()>
    Function GetVersion() As String

    'Autneticate a Station via its Activation Key
    '     ActivationKey - Unique Activation Key
    <OperationContract>
    Function AuthenticateStation(ByVal ActivationKey As String) As CoreAuthResponse

    ''' <summary>
    ''' Returns nothing, so the caller can only see a failure here as a fault, not as a response
    ''' code.
    ''' </summary>
    <OperationContract()>
    Sub StationLogOff(ByVal AuthToken As String)

    <OperationContract()>
    Function SetStationStatus(ByVal AuthToken As String, Status As StationStatus) As CoreResponse

    ''' <summary>
    ''' The service receives the whole StationMaster object, not a set of changed fields.
    ''' </summary>
    <OperationContract()>
    Function StationMaster_Update(ByVal AuthToken As String, _StationMaster As StationMaster) As CoreResponse

    ''' <summary>
    ''' Looks up a station by its string name and returns tag-read information wrapped in a response
    ''' type.
    ''' </summary>
    <OperationContract()>
    Function GetStationActivity(Authtoken As String, ByVal Station As String) As RFIDTagReadInfoResponse

    ''' <summary>
    ''' Returns AntennaMaster directly, so no error code comes back alongside a missing or refused
    ''' result.
    ''' </summary>
    <OperationContract()>
    Function GetAntennaMaster(ByVal Authtoken As String, AntennaId As Integer) As AntennaMaster

    <OperationContract()>
    Function StationMaster_GetAll(ByVal Authtoken As String) As StationMasterListResponse

    <OperationContract()>
    Function LogObservation(ByVal AuthToken As String, Obs As Observation) As CoreResponse

    ''' <summary>
    ''' Upsert and Insert variants exist side by side for sales order, customer sales order and
    ''' detail records. The caller chooses the behaviour by which operation it calls, since both
    ''' take the same argument type.
    ''' </summary>
    <OperationContract>
    Function SalesOrderMstr_Upsert(AuthToken As String, _SalesOrderMstr As SalesOrderMstr) As CoreResponse

    <OperationContract()>
    Function PartMaster_Upsert(ByVal AuthToken As String, _PartMaster As Part) As CoreResponse

    <OperationContract()>
    Function CustomerSalesOrder_Upsert(ByVal AuthToken As String, _CustomerSalesOrder As CustomerSalesOrder) As CoreResponse

    <OperationContract()>
    Function SalesOrderDetl_Upsert(AuthToken As String, _SalesOrderDetl As SalesOrderDetl) As CoreResponse

    <OperationContract()>
    Function SalesOrderDetl_Insert(ByVal AuthToken As String, _SalesOrderDetl As SalesOrderDetl) As CoreResponse

    <OperationContract()>
    Function CustomerSalesOrder_Insert(AuthToken As String, _CustomerSalesOrder As CustomerSalesOrder) As CoreResponse

    ''' <summary>
    ''' Needs both the sales order ID and the part number. It returns the bare SalesOrderDetl,
    ''' unlike the list lookups, which use a Resp wrapper.
    ''' </summary>
    <OperationContract()>
    Function SalesOrderDetl_GetByIDandPartNum(ByVal AuthToken As String, SalesOrderID As String, PartNumber As String) As SalesOrderDetl

    <OperationContract()>
    Function CustomerSalesOrder_GetByIDandPartNum(ByVal AuthToken As String, SalesOrderID As String, PartNumber As String) As CustomerSalesOrder

    <OperationContract()>
    Function PartMaster_GetAll(ByVal AuthToken As String) As PartListResp

    ''' <summary>
    ''' Gets all detail rows under one sales order ID as a list response.
    ''' </summary>
    <OperationContract()>
    Function SalesOrderDetl_GetAllBySalesOrderID(ByVal AuthToken As String, SalesOrderID As String) As SalesOrderDetlListResp

    <OperationContract()>
    Function CustomerSalesOrder_GetAll(ByVal AuthToken As String) As CustomerSalesOrderListResp

    <OperationContract()>
    Function CustomerSalesOrder_GetAllBySalesOrderID(ByVal AuthToken As String, SalesOrderID As String) As CustomerSalesOrderListResp

    <OperationContract()>
    Function SalesOrderMstr_Insert(ByVal AuthToken As String, ByVal _SalesOrderMstr As SalesOrderMstr) As CoreResponse

    ''' <summary>
    ''' Like the other single-record getters, this returns the entity with no response wrapper.
    ''' </summary>
    <OperationContract()>
    Function SalesOrderMstr_GetBySalesOrderID(ByVal AuthToken As String, SalesOrderID As String) As SalesOrderMstr

    <OperationContract()>
    Function PrintLabel_Insert(ByVal AuthToken As String, TheLabel As LabelPrint) As CoreResponse

    <OperationContract()>
    Function PrintLabel_Update(ByVal AuthToken As String, ByVal TheLabel As LabelPrint) As CoreResponse

    ''' <summary>
    ''' Parts are deleted by their ItemReference string, while labels are deleted by AssetId.
    ''' </summary>
    <OperationContract()>
    Function PartMaster_Delete(ByVal AuthToken As String, ItemReference As String) As CoreResponse

    <OperationContract()>
    Function PrintLabel_Delete(ByVal AuthToken As String, AssetId As String) As CoreResponse

    ''' <summary>
    ''' Takes a Boolean instead of a key, so the lookup is driven by that flag's value. The reprint
    ''' variant below works the same way.
    ''' </summary>
    <OperationContract()>
    Function PrintLabel_GetByPrintLabel(ByVal AuthToken As String, ByVal _PrintLabel As Boolean) As LabelPrintListResp

    <OperationContract()>
    Function PrintLabel_GetByReprintLabel(ByVal AuthToken As String, ByVal _RePrintLabel As Boolean) As LabelPrintListResp

    <OperationContract()>
    Function PrintLabel_GetByAssetId(ByVal AuthToken As String, ByVal _AssetId As String) As LabelPrintListResp

End Interface
