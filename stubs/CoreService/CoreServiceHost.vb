' Stand-in for the Core service's host: opens the three service endpoints over net.tcp (security None)
' on 127.0.0.1, ICoreService on the base port, ICoreUIService on base+1, ICoreServiceEmbedded on base+2,
' one ServiceHost each around the one service object.
Imports System.ServiceModel
Imports RenleTro.Brivevik.Core

Namespace Brivevik.CoreService

    Public Class CoreServiceHost
        Public Const DefaultBasePort As Integer = 8731

        Public ReadOnly Service As CoreServiceStandIn
        Public ReadOnly BasePort As Integer
        Private m_Hosts As ServiceHost()

        Public Sub New(ByVal DataFile As String, ByVal BasePort As Integer)
            Service = New CoreServiceStandIn(DataFile)
            Me.BasePort = BasePort
        End Sub

        Public ReadOnly Property CoreServiceAddress As String
            Get
                Return String.Format("net.tcp://127.0.0.1:{0}/CoreService", BasePort)
            End Get
        End Property

        Public ReadOnly Property CoreUIServiceAddress As String
            Get
                Return String.Format("net.tcp://127.0.0.1:{0}/CoreUIService", BasePort + 1)
            End Get
        End Property

        Public ReadOnly Property CoreServiceEmbeddedAddress As String
            Get
                Return String.Format("net.tcp://127.0.0.1:{0}/CoreServiceEmbedded", BasePort + 2)
            End Get
        End Property

        ''' <summary>Opens the endpoints; the data (and the signed-in tokens) stay across Stop and Start.</summary>
        Public Sub Start()
            Dim Binding As New NetTcpBinding(SecurityMode.None)
            m_Hosts = {New ServiceHost(Service), New ServiceHost(Service), New ServiceHost(Service)}
            m_Hosts(0).AddServiceEndpoint(GetType(ICoreService), Binding, CoreServiceAddress)
            m_Hosts(1).AddServiceEndpoint(GetType(ICoreUIService), Binding, CoreUIServiceAddress)
            m_Hosts(2).AddServiceEndpoint(GetType(ICoreServiceEmbedded), Binding, CoreServiceEmbeddedAddress)
            Service.Hosts = m_Hosts
            For Each Host As ServiceHost In m_Hosts
                Host.Open()
            Next
        End Sub

        Public Sub [Stop]()
            If m_Hosts Is Nothing Then Return
            For Each Host As ServiceHost In m_Hosts
                Try
                    Host.Close(TimeSpan.FromSeconds(2))
                Catch ex As Exception
                    Host.Abort()
                End Try
            Next
            m_Hosts = Nothing
        End Sub
    End Class

End Namespace
