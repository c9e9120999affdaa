Imports RenleTro
Imports RenleTro.Logger
Imports RenleTro.Utility
Imports RenleTro.Zebra
Imports RenleTro.Windows.Forms
Imports RenleTro.Brivevik.Core

''' <summary>
''' The options dialog loads App.Configuration into the controls, validates them, and writes them
''' back on OK. The parts list edits mFrmMain.MasterPartDictionary directly.
''' </summary>
Public Class FrmOptions
    Private ReadOnly mRFIDControl As LLRPControl = Nothing

    ''' <summary>
    ''' If TRUE, Options can be viewed, but not changed.
    ''' If false, options can be viewed and changed.
    ''' </summary>
    Private ReadOnly mViewOnly As Boolean = False
    ''' <summary>
    ''' An on-screen keyboard button.
    ''' </summary>
    Private ReadOnly mOnScreenKeyboard As New OnScreenKeyboardButton

    ''' <summary>
    ''' Keeps track of the currently-selected tab.
    ''' </summary>
    Private mCurrentTab As TabPage = Nothing

    ''' <summary>
    ''' Reference to the main form.
    ''' </summary>
    Private mFrmMain As FrmMain
    ''' <summary>
    ''' Validates textbox entries on this form.
    ''' </summary>
    Private mValidator As FormValidator

    Sub New(ByVal ViewOnly As Boolean, ByRef RFIDCtrl As LLRPControl, MainForm As FrmMain)
        InitializeComponent()
        '' Assign the reference to the main form.
        mFrmMain = MainForm

        Me.mViewOnly = ViewOnly
        Me.mRFIDControl = RFIDCtrl
    End Sub

    ''' <summary>
    ''' Steps run in a set order: pages are enabled or disabled, General is shown, then the
    ''' validator is created. The validator must exist before LoadSettings, which registers controls
    ''' with it.
    ''' </summary>
    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)

        '' Use the current version of the software as the label.
        Me.lblVersion.Text = "Software version: " & My.Application.Info.Version.ToString

        '' Enable/disable tabs based on mode (View only or edit)
        For Each tpEnabled As Control In Me.tbcPanels.TabPages
            ' Disabling the pages blocks editing in view-only mode. The menu buttons sit outside
            ' tbcPanels, so navigation still works.
            tpEnabled.Enabled = Not Me.mViewOnly
        Next

        '' Reset the focused tab to NULL
        Me.mCurrentTab = Nothing

        '' Highlight the "GENERAL" menu button.
        HighlightMenuButton(Me.btnGeneral)

        '' Select the "GENERAL" tab.
        SelectTabForButton(Me.btnGeneral)


        '' Instantiate (create) a new Form validator.
        Me.mValidator = New FormValidator()
        '' Add an EventHandler that will advise which control needs to be corrected.
        AddHandler mValidator.MovingFocusToControl, AddressOf MValidator_MovingFocusToControl

        '' Load the settings
        LoadSettings()

        ' The Parts page is reachable only through its menu button, so hiding the button hides
        ' part management while the core is not connected.
        If mFrmMain.mCoreConnected = False Then
            btnPartList.Visible = False
        End If
    End Sub

    Private Sub LoadSettings()
        '' Add all controls to "FormValidator" so that it may
        '' Ensure the data entered is correct.

        Me.mValidator.AddNotBlank(Me.txtCoreEndpointName, App.Configuration.CoreEndPointName)

        '' actual font sizes aren't saved, only "small", "medium", "large"
        Me.cbFontSize.SelectedItem = App.Configuration.View_Font_Size
        ' Setting Checked raises CheckedChanged when the stored value differs from the current
        ' state. Loading True therefore swaps the file logger immediately.
        Me.cbEnableVerboseLogging.Checked = App.Configuration.VerboseLoggingEnabled
        Me.txtFileLocation.Text = App.Configuration.FlatFileFilepath

        ' Index 0 is "No" and index 1 is "Yes", in the order of cmbEnableFile.Items; SaveSettings
        ' relies on the same order.
        If App.Configuration.EnableFlatFileReading = True Then
            Me.cmbEnableFile.SelectedIndex = 1
        Else
            Me.cmbEnableFile.SelectedIndex = 0
        End If

        '' Add Reader Parameters to form validation
        '' RFID Power settings
        Me.mValidator.AddDouble(Me.txtAnt1RFIDPower, App.Configuration.Ant1TxPower_dBm, 10, 32, 5, False, False)
        Me.mValidator.AddDouble(Me.txtAnt2RFIDPower, App.Configuration.Ant2TxPower_dBm, 10, 32, 5, False, False)
        Me.mValidator.AddDouble(Me.txtAnt3RFIDPower, App.Configuration.Ant3TxPower_dBm, 10, 32, 5, False, False)
        Me.mValidator.AddDouble(Me.txtAnt4RFIDPower, App.Configuration.Ant4TxPower_dBm, 10, 32, 5, False, False)

        '' RFID Receiver Sensitivity
        Me.mValidator.AddDouble(Me.txtAnt1RxSensitivity, App.Configuration.Ant1RxSens_dBm, -80, -30, 5, False, False)
        Me.mValidator.AddDouble(Me.txtAnt2RxSensitivity, App.Configuration.Ant2RxSens_dBm, -80, -30, 5, False, False)
        Me.mValidator.AddDouble(Me.txtAnt3RxSensitivity, App.Configuration.Ant3RxSens_dBm, -80, -30, 5, False, False)
        Me.mValidator.AddDouble(Me.txtAnt4RxSensitivity, App.Configuration.Ant4RxSens_dBm, -80, -30, 5, False, False)

        '' RFID User ID labels
        Me.mValidator.AddNotBlank(Me.txtUserId1, App.Configuration.Ant1UserId)
        Me.mValidator.AddNotBlank(Me.txtUserId2, App.Configuration.Ant2UserId)
        Me.mValidator.AddNotBlank(Me.txtUserId3, App.Configuration.Ant3UserId)
        Me.mValidator.AddNotBlank(Me.txtUserId4, App.Configuration.Ant4UserId)

        ' The REST address is not registered with the validator, so it is saved exactly as typed.
        Me.txtRESTIP.Text = App.Configuration.REST_Server_URL

        '' Enable/disable the antennas
        Me.cbEnableAnt1.Checked = App.Configuration.Ant1Enabled
        Me.cbEnableAnt2.Checked = App.Configuration.Ant2Enabled
        Me.cbEnableAnt3.Checked = App.Configuration.Ant3Enabled
        Me.cbEnableAnt4.Checked = App.Configuration.Ant4Enabled


        Me.mValidator.AddCustomRegEx(Me.txtReaderIP, App.Configuration.Impinj_Reader_Address, "\b(?:\d{1,3}\.){3}\d{1,3}\b", False)

        '' Fill the part list
        LoadPartList()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        '' Save the settings
        If ValidateForm() = False Then Exit Sub
        SaveSettings()
        ' Setting DialogResult closes the modal form; this is reached only after validation and
        ' saving.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub MenuButton_Click(sender As Object, e As EventArgs) Handles btnRFIDReader.Click, btnSecurity.Click, btnPartList.Click, btnGeneral.Click
        ' TryCast can return Nothing, and HighlightMenuButton accepts Nothing.
        HighlightMenuButton(TryCast(sender, Button))
    End Sub

    ''' <summary>
    ''' Reset the password
    ''' </summary>
    Private Sub btnSetNewPassword_Click(sender As Object, e As EventArgs) Handles btnSetNewPassword.Click
        ' Only the SHA-256 hash is stored, so the typed current password is hashed and compared
        ' with the stored hash.
        If RenleTro.Utility.Security.EncryptStringSHA256(txtCurrentPassword.Text) = App.Configuration.InstalledResourceCode Then
            If txtNewPassword1.Text = txtNewPassword2.Text Then
                ' change the password
                App.Configuration.InstalledResourceCode = RenleTro.Utility.Security.EncryptStringSHA256(txtNewPassword1.Text)
                ' This is written at once, so the change persists even if the dialog is then
                ' cancelled.
                App.Configuration.Write()

                '' Delete the passwords.
                txtCurrentPassword.Text = Nothing
                txtNewPassword1.Text = Nothing
                txtNewPassword2.Text = Nothing
            Else
                RenleTro.Windows.Forms.BigMessageBox.Show("Password mismatch!" & ChrW(13) & "Please try again.", "Security", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If
        Else
            RenleTro.Windows.Forms.BigMessageBox.Show("Invalid security. You must enter the current password to change the password.", "Security", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    ''' <summary>
    ''' Only a control placed directly on a TabPage brings its page forward. For a control inside a
    ''' GroupBox the cast yields Nothing and ShowTab does nothing.
    ''' </summary>
    Public Sub MValidator_MovingFocusToControl(ByVal Ctrl As Control)
        '' Find the TabPage containing the control that is being repaired.
        Dim TabParent As TabPage = TryCast(Ctrl.Parent, TabPage)

        '' Select this (parent) TabPage.
        ShowTab(TabParent, Nothing)
    End Sub

    Private Sub SelectTabForButton(btnMenu As Button)
        Dim tpSelected As TabPage
        Dim ctCtrl As Control 'Control

        If btnMenu IsNot Nothing Then
            '' Use recursion to find the TabPage named the same as the button.
            ctCtrl = FindControl(Me.tbcPanels, "tab" & btnMenu.Name.Substring(3))
            tpSelected = TryCast(ctCtrl, TabPage)
            '' Update the appearance of the TabPage
            ShowTab(tpSelected, btnMenu)
        End If
    End Sub


    ''' <summary>
    ''' Switch to the selected tab.
    ''' </summary>
    ''' <param name="tpPage">The tab to select.</param>
    ''' <param name="btnMenu">The menu button that belongs to the tab; looked up, if Nothing.</param>
    Private Sub ShowTab(tpPage As TabPage, btnMenu As Button)
        '' If this is the currently-selected tab, go bye-bye.
        If tpPage Is Nothing OrElse tpPage.Equals(Me.mCurrentTab) Then Exit Sub
        Me.tbcPanels.SelectedTab = tpPage
        Me.mCurrentTab = tpPage

        If btnMenu Is Nothing Then
            btnMenu = FindMenuButton(Me.tlpMenu, GetButtonName(tpPage))
        End If

        If btnMenu IsNot Nothing Then
            ' The Parts page is titled by the button text alone; every other page gets " Options"
            ' appended.
            If btnMenu.Text = "Parts" Then
                Me.lblOptionName.Text = btnMenu.Text
            Else
                Me.lblOptionName.Text = btnMenu.Text & " Options"
            End If

        Else
            Me.lblOptionName.Text = "Options"
        End If

    End Sub


    ''' <summary>
    ''' The logger swap takes effect on every toggle, and Cancel does not undo it.
    ''' </summary>
    Private Sub cbEnableVerboseLogging_CheckedChanged(sender As Object, e As EventArgs) Handles cbEnableVerboseLogging.CheckedChanged
        If cbEnableVerboseLogging.Checked Then
            cbEnableVerboseLogging.ImageIndex = 0
            RenleTro.Logger.AppLogger.Add(New FileLogger(LogLevel.Verbose))
            RenleTro.Logger.AppLogger.Remove(New FileLogger(LogLevel.Normal))
        Else
            cbEnableVerboseLogging.ImageIndex = 1
            RenleTro.Logger.AppLogger.Add(New FileLogger(LogLevel.Normal))
            RenleTro.Logger.AppLogger.Remove(New FileLogger(LogLevel.Verbose))
        End If
    End Sub


    ''' <summary>
    '''  Validate form entries
    '''  Instead of preventing user from typing bad data, show an error if bad data exists.
    ''' </summary>
    ''' <returns>TRUE, if OK. FALSE if a field failed to pass verification.</returns>
    Private Function ValidateForm() As Boolean
        ' A failed check below selects its page directly, so the menu's next ShowTab must not take
        ' the page shown before as the current one.
        Me.mCurrentTab = Nothing
        '' "GENERAL" tab
        If Not Me.mValidator.IsControlValid(Me.txtCoreEndpointName) Then
            ' Checks run in a fixed order and only the first failing field is reported. The REST
            ' address and flat-file path are not checked.
            RenleTro.Windows.Forms.BigMessageBox.Show("Host Endpoint cannot be empty.", "Options", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            ' TabPages is looked up by page Name here. This path does not update the menu
            ' highlight.
            Me.tbcPanels.SelectedTab = Me.tbcPanels.TabPages("tabGeneral")
            Me.txtCoreEndpointName.Select()
            Return False
            '' RFID Setup
        ElseIf Not Me.mValidator.IsControlValid(Me.txtAnt1RFIDPower) Then
            RenleTro.Windows.Forms.BigMessageBox.Show("RFID Antenna 1's power level must be between +10.0 and +32.0 dBm", "Options", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.tbcPanels.SelectedTab = Me.tbcPanels.TabPages("tabRFIDReader")
            Me.txtAnt1RFIDPower.Select()
            Return False
        ElseIf Not Me.mValidator.IsControlValid(Me.txtAnt2RFIDPower) Then
            RenleTro.Windows.Forms.BigMessageBox.Show("RFID Antenna 2's power level must be between +10.0 and +32.0 dBm", "Options", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.tbcPanels.SelectedTab = Me.tbcPanels.TabPages("tabRFIDReader")
            Me.txtAnt2RFIDPower.Select()
            Return False
        ElseIf Not Me.mValidator.IsControlValid(Me.txtAnt3RFIDPower) Then
            RenleTro.Windows.Forms.BigMessageBox.Show("RFID Antenna 3's power level must be between +10.0 and +32.0 dBm", "Options", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.tbcPanels.SelectedTab = Me.tbcPanels.TabPages("tabRFIDReader")
            Me.txtAnt3RFIDPower.Select()
            Return False
        ElseIf Not Me.mValidator.IsControlValid(Me.txtAnt4RFIDPower) Then
            RenleTro.Windows.Forms.BigMessageBox.Show("RFID Antenna 4's power level must be between +10.0 and +32.0 dBm", "Options", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.tbcPanels.SelectedTab = Me.tbcPanels.TabPages("tabRFIDReader")
            Me.txtAnt4RFIDPower.Select()
            Return False
        ElseIf Not Me.mValidator.IsControlValid(Me.txtAnt1RxSensitivity) Then
            RenleTro.Windows.Forms.BigMessageBox.Show("Antenna 1's sensitivity level must be between -80 and -30 dBm.", "Options", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.tbcPanels.SelectedTab = Me.tbcPanels.TabPages("tabRFIDReader")
            Me.txtAnt1RxSensitivity.Select()
            Return False
        ElseIf Not Me.mValidator.IsControlValid(Me.txtAnt2RxSensitivity) Then
            RenleTro.Windows.Forms.BigMessageBox.Show("Antenna 2's sensitivity level must be between -80 and -30 dBm.", "Options", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.tbcPanels.SelectedTab = Me.tbcPanels.TabPages("tabRFIDReader")
            Me.txtAnt2RxSensitivity.Select()
            Return False
        ElseIf Not Me.mValidator.IsControlValid(Me.txtAnt3RxSensitivity) Then
            RenleTro.Windows.Forms.BigMessageBox.Show("Antenna 3's sensitivity level must be between -80 and -30 dBm.", "Options", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.tbcPanels.SelectedTab = Me.tbcPanels.TabPages("tabRFIDReader")
            Me.txtAnt3RxSensitivity.Select()
            Return False
        ElseIf Not Me.mValidator.IsControlValid(Me.txtAnt4RxSensitivity) Then
            RenleTro.Windows.Forms.BigMessageBox.Show("Antenna 4's sensitivity level must be between -80 and -30 dBm.", "Options", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.tbcPanels.SelectedTab = Me.tbcPanels.TabPages("tabRFIDReader")
            Me.txtAnt4RxSensitivity.Select()
            Return False
        ElseIf Not Me.mValidator.IsControlValid(Me.txtReaderIP) Then
            RenleTro.Windows.Forms.BigMessageBox.Show("Reader IP address must be entered. E.g. 127.0.0.1", "Options", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.tbcPanels.SelectedTab = Me.tbcPanels.TabPages("tabRFIDReader")
            Me.txtReaderIP.Select()
            Return False
        ElseIf Not Me.mValidator.IsControlValid(Me.txtUserId1) Then
            RenleTro.Windows.Forms.BigMessageBox.Show("User ID 'name' for antenna 1 must be entered or select a different button.", "Options", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.tbcPanels.SelectedTab = Me.tbcPanels.TabPages("tabRFIDReader")
            Me.txtUserId1.Select()
            Return False
        ElseIf Not Me.mValidator.IsControlValid(Me.txtUserId2) Then
            RenleTro.Windows.Forms.BigMessageBox.Show("User ID 'name' for antenna 2 must be entered or select a different button.", "Options", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.tbcPanels.SelectedTab = Me.tbcPanels.TabPages("tabRFIDReader")
            Me.txtUserId2.Select()
            Return False
        ElseIf Not Me.mValidator.IsControlValid(Me.txtUserId3) Then
            RenleTro.Windows.Forms.BigMessageBox.Show("User ID 'name' for antenna 3 must be entered or select a different button.", "Options", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.tbcPanels.SelectedTab = Me.tbcPanels.TabPages("tabRFIDReader")
            Me.txtUserId3.Select()
            Return False
        ElseIf Not Me.mValidator.IsControlValid(Me.txtUserId4) Then
            RenleTro.Windows.Forms.BigMessageBox.Show("User ID 'name' for antenna 4 must be entered or select a different button.", "Options", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.tbcPanels.SelectedTab = Me.tbcPanels.TabPages("tabRFIDReader")
            Me.txtUserId4.Select()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Save the settings
    ''' </summary>
    Private Sub SaveSettings()
        App.Configuration.CoreEndPointName = Me.txtCoreEndpointName.Text
        App.Configuration.VerboseLoggingEnabled = Me.cbEnableVerboseLogging.Checked

        '' Screen font size
        App.Configuration.View_Font_Size = CStr(Me.cbFontSize.SelectedItem)

        If Me.cmbEnableFile.SelectedIndex = 0 Then
            App.Configuration.EnableFlatFileReading = False
        Else
            App.Configuration.EnableFlatFileReading = True
        End If

        ' Only the file path is trimmed; the other text fields are saved untrimmed.
        App.Configuration.FlatFileFilepath = Me.txtFileLocation.Text.Trim

        ' ValidateForm must pass first, because converting text that is not numeric throws here.
        App.Configuration.Ant1TxPower_dBm = CType(Me.txtAnt1RFIDPower.Text, Double)
        App.Configuration.Ant2TxPower_dBm = CType(Me.txtAnt2RFIDPower.Text, Double)
        App.Configuration.Ant3TxPower_dBm = CType(Me.txtAnt3RFIDPower.Text, Double)
        App.Configuration.Ant4TxPower_dBm = CType(Me.txtAnt4RFIDPower.Text, Double)

        ' Sensitivity is stored as a whole number. CInt rounds half to even, so -55.5 becomes -56
        ' and -54.5 becomes -54.
        App.Configuration.Ant1RxSens_dBm = CInt(CType(Me.txtAnt1RxSensitivity.Text, Double))
        App.Configuration.Ant2RxSens_dBm = CInt(CType(Me.txtAnt2RxSensitivity.Text, Double))
        App.Configuration.Ant3RxSens_dBm = CInt(CType(Me.txtAnt3RxSensitivity.Text, Double))
        App.Configuration.Ant4RxSens_dBm = CInt(CType(Me.txtAnt4RxSensitivity.Text, Double))

        App.Configuration.Ant1UserId = Me.txtUserId1.Text
        App.Configuration.Ant2UserId = Me.txtUserId2.Text
        App.Configuration.Ant3UserId = Me.txtUserId3.Text
        App.Configuration.Ant4UserId = Me.txtUserId4.Text

        App.Configuration.Ant1Enabled = Me.cbEnableAnt1.Checked
        App.Configuration.Ant2Enabled = Me.cbEnableAnt2.Checked
        App.Configuration.Ant3Enabled = Me.cbEnableAnt3.Checked
        App.Configuration.Ant4Enabled = Me.cbEnableAnt4.Checked

        App.Configuration.Impinj_Reader_Address = Me.txtReaderIP.Text
        App.Configuration.REST_Server_URL = Me.txtRESTIP.Text
        ' A single Write persists every setting assigned above.
        App.Configuration.Write()
    End Sub

    Private Function FindMenuButton(tlpParent As TableLayoutPanel, strName As String) As Button
        If tlpParent Is Nothing Then Return Nothing
        Return TryCast(FindControl(tlpParent, strName), Button)
    End Function

    ''' <summary>
    ''' Recursive function that returns the child of ctParent or any sub-control with a name of strName,
    ''' if the parent was unsuccessful. Written for TableLayoutPanels
    ''' </summary>
    ''' <param name="ctParent">Form; tablelayoutpanel; tableLayoutPanel</param>
    ''' <param name="strName">Control name</param>
    ''' <returns>Control with a name = strName; NULL, if not found</returns>
    Private Function FindControl(ctParent As Control, strName As String) As Control
        ' All direct children are checked before any descendants, and the first match wins. The
        ' result is Nothing when no match is found at any depth.
        Dim ctCtrl As Control ' Control reference

        '' Search this control's children
        For Each ctCtrl In ctParent.Controls
            If ctCtrl.Name = strName Then
                Return ctCtrl
            End If
        Next

        '' Not found. Test each child if it has a child with the desired name
        For Each ctCtrl In ctParent.Controls
            Dim ctRet As Control = FindControl(ctCtrl, strName)
            If ctRet IsNot Nothing Then
                Return ctRet
            End If
        Next

        Return Nothing
    End Function

    Private Function GetButtonName(tpPage As TabPage) As String
        ' This is the reverse of the menu-to-tab mapping, e.g. tabSecurity becomes btnSecurity.
        ' tabDatabase gives btnDatabase, which does not exist, so the header falls back to
        ' "Options".
        Return "btn" & tpPage.Name.Substring(3)
    End Function

    Private Sub HighlightMenuButton(btnSelected As Button)
        Dim btn As Button
        '' Reset all buttons to default colors
        For Each btn In Me.tlpMenu.Controls
            btn.BackColor = SystemColors.Control
        Next

        ' Highlighting also selects the matching tab, so callers do not need to select it
        ' separately.
        If btnSelected IsNot Nothing Then
            '' Update the selected tab
            btnSelected.BackColor = Color.LightGreen
            SelectTabForButton(btnSelected)
        End If
    End Sub

    ''' <summary>
    ''' Removes individual parts from the working list.
    ''' </summary>
    Private Sub btnRemovePart_Click(sender As Object, e As EventArgs) Handles btnRemovePart.Click
        If Me.lstParts.SelectedIndex = -1 Then
            Exit Sub
        End If

        Dim pPart As Part = Nothing

        For Each kv In mFrmMain.MasterPartDictionary
            Dim pDictPart As Part = kv.Value
            ' Matching relies on Part.ToString starting with PartNumber & vbTab. When several parts
            ' match, the last one in dictionary order is used.
            If Me.lstParts.SelectedItem.ToString.StartsWith(pDictPart.PartNumber & vbTab) Then
                pPart = pDictPart
            End If
        Next

        If MessageBox.Show("Do you want to remove the following part from your list?" & vbCrLf & pPart.PartNumber, "Are you sure?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            ' The dictionary is keyed by ItemReference, not by the part number shown in the list.
            mFrmMain.MasterPartDictionary.Remove(pPart.ItemReference)
            mFrmMain.RemovePartInCore(pPart)
            LoadPartList()
        End If


    End Sub

    Private Sub btnAddPart_Click(sender As Object, e As EventArgs) Handles btnAddPart.Click
        If RenleTro.Windows.Forms.BigMessageBox.Show("You are now adding a part to the list." & vbCrLf & "The part should now be registered in the Reader and the barcode to be scanned should be facing the Reader.", "Waiting for part...", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
            Using Frm = New FrmNewPart(mFrmMain, Nothing)
                Frm.ShowDialog()
            End Using
            ' This validates and saves all options, then closes this dialog with OK. If validation
            ' fails, the dialog stays open.
            btnOK.PerformClick()
        End If
    End Sub

    Private Sub LoadPartList()
        Me.lstParts.Items.Clear()

        For Each kv In mFrmMain.MasterPartDictionary
            Dim pPart As Part = kv.Value
            Me.lstParts.Items.Add(pPart.ToString)
        Next
    End Sub

    Private Sub btnEditPart_Click(sender As Object, e As EventArgs) Handles btnEditPart.Click
        If Me.lstParts.SelectedItem IsNot Nothing Then
            Dim pPart As Part = Nothing

            For Each kv In mFrmMain.MasterPartDictionary
                Dim pDictPart As Part = kv.Value
                If Me.lstParts.SelectedItem.ToString.StartsWith(pDictPart.PartNumber & vbTab) Then
                    pPart = pDictPart
                End If
            Next

            Using Frm = New FrmNewPart(mFrmMain, pPart)
                Frm.ShowDialog()
            End Using
        End If

        ' The list is rebuilt even when nothing was selected, so it always reflects
        ' MasterPartDictionary.
        LoadPartList()

    End Sub

    Private Sub btnOFD_Click(sender As Object, e As EventArgs) Handles btnOFD.Click
        Dim fbd As New FolderBrowserDialog()
        fbd.SelectedPath = Me.txtFileLocation.Text
        fbd.Description = "Locate the folder containing flat file."
        ' A folder is chosen, so the whole text is replaced by a folder path without a file name.
        If fbd.ShowDialog() = DialogResult.OK Then
            Me.txtFileLocation.Text = fbd.SelectedPath
        End If
    End Sub


End Class
