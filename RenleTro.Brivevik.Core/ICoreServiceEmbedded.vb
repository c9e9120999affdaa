' A request-reply contract with no callback channel, covering version, station authentication,
' log-off, status, antenna lookup and observation logging. Besides the plain AuthenticateStation,
' it offers AuthenticateStationDorado, which returns CoreAuthResponseDorado instead.
Imports System.ServiceModel

<ServiceContract()>
Public Interface ICoreServiceEmbedded

    <OperationContract()>
    Function GetVersion() As String

    'Autneticate a Station via its Activation Key
    '     ActivationKey - Unique Activation Key
    <OperationContract()>
    Function AuthenticateStation(ByVal ActivationKey As String) As CoreAuthResponse

    ''' <summary>
    ''' Takes the same activation key as AuthenticateStation but replies with a different response
    ''' type.
    ''' </summary>
    <OperationContract()>
    Function AuthenticateStationDorado(ByVal ActivationKey As String) As CoreAuthResponseDorado

    <OperationContract()>
    Sub StationLogOff(ByVal AuthToken As String)

    <OperationContract()>
    Function SetStationStatus(ByVal AuthToken As String, Status As StationStatus) As CoreResponse

    <OperationContract()>
    Function GetAntennaMaster(ByVal AuthToken As String, AntennaId As Integer) As AntennaMaster

    <OperationContract()>
    Function LogObservation(ByVal AuthToken As String, Obs As Observation) As CoreResponse


End Interface
