''' <summary>
''' Receives duplex callbacks from the UI service and re-raises each as a Shared event. Listeners
''' therefore attach once to the type and hear every handler instance.
''' </summary>
Public Class CoreUICallbackHandler
    Implements ICoreUIServiceEvents

    Public Shared Event ServiceStateChangedEvent As ServiceStateChangedDelegate
    Public Shared Event StationEvent As StationChangedDelegate

    Public Sub ServiceStateChanged(ByVal DBStatus As ServiceStatus) Implements ICoreUIServiceEvents.ServiceStateChanged
        RaiseEvent ServiceStateChangedEvent(DBStatus)
    End Sub

    Public Sub StationChanged(ByVal EventType As StationEventType, ByVal StnInfo As StationInfo) Implements ICoreUIServiceEvents.StationChanged
        RaiseEvent StationEvent(EventType, StnInfo)
    End Sub
End Class
