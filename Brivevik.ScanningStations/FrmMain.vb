' The main window of a scanning station. Load sets up file and event-log logging, registers the
' tag factory and creates a TagManager. It then maps four antenna keys to configured user ids,
' builds a tag-list DataTable bound to a grouped grid, hides the pallet buttons and finally starts
' the RFID reader. Closing tears down the reader, core client, connections and barcode repeater in
' that order, then kills windowless processes named after the event source. Closing the menu
' restarts the reader when no reader control exists.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports RenroVo.Brivevik.TagStructure
Imports System.Net.Http
Imports RenleTro
Imports RenleTro.Communications
Imports RenleTro.Brivevik.Core
Imports RenleTro.Logger
Imports RenleTro.RFID
Imports RenleTro.RFID.Impinj
Imports RenleTro.Zebra.BarcodeEngine

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated>
Partial Public Class FrmMain
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' A Nothing value here is what MenuDropDownClose treats as "reader not started", so clearing it
  ''' makes the next menu close call StartupRFIDReader.
  ''' </summary>
  Protected mRFIDCtrl As LLRPControl
  Protected mRFIDCtrl_isConnected As Boolean
  Protected RFIDCtrlState As LLRPControl.CtrlState
  ''' <summary>
  ''' Shared, so the flag is common to every FrmMain instance rather than per window.
  ''' </summary>
  Protected Shared mReaderCanError As Boolean = False
  Protected ReaderConnectionStatusWasConnected As Boolean
  Private mCoreClient As RenleTro.Brivevik.Core.CoreClientControl
  Public mCoreConnected As Boolean
  Private mCoreInitialized As Boolean
  Private mBarcodeEngine As RenleTro.Zebra.BarcodeEngine.BarcodeEngine
  Private mBarcodeScanner As RenleTro.Zebra.BarcodeEngine.Scanner
  Private mBarcodeRepeater As RenleTro.Communications.SerialConnection
  Private bBarcodeProcessing As Boolean
  Private strLastBarcode As String
  Private strPendingBarcode As String
  Private FontSize As Single

  Public Const EVENTLOGGER_SOURCE As String = "Brivevik.ScanningStations"
  Public Const EVENTLOGGER_LOGNAME As String = "Brivevik"

  Public elog As Diagnostics.EventLog

  ''' <summary>
  ''' Shared across instances and set to Nothing in OnFormClosing, so closing any FrmMain drops the
  ''' manager for all of them.
  ''' </summary>
  Protected Shared mTagMgr As TagManager
  ''' <summary>
  ''' Filled in Load with keys "Antenna1" to "Antenna4", each mapped to the matching configured user
  ''' id.
  ''' </summary>
  Dim DictAntennas As Dictionary(Of String, String)
  Dim dtaTagList As DataTable
  Dim aTagActivity As List(Of LLRPControl.TagActivity)
  ''' <summary>
  ''' Reset to zero in Load together with numCorrectTagsFound; numTagsExpected is not set in this
  ''' file.
  ''' </summary>
  Protected numTagsRead As Integer
  Protected numCorrectTagsFound As Integer
  Protected numTagsExpected As Integer
  Private navResume As Boolean
  Public searchList As String
  Public unexpectedTagInField As Object
  Private lstSalesOrderDetls As List(Of RenleTro.Brivevik.Core.SalesOrderDetl)
  Public MasterPartDictionary As Dictionary(Of String, RenleTro.Brivevik.Core.Part)

  Private fCountDownFromNoTagsRead As Int32  'To track time when no tags have been read for screen friendly page status
  Private bFinishedWORetryProcessingComplete As Boolean
  Private bFinishedWORetryNoMoreWork As Boolean
  Private bFreeScan As Boolean
  Private bDoNext As Boolean
  Private bDoRescan As Boolean
  Private lastState As SysState
  Private NextState As SysState
  ''' <summary>
  ''' Created empty in Load, alongside listPartCounters.
  ''' </summary>
  Private dictPartCounters As Dictionary(Of String, PartAndCounter)
  Private listPartCounters As List(Of PartAndCounter)
  Dim iCurr_Shipper As Integer

  Public PartToAdd As RenleTro.Brivevik.Core.Part
  Public ItemRef As String
  Dim fmTextInputForm As FrmTextInput

  Private strBackPartNumsToRemove As List(Of String)

  Private iReaderFlashCount As Integer
  Private iDeviceStatusCheckCount As Integer

  ''' <summary>
  ''' These collections must exist before Load runs, because Load adds antenna keys and table
  ''' columns to them; otherwise Load would throw and the catch would skip the rest of setup.
  ''' </summary>
  Public Sub New()
    InitializeComponent()
    elog = New Diagnostics.EventLog()
    DictAntennas = New Dictionary(Of String, String)
    dtaTagList = New DataTable()
    EPCList = New List(Of String)
    BackupList = New List(Of PartAndCounter)
  End Sub

  Private Sub FrmMain_Load(sender As Object, e As EventArgs) Handles Me.Load
    Try
      ' Verbose mode lowers the file log threshold to Debug, otherwise only Warning and above are
      ' written; the event-log logger added next always logs from Debug.
      If App.Configuration.VerboseLoggingEnabled Then
        AppLogger.Add(New FileLogger(LogLevel.Debug))
      Else
        AppLogger.Add(New FileLogger(LogLevel.Warning))
      End If
      AppLogger.Add(New WindowsEventLogLogger(LogLevel.Debug, EVENTLOGGER_SOURCE, EVENTLOGGER_LOGNAME))

      elog.Source = EVENTLOGGER_SOURCE
      elog.Log = EVENTLOGGER_LOGNAME

      AppLogger.LogMsgUncond(LogLevel.Debug, "Application Initializing .... ")

      ' create the source, if it does not already exist.
      If Not Diagnostics.EventLog.SourceExists(EVENTLOGGER_SOURCE) Then
        AppLogger.LogMsgUncond(LogLevel.Debug, "Source was not found, creating source...")
        Diagnostics.EventLog.CreateEventSource(EVENTLOGGER_SOURCE, EVENTLOGGER_LOGNAME)
      End If

      ' Register the tag factory with the App
      RenroVo.Brivevik.TagStructure.Brivevik96Factory.Register()

      ActivityLogger.Log("FrmMain: Starting up.....")

      ' A new manager is made on every Load and released in OnFormClosing.
      mTagMgr = New TagManager(0UI, 300000, 150000)

      ' Dictionary.Add throws on a duplicate key, so this relies on Load running once per form
      ' instance.
      DictAntennas.Add("Antenna1", App.Configuration.Ant1UserId)
      DictAntennas.Add("Antenna2", App.Configuration.Ant2UserId)
      DictAntennas.Add("Antenna3", App.Configuration.Ant3UserId)
      DictAntennas.Add("Antenna4", App.Configuration.Ant4UserId)

      ' Only "11", "13" and "15" are recognised; any other setting, such as "12" or an empty
      ' string, falls back to 13.
      Select Case App.Configuration.View_Font_Size
        Case "11"
          FontSize = 11.0F
        Case "13"
          FontSize = 13.0F
        Case "15"
          FontSize = 15.0F
        Case Else
          FontSize = 13.0F
      End Select

      'Load items to start and set form state
      SetFormState()

      SetupGlobalForm()

      'Create the datatable.
      dtaTagList.Columns.Add("PartNumber", GetType(System.String))
      dtaTagList.Columns.Add("BrivevikPartNumber", GetType(System.String))
      dtaTagList.Columns.Add("Description", GetType(System.String))
      dtaTagList.Columns.Add("Palletname", GetType(System.String))
      dtaTagList.Columns.Add("QtyExpected", GetType(System.Int32))
      dtaTagList.Columns.Add("QtyFound", GetType(System.Int32))
      dtaTagList.Columns.Add("MatchKlugeTHISis", GetType(System.String))
      dtaTagList.Columns.Add("expected", GetType(System.Int32))
      dtaTagList.Columns.Add("found", GetType(System.Int32))
      dtaTagList.Columns.Add("epc", GetType(System.String))

      gcTagList.DataSource = dtaTagList

      ' Blocks edits through the table's default view, which is what the grid is bound to.
      dtaTagList.DefaultView.AllowEdit = False

      GridView1.Appearance.Row.Font = New System.Drawing.Font("Tahoma", FontSize, FontStyle.Regular)
      ' Row height tracks the font: 11 gives 31, 13 gives 33, 15 gives 35.
      GridView1.RowHeight = CInt(20 + FontSize)

      ' Rows are grouped by BrivevikPartNumber first and PartNumber inside it, so group summaries
      ' total per part within each Brivevik part.
      GridView1.Columns("BrivevikPartNumber").GroupIndex = 0
      GridView1.Columns("PartNumber").GroupIndex = 1

      GridView1.IndicatorWidth = 0
      GridView1.VertScrollVisibility = True

      ' QtyExpected is a plain per-group Sum over the grouping set above.
      GridView1.GroupSummary.Add(DevExpress.Data.SummaryItemType.Sum, "QtyExpected", GridView1.Columns("QtyExpected"))
      ' With the Custom type the grid does not add QtyFound itself; the value comes from the
      ' grid's CustomSummaryCalculate handling.
      GridView1.GroupSummary.Add(DevExpress.Data.SummaryItemType.Custom, "QtyFound", GridView1.Columns("QtyFound"))
      ' The footer font grows with the chosen size: 13 gives a delta of 7, 11 gives 5.
      GridView1.Appearance.GroupFooter.FontSizeDelta = CInt(FontSize - 6)

      GridView1.OptionsView.ShowGroupPanel = False
      GridView1.OptionsBehavior.KeepGroupExpandedOnSorting = False

      ' The toggle is placed at x 410 on the label's row, then both are hidden until a later state
      ' change shows them.
      tsFreeScan.Location = New Point(410, lblFreeScan.Location.Y)
      tsFreeScan.Visible = False
      lblFreeScan.Visible = False

      btnNextPallet.Visible = False
      btnRescanPallet.Visible = False
      btnReset.Visible = False
      btnFlatFile.Visible = False

      numTagsRead = 0
      numCorrectTagsFound = 0

      ' Called after the pallet buttons are hidden and the counters are zeroed, so scan-button
      ' state is set on a cleared screen.
      FinishStartupSetScanButtonState(False)

      lblMessage.Text = ""

      btnStopReader.BackColor = Color.Red

      'Create the dictionary
      MasterPartDictionary = New Dictionary(Of String, RenleTro.Brivevik.Core.Part)

      dictPartCounters = New Dictionary(Of String, PartAndCounter)
      listPartCounters = New List(Of PartAndCounter)

      'Start the form
      strBackPartNumsToRemove = New List(Of String)

      aTagActivity = New List(Of LLRPControl.TagActivity)
      fmTextInputForm = New FrmTextInput(Me, Nothing)

      ' Runs last, so the grid, dictionaries and lists above exist before the reader starts; if an
      ' earlier step threw, this is skipped and a later menu close retries it.
      StartupRFIDReader()

    Catch ex As Exception
      ' Any exception ends setup at the failing step and is only logged; the form still shows,
      ' partly configured.
      AppLogger.LogMsg(LogLevel.Error, "FrmMain.New: Exception {0}", New Object() {ex})
    End Try
  End Sub

  Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
    ' The base call comes first so FormClosing handlers run, then the devices are torn down:
    ' reader, tag manager, core client, connections, barcode repeater.
    MyBase.OnFormClosing(e)

    ShutdownRFIDReader()

    mTagMgr = Nothing

    'close the core
    ShutdownClient()

    DisconnectAll()

    ' Shutdown the barcode attributes
    DisposeBarcodeRepeater()

    'Kill runtime
    Dim progsByName() As Diagnostics.Process
    ' Looks up processes by the event-source name and kills only those with an empty main window
    ' title; one that still shows a titled window is left running.
    progsByName = System.Diagnostics.Process.GetProcessesByName(EVENTLOGGER_SOURCE)
    For Each prog As Process In progsByName
      If prog.MainWindowTitle = "" Then
        prog.Kill()
      End If
    Next
  End Sub

  Public ReadOnly Property BarcodeConnected As Boolean
    Get
      ' True whenever a scanner object exists; its connection state is not checked.
      Return (mBarcodeScanner IsNot Nothing)
    End Get
  End Property

  Private ReadOnly Property BarcodeRepeaterConnected As Boolean
    Get
      ' All three conditions must hold, and AndAlso keeps IsConnected from being read when the
      ' repeater is Nothing.
      Return (mBarcodeRepeater IsNot Nothing AndAlso mBarcodeRepeater.IsConnected AndAlso App.Configuration.BarcodeRepeaterEnabled)
    End Get
  End Property

  Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
    MyBase.OnFormClosed(e)
    ' Window state is saved only after the base OnFormClosed has run.
    SaveWindowState()
  End Sub

  Private Sub MenuShow(c As Object, e As EventArgs) Handles btnMenu.Click
    Try
      AppLogger.LogMsg(LogLevel.Debug, "Menu button pressed...")

      ' Converts the button's top-left corner to screen coordinates so the menu opens upward and
      ' to the right from it.
      cmsMenu.Show(btnMenu.PointToScreen(New Point(0, 0)), ToolStripDropDownDirection.AboveRight)

    Catch ex As Exception
      AppLogger.LogMsg(LogLevel.Error, "Exception Caught in Menu : {0}", ex)
    End Try
  End Sub

  Private Sub MenuDropDownClose(c As Object, e As ToolStripDropDownClosedEventArgs) Handles cmsMenu.Closed
    Try
      ' Only an absent control triggers a restart; an existing but disconnected control is left
      ' alone.
      If (mRFIDCtrl Is Nothing) Then
        StartupRFIDReader()
      End If

    Catch ex As Exception
      AppLogger.LogMsg(LogLevel.Error, "Exception Caught in Menu : {0}", ex)
    End Try
  End Sub


