Imports System.Collections.Concurrent
Imports RenleTro.RFID.Impinj
Imports RenleTro.Zebra
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraSplashScreen
Imports RenroVo.Brivevik.TagStructure
Imports RenleTro.Brivevik.Core
Imports RenleTro.Logger
Imports System.Net.Http
Imports System.Text
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports RenleTro
Imports RenleTro.Windows.Forms
Imports RenleTro.RFID.LLRP
Imports Westwind.Utilities


Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

#Region "Variables"


    Private mFontSize As Single
    Private mStatisticsDict As Dictionary(Of String, String)

#End Region


#Region "Declarations"
    Private mOrderInProgress As Boolean
    ''' <summary>
    ''' The dictionary is keyed by the PartNo cell value and read when a part group's expected
    ''' footer is computed.
    ''' </summary>
    Private mPartAndCounterDict As Dictionary(Of String, PartAndCounter)
#End Region

#Region "Controls"
#End Region

#Region "GridView Events"

    Private Sub GridView1_CustomSummaryCalculate(ByVal sender As Object, ByVal e As DevExpress.Data.CustomSummaryEventArgs) Handles GridView1.CustomSummaryCalculate

#If AppMethodTrace Then
        Logger.MethodEntry()
#End If

        Try

            Dim view As DevExpress.XtraGrid.Views.Grid.GridView =
                CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)

            ' Only the Finalize pass sets a value, so the SerNo footer comes from the order's
            ' expected counts rather than from adding up rows.
            If e.SummaryProcess = DevExpress.Data.CustomSummaryProcess.Finalize Then
                ' The "Sum" item at group level 1 is skipped here; every other item and level
                ' falls through to the SerNo checks below.
                If (e.Item.ToString <> "Sum") OrElse (e.GroupLevel <> 1) Then

                    If (e.Item.ToString = "SerNo") AndAlso (e.GroupLevel = 1) Then
                        Dim key As Object = view.GetRowCellValue(e.RowHandle, "IsEmpty")
                        If (TypeOf key Is String) AndAlso (key = "No") Then
                            Dim partNo As Object = view.GetRowCellValue(e.RowHandle, "PartNo")

                            ' A part missing from the dictionary shows a blank footer instead of
                            ' 0. For example, if "A100" has ExpectedCount 4, its footer shows 4.
                            If (TypeOf partNo Is String) AndAlso dictPartCounters.ContainsKey(CType(partNo, String)) Then
                                Dim partCounter As PartAndCounter = dictPartCounters(CType(partNo, String))
                                e.TotalValue = partCounter.partCount.ExpectedCount
                            Else
                                e.TotalValue = ""
                            End If
                        End If

                    Else
                        If (e.Item.ToString = "SerNo") AndAlso (e.GroupLevel = 0) Then
                            Dim key As Object = view.GetRowCellValue(e.RowHandle, "IsEmpty")
                            If (TypeOf key Is String) AndAlso (key = "No") Then
                                ' The top-level group shows the expected tag count for the whole
                                ' order, not the number of rows.
                                e.TotalValue = numTagsExpected
                            Else
                                e.TotalValue = ""
                            End If


                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "Program.vb - GridView1_CustomSummaryCalculate: {0}", ex)
        End Try

#If AppMethodTrace Then
        Logger.MethodExit()
#End If

    End Sub


#End Region


#Region "Command Strings"


#Region "REST Commands"

    'This function sends to the REST Server a REST command to request the order data.
    Public Function RequestSalesOrderDataFromRESTServer(ByVal orderNo As String) As String


#If AppMethodTrace Then
        ' Nothing here is caught: a failed connection, a timeout or a date that ParseExact cannot
        ' read goes up to the caller, and the trace exit below is skipped.
        Logger.MethodEntry()
