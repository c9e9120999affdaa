Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports Brivevik.ScanningStations
Imports RenleTro.Brivevik.Core
Imports Xunit

Namespace Brivevik.Tests

    ''' <summary>
    ''' The station's own controls: Menu, Reader Options behind the password, the settings, the
    ''' password change, the part master, and the barcode scanner with its repeater.
    ''' </summary>
    Public Class OptionsTests

        ''' <summary>
        ''' The password the Reader Options prompt accepts with the saved configuration. The
        ''' password-change test restores the settings afterwards so the other tests can still use
        ''' it.
        ''' </summary>
        Private Const PASSWORD As String = "brivevik"

        ''' <summary>Clicks Menu, Reader Options, types Password, and hands the dialog that follows to Fill before closing it with Result.</summary>
        Private Shared Sub OpenOptions(Rig As StationRig, Password As String, Result As DialogResult, Fill As Action(Of Form))
            ' Both answers are queued before the click. The prompt's handler types Password into
            ' the prompt's only TextBox, queues Result and Fill for whichever dialog follows
            ' (FrmOptions, or the incorrect-password message), and the prompt is then closed with
            ' OK.
            StationRig.Answer(DialogResult.OK,
                Sub(Dialog)
                    StationRig.Descendants(Dialog).OfType(Of TextBox)().Single().Text = Password
                    StationRig.Answer(Result, Fill)
                End Sub)
            Rig.Form.mnuOptions.PerformClick()
        End Sub

        ''' <summary>Clicks a button of FrmOptions that brings up a message box; gives the box's text and answers it with Result.</summary>
        Private Shared Function ClickForMessage(Button As Button, Optional Result As DialogResult = DialogResult.OK) As String
            Dim Text As String = Nothing
            ' The box's text is captured by AnswerTop's handler as the box is answered, so it is
            ' available once PerformClick returns.
            StationRig.AnswerTop(Result, Sub(Box) Text = StationRig.DialogText(Box))
            Button.PerformClick()
            Return Text
        End Function

        ''' <summary>The Core service stand-in's part master, read as the station signs in.</summary>
        Private Shared Function CoreParts(Rig As StationRig) As List(Of Part)
            ' Signs in directly on the host's service with the rig's key, Base64 of its UTF-8
            ' bytes, and reads the part master without going through the station.
            Dim Token As String = Rig.Core.Service.AuthenticateStation(Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(StationRig.STATION_KEY))).AuthToken
            Return Rig.Core.Service.PartMaster_GetAll(Token).PartList
        End Function

        Private Shared Function Listed(Options As FrmOptions) As String()
            ' Each list item as the station shows it; the assertions show part number, a tab, then
            ' the description.
            Return Options.lstParts.Items.Cast(Of Object)().Select(Function(Item) Item.ToString()).ToArray()
        End Function

        ''' <summary>Options, Parts, Add...: answers Yes to the notice, types the part into FrmNewPart and presses its OK.</summary>
        Private Shared Sub AddPart(Rig As StationRig, PartNumber As String, Description As String, Optional Seen As Action(Of FrmOptions) = Nothing)
            ' Inside FrmOptions, the part list is shown and Seen may capture it. Answers for the
            ' notice (Yes) and then FrmNewPart are queued before btnAddPart is clicked; FrmNewPart
            ' gets the number and description typed and its OK pressed.
            OpenOptions(Rig, PASSWORD, DialogResult.OK,
                Sub(Dialog)
                    Dim Options As FrmOptions = CType(Dialog, FrmOptions)
                    Options.btnPartList.PerformClick()
                    Seen?.Invoke(Options)
                    StationRig.AnswerTop(DialogResult.Yes,
                        Sub(Notice)
                            StationRig.AnswerTop(DialogResult.OK,
                                Sub(Form)
                                    Dim NewPart As FrmNewPart = CType(Form, FrmNewPart)
                                    NewPart.txtPartNumber.Text = PartNumber
                                    NewPart.txtDescription.Text = Description
                                    NewPart.btnOK.PerformClick()
                                End Sub)
                        End Sub)
                    Options.btnAddPart.PerformClick()
                End Sub)
        End Sub

        ''' <summary>Waits until the restarted reader is reading for the new part.</summary>
        Private Shared Sub WaitReadingForNewPart(Rig As StationRig)
            ' Waits up to 30 s until the state is NewPart, the reader label is green and the
            ' form's isReading field is True; a failure reports the state reached. The extra 500
            ' ms pump lets the form settle before a tag is sent.
            Assert.True(StationRig.WaitFor(Function() Rig.State() = FrmMain.SysState.NewPart AndAlso StationRig.IsGreen(Rig.Form.lblReaderStatus) AndAlso Rig.Field(Of Boolean)("isReading"), 30000), Rig.State().ToString())
            StationRig.Pump(500)
        End Sub

        Private Shared Function ActivityCount(Text As String) As Integer
            ' Today's Activity log under Logs in the application folder. Lines ending with Text
            ' are counted, and 0 is returned when the file does not exist yet.
            Dim Log As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Logs", String.Format("Activity {0:yyyy-MM-dd}.log", DateTime.Now))
            Return If(File.Exists(Log), File.ReadAllLines(Log).Count(Function(Line) Line.EndsWith(Text)), 0)
        End Function

        ''' <summary>Every setting, to put back (and write) when a test that changes them ends.</summary>
        Private Shared Function Settings() As Dictionary(Of Reflection.PropertyInfo, Object)
            ' Snapshots only properties declared on ApplicationConfiguration itself, keyed by
            ' PropertyInfo, with their current values from App.Configuration.
            Return GetType(ApplicationConfiguration).GetProperties().Where(Function(P) P.DeclaringType Is GetType(ApplicationConfiguration)).ToDictionary(Function(P) P, Function(P) P.GetValue(App.Configuration))
        End Function

        ''' <summary>
        ''' Puts back every saved value, then calls Write so the configuration file on disk matches
        ''' what the test started with.
        ''' </summary>
        Private Shared Sub Restore(Saved As Dictionary(Of Reflection.PropertyInfo, Object))
            For Each Setting As KeyValuePair(Of Reflection.PropertyInfo, Object) In Saved
                Setting.Key.SetValue(App.Configuration, Setting.Value)
            Next
            App.Configuration.Write()
        End Sub

        Private Shared Function SavedValue(Key As String) As String
            ' Reads the configuration file from disk, not App.Configuration, so an assertion
            ' proves the value was written. Single throws if the key has no add element or has
            ' several.
            Dim Config As XDocument = XDocument.Load(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile)
            Return Config.Root.Element("ApplicationConfiguration").Elements("add").Single(Function(E) E.@key = Key).@value
        End Function

        <Fact>
        Public Sub Options_WrongPasswordOpensNothing_RightOneShowsTheSettingsAndOKSavesAndRestartsTheReader()
            Dim Saved As Dictionary(Of Reflection.PropertyInfo, Object) = Settings()
            ' The power shown by the dialog is compared with this value, since the test then
            ' changes it to 25.
            Dim SavedPower As Double = App.Configuration.Ant1TxPower_dBm
            Try
                Using Rig As New StationRig()
                    Rig.WaitReady()
                    ' The reader control in use before Options; a restart must replace it with a
                    ' different instance.
                    Dim Reader As LLRPControl = Rig.Field(Of LLRPControl)("mRFIDCtrl")
                    Dim Shown As Form = Nothing
                    Dim Message As String = Nothing
                    ' A wrong password shows a message instead of FrmOptions, and the reader
                    ' control is left in place.
                    OpenOptions(Rig, "not the password", DialogResult.OK,
                        Sub(Dialog)
                            Shown = Dialog
                            Message = StationRig.DialogText(Dialog)
                        End Sub)
                    Assert.IsNotType(Of FrmOptions)(Shown)
                    Assert.Contains("You entered an incorrect password.", Message)
                    Assert.Same(Reader, Rig.Field(Of LLRPControl)("mRFIDCtrl"))

                    Dim Settings As String = Nothing
                    OpenOptions(Rig, PASSWORD, DialogResult.OK,
                        Sub(Dialog)
                            Dim Options As FrmOptions = CType(Dialog, FrmOptions)
                            ' Joins the values the dialog shows so that one assertion can compare
                            ' them with the configuration.
                            Settings = String.Join("|", Options.txtCoreEndpointName.Text, Options.txtReaderIP.Text, Options.txtAnt1RFIDPower.Text, Options.txtAnt1RxSensitivity.Text, Options.txtUserId1.Text, Options.cbEnableAnt1.Checked)
                            Options.txtAnt1RFIDPower.Text = "25"
                            ' FrmOptions has no box for the station name; the setting changes while the dialog is up.
                            App.Configuration.StationName = "Station Z"
                            Options.btnOK.PerformClick()
                        End Sub)
                    ' The dialog was filled from the configuration; antenna 1's power is compared
                    ' with the value saved before the change.
                    Assert.Equal(String.Join("|", App.Configuration.CoreEndPointName, App.Configuration.Impinj_Reader_Address, SavedPower, App.Configuration.Ant1RxSens_dBm, App.Configuration.Ant1UserId, App.Configuration.Ant1Enabled), Settings)
                    Assert.Equal(25.0, App.Configuration.Ant1TxPower_dBm)
                    ' OK also wrote the new power to the configuration file.
                    Assert.Equal("25", SavedValue("Ant1TxPower_dBm"))
                    ' The label takes the station name set while the dialog was open, once OK is
                    ' pressed.
                    Assert.Equal("Station Z", Rig.Form.lblStationName.Text)
                    ' Within 30 s a new reader control replaces the old one, its status label is
                    ' green and antenna 1 reports the new power of 25.
                    Assert.True(StationRig.WaitFor(
                        Function()
                            Dim NewReader As LLRPControl = Rig.Field(Of LLRPControl)("mRFIDCtrl")
                            Return NewReader IsNot Nothing AndAlso NewReader IsNot Reader AndAlso StationRig.IsGreen(Rig.Form.lblReaderStatus) AndAlso NewReader.GetAntennaTxPower(1) = 25
                        End Function, 30000), Rig.Form.lblReaderStatus.Text)
                End Using
            Finally
                ' Settings are restored in Finally, even when the test fails, so the next tests
                ' start from the saved configuration.
                Restore(Saved)
            End Try
        End Sub

        <Fact>
        Public Sub Options_AnInvalidValueShowsItsMessageAndKeepsTheDialogOpen()
            ' Only the dialog is checked here, so the rig starts without the service and devices;
            ' the pump lets the form come up first.
            Using Rig As New StationRig(StartCore:=False, StartDevices:=False)
                Dim Saved As String = String.Join("|", App.Configuration.Ant1TxPower_dBm, App.Configuration.CoreEndPointName, App.Configuration.Impinj_Reader_Address)
                StationRig.Pump(1000)
                Dim Messages As New List(Of String)
                Dim StillOpen As New List(Of Boolean)
                OpenOptions(Rig, PASSWORD, DialogResult.Cancel,
                    Sub(Dialog)
                        Dim Options As FrmOptions = CType(Dialog, FrmOptions)
                        ' One box at a time gets a wrong value, OK is clicked, the message is
                        ' captured and the dialog is checked for still being open. The good value
                        ' is then put back so only one box is wrong per click.
                        For Each Wrong As KeyValuePair(Of TextBox, String) In {
                                New KeyValuePair(Of TextBox, String)(Options.txtAnt1RFIDPower, "40"),
                                New KeyValuePair(Of TextBox, String)(Options.txtCoreEndpointName, " "),
                                New KeyValuePair(Of TextBox, String)(Options.txtReaderIP, "reader.local")}
                            Dim Good As String = Wrong.Key.Text
                            Wrong.Key.Text = Wrong.Value
                            Messages.Add(ClickForMessage(Options.btnOK))
                            StillOpen.Add(Options.Visible AndAlso Options.DialogResult = DialogResult.None)
                            Wrong.Key.Text = Good
                        Next
                    End Sub)
                ' Each wrong value has its own message. For example, "40" lies outside the +10.0
                ' to +32.0 dBm range that antenna 1 accepts.
                Assert.Equal({"RFID Antenna 1's power level must be between +10.0 and +32.0 dBm", "Host Endpoint cannot be empty.", "Reader IP address must be entered. E.g. 127.0.0.1"}, Messages)
                Assert.Equal({True, True, True}, StillOpen)
                ' None of the refused values reached the configuration.
                Assert.Equal(Saved, String.Join("|", App.Configuration.Ant1TxPower_dBm, App.Configuration.CoreEndPointName, App.Configuration.Impinj_Reader_Address))
            End Using
        End Sub

        <Fact>
        Public Sub Password_ChangeStoresTheNewHashAndTheNextOptionsAsksForIt()
            ' The new password hash is written to the configuration, so everything is restored in
            ' Finally.
            Dim Saved As Dictionary(Of Reflection.PropertyInfo, Object) = Settings()
            Try
                Using Rig As New StationRig(StartCore:=False, StartDevices:=False)
                    StationRig.Pump(1000)
                    Dim Left As String = Nothing
                    OpenOptions(Rig, PASSWORD, DialogResult.Cancel,
                        Sub(Dialog)
                            Dim Options As FrmOptions = CType(Dialog, FrmOptions)
                            ' The security panel is opened first, then the current password and
                            ' the new one are typed twice.
                            Options.btnSecurity.PerformClick()
                            Options.txtCurrentPassword.Text = PASSWORD
                            Options.txtNewPassword1.Text = "n3w pass"
                            Options.txtNewPassword2.Text = "n3w pass"
                            Options.btnSetNewPassword.PerformClick()
                            ' All three boxes are read after the change; a successful change
                            ' empties them.
                            Left = Options.txtCurrentPassword.Text & Options.txtNewPassword1.Text & Options.txtNewPassword2.Text
                        End Sub)
                    ' The stored code is the SHA-256 result of EncryptStringSHA256 for the new
                    ' password, both in memory and in the file.
                    Dim NewCode As String = RenleTro.Utility.Security.EncryptStringSHA256("n3w pass")
                    Assert.Equal(NewCode, App.Configuration.InstalledResourceCode)
                    Assert.Equal(NewCode, SavedValue("InstalledResourceCode"))
                    Assert.Equal("", Left)

                    Dim Shown As Form = Nothing
                    ' From now on the new password opens FrmOptions and the old one gets the
                    ' incorrect-password message.
                    OpenOptions(Rig, "n3w pass", DialogResult.Cancel, Sub(Dialog) Shown = Dialog)
                    Assert.IsType(Of FrmOptions)(Shown)
                    Dim Message As String = Nothing
                    OpenOptions(Rig, PASSWORD, DialogResult.OK, Sub(Dialog) Message = StationRig.DialogText(Dialog))
                    Assert.Contains("You entered an incorrect password.", Message)
                End Using
            Finally
                Restore(Saved)
            End Try
        End Sub

        <Fact>
        Public Sub Password_AMismatchOrAWrongCurrentPasswordShowsItsMessageAndChangesNothing()
            ' Nothing is restored here because the test expects the code to stay unchanged.
            Dim SavedCode As String = App.Configuration.InstalledResourceCode
            Using Rig As New StationRig(StartCore:=False, StartDevices:=False)
                StationRig.Pump(1000)
                Dim Messages As New List(Of String)
                OpenOptions(Rig, PASSWORD, DialogResult.Cancel,
                    Sub(Dialog)
                        Dim Options As FrmOptions = CType(Dialog, FrmOptions)
                        Options.btnSecurity.PerformClick()
                        ' First the right current password with two different new ones, then a
                        ' wrong current password with matching new ones; each case gets its own
                        ' message.
                        For Each Typed As String() In {({PASSWORD, "one", "other"}), ({"wrong", "new", "new"})}
                            Options.txtCurrentPassword.Text = Typed(0)
                            Options.txtNewPassword1.Text = Typed(1)
                            Options.txtNewPassword2.Text = Typed(2)
                            Messages.Add(ClickForMessage(Options.btnSetNewPassword))
                        Next
                    End Sub)
                Assert.Equal({"Password mismatch!" & ChrW(13) & "Please try again.", "Invalid security. You must enter the current password to change the password."}, Messages)
                Assert.Equal(SavedCode, App.Configuration.InstalledResourceCode)
            End Using
        End Sub

        <Fact>
        Public Sub Parts_AddPartTakesTheItemReferenceOfTheNextTag_AKnownItemReferenceAddsNothing()
            Dim Saved As Dictionary(Of Reflection.PropertyInfo, Object) = Settings()
            Try
                Using Rig As New StationRig()
                    Rig.WaitReady()
                    Dim Shown As String() = Nothing
                    ' The list shown in FrmOptions holds the service's parts in the same order.
                    AddPart(Rig, "PN-2001", "Hinge", Sub(Options) Shown = Listed(Options))
                    Assert.Equal(CoreParts(Rig).Select(Function(P) P.PartNumber & vbTab & P.Description).ToArray(), Shown)
                    ' PartToAdd holds the pending part until a tag arrives.
                    Assert.Equal("PN-2001", Rig.Form.PartToAdd.PartNumber)
                    WaitReadingForNewPart(Rig)
                    ' The tag built from 100004 becomes that part's item reference: the key in
                    ' MasterPartDictionary and on the service. PartToAdd is then cleared.
                    Rig.SendTag(StationRig.Tag(100004, 1))
                    Assert.Equal("PN-2001", Rig.Form.MasterPartDictionary("100004").PartNumber)
                    Dim Added As Part = CoreParts(Rig).Single(Function(P) P.ItemReference = "100004")
                    Assert.Equal({"PN-2001", "Hinge"}, {Added.PartNumber, Added.Description})
                    Assert.Null(Rig.Form.PartToAdd)

                    AddPart(Rig, "PN-2002", "Latch")
                    WaitReadingForNewPart(Rig)
                    ' An item reference already in the master (PN-1001) adds nothing. The message
                    ' names PN-1001 in red, the dictionary keeps 4 entries (the three default
                    ' parts plus PN-2001), and PartToAdd is cleared.
                    Rig.SendTag(StationRig.Tag(100001, 2))
                    Assert.Contains("PN-1001", Rig.Form.lblMessage.Text)
                    Assert.Equal(Color.Red, Rig.Form.lblMessage.ForeColor)
                    Assert.Equal(4, Rig.Form.MasterPartDictionary.Count)
                    Assert.DoesNotContain(CoreParts(Rig), Function(P) P.PartNumber = "PN-2002")
                    Assert.Null(Rig.Form.PartToAdd)
                End Using
            Finally
                Restore(Saved)
            End Try
        End Sub

        <Fact>
        Public Sub Parts_EditSavesTheDescriptionAndRemoveTakesThePartOut()
            ' XPN-1003 ends with another part's number and comes before it in the part master.
            Dim Data As String = StationRig.DefaultData().Replace("<Part PartNumber=""PN-1003""", "<Part PartNumber=""XPN-1003"" ItemReference=""100009"" Description=""Spare cover"" /><Part PartNumber=""PN-1003""")
            Using Rig As New StationRig(Data)
                Rig.WaitReady()
                Dim Left As String() = Nothing
                Dim AfterSpare As String() = Nothing
                OpenOptions(Rig, PASSWORD, DialogResult.Cancel,
                    Sub(Dialog)
                        Dim Options As FrmOptions = CType(Dialog, FrmOptions)
                        Options.btnPartList.PerformClick()
                        ' Items are picked by StartsWith, which tells PN-1003 apart from XPN-1003;
                        ' matching by the end of the number would not.
                        Options.lstParts.SelectedIndex = Array.FindIndex(Listed(Options), Function(Item) Item.StartsWith("PN-1002"))
                        StationRig.AnswerTop(DialogResult.OK,
                            Sub(Form)
                                Dim EditPart As FrmNewPart = CType(Form, FrmNewPart)
                                EditPart.txtDescription.Text = "Side panel, left"
                                EditPart.btnOK.PerformClick()
                            End Sub)
                        Options.btnEditPart.PerformClick()
                        Options.lstParts.SelectedIndex = Array.FindIndex(Listed(Options), Function(Item) Item.StartsWith("XPN-1003"))
                        ' Yes is queued for the removal confirmation before the click.
                        StationRig.AnswerTop(DialogResult.Yes)
                        Options.btnRemovePart.PerformClick()
                        AfterSpare = Listed(Options)
                        Options.lstParts.SelectedIndex = Array.FindIndex(Listed(Options), Function(Item) Item.StartsWith("PN-1003"))
                        StationRig.AnswerTop(DialogResult.Yes)
                        Options.btnRemovePart.PerformClick()
                        Left = Listed(Options)
                    End Sub)
                ' After XPN-1003 is removed, PN-1003 is still listed; removing it next leaves the
                ' other two parts, PN-1002 with its edited description.
                Assert.Equal({"PN-1001" & vbTab & "Pallet frame", "PN-1002" & vbTab & "Side panel, left", "PN-1003" & vbTab & "Top cover"}, AfterSpare)
                Assert.Equal({"PN-1001" & vbTab & "Pallet frame", "PN-1002" & vbTab & "Side panel, left"}, Left)
                Assert.Equal("Side panel, left", CoreParts(Rig).Single(Function(P) P.PartNumber = "PN-1002").Description)
                Assert.DoesNotContain(CoreParts(Rig), Function(P) P.PartNumber = "PN-1003")
                ' The removal reaches both the service's part master and the form's dictionary.
                Assert.False(Rig.Form.MasterPartDictionary.ContainsKey("100003"))
            End Using
        End Sub

        <Fact>
        Public Sub Barcode_FillsTheOrderBoxAndLooksItUp_ASecondScanWithinTheDebounceIsDropped()
            Using Rig As New StationRig()
                Rig.WaitReady()
                Assert.True(StationRig.WaitFor(Function() Rig.Form.lblBarcodeStatus.Text = "Scanner: Connected"))
                ' Two scans sent back to back: the first is looked up as an order and the second
                ' is dropped. Even after 1 s the box still holds SO-5001.
                Rig.Scanner.Send("barcode SO-5001")
                Rig.Scanner.Send("barcode SO-5002")
                Assert.True(StationRig.WaitFor(Function() Rig.State() = FrmMain.SysState.SalesOrder))
                Assert.Equal("SO-5001", Rig.Form.lblSalesOrder.Text)
                StationRig.Pump(1000)
                Assert.Equal("SO-5001", Rig.Form.txtBarcode.Text)

                ' After that pause a new scan is accepted again.
                Rig.Scanner.Send("barcode SO-5009")
                Assert.True(StationRig.WaitFor(Function() Rig.Form.txtBarcode.Text = "SO-5009"))
            End Using
        End Sub

        <Fact>
        Public Sub Barcode_WhileTheTextInputDialogIsUpGoesIntoIt_AndAfterACancelToTheOrderBoxAgain()
            ' A temporary folder with an export named for today's date, which flat-file reading
            ' picks up once the settings point to it.
            Dim Folder As String = Path.Combine(Path.GetTempPath(), "FlatFile." & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(Folder)
            File.WriteAllLines(Path.Combine(Folder, "Export " & DateTime.Now.ToString("yyyy-MM-dd") & ".csv"), {"SO: FF-7", "PN-1001, 2"})
            Dim Saved As Dictionary(Of Reflection.PropertyInfo, Object) = Settings()
            App.Configuration.EnableFlatFileReading = True
            App.Configuration.FlatFileFilepath = Folder
            Try
                Using Rig As New StationRig()
                    Rig.WaitReady()
                    Assert.True(StationRig.WaitFor(Function() Rig.Form.lblBarcodeStatus.Text = "Scanner: Connected"))
                    Dim Typed As String = Nothing
                    Dim Pressed As DialogResult
                    ' While FrmTextInput is open, the scan goes into its order box and presses OK;
                    ' the main form's barcode box does not get it. The state becomes FlatFile with
                    ' order FF-7.
                    StationRig.Answer(DialogResult.OK,
                        Sub(Dialog)
                            Dim Input As FrmTextInput = CType(Dialog, FrmTextInput)
                            Rig.Scanner.Send("barcode FF-7")
                            StationRig.WaitFor(Function() Input.DialogResult = DialogResult.OK, 5000)
                            Typed = Input.txtSalesOrder.Text
                            Pressed = Input.DialogResult
                        End Sub)
                    Rig.ClickFlatFile()
                    Assert.Equal({"FF-7", "OK"}, {Typed, Pressed.ToString()})
                    Assert.NotEqual("FF-7", Rig.Form.txtBarcode.Text)
                    Assert.Equal(FrmMain.SysState.FlatFile, Rig.State())
                    Assert.Equal("FF-7", Rig.Form.lblSalesOrder.Text)

                    ' After a pause, the dialog is cancelled; the next scan goes to the main
                    ' form's barcode box again.
                    StationRig.Pump(1000)
                    StationRig.Answer(DialogResult.Cancel)
                    Rig.ClickFlatFile()
                    Rig.Scanner.Send("barcode SO-5001")
                    Assert.True(StationRig.WaitFor(Function() Rig.Form.txtBarcode.Text = "SO-5001"), Rig.Form.txtBarcode.Text)
                End Using
            Finally
                Restore(Saved)
                ' The folder is deleted after the settings that point to it are restored.
                Directory.Delete(Folder, True)
            End Try
        End Sub

        <Fact>
        Public Sub Repeater_WritesEachAcceptedBarcodeWithCRLF_WithoutTheCoreNoLookupRuns()
            ' A temporary file is used as the repeater's port name, so what the repeater writes
            ' can be read back from it.
            Dim Port As String = Path.Combine(Path.GetTempPath(), "Repeater." & Guid.NewGuid().ToString("N") & ".txt")
            Dim Saved As Dictionary(Of Reflection.PropertyInfo, Object) = Settings()
            App.Configuration.BarcodeRepeaterEnabled = True
            App.Configuration.BarcodeRepeaterComPort = Port
            Try
                ' Without the service, the lookup count in the Activity log must not grow, while
                ' each accepted code is still repeated.
                Using Rig As New StationRig(StartCore:=False)
                    Assert.True(StationRig.WaitFor(Function() Rig.Form.lblBarcodeStatus.Text = "Scanner: Connected"))
                    Dim Lookups As Integer = ActivityCount("Lookup Sales Order Clicked")
                    Rig.Scanner.Send("barcode A-1")
                    ' A-2 comes right after A-1 and is dropped; after the pause A-3 is accepted.
                    Rig.Scanner.Send("barcode A-2")
                    Assert.True(StationRig.WaitFor(Function() Rig.Form.txtBarcode.Text = "A-1"))
                    StationRig.Pump(1000)
                    Rig.Scanner.Send("barcode A-3")
                    Assert.True(StationRig.WaitFor(Function() Rig.Form.txtBarcode.Text = "A-3"))
                    Assert.Equal(Lookups, ActivityCount("Lookup Sales Order Clicked"))
                End Using
                ' Read after the rig is disposed: only the accepted codes A-1 and A-3, each
                ' followed by CR LF.
                Assert.Equal("A-1" & vbCrLf & "A-3" & vbCrLf, File.ReadAllText(Port))
            Finally
                Restore(Saved)
                File.Delete(Port)
            End Try
        End Sub

    End Class

End Namespace
