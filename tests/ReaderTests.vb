Imports System.Collections.Concurrent
Imports Brivevik.ScanningStations
Imports Xunit

Namespace Brivevik.Tests

    ''' <summary>
    ''' LLRPControl over the LLRP stand-in, which connects to the reader address "127.0.0.1:port". Each test opens its
    ''' own listener there in place of the devices program and sends it tag lines as the devices program does.
    ''' </summary>
    Public Class ReaderTests

        ''' <summary>
        ''' Upper bound in milliseconds for every event wait and for shutdown in Dispose.
        ''' </summary>
        Private Const WAIT_MS As Integer = 5000
        ''' <summary>
        ''' The EPC sent in tag lines; the tests expect GetHexStringFull to return it unchanged.
        ''' </summary>
        Private Const TAG_HEX As String = "3000300833B2DDD9014000000001"

        <Fact>
        Public Sub EnabledReading_ReportsTagsAndDisableStopsThem()
            ' Using disposes in reverse order, so the Reader shuts the control down before the
            ' LineServer closes.
            Using port As New LineServer(), reader As New Reader(New LLRPControl("127.0.0.1:" & port.Port))
                port.Start()
                ' Antenna 2 is enabled before Start, so the tag line on antenna 2 is reported.
                reader.Ctrl.SetAntennaConfiguration(2, True, 30, -70)
                reader.Ctrl.Start()
                ' Once connected, the control reports 4 antennas and this activation key.
                Assert.True(reader.WaitConnection(True))
                Assert.Equal(4, reader.Ctrl.NumAntennas)
                Assert.Equal("370000000001:00:16:25:00:00:01", reader.Ctrl.ActivationKey)

                ' Tags flow only after EnableRead, once the state reaches Running.
                reader.Ctrl.EnableRead()
                Assert.True(reader.WaitState(LLRPControl.CtrlState.Running))
                ' A tag line is "tag", the hex EPC, the antenna and the RSSI, separated by spaces;
                ' it arrives as one TagObserved list holding one tag with those values.
                port.Send("tag " & TAG_HEX & " 2 -55")
                Dim tag As LLRPControl.TagActivity = reader.NextTags().Single()
                Assert.Equal(TAG_HEX, tag.EPCTag.GetHexStringFull())
                Assert.Equal(2, tag.Antenna)
                Assert.Equal(-55, CInt(tag.RSSI))

                ' After DisableReadWithWait returns True, the same line brings no TagObserved
                ' within 500 ms.
                Assert.True(reader.Ctrl.DisableReadWithWait(WAIT_MS))
                port.Send("tag " & TAG_HEX & " 2 -55")
                Assert.False(reader.Tags.TryTake(Nothing, 500))
            End Using
        End Sub

        <Fact>
        Public Sub TagsOnDisabledAntennasOrWithAWrongPCWord_AreNotReported()
            Using port As New LineServer(), reader As New Reader(New LLRPControl("127.0.0.1:" & port.Port))
                port.Start()
                ' Antenna 1 is enabled and antenna 3 disabled.
                reader.Ctrl.SetAntennaConfiguration(1, True, 30, -70)
                reader.Ctrl.SetAntennaConfiguration(3, False, 30, -70)
                reader.Ctrl.Start()
                Assert.True(reader.WaitConnection(True))
                reader.Ctrl.EnableRead()
                Assert.True(reader.WaitState(LLRPControl.CtrlState.Running))

                ' Of the three lines only the last is reported: antenna 3 is disabled and the
                ' second line's PC word does not match its length; Single() fails if either of the
                ' first two comes through.
                port.Send("tag " & TAG_HEX & " 3 -50")
                ' PC word 0x2000 counts 4 EPC words, not the 6 sent.
                port.Send("tag 2000" & TAG_HEX.Substring(4) & " 1 -50")
                port.Send("tag " & TAG_HEX & " 1 -50")
                Dim tag As LLRPControl.TagActivity = reader.NextTags().Single()
                Assert.Equal(TAG_HEX, tag.EPCTag.GetHexStringFull())
                Assert.Equal(1, tag.Antenna)
            End Using
        End Sub

        <Fact>
        Public Sub ReaderOffline_FaultsUntilItListensThenConnects()
            Using port As New LineServer(), reader As New Reader(New LLRPControl("127.0.0.1:" & port.Port))
                ' Start runs with no listener: the control reports disconnected and Faulted.
                reader.Ctrl.Start()
                Assert.True(reader.WaitConnection(False))
                Assert.True(reader.WaitState(LLRPControl.CtrlState.Faulted))
                Assert.False(reader.Ctrl.IsConnected)

                ' Opening the listener later is enough; the control connects again by itself and
                ' reaches Idle.
                port.Start()
                Assert.True(reader.WaitConnection(True))
                Assert.True(reader.WaitState(LLRPControl.CtrlState.Idle))
                Assert.True(reader.Ctrl.IsConnected)
            End Using
        End Sub

        <Fact>
        Public Sub ClosedReaderSocket_FailsTheVersionProbeAndReconnects()
            ' QuickProbeControl probes after 200 ms without traffic, so a dropped socket shows
            ' well within WAIT_MS.
            Using port As New LineServer(), reader As New Reader(New QuickProbeControl("127.0.0.1:" & port.Port))
                port.Start()
                reader.Ctrl.Start()
                Assert.True(reader.WaitConnection(True))
                ' Dropping the clients leaves the listener open; the probe on the closed socket
                ' reports disconnection and Faulted.
                port.DropClients()
                Assert.True(reader.WaitConnection(False))
                Assert.True(reader.WaitState(LLRPControl.CtrlState.Faulted))
                ' The reader still listens, so the next pass connects again.
                Assert.True(reader.WaitConnection(True))
                Assert.True(reader.WaitState(LLRPControl.CtrlState.Idle))
            End Using
        End Sub

        ''' <summary>Probes the reader after 200 ms without traffic instead of 10 s.</summary>
        Private Class QuickProbeControl
            Inherits LLRPControl

            ''' <summary>
            ''' mWakeupInterval is set after the base constructor has run and before Start is
            ''' called.
            ''' </summary>
            Public Sub New(IPAddress As String)
                MyBase.New(IPAddress)
                mWakeupInterval = 200
            End Sub
        End Class

        ''' <summary>An LLRPControl with its events recorded in order; shut down on Dispose.</summary>
        Private NotInheritable Class Reader
            Implements IDisposable

            ''' <summary>
            ''' Each event kind goes to its own BlockingCollection, so a wait on one kind does not
            ''' consume the others, and handlers on other threads can add to them.
            ''' </summary>
            Public ReadOnly Ctrl As LLRPControl
            Public ReadOnly Connections As New BlockingCollection(Of Boolean)
            Public ReadOnly States As New BlockingCollection(Of LLRPControl.CtrlState)
            Public ReadOnly Tags As New BlockingCollection(Of List(Of LLRPControl.TagActivity))

            Public Sub New(Ctrl As LLRPControl)
                Me.Ctrl = Ctrl
                ' Handlers are attached before Start is called, so no event from startup is
                ' missed.
                AddHandler Ctrl.ConnectionStatusChanged, Sub(connected) Connections.Add(connected)
                AddHandler Ctrl.StatusChange, Sub(sender, state) States.Add(state)
                AddHandler Ctrl.TagObserved, Sub(sender, list) Tags.Add(list)
            End Sub

            ''' <summary>True once the event with this value comes, skipping others.</summary>
            Public Function WaitConnection(Connected As Boolean) As Boolean
                Return WaitFor(Connections, Connected)
            End Function

            Public Function WaitState(State As LLRPControl.CtrlState) As Boolean
                Return WaitFor(States, State)
            End Function

            ''' <summary>
            ''' Takes the next TagObserved list, failing the test when none comes within WAIT_MS.
            ''' </summary>
            Public Function NextTags() As List(Of LLRPControl.TagActivity)
                Dim list As List(Of LLRPControl.TagActivity) = Nothing
                Assert.True(Tags.TryTake(list, WAIT_MS), "no TagObserved")
                Return list
            End Function

            ''' <summary>
            ''' Takes events in arrival order and discards each that does not equal Value; the
            ''' timeout is what is left of WAIT_MS, so after 4800 ms only 200 ms remain, and it is
            ''' clamped at 0. Discarded events are gone, so a later wait never sees them.
            ''' </summary>
            Private Shared Function WaitFor(Of T)(Events As BlockingCollection(Of T), Value As T) As Boolean
                Dim sw As Stopwatch = Stopwatch.StartNew()
                Dim item As T
                Do While Events.TryTake(item, Math.Max(0, WAIT_MS - CInt(sw.ElapsedMilliseconds)))
                    If item.Equals(Value) Then Return True
                Loop
                Return False
            End Function

            ''' <summary>
            ''' Waits up to WAIT_MS for the control to shut down.
            ''' </summary>
            Public Sub Dispose() Implements IDisposable.Dispose
                Ctrl.ShutdownWithWait(WAIT_MS)
            End Sub
        End Class

    End Class

End Namespace