#End If

        ' The send and the read are waited on synchronously, so the calling thread blocks until
        ' the server answers.
        Dim Client As New HttpClient()

        ' Set the URL of the long-lasting API
        Dim apiUrl As String = App.Configuration.REST_Server_URL


        ' Set the JSON payload
        Dim payload As String = String.Format("{{""request_no"": ""{0}""}}", orderNo)

        ' Create the content to send (StringContent for PUT)
        Dim content = New StringContent(payload, Encoding.UTF8, "application/json")

        ' Make a PUT request
        Dim requestMessage = New HttpRequestMessage(HttpMethod.Put, apiUrl)
        ' orderNo is inserted into the JSON without escaping, so it must not contain quotes or
        ' backslashes. For "SO123" the body is {"request_no": "SO123"}.
        requestMessage.Content = content

        'Set the cookie and authorization headers
        requestMessage.Content.Headers.ContentType = New Headers.MediaTypeHeaderValue("application/json")
        requestMessage.Headers.Add("Cookie", "YOUR_CREDENTIALS")
        requestMessage.Headers.Add("Authorization", "YOUR_CREDENTIALS")

        'Set X-CSRFToken header
        Dim current_time As DateTime = DateTime.ParseExact(GetString(5178), "yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture)

        requestMessage.Headers.Add("X-CSRFToken", current_time.ToString("CSRF_TOKEN_FORMAT"))

        ' Send the request and get the response
        Dim responseMessage = Client.SendAsync(requestMessage).GetAwaiter().GetResult()


        ' A failed status and a failed match return the same text, so callers cannot tell them
        ' apart, and neither result can be told from data by its type.
        If responseMessage.IsSuccessStatusCode Then

            Dim pattern As String = GetString(5350)

            ' Only the first match is used, and the pattern must define a capture group, because
            ' group 1 is what gets returned.
            Dim regexMatch As Match = Regex.Match(responseMessage.Content.ReadAsStringAsync().GetAwaiter().GetResult(), pattern)

            If regexMatch.Success Then

                RequestSalesOrderDataFromRESTServer = regexMatch.Groups(1).Value

            Else

                RequestSalesOrderDataFromRESTServer = "Error requesting PO data from REST server."

            End If

        Else

            RequestSalesOrderDataFromRESTServer = "Error requesting PO data from REST server."

        End If


#If AppMethodTrace Then
        Logger.MethodExit()
#End If

    End Function
#End Region


#End Region


#Region "Partial Event Handlers"

    Private Sub mnuExit_Click(c As Object, e As EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub


    Private Sub mnuOptions_Click(c As Object, e As EventArgs) Handles mnuOptions.Click

#If AppMethodTrace Then
        Logger.MethodEntry()
#End If

        Try

            Dim passwordEntered As Boolean
            Dim SavedCoreEndPointName As String
            Dim SavedStationName As String

            If mOrderInProgress Then

                If BigMessageBox.Show(GetString(3700) & System.Environment.NewLine & System.Environment.NewLine & GetString(3822), GetString(3958), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, CType(0, MessageBoxOptions)) = DialogResult.Yes Then

                    ' The reader is shut down only while it is connected; otherwise the reference
                    ' is kept as it is.
                    If (Not mRFIDCtrl Is Nothing) AndAlso mRFIDCtrl.IsConnected Then
                        mRFIDCtrl.Shutdown()
                        mRFIDCtrl = Nothing
                    End If


                    ActivityLogger.Log(GetString(3986))

                    DisplayMainForm(False)

                Else
                    Exit Sub
                End If

            End If

            AppLogger.LogMsg(LogLevel.Trace, GetString(4036))

            ' Reader errors are turned off before the password check and stay off even when the
            ' password is refused; only the startup timer's tick turns them back on.
            mReaderCanError = False
            passwordEntered = CheckPasswordEntry(App.Configuration.InstalledResourceCode, False)

            If Not passwordEntered Then
                Exit Sub
            End If

            ActivityLogger.Log(GetString(4082))

            'Need to disconnect reader if a bad barcode was scanned as Installed Resource code and the reader has been connected and initialized (at Main Form startup), and then subsequently the reader is shut down when the user cancels out of the Options screen.
            'RFID reader gets shut down since we don't know if the user has changed the View Font Size config setting, Barcode Repeater enabled setting, CoreEndPoint, StationName, Ant1UserId, Ant2UserId, Ant3UserId, and/or Ant4UserId Config settings.
            ShutdownRFIDReader()

            'Display Options form
            Using optionsForm As New FrmOptions(Not passwordEntered, mRFIDCtrl, Me)

                ' These are saved before ShowDialog so the values can be compared afterwards to
                ' see what the user changed.
                SavedCoreEndPointName = App.Configuration.CoreEndPointName
                SavedStationName = App.Configuration.StationName

                optionsForm.ShowDialog()

                'We now show Flat File button only if the RFID reader is initialized properly.
                'If EnableFlatFileReading, and RFID Reader initialized properly, and the RFID reader did initialize, make the Flat File button visible, else hide it
                If App.Configuration.EnableFlatFileReading AndAlso (Not mRFIDCtrl Is Nothing) AndAlso (lblReaderStatus.BackColor = Color.LimeGreen) Then
                    btnFlatFile.Visible = True
                Else
                    btnFlatFile.Visible = False
                End If

                ApplyOptions()

                If App.Configuration.BarcodeRepeaterEnabled Then
                    InitializeBarcodeRepeater()
                End If


                ' A new endpoint clears the current order before the reader restarts; otherwise
                ' the order is kept.
                If (Not SavedCoreEndPointName = App.Configuration.CoreEndPointName) Then

                    'User has changed the CoreEndPointName, so clear the current order.
                    ClearOrder()
                    StartupRFIDReader()
                Else

                    StartupRFIDReader()
                End If


                'Update label that displays the value of StationName
                If Not SavedStationName = App.Configuration.StationName Then
                    lblStationName.Text = App.Configuration.StationName
                    ' This centres the label on the form. For example, a width of 800 and a label
                    ' of 200 gives Left 300.
                    lblStationName.Left = CInt((Width / 2) - (lblStationName.Width / 2))
                End If


                'If we need to, update the Statistic Seed Name Dictionary - Antenna1's StatName with the value of Antenna1's UserId passed
                If Not DictAntennas(GetString(3238)) = App.Configuration.Ant1UserId Then
                    DictAntennas(GetString(3238)) = App.Configuration.Ant1UserId
                End If

                'If we need to, update the Statistic Seed Name Dictionary - Antenna2's StatName with the value of Antenna2's UserId passed
                If Not DictAntennas(GetString(3260)) = App.Configuration.Ant2UserId Then
                    DictAntennas(GetString(3260)) = App.Configuration.Ant2UserId
                End If

                'If we need to, update the Statistic Seed Name Dictionary - Antenna3's StatName with the value of Antenna3's UserId passed
                If Not DictAntennas(GetString(3282)) = App.Configuration.Ant3UserId Then
                    DictAntennas(GetString(3282)) = App.Configuration.Ant3UserId
                End If

                'If we need to, update the Statistic Seed Name Dictionary - Antenna4's StatName with the value of Antenna4's UserId passed
                If Not DictAntennas(GetString(3304)) = App.Configuration.Ant4UserId Then
                    DictAntennas(GetString(3304)) = App.Configuration.Ant4UserId
                End If


                'Re-draw GridView1 with the value of the View Font Size config setting
                ' Font sizes map to 11, 13 or 15 points, and any other value falls back to 13.
                Select Case App.Configuration.View_Font_Size
                    Case GetString(3326)
                        FontSize = 11

                    Case GetString(816)
                        FontSize = 13

                    Case GetString(3340)
                        FontSize = 15

                    Case Else
                        FontSize = 13

                End Select

                GridView1.Appearance.Row.Font = New Font(GetString(3418), FontSize, FontStyle.Regular)
                ' Row height is 20 plus the font size, so 13 gives 33. The group footer delta is
                ' the font size minus 6, so 13 gives 7.
                GridView1.RowHeight = CInt(20 + FontSize)
                GridView1.Appearance.GroupFooter.FontSizeDelta = CInt(FontSize - 6)

                If Not (mRFIDCtrl Is Nothing) Then

                    RefreshGridView()

                End If

                ' The scanned part is replayed last, after the reader restarts and the grid is
                ' refreshed, so it is checked against the new settings.
                If Not PartToAdd Is Nothing Then

                    'A Part was scanned before clicking the Options menu, so scan the part that the user previously scanned.
                    ScanNewPart()

                End If                                      ' If Not PartToAdd Is Nothing Then

            End Using

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, GetString(4156), ex)
        End Try

#If AppMethodTrace Then
        Logger.MethodExit()
#End If

    End Sub


    ''' <summary>
    ''' This ends the startup grace period. The timer turns itself off first, so each time it is
    ''' enabled it fires only once.
    ''' </summary>
    Private Sub tmrReaderStartupExpire_Tick(c As Object, e As EventArgs) Handles tmrReaderStartupExpire.Tick

#If AppMethodTrace Then
        Logger.MethodEntry()
#End If

        Try

            'Stop re-connection delay timer
            tmrReaderStartupExpire.Enabled = False

            mReaderCanError = True

            AppLogger.LogMsg(LogLevel.Trace, GetString(4244))

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, GetString(4316), ex)
        End Try