#Region " Windows Form Designer generated code "

  ''' <summary>
  ''' Fields declared WithEvents let the Handles clauses above, such as btnMenu.Click and
  ''' cmsMenu.Closed, bind to these designer controls.
  ''' </summary>
  Private components As System.ComponentModel.IContainer
  Friend WithEvents lblTagCount As System.Windows.Forms.Label
  Friend WithEvents mnuExit As ToolStripMenuItem
  Friend WithEvents mnuSep1 As ToolStripSeparator
  Friend WithEvents mnuOptions As ToolStripMenuItem
  Friend WithEvents cmsMenu As ContextMenuStrip
  Friend WithEvents PictureBox1 As PictureBox
  Friend WithEvents picMELLELIO As PictureBox
  Friend WithEvents tmrReaderStartupExpire As System.Windows.Forms.Timer
  Friend WithEvents lblStationName As Label
  Friend WithEvents lblCoreStatus As Label
  Friend WithEvents lblReaderStatus As Label
  Friend WithEvents lblLastTagTitle As Label
  Friend WithEvents lblLastTagInfo As Label
  Friend WithEvents lblReaderActivity As Label
  Friend WithEvents lblTagsExpected As Label
  Friend WithEvents lblBarcodeStatus As Label
  Friend WithEvents lblBarcode As Label
  Friend WithEvents txtBarcode As TextBox
  Friend WithEvents btnLookup As Button
  Friend WithEvents lblReadStatusHeader As Label
  Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
  Friend WithEvents oskbBarcode As OnScreenKeyboardButton
  Friend WithEvents lblMessage As Label
  Friend WithEvents tmrMessageTime As System.Windows.Forms.Timer
  Friend WithEvents btnReset As Button
  Friend WithEvents PictureBox2 As PictureBox
  Friend WithEvents btnStopReader As Button
  Friend WithEvents gcTagList As DevExpress.XtraGrid.GridControl
  Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
  Friend WithEvents colBrivevikPartNumber As DevExpress.XtraGrid.Columns.GridColumn
  Friend WithEvents colDescription As DevExpress.XtraGrid.Columns.GridColumn
  Friend WithEvents colPalletNumber As DevExpress.XtraGrid.Columns.GridColumn
  Friend WithEvents colQtyExpected As DevExpress.XtraGrid.Columns.GridColumn
  Friend WithEvents colQty As DevExpress.XtraGrid.Columns.GridColumn
  Friend WithEvents EPC As DevExpress.XtraGrid.Columns.GridColumn
  Friend WithEvents lblExpected As Label
  Friend WithEvents lblFound As Label
  Friend WithEvents btnNextPallet As Button
  Friend WithEvents lblCurrentPalletHeader As Label
  Friend WithEvents lblCurrentPallet As Label
  Friend WithEvents btnMenu As Button
  Friend WithEvents tsFreeScan As DevExpress.XtraEditors.ToggleSwitch
  Friend WithEvents lblFreeScan As Label
  Friend WithEvents btnRescanPallet As Button
  Friend WithEvents lblSalesOrder As Label
  Friend WithEvents lblSalesOrderHeader As Label
  Friend WithEvents Description As DevExpress.XtraGrid.Columns.GridColumn
  Friend WithEvents btnFlatFile As PictureBox
  Friend WithEvents tmrProcessTags As System.Windows.Forms.Timer
  Friend WithEvents lblUnexpectedHeader As Label
  Friend WithEvents lblUnexpected As Label
  Friend WithEvents tmrReaderFlash As System.Windows.Forms.Timer
  Friend WithEvents tmrDeviceStatusCheck As System.Windows.Forms.Timer
  Friend WithEvents tmrBarcodeDebounce As System.Windows.Forms.Timer
#End Region

End Class
