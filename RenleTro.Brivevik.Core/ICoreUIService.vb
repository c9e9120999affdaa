' A duplex contract for a UI client, with callbacks through ICoreUIServiceEvents. None of its
' operations take an auth token. Callers subscribe, read station, service-status and antenna
' lists, and insert, update or delete stations and antennas. Each write operation reports only a
' Boolean rather than an ErrorCode.
Imports System.ServiceModel

<ServiceContract(CallbackContract:=GetType(ICoreUIServiceEvents))>
Public Interface ICoreUIService

    <OperationContract()>
    Function GetVersion() As String

    <OperationContract()>
    Sub Subscribe()

    <OperationContract()>
    Sub Unsubscribe()

    <OperationContract()>
    Function GetAllStations() As List(Of StationInfo)

    ''' <summary>
    ''' Takes no argument, unlike UpdateStation, which sends a single StationMaster.
    ''' </summary>
    <OperationContract()>
    Function UpdateStationList() As Boolean

    <OperationContract()>
    Function GetServiceStatuses() As List(Of ServiceStatus)

    <OperationContract()>
    Function GetStationList() As List(Of StationMaster)

    <OperationContract()>
    Function UpdateStation(ByVal StnMaster As StationMaster) As Boolean

    <OperationContract()>
    Function InsertStation(ByVal StnMaster As StationMaster) As Boolean

    ''' <summary>
    ''' A station is removed by a LineNumber string rather than by a StationMaster.
    ''' </summary>
    <OperationContract()>
    Function DeleteStation(LineNumber As String) As Boolean

    ''' <summary>
    ''' Antennas are listed per station name.
    ''' </summary>
    <OperationContract()>
    Function GetAntennaMasterList(ByVal StationName As String) As List(Of AntennaMaster)

    <OperationContract()>
    Function UpdateAntennaMaster(ByVal AntMaster As AntennaMaster) As Boolean

    <OperationContract()>
    Function InsertAntennaMaster(ByVal AntMaster As AntennaMaster) As Boolean

    ''' <summary>
    ''' Needs both the station name and the antenna ID, so an antenna is identified within its
    ''' station.
    ''' </summary>
    <OperationContract()>
    Function DeleteAntennaMaster(ByVal StationName As String, ByVal AntID As Integer) As Boolean

End Interface