#If AppMethodTrace Then
        Logger.MethodExit()
#End If

    End Sub


#End Region

    Private Sub GridView1_RowStyle(c As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles GridView1.RowStyle

        Dim view As GridView = Nothing

#If AppMethodTrace Then
        Logger.MethodEntry()
#End If

        Try


            view = TryCast(c, GridView)

            ' Group rows have negative handles and are left alone; only data rows are checked.
            If e.RowHandle >= 0 Then

                Dim serialNoCell As Object = view.GetRowCellValue(e.RowHandle, "SerNo")
                Dim isEmptyCell As Object = view.GetRowCellValue(e.RowHandle, "IsEmpty")

                ' SetRowCellValue changes the bound data, not just the drawn cell, so a cleared
                ' serial number stays blank after the row is repainted.
                If (TypeOf isEmptyCell Is String) AndAlso
                    (TypeOf serialNoCell Is String) AndAlso
                    (Not CallByName(isEmptyCell, GetString(4582), CallType.Method, "No")) AndAlso
                    (Not IsDBNull(serialNoCell)) AndAlso
                    (Not serialNoCell Is Nothing) Then

                    'The scanned part is not expected, so change the value of serial number to blank since serial number means nothing for a part that is not expected and we don't care about the serial number in most instances.
                    view.SetRowCellValue(e.RowHandle, "SerNo", "")
                End If

            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Warn, GetString(4602), ex)
        End Try

