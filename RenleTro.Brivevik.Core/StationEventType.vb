' Kinds of station change. Their implicit values run 0 through 5 in declaration order.
Option Strict On
Public Enum StationEventType
    Added
    ConnectionStatusChanged
    Modified
    Removed
    StatusChanged
    ErrorStateChanged
End Enum
