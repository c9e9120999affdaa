''' <summary>
''' WCF client proxy for ICoreServiceEmbedded built on ClientBase. Each constructor chooses how the
''' endpoint is found: by configuration, by a configured name plus an address, or by an explicit
''' binding and address. Each operation hands its arguments unchanged to the base Channel and
''' returns the reply as is. Every operation except GetVersion and the two authenticate calls takes
''' an AuthToken string and passes it through without checking it. Transport failures reach the
''' caller as exceptions from the channel rather than as a return value.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
Public Class CoreServiceEmbeddedClient
    Inherits System.ServiceModel.ClientBase(Of RenleTro.Brivevik.Core.ICoreServiceEmbedded)
    Implements ICoreServiceEmbedded
    
    ''' <summary>
    ''' Uses the single client endpoint in configuration for this contract. ClientBase throws if it
    ''' finds none, or more than one.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal endpointConfigurationName As String)
        MyBase.New(endpointConfigurationName)
    End Sub
    
    ''' <summary>
    ''' The address given here replaces the configured one, while the binding still comes from the
    ''' named endpoint.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Needs no configuration file, because binding and address are both supplied in code.
    ''' </summary>
    Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(binding, remoteAddress)
    End Sub
    
    Public Function GetVersion() As String Implements RenleTro.Brivevik.Core.ICoreServiceEmbedded.GetVersion
        Return MyBase.Channel.GetVersion
    End Function
    
    Public Function AuthenticateStation(ByVal ActivationKey As String) As RenleTro.Brivevik.Core.CoreAuthResponse Implements RenleTro.Brivevik.Core.ICoreServiceEmbedded.AuthenticateStation
        Return MyBase.Channel.AuthenticateStation(ActivationKey)
    End Function
    
    Public Function AuthenticateStationDorado(ByVal ActivationKey As String) As RenleTro.Brivevik.Core.CoreAuthResponseDorado Implements RenleTro.Brivevik.Core.ICoreServiceEmbedded.AuthenticateStationDorado
        Return MyBase.Channel.AuthenticateStationDorado(ActivationKey)
    End Function
    
    ''' <summary>
    ''' No reply comes back, so the caller learns of a failure only through an exception from the
    ''' channel.
    ''' </summary>
    Public Sub StationLogOff(ByVal AuthToken As String) Implements RenleTro.Brivevik.Core.ICoreServiceEmbedded.StationLogOff
        MyBase.Channel.StationLogOff(AuthToken)
    End Sub
    
    Public Function SetStationStatus(ByVal AuthToken As String, ByVal Status As RenleTro.Brivevik.Core.StationStatus) As RenleTro.Brivevik.Core.CoreResponse Implements RenleTro.Brivevik.Core.ICoreServiceEmbedded.SetStationStatus
        Return MyBase.Channel.SetStationStatus(AuthToken, Status)
    End Function
    
    Public Function GetAntennaMaster(ByVal AuthToken As String, ByVal AntennaId As Integer) As RenleTro.Brivevik.Core.AntennaMaster Implements RenleTro.Brivevik.Core.ICoreServiceEmbedded.GetAntennaMaster
        Return MyBase.Channel.GetAntennaMaster(AuthToken, AntennaId)
    End Function
    
    Public Function LogObservation(ByVal AuthToken As String, ByVal Obs As RenleTro.Brivevik.Core.Observation) As RenleTro.Brivevik.Core.CoreResponse Implements RenleTro.Brivevik.Core.ICoreServiceEmbedded.LogObservation
        Return MyBase.Channel.LogObservation(AuthToken, Obs)
    End Function
End Class
