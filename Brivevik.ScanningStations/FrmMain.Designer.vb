Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim GridLevelNode1 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Dim GridLevelNode2 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMain))
        Me.lblTagCount = New System.Windows.Forms.Label()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tmrReaderStartupExpire = New System.Windows.Forms.Timer(Me.components)
        Me.lblStationName = New System.Windows.Forms.Label()
        Me.lblCoreStatus = New System.Windows.Forms.Label()
        Me.lblReaderStatus = New System.Windows.Forms.Label()
        Me.lblLastTagTitle = New System.Windows.Forms.Label()
        Me.lblLastTagInfo = New System.Windows.Forms.Label()
        Me.lblReaderActivity = New System.Windows.Forms.Label()
        Me.lblTagsExpected = New System.Windows.Forms.Label()
        Me.lblBarcodeStatus = New System.Windows.Forms.Label()
        Me.lblBarcode = New System.Windows.Forms.Label()
        Me.txtBarcode = New System.Windows.Forms.TextBox()
        Me.btnLookup = New System.Windows.Forms.Button()
        Me.lblReadStatusHeader = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnReset = New System.Windows.Forms.Button()
        Me.btnStopReader = New System.Windows.Forms.Button()
        Me.lblExpected = New System.Windows.Forms.Label()
        Me.lblFound = New System.Windows.Forms.Label()
        Me.btnNextPallet = New System.Windows.Forms.Button()
        Me.lblCurrentPalletHeader = New System.Windows.Forms.Label()
        Me.lblCurrentPallet = New System.Windows.Forms.Label()
        Me.btnRescanPallet = New System.Windows.Forms.Button()
        Me.lblUnexpectedHeader = New System.Windows.Forms.Label()
        Me.lblUnexpected = New System.Windows.Forms.Label()
        Me.oskbBarcode = New RenleTro.OnScreenKeyboardButton()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.tmrMessageTime = New System.Windows.Forms.Timer(Me.components)
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.picMELLELIO = New System.Windows.Forms.PictureBox()
        Me.gcTagList = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colPalletNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colBrivevikPartNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Description = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.EPC = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colQtyExpected = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colQty = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.btnMenu = New System.Windows.Forms.Button()
        Me.tsFreeScan = New DevExpress.XtraEditors.ToggleSwitch()
        Me.lblFreeScan = New System.Windows.Forms.Label()
        Me.lblSalesOrder = New System.Windows.Forms.Label()
        Me.lblSalesOrderHeader = New System.Windows.Forms.Label()
        Me.btnFlatFile = New System.Windows.Forms.PictureBox()
        Me.tmrProcessTags = New System.Windows.Forms.Timer(Me.components)
        Me.tmrReaderFlash = New System.Windows.Forms.Timer(Me.components)
        Me.tmrDeviceStatusCheck = New System.Windows.Forms.Timer(Me.components)
        Me.tmrBarcodeDebounce = New System.Windows.Forms.Timer(Me.components)
        Me.cmsMenu.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picMELLELIO, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gcTagList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tsFreeScan.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnFlatFile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTagCount
        '
        Me.lblTagCount.AutoSize = True
        Me.lblTagCount.BackColor = System.Drawing.Color.AntiqueWhite
        Me.lblTagCount.Font = New System.Drawing.Font("Courier New", 18.0!, System.Drawing.FontStyle.Bold)
        Me.lblTagCount.Location = New System.Drawing.Point(43, 152)
        Me.lblTagCount.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTagCount.Name = "lblTagCount"
        Me.lblTagCount.Size = New System.Drawing.Size(204, 36)
        Me.lblTagCount.TabIndex = 80
        Me.lblTagCount.Tag = ""
        Me.lblTagCount.Text = "Tags Scanned"
        Me.lblTagCount.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblTagCount, "Tags Scanned count")
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(191, 40)
        Me.mnuExit.Text = "Exit"
        '
        'mnuSep1
        '
        Me.mnuSep1.Name = "mnuSep1"
        Me.mnuSep1.Size = New System.Drawing.Size(188, 6)
        '
        'mnuOptions
        '
        Me.mnuOptions.Name = "mnuOptions"
        Me.mnuOptions.Size = New System.Drawing.Size(191, 40)
        Me.mnuOptions.Text = "Reader Options"
        '
        'cmsMenu
        '
        Me.cmsMenu.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmsMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cmsMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOptions, Me.mnuSep1, Me.mnuExit})
        Me.cmsMenu.Name = "cmsMenu"
        Me.cmsMenu.Size = New System.Drawing.Size(192, 90)
        '
        'tmrReaderStartupExpire
        '
        Me.tmrReaderStartupExpire.Interval = 20000
        '
        'lblStationName
        '
        Me.lblStationName.AutoSize = True
        Me.lblStationName.BackColor = System.Drawing.Color.AntiqueWhite
        Me.lblStationName.Font = New System.Drawing.Font("Courier New", 25.0!, System.Drawing.FontStyle.Bold)
        Me.lblStationName.Location = New System.Drawing.Point(308, 9)
        Me.lblStationName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblStationName.Name = "lblStationName"
        Me.lblStationName.Size = New System.Drawing.Size(158, 48)
        Me.lblStationName.TabIndex = 83
        Me.lblStationName.Tag = ""
        Me.lblStationName.Text = "asdfasdf"
        Me.lblStationName.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblStationName.Visible = False
        '
        'lblCoreStatus
        '
        Me.lblCoreStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCoreStatus.AutoSize = True
        Me.lblCoreStatus.BackColor = System.Drawing.Color.Red
        Me.lblCoreStatus.Font = New System.Drawing.Font("Courier New", 14.0!)
        Me.lblCoreStatus.ForeColor = System.Drawing.Color.White
        Me.lblCoreStatus.Location = New System.Drawing.Point(11, 593)
        Me.lblCoreStatus.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCoreStatus.Name = "lblCoreStatus"
        Me.lblCoreStatus.Size = New System.Drawing.Size(231, 29)
        Me.lblCoreStatus.TabIndex = 85
        Me.lblCoreStatus.Tag = "Core is {0}"
        Me.lblCoreStatus.Text = "Core is Offline"
        '
        'lblReaderStatus
        '
        Me.lblReaderStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblReaderStatus.AutoSize = True
        Me.lblReaderStatus.BackColor = System.Drawing.Color.Red
        Me.lblReaderStatus.Font = New System.Drawing.Font("Courier New", 14.0!)
        Me.lblReaderStatus.ForeColor = System.Drawing.Color.White
        Me.lblReaderStatus.Location = New System.Drawing.Point(11, 551)
        Me.lblReaderStatus.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblReaderStatus.Name = "lblReaderStatus"
        Me.lblReaderStatus.Size = New System.Drawing.Size(258, 29)
        Me.lblReaderStatus.TabIndex = 84
        Me.lblReaderStatus.Tag = "Reader is {0}"
        Me.lblReaderStatus.Text = "Reader is Stopped"
        '
        'lblLastTagTitle
        '
        Me.lblLastTagTitle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLastTagTitle.AutoSize = True
        Me.lblLastTagTitle.BackColor = System.Drawing.Color.AntiqueWhite
        Me.lblLastTagTitle.Font = New System.Drawing.Font("Courier New", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastTagTitle.Location = New System.Drawing.Point(1042, 13)
        Me.lblLastTagTitle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLastTagTitle.Name = "lblLastTagTitle"
        Me.lblLastTagTitle.Size = New System.Drawing.Size(259, 31)
        Me.lblLastTagTitle.TabIndex = 96
        Me.lblLastTagTitle.Tag = ""
        Me.lblLastTagTitle.Text = "Most Recent Tag"
        Me.lblLastTagTitle.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblLastTagTitle.Visible = False
        '
        'lblLastTagInfo
        '
        Me.lblLastTagInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLastTagInfo.BackColor = System.Drawing.Color.AntiqueWhite
        Me.lblLastTagInfo.Font = New System.Drawing.Font("Courier New", 10.75!, System.Drawing.FontStyle.Bold)
        Me.lblLastTagInfo.Location = New System.Drawing.Point(883, 56)
        Me.lblLastTagInfo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLastTagInfo.Name = "lblLastTagInfo"
        Me.lblLastTagInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLastTagInfo.Size = New System.Drawing.Size(455, 31)
        Me.lblLastTagInfo.TabIndex = 97
        Me.lblLastTagInfo.Tag = ""
        Me.lblLastTagInfo.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblLastTagInfo.Visible = False
        '
        'lblReaderActivity
        '
        Me.lblReaderActivity.BackColor = System.Drawing.Color.Yellow
        Me.lblReaderActivity.Font = New System.Drawing.Font("Courier New", 20.0!, System.Drawing.FontStyle.Bold)
        Me.lblReaderActivity.Location = New System.Drawing.Point(1181, 138)
        Me.lblReaderActivity.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblReaderActivity.Name = "lblReaderActivity"
        Me.lblReaderActivity.Size = New System.Drawing.Size(170, 66)
        Me.lblReaderActivity.TabIndex = 100
        Me.lblReaderActivity.Tag = ""
        Me.lblReaderActivity.Text = ""
        Me.lblReaderActivity.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblReaderActivity, "Flashes amber when the RFID reader takes a read")
        '
        'lblTagsExpected
        '
        Me.lblTagsExpected.AutoSize = True
        Me.lblTagsExpected.BackColor = System.Drawing.Color.AntiqueWhite
        Me.lblTagsExpected.Font = New System.Drawing.Font("Courier New", 18.0!, System.Drawing.FontStyle.Bold)
        Me.lblTagsExpected.Location = New System.Drawing.Point(6, 91)
        Me.lblTagsExpected.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTagsExpected.Name = "lblTagsExpected"
        Me.lblTagsExpected.Size = New System.Drawing.Size(236, 36)
        Me.lblTagsExpected.TabIndex = 102
        Me.lblTagsExpected.Tag = "Expected"
        Me.lblTagsExpected.Text = "Tags Expected"
        Me.lblTagsExpected.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblTagsExpected, "Tags Expected count")
        '
        'lblBarcodeStatus
        '
        Me.lblBarcodeStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblBarcodeStatus.AutoSize = True
        Me.lblBarcodeStatus.BackColor = System.Drawing.Color.Red
        Me.lblBarcodeStatus.Font = New System.Drawing.Font("Courier New", 14.0!)
        Me.lblBarcodeStatus.ForeColor = System.Drawing.Color.White
        Me.lblBarcodeStatus.Location = New System.Drawing.Point(11, 636)
        Me.lblBarcodeStatus.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBarcodeStatus.Name = "lblBarcodeStatus"
        Me.lblBarcodeStatus.Size = New System.Drawing.Size(263, 29)
        Me.lblBarcodeStatus.TabIndex = 103
        Me.lblBarcodeStatus.Tag = "White"
        Me.lblBarcodeStatus.Text = "Lookup is Offline"
        '
        'lblBarcode
        '
        Me.lblBarcode.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblBarcode.AutoSize = True
        Me.lblBarcode.BackColor = System.Drawing.Color.AntiqueWhite
        Me.lblBarcode.Font = New System.Drawing.Font("Courier New", 14.75!, System.Drawing.FontStyle.Bold)
        Me.lblBarcode.Location = New System.Drawing.Point(973, 541)
        Me.lblBarcode.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBarcode.Name = "lblBarcode"
        Me.lblBarcode.Size = New System.Drawing.Size(158, 29)
        Me.lblBarcode.TabIndex = 104
        Me.lblBarcode.Tag = ""
        Me.lblBarcode.Text = "Barcode:"
        Me.lblBarcode.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtBarcode
        '
        Me.txtBarcode.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtBarcode.Font = New System.Drawing.Font("Courier New", 14.0!)
        Me.txtBarcode.Location = New System.Drawing.Point(938, 574)
        Me.txtBarcode.Margin = New System.Windows.Forms.Padding(4)
        Me.txtBarcode.Name = "txtBarcode"
        Me.txtBarcode.Size = New System.Drawing.Size(232, 34)
        Me.txtBarcode.TabIndex = 1
        '
        'btnLookup
        '
        Me.btnLookup.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnLookup.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnLookup.Font = New System.Drawing.Font("Courier New", 15.0!)
        Me.btnLookup.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnLookup.Location = New System.Drawing.Point(994, 617)
        Me.btnLookup.Margin = New System.Windows.Forms.Padding(4)
        Me.btnLookup.Name = "btnLookup"
        Me.btnLookup.Padding = New System.Windows.Forms.Padding(13, 0, 0, 0)
        Me.btnLookup.Size = New System.Drawing.Size(176, 47)
        Me.btnLookup.TabIndex = 106
        Me.btnLookup.Text = "Lookup"
        Me.btnLookup.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.btnLookup, "Barcode Lookup Service")
        Me.btnLookup.UseVisualStyleBackColor = False
        '
        'lblReadStatusHeader
        '
        Me.lblReadStatusHeader.AutoSize = True
        Me.lblReadStatusHeader.BackColor = System.Drawing.Color.AntiqueWhite
        Me.lblReadStatusHeader.Font = New System.Drawing.Font("Courier New", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReadStatusHeader.Location = New System.Drawing.Point(1203, 98)
        Me.lblReadStatusHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblReadStatusHeader.Name = "lblReadStatusHeader"
        Me.lblReadStatusHeader.Size = New System.Drawing.Size(126, 31)
        Me.lblReadStatusHeader.TabIndex = 109
        Me.lblReadStatusHeader.Tag = ""
        Me.lblReadStatusHeader.Text = "Reading"
        Me.lblReadStatusHeader.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnReset
        '
        Me.btnReset.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnReset.Font = New System.Drawing.Font("Courier New", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnReset.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnReset.Location = New System.Drawing.Point(1014, 138)
        Me.btnReset.Margin = New System.Windows.Forms.Padding(4)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Padding = New System.Windows.Forms.Padding(13, 0, 0, 0)
        Me.btnReset.Size = New System.Drawing.Size(159, 66)
        Me.btnReset.TabIndex = 112
        Me.btnReset.Text = "Start  >>"
        Me.btnReset.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnReset.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.btnReset, "Start reading tags on the current pallet")
        Me.btnReset.UseVisualStyleBackColor = False
        '
        'btnStopReader
        '
        Me.btnStopReader.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnStopReader.Font = New System.Drawing.Font("Courier New", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStopReader.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStopReader.Location = New System.Drawing.Point(1054, 138)
        Me.btnStopReader.Margin = New System.Windows.Forms.Padding(4)
        Me.btnStopReader.Name = "btnStopReader"
        Me.btnStopReader.Padding = New System.Windows.Forms.Padding(13, 0, 0, 0)
        Me.btnStopReader.Size = New System.Drawing.Size(124, 66)
        Me.btnStopReader.TabIndex = 115
        Me.btnStopReader.Text = "Stop <<"
        Me.btnStopReader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStopReader.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.btnStopReader, "Stop reading tags on the current pallet")
        Me.btnStopReader.UseVisualStyleBackColor = False
        Me.btnStopReader.Visible = False
        '
        'lblExpected
        '
        Me.lblExpected.AutoSize = True
        Me.lblExpected.BackColor = System.Drawing.Color.AntiqueWhite
        Me.lblExpected.Font = New System.Drawing.Font("Courier New", 30.0!, System.Drawing.FontStyle.Bold)
        Me.lblExpected.Location = New System.Drawing.Point(250, 83)
        Me.lblExpected.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblExpected.Name = "lblExpected"
        Me.lblExpected.Size = New System.Drawing.Size(54, 58)
        Me.lblExpected.TabIndex = 117
        Me.lblExpected.Tag = "Expected"
        Me.lblExpected.Text = "??"
        Me.lblExpected.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblExpected, "Tags Expected count")
        '
        'lblFound
        '
        Me.lblFound.AutoSize = True
        Me.lblFound.BackColor = System.Drawing.Color.AntiqueWhite
        Me.lblFound.Font = New System.Drawing.Font("Courier New", 30.0!, System.Drawing.FontStyle.Bold)
        Me.lblFound.Location = New System.Drawing.Point(250, 141)
        Me.lblFound.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFound.Name = "lblFound"
        Me.lblFound.Size = New System.Drawing.Size(54, 58)
        Me.lblFound.TabIndex = 118
        Me.lblFound.Tag = "Expected"
        Me.lblFound.Text = "??"
        Me.lblFound.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblFound, "Tags Expected count")
        '
        'btnNextPallet
        '
        Me.btnNextPallet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNextPallet.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnNextPallet.Font = New System.Drawing.Font("Courier New", 14.0!)
        Me.btnNextPallet.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnNextPallet.Location = New System.Drawing.Point(700, 605)
        Me.btnNextPallet.Margin = New System.Windows.Forms.Padding(4)
        Me.btnNextPallet.Name = "btnNextPallet"
        Me.btnNextPallet.Padding = New System.Windows.Forms.Padding(13, 0, 0, 0)
        Me.btnNextPallet.Size = New System.Drawing.Size(200, 56)
        Me.btnNextPallet.TabIndex = 119
        Me.btnNextPallet.Text = ">>  Next Pallet"
        Me.btnNextPallet.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.btnNextPallet, "Start reading a new pallet of tags")
        Me.btnNextPallet.UseVisualStyleBackColor = False
        '
        'lblCurrentPalletHeader
        '
        Me.lblCurrentPalletHeader.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCurrentPalletHeader.AutoSize = True
        Me.lblCurrentPalletHeader.BackColor = System.Drawing.Color.AntiqueWhite
        Me.lblCurrentPalletHeader.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Bold)
        Me.lblCurrentPalletHeader.Location = New System.Drawing.Point(355, 594)
        Me.lblCurrentPalletHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCurrentPalletHeader.Name = "lblCurrentPalletHeader"
        Me.lblCurrentPalletHeader.Size = New System.Drawing.Size(194, 29)
        Me.lblCurrentPalletHeader.TabIndex = 120
        Me.lblCurrentPalletHeader.Tag = ""
        Me.lblCurrentPalletHeader.Text = "Current Pallet:"
        Me.lblCurrentPalletHeader.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblCurrentPalletHeader, "Tags Scanned count")
        '
        'lblCurrentPallet
        '
        Me.lblCurrentPallet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCurrentPallet.BackColor = System.Drawing.Color.AntiqueWhite
        Me.lblCurrentPallet.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Bold)
        Me.lblCurrentPallet.Location = New System.Drawing.Point(557, 594)
        Me.lblCurrentPallet.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCurrentPallet.Name = "lblCurrentPallet"
        Me.lblCurrentPallet.Size = New System.Drawing.Size(83, 29)
        Me.lblCurrentPallet.TabIndex = 121
        Me.lblCurrentPallet.Tag = ""
        Me.lblCurrentPallet.Text = "None"
        Me.ToolTip1.SetToolTip(Me.lblCurrentPallet, "Tags Expected count")
        '
        'btnRescanPallet
        '
        Me.btnRescanPallet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRescanPallet.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnRescanPallet.Font = New System.Drawing.Font("Courier New", 14.0!)
        Me.btnRescanPallet.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRescanPallet.Location = New System.Drawing.Point(700, 536)
        Me.btnRescanPallet.Margin = New System.Windows.Forms.Padding(4)
        Me.btnRescanPallet.Name = "btnRescanPallet"
        Me.btnRescanPallet.Padding = New System.Windows.Forms.Padding(13, 0, 0, 0)
        Me.btnRescanPallet.Size = New System.Drawing.Size(200, 59)
        Me.btnRescanPallet.TabIndex = 126
        Me.btnRescanPallet.Text = "Rescan  >>"
        Me.btnRescanPallet.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRescanPallet.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.btnRescanPallet, "Start reading tags on the current pallet")
        Me.btnRescanPallet.UseVisualStyleBackColor = False
        '
        'lblUnexpectedHeader
        '
        Me.lblUnexpectedHeader.AutoSize = True
        Me.lblUnexpectedHeader.BackColor = System.Drawing.Color.AntiqueWhite
        Me.lblUnexpectedHeader.Font = New System.Drawing.Font("Courier New", 18.0!, System.Drawing.FontStyle.Bold)
        Me.lblUnexpectedHeader.ForeColor = System.Drawing.Color.Red
        Me.lblUnexpectedHeader.Location = New System.Drawing.Point(486, 155)
        Me.lblUnexpectedHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblUnexpectedHeader.Name = "lblUnexpectedHeader"
        Me.lblUnexpectedHeader.Size = New System.Drawing.Size(202, 36)
        Me.lblUnexpectedHeader.TabIndex = 128
        Me.lblUnexpectedHeader.Tag = ""
        Me.lblUnexpectedHeader.Text = "Unexpected"
        Me.lblUnexpectedHeader.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblUnexpectedHeader, "Tags Scanned count")
        Me.lblUnexpectedHeader.Visible = False
        '
        'lblUnexpected
        '
        Me.lblUnexpected.AutoSize = True
        Me.lblUnexpected.BackColor = System.Drawing.Color.AntiqueWhite
        Me.lblUnexpected.Font = New System.Drawing.Font("Courier New", 30.0!, System.Drawing.FontStyle.Bold)
        Me.lblUnexpected.ForeColor = System.Drawing.Color.Red
        Me.lblUnexpected.Location = New System.Drawing.Point(691, 144)
        Me.lblUnexpected.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblUnexpected.Name = "lblUnexpected"
        Me.lblUnexpected.Size = New System.Drawing.Size(54, 58)
        Me.lblUnexpected.TabIndex = 129
        Me.lblUnexpected.Tag = "Expected"
        Me.lblUnexpected.Text = "??"
        Me.lblUnexpected.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblUnexpected, "Tags Expected count")
        Me.lblUnexpected.Visible = False
        '
        'oskbBarcode
        '
        Me.oskbBarcode.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.oskbBarcode.FocusControl = Me.txtBarcode
        Me.oskbBarcode.Location = New System.Drawing.Point(938, 617)
        Me.oskbBarcode.Margin = New System.Windows.Forms.Padding(5)
        Me.oskbBarcode.Name = "oskbBarcode"
        Me.oskbBarcode.Size = New System.Drawing.Size(47, 48)
        Me.oskbBarcode.TabIndex = 110
        Me.oskbBarcode.TabStop = False
        '
        'lblMessage
        '
        Me.lblMessage.BackColor = System.Drawing.Color.AntiqueWhite
        Me.lblMessage.Font = New System.Drawing.Font("Courier New", 18.0!, System.Drawing.FontStyle.Bold)
        Me.lblMessage.Location = New System.Drawing.Point(266, 13)
        Me.lblMessage.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(856, 95)
        Me.lblMessage.TabIndex = 111
        Me.lblMessage.Tag = ""
        Me.lblMessage.Text = "Please activate Lookup"
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'tmrMessageTime
        '
        Me.tmrMessageTime.Interval = 15000
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = Global.Brivevik.ScanningStations.My.Resources.Resources.RenleTroLogo
        Me.PictureBox2.Location = New System.Drawing.Point(1152, 13)
        Me.PictureBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(201, 81)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 113
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.Brivevik.ScanningStations.My.Resources.Resources.Brivevik_logo_darktext1
        Me.PictureBox1.Location = New System.Drawing.Point(13, 13)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(198, 74)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 79
        Me.PictureBox1.TabStop = False
        '
        'picMELLELIO
        '
        Me.picMELLELIO.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picMELLELIO.Image = Global.Brivevik.ScanningStations.My.Resources.Resources.RenleTroRFIDLogo255x133
        Me.picMELLELIO.Location = New System.Drawing.Point(1394, 0)
        Me.picMELLELIO.Margin = New System.Windows.Forms.Padding(4)
        Me.picMELLELIO.Name = "picMELLELIO"
        Me.picMELLELIO.Size = New System.Drawing.Size(219, 113)
        Me.picMELLELIO.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picMELLELIO.TabIndex = 78
        Me.picMELLELIO.TabStop = False
        '
        'gcTagList
        '
        Me.gcTagList.DataMember = "TagStructure.PalletResultItem"
        Me.gcTagList.EmbeddedNavigator.Margin = New System.Windows.Forms.Padding(30)
        Me.gcTagList.Font = New System.Drawing.Font("Courier New", 16.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GridLevelNode1.RelationName = "Level1"
        GridLevelNode2.RelationName = "Level2"
        Me.gcTagList.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1, GridLevelNode2})
        Me.gcTagList.Location = New System.Drawing.Point(7, 210)
        Me.gcTagList.MainView = Me.GridView1
        Me.gcTagList.Margin = New System.Windows.Forms.Padding(30)
        Me.gcTagList.Name = "gcTagList"
        Me.gcTagList.Size = New System.Drawing.Size(1353, 516)
        Me.gcTagList.TabIndex = 116
        Me.gcTagList.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colPalletNumber, Me.colBrivevikPartNumber, Me.Description, Me.EPC, Me.colQtyExpected, Me.colQty})
        Me.GridView1.DetailHeight = 3250
        Me.GridView1.GridControl = Me.gcTagList
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.AlignGroupSummaryInGroupRow = DevExpress.Utils.DefaultBoolean.[True]
        Me.GridView1.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridView1.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsBehavior.ReadOnly = True
        Me.GridView1.OptionsEditForm.PopupEditFormWidth = 7445
        Me.GridView1.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.GridView1.OptionsSelection.EnableAppearanceFocusedRow = False
        Me.GridView1.OptionsView.GroupFooterShowMode = DevExpress.XtraGrid.Views.Grid.GroupFooterShowMode.VisibleAlways
        Me.GridView1.OptionsView.ShowIndicator = False
        Me.GridView1.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.colPalletNumber, DevExpress.Data.ColumnSortOrder.Descending)})
        Me.GridView1.VertScrollVisibility = DevExpress.XtraGrid.Views.Base.ScrollVisibility.Always
        '
        'colPalletNumber
        '
        Me.colPalletNumber.AppearanceCell.Font = New System.Drawing.Font("Tahoma", 14.0!)
        Me.colPalletNumber.AppearanceCell.Options.UseFont = True
        Me.colPalletNumber.AppearanceCell.Options.UseTextOptions = True
        Me.colPalletNumber.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.colPalletNumber.AppearanceHeader.Options.UseTextOptions = True
        Me.colPalletNumber.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.colPalletNumber.FieldName = "PalletNumber"
        Me.colPalletNumber.MaxWidth = 1
        Me.colPalletNumber.MinWidth = 10
        Me.colPalletNumber.Name = "colPalletNumber"
        Me.colPalletNumber.Visible = True
        Me.colPalletNumber.VisibleIndex = 0
        Me.colPalletNumber.Width = 10
        '
        'colBrivevikPartNumber
        '
        Me.colBrivevikPartNumber.AppearanceCell.Font = New System.Drawing.Font("Tahoma", 14.0!)
        Me.colBrivevikPartNumber.AppearanceCell.Options.UseFont = True
        Me.colBrivevikPartNumber.AppearanceCell.Options.UseTextOptions = True
        Me.colBrivevikPartNumber.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.colBrivevikPartNumber.AppearanceHeader.Options.UseTextOptions = True
        Me.colBrivevikPartNumber.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.colBrivevikPartNumber.Caption = "Part #"
        Me.colBrivevikPartNumber.FieldName = "Part #"
        Me.colBrivevikPartNumber.FilterMode = DevExpress.XtraGrid.ColumnFilterMode.DisplayText
        Me.colBrivevikPartNumber.MaxWidth = 170
        Me.colBrivevikPartNumber.MinWidth = 170
        Me.colBrivevikPartNumber.Name = "colBrivevikPartNumber"
        Me.colBrivevikPartNumber.Visible = True
        Me.colBrivevikPartNumber.VisibleIndex = 1
        Me.colBrivevikPartNumber.Width = 170
        '
        'Description
        '
        Me.Description.AppearanceCell.Font = New System.Drawing.Font("Tahoma", 14.0!)
        Me.Description.AppearanceCell.Options.UseFont = True
        Me.Description.AppearanceCell.Options.UseTextOptions = True
        Me.Description.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.Description.AppearanceHeader.Options.UseTextOptions = True
        Me.Description.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.Description.Caption = "Description"
        Me.Description.FieldName = "Description"
        Me.Description.FilterMode = DevExpress.XtraGrid.ColumnFilterMode.DisplayText
        Me.Description.MaxWidth = 470
        Me.Description.MinWidth = 470
        Me.Description.Name = "Description"
        Me.Description.Visible = True
        Me.Description.VisibleIndex = 2
        Me.Description.Width = 470
        '
        'EPC
        '
        Me.EPC.AppearanceCell.Font = New System.Drawing.Font("Tahoma", 14.0!)
        Me.EPC.AppearanceCell.Options.UseFont = True
        Me.EPC.AppearanceCell.Options.UseTextOptions = True
        Me.EPC.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.EPC.AppearanceHeader.Options.UseTextOptions = True
        Me.EPC.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.EPC.Caption = "EPC"
        Me.EPC.FieldName = "EPC"
        Me.EPC.FilterMode = DevExpress.XtraGrid.ColumnFilterMode.DisplayText
        Me.EPC.MaxWidth = 450
        Me.EPC.MinWidth = 450
        Me.EPC.Name = "EPC"
        Me.EPC.Visible = True
        Me.EPC.VisibleIndex = 3
        Me.EPC.Width = 450
        '
        'colQtyExpected
        '
        Me.colQtyExpected.AppearanceCell.Font = New System.Drawing.Font("Tahoma", 14.0!)
        Me.colQtyExpected.AppearanceCell.Options.UseFont = True
        Me.colQtyExpected.AppearanceCell.Options.UseTextOptions = True
        Me.colQtyExpected.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.colQtyExpected.AppearanceHeader.Options.UseTextOptions = True
        Me.colQtyExpected.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.colQtyExpected.FieldName = "QtyExpected"
        Me.colQtyExpected.MaxWidth = 100
        Me.colQtyExpected.MinWidth = 100
        Me.colQtyExpected.Name = "colQtyExpected"
        Me.colQtyExpected.Visible = True
        Me.colQtyExpected.VisibleIndex = 5
        Me.colQtyExpected.Width = 100
        '
        'colQty
        '
        Me.colQty.AppearanceCell.Font = New System.Drawing.Font("Tahoma", 14.0!)
        Me.colQty.AppearanceCell.Options.UseFont = True
        Me.colQty.AppearanceCell.Options.UseTextOptions = True
        Me.colQty.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.colQty.AppearanceHeader.Options.UseTextOptions = True
        Me.colQty.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.colQty.FieldName = "Qty"
        Me.colQty.MaxWidth = 100
        Me.colQty.MinWidth = 100
        Me.colQty.Name = "colQty"
        Me.colQty.Visible = True
        Me.colQty.VisibleIndex = 4
        Me.colQty.Width = 100
        '
        'btnMenu
        '
        Me.btnMenu.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnMenu.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnMenu.Font = New System.Drawing.Font("Courier New", 15.0!)
        Me.btnMenu.Image = CType(resources.GetObject("btnMenu.Image"), System.Drawing.Image)
        Me.btnMenu.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnMenu.Location = New System.Drawing.Point(1182, 594)
        Me.btnMenu.Margin = New System.Windows.Forms.Padding(4)
        Me.btnMenu.Name = "btnMenu"
        Me.btnMenu.Padding = New System.Windows.Forms.Padding(13, 0, 0, 0)
        Me.btnMenu.Size = New System.Drawing.Size(171, 72)
        Me.btnMenu.TabIndex = 122
        Me.btnMenu.Text = "Menu"
        Me.btnMenu.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnMenu.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnMenu.UseVisualStyleBackColor = False
        '
        'tsFreeScan
        '
        Me.tsFreeScan.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tsFreeScan.Location = New System.Drawing.Point(582, 634)
        Me.tsFreeScan.Margin = New System.Windows.Forms.Padding(19)
        Me.tsFreeScan.Name = "tsFreeScan"
        Me.tsFreeScan.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 14.0!)
        Me.tsFreeScan.Properties.Appearance.Options.UseFont = True
        Me.tsFreeScan.Properties.OffText = "Off"
        Me.tsFreeScan.Properties.OnText = "On"
        Me.tsFreeScan.Size = New System.Drawing.Size(106, 33)
        Me.tsFreeScan.TabIndex = 124
        '
        'lblFreeScan
        '
        Me.lblFreeScan.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblFreeScan.AutoSize = True
        Me.lblFreeScan.BackColor = System.Drawing.Color.AntiqueWhite
        Me.lblFreeScan.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Bold)
        Me.lblFreeScan.Location = New System.Drawing.Point(355, 638)
        Me.lblFreeScan.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFreeScan.Name = "lblFreeScan"
        Me.lblFreeScan.Size = New System.Drawing.Size(182, 29)
        Me.lblFreeScan.TabIndex = 125
        Me.lblFreeScan.Tag = ""
        Me.lblFreeScan.Text = "Free Scan:"
        Me.lblFreeScan.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblSalesOrder
        '
        Me.lblSalesOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSalesOrder.AutoSize = True
        Me.lblSalesOrder.BackColor = System.Drawing.Color.AntiqueWhite
        Me.lblSalesOrder.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Bold)
        Me.lblSalesOrder.Location = New System.Drawing.Point(531, 551)
        Me.lblSalesOrder.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSalesOrder.Name = "lblSalesOrder"
        Me.lblSalesOrder.Size = New System.Drawing.Size(76, 29)
        Me.lblSalesOrder.TabIndex = 108
        Me.lblSalesOrder.Tag = ""
        Me.lblSalesOrder.Text = "None"
        '
        'lblSalesOrderHeader
        '
        Me.lblSalesOrderHeader.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSalesOrderHeader.AutoSize = True
        Me.lblSalesOrderHeader.BackColor = System.Drawing.Color.AntiqueWhite
        Me.lblSalesOrderHeader.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Bold)
        Me.lblSalesOrderHeader.Location = New System.Drawing.Point(355, 548)
        Me.lblSalesOrderHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSalesOrderHeader.Name = "lblSalesOrderHeader"
        Me.lblSalesOrderHeader.Size = New System.Drawing.Size(168, 29)
        Me.lblSalesOrderHeader.TabIndex = 107
        Me.lblSalesOrderHeader.Tag = ""
        Me.lblSalesOrderHeader.Text = "Order/Job #:"
        Me.lblSalesOrderHeader.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnFlatFile
        '
        Me.btnFlatFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnFlatFile.BackColor = System.Drawing.SystemColors.Control
        Me.btnFlatFile.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnFlatFile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnFlatFile.Image = CType(resources.GetObject("btnFlatFile.Image"), System.Drawing.Image)
        Me.btnFlatFile.Location = New System.Drawing.Point(1288, 541)
        Me.btnFlatFile.Margin = New System.Windows.Forms.Padding(4)
        Me.btnFlatFile.Name = "btnFlatFile"
        Me.btnFlatFile.Size = New System.Drawing.Size(59, 50)
        Me.btnFlatFile.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.btnFlatFile.TabIndex = 127
        Me.btnFlatFile.TabStop = False
        '
        'tmrProcessTags
        '
        Me.tmrProcessTags.Enabled = True
        Me.tmrProcessTags.Interval = 2000
        '
        'tmrReaderFlash
        '
        Me.tmrReaderFlash.Enabled = True
        Me.tmrReaderFlash.Interval = 500
        '
        'tmrDeviceStatusCheck
        '
        Me.tmrDeviceStatusCheck.Enabled = True
        Me.tmrDeviceStatusCheck.Interval = 7000
        '
        'tmrBarcodeDebounce
        '
        Me.tmrBarcodeDebounce.Enabled = True
        Me.tmrBarcodeDebounce.Interval = 500
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AntiqueWhite
        Me.ClientSize = New System.Drawing.Size(1364, 674)
        Me.Controls.Add(Me.lblUnexpected)
        Me.Controls.Add(Me.lblUnexpectedHeader)
        Me.Controls.Add(Me.btnFlatFile)
        Me.Controls.Add(Me.btnRescanPallet)
        Me.Controls.Add(Me.oskbBarcode)
        Me.Controls.Add(Me.lblFreeScan)
        Me.Controls.Add(Me.tsFreeScan)
        Me.Controls.Add(Me.btnMenu)
        Me.Controls.Add(Me.lblCurrentPallet)
        Me.Controls.Add(Me.lblCurrentPalletHeader)
        Me.Controls.Add(Me.btnNextPallet)
        Me.Controls.Add(Me.lblFound)
        Me.Controls.Add(Me.lblExpected)
        Me.Controls.Add(Me.btnStopReader)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.lblReadStatusHeader)
        Me.Controls.Add(Me.lblSalesOrder)
        Me.Controls.Add(Me.lblSalesOrderHeader)
        Me.Controls.Add(Me.btnLookup)
        Me.Controls.Add(Me.txtBarcode)
        Me.Controls.Add(Me.lblBarcode)
        Me.Controls.Add(Me.lblBarcodeStatus)
        Me.Controls.Add(Me.lblTagsExpected)
        Me.Controls.Add(Me.lblReaderActivity)
        Me.Controls.Add(Me.lblLastTagInfo)
        Me.Controls.Add(Me.lblLastTagTitle)
        Me.Controls.Add(Me.lblCoreStatus)
        Me.Controls.Add(Me.lblReaderStatus)
        Me.Controls.Add(Me.lblStationName)
        Me.Controls.Add(Me.lblTagCount)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.picMELLELIO)
        Me.Controls.Add(Me.gcTagList)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FrmMain"
        Me.Text = "Scanning Station"
        Me.cmsMenu.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picMELLELIO, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gcTagList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tsFreeScan.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnFlatFile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
