' Stand-in for the maker's RenleTro.Threading library (not served by any registry):
' ThreadManager runs a subclass's ThreadMain on a background thread until ShutdownEvent is set.
Imports System.Threading

Namespace RenleTro.Threading

    Public MustInherit Class ThreadManager
        Private mThread As Thread
        Private ReadOnly mShutdownEvent As New ManualResetEvent(False)

        Protected MustOverride Sub ThreadMain()

        ''' <summary>Set by Shutdown; ThreadMain ends when it sees it.</summary>
        Public ReadOnly Property ShutdownEvent As ManualResetEvent
            Get
                Return mShutdownEvent
            End Get
        End Property

        Public Overridable ReadOnly Property Name As String
            Get
                Return Me.GetType().Name
            End Get
        End Property

        Public ReadOnly Property IsRunning As Boolean
            Get
                Return mThread IsNot Nothing AndAlso mThread.IsAlive
            End Get
        End Property

        ''' <summary>True where the subclass runs without its real connections (unit testing).</summary>
        Protected Overridable Function IsTesting() As Boolean
            Return False
        End Function

        Public Sub Start()
            If IsRunning Then Return
            mShutdownEvent.Reset()
            mThread = New Thread(AddressOf ThreadMain) With {.IsBackground = True, .Name = Name}
            mThread.Start()
        End Sub

        Public Sub Shutdown()
            mShutdownEvent.Set()
        End Sub

        ''' <summary>Asks the thread to end and waits for it; True when it ended in time.</summary>
        Public Function ShutdownWithWait(TimeoutMs As Integer) As Boolean
            mShutdownEvent.Set()
            Return mThread Is Nothing OrElse mThread.Join(TimeoutMs)
        End Function
    End Class

End Namespace
