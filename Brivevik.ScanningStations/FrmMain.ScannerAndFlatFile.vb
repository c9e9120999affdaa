' Tracks the barcode scanner's connection, runs an optional serial barcode repeater, and loads one
' sales order's part list from today's CSV export before switching the form into flat-file
' processing. Scanner connection events are routed onto the UI thread before they set
' mBarcodeScanner and refresh the status label. The repeater is opened from configuration and
' released by DisposeBarcodeRepeater. DisconnectAll detaches the engine's handlers before closing
' it. The timers end the barcode debounce, flash the reader label and start one round of tag
' collection.
Option Strict Off
Imports RenleTro.Communications
Imports RenleTro.Brivevik.Core
Imports RenleTro.Logger
Imports RenleTro.Windows.Forms
Imports RenleTro.Zebra.BarcodeEngine

Partial Public Class FrmMain
  Inherits System.Windows.Forms.Form

  'Variables for scanner support
  Private mDefaultBarcodeScanner As Scanner
  Private mBarcodeRepeaterSerialConnection As SerialConnection

  ' Required by the Windows Form Designer

#Region "Scanner  connection handling"
  ''' <summary>
  ''' The scanner counts as connected when the engine reports more than zero connected scanners; a
  ''' missing engine counts as disconnected. The label's current back colour is used as the previous
  ''' state, so a log entry is written only when the state changes.
  ''' </summary>
  Private Sub UpdateBarcodeStatusLabel()
    Try
      'Barcode scanner
      Dim isConnected As Boolean = False
      If Me.mBarcodeEngine IsNot Nothing Then isConnected = (Me.mBarcodeEngine.NumberOfConnectedScanners > 0)

      ' Example: the label is Red and one scanner is connected, so "Scanner: Connected" is logged
      ' and the label turns LimeGreen. A later call with the same count logs nothing because the
      ' colour already matches.
      If isConnected And Me.lblBarcodeStatus.BackColor <> Color.LimeGreen Then
        ActivityLogger.Log("Scanner: Connected")
      ElseIf isConnected = False And Me.lblBarcodeStatus.BackColor <> Color.Red Then
        ActivityLogger.Log("Scanner: Disconnected")
      End If
      Me.lblBarcodeStatus.Text = String.Format("Scanner: {0}", If(isConnected, "Connected", "Disconnected"))
      Me.lblBarcodeStatus.ForeColor = If(isConnected, Color.Black, Color.White)
      Me.lblBarcodeStatus.BackColor = If(isConnected, Color.LimeGreen, Color.Red)

    Catch ex As Exception
      AppLogger.LogMsg(LogLevel.Error, "Error in FrmMain.UpdateBarcodeStatusLabel_OLD: ", ex)
    End Try
  End Sub

  Private Sub ScannerConnectionChanged(ByVal scanner As Scanner, ByVal isConnected As Boolean)

    Try
      ' The engine may raise this event off the UI thread. In that case the handler posts itself
      ' back asynchronously with the same arguments, and only the UI-thread pass changes form
      ' state.
      If InvokeRequired Then

        BeginInvoke(New BarcodeEngine.ScannerConnectionChangeDelegate(AddressOf ScannerConnectionChanged), New Object() {scanner, isConnected})
      Else
        If isConnected Then
          Me.mBarcodeScanner = scanner
        Else
          Me.mBarcodeScanner = Nothing
        End If

        Call UpdateBarcodeStatusLabel()
        AppLogger.LogMsg(LogLevel.Information, "Scanner {0} ({1}:{2}) is {3}", New Object() {scanner.ScannerId, scanner.ModelNumber, scanner.SerialNumber, IIf(isConnected, "Connected", "Disconnected")})
      End If
    Catch ex As Exception
      AppLogger.LogMsg(LogLevel.Error, "Error in ScannerConnectionChanged: ", ex)
    End Try

  End Sub

  ''' <summary>
  ''' Opens the configured COM port at 9600 baud, no parity, 8 data bits and one stop bit, and only
  ''' when the repeater is enabled in configuration. If Connect throws, the created object stays in
  ''' mBarcodeRepeater, so DisposeBarcodeRepeater can still release it.
  ''' </summary>
  Private Sub InitializeBarcodeRepeater()
    Try
      If App.Configuration.BarcodeRepeaterEnabled Then
        Try
          mBarcodeRepeater = New SerialConnection(App.Configuration.BarcodeRepeaterComPort, 9600, IO.Ports.Parity.None, 8, IO.Ports.StopBits.One)
          Me.mBarcodeRepeater.Connect()
        Catch ex As Exception
          AppLogger.LogMsg(LogLevel.Warning, "Failed to initialize HID Repeater for Barcode Repeat", ex)
        End Try
      End If
    Catch ex As Exception
      AppLogger.LogMsg(LogLevel.Error, "Error initializing barcode repeater: ", ex)
    End Try
  End Sub

  ''' <summary>
  ''' The steps run in order: disconnect, then dispose, then set the field to Nothing, so a second
  ''' call does nothing.
  ''' </summary>
  Private Sub DisposeBarcodeRepeater()
    Try
      If Me.mBarcodeRepeater IsNot Nothing Then
        Me.mBarcodeRepeater.Disconnect()
        Me.mBarcodeRepeater.Dispose()
        Me.mBarcodeRepeater = Nothing
      End If
    Catch ex As Exception
      AppLogger.LogMsg(LogLevel.Error, "Error in FrmMain.DisposeBarcodeRepeater: ", ex)
    End Try
  End Sub

  ''' <summary>
  ''' Both handlers are removed before Close, so callbacks raised while the engine shuts down do not
  ''' reach this form. A missing engine throws here, and that exception is logged.
  ''' </summary>
  Private Sub DisconnectAll()
    Try
      'Barcode Scanners
      RemoveHandler Me.mBarcodeEngine.ScannerConnectionChange, AddressOf ScannerConnectionChanged
      RemoveHandler Me.mBarcodeEngine.BarcodeRead, AddressOf cbBarcodeRead
      Me.mBarcodeEngine.Close()

    Catch ex As Exception
      AppLogger.LogMsg(LogLevel.Error, "Error in FrmMain.DisconnectAll: ", ex)
    End Try
  End Sub
