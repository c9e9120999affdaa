' Callback contract used by ICoreService. Every operation is one-way, so the service does not wait
' for the client, and the two delegates match the RFIDTagRead and LoadStatusChanged signatures.
Imports System.ServiceModel

Public Delegate Sub LoadStatusChangedDelegate(ByVal NewLoadStatus As LoadStatus)
Public Delegate Sub RFIDTagReadDelegate(ByVal TagInfo As RFIDTagReadInfo)
Public Interface ICoreServiceEvents

    ''' <summary>
    ''' Carries no data.
    ''' </summary>
    <OperationContract(IsOneWay:=True)>
    Sub placeholder()

    <OperationContract(IsOneWay:=True)>
    Sub RFIDTagRead(ByVal RFIDTagRead_Info As RFIDTagReadInfo)

    <OperationContract(IsOneWay:=True)>
    Sub LoadStatusChanged(ByVal NewLoadStatus As LoadStatus)


End Interface
