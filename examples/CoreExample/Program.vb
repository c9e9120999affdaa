' Runs the Core library's UI client (CoreUIClientControl) and embedded client (CoreServiceEmbeddedClient) against the
' started Core service stand-in and prints what came back. Usage: CoreExample.exe [activation key]
Imports System.Threading
Imports RenleTro.Brivevik.Core

Module Program
    ''' <summary>
    ''' Set once by the ConnectionStatusChanged handler when the UI client reports a connection;
    ''' Main waits on it before making any UI call.
    ''' </summary>
    Private ReadOnly Connected As New ManualResetEvent(False)

    Function Main(ByVal Args() As String) As Integer
        ' Only the first argument is used, as the activation key; with no arguments the built-in
        ' key is used.
        Dim ActivationKey As String = If(Args.Length > 0, Args(0), "370000000001:00:16:25:00:00:01")
        ' Registered on the shared CoreUICallbackHandler before any client starts, so station
        ' change callbacks are printed throughout the run.
        AddHandler CoreUICallbackHandler.StationEvent, Sub(EventType, Info) Console.WriteLine("  StationChanged callback: {0} {1} online={2}", EventType, Info.Name, Info.IsOnLine)

        Console.WriteLine("UI client (endpoint CoreUIService)")
        Dim UI As New CoreUIClientControl("CoreUIService")
        ' Only a True status sets the event, and nothing resets it, so a later disconnect does not
        ' stop the run.
        AddHandler UI.ConnectionStatusChanged, Sub(Sender, IsConnected) If IsConnected Then Connected.Set()
        UI.Start()
        ' After 10 seconds with no connection, the UI client is shut down and the exit code is 1.
        If Not Connected.WaitOne(10000) Then
            Console.WriteLine("  not connected: is the stand-in started?")
            UI.ShutdownWithWait(2000)
            Return 1
        End If
        Console.WriteLine("  connected")
        For Each Status As ServiceStatus In UI.GetServiceStatuses()
            Console.WriteLine("  service {0} open={1} at {2}", Status.ServiceName, Status.IsOpen, Status.ErrMsg)
        Next
        UI.UpdateStationList()
        For Each Info As StationInfo In UI.GetAllStations()
            Console.WriteLine("  station {0}", Info)
        Next

        Console.WriteLine("Embedded client (endpoint CoreServiceEmbedded)")
        ' The key goes out as Base64 of its UTF-8 bytes; for example "AB" becomes "QUI=".
        Dim Key As String = Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(ActivationKey))
        Dim Embedded As New CoreServiceEmbeddedClient("CoreServiceEmbedded")
        Console.WriteLine("  GetVersion: {0}", Embedded.GetVersion())
        Dim Auth As CoreAuthResponse = Embedded.AuthenticateStation(Key)
        Console.WriteLine("  AuthenticateStation({0}): {1}, {2} antennas", ActivationKey, Auth, If(Auth.AntennaList Is Nothing, 0, Auth.AntennaList.Count))
        Dim Dorado As CoreAuthResponseDorado = Embedded.AuthenticateStationDorado(Key)
        Console.WriteLine("  AuthenticateStationDorado: {0}, antennas {1}", Dorado, Dorado.AntennaListString)
        ' This call, GetAntennaMaster, LogObservation and StationLogOff all use the token from
        ' AuthenticateStation, so that call must come first.
        Console.WriteLine("  SetStationStatus: {0}", Embedded.SetStationStatus(Auth.AuthToken, New StationStatus(TimeSpan.FromMinutes(1), True, True)))
        Dim Antenna As AntennaMaster = Embedded.GetAntennaMaster(Auth.AuthToken, 1)
        Console.WriteLine("  GetAntennaMaster(1): {0}, {1}", Antenna.ErrCode, Antenna)
        Dim Obs As New Observation With {.ObservationTime = DateTime.Now, .Antenna = 1,
                                         .EPCData = "30003074257BF7194E4000001A85", .ObsType = Observation.ObservationType.ItemAdded}
        Console.WriteLine("  LogObservation({0}): {1}", Obs.TagAsString, Embedded.LogObservation(Auth.AuthToken, Obs))
        Embedded.StationLogOff(Auth.AuthToken)
        ' Reuses the token after StationLogOff, so the printed result is the service's answer for
        ' a logged-off station.
        Console.WriteLine("  StationLogOff done; LogObservation with the old token: {0}", Embedded.LogObservation(Auth.AuthToken, Obs))
        Embedded.Close()

        ' The pause lets the log-on and log-off reach the service before the station list is read
        ' again.
        Thread.Sleep(500)
        For Each Info As StationInfo In UI.GetAllStations()
            Console.WriteLine("  station now {0}", Info)
        Next
        UI.ShutdownWithWait(1000)
        Return 0
    End Function
End Module
