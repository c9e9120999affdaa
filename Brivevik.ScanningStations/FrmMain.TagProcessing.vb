' Turns RFID reads into sales-order validation on the main form's tag grid.
' updatePartGroupStructure fills dictPartCounters with each order part's expected quantity and
' sets partGridSize. BuildMasterPartsListView then writes an "Expected" row per order line into
' dtaTagList and totals numTagsExpected; it must run second because it reads those counters.
' collectTagActivity drains aTagActivity, decodes each tag, classifies it by mSysState, adds a
' grid row, sends an Observation through mClient, and completes the order once the found and read
' counts both reach the expected total. MasterPartDictionary, keyed by item reference, is shared
' by all of them.
Imports System.Threading
Imports Microsoft.Win32
Imports RenleTro.AutoLabel.Core
Imports RenleTro.Entities
Imports RenleTro.Brivevik.Core
Imports RenleTro.Logger
Imports RenleTro.RFID.Impinj
Imports Brivevik.ScanningStations.FrmMain
Imports RenleTro.Utilities
Imports RenleTro.Windows.Forms
Imports RenleTro.Zebra.BarcodeScanner.SocketScanner
Imports RenroVo.Brivevik.TagStructure

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    Private BrivevikCoreClient As CoreClientControl
    Private TextSizeControl As Single

    Dim MasterPartsList As DataTable
    Dim TagActivityList As List(Of LLRPControl.TagActivity)
    Dim salesOrderDetls As List(Of SalesOrderDetl)

    ''' <summary>
    ''' Appended to the "MatchKlugeTHISis" value of each tag row added against an order or in
    ''' empty-sales-order mode, so those rows group under the same key.
    ''' </summary>
    Dim expectedInLastConfig As Integer
    ''' <summary>
    ''' Set to True only when collectTagActivity sees every expected tag found and read.
    ''' </summary>
    Dim lastTagCompleted As Boolean
    Dim currentMode As SysState
    Dim expectedPartsList As Dictionary(Of String, PartAndCounter)
    ''' <summary>
    ''' Number of order detail lines whose part is in the master list, as counted by
    ''' updatePartGroupStructure; collectTagActivity refreshes only that many leading grid rows.
    ''' </summary>
    Dim partGridSize As Integer

    ''' <summary>
    ''' Runs on each batch of reads: classifies and records every decodable tag, then checks for
    ''' completion and refreshes the counts on the grid.
    ''' </summary>
    Private Sub collectTagActivity()
        Try
            Dim updateUnexpected As Boolean = False
            If aTagActivity.Count <> 0 Then
                'validate the the tag is on this sales order
                For Each etag In aTagActivity
                    Dim brivevik96Tag As Brivevik96 = Nothing
                    ' Tags whose hex cannot be converted to Brivevik96 are skipped without a row
                    ' or observation, but are still removed when the batch is cleared.
                    Dim hexString As String = etag.EPCTag.GetHexStringFull()
                    brivevik96Tag = Brivevik96.TryConvertTagHexToBrivevik96(hexString)
                    If Not brivevik96Tag Is Nothing Then
                        Dim logMe As Observation
                        Dim tagRow As DataRow
                        tagRow = dtaTagList.NewRow()
                        Dim partDescription As String
                        Dim partNumber As String
                        ' The tag's item reference is the key into MasterPartDictionary; a tag
                        ' with no master entry is carried on under the "NoPartNumberAtASN"
                        ' placeholder and an empty description.
                        If Me.MasterPartDictionary.ContainsKey(brivevik96Tag.ItemReference) Then
                            Dim apart As Part = MasterPartDictionary(brivevik96Tag.ItemReference)
                            partNumber = apart.PartNumber
                            partDescription = apart.Description
                        Else
                            partNumber = "NoPartNumberAtASN"
                            partDescription = ""
                        End If
                        ' An observation is built only when the tag hex, the station name and the
                        ' antenna are all present; otherwise logMe stays Nothing and every later
                        ' status or note update for this tag is skipped.
                        If Not String.IsNullOrWhiteSpace(brivevik96Tag.GetHexStringFull()) AndAlso Not String.IsNullOrWhiteSpace(App.Configuration.StationName) AndAlso Not (IsNothing(etag.Antenna)) Then
                            ' With no detail list loaded, the observation records
                            ' "EmptySalesOrder" in place of the sales order label text.
                            If Not lstSalesOrderDetls Is Nothing Then
                                logMe = New Observation(Now, brivevik96Tag.GetHexStringFull(), "", CInt(etag.RSSI), partNumber, brivevik96Tag.ItemReference.ToString, brivevik96Tag.CompanyPrefix.ToString, Me.lblSalesOrder.Text, "", App.Configuration.StationName, etag.Antenna, Observation.ObservationType.Visibility, "", 0, "")
                            Else
                                logMe = New Observation(Now, brivevik96Tag.GetHexStringFull(), "", CInt(etag.RSSI), partNumber, brivevik96Tag.ItemReference.ToString, brivevik96Tag.CompanyPrefix.ToString, "EmptySalesOrder", "", App.Configuration.StationName, etag.Antenna, Observation.ObservationType.Visibility, "", 0, "")
                            End If
                        Else
                            'I don't like logging here.
                            logMe = Nothing
                            AppLogger.LogMsg(LogLevel.Warning, "logged a tag that was missing data, was not placed in the activity table. (station/customer/epctag)")
                        End If
                        ' Validation against the order needs a loaded detail list and a mode other
                        ' than ScannerMode or EmptySalesOrder. With no detail list in any other
                        ' mode, no branch below adds a row, but the observation is still sent.
                        If Me.lstSalesOrderDetls IsNot Nothing AndAlso mSysState <> SysState.ScannerMode AndAlso mSysState <> SysState.EmptySalesOrder Then
                            If Me.dictPartCounters.ContainsKey(partNumber) Then
                                Dim foundAPart As PartAndCounter = Me.dictPartCounters.Item(partNumber)
                                ' Example: part A expected 2. The first two reads see FoundCount 0
                                ' and then 1, both below 2, so each counts as correct. The third
                                ' sees 2, falls to the Else and is recorded as TooManyParts.
                                If foundAPart.partCount.FoundCount < foundAPart.partCount.ExpectedCount Then
                                    numCorrectTagsFound += 1
                                    foundAPart.partCount.FoundCount += 1

                                    'update the quantity expected and the quantity found.
                                    tagRow("MatchKlugeTHISis") = "MatchKlugeTHISis" & expectedInLastConfig.ToString
                                    tagRow("found") = 1
                                    tagRow("expected") = 1
                                    tagRow("PartNumber") = partNumber
                                    tagRow("Description") = partDescription
                                    tagRow("epc") = hexString
                                    dtaTagList.Rows.Add(tagRow)
                                    AppLogger.LogMsg(LogLevel.Success, "Tag: " & hexString & " -- Validated on sales order as Part Number: " & partNumber & " Description: " & partDescription & ".")
                                    If logMe IsNot Nothing Then
                                        logMe.Status = "expected"
                                    End If
                                Else
                                    ' FoundCount still rises past ExpectedCount, so the grid shows
                                    ' the over-count, but numCorrectTagsFound does not change.
                                    foundAPart.partCount.FoundCount += 1
                                    unexpectedTagInField = True
                                    showMessage(" Unexpected tag in field", Color.Red, 30)
                                    tagRow("MatchKlugeTHISis") = "MatchKlugeTHISis" & expectedInLastConfig.ToString
                                    tagRow("PartNumber") = partNumber
                                    tagRow("Description") = partDescription
                                    tagRow("epc") = hexString
                                    tagRow("expected") = 0
                                    tagRow("found") = 1
                                    dtaTagList.Rows.Add(tagRow)
                                    AppLogger.LogMsg(LogLevel.Success, "Unexpected Tag: " & hexString & " -- Validated on sales order as Part Number: " & partNumber & " Description: " & partDescription & ".")
                                    If logMe IsNot Nothing Then
                                        logMe.Status = "TooManyParts"
                                    End If
                                End If
                            Else
                                ' The part number has no counter, meaning it is not on the order
                                ' at all.
                                unexpectedTagInField = True
                                showMessage(" Unexpected tag in field", Color.Red, 30)
                                tagRow("MatchKlugeTHISis") = "MatchKlugeTHISis" & expectedInLastConfig.ToString
                                tagRow("PartNumber") = partNumber
                                tagRow("Description") = partDescription
                                tagRow("epc") = hexString
                                tagRow("expected") = 0
                                tagRow("found") = 1
                                dtaTagList.Rows.Add(tagRow)
                                AppLogger.LogMsg(LogLevel.Success, "Unexpected Tag: " & hexString & " -- Validated on sales order as Part Number: " & partNumber & " Description: " & partDescription & ".")
                                If logMe IsNot Nothing Then
                                    logMe.Status = "TooManyParts"
                                End If
                            End If
                            ' In FlatFile mode every validated or unexpected tag's observation
                            ' carries this note, whatever its status.
                            If mSysState = SysState.FlatFile AndAlso logMe IsNot Nothing Then
                                logMe.Notes = "user has not clicked the stop tag-collection button"
                            End If
                        ElseIf mSysState = SysState.ScannerMode Then
                            ' Scanner mode records every read as both expected and found, grouped
                            ' under "SCANNER MODE" and with no counter updates.
                            tagRow("MatchKlugeTHISis") = "SCANNER MODE"
                            tagRow("PartNumber") = partNumber
                            tagRow("Description") = partDescription
                            tagRow("epc") = hexString
                            tagRow("expected") = 1
                            tagRow("found") = 1
                            dtaTagList.Rows.Add(tagRow)
                            If logMe IsNot Nothing Then
                                logMe.Notes = "Scanning single parts, not checking against Sales Orders."
                            End If
                        ElseIf mSysState = SysState.EmptySalesOrder Then
                            ' With no order to compare against, counters are built on the fly, so
                            ' the first read of a part creates its counter and later reads
                            ' increment it.
                            If Me.dictPartCounters.ContainsKey(partNumber) Then
                                Dim foundAPart As PartAndCounter = Me.dictPartCounters.Item(partNumber)
                                foundAPart.partCount.FoundCount += 1
                            Else
                                Dim foundAPart As New PartAndCounter(partNumber, New PartCount(1, 0))
                                Me.dictPartCounters.Add(foundAPart.partNumber, foundAPart)
                            End If
                            tagRow("MatchKlugeTHISis") = "MatchKlugeTHISis" & expectedInLastConfig.ToString
                            tagRow("PartNumber") = partNumber
                            tagRow("Description") = partDescription
                            tagRow("epc") = hexString
                            tagRow("expected") = 1
                            tagRow("found") = 1
                            dtaTagList.Rows.Add(tagRow)
                            If logMe IsNot Nothing Then
                                logMe.Notes = "Empty Sales Order -- Scanning parts, not checking against Sales Orders and no Sales Order is expected."
                            End If

                        End If

                        ' The observation is sent whatever the mode; a failure is logged only as a
                        ' warning and does not stop the batch.
                        If logMe IsNot Nothing Then
                            If Not mClient.LogObservation(logMe) Then
                                AppLogger.LogMsg(LogLevel.Warning, "unable to store tag {0}. not sure why.", logMe.EPCData)
                            Else
                                AppLogger.LogMsg(LogLevel.Success, "tag observation successfully sent to care for storage. (associate to sales order) epc {0}", logMe.EPCData)
                            End If
                        End If
                    End If
                Next
                ' The batch is emptied after the loop so the same reads are not counted again on
                ' the next call.
                aTagActivity.Clear()
            End If

            ' Completion needs a non-zero expected total, every expected tag found, and a read
            ' count equal to that total. Example: 4 expected, 4 correct and 5 read does not
            ' complete.
            If numTagsExpected = numCorrectTagsFound AndAlso numTagsExpected <> 0 Then
                If numTagsRead = numTagsExpected Then
                    lastTagCompleted = True
                    showMessage("Success", Color.LimeGreen, 30)
                    ActivityLogger.Log("Expected Number of Tags Read (" & numTagsRead.ToString & "). All necessary tags received and validated (" & numTagsExpected.ToString)
                    ' Disabling tmrProcessTags stops further collection once the order is
                    ' complete.
                    tmrProcessTags.Enabled = False
                    ' In FlatFile mode no sales order master is upserted.
                    If mSysState <> SysState.FlatFile Then
                        'update the completion time.
                        Dim sOrderMstr As New SalesOrderMstr()
                        ' The order is identified by the text shown in lblSalesOrder.
                        sOrderMstr.SalesOrderID = Me.lblSalesOrder.Text
                        sOrderMstr.Status = "complete"
                        sOrderMstr.CompleteDate = Date.Now
                        sOrderMstr.TimeStamp = Date.Now
                        sOrderMstr.AssetQTY = numTagsExpected
                        Dim sales_Order_Response As CoreResponse = Nothing
                        If Not mClient.SalesOrderMstr_Upsert(sOrderMstr, sales_Order_Response) Then
                            AppLogger.LogMsg(LogLevel.Warning, "a sales order failed to set it's complete time could not update uspert. error:" & sales_Order_Response.ErrMsg)
                        Else
                            AppLogger.LogMsg(LogLevel.Success, "sales order has been complete, setting the complete time." & Me.lblSalesOrder.Text)
                        End If
                    End If

                    EnableAndStartNewScan(False)
                End If
            End If
            ' The unexpected count and the per-part found counts apply only to validation against
            ' an order.
            If mSysState <> SysState.ScannerMode AndAlso mSysState <> SysState.EmptySalesOrder Then
                If numTagsRead > numCorrectTagsFound Then
                    lblUnexpected.Text = "0"
                    lblUnexpected.Visible = True
                    lblUnexpectedHeader.Visible = True
                    ' Example: 7 reads with 5 correct shows 2 unexpected.
                    lblUnexpected.Text = (numTagsRead - numCorrectTagsFound)
                End If

                ' Only rows whose first column is "Expected" are updated, and their found cell is
                ' taken from the matching counter in dictPartCounters.
                For i As Integer = 0 To partGridSize - 1
                    'check to see if the first column is "Expected"
                    Dim match = GridView1.GetRowCellValue(i, "MatchKlugeTHISis")
                    If TypeOf match Is String AndAlso match = "Expected" Then

                        'get the part number from this row
                        Dim partNumber = GridView1.GetRowCellValue(i, "PartNumber")

                        'if partNumber is a String, look for it in the dictionary to find the count

                        If TypeOf partNumber Is String AndAlso dictPartCounters.ContainsKey(partNumber) Then

                            Dim wholePartAndCounter As PartAndCounter = dictPartCounters.Item(partNumber)

                            GridView1.SetRowCellValue(i, "found", wholePartAndCounter.partCount.FoundCount)

                        End If

                    End If

                    GridView1.UpdateGroupSummary()
                Next
                ' Rebinds dtaTagList so rows added during this batch appear in the grid.
                Me.gcTagList.DataSource = dtaTagList
                gcTagList.RefreshDataSource()
            End If

            Me.GridView1.CollapseAllGroups()

            If mSysState = SysState.ScannerMode Then
                ' In scanner mode every row shares one group, which is collapsed at level 1.
                Me.GridView1.CollapseGroupLevel(1)

            End If
        Catch ex As Exception
            ' Any exception abandons the rest of the call, including the completion check, and is
            ' only logged.
            AppLogger.LogMsg(LogLevel.Error, "unhandled exception found in the tag collaction process. Error: {0}", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds dtaTagList from the order detail lines and resets numTagsExpected to their total
    ''' quantity.
    ''' </summary>
    Private Sub BuildMasterPartsListView()
        Try
            dtaTagList.Clear()
            numTagsExpected = 0
            If Not lstSalesOrderDetls Is Nothing Then
                For Each detl In lstSalesOrderDetls
                    ' Every detail line's Qty is added, even for parts missing from
                    ' dictPartCounters, so numTagsExpected can exceed the summed row expectations.
                    numTagsExpected += detl.Qty
                    If Me.dictPartCounters.ContainsKey(detl.PartNumber) Then
                        Dim foundAPart As PartAndCounter = Me.dictPartCounters.Item(detl.PartNumber)
                        Dim row As DataRow = dtaTagList.NewRow()
                        row("MatchKlugeTHISis") = "Expected"
                        row("PartNumber") = detl.PartNumber
                        ' The description is found by mapping the part number to its item
                        ' reference; a part with no match leaves the Description cell unset.
                        If MasterPartDictionary.ContainsKey(FindItemReference(foundAPart.partNumber)) Then
                            Dim masterPart As Part = MasterPartDictionary.Item(FindItemReference(foundAPart.partNumber))
                            row("Description") = masterPart.Description
                        End If

                        ' The expected cell holds the counter's total, so a part repeated across
                        ' detail lines shows the summed quantity on each of its rows.
                        row("expected") = foundAPart.partCount.ExpectedCount
                        row("found") = 0
                        dtaTagList.Rows.Add(row)
                        GridView1.ClearSelection()
                        lblExpected.Text = numTagsExpected.ToString
                        lblExpected.Visible = True
                        Me.lblTagsExpected.Visible = True
                    End If
                Next
                ' Font size and row height are applied only when a detail list exists; row height
                ' grows with the font, e.g. size 12 gives 32.
                GridView1.Appearance.Row.Font = New Font("Tahoma", FontSize, FontStyle.Regular)
                GridView1.RowHeight = 20 + FontSize
            End If
            ' The grid is rebound even when there is no detail list, showing the cleared table.
            Me.gcTagList.DataSource = dtaTagList
            gcTagList.RefreshDataSource()
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "unhandled exception found when building tag list grid. error:", ex)
        End Try

    End Sub
    ''' <summary>
    ''' Returns a clone of orderDetl with each of SalesOrderID, PartNumber, Qty and Description
    ''' replaced by the customer order's value where they differ. Example: Qty 3 on the detail and 5
    ''' on the customer order returns a clone with Qty 5. Nothing is returned when no field differs
    ''' or when an exception occurs.
    ''' </summary>
    Private Function GetUpdatedDetl(ByVal customerOrder As CustomerSalesOrder, ByVal orderDetl As SalesOrderDetl) As SalesOrderDetl
        Try
            Dim changeMe As Boolean = False
            Dim rtn As SalesOrderDetl = orderDetl.Clone()
            If customerOrder.SalesOrderID <> orderDetl.SalesOrderID Then
                rtn.SalesOrderID = customerOrder.SalesOrderID
                changeMe = True
            End If
            If customerOrder.PartNumber <> orderDetl.PartNumber Then
                rtn.PartNumber = customerOrder.PartNumber
                changeMe = True
            End If
            If customerOrder.Qty <> orderDetl.Qty Then
                rtn.Qty = customerOrder.Qty
                changeMe = True
            End If
            If customerOrder.Description <> orderDetl.Description Then
                rtn.Description = customerOrder.Description
                changeMe = True
            End If
            If Not changeMe Then
                Return Nothing
            End If
            Return rtn
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "Unhandled exception caught in GetUpdatedDetl(). error: {0}", ex)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Linear search of MasterPartDictionary values; returns the item reference of the first part
    ''' whose PartNumber matches, and an empty string when none matches or on error.
    ''' </summary>
    Private Function FindItemReference(ByVal partNumber As String) As String
        Try
            For Each aPart As Part In MasterPartDictionary.Values
                If aPart.PartNumber = partNumber Then
                    Return aPart.ItemReference
                End If
            Next
            Return ""
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "Unhandled exception caught in FindItemReference(). error: {0}", ex)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Must run before BuildMasterPartsListView, which only lists parts that already have counters.
    ''' Counters are added to, not reset, so calling this again on the same dictionary raises the
    ''' expected counts again.
    ''' </summary>
    Private Sub updatePartGroupStructure()
        Try
            If Not lstSalesOrderDetls Is Nothing Then
                ' partGridSize is reset only when a detail list exists; otherwise the previous
                ' value is kept.
                partGridSize = 0
                For Each detl In lstSalesOrderDetls
                    If Me.MasterPartDictionary.ContainsKey(FindItemReference(detl.PartNumber)) = True Then
                        'next line of code is simply preperation of summary data, not the best practice, but it will work.

                        If Me.dictPartCounters.ContainsKey(detl.PartNumber) Then
                            ' A part number repeated across detail lines adds its quantity to the
                            ' counter of the first of them.
                            Me.dictPartCounters(detl.PartNumber).partCount.ExpectedCount += detl.Qty
                        Else
                            ' A new counter starts with nothing found and the line's Qty expected.
                            Dim aPartAndContext As New PartAndCounter(detl.PartNumber, New PartCount(0, detl.Qty))

                            Me.dictPartCounters.Add(aPartAndContext.partNumber, aPartAndContext)
                        End If
                        ' Counted once per detail line, so repeated part numbers each add a grid
                        ' row.
                        partGridSize = partGridSize + 1
                    Else
                        ' A part missing from the master list gets no counter and no grid row, and
                        ' the operator is told through a message box and the status label.
                        BigMessageBox.Show(" Part: " & detl.PartNumber & " not found in master part list, please check the sales order: " & detl.SalesOrderID & ".", "", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, CType(0, MessageBoxOptions))
                        showMessage("part missing from Master Part List", Color.Red, 30)
                    End If
                Next
            End If
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Warning, "unhanded exception found while attempting to update the part group structure error:", ex)
        End Try
    End Sub

    ''' <summary>
    ''' displayTime is in seconds, so 30 becomes an interval of 30000 ms.
    ''' </summary>
    Private Sub showMessage(ByVal newMessage As String, ByVal theColor As Color, ByVal displayTime As Integer)
        Try
            tmrMessageTime.Interval = displayTime * 1000
            ' Stopping and restarting the timer resets its countdown, so a new message gets its
            ' full display time even if an earlier one was still showing.
            tmrMessageTime.Stop()
            tmrMessageTime.Enabled = False
            lblMessage.ForeColor = theColor
            lblMessage.Visible = True
            lblMessage.Text = newMessage
            tmrMessageTime.Start()
            tmrMessageTime.Enabled = True
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Warning, "unhandled exception found in show message module error:", ex)
        End Try
    End Sub
End Class
