Partial Class ucSeltaNia
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucSeltaNia))
        Me.tcMain = New System.Windows.Forms.TabControl()
        Me.tpImport = New System.Windows.Forms.TabPage()
        Me.tcImport = New System.Windows.Forms.TabControl()
        Me.tpImportActivity = New System.Windows.Forms.TabPage()
        Me.tcImportActivity = New System.Windows.Forms.TabControl()
        Me.tpImportActivityProcess = New System.Windows.Forms.TabPage()
        Me.splitImportActivityProcess = New System.Windows.Forms.SplitContainer()
        Me.cbDisableLastRecord = New System.Windows.Forms.CheckBox()
        Me.cbAddedOnly = New System.Windows.Forms.CheckBox()
        Me.cbIncludeRemoved = New System.Windows.Forms.CheckBox()
        Me.tbImportActivityLastRecord = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.butlvActivityRemove = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.combImportActivityDefaultActivity = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.combImportActivityDefaultProvider = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.butImportActivityHelp = New System.Windows.Forms.Button()
        Me.combImportActivityFormat = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.butImportActivity = New System.Windows.Forms.Button()
        Me.butImportActivityBrowse = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbImportFileActivity = New System.Windows.Forms.TextBox()
        Me.splitlvActivity = New System.Windows.Forms.SplitContainer()
        Me.lvActivity = New System.Windows.Forms.ListView()
        Me.cmsLVActivity = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.butImportActivityAdd = New System.Windows.Forms.Button()
        Me.butlvActivityUpdate = New System.Windows.Forms.Button()
        Me.labImportActivityClient = New System.Windows.Forms.Label()
        Me.butLkupPatient = New System.Windows.Forms.Button()
        Me.tbImportActivityClient = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.combImportActivityActivity = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.combImportActivityProvider = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tpImportChargesLog = New System.Windows.Forms.TabPage()
        Me.tpImportGeneralContacts = New System.Windows.Forms.TabPage()
        Me.splitImportGeneralContact = New System.Windows.Forms.SplitContainer()
        Me.butImportGeneralContactLoad = New System.Windows.Forms.Button()
        Me.butImportGeneralContactBrowse = New System.Windows.Forms.Button()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.tbImportGeneralContactFile = New System.Windows.Forms.TextBox()
        Me.splitImportGeneralContactBottom = New System.Windows.Forms.SplitContainer()
        Me.lvImportGeneralContact = New System.Windows.Forms.ListView()
        Me.butImportGeneralContactImport = New System.Windows.Forms.Button()
        Me.butlvGeneralContact = New System.Windows.Forms.Button()
        Me.combImportGeneralContactType = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.combImportGeneralContactCategory = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.tpImportResponsibleParty = New System.Windows.Forms.TabPage()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.butImportRPLoad = New System.Windows.Forms.Button()
        Me.butBrowseImportRP = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.tbImportRPFile = New System.Windows.Forms.TextBox()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.lvImportRP = New System.Windows.Forms.ListView()
        Me.butImportRPImport = New System.Windows.Forms.Button()
        Me.butlvImportRPUpdate = New System.Windows.Forms.Button()
        Me.combImportRPType = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.tpExport = New System.Windows.Forms.TabPage()
        Me.tcExport = New System.Windows.Forms.TabControl()
        Me.tpExportGeneralContacts = New System.Windows.Forms.TabPage()
        Me.combCategoryGC = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cbAutoOpenGC = New System.Windows.Forms.CheckBox()
        Me.cbIncludeInactiveGC = New System.Windows.Forms.CheckBox()
        Me.combExportFormatGeneralContacts = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.butExportGeneralContacts = New System.Windows.Forms.Button()
        Me.butBrowseExportGeneralContacts = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.tbExportFolderGeneralContacts = New System.Windows.Forms.TextBox()
        Me.tpExportResponsibleParty = New System.Windows.Forms.TabPage()
        Me.cbAutoOpenRP = New System.Windows.Forms.CheckBox()
        Me.cbIncludeInactiveRP = New System.Windows.Forms.CheckBox()
        Me.combExportFormatRP = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.butExportRP = New System.Windows.Forms.Button()
        Me.butBrowseExportFileRP = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.tbExportFolderRP = New System.Windows.Forms.TextBox()
        Me.tpClients = New System.Windows.Forms.TabPage()
        Me.cbOnlyEmailClient = New System.Windows.Forms.CheckBox()
        Me.cbAutoOpenClient = New System.Windows.Forms.CheckBox()
        Me.cbIncludeInactiveClient = New System.Windows.Forms.CheckBox()
        Me.combExportFormatClient = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.butExportClient = New System.Windows.Forms.Button()
        Me.butBrowseFolderClient = New System.Windows.Forms.Button()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.tbExportFolderClient = New System.Windows.Forms.TextBox()
        Me.tpClientContacts = New System.Windows.Forms.TabPage()
        Me.cbOnlyEmailCC = New System.Windows.Forms.CheckBox()
        Me.cbAutoOpenCC = New System.Windows.Forms.CheckBox()
        Me.cbIncludeInactiveCC = New System.Windows.Forms.CheckBox()
        Me.combExportFormatCC = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.butExportCC = New System.Windows.Forms.Button()
        Me.butBrowseFolderCC = New System.Windows.Forms.Button()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.tbExportFolderCC = New System.Windows.Forms.TextBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmsLVImportGeneralContact = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmsLvImportRP = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cbOnlyEmailRP = New System.Windows.Forms.CheckBox()
        Me.cbOnlyEmailGC = New System.Windows.Forms.CheckBox()
        Me.tcMain.SuspendLayout()
        Me.tpImport.SuspendLayout()
        Me.tcImport.SuspendLayout()
        Me.tpImportActivity.SuspendLayout()
        Me.tcImportActivity.SuspendLayout()
        Me.tpImportActivityProcess.SuspendLayout()
        CType(Me.splitImportActivityProcess, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitImportActivityProcess.Panel1.SuspendLayout()
        Me.splitImportActivityProcess.Panel2.SuspendLayout()
        Me.splitImportActivityProcess.SuspendLayout()
        CType(Me.splitlvActivity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitlvActivity.Panel1.SuspendLayout()
        Me.splitlvActivity.Panel2.SuspendLayout()
        Me.splitlvActivity.SuspendLayout()
        Me.tpImportGeneralContacts.SuspendLayout()
        CType(Me.splitImportGeneralContact, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitImportGeneralContact.Panel1.SuspendLayout()
        Me.splitImportGeneralContact.Panel2.SuspendLayout()
        Me.splitImportGeneralContact.SuspendLayout()
        CType(Me.splitImportGeneralContactBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitImportGeneralContactBottom.Panel1.SuspendLayout()
        Me.splitImportGeneralContactBottom.Panel2.SuspendLayout()
        Me.splitImportGeneralContactBottom.SuspendLayout()
        Me.tpImportResponsibleParty.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.tpExport.SuspendLayout()
        Me.tcExport.SuspendLayout()
        Me.tpExportGeneralContacts.SuspendLayout()
        Me.tpExportResponsibleParty.SuspendLayout()
        Me.tpClients.SuspendLayout()
        Me.tpClientContacts.SuspendLayout()
        Me.SuspendLayout()
        '
        'tcMain
        '
        Me.tcMain.Controls.Add(Me.tpImport)
        Me.tcMain.Controls.Add(Me.tpExport)
        Me.tcMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcMain.Location = New System.Drawing.Point(0, 0)
        Me.tcMain.Name = "tcMain"
        Me.tcMain.SelectedIndex = 0
        Me.tcMain.Size = New System.Drawing.Size(695, 455)
        Me.tcMain.TabIndex = 1
        '
        'tpImport
        '
        Me.tpImport.Controls.Add(Me.tcImport)
        Me.tpImport.Location = New System.Drawing.Point(4, 22)
        Me.tpImport.Name = "tpImport"
        Me.tpImport.Padding = New System.Windows.Forms.Padding(3)
        Me.tpImport.Size = New System.Drawing.Size(687, 429)
        Me.tpImport.TabIndex = 0
        Me.tpImport.Text = "Import"
        Me.tpImport.UseVisualStyleBackColor = True
        '
        'tcImport
        '
        Me.tcImport.Controls.Add(Me.tpImportActivity)
        Me.tcImport.Controls.Add(Me.tpImportGeneralContacts)
        Me.tcImport.Controls.Add(Me.tpImportResponsibleParty)
        Me.tcImport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcImport.Location = New System.Drawing.Point(3, 3)
        Me.tcImport.Name = "tcImport"
        Me.tcImport.SelectedIndex = 0
        Me.tcImport.Size = New System.Drawing.Size(681, 423)
        Me.tcImport.TabIndex = 0
        '
        'tpImportActivity
        '
        Me.tpImportActivity.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tpImportActivity.Controls.Add(Me.tcImportActivity)
        Me.tpImportActivity.Location = New System.Drawing.Point(4, 22)
        Me.tpImportActivity.Name = "tpImportActivity"
        Me.tpImportActivity.Padding = New System.Windows.Forms.Padding(3)
        Me.tpImportActivity.Size = New System.Drawing.Size(673, 397)
        Me.tpImportActivity.TabIndex = 0
        Me.tpImportActivity.Text = "Activity"
        Me.tpImportActivity.UseVisualStyleBackColor = True
        '
        'tcImportActivity
        '
        Me.tcImportActivity.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.tcImportActivity.Controls.Add(Me.tpImportActivityProcess)
        Me.tcImportActivity.Controls.Add(Me.tpImportChargesLog)
        Me.tcImportActivity.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcImportActivity.Location = New System.Drawing.Point(3, 3)
        Me.tcImportActivity.Name = "tcImportActivity"
        Me.tcImportActivity.SelectedIndex = 0
        Me.tcImportActivity.Size = New System.Drawing.Size(663, 387)
        Me.tcImportActivity.TabIndex = 0
        '
        'tpImportActivityProcess
        '
        Me.tpImportActivityProcess.Controls.Add(Me.splitImportActivityProcess)
        Me.tpImportActivityProcess.Location = New System.Drawing.Point(4, 25)
        Me.tpImportActivityProcess.Name = "tpImportActivityProcess"
        Me.tpImportActivityProcess.Padding = New System.Windows.Forms.Padding(3)
        Me.tpImportActivityProcess.Size = New System.Drawing.Size(655, 358)
        Me.tpImportActivityProcess.TabIndex = 0
        Me.tpImportActivityProcess.Text = "Process"
        Me.tpImportActivityProcess.UseVisualStyleBackColor = True
        '
        'splitImportActivityProcess
        '
        Me.splitImportActivityProcess.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.splitImportActivityProcess.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitImportActivityProcess.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splitImportActivityProcess.Location = New System.Drawing.Point(3, 3)
        Me.splitImportActivityProcess.Name = "splitImportActivityProcess"
        Me.splitImportActivityProcess.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitImportActivityProcess.Panel1
        '
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.cbDisableLastRecord)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.cbAddedOnly)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.cbIncludeRemoved)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.tbImportActivityLastRecord)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.Label7)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.butlvActivityRemove)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.combImportActivityDefaultActivity)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.Label4)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.combImportActivityDefaultProvider)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.Label3)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.butImportActivityHelp)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.combImportActivityFormat)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.Label1)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.butImportActivity)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.butImportActivityBrowse)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.Label2)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.tbImportFileActivity)
        '
        'splitImportActivityProcess.Panel2
        '
        Me.splitImportActivityProcess.Panel2.Controls.Add(Me.splitlvActivity)
        Me.splitImportActivityProcess.Size = New System.Drawing.Size(649, 352)
        Me.splitImportActivityProcess.SplitterDistance = 85
        Me.splitImportActivityProcess.TabIndex = 0
        '
        'cbDisableLastRecord
        '
        Me.cbDisableLastRecord.AutoSize = True
        Me.cbDisableLastRecord.Location = New System.Drawing.Point(228, 61)
        Me.cbDisableLastRecord.Name = "cbDisableLastRecord"
        Me.cbDisableLastRecord.Size = New System.Drawing.Size(122, 17)
        Me.cbDisableLastRecord.TabIndex = 326
        Me.cbDisableLastRecord.TabStop = False
        Me.cbDisableLastRecord.Text = "Disable Last Record"
        Me.cbDisableLastRecord.UseVisualStyleBackColor = True
        '
        'cbAddedOnly
        '
        Me.cbAddedOnly.AutoSize = True
        Me.cbAddedOnly.Location = New System.Drawing.Point(444, 58)
        Me.cbAddedOnly.Name = "cbAddedOnly"
        Me.cbAddedOnly.Size = New System.Drawing.Size(81, 17)
        Me.cbAddedOnly.TabIndex = 325
        Me.cbAddedOnly.Text = "Added Only"
        Me.cbAddedOnly.UseVisualStyleBackColor = True
        '
        'cbIncludeRemoved
        '
        Me.cbIncludeRemoved.AutoSize = True
        Me.cbIncludeRemoved.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Strikeout, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbIncludeRemoved.Location = New System.Drawing.Point(444, 37)
        Me.cbIncludeRemoved.Name = "cbIncludeRemoved"
        Me.cbIncludeRemoved.Size = New System.Drawing.Size(110, 17)
        Me.cbIncludeRemoved.TabIndex = 324
        Me.cbIncludeRemoved.Text = "Include Removed"
        Me.ToolTip1.SetToolTip(Me.cbIncludeRemoved, "Removeds Items Will Be Displayed With A Strike-Through Font")
        Me.cbIncludeRemoved.UseVisualStyleBackColor = True
        '
        'tbImportActivityLastRecord
        '
        Me.tbImportActivityLastRecord.Location = New System.Drawing.Point(96, 58)
        Me.tbImportActivityLastRecord.Name = "tbImportActivityLastRecord"
        Me.tbImportActivityLastRecord.Size = New System.Drawing.Size(129, 20)
        Me.tbImportActivityLastRecord.TabIndex = 323
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 65)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(65, 13)
        Me.Label7.TabIndex = 322
        Me.Label7.Text = "Last Record"
        '
        'butlvActivityRemove
        '
        Me.butlvActivityRemove.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butlvActivityRemove.ImageIndex = 1
        Me.butlvActivityRemove.ImageList = Me.ImageList1
        Me.butlvActivityRemove.Location = New System.Drawing.Point(566, 31)
        Me.butlvActivityRemove.Name = "butlvActivityRemove"
        Me.butlvActivityRemove.Size = New System.Drawing.Size(76, 23)
        Me.butlvActivityRemove.TabIndex = 321
        Me.butlvActivityRemove.Text = "Remove"
        Me.butlvActivityRemove.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.butlvActivityRemove, "Remove Selected Records From Temporary Activity Log")
        Me.butlvActivityRemove.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Add.bmp")
        Me.ImageList1.Images.SetKeyName(1, "Erase.bmp")
        '
        'combImportActivityDefaultActivity
        '
        Me.combImportActivityDefaultActivity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combImportActivityDefaultActivity.FormattingEnabled = True
        Me.combImportActivityDefaultActivity.Location = New System.Drawing.Point(320, 33)
        Me.combImportActivityDefaultActivity.Name = "combImportActivityDefaultActivity"
        Me.combImportActivityDefaultActivity.Size = New System.Drawing.Size(118, 21)
        Me.combImportActivityDefaultActivity.TabIndex = 29
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(231, 42)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(78, 13)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "Default Activity"
        '
        'combImportActivityDefaultProvider
        '
        Me.combImportActivityDefaultProvider.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combImportActivityDefaultProvider.FormattingEnabled = True
        Me.combImportActivityDefaultProvider.Location = New System.Drawing.Point(96, 34)
        Me.combImportActivityDefaultProvider.Name = "combImportActivityDefaultProvider"
        Me.combImportActivityDefaultProvider.Size = New System.Drawing.Size(129, 21)
        Me.combImportActivityDefaultProvider.TabIndex = 27
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 43)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(83, 13)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = "Default Provider"
        '
        'butImportActivityHelp
        '
        Me.butImportActivityHelp.Image = CType(resources.GetObject("butImportActivityHelp.Image"), System.Drawing.Image)
        Me.butImportActivityHelp.Location = New System.Drawing.Point(214, 8)
        Me.butImportActivityHelp.Name = "butImportActivityHelp"
        Me.butImportActivityHelp.Size = New System.Drawing.Size(17, 20)
        Me.butImportActivityHelp.TabIndex = 25
        Me.butImportActivityHelp.TabStop = False
        Me.butImportActivityHelp.UseVisualStyleBackColor = True
        '
        'combImportActivityFormat
        '
        Me.combImportActivityFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combImportActivityFormat.DropDownWidth = 140
        Me.combImportActivityFormat.FormattingEnabled = True
        Me.combImportActivityFormat.Items.AddRange(New Object() {"CSV (Generic)", "BizLog", "CashBook (SoftMimo)", "CashBook Mileage (SoftMimo)", "Chromata", "TimeTracker (SoftMimo)"})
        Me.combImportActivityFormat.Location = New System.Drawing.Point(96, 7)
        Me.combImportActivityFormat.Name = "combImportActivityFormat"
        Me.combImportActivityFormat.Size = New System.Drawing.Size(118, 21)
        Me.combImportActivityFormat.TabIndex = 8
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Import Format"
        '
        'butImportActivity
        '
        Me.butImportActivity.Image = CType(resources.GetObject("butImportActivity.Image"), System.Drawing.Image)
        Me.butImportActivity.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butImportActivity.Location = New System.Drawing.Point(566, 3)
        Me.butImportActivity.Name = "butImportActivity"
        Me.butImportActivity.Size = New System.Drawing.Size(76, 24)
        Me.butImportActivity.TabIndex = 6
        Me.butImportActivity.Text = "Import"
        Me.butImportActivity.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.butImportActivity, "Import File Into Temporary Activity Log")
        Me.butImportActivity.UseVisualStyleBackColor = True
        '
        'butImportActivityBrowse
        '
        Me.butImportActivityBrowse.Image = CType(resources.GetObject("butImportActivityBrowse.Image"), System.Drawing.Image)
        Me.butImportActivityBrowse.Location = New System.Drawing.Point(530, 1)
        Me.butImportActivityBrowse.Name = "butImportActivityBrowse"
        Me.butImportActivityBrowse.Size = New System.Drawing.Size(30, 26)
        Me.butImportActivityBrowse.TabIndex = 5
        Me.butImportActivityBrowse.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(230, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(55, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Import File"
        '
        'tbImportFileActivity
        '
        Me.tbImportFileActivity.Location = New System.Drawing.Point(291, 7)
        Me.tbImportFileActivity.Name = "tbImportFileActivity"
        Me.tbImportFileActivity.Size = New System.Drawing.Size(242, 20)
        Me.tbImportFileActivity.TabIndex = 0
        '
        'splitlvActivity
        '
        Me.splitlvActivity.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.splitlvActivity.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitlvActivity.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.splitlvActivity.IsSplitterFixed = True
        Me.splitlvActivity.Location = New System.Drawing.Point(0, 0)
        Me.splitlvActivity.Name = "splitlvActivity"
        Me.splitlvActivity.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitlvActivity.Panel1
        '
        Me.splitlvActivity.Panel1.Controls.Add(Me.lvActivity)
        '
        'splitlvActivity.Panel2
        '
        Me.splitlvActivity.Panel2.Controls.Add(Me.butImportActivityAdd)
        Me.splitlvActivity.Panel2.Controls.Add(Me.butlvActivityUpdate)
        Me.splitlvActivity.Panel2.Controls.Add(Me.labImportActivityClient)
        Me.splitlvActivity.Panel2.Controls.Add(Me.butLkupPatient)
        Me.splitlvActivity.Panel2.Controls.Add(Me.tbImportActivityClient)
        Me.splitlvActivity.Panel2.Controls.Add(Me.Label8)
        Me.splitlvActivity.Panel2.Controls.Add(Me.combImportActivityActivity)
        Me.splitlvActivity.Panel2.Controls.Add(Me.Label5)
        Me.splitlvActivity.Panel2.Controls.Add(Me.combImportActivityProvider)
        Me.splitlvActivity.Panel2.Controls.Add(Me.Label6)
        Me.splitlvActivity.Size = New System.Drawing.Size(649, 263)
        Me.splitlvActivity.SplitterDistance = 209
        Me.splitlvActivity.TabIndex = 0
        '
        'lvActivity
        '
        Me.lvActivity.ContextMenuStrip = Me.cmsLVActivity
        Me.lvActivity.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvActivity.Location = New System.Drawing.Point(0, 0)
        Me.lvActivity.Name = "lvActivity"
        Me.lvActivity.Size = New System.Drawing.Size(645, 205)
        Me.lvActivity.SmallImageList = Me.ImageList1
        Me.lvActivity.TabIndex = 0
        Me.lvActivity.UseCompatibleStateImageBehavior = False
        '
        'cmsLVActivity
        '
        Me.cmsLVActivity.Name = "cmsContract"
        Me.cmsLVActivity.Size = New System.Drawing.Size(61, 4)
        '
        'butImportActivityAdd
        '
        Me.butImportActivityAdd.Image = CType(resources.GetObject("butImportActivityAdd.Image"), System.Drawing.Image)
        Me.butImportActivityAdd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butImportActivityAdd.Location = New System.Drawing.Point(566, 19)
        Me.butImportActivityAdd.Name = "butImportActivityAdd"
        Me.butImportActivityAdd.Size = New System.Drawing.Size(76, 23)
        Me.butImportActivityAdd.TabIndex = 321
        Me.butImportActivityAdd.Text = "Add"
        Me.ToolTip1.SetToolTip(Me.butImportActivityAdd, "Add Selected Activities To ActivityLog")
        Me.butImportActivityAdd.UseVisualStyleBackColor = True
        '
        'butlvActivityUpdate
        '
        Me.butlvActivityUpdate.Image = CType(resources.GetObject("butlvActivityUpdate.Image"), System.Drawing.Image)
        Me.butlvActivityUpdate.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butlvActivityUpdate.Location = New System.Drawing.Point(454, 3)
        Me.butlvActivityUpdate.Name = "butlvActivityUpdate"
        Me.butlvActivityUpdate.Size = New System.Drawing.Size(68, 23)
        Me.butlvActivityUpdate.TabIndex = 320
        Me.butlvActivityUpdate.Text = "Update"
        Me.butlvActivityUpdate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.butlvActivityUpdate, "Update Selected Activities With New Information")
        Me.butlvActivityUpdate.UseVisualStyleBackColor = True
        '
        'labImportActivityClient
        '
        Me.labImportActivityClient.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labImportActivityClient.Location = New System.Drawing.Point(139, 4)
        Me.labImportActivityClient.Name = "labImportActivityClient"
        Me.labImportActivityClient.Size = New System.Drawing.Size(132, 39)
        Me.labImportActivityClient.TabIndex = 319
        '
        'butLkupPatient
        '
        Me.butLkupPatient.Image = CType(resources.GetObject("butLkupPatient.Image"), System.Drawing.Image)
        Me.butLkupPatient.Location = New System.Drawing.Point(107, 0)
        Me.butLkupPatient.Name = "butLkupPatient"
        Me.butLkupPatient.Size = New System.Drawing.Size(26, 23)
        Me.butLkupPatient.TabIndex = 317
        Me.butLkupPatient.UseVisualStyleBackColor = True
        '
        'tbImportActivityClient
        '
        Me.tbImportActivityClient.Location = New System.Drawing.Point(55, 3)
        Me.tbImportActivityClient.Name = "tbImportActivityClient"
        Me.tbImportActivityClient.Size = New System.Drawing.Size(55, 20)
        Me.tbImportActivityClient.TabIndex = 316
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(11, 10)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(40, 13)
        Me.Label8.TabIndex = 318
        Me.Label8.Text = "Patient"
        '
        'combImportActivityActivity
        '
        Me.combImportActivityActivity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combImportActivityActivity.FormattingEnabled = True
        Me.combImportActivityActivity.Location = New System.Drawing.Point(330, 25)
        Me.combImportActivityActivity.Name = "combImportActivityActivity"
        Me.combImportActivityActivity.Size = New System.Drawing.Size(118, 21)
        Me.combImportActivityActivity.TabIndex = 33
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(283, 33)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 13)
        Me.Label5.TabIndex = 32
        Me.Label5.Text = "Activity"
        '
        'combImportActivityProvider
        '
        Me.combImportActivityProvider.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combImportActivityProvider.FormattingEnabled = True
        Me.combImportActivityProvider.Location = New System.Drawing.Point(330, 3)
        Me.combImportActivityProvider.Name = "combImportActivityProvider"
        Me.combImportActivityProvider.Size = New System.Drawing.Size(118, 21)
        Me.combImportActivityProvider.TabIndex = 31
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(278, 11)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(46, 13)
        Me.Label6.TabIndex = 30
        Me.Label6.Text = "Provider"
        '
        'tpImportChargesLog
        '
        Me.tpImportChargesLog.Location = New System.Drawing.Point(4, 25)
        Me.tpImportChargesLog.Name = "tpImportChargesLog"
        Me.tpImportChargesLog.Padding = New System.Windows.Forms.Padding(3)
        Me.tpImportChargesLog.Size = New System.Drawing.Size(655, 358)
        Me.tpImportChargesLog.TabIndex = 1
        Me.tpImportChargesLog.Text = "Log"
        Me.tpImportChargesLog.UseVisualStyleBackColor = True
        '
        'tpImportGeneralContacts
        '
        Me.tpImportGeneralContacts.Controls.Add(Me.splitImportGeneralContact)
        Me.tpImportGeneralContacts.Location = New System.Drawing.Point(4, 22)
        Me.tpImportGeneralContacts.Name = "tpImportGeneralContacts"
        Me.tpImportGeneralContacts.Size = New System.Drawing.Size(673, 397)
        Me.tpImportGeneralContacts.TabIndex = 1
        Me.tpImportGeneralContacts.Text = "General Contacts"
        Me.tpImportGeneralContacts.UseVisualStyleBackColor = True
        '
        'splitImportGeneralContact
        '
        Me.splitImportGeneralContact.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.splitImportGeneralContact.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitImportGeneralContact.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splitImportGeneralContact.Location = New System.Drawing.Point(0, 0)
        Me.splitImportGeneralContact.Name = "splitImportGeneralContact"
        Me.splitImportGeneralContact.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitImportGeneralContact.Panel1
        '
        Me.splitImportGeneralContact.Panel1.Controls.Add(Me.butImportGeneralContactLoad)
        Me.splitImportGeneralContact.Panel1.Controls.Add(Me.butImportGeneralContactBrowse)
        Me.splitImportGeneralContact.Panel1.Controls.Add(Me.Label18)
        Me.splitImportGeneralContact.Panel1.Controls.Add(Me.tbImportGeneralContactFile)
        '
        'splitImportGeneralContact.Panel2
        '
        Me.splitImportGeneralContact.Panel2.Controls.Add(Me.splitImportGeneralContactBottom)
        Me.splitImportGeneralContact.Size = New System.Drawing.Size(673, 397)
        Me.splitImportGeneralContact.SplitterDistance = 37
        Me.splitImportGeneralContact.TabIndex = 1
        '
        'butImportGeneralContactLoad
        '
        Me.butImportGeneralContactLoad.Image = CType(resources.GetObject("butImportGeneralContactLoad.Image"), System.Drawing.Image)
        Me.butImportGeneralContactLoad.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butImportGeneralContactLoad.Location = New System.Drawing.Point(557, 3)
        Me.butImportGeneralContactLoad.Name = "butImportGeneralContactLoad"
        Me.butImportGeneralContactLoad.Size = New System.Drawing.Size(76, 24)
        Me.butImportGeneralContactLoad.TabIndex = 6
        Me.butImportGeneralContactLoad.Text = "Load"
        Me.butImportGeneralContactLoad.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.butImportGeneralContactLoad, "Load Import File Into Temporary Table")
        Me.butImportGeneralContactLoad.UseVisualStyleBackColor = True
        '
        'butImportGeneralContactBrowse
        '
        Me.butImportGeneralContactBrowse.Image = CType(resources.GetObject("butImportGeneralContactBrowse.Image"), System.Drawing.Image)
        Me.butImportGeneralContactBrowse.Location = New System.Drawing.Point(521, 1)
        Me.butImportGeneralContactBrowse.Name = "butImportGeneralContactBrowse"
        Me.butImportGeneralContactBrowse.Size = New System.Drawing.Size(30, 26)
        Me.butImportGeneralContactBrowse.TabIndex = 5
        Me.butImportGeneralContactBrowse.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(5, 14)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(55, 13)
        Me.Label18.TabIndex = 1
        Me.Label18.Text = "Import File"
        '
        'tbImportGeneralContactFile
        '
        Me.tbImportGeneralContactFile.Location = New System.Drawing.Point(66, 7)
        Me.tbImportGeneralContactFile.Name = "tbImportGeneralContactFile"
        Me.tbImportGeneralContactFile.Size = New System.Drawing.Size(458, 20)
        Me.tbImportGeneralContactFile.TabIndex = 0
        '
        'splitImportGeneralContactBottom
        '
        Me.splitImportGeneralContactBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.splitImportGeneralContactBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitImportGeneralContactBottom.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.splitImportGeneralContactBottom.IsSplitterFixed = True
        Me.splitImportGeneralContactBottom.Location = New System.Drawing.Point(0, 0)
        Me.splitImportGeneralContactBottom.Name = "splitImportGeneralContactBottom"
        Me.splitImportGeneralContactBottom.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitImportGeneralContactBottom.Panel1
        '
        Me.splitImportGeneralContactBottom.Panel1.Controls.Add(Me.lvImportGeneralContact)
        '
        'splitImportGeneralContactBottom.Panel2
        '
        Me.splitImportGeneralContactBottom.Panel2.Controls.Add(Me.butImportGeneralContactImport)
        Me.splitImportGeneralContactBottom.Panel2.Controls.Add(Me.butlvGeneralContact)
        Me.splitImportGeneralContactBottom.Panel2.Controls.Add(Me.combImportGeneralContactType)
        Me.splitImportGeneralContactBottom.Panel2.Controls.Add(Me.Label21)
        Me.splitImportGeneralContactBottom.Panel2.Controls.Add(Me.combImportGeneralContactCategory)
        Me.splitImportGeneralContactBottom.Panel2.Controls.Add(Me.Label22)
        Me.splitImportGeneralContactBottom.Size = New System.Drawing.Size(673, 356)
        Me.splitImportGeneralContactBottom.SplitterDistance = 302
        Me.splitImportGeneralContactBottom.TabIndex = 0
        '
        'lvImportGeneralContact
        '
        Me.lvImportGeneralContact.ContextMenuStrip = Me.cmsLVActivity
        Me.lvImportGeneralContact.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvImportGeneralContact.Location = New System.Drawing.Point(0, 0)
        Me.lvImportGeneralContact.Name = "lvImportGeneralContact"
        Me.lvImportGeneralContact.Size = New System.Drawing.Size(669, 298)
        Me.lvImportGeneralContact.SmallImageList = Me.ImageList1
        Me.lvImportGeneralContact.TabIndex = 0
        Me.lvImportGeneralContact.UseCompatibleStateImageBehavior = False
        '
        'butImportGeneralContactImport
        '
        Me.butImportGeneralContactImport.Image = CType(resources.GetObject("butImportGeneralContactImport.Image"), System.Drawing.Image)
        Me.butImportGeneralContactImport.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butImportGeneralContactImport.Location = New System.Drawing.Point(566, 19)
        Me.butImportGeneralContactImport.Name = "butImportGeneralContactImport"
        Me.butImportGeneralContactImport.Size = New System.Drawing.Size(76, 23)
        Me.butImportGeneralContactImport.TabIndex = 321
        Me.butImportGeneralContactImport.Text = "Import"
        Me.ToolTip1.SetToolTip(Me.butImportGeneralContactImport, "Adds Selected Records To CareManagerPro")
        Me.butImportGeneralContactImport.UseVisualStyleBackColor = True
        '
        'butlvGeneralContact
        '
        Me.butlvGeneralContact.Image = CType(resources.GetObject("butlvGeneralContact.Image"), System.Drawing.Image)
        Me.butlvGeneralContact.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butlvGeneralContact.Location = New System.Drawing.Point(373, 3)
        Me.butlvGeneralContact.Name = "butlvGeneralContact"
        Me.butlvGeneralContact.Size = New System.Drawing.Size(68, 23)
        Me.butlvGeneralContact.TabIndex = 320
        Me.butlvGeneralContact.Text = "Update"
        Me.butlvGeneralContact.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.butlvGeneralContact, "Update Selected Activities With New Information")
        Me.butlvGeneralContact.UseVisualStyleBackColor = True
        '
        'combImportGeneralContactType
        '
        Me.combImportGeneralContactType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combImportGeneralContactType.FormattingEnabled = True
        Me.combImportGeneralContactType.Location = New System.Drawing.Point(238, 3)
        Me.combImportGeneralContactType.Name = "combImportGeneralContactType"
        Me.combImportGeneralContactType.Size = New System.Drawing.Size(118, 21)
        Me.combImportGeneralContactType.TabIndex = 33
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(191, 11)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(31, 13)
        Me.Label21.TabIndex = 32
        Me.Label21.Text = "Type"
        '
        'combImportGeneralContactCategory
        '
        Me.combImportGeneralContactCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combImportGeneralContactCategory.FormattingEnabled = True
        Me.combImportGeneralContactCategory.Location = New System.Drawing.Point(57, 3)
        Me.combImportGeneralContactCategory.Name = "combImportGeneralContactCategory"
        Me.combImportGeneralContactCategory.Size = New System.Drawing.Size(118, 21)
        Me.combImportGeneralContactCategory.TabIndex = 31
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(5, 11)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(49, 13)
        Me.Label22.TabIndex = 30
        Me.Label22.Text = "Category"
        '
        'tpImportResponsibleParty
        '
        Me.tpImportResponsibleParty.Controls.Add(Me.SplitContainer1)
        Me.tpImportResponsibleParty.Location = New System.Drawing.Point(4, 22)
        Me.tpImportResponsibleParty.Name = "tpImportResponsibleParty"
        Me.tpImportResponsibleParty.Size = New System.Drawing.Size(673, 397)
        Me.tpImportResponsibleParty.TabIndex = 2
        Me.tpImportResponsibleParty.Text = "Responsible Party"
        Me.tpImportResponsibleParty.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.butImportRPLoad)
        Me.SplitContainer1.Panel1.Controls.Add(Me.butBrowseImportRP)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label14)
        Me.SplitContainer1.Panel1.Controls.Add(Me.tbImportRPFile)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(673, 397)
        Me.SplitContainer1.SplitterDistance = 37
        Me.SplitContainer1.TabIndex = 2
        '
        'butImportRPLoad
        '
        Me.butImportRPLoad.Image = CType(resources.GetObject("butImportRPLoad.Image"), System.Drawing.Image)
        Me.butImportRPLoad.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butImportRPLoad.Location = New System.Drawing.Point(557, 3)
        Me.butImportRPLoad.Name = "butImportRPLoad"
        Me.butImportRPLoad.Size = New System.Drawing.Size(76, 24)
        Me.butImportRPLoad.TabIndex = 6
        Me.butImportRPLoad.Text = "Load"
        Me.butImportRPLoad.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.butImportRPLoad, "Load Import File Into Temporary Table")
        Me.butImportRPLoad.UseVisualStyleBackColor = True
        '
        'butBrowseImportRP
        '
        Me.butBrowseImportRP.Image = CType(resources.GetObject("butBrowseImportRP.Image"), System.Drawing.Image)
        Me.butBrowseImportRP.Location = New System.Drawing.Point(521, 1)
        Me.butBrowseImportRP.Name = "butBrowseImportRP"
        Me.butBrowseImportRP.Size = New System.Drawing.Size(30, 26)
        Me.butBrowseImportRP.TabIndex = 5
        Me.butBrowseImportRP.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(5, 14)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(55, 13)
        Me.Label14.TabIndex = 1
        Me.Label14.Text = "Import File"
        '
        'tbImportRPFile
        '
        Me.tbImportRPFile.Location = New System.Drawing.Point(66, 7)
        Me.tbImportRPFile.Name = "tbImportRPFile"
        Me.tbImportRPFile.Size = New System.Drawing.Size(458, 20)
        Me.tbImportRPFile.TabIndex = 0
        '
        'SplitContainer2
        '
        Me.SplitContainer2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.lvImportRP)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.butImportRPImport)
        Me.SplitContainer2.Panel2.Controls.Add(Me.butlvImportRPUpdate)
        Me.SplitContainer2.Panel2.Controls.Add(Me.combImportRPType)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Label15)
        Me.SplitContainer2.Size = New System.Drawing.Size(673, 356)
        Me.SplitContainer2.SplitterDistance = 302
        Me.SplitContainer2.TabIndex = 0
        '
        'lvImportRP
        '
        Me.lvImportRP.ContextMenuStrip = Me.cmsLVActivity
        Me.lvImportRP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvImportRP.Location = New System.Drawing.Point(0, 0)
        Me.lvImportRP.Name = "lvImportRP"
        Me.lvImportRP.Size = New System.Drawing.Size(669, 298)
        Me.lvImportRP.SmallImageList = Me.ImageList1
        Me.lvImportRP.TabIndex = 0
        Me.lvImportRP.UseCompatibleStateImageBehavior = False
        '
        'butImportRPImport
        '
        Me.butImportRPImport.Image = CType(resources.GetObject("butImportRPImport.Image"), System.Drawing.Image)
        Me.butImportRPImport.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butImportRPImport.Location = New System.Drawing.Point(566, 19)
        Me.butImportRPImport.Name = "butImportRPImport"
        Me.butImportRPImport.Size = New System.Drawing.Size(76, 23)
        Me.butImportRPImport.TabIndex = 321
        Me.butImportRPImport.Text = "Import"
        Me.ToolTip1.SetToolTip(Me.butImportRPImport, "Adds Selected Records To CareManagerPro")
        Me.butImportRPImport.UseVisualStyleBackColor = True
        '
        'butlvImportRPUpdate
        '
        Me.butlvImportRPUpdate.Image = CType(resources.GetObject("butlvImportRPUpdate.Image"), System.Drawing.Image)
        Me.butlvImportRPUpdate.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butlvImportRPUpdate.Location = New System.Drawing.Point(199, 3)
        Me.butlvImportRPUpdate.Name = "butlvImportRPUpdate"
        Me.butlvImportRPUpdate.Size = New System.Drawing.Size(68, 23)
        Me.butlvImportRPUpdate.TabIndex = 320
        Me.butlvImportRPUpdate.Text = "Update"
        Me.butlvImportRPUpdate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.butlvImportRPUpdate, "Update Selected Activities With New Information")
        Me.butlvImportRPUpdate.UseVisualStyleBackColor = True
        '
        'combImportRPType
        '
        Me.combImportRPType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combImportRPType.FormattingEnabled = True
        Me.combImportRPType.Location = New System.Drawing.Point(64, 3)
        Me.combImportRPType.Name = "combImportRPType"
        Me.combImportRPType.Size = New System.Drawing.Size(118, 21)
        Me.combImportRPType.TabIndex = 33
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(17, 11)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(31, 13)
        Me.Label15.TabIndex = 32
        Me.Label15.Text = "Type"
        '
        'tpExport
        '
        Me.tpExport.Controls.Add(Me.tcExport)
        Me.tpExport.Location = New System.Drawing.Point(4, 22)
        Me.tpExport.Name = "tpExport"
        Me.tpExport.Padding = New System.Windows.Forms.Padding(3)
        Me.tpExport.Size = New System.Drawing.Size(687, 429)
        Me.tpExport.TabIndex = 1
        Me.tpExport.Text = "Export"
        Me.tpExport.UseVisualStyleBackColor = True
        '
        'tcExport
        '
        Me.tcExport.Controls.Add(Me.tpExportGeneralContacts)
        Me.tcExport.Controls.Add(Me.tpExportResponsibleParty)
        Me.tcExport.Controls.Add(Me.tpClients)
        Me.tcExport.Controls.Add(Me.tpClientContacts)
        Me.tcExport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcExport.Location = New System.Drawing.Point(3, 3)
        Me.tcExport.Name = "tcExport"
        Me.tcExport.SelectedIndex = 0
        Me.tcExport.Size = New System.Drawing.Size(681, 423)
        Me.tcExport.TabIndex = 0
        '
        'tpExportGeneralContacts
        '
        Me.tpExportGeneralContacts.Controls.Add(Me.cbOnlyEmailGC)
        Me.tpExportGeneralContacts.Controls.Add(Me.combCategoryGC)
        Me.tpExportGeneralContacts.Controls.Add(Me.Label13)
        Me.tpExportGeneralContacts.Controls.Add(Me.cbAutoOpenGC)
        Me.tpExportGeneralContacts.Controls.Add(Me.cbIncludeInactiveGC)
        Me.tpExportGeneralContacts.Controls.Add(Me.combExportFormatGeneralContacts)
        Me.tpExportGeneralContacts.Controls.Add(Me.Label9)
        Me.tpExportGeneralContacts.Controls.Add(Me.butExportGeneralContacts)
        Me.tpExportGeneralContacts.Controls.Add(Me.butBrowseExportGeneralContacts)
        Me.tpExportGeneralContacts.Controls.Add(Me.Label10)
        Me.tpExportGeneralContacts.Controls.Add(Me.tbExportFolderGeneralContacts)
        Me.tpExportGeneralContacts.Location = New System.Drawing.Point(4, 22)
        Me.tpExportGeneralContacts.Name = "tpExportGeneralContacts"
        Me.tpExportGeneralContacts.Padding = New System.Windows.Forms.Padding(3)
        Me.tpExportGeneralContacts.Size = New System.Drawing.Size(673, 397)
        Me.tpExportGeneralContacts.TabIndex = 0
        Me.tpExportGeneralContacts.Text = "General Contacts"
        Me.tpExportGeneralContacts.UseVisualStyleBackColor = True
        '
        'combCategoryGC
        '
        Me.combCategoryGC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combCategoryGC.DropDownWidth = 140
        Me.combCategoryGC.FormattingEnabled = True
        Me.combCategoryGC.Items.AddRange(New Object() {"<ALL>", "ATTORNEY", "EMPLOYER", "FACILITY", "GENERAL", "HOSPITAL", "INSURANCE", "PHARMACY", "PHYSICIAN", "REFERRAL SOURCE"})
        Me.combCategoryGC.Location = New System.Drawing.Point(94, 55)
        Me.combCategoryGC.Name = "combCategoryGC"
        Me.combCategoryGC.Size = New System.Drawing.Size(118, 21)
        Me.combCategoryGC.TabIndex = 45
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(5, 58)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(49, 13)
        Me.Label13.TabIndex = 44
        Me.Label13.Text = "Category"
        '
        'cbAutoOpenGC
        '
        Me.cbAutoOpenGC.AutoSize = True
        Me.cbAutoOpenGC.Location = New System.Drawing.Point(303, 32)
        Me.cbAutoOpenGC.Name = "cbAutoOpenGC"
        Me.cbAutoOpenGC.Size = New System.Drawing.Size(129, 17)
        Me.cbAutoOpenGC.TabIndex = 43
        Me.cbAutoOpenGC.Text = "Open File After Export"
        Me.cbAutoOpenGC.UseVisualStyleBackColor = True
        '
        'cbIncludeInactiveGC
        '
        Me.cbIncludeInactiveGC.AutoSize = True
        Me.cbIncludeInactiveGC.Location = New System.Drawing.Point(94, 32)
        Me.cbIncludeInactiveGC.Name = "cbIncludeInactiveGC"
        Me.cbIncludeInactiveGC.Size = New System.Drawing.Size(102, 17)
        Me.cbIncludeInactiveGC.TabIndex = 42
        Me.cbIncludeInactiveGC.Text = "Include Inactive"
        Me.cbIncludeInactiveGC.UseVisualStyleBackColor = True
        '
        'combExportFormatGeneralContacts
        '
        Me.combExportFormatGeneralContacts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combExportFormatGeneralContacts.DropDownWidth = 140
        Me.combExportFormatGeneralContacts.FormattingEnabled = True
        Me.combExportFormatGeneralContacts.Items.AddRange(New Object() {"CSV (Generic)"})
        Me.combExportFormatGeneralContacts.Location = New System.Drawing.Point(94, 6)
        Me.combExportFormatGeneralContacts.Name = "combExportFormatGeneralContacts"
        Me.combExportFormatGeneralContacts.Size = New System.Drawing.Size(118, 21)
        Me.combExportFormatGeneralContacts.TabIndex = 31
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(5, 9)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 13)
        Me.Label9.TabIndex = 30
        Me.Label9.Text = "Export Format"
        '
        'butExportGeneralContacts
        '
        Me.butExportGeneralContacts.Image = CType(resources.GetObject("butExportGeneralContacts.Image"), System.Drawing.Image)
        Me.butExportGeneralContacts.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butExportGeneralContacts.Location = New System.Drawing.Point(564, 2)
        Me.butExportGeneralContacts.Name = "butExportGeneralContacts"
        Me.butExportGeneralContacts.Size = New System.Drawing.Size(76, 24)
        Me.butExportGeneralContacts.TabIndex = 29
        Me.butExportGeneralContacts.Text = "Export"
        Me.butExportGeneralContacts.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.butExportGeneralContacts.UseVisualStyleBackColor = True
        '
        'butBrowseExportGeneralContacts
        '
        Me.butBrowseExportGeneralContacts.Image = CType(resources.GetObject("butBrowseExportGeneralContacts.Image"), System.Drawing.Image)
        Me.butBrowseExportGeneralContacts.Location = New System.Drawing.Point(528, 0)
        Me.butBrowseExportGeneralContacts.Name = "butBrowseExportGeneralContacts"
        Me.butBrowseExportGeneralContacts.Size = New System.Drawing.Size(30, 26)
        Me.butBrowseExportGeneralContacts.TabIndex = 28
        Me.butBrowseExportGeneralContacts.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(228, 13)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(69, 13)
        Me.Label10.TabIndex = 27
        Me.Label10.Text = "Export Folder"
        '
        'tbExportFolderGeneralContacts
        '
        Me.tbExportFolderGeneralContacts.Location = New System.Drawing.Point(303, 6)
        Me.tbExportFolderGeneralContacts.Name = "tbExportFolderGeneralContacts"
        Me.tbExportFolderGeneralContacts.Size = New System.Drawing.Size(228, 20)
        Me.tbExportFolderGeneralContacts.TabIndex = 26
        '
        'tpExportResponsibleParty
        '
        Me.tpExportResponsibleParty.Controls.Add(Me.cbOnlyEmailRP)
        Me.tpExportResponsibleParty.Controls.Add(Me.cbAutoOpenRP)
        Me.tpExportResponsibleParty.Controls.Add(Me.cbIncludeInactiveRP)
        Me.tpExportResponsibleParty.Controls.Add(Me.combExportFormatRP)
        Me.tpExportResponsibleParty.Controls.Add(Me.Label11)
        Me.tpExportResponsibleParty.Controls.Add(Me.butExportRP)
        Me.tpExportResponsibleParty.Controls.Add(Me.butBrowseExportFileRP)
        Me.tpExportResponsibleParty.Controls.Add(Me.Label12)
        Me.tpExportResponsibleParty.Controls.Add(Me.tbExportFolderRP)
        Me.tpExportResponsibleParty.Location = New System.Drawing.Point(4, 22)
        Me.tpExportResponsibleParty.Name = "tpExportResponsibleParty"
        Me.tpExportResponsibleParty.Padding = New System.Windows.Forms.Padding(3)
        Me.tpExportResponsibleParty.Size = New System.Drawing.Size(673, 397)
        Me.tpExportResponsibleParty.TabIndex = 1
        Me.tpExportResponsibleParty.Text = "Responsible Party"
        Me.tpExportResponsibleParty.UseVisualStyleBackColor = True
        '
        'cbAutoOpenRP
        '
        Me.cbAutoOpenRP.AutoSize = True
        Me.cbAutoOpenRP.Location = New System.Drawing.Point(303, 33)
        Me.cbAutoOpenRP.Name = "cbAutoOpenRP"
        Me.cbAutoOpenRP.Size = New System.Drawing.Size(129, 17)
        Me.cbAutoOpenRP.TabIndex = 41
        Me.cbAutoOpenRP.Text = "Open File After Export"
        Me.cbAutoOpenRP.UseVisualStyleBackColor = True
        '
        'cbIncludeInactiveRP
        '
        Me.cbIncludeInactiveRP.AutoSize = True
        Me.cbIncludeInactiveRP.Location = New System.Drawing.Point(94, 33)
        Me.cbIncludeInactiveRP.Name = "cbIncludeInactiveRP"
        Me.cbIncludeInactiveRP.Size = New System.Drawing.Size(102, 17)
        Me.cbIncludeInactiveRP.TabIndex = 40
        Me.cbIncludeInactiveRP.Text = "Include Inactive"
        Me.cbIncludeInactiveRP.UseVisualStyleBackColor = True
        '
        'combExportFormatRP
        '
        Me.combExportFormatRP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combExportFormatRP.DropDownWidth = 140
        Me.combExportFormatRP.FormattingEnabled = True
        Me.combExportFormatRP.Items.AddRange(New Object() {"CSV (Generic)"})
        Me.combExportFormatRP.Location = New System.Drawing.Point(94, 6)
        Me.combExportFormatRP.Name = "combExportFormatRP"
        Me.combExportFormatRP.Size = New System.Drawing.Size(118, 21)
        Me.combExportFormatRP.TabIndex = 38
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(5, 9)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(72, 13)
        Me.Label11.TabIndex = 37
        Me.Label11.Text = "Export Format"
        '
        'butExportRP
        '
        Me.butExportRP.Image = CType(resources.GetObject("butExportRP.Image"), System.Drawing.Image)
        Me.butExportRP.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butExportRP.Location = New System.Drawing.Point(564, 2)
        Me.butExportRP.Name = "butExportRP"
        Me.butExportRP.Size = New System.Drawing.Size(76, 24)
        Me.butExportRP.TabIndex = 36
        Me.butExportRP.Text = "Export"
        Me.butExportRP.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.butExportRP.UseVisualStyleBackColor = True
        '
        'butBrowseExportFileRP
        '
        Me.butBrowseExportFileRP.Image = CType(resources.GetObject("butBrowseExportFileRP.Image"), System.Drawing.Image)
        Me.butBrowseExportFileRP.Location = New System.Drawing.Point(528, 0)
        Me.butBrowseExportFileRP.Name = "butBrowseExportFileRP"
        Me.butBrowseExportFileRP.Size = New System.Drawing.Size(30, 26)
        Me.butBrowseExportFileRP.TabIndex = 35
        Me.butBrowseExportFileRP.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(228, 13)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(69, 13)
        Me.Label12.TabIndex = 34
        Me.Label12.Text = "Export Folder"
        '
        'tbExportFolderRP
        '
        Me.tbExportFolderRP.Location = New System.Drawing.Point(303, 6)
        Me.tbExportFolderRP.Name = "tbExportFolderRP"
        Me.tbExportFolderRP.Size = New System.Drawing.Size(228, 20)
        Me.tbExportFolderRP.TabIndex = 33
        '
        'tpClients
        '
        Me.tpClients.Controls.Add(Me.cbOnlyEmailClient)
        Me.tpClients.Controls.Add(Me.cbAutoOpenClient)
        Me.tpClients.Controls.Add(Me.cbIncludeInactiveClient)
        Me.tpClients.Controls.Add(Me.combExportFormatClient)
        Me.tpClients.Controls.Add(Me.Label16)
        Me.tpClients.Controls.Add(Me.butExportClient)
        Me.tpClients.Controls.Add(Me.butBrowseFolderClient)
        Me.tpClients.Controls.Add(Me.Label17)
        Me.tpClients.Controls.Add(Me.tbExportFolderClient)
        Me.tpClients.Location = New System.Drawing.Point(4, 22)
        Me.tpClients.Name = "tpClients"
        Me.tpClients.Size = New System.Drawing.Size(673, 397)
        Me.tpClients.TabIndex = 2
        Me.tpClients.Text = "Clients"
        Me.tpClients.UseVisualStyleBackColor = True
        '
        'cbOnlyEmailClient
        '
        Me.cbOnlyEmailClient.AutoSize = True
        Me.cbOnlyEmailClient.Location = New System.Drawing.Point(94, 56)
        Me.cbOnlyEmailClient.Name = "cbOnlyEmailClient"
        Me.cbOnlyEmailClient.Size = New System.Drawing.Size(138, 17)
        Me.cbOnlyEmailClient.TabIndex = 5
        Me.cbOnlyEmailClient.Text = "Only Those With Emails"
        Me.cbOnlyEmailClient.UseVisualStyleBackColor = True
        '
        'cbAutoOpenClient
        '
        Me.cbAutoOpenClient.AutoSize = True
        Me.cbAutoOpenClient.Location = New System.Drawing.Point(303, 33)
        Me.cbAutoOpenClient.Name = "cbAutoOpenClient"
        Me.cbAutoOpenClient.Size = New System.Drawing.Size(129, 17)
        Me.cbAutoOpenClient.TabIndex = 6
        Me.cbAutoOpenClient.Text = "Open File After Export"
        Me.cbAutoOpenClient.UseVisualStyleBackColor = True
        '
        'cbIncludeInactiveClient
        '
        Me.cbIncludeInactiveClient.AutoSize = True
        Me.cbIncludeInactiveClient.Location = New System.Drawing.Point(94, 33)
        Me.cbIncludeInactiveClient.Name = "cbIncludeInactiveClient"
        Me.cbIncludeInactiveClient.Size = New System.Drawing.Size(102, 17)
        Me.cbIncludeInactiveClient.TabIndex = 4
        Me.cbIncludeInactiveClient.Text = "Include Inactive"
        Me.cbIncludeInactiveClient.UseVisualStyleBackColor = True
        '
        'combExportFormatClient
        '
        Me.combExportFormatClient.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combExportFormatClient.DropDownWidth = 140
        Me.combExportFormatClient.FormattingEnabled = True
        Me.combExportFormatClient.Items.AddRange(New Object() {"CSV (Generic)"})
        Me.combExportFormatClient.Location = New System.Drawing.Point(94, 6)
        Me.combExportFormatClient.Name = "combExportFormatClient"
        Me.combExportFormatClient.Size = New System.Drawing.Size(118, 21)
        Me.combExportFormatClient.TabIndex = 0
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(5, 9)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(72, 13)
        Me.Label16.TabIndex = 46
        Me.Label16.Text = "Export Format"
        '
        'butExportClient
        '
        Me.butExportClient.Image = CType(resources.GetObject("butExportClient.Image"), System.Drawing.Image)
        Me.butExportClient.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butExportClient.Location = New System.Drawing.Point(564, 2)
        Me.butExportClient.Name = "butExportClient"
        Me.butExportClient.Size = New System.Drawing.Size(76, 24)
        Me.butExportClient.TabIndex = 3
        Me.butExportClient.Text = "Export"
        Me.butExportClient.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.butExportClient.UseVisualStyleBackColor = True
        '
        'butBrowseFolderClient
        '
        Me.butBrowseFolderClient.Image = CType(resources.GetObject("butBrowseFolderClient.Image"), System.Drawing.Image)
        Me.butBrowseFolderClient.Location = New System.Drawing.Point(528, 0)
        Me.butBrowseFolderClient.Name = "butBrowseFolderClient"
        Me.butBrowseFolderClient.Size = New System.Drawing.Size(30, 26)
        Me.butBrowseFolderClient.TabIndex = 2
        Me.butBrowseFolderClient.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(228, 13)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(69, 13)
        Me.Label17.TabIndex = 43
        Me.Label17.Text = "Export Folder"
        '
        'tbExportFolderClient
        '
        Me.tbExportFolderClient.Location = New System.Drawing.Point(303, 6)
        Me.tbExportFolderClient.Name = "tbExportFolderClient"
        Me.tbExportFolderClient.Size = New System.Drawing.Size(228, 20)
        Me.tbExportFolderClient.TabIndex = 1
        '
        'tpClientContacts
        '
        Me.tpClientContacts.Controls.Add(Me.cbOnlyEmailCC)
        Me.tpClientContacts.Controls.Add(Me.cbAutoOpenCC)
        Me.tpClientContacts.Controls.Add(Me.cbIncludeInactiveCC)
        Me.tpClientContacts.Controls.Add(Me.combExportFormatCC)
        Me.tpClientContacts.Controls.Add(Me.Label19)
        Me.tpClientContacts.Controls.Add(Me.butExportCC)
        Me.tpClientContacts.Controls.Add(Me.butBrowseFolderCC)
        Me.tpClientContacts.Controls.Add(Me.Label20)
        Me.tpClientContacts.Controls.Add(Me.tbExportFolderCC)
        Me.tpClientContacts.Location = New System.Drawing.Point(4, 22)
        Me.tpClientContacts.Name = "tpClientContacts"
        Me.tpClientContacts.Size = New System.Drawing.Size(673, 397)
        Me.tpClientContacts.TabIndex = 3
        Me.tpClientContacts.Text = "Client Contacts"
        Me.tpClientContacts.UseVisualStyleBackColor = True
        '
        'cbOnlyEmailCC
        '
        Me.cbOnlyEmailCC.AutoSize = True
        Me.cbOnlyEmailCC.Location = New System.Drawing.Point(94, 56)
        Me.cbOnlyEmailCC.Name = "cbOnlyEmailCC"
        Me.cbOnlyEmailCC.Size = New System.Drawing.Size(138, 17)
        Me.cbOnlyEmailCC.TabIndex = 5
        Me.cbOnlyEmailCC.Text = "Only Those With Emails"
        Me.cbOnlyEmailCC.UseVisualStyleBackColor = True
        '
        'cbAutoOpenCC
        '
        Me.cbAutoOpenCC.AutoSize = True
        Me.cbAutoOpenCC.Location = New System.Drawing.Point(303, 33)
        Me.cbAutoOpenCC.Name = "cbAutoOpenCC"
        Me.cbAutoOpenCC.Size = New System.Drawing.Size(129, 17)
        Me.cbAutoOpenCC.TabIndex = 6
        Me.cbAutoOpenCC.Text = "Open File After Export"
        Me.cbAutoOpenCC.UseVisualStyleBackColor = True
        '
        'cbIncludeInactiveCC
        '
        Me.cbIncludeInactiveCC.AutoSize = True
        Me.cbIncludeInactiveCC.Location = New System.Drawing.Point(94, 33)
        Me.cbIncludeInactiveCC.Name = "cbIncludeInactiveCC"
        Me.cbIncludeInactiveCC.Size = New System.Drawing.Size(102, 17)
        Me.cbIncludeInactiveCC.TabIndex = 4
        Me.cbIncludeInactiveCC.Text = "Include Inactive"
        Me.cbIncludeInactiveCC.UseVisualStyleBackColor = True
        '
        'combExportFormatCC
        '
        Me.combExportFormatCC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combExportFormatCC.DropDownWidth = 140
        Me.combExportFormatCC.FormattingEnabled = True
        Me.combExportFormatCC.Items.AddRange(New Object() {"CSV (Generic)"})
        Me.combExportFormatCC.Location = New System.Drawing.Point(94, 6)
        Me.combExportFormatCC.Name = "combExportFormatCC"
        Me.combExportFormatCC.Size = New System.Drawing.Size(118, 21)
        Me.combExportFormatCC.TabIndex = 0
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(5, 9)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(72, 13)
        Me.Label19.TabIndex = 55
        Me.Label19.Text = "Export Format"
        '
        'butExportCC
        '
        Me.butExportCC.Image = CType(resources.GetObject("butExportCC.Image"), System.Drawing.Image)
        Me.butExportCC.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butExportCC.Location = New System.Drawing.Point(564, 2)
        Me.butExportCC.Name = "butExportCC"
        Me.butExportCC.Size = New System.Drawing.Size(76, 24)
        Me.butExportCC.TabIndex = 3
        Me.butExportCC.Text = "Export"
        Me.butExportCC.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.butExportCC.UseVisualStyleBackColor = True
        '
        'butBrowseFolderCC
        '
        Me.butBrowseFolderCC.Image = CType(resources.GetObject("butBrowseFolderCC.Image"), System.Drawing.Image)
        Me.butBrowseFolderCC.Location = New System.Drawing.Point(528, 0)
        Me.butBrowseFolderCC.Name = "butBrowseFolderCC"
        Me.butBrowseFolderCC.Size = New System.Drawing.Size(30, 26)
        Me.butBrowseFolderCC.TabIndex = 2
        Me.butBrowseFolderCC.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(228, 13)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(69, 13)
        Me.Label20.TabIndex = 52
        Me.Label20.Text = "Export Folder"
        '
        'tbExportFolderCC
        '
        Me.tbExportFolderCC.Location = New System.Drawing.Point(303, 6)
        Me.tbExportFolderCC.Name = "tbExportFolderCC"
        Me.tbExportFolderCC.Size = New System.Drawing.Size(228, 20)
        Me.tbExportFolderCC.TabIndex = 1
        '
        'cmsLVImportGeneralContact
        '
        Me.cmsLVImportGeneralContact.Name = "cmsContract"
        Me.cmsLVImportGeneralContact.Size = New System.Drawing.Size(61, 4)
        '
        'cmsLvImportRP
        '
        Me.cmsLvImportRP.Name = "cmsContract"
        Me.cmsLvImportRP.Size = New System.Drawing.Size(61, 4)
        '
        'cbOnlyEmailRP
        '
        Me.cbOnlyEmailRP.AutoSize = True
        Me.cbOnlyEmailRP.Location = New System.Drawing.Point(94, 56)
        Me.cbOnlyEmailRP.Name = "cbOnlyEmailRP"
        Me.cbOnlyEmailRP.Size = New System.Drawing.Size(138, 17)
        Me.cbOnlyEmailRP.TabIndex = 42
        Me.cbOnlyEmailRP.Text = "Only Those With Emails"
        Me.cbOnlyEmailRP.UseVisualStyleBackColor = True
        '
        'cbOnlyEmailGC
        '
        Me.cbOnlyEmailGC.AutoSize = True
        Me.cbOnlyEmailGC.Location = New System.Drawing.Point(94, 82)
        Me.cbOnlyEmailGC.Name = "cbOnlyEmailGC"
        Me.cbOnlyEmailGC.Size = New System.Drawing.Size(138, 17)
        Me.cbOnlyEmailGC.TabIndex = 46
        Me.cbOnlyEmailGC.Text = "Only Those With Emails"
        Me.cbOnlyEmailGC.UseVisualStyleBackColor = True
        '
        'ucSeltaNia
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.tcMain)
        Me.Name = "ucSeltaNia"
        Me.Size = New System.Drawing.Size(695, 455)
        Me.tcMain.ResumeLayout(False)
        Me.tpImport.ResumeLayout(False)
        Me.tcImport.ResumeLayout(False)
        Me.tpImportActivity.ResumeLayout(False)
        Me.tcImportActivity.ResumeLayout(False)
        Me.tpImportActivityProcess.ResumeLayout(False)
        Me.splitImportActivityProcess.Panel1.ResumeLayout(False)
        Me.splitImportActivityProcess.Panel1.PerformLayout()
        Me.splitImportActivityProcess.Panel2.ResumeLayout(False)
        CType(Me.splitImportActivityProcess, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitImportActivityProcess.ResumeLayout(False)
        Me.splitlvActivity.Panel1.ResumeLayout(False)
        Me.splitlvActivity.Panel2.ResumeLayout(False)
        Me.splitlvActivity.Panel2.PerformLayout()
        CType(Me.splitlvActivity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitlvActivity.ResumeLayout(False)
        Me.tpImportGeneralContacts.ResumeLayout(False)
        Me.splitImportGeneralContact.Panel1.ResumeLayout(False)
        Me.splitImportGeneralContact.Panel1.PerformLayout()
        Me.splitImportGeneralContact.Panel2.ResumeLayout(False)
        CType(Me.splitImportGeneralContact, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitImportGeneralContact.ResumeLayout(False)
        Me.splitImportGeneralContactBottom.Panel1.ResumeLayout(False)
        Me.splitImportGeneralContactBottom.Panel2.ResumeLayout(False)
        Me.splitImportGeneralContactBottom.Panel2.PerformLayout()
        CType(Me.splitImportGeneralContactBottom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitImportGeneralContactBottom.ResumeLayout(False)
        Me.tpImportResponsibleParty.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.tpExport.ResumeLayout(False)
        Me.tcExport.ResumeLayout(False)
        Me.tpExportGeneralContacts.ResumeLayout(False)
        Me.tpExportGeneralContacts.PerformLayout()
        Me.tpExportResponsibleParty.ResumeLayout(False)
        Me.tpExportResponsibleParty.PerformLayout()
        Me.tpClients.ResumeLayout(False)
        Me.tpClients.PerformLayout()
        Me.tpClientContacts.ResumeLayout(False)
        Me.tpClientContacts.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