#End Region


#Region "Form controls"

  Private mBarcodeEnabled As Boolean

  Private mtPartAndCounter As Dictionary(Of String, PartAndCounter) ' Dictionary of parts and their counters that we are processing
  Private mFrmInput As FrmTextInput

  Private mSOItems As List(Of SalesOrderDetl)

#Region "General "
  ''' <summary>
  ''' Looks in the configured folder for a file named "Export " plus today's date in yyyy-MM-dd form
  ''' with a .csv extension. It asks for a sales order id, collects that order's part lines, and
  ''' starts flat-file processing if any were found.
  ''' </summary>
  Private Sub btnFlatFile_Click(sender As Object, e As EventArgs) Handles btnFlatFile.Click

    Try


      Dim dateAsText As String = DateTime.Now.ToString("yyyy-MM-dd")

      Dim fileName As String = "Export " & dateAsText & ".csv"
      Dim filePath = App.Configuration.FlatFileFilepath & "\" & fileName

      If IO.File.Exists(filePath) Then

        'This best done by opening flatfile and allowing uses to type/modify without needing a screen
        fmTextInputForm = New FrmTextInput(Me, Nothing)
        Dim soId As String

        'Select a SO
        Using (fmTextInputForm)
          ' The flag is set only while the input dialog is open. It is cleared on both the OK and
          ' the cancel path.
          Me.mUseScanningBox = True
          If (fmTextInputForm.ShowDialog() = DialogResult.OK) Then
            soId = fmTextInputForm.EnteredText
          Else
            Me.mUseScanningBox = False
            Return
          End If
        End Using

        Me.mUseScanningBox = False

        ' Now load up all the parts for the sales order and import into the parts... try it here.
        Dim readParts As Boolean = False
        ' The counters are cleared before parsing, so nothing from a previously loaded order is
        ' left behind.
        Me.dictPartCounters.Clear()

        Me.lstSalesOrderDetls = New List(Of SalesOrderDetl) ' keep them here maybe only to make it faster

        ' A line starting with "SO:" turns collection on only when the trimmed text after the
        ' prefix exactly equals the entered id, and any other "SO:" line turns it off. Example:
        ' with id 1001, the lines "SO: 1001", "ABC-1, 5", "ABC-2,x", "SO:1002", "ABC-3,2" give a
        ' single detail, ABC-1 with quantity 5. ABC-2 fails the integer parse and ABC-3 belongs to
        ' another order.
        For Each line As String In IO.File.ReadAllLines(filePath)
          Dim thisSOLine As New SalesOrderDetl
          If line.StartsWith("SO:") Then ' This is a sales order line
            If line.Substring("SO:".Length).Trim() = soId Then
              readParts = True
            Else
              readParts = False
            End If
          ElseIf (readParts) Then ' we are in the correct SO collating data
            Dim fields As String()
            fields = line.Split(",")
            ' Lines with more or fewer than two comma-separated fields are skipped silently.
            If (fields.Length = 2) Then
              thisSOLine.PartNumber = fields(0).Trim()
              If (Integer.TryParse(fields(1).Trim(), thisSOLine.Qty)) Then
                Me.lstSalesOrderDetls.Add(thisSOLine)
              End If
            End If
          End If
        Next

        ' The state change and group rebuild happen whenever any detail was parsed. The "waiting"
        ' message and RFID start-up happen only if updatePartGroupStructure then produced at least
        ' one counter.
        If (Me.lstSalesOrderDetls.Count > 0) Then

          Me.lblSalesOrder.Text = soId

          'Start Process NOW! This should really be an option now
          Call ChangeState(SysState.FlatFile)
          Call updatePartGroupStructure()

          If (Me.dictPartCounters.Count > 0) Then
            showMessage("Waiting for first item of Sales Order " & soId, Color.Black, 15)
            ActivityLogger.Log("Sales Order " & soId & " successfully loaded.  Waiting for first item")
            AppLogger.LogMsg(LogLevel.Information, "Sales Order successfully loaded: " & soId)

            If (Me.mRFIDCtrl_isConnected) Then
              Call EnableRFIDReading()
            End If
          End If

        Else
          DialogResult = BigMessageBox.Show(Environment.NewLine & Environment.NewLine & "No part inventory data found for this sales order.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, 0)

        End If

      Else
        DialogResult = BigMessageBox.Show(Environment.NewLine &
                                          "There are currently no export files to load. Files are produced at the end of each day but are purged when the application is restarted." & Environment.NewLine & Environment.NewLine &
                                          "Current Date: " & dateAsText & Environment.NewLine & Environment.NewLine &
                                          "Export file expected as a file called """ & fileName & """", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, 0)
      End If

    Catch ex As Exception
      AppLogger.LogMsg(LogLevel.Error, "Error in FrmMain.ExportButton_Click: ", ex)
    End Try

  End Sub
#End Region

  Private mTextInputInUse As Boolean

#Region "Timers for the UI"
  ''' <summary>
  ''' Only toggles between LimeGreen and Green. A label in any other colour is left as it is, so
  ''' flashing starts only after other code sets it to one of these greens.
  ''' </summary>
  Private Sub tmrReaderFlash_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrReaderFlash.Tick

    Try
      ' RFID Reader is active, flash the label to show progress.

      If Me.lblReaderActivity.BackColor = Color.LimeGreen Then
        Me.lblReaderActivity.BackColor = Color.Green
      ElseIf Me.lblReaderActivity.BackColor = Color.Green Then
        Me.lblReaderActivity.BackColor = Color.LimeGreen
      End If

    Catch ex As Exception
      AppLogger.LogMsg(LogLevel.Error, "Error in FrmMain.tmrReaderFlash_Tick: ", ex)
    End Try

  End Sub
#End Region

#Region "Timers for barcodes"
  Private Sub tmrBarcodeDebounce_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrBarcodeDebounce.Tick
    ' One-shot: barcodes are taken again once the debounce period ends.
    Me.mBarcodeProcessingState = False
    tmrBarcodeDebounce.Stop()
    tmrBarcodeDebounce.Enabled = False
  End Sub
#End Region

#Region "Timers RFid"
  ''' <summary>
  ''' The timer is disabled after one collection pass, so each start acts as a single delayed call.
  ''' If collectTagActivity throws, the disable is skipped and the timer fires again.
  ''' </summary>
  Private Sub tmrProcessTags_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrProcessTags.Tick
    Try
      Call collectTagActivity()

      'Stop the timer
      tmrProcessTags.Enabled = False

    Catch ex As Exception
      AppLogger.LogMsg(LogLevel.Error, "Error in FrmMain.tmrProcessTags_Tick: ", ex)
    End Try

  End Sub
#End Region

#End Region

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()>
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    ' Designer components are disposed only on an explicit dispose. The base Dispose runs in
    ' Finally even if that step throws.
    Try
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

End Class
