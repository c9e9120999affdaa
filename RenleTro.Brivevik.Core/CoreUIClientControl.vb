Imports RenleTro.Logger
Imports System.ServiceModel
Imports RenleTro.Threading

''' <summary>
''' Background loop that connects the UI client, reports connection changes, pings the service while
''' connected, and rebuilds the client after a disconnect.
''' </summary>
Public Class CoreUIClientControl : Inherits RenleTro.Threading.ThreadManager
    Public Overrides ReadOnly Property Name As String
        Get
            Return "AppServiceClientControl"
        End Get
    End Property

    ''' <summary>
    ''' False whenever the client is Nothing, which it is between DisconnectSvcClient and the next
    ''' rebuild.
    ''' </summary>
    Public ReadOnly Property IsConnected() As Boolean
        Get
            Return (Me.m_SvcClnt IsNot Nothing AndAlso Me.m_SvcClnt.State = CommunicationState.Opened)
        End Get
    End Property

    Public Delegate Sub ConnectionStatusChangedDelegate(ByVal sender As Object, ByVal IsConnected As Boolean)

    Public Event ConnectionStatusChanged As ConnectionStatusChangedDelegate

    Private m_EndPointName As String = "Remote"

    ''' <summary>
    ''' Milliseconds. 15000 ms is the wait between pings once connected.
    ''' </summary>
    Private Const CMD_TIMEOUT_GET As Integer = 15000
    Private Const RECV_TIMEOUT As Integer = 5000
    ''' <summary>
    ''' 60 * 60 * 1000 = 3,600,000 ms, one hour. The next line is 24 * 60 * 60 * 1000 = 86,400,000
    ''' ms, one day.
    ''' </summary>
    Private Const LONG_RECV_TIMER As Integer = 60 * 60 * 1000
    Private Const EXTD_RECV_TIMER As Integer = 24 * 60 * 60 * 1000

    Private m_CurRecvTimeout As Integer = RECV_TIMEOUT

    ''' <summary>
    ''' Set at the end of every DisconnectSvcClient. ThreadMain watches it to build a fresh client.
    ''' </summary>
    Private m_DisconnectEvent As System.Threading.ManualResetEvent = New System.Threading.ManualResetEvent(False)

    'Thread triggers
    Private m_SubEvent As System.Threading.ManualResetEvent
    Private m_ReloadListEvent As System.Threading.ManualResetEvent
    Private m_CallbackContext As InstanceContext
    Private m_SvcUri As Uri
    Private m_SvcClnt As CoreUIClient
    Private m_StationName As String
    Private m_StaMaster As StationMaster
    Private m_SvcLastError As ErrorCode = ErrorCode.Success
    Private m_SvcLastErrorMsg As String = ""
    Private m_LastDBStatusUpdate As DateTime
    Private m_LastStationCheck As DateTime

    Public Sub New(ByVal EndPointName As String)
        Me.m_EndPointName = EndPointName
        Me.m_SubEvent = New System.Threading.ManualResetEvent(False)
        Me.m_ReloadListEvent = New System.Threading.ManualResetEvent(False)
        ' Each rebuilt client gets a callback context of its own in ThreadMain; the handler's
        ' events are Shared, so subscribers keep receiving callbacks across reconnects.
        Me.m_CallbackContext = New InstanceContext(New CoreUICallbackHandler)
        ' Creating the client does not open it. The first Subscribe in ThreadMain does.
        Me.m_SvcClnt = New CoreUIClient(Me.m_CallbackContext, Me.m_EndPointName)
    End Sub

    Protected Sub Connect()

    End Sub

    ''' <summary>
    ''' Returns an empty list when not connected or when the call throws.
    ''' </summary>
    Public Function GetAllStations() As List(Of StationInfo)
        Try
            If Me.IsConnected Then
                Return Me.m_SvcClnt.GetAllStations()
            End If
        Catch ex As Exception

        End Try
        Return New List(Of StationInfo)
    End Function

    Public Sub UpdateStationList()
        Try
            If Me.IsConnected Then
                Me.m_SvcClnt.UpdateStationList()
            Else

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when not connected or on failure, so callers must check for Nothing.
    ''' </summary>
    Public Function GetServiceStatuses() As List(Of ServiceStatus)
        Try
            If Me.IsConnected Then
                Return Me.m_SvcClnt.GetServiceStatuses()
            End If
        Catch ex As Exception

        End Try
        Return Nothing
    End Function


    Protected Overrides Sub ThreadMain()
        Me.m_LastDBStatusUpdate = DateTime.Now
        Me.m_LastStationCheck = DateTime.Now.Subtract(New TimeSpan(0, 0, 10))

        ' Indexes are 0 reload, 1 disconnect, 2 shutdown. WaitAny reports the lowest index when
        ' several are set.
        Dim WaitEvents() As System.Threading.WaitHandle = New System.Threading.WaitHandle(2) {Me.m_ReloadListEvent, Me.m_DisconnectEvent, Me.ShutdownEvent}
        Dim ShutdownThread As Boolean = False
        Dim WasConnected As Boolean = False
        Dim RecvTimeout As Integer = RECV_TIMEOUT
        Dim StaChkTimer As Stopwatch = New Stopwatch
        ' 1 ms threshold, so the first connection attempt happens on the first pass.
        Me.m_CurRecvTimeout = 1
        StaChkTimer.Start()
        Do
            Try
                ' Polls for shutdown for up to 100 ms each pass.
                If Me.ShutdownEvent.WaitOne(100, False) Then
                    ShutdownThread = True
                Else


                    'The service client has adandoned the transaction and 
                    'will no longer care about the response.
                    If Me.m_DisconnectEvent.WaitOne(0, False) Then
                        ' DisconnectSvcClient sets m_DisconnectEvent itself. The Reset must come
                        ' after it, or the event stays set and the client is torn down again on
                        ' every pass.
                        Me.DisconnectSvcClient()
                        Me.m_DisconnectEvent.Reset()

                        RaiseEvent ConnectionStatusChanged(Me, False)

                        ' A closed or aborted WCF client cannot be reopened, and its callback
                        ' context was closed with it, so a new one is built on a new context.
                        Me.m_CallbackContext = New InstanceContext(New CoreUICallbackHandler)
                        Me.m_SvcClnt = New CoreUIClient(Me.m_CallbackContext, Me.m_EndPointName)
                        StaChkTimer = Stopwatch.StartNew
                    End If

                    'Service client isn't connected
                    If Not (Me.IsConnected) Then
                        ' WasConnected true means the previous pass was connected. The loss is
                        ' reported once and the retry timer restarts.
                        If WasConnected Then
                            StaChkTimer = Stopwatch.StartNew
                            RaiseEvent ConnectionStatusChanged(Me, False)
                            WasConnected = False
                        End If

                        'We only try to reconnect once every five seconds in a separate thread
                        'Failure to do so can lock up the program for 20 seconds when no wireless is
                        'connected to the network.
                        If StaChkTimer.ElapsedMilliseconds > Me.m_CurRecvTimeout Then
                            ' Stopped and zeroed. It is restarted only if the attempt fails.
                            StaChkTimer.Reset()
                            ' A failed attempt leaves m_SvcClnt Nothing and m_DisconnectEvent set,
                            ' so the next pass builds a fresh client before retrying.
                            If Not ConnectToApplicationService() Then
                                StaChkTimer = Stopwatch.StartNew
                            Else
                                WasConnected = True
                                RaiseEvent ConnectionStatusChanged(Me, True)
                            End If
                        End If
                    Else
                        ' RecvTimeout stays at 15000 ms from here on, including after later
                        ' disconnects.
                        RecvTimeout = CMD_TIMEOUT_GET
                    End If

                    Select Case System.Threading.WaitHandle.WaitAny(WaitEvents, RecvTimeout, False)
                        Case System.Threading.WaitHandle.WaitTimeout 'Nothing happened, ping the service
                            If Me.IsConnected Then
                                ' GetVersion serves as the keepalive. If it throws, the exception
                                ' is logged below, and a faulted channel makes IsConnected false
                                ' on the next pass.
                                Me.m_SvcClnt.GetVersion()
                            End If
                    End Select

                End If

            Catch ex As Exception
                ' Every exception is logged and the loop continues. Only ShutdownEvent ends it.
                AppLogger.LogMsg(LogLevel.Error, "Exception in {0}", ex)
            End Try
        Loop Until (ShutdownThread)

        ' This also sets m_DisconnectEvent.
        DisconnectSvcClient()

    End Sub

    ''' <summary>
    ''' Subscribe is the call that opens the channel. On any failure the client is torn down so that
    ''' a new one is built.
    ''' </summary>
    Private Function ConnectToApplicationService() As Boolean
        Try
            Me.m_SvcClnt.Subscribe()
            Return True
        Catch ex As Exception
            'We encountered a problem with the client and must reset it.
            'It could be an authentication problem or a version problem.
            Me.DisconnectSvcClient()
        End Try
        Return False
    End Function


    Private Sub DisconnectSvcClient()

        Try
            'We are no longer authenticated
            If (Not Me.m_SvcClnt Is Nothing) Then
                ' A faulted channel cannot be closed gracefully, so it is aborted.
                If (Me.m_SvcClnt.State <> CommunicationState.Faulted) Then
                    ' Unsubscribe is sent only over an open channel. A client still in the Created
                    ' state is just closed.
                    If Me.IsConnected Then
                        Me.m_SvcClnt.Unsubscribe()
                    End If
                    Me.m_SvcClnt.Close()
                Else
                    Me.m_SvcClnt.Abort()
                End If

            End If
        Catch ex As Exception
            ' Abort releases the channel when Unsubscribe or Close throws. Under Mono, Abort of
            ' a client whose channel never connected tries to connect first and throws.
            Try
                Me.m_SvcClnt.Abort()
            Catch abortEx As Exception
            End Try
        Finally
            ' Always cleared, so IsConnected stays false until ThreadMain builds a new client.
            Me.m_SvcClnt = Nothing
        End Try

        ' Signals ThreadMain to rebuild. This also happens when the disconnect was started by the
        ' loop itself.
        Me.m_DisconnectEvent.Set()
    End Sub

End Class