#If AppMethodTrace Then
        Logger.MethodExit()
#End If

    End Sub

    Private Sub GridView1_CustomDrawGroupRow(c As Object, e As RowObjectCustomDrawEventArgs) Handles GridView1.CustomDrawGroupRow

#If AppMethodTrace Then
        Logger.MethodEntry()
#End If

        Try

            Dim view As GridView = CType(c, GridView)
            e.Appearance.Font = New System.Drawing.Font(view.PaintAppearance.GroupRow.Font.FontFamily, FontSize, FontStyle.Regular)

            If GridView1.IsGroupRow(e.RowHandle) Then

                'Color Quantity "Expected" and quantity "Actual" if they are the same to light green, else to red
                If Not view.GetGroupRowDisplayText(e.RowHandle).Contains("No") Then

                    ' The order of GroupSummary matters: item 0 must be the expected quantity and
                    ' item 1 the actual quantity.
                    Dim qtyExpected As String = CStr(view.GetGroupSummaryValue(e.RowHandle, CType(view.GroupSummary(0), GridGroupSummaryItem)))
                    Dim qtyActual As String = CStr(view.GetGroupSummaryValue(e.RowHandle, CType(view.GroupSummary(1), GridGroupSummaryItem)))

                    If Not String.IsNullOrWhiteSpace(qtyExpected) AndAlso Not String.IsNullOrWhiteSpace(qtyActual) Then

                        ' Text that is not numeric throws here, and the catch only logs it, so the
                        ' row keeps its default colour but still gets the new font.
                        Dim qtyExpectedDec As Decimal = Convert.ToDecimal(qtyExpected)
                        Dim qtyActualDec As Decimal = Convert.ToDecimal(qtyActual)

                        If Convert.ToDouble(qtyExpectedDec) = qtyActual Then
                            e.Appearance.BackColor = Color.LightGreen
                        Else
                            e.Appearance.BackColor = Color.Red
                        End If
                    End If
                End If

            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Warn, GetString(4906), ex)
        End Try

#If AppMethodTrace Then
        Logger.MethodExit()
#End If

    End Sub

    Private Sub GridView1_RowClick(c As Object, e As RowClickEventArgs) Handles GridView1.RowClick

#If AppMethodTrace Then
        Logger.MethodEntry()
#End If

        Try

            ' A negative handle means a group row, so a click anywhere on it toggles expand and
            ' collapse.
            If e.RowHandle < 0 Then
                'Detect click on group row and make it collapse or expand
                GridView1.SetRowExpanded(e.RowHandle, Not GridView1.GetRowExpanded(e.RowHandle))
            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Warn, GetString(4694), ex)
        End Try

#If AppMethodTrace Then
        Logger.MethodExit()
#End If

    End Sub

    Private Sub GridView1_CustomDrawGroupRowCell(
        c As Object,
        e As DevExpress.XtraGrid.Views.Base.RowGroupRowCellEventArgs) Handles GridView1.CustomDrawGroupRowCell

#If AppMethodTrace Then
        Logger.MethodEntry()
#End If

        Try

            e.Appearance.TextOptions.HAlignment = HorzAlignment.Center
            e.Appearance.DrawString(e.Cache, e.DisplayText, e.CaptionBounds)
            ' Setting Handled skips the grid's default drawing of the cell, so only the centred
            ' text is drawn.
            e.Handled = True
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Warn, GetString(4786), ex)
        End Try

#If AppMethodTrace Then
        Logger.MethodExit()
#End If

    End Sub

End Class
