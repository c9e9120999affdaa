' Duplex WCF proxy for ICoreUIService. Every constructor takes an InstanceContext that holds the
' object receiving server callbacks, and each operation forwards its arguments to the base Channel
' and returns the reply untouched. Subscribe and Unsubscribe send no data and return nothing, so a
' failure shows only as an exception. The Boolean results of the station and antenna edit calls
' are the service's own answers, passed straight back.
Imports System.ServiceModel

Public Class CoreUIClient
    Inherits DuplexClientBase(Of ICoreUIService)
    Implements ICoreUIService

    ''' <summary>
    ''' The object wrapped by callbackInstance must implement the callback contract of
    ''' ICoreUIService, or the client cannot be built.
    ''' </summary>
    Public Sub New(ByVal callbackInstance As InstanceContext)
        MyBase.New(callbackInstance)
    End Sub

    Public Sub New(ByVal callbackInstance As InstanceContext, ByVal endpointConfigurationName As String)
        MyBase.New(callbackInstance, endpointConfigurationName)
    End Sub

    Public Sub New(ByVal callbackInstance As InstanceContext, ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(callbackInstance, endpointConfigurationName, remoteAddress)
    End Sub

    Public Sub New(ByVal callbackInstance As InstanceContext, ByVal endpointConfigurationName As String, ByVal remoteAddress As EndpointAddress)
        MyBase.New(callbackInstance, endpointConfigurationName, remoteAddress)
    End Sub

    Public Sub New(ByVal callbackInstance As InstanceContext, ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As EndpointAddress)
        MyBase.New(callbackInstance, binding, remoteAddress)
    End Sub

    ''' <summary>
    ''' Channel opens the client on first use if it is not yet open, so this call can be the one
    ''' that actually connects.
    ''' </summary>
    Public Sub Subscribe() Implements ICoreUIService.Subscribe
        Me.Channel.Subscribe()
    End Sub

    Public Sub Unsubscribe() Implements ICoreUIService.Unsubscribe
        Me.Channel.Unsubscribe()
    End Sub

    Public Function DeleteStation(ByVal LineNumber As String) As Boolean Implements ICoreUIService.DeleteStation
        Return Me.Channel.DeleteStation(LineNumber)
    End Function

    Public Function GetAllStations() As List(Of StationInfo) Implements ICoreUIService.GetAllStations
        Return Me.Channel.GetAllStations()
    End Function

    Public Function GetServiceStatuses() As List(Of ServiceStatus) Implements ICoreUIService.GetServiceStatuses
        Return Me.Channel.GetServiceStatuses()
    End Function

    Public Function GetStationList() As List(Of StationMaster) Implements ICoreUIService.GetStationList
        Return Me.Channel.GetStationList()
    End Function

    Public Function GetAntennaMasterList(ByVal StationName As String) As List(Of AntennaMaster) Implements ICoreUIService.GetAntennaMasterList
        Return Me.Channel.GetAntennaMasterList(StationName)
    End Function

    Public Function GetVersion() As String Implements ICoreUIService.GetVersion
        Return Me.Channel.GetVersion()
    End Function

    Public Function InsertStation(ByVal StnMaster As StationMaster) As Boolean Implements ICoreUIService.InsertStation
        Return Me.Channel.InsertStation(StnMaster)
    End Function

    Public Function UpdateStation(ByVal StnMaster As StationMaster) As Boolean Implements ICoreUIService.UpdateStation
        Return Me.Channel.UpdateStation(StnMaster)
    End Function

    ''' <summary>
    ''' Unlike UpdateStation, this sends no station data at all.
    ''' </summary>
    Public Function UpdateStationList() As Boolean Implements ICoreUIService.UpdateStationList
        Return Me.Channel.UpdateStationList()
    End Function

    Public Function UpdateAntennaMaster(ByVal AntMstr As AntennaMaster) As Boolean Implements ICoreUIService.UpdateAntennaMaster
        Return Me.Channel.UpdateAntennaMaster(AntMstr)
    End Function

    Public Function InsertAntennaMaster(ByVal AntMstr As AntennaMaster) As Boolean Implements ICoreUIService.InsertAntennaMaster
        Return Me.Channel.InsertAntennaMaster(AntMstr)
    End Function

    ''' <summary>
    ''' Deletion identifies an antenna by station name plus antenna id, while insert and update send
    ''' a whole AntennaMaster.
    ''' </summary>
    Public Function DeleteAntennaMaster(ByVal StnName As String, ByVal AntId As Integer) As Boolean Implements ICoreUIService.DeleteAntennaMaster
        Return Me.Channel.DeleteAntennaMaster(StnName, AntId)
    End Function
End Class
