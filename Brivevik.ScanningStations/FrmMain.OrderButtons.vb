Imports System.Threading
Imports DevExpress.Utils.Drawing
Imports RenroVo.Brivevik.TagStructure
Imports RenleTro
Imports RenleTro.Configuration
Imports RenleTro.Brivevik.Core
Imports RenleTro.Logger
Imports RenleTro.RFID.Checksum
Imports RenleTro.Utility
Imports RenleTro.Windows.Forms
Imports RenleTro.Zebra.BarcodeEngine.EpcTag
Imports Westwind.Utilities

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    Private coreCtrl As CoreClientControl

    ''' <summary>The main datatable that we use for this data view</summary>
    Dim dt As DataTable

    ''' <summary>A list of all the tagActivity that we get from the the main RFID reader</summary>
    Dim lstTagActivity As List(Of LLRPControl.TagActivity)

    Dim salesOrderDetails As List(Of SalesOrderDetl)

    'This integer controls the pallet number.  As of 2/11/25, for now it only increments
    'but when we start rescanning pallets, it will decrement.  It is initialized to 1 for
    'the first pallet.
    Dim ThePallet As Integer

    Dim CurrentSysState As SysState

    ' Dictionary of parts from SalesOrderDetail Table
    Dim PartsByNumber As Dictionary(Of String, PartAndCounter)

    'This list of PartAndCounters is a copy of the original counters after scanning
    'is complete on pallet 1.  This will never be altered, only changed on completion of pallet 1 to be
    'a copy of the original.  This list will be used after the Rescan Pallet button is clicked,
    'in order to set all of the Found Count values at 0.  This allows us to start the scan for an unexpected
    'pallet, basically the same as pallet 1.
    Dim BackupList As List(Of PartAndCounter)

    Dim NumParts As Integer

    Dim EPCList As List(Of String)

    ' Properties and member used for setting the unexpected tags found and correct tags found.

    Dim BackupNumTagsFromSalesOrder As Integer
    Dim BackupNumTagsRead As Integer

    Private Sub btnLookup_Click(sender As Object, e As EventArgs) Handles btnLookup.Click
        Try
            ActivityLogger.Log("Lookup Sales Order Clicked")

            ChangeState(SysState.Idle)

            dictPartCounters.Clear()

            Dim detlResp As New SalesOrderDetlListResp
            Dim soMstr As New SalesOrderMstr

            If (Not mClient Is Nothing) AndAlso mClient.IsConnected Then

                If Not mClient.SalesOrderMstr_GetBySalesOrderID(txtBarcode.Text, soMstr) Then
                    AppLogger.LogMsg(LogLevel.WARN_LEVEL, "FrmMain.btnLookup_Click could not read the sales order master record")
                End If

                If soMstr.SalesOrderID Is Nothing Then
                    ActivityLogger.Log("Sales order " + txtBarcode.Text + " not found locally, requesting it from the server")

                    Dim response As String = RequestSalesOrderDataFromRESTServer(txtBarcode.Text)

                    ' Any response containing "error" in any letter case counts as a failure, even
                    ' when the text appears inside a part number.
                    If Not response.ToLower().Contains("error") Then
                        ' The response is a flat comma list of part number and quantity pairs. For
                        ' example, "P1,3,P2,5" gives two detail lines (P1 with 3, P2 with 5) and
                        ' an AssetQTY of 8.
                        Dim fields As String() = System.Text.RegularExpressions.Regex.Split(response, ",")
                        Dim totalQty As Integer = 0
                        Dim newMstr As SalesOrderMstr
                        Dim coreResp As CoreResponse

                        ' Odd entries hold the quantities
                        For i As Integer = 1 To fields.Length - 1 Step 2
                            Dim qty As Integer
                            ' A quantity that does not parse ends the lookup here, before the
                            ' master record is stored, so no order is kept without its lines.
                            If Integer.TryParse(fields(i), qty) Then
                                totalQty += qty
                            Else
                                AppLogger.LogMsg(LogLevel.WARN_LEVEL, "The server returned a quantity that is not a number for sales order " + txtBarcode.Text + ": " + response)
                                Return
                            End If
                        Next

                        newMstr = New SalesOrderMstr()
                        newMstr.SalesOrderID = txtBarcode.Text
                        newMstr.AssetQTY = totalQty
                        newMstr.CustomerName = ""
                        newMstr.Status = "Open"
                        newMstr.TimeStamp = System.DateTime.Now

                        coreResp = New CoreResponse()

                        If mClient.SalesOrderMstr_Upsert(newMstr, coreResp) Then
                            ' Even entries hold the part numbers
                            For j As Integer = 0 To fields.Length - 2 Step 2
                                Dim detl As New SalesOrderDetl()
                                detl.SalesOrderID = txtBarcode.Text
                                detl.PartNumber = fields(j)
                                detl.Qty = Long.Parse(fields(j + 1))
                                detl.Description = ""
                                detl.TimeStamp = System.DateTime.Now

                                ' The first failed insert returns at once, leaving the master
                                ' record and any lines inserted so far in the local store.
                                If Not mClient.SalesOrderDetl_Insert(detl, coreResp) Then
                                    AppLogger.LogMsg(LogLevel.WARN_LEVEL, "Unable to save sales order " + txtBarcode.Text + ": " + coreResp.ErrMsg)
                                    Return
                                End If
                            Next
                        Else
                            AppLogger.LogMsg(LogLevel.WARN_LEVEL, "Unable to save sales order " + txtBarcode.Text + ": " + coreResp.ErrMsg)
                            Return
                        End If
                    Else
                        ActivityLogger.Log("Sales order request failed for " + txtBarcode.Text)
                        AppLogger.LogMsg(LogLevel.WARN_LEVEL, "The server returned an error for sales order " + txtBarcode.Text + ": " + response)
                        Return
                    End If

                    If Not mClient.SalesOrderMstr_GetBySalesOrderID(txtBarcode.Text, soMstr) Then
                        AppLogger.LogMsg(LogLevel.WARN_LEVEL, "FrmMain.btnLookup_Click could not read the sales order master record")
                    End If

                    If Not mClient.SalesOrderMstr_GetBySalesOrderID(txtBarcode.Text, soMstr) Then
                        AppLogger.LogMsg(LogLevel.WARN_LEVEL, "FrmMain.btnLookup_Click could not read the sales order master record")
                    End If
                End If

                ' Details are always read back from the local store, so a freshly fetched order
                ' goes through the same path as one already held locally.
                If Not mClient.SalesOrderDetl_GetAllBySalesOrderID(txtBarcode.Text, detlResp) Then
                    AppLogger.LogMsg(LogLevel.WARN_LEVEL, "FrmMain.btnLookup_Click could not read the sales order detail records")
                    showMessage("Unable to retrieve sales order " + txtBarcode.Text, Color.Red, 15)
                ElseIf detlResp.SalesOrderDetlList.Count = 0 Then
                    showMessage("No parts found for sales order " + txtBarcode.Text, Color.Red, 15)
                    ActivityLogger.Log("Empty sales order: " + txtBarcode.Text)

                    ' If the operator answers No, the state stays Idle as set at the start of the
                    ' lookup.
                    If BigMessageBox.Show(System.Environment.NewLine + "This sales order has no parts listed." + System.Environment.NewLine + System.Environment.NewLine + "Do you want to scan parts for this sales order anyway?",
                                          "Empty Sales Order", MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                                          MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                        ChangeState(SysState.EmptySalesOrder)
                    End If
                Else
                    lblSalesOrder.Text = txtBarcode.Text
                    lstSalesOrderDetls = detlResp.SalesOrderDetlList

                    updatePartGroupStructure()

                    ' PartsByNumber was emptied at the start of the lookup, so this branch runs
                    ' only if the calls made since then have filled it.
                    If dictPartCounters.Count > 0 Then
                        ActivityLogger.Log("Sales order loaded: " + txtBarcode.Text)
                        showMessage("Sales Order: " + txtBarcode.Text, Color.Black, 15)

                        ChangeState(SysState.SalesOrder)

                        BuildMasterPartsListView()

                        AppLogger.LogMsg(LogLevel.TRACE_LEVEL, "Sales order loaded: " + txtBarcode.Text)

                        If mRFIDCtrl_isConnected Then
                            EnableRFIDReading()
                        End If
                    End If
                End If
            Else
                showMessage("Not connected to the server", Color.Red, 10)
            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ERR_LEVEL, "FrmMain.btnLookup_Click encountered an error: {0}", ex.Message)
        End Try
    End Sub

    Private Sub oskbBarcode_Load(sender As Object, e As EventArgs) Handles oskbBarcode.Load
    End Sub

    Private Sub tmrMessageTime_Tick(sender As Object, e As EventArgs) Handles tmrMessageTime.Tick
        Try
            ' This is a one-shot timer: it hides the message and stops itself on the first tick.
            lblMessage.Text = ""
            lblMessage.Visible = False
            tmrMessageTime.Stop()
            tmrMessageTime.Enabled = False
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.WARN_LEVEL, "FrmMain.tmrMessageTime_Tick encountered an error: {0}", ex)
        End Try
    End Sub

    Private Sub btnReset_Click(sender As Object, e As EventArgs) Handles btnReset.Click
        ResetCounter()
    End Sub

    Private Sub ResetCounter()

        Try
            ActivityLogger.Log("Reset Statistics Clicked")
            ' Call the same routine that gets triggered when a SalesOrder is read to clear out the underlying PartsByNumber Dictionary
            dictPartCounters.Clear()
            ' Update this particl Pallet and Part Counter as if the SalesOrder was scanned

            If mSysState <> SysState.ScannerMode Then
                updatePartGroupStructure() ' Pattern after SO
                lblMessage.Text = ""
                tmrMessageTime.Enabled = False
                tmrMessageTime.Stop()
            End If

            ' Reset the common TAG statistics too
            ClearRFIDScannerLists()
            ThePallet = 1


            lblUnexpected.Visible = False
            lblUnexpectedHeader.Visible = False
            lblUnexpected.Text = "0" '

            ' The pallet label is reset only when an order or an empty order is active, so in free
            ' scan it keeps its text.
            If (lblSalesOrder.Text <> "") Or mSysState = SysState.EmptySalesOrder Then

                lblCurrentPallet.Text = "1"

            End If

            If Not mRFIDCtrl Is Nothing Then
                ' The reader is stopped and then started again after the counters are cleared, so
                ' reading resumes from a clean state.
                mRFIDCtrl.DisableReadWithWait(1500)
                mRFIDCtrl.EnableRead()
            End If

            ' Clearing the activity list last leaves nothing from before the reset in it once
            ' reading resumes.
            aTagActivity.Clear()
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ERR_LEVEL, "FrmMain.btnReset_Click encountered an error: {0}", ex)
        End Try

    End Sub

    Private Sub btnStopReader_Click(sender As Object, e As EventArgs) Handles btnStopReader.Click

        ' Stop collecting the RFID codes
        Try
            If (mSysState = SysState.EmptySalesOrder) Then
                lblExpected.Visible = True
                lblTagsExpected.Visible = True
            End If

            ActivityLogger.Log("Stop Reader Button Click")

            ConnectBarcodeReader(False)

            ChangeState(SysState.Idle)

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ERR_LEVEL, "frmMain.btnStopReader_Click encountered an error: {0}", ex)
        End Try

    End Sub

    Private Sub btnNextPallet_Click(sender As Object, e As EventArgs) Handles btnNextPallet.Click
        Try
            If (BigMessageBox.Show(System.Environment.NewLine + "Are you sure you want to move on to the next pallet?  " + System.Environment.NewLine + System.Environment.NewLine + "Note: If you want to rescan a pallet or if you want to scan parts without initiating a new sales order, click Yes.",
                                     "Confirm", MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                                     MessageBoxDefaultButton.Button1) = vbYes) Then

                ' This snapshots the counters at the pallet boundary. Rescan on any later pallet
                ' restores PartsByNumber and both tag counts from these values.
                BackupList.Clear()

                For Each part In dictPartCounters
                    BackupList.Add(DirectCast(part.Value.Clone, PartAndCounter))
                Next

                BackupNumTagsFromSalesOrder = numCorrectTagsFound
                BackupNumTagsRead = numTagsRead

                ' EPCList holds only the tags read since the last Next Pallet or Rescan, which is
                ' what a rescan removes from the grid and the tag manager.
                EPCList.Clear()
                ThePallet += 1

                lblCurrentPallet.Text = ThePallet.ToString

                showMessage("Pallet Number set to: " + ThePallet.ToString, Color.Black, 15)

                AppLogger.LogMsg(LogLevel.TRACE_LEVEL, "Pallet Number set to: " + ThePallet.ToString)
                ActivityLogger.Log("Pallet Number set to: " + ThePallet.ToString)
            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ERR_LEVEL, "FrmMain.btnNextPallet_Click encountered an error: {0}", ex)
        End Try

    End Sub

    '' <summary>Toggle the free scan mode on the RFID tags </summary>
    Private Sub tsFreeScan_Toggled(sender As Object, e As EventArgs) Handles tsFreeScan.Toggled

        Try
            Dim rslt As DialogResult = System.Windows.Forms.DialogResult.None

            If tsFreeScan.IsOn Then
                rslt = BigMessageBox.Show(System.Environment.NewLine + "Are you sure you want to place the system into scanner mode?" + System.Environment.NewLine + System.Environment.NewLine + "Note: This is state is used when scanning bulk orders where there is no pallet or sales order required.",
                                 "Confirm", MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                                 MessageBoxDefaultButton.Button1)
                If rslt = System.Windows.Forms.DialogResult.Yes Then
                    ChangeState(SysState.ScannerMode)
                Else
                    tsFreeScan.IsOn = False
                End If
            ElseIf rslt = Nothing Then
                ActivityLogger.Log("Scanner Mode Switched Off")
                AppLogger.LogMsg(LogLevel.TRACE_LEVEL, "Exit scanner mode")
                If mSysState = SysState.ScannerMode Then EnableAndStartNewScan()
            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ERR_LEVEL, "FrmMain.tsFreeScan_Toggled encountered an error: {0}", ex)
        End Try

    End Sub

    Private Sub btnRescanPallet_Click(sender As Object, e As EventArgs) Handles btnRescanPallet.Click

        Try

            Dim objectsToRemove As List(Of DataRow)

            If (BigMessageBox.Show(System.Environment.NewLine + "Are you sure you want to rescan the pallet?" + System.Environment.NewLine + System.Environment.NewLine + "Note:  If you want to reset the Found Count without rescanning the pallet, click Yes.",
                                     "Confirm", MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                          MessageBoxDefaultButton.Button1) = vbYes) Then

                ' When you hit the rescan button, it is all or nothing.
                '
                ' lblFound will revert to a count of all the parts scanned in that pallet.
                '
                ' Zero out the parts and quantity but do not flush them from the dictionary so the dashboard carries on working the same.


                If ThePallet = 1 Then
                    ' Pallet 1 has no snapshot to return to, so rescanning it falls back to a full
                    ' reset of the counters.
                    ResetCounter()

                    For Each Part In dictPartCounters
                        Part.Value.partCount.FoundCount = 0
                    Next

                    lblFound.Text = numTagsRead
                Else
                    ' These are the counts saved by the last Next Pallet, so the totals drop back
                    ' to where they stood before this pallet was started.
                    numCorrectTagsFound = BackupNumTagsFromSalesOrder
                    numTagsRead = BackupNumTagsRead

                    lblFound.Text = numTagsRead

                    dictPartCounters.Clear()

                    NumParts = 0

                    For Each BackupPart In BackupList
                        ' The keys come from a snapshot of a dictionary, so they are unique and
                        ' Add does not throw for a duplicate part number.
                        dictPartCounters.Add(BackupPart.partNumber, DirectCast(BackupPart.Clone, PartAndCounter))
                        NumParts += 1
                    Next

                    If Not mRFIDCtrl Is Nothing Then
                        mRFIDCtrl.DisableReadWithWait(1500)
                        mRFIDCtrl.EnableRead()
                    End If
                End If


                ' Remove all of the objects from the Data Table first, since EPCList will be emptied.

                objectsToRemove = New List(Of DataRow)

                For Each EPC As String In EPCList
                    For Each row As DataRow In dtaTagList.Rows
                        If row("EPC").ToString() = EPC Then
                            objectsToRemove.Add(row)
                        End If
                    Next

                    mTagMgr.removeTag(EPC)
                Next


                For Each row In objectsToRemove
                    'Get rid of EPC numbers that were already encountered
                    dtaTagList.Rows.Remove(row)
                Next


                gcTagList.RefreshDataSource()


                EPCList.Clear()

                If mSysState <> SysState.ScannerMode Then

                    If mSysState = SysState.EmptySalesOrder Then
                        ' The unexpected count is updated here only for an empty sales order. For
                        ' example, 12 tags read with 9 correct shows 3 unexpected.
                        If (numTagsRead > numCorrectTagsFound) Then
                            lblUnexpected.Visible = True
                            lblUnexpectedHeader.Visible = True
                            lblUnexpected.Text = (numTagsRead - numCorrectTagsFound)
                        Else
                            lblUnexpected.Text = "0"
                            lblUnexpected.Visible = False
                            lblUnexpectedHeader.Visible = False
                        End If
                    End If
                End If

                showMessage("Set to Pallet: " + ThePallet.ToString, Color.Black, 5)

                ActivityLogger.Log("Rescanning pallet number: " + ThePallet.ToString)
                AppLogger.LogMsg(LogLevel.TRACE_LEVEL, "Rescanning pallet number: " + ThePallet.ToString)
            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ERR_LEVEL, "FrmMain.btnRescanPallet_Click encountered an error: {0}", ex)
        End Try

    End Sub

    ''' <summary>Restore any saved window state information.
    '''  1/6/25 - Add a few lines that set the text of the lblStationName label control
    ''' based on the StationName included in the Station Settings menu item of the configuration utility.
    ''' We don't want the Station Name hard coded because we'd have to have a different version of the 
    ''' scanningStations program running for each station which could result in customizations
    ''' at a particular station being lost upon the releasing of an updated program.
    ''' </summary>
    Protected Sub RestoreWindowState()

        Try
            ' The found count restarts at zero on every restore, whatever was shown before.
            numTagsRead = 0
            lblFound.Text = numTagsRead.ToString()

            lblStationName.Text = App.Configuration.StationName

            ' Center the label
            lblStationName.Left = CInt((Me.Width / 2) - (lblStationName.Width / 2))

            ' This code was put in to catch a bug that occurs in development when we re-compile/link from this library without this configuration item set...
            App.Configuration.Write()


        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.WARN_LEVEL, "ScanningStations.MainForm.RestoreWindowState had an error: {0}", ex)
        End Try

    End Sub

    ''' <summary>Saves the window location and placement information for the next time you open it.</summary>
    Protected Sub SaveWindowState()


        Try
            ' Save the new window position/size data...
            If Me.WindowState = FormWindowState.Normal Then
                App.Configuration.Bounds = MyBase.Bounds
            Else
                App.Configuration.Bounds = MyBase.RestoreBounds
            End If

            App.Configuration.WindowState = MyBase.WindowState
            App.Configuration.Previous_Time_Interval = System.DateTime.Now

            App.Configuration.Write()

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.WARN_LEVEL, "ScanningStations.MainForm.SaveWindowState had an error: {0}", ex)
        End Try

    End Sub

    ''' <summary>
    ''' This routine will check to see if the password entered is the valid password
    ''' </summary>
    ''' <param name="EncryptedValidPassword">The encrypted valid password that is stored in the database</param>
    ''' <param name="Cancelled">A returned value if the user cancels the request rather than just gets the password wrong</param>
    ''' <returns>TRUE if the password matche the encrypted password else False</returns>
    ''' <remarks>
    ''' If the user gets the password right, this routine returns TRUE else it returns FALSE.
    ''' </remarks>
    Protected Function CheckPasswordEntry(ByVal EncryptedValidPassword As String, Optional ByRef Cancelled As Boolean = False) As Boolean

        ' Returns False on a wrong password, on cancel, and on any exception. Cancelled is set
        ' only when the dialog is not closed with OK and is never reset to False, so the caller
        ' must start it at False.
        CheckPasswordEntry = False
        Try

            Using pw As New FrmEnterPassword()

                If pw.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    ' This is an exact string compare, so the stored value must be in the same
                    ' form that EncryptStringSHA256 produces.
                    If (RenleTro.Utility.Security.EncryptStringSHA256(pw.Password) = EncryptedValidPassword) Then
                        Return True
                    Else
                        BigMessageBox.Show(System.Environment.NewLine + System.Environment.NewLine + "You entered an incorrect password.", "Wrong Password", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                Else
                    Cancelled = True
                End If
            End Using

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.WARN_LEVEL, "FrmMain.CheckPasswordEntry encountered an error: {0}", ex)

        End Try


    End Function

End Class
