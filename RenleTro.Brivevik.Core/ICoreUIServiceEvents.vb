' Callback contract for ICoreUIService. Both callbacks are one-way, so the service sends them
' without waiting for a reply, and the two delegates mirror their signatures.
Imports System.ServiceModel


Public Delegate Sub StationChangedDelegate(ByVal EventType As StationEventType, ByVal StnInfo As StationInfo)
Public Delegate Sub ServiceStateChangedDelegate(ByVal Status As ServiceStatus)

Public Interface ICoreUIServiceEvents
    ''' <summary>
    ''' Sends the kind of change together with the affected station's details.
    ''' </summary>
    <OperationContract(IsOneWay:=True)>
    Sub StationChanged(ByVal EventType As StationEventType, ByVal StnInfo As StationInfo)

    <OperationContract(IsOneWay:=True)>
    Sub ServiceStateChanged(ByVal DBStatus As ServiceStatus)

End Interface
