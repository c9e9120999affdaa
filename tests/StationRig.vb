Imports System.Drawing
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Brivevik.CoreService
Imports Brivevik.ScanningStations
Imports Xunit

Namespace Brivevik.Tests

    ''' <summary>
    ''' The station's own FrmMain, started as the program starts it, against the Core service stand-in
    ''' (in-process, the tests' "CoreService" endpoint on 127.0.0.1:18731) and two line servers that
    ''' stand in for the devices program's reader and scanner ports. The test thread owns the window and
    ''' pumps its messages while it waits.
    ''' </summary>
    Friend NotInheritable Class StationRig
        Implements IDisposable

        Public Const STATION_KEY As String = "370000000001:00:16:25:00:00:01"
        Public Const CORE_PORT As Integer = 18731

        Public Core As CoreServiceHost
        Public ReadOnly DataFile As String
        Public ReadOnly Reader As New LineServer()
        Public ReadOnly Scanner As New LineServer()
        Public Form As FrmMain

        ''' <summary>Starts the stand-ins (the Core one with Data, or the default data) and opens the window.</summary>
        Public Sub New(Optional Data As String = Nothing, Optional StartCore As Boolean = True, Optional StartDevices As Boolean = True)
            DataFile = Path.Combine(Path.GetTempPath(), "StationRig." & Guid.NewGuid().ToString("N") & ".xml")
            File.WriteAllText(DataFile, If(Data, DefaultData()))
            If StartCore Then StartCoreService()
            If StartDevices Then
                Reader.Start()
                Scanner.Start()
            End If
            Environment.SetEnvironmentVariable("BRIVEVIK_SCANNER_PORT", Scanner.Port.ToString())
            App.Configuration.Impinj_Reader_Address = "127.0.0.1:" & Reader.Port
            App.Configuration.CoreEndPointName = "CoreService"
            Form = New FrmMain()
            Form.Show()
        End Sub

        ''' <summary>The Core stand-in's own data (CoreData.xml beside the tests), for a test to change.</summary>
        Public Shared Function DefaultData() As String
            Return File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CoreData.xml"))
        End Function

        Public Sub StartCoreService()
            Core = New CoreServiceHost(DataFile, CORE_PORT)
            Core.Start()
        End Sub

        ''' <summary>Waits until the reader, the Core service and the part master are all there.</summary>
        Public Sub WaitReady()
            If Not WaitFor(Function() IsGreen(Form.lblReaderStatus) AndAlso IsGreen(Form.lblCoreStatus) AndAlso Form.MasterPartDictionary.Count > 0 AndAlso State() = FrmMain.SysState.Idle, 40000) Then
                Throw New TimeoutException(String.Format("station not ready: {0} / {1} / {2}", Form.lblReaderStatus.Text, Form.lblCoreStatus.Text, State()))
            End If
        End Sub

        Public Shared Function IsGreen(Label As Label) As Boolean
            Return Label.BackColor = Color.LimeGreen
        End Function

        ''' <summary>Pumps the window's messages until Condition holds or the time is up.</summary>
        Public Shared Function WaitFor(Condition As Func(Of Boolean), Optional TimeoutMs As Integer = 15000) As Boolean
            Dim Clock As Stopwatch = Stopwatch.StartNew()
            While Clock.ElapsedMilliseconds < TimeoutMs
                Application.DoEvents()
                If Condition() Then Return True
                Thread.Sleep(20)
            End While
            Return Condition()
        End Function

        ''' <summary>Pumps the window's messages for a while.</summary>
        Public Shared Sub Pump(Ms As Integer)
            WaitFor(Function() False, Ms)
        End Sub

        ''' <summary>A private field of the window.</summary>
        Public Function Field(Of T)(Name As String) As T
            Return CType(GetType(FrmMain).GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static).GetValue(Form), T)
        End Function

        Public Function State() As FrmMain.SysState
            Return Field(Of FrmMain.SysState)("mSysState")
        End Function

        ''' <summary>The rows of the tag table whose first column is the given mark ("Expected" for the order's lines).</summary>
        Public Function Rows(Optional Mark As String = Nothing) As List(Of DataRow)
            Return Field(Of DataTable)("dtaTagList").Rows.Cast(Of DataRow)().Where(Function(R) Mark Is Nothing OrElse R("MatchKlugeTHISis").ToString() = Mark).ToList()
        End Function

        ''' <summary>The flat-file button is a picture box: its Click handler runs as a click runs it.</summary>
        Public Sub ClickFlatFile()
            GetType(FrmMain).GetMethod("btnFlatFile_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form, {Form.btnFlatFile, EventArgs.Empty})
        End Sub

        ''' <summary>
        ''' Answers the next modal dialog with Result, after Fill has set its fields; Latest picks the
        ''' dialog shown last (one shown from inside another, e.g. a message box over FrmOptions).
        ''' </summary>
        Public Shared Sub Answer(Result As DialogResult, Optional Fill As Action(Of Form) = Nothing, Optional Latest As Boolean = False)
            Dim Timer As New System.Windows.Forms.Timer With {.Interval = 100}
            AddHandler Timer.Tick,
                Sub()
                    Dim Dialogs = Application.OpenForms.Cast(Of Form)().Where(Function(F) F.Modal)
                    Dim Dialog As Form = If(Latest, Dialogs.LastOrDefault(), Dialogs.FirstOrDefault())
                    If Dialog Is Nothing Then Return
                    Timer.Stop()
                    Fill?.Invoke(Dialog)
                    Dialog.DialogResult = Result
                End Sub
            Timer.Start()
        End Sub

        ''' <summary>As Answer, for the dialog shown last.</summary>
        Public Shared Sub AnswerTop(Result As DialogResult, Optional Fill As Action(Of Form) = Nothing)
            Answer(Result, Fill, True)
        End Sub

        ''' <summary>The text of every label on a dialog.</summary>
        Public Shared Function DialogText(Dialog As Form) As String
            Return String.Join(" ", Descendants(Dialog).OfType(Of Label)().Select(Function(L) L.Text))
        End Function

        Public Shared Function Descendants(Parent As Control) As IEnumerable(Of Control)
            Return Parent.Controls.Cast(Of Control)().SelectMany(Function(C) {C}.Concat(Descendants(C)))
        End Function

        ''' <summary>Sends a tag as the devices program does and waits for the station to process it.</summary>
        Public Sub SendTag(Hex As String, Optional Antenna As Integer = 1)
            Reader.Send(String.Format("tag {0} {1} -55", Hex, Antenna))
            Pump(2600)
        End Sub

        ''' <summary>A Brivevik96 tag with the default company prefix (as the Core stand-in's parts use).</summary>
        Public Shared Function Tag(ItemReference As Integer, Serial As Long) As String
            Dim T As New RenroVo.Brivevik.TagStructure.Brivevik96(RenroVo.Brivevik.TagStructure.Brivevik96.FilterValues._Reserved_0, Serial)
            T.Partition = 5
            T.CompanyPrefix = 614141
            T.ItemReference = ItemReference
            Return T.GetHexStringFull()
        End Function

        ''' <summary>Signs in to the Core stand-in as the station and reads a sales order master.</summary>
        Public Function SalesOrderStatus(SalesOrderID As String) As String
            Dim Token As String = Core.Service.AuthenticateStation(Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(STATION_KEY))).AuthToken
            Return Core.Service.SalesOrderMstr_GetBySalesOrderID(Token, SalesOrderID).Status
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If Not Form.IsDisposed Then Form.Close()
            Reader.Dispose()
            Scanner.Dispose()
            If Core IsNot Nothing Then Core.Stop()
            File.Delete(DataFile)
        End Sub
    End Class

    ''' <summary>
    ''' A TCP port on 127.0.0.1 that sends each line to every client, as the devices program's reader and scanner
    ''' ports do. It takes a free port and listens from Start on.
    ''' </summary>
    Friend NotInheritable Class LineServer
        Implements IDisposable

        Private Listener As TcpListener
        Private ReadOnly Clients As New List(Of TcpClient)
        Public ReadOnly Port As Integer

        Public Sub New()
            Dim Probe As New TcpListener(IPAddress.Loopback, 0)
            Probe.Start()
            Port = CType(Probe.LocalEndpoint, IPEndPoint).Port
            Probe.Stop()
        End Sub

        Public Sub Start()
            Listener = New TcpListener(IPAddress.Loopback, Port)
            Listener.Start()
            Dim Accepting As New Thread(
                Sub()
                    Try
                        Do
                            Dim Client As TcpClient = Listener.AcceptTcpClient()
                            SyncLock Clients
                                Clients.Add(Client)
                            End SyncLock
                        Loop
                    Catch ex As Exception
                    End Try
                End Sub) With {.IsBackground = True}
            Accepting.Start()
        End Sub

        ''' <summary>Fails the test when no client has connected within 5 s.</summary>
        Private Sub WaitClient()
            Assert.True(SpinWait.SpinUntil(Function()
                                               SyncLock Clients
                                                   Return Clients.Count > 0
                                               End SyncLock
                                           End Function, 5000), "no client on port " & Port)
        End Sub

        Public Sub Send(Line As String)
            WaitClient()
            Dim Bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(Line & vbLf)
            SyncLock Clients
                For Each Client As TcpClient In Clients.ToList()
                    Try
                        Client.GetStream().Write(Bytes, 0, Bytes.Length)
                    Catch ex As Exception
                        Clients.Remove(Client)
                    End Try
                Next
            End SyncLock
        End Sub

        ''' <summary>Closes every client's connection and goes on listening.</summary>
        Public Sub DropClients()
            WaitClient()
            CloseClients()
        End Sub

        Private Sub CloseClients()
            SyncLock Clients
                For Each Client As TcpClient In Clients
                    Client.Close()
                Next
                Clients.Clear()
            End SyncLock
        End Sub

        ''' <summary>Stops listening and drops every client, as when the devices program ends.</summary>
        Public Sub [Stop]()
            If Listener IsNot Nothing Then Listener.Stop()
            CloseClients()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            [Stop]()
        End Sub
    End Class

End Namespace
