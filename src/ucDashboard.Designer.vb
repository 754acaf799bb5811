<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucDashboard
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucDashboard))
        Me.tcMain = New System.Windows.Forms.TabControl()
        Me.tpFinancial = New System.Windows.Forms.TabPage()
        Me.splitFinancial = New System.Windows.Forms.SplitContainer()
        Me.butAgingCustomize = New System.Windows.Forms.Button()
        Me.combAgingFormat = New System.Windows.Forms.ComboBox()
        Me.cbFinancialIndividual = New System.Windows.Forms.CheckBox()
        Me.rbFinancialSelected = New System.Windows.Forms.RadioButton()
        Me.rbFinancialAll = New System.Windows.Forms.RadioButton()
        Me.combFinancialType = New System.Windows.Forms.ComboBox()
        Me.combFinancialDates = New System.Windows.Forms.ComboBox()
        Me.butFinancialRefresh = New System.Windows.Forms.Button()
        Me.ilButtons = New System.Windows.Forms.ImageList(Me.components)
        Me.labFinancialLkup = New System.Windows.Forms.Label()
        Me.butFinancialLkup = New System.Windows.Forms.Button()
        Me.tbFinancialLkup = New System.Windows.Forms.TextBox()
        Me.labFinancialTypeLkup = New System.Windows.Forms.Label()
        Me.splitFinancialDisplay = New System.Windows.Forms.SplitContainer()
        Me.tcFinancial = New System.Windows.Forms.TabControl()
        Me.tpAging = New System.Windows.Forms.TabPage()
        Me.splitlvAging = New System.Windows.Forms.SplitContainer()
        Me.lvAging = New System.Windows.Forms.ListView()
        Me.cmsLVAging = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.lvAgingTotal = New System.Windows.Forms.ListView()
        Me.tpTotals = New System.Windows.Forms.TabPage()
        Me.splitlvTotals = New System.Windows.Forms.SplitContainer()
        Me.lvTotals = New System.Windows.Forms.ListView()
        Me.lvTotalsTotal = New System.Windows.Forms.ListView()
        Me.panelAgingSetup = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lvIntervals = New System.Windows.Forms.ListView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbEndingDay = New System.Windows.Forms.TextBox()
        Me.tbFormatName = New System.Windows.Forms.TextBox()
        Me.flpFormatButtons = New System.Windows.Forms.FlowLayoutPanel()
        Me.butCustomizeSave = New System.Windows.Forms.Button()
        Me.butCustomizeUndo = New System.Windows.Forms.Button()
        Me.butCustomizeNew = New System.Windows.Forms.Button()
        Me.butCustomizeRemove = New System.Windows.Forms.Button()
        Me.butCloseCustomize = New System.Windows.Forms.Button()
        Me.butDashboardFinancialCustomizeHelp = New System.Windows.Forms.Button()
        Me.cmsLVTotals = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ucdFinancialEnd = New SeltaNia.ucDate()
        Me.ucdFinancialStart = New SeltaNia.ucDate()
        Me.tcMain.SuspendLayout()
        Me.tpFinancial.SuspendLayout()
        CType(Me.splitFinancial, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitFinancial.Panel1.SuspendLayout()
        Me.splitFinancial.Panel2.SuspendLayout()
        Me.splitFinancial.SuspendLayout()
        CType(Me.splitFinancialDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitFinancialDisplay.Panel1.SuspendLayout()
        Me.splitFinancialDisplay.Panel2.SuspendLayout()
        Me.splitFinancialDisplay.SuspendLayout()
        Me.tcFinancial.SuspendLayout()
        Me.tpAging.SuspendLayout()
        CType(Me.splitlvAging, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitlvAging.Panel1.SuspendLayout()
        Me.splitlvAging.Panel2.SuspendLayout()
        Me.splitlvAging.SuspendLayout()
        Me.tpTotals.SuspendLayout()
        CType(Me.splitlvTotals, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitlvTotals.Panel1.SuspendLayout()
        Me.splitlvTotals.Panel2.SuspendLayout()
        Me.splitlvTotals.SuspendLayout()
        Me.panelAgingSetup.SuspendLayout()
        Me.flpFormatButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'tcMain
        '
        Me.tcMain.Controls.Add(Me.tpFinancial)
        Me.tcMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcMain.Location = New System.Drawing.Point(0, 0)
        Me.tcMain.Name = "tcMain"
        Me.tcMain.SelectedIndex = 0
        Me.tcMain.Size = New System.Drawing.Size(684, 454)
        Me.tcMain.TabIndex = 1
        '
        'tpFinancial
        '
        Me.tpFinancial.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tpFinancial.Controls.Add(Me.splitFinancial)
        Me.tpFinancial.Location = New System.Drawing.Point(4, 22)
        Me.tpFinancial.Name = "tpFinancial"
        Me.tpFinancial.Padding = New System.Windows.Forms.Padding(3)
        Me.tpFinancial.Size = New System.Drawing.Size(676, 428)
        Me.tpFinancial.TabIndex = 0
        Me.tpFinancial.Text = "Financial"
        Me.tpFinancial.UseVisualStyleBackColor = True
        '
        'splitFinancial
        '
        Me.splitFinancial.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.splitFinancial.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitFinancial.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splitFinancial.Location = New System.Drawing.Point(3, 3)
        Me.splitFinancial.Name = "splitFinancial"
        Me.splitFinancial.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitFinancial.Panel1
        '
        Me.splitFinancial.Panel1.Controls.Add(Me.butAgingCustomize)
        Me.splitFinancial.Panel1.Controls.Add(Me.combAgingFormat)
        Me.splitFinancial.Panel1.Controls.Add(Me.cbFinancialIndividual)
        Me.splitFinancial.Panel1.Controls.Add(Me.rbFinancialSelected)
        Me.splitFinancial.Panel1.Controls.Add(Me.rbFinancialAll)
        Me.splitFinancial.Panel1.Controls.Add(Me.combFinancialType)
        Me.splitFinancial.Panel1.Controls.Add(Me.combFinancialDates)
        Me.splitFinancial.Panel1.Controls.Add(Me.butFinancialRefresh)
        Me.splitFinancial.Panel1.Controls.Add(Me.ucdFinancialEnd)
        Me.splitFinancial.Panel1.Controls.Add(Me.labFinancialLkup)
        Me.splitFinancial.Panel1.Controls.Add(Me.ucdFinancialStart)
        Me.splitFinancial.Panel1.Controls.Add(Me.butFinancialLkup)
        Me.splitFinancial.Panel1.Controls.Add(Me.tbFinancialLkup)
        Me.splitFinancial.Panel1.Controls.Add(Me.labFinancialTypeLkup)
        '
        'splitFinancial.Panel2
        '
        Me.splitFinancial.Panel2.Controls.Add(Me.splitFinancialDisplay)
        Me.splitFinancial.Size = New System.Drawing.Size(666, 418)
        Me.splitFinancial.SplitterDistance = 62
        Me.splitFinancial.TabIndex = 0
        '
        'butAgingCustomize
        '
        Me.butAgingCustomize.Image = CType(resources.GetObject("butAgingCustomize.Image"), System.Drawing.Image)
        Me.butAgingCustomize.Location = New System.Drawing.Point(91, 31)
        Me.butAgingCustomize.Name = "butAgingCustomize"
        Me.butAgingCustomize.Size = New System.Drawing.Size(26, 23)
        Me.butAgingCustomize.TabIndex = 320
        Me.ToolTip1.SetToolTip(Me.butAgingCustomize, "Customize Aging Formats")
        Me.butAgingCustomize.UseVisualStyleBackColor = True
        '
        'combAgingFormat
        '
        Me.combAgingFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combAgingFormat.FormattingEnabled = True
        Me.combAgingFormat.Location = New System.Drawing.Point(4, 33)
        Me.combAgingFormat.Name = "combAgingFormat"
        Me.combAgingFormat.Size = New System.Drawing.Size(81, 21)
        Me.combAgingFormat.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.combAgingFormat, "Aging Formats")
        '
        'cbFinancialIndividual
        '
        Me.cbFinancialIndividual.AutoSize = True
        Me.cbFinancialIndividual.Location = New System.Drawing.Point(139, 34)
        Me.cbFinancialIndividual.Name = "cbFinancialIndividual"
        Me.cbFinancialIndividual.Size = New System.Drawing.Size(86, 17)
        Me.cbFinancialIndividual.TabIndex = 5
        Me.cbFinancialIndividual.Text = "By Individual"
        Me.cbFinancialIndividual.UseVisualStyleBackColor = True
        '
        'rbFinancialSelected
        '
        Me.rbFinancialSelected.AutoSize = True
        Me.rbFinancialSelected.Location = New System.Drawing.Point(215, 10)
        Me.rbFinancialSelected.Name = "rbFinancialSelected"
        Me.rbFinancialSelected.Size = New System.Drawing.Size(67, 17)
        Me.rbFinancialSelected.TabIndex = 4
        Me.rbFinancialSelected.Text = "Selected"
        Me.rbFinancialSelected.UseVisualStyleBackColor = True
        '
        'rbFinancialAll
        '
        Me.rbFinancialAll.AutoSize = True
        Me.rbFinancialAll.Checked = True
        Me.rbFinancialAll.Location = New System.Drawing.Point(125, 11)
        Me.rbFinancialAll.Name = "rbFinancialAll"
        Me.rbFinancialAll.Size = New System.Drawing.Size(36, 17)
        Me.rbFinancialAll.TabIndex = 3
        Me.rbFinancialAll.TabStop = True
        Me.rbFinancialAll.Text = "All"
        Me.rbFinancialAll.UseVisualStyleBackColor = True
        '
        'combFinancialType
        '
        Me.combFinancialType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combFinancialType.FormattingEnabled = True
        Me.combFinancialType.Items.AddRange(New Object() {"Clients", "Providers"})
        Me.combFinancialType.Location = New System.Drawing.Point(4, 8)
        Me.combFinancialType.Name = "combFinancialType"
        Me.combFinancialType.Size = New System.Drawing.Size(81, 21)
        Me.combFinancialType.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.combFinancialType, "Financial Type")
        '
        'combFinancialDates
        '
        Me.combFinancialDates.FormattingEnabled = True
        Me.combFinancialDates.Items.AddRange(New Object() {"All", "This Month", "Last Month", "This Year", "Last Year", "This Quarter", "Last Quarter", "Select"})
        Me.combFinancialDates.Location = New System.Drawing.Point(438, 3)
        Me.combFinancialDates.Name = "combFinancialDates"
        Me.combFinancialDates.Size = New System.Drawing.Size(87, 21)
        Me.combFinancialDates.TabIndex = 8
        '
        'butFinancialRefresh
        '
        Me.butFinancialRefresh.ImageKey = "refresh.ico"
        Me.butFinancialRefresh.ImageList = Me.ilButtons
        Me.butFinancialRefresh.Location = New System.Drawing.Point(630, 1)
        Me.butFinancialRefresh.Name = "butFinancialRefresh"
        Me.butFinancialRefresh.Size = New System.Drawing.Size(29, 22)
        Me.butFinancialRefresh.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.butFinancialRefresh, "Load Activities")
        Me.butFinancialRefresh.UseVisualStyleBackColor = True
        '
        'ilButtons
        '
        Me.ilButtons.ImageStream = CType(resources.GetObject("ilButtons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilButtons.TransparentColor = System.Drawing.Color.Transparent
        Me.ilButtons.Images.SetKeyName(0, "refresh.ico")
        Me.ilButtons.Images.SetKeyName(1, "stop.ico")
        '
        'labFinancialLkup
        '
        Me.labFinancialLkup.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labFinancialLkup.Location = New System.Drawing.Point(365, 27)
        Me.labFinancialLkup.Name = "labFinancialLkup"
        Me.labFinancialLkup.Size = New System.Drawing.Size(139, 22)
        Me.labFinancialLkup.TabIndex = 319
        '
        'butFinancialLkup
        '
        Me.butFinancialLkup.Enabled = False
        Me.butFinancialLkup.Image = CType(resources.GetObject("butFinancialLkup.Image"), System.Drawing.Image)
        Me.butFinancialLkup.Location = New System.Drawing.Point(342, 26)
        Me.butFinancialLkup.Name = "butFinancialLkup"
        Me.butFinancialLkup.Size = New System.Drawing.Size(26, 23)
        Me.butFinancialLkup.TabIndex = 7
        Me.butFinancialLkup.UseVisualStyleBackColor = True
        '
        'tbFinancialLkup
        '
        Me.tbFinancialLkup.Enabled = False
        Me.tbFinancialLkup.Location = New System.Drawing.Point(280, 29)
        Me.tbFinancialLkup.Name = "tbFinancialLkup"
        Me.tbFinancialLkup.Size = New System.Drawing.Size(56, 20)
        Me.tbFinancialLkup.TabIndex = 6
        '
        'labFinancialTypeLkup
        '
        Me.labFinancialTypeLkup.AutoSize = True
        Me.labFinancialTypeLkup.Location = New System.Drawing.Point(231, 35)
        Me.labFinancialTypeLkup.Name = "labFinancialTypeLkup"
        Me.labFinancialTypeLkup.Size = New System.Drawing.Size(46, 13)
        Me.labFinancialTypeLkup.TabIndex = 318
        Me.labFinancialTypeLkup.Text = "Provider"
        '
        'splitFinancialDisplay
        '
        Me.splitFinancialDisplay.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.splitFinancialDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitFinancialDisplay.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.splitFinancialDisplay.IsSplitterFixed = True
        Me.splitFinancialDisplay.Location = New System.Drawing.Point(0, 0)
        Me.splitFinancialDisplay.Name = "splitFinancialDisplay"
        Me.splitFinancialDisplay.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitFinancialDisplay.Panel1
        '
        Me.splitFinancialDisplay.Panel1.Controls.Add(Me.tcFinancial)
        '
        'splitFinancialDisplay.Panel2
        '
        Me.splitFinancialDisplay.Panel2.Controls.Add(Me.panelAgingSetup)
        Me.splitFinancialDisplay.Panel2Collapsed = True
        Me.splitFinancialDisplay.Size = New System.Drawing.Size(666, 352)
        Me.splitFinancialDisplay.SplitterDistance = 278
        Me.splitFinancialDisplay.TabIndex = 0
        '
        'tcFinancial
        '
        Me.tcFinancial.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.tcFinancial.Controls.Add(Me.tpAging)
        Me.tcFinancial.Controls.Add(Me.tpTotals)
        Me.tcFinancial.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcFinancial.Location = New System.Drawing.Point(0, 0)
        Me.tcFinancial.Name = "tcFinancial"
        Me.tcFinancial.SelectedIndex = 0
        Me.tcFinancial.Size = New System.Drawing.Size(662, 348)
        Me.tcFinancial.TabIndex = 1
        '
        'tpAging
        '
        Me.tpAging.Controls.Add(Me.splitlvAging)
        Me.tpAging.Location = New System.Drawing.Point(4, 25)
        Me.tpAging.Name = "tpAging"
        Me.tpAging.Padding = New System.Windows.Forms.Padding(3)
        Me.tpAging.Size = New System.Drawing.Size(654, 319)
        Me.tpAging.TabIndex = 0
        Me.tpAging.Text = "Aging"
        Me.tpAging.UseVisualStyleBackColor = True
        '
        'splitlvAging
        '
        Me.splitlvAging.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.splitlvAging.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitlvAging.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.splitlvAging.Location = New System.Drawing.Point(3, 3)
        Me.splitlvAging.Name = "splitlvAging"
        Me.splitlvAging.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitlvAging.Panel1
        '
        Me.splitlvAging.Panel1.Controls.Add(Me.lvAging)
        '
        'splitlvAging.Panel2
        '
        Me.splitlvAging.Panel2.Controls.Add(Me.lvAgingTotal)
        Me.splitlvAging.Size = New System.Drawing.Size(648, 313)
        Me.splitlvAging.SplitterDistance = 268
        Me.splitlvAging.TabIndex = 0
        '
        'lvAging
        '
        Me.lvAging.ContextMenuStrip = Me.cmsLVAging
        Me.lvAging.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvAging.Location = New System.Drawing.Point(0, 0)
        Me.lvAging.Name = "lvAging"
        Me.lvAging.Size = New System.Drawing.Size(644, 264)
        Me.lvAging.TabIndex = 0
        Me.lvAging.UseCompatibleStateImageBehavior = False
        '
        'cmsLVAging
        '
        Me.cmsLVAging.Name = "cmsLVAging"
        Me.cmsLVAging.Size = New System.Drawing.Size(61, 4)
        '
        'lvAgingTotal
        '
        Me.lvAgingTotal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvAgingTotal.Location = New System.Drawing.Point(0, 0)
        Me.lvAgingTotal.Name = "lvAgingTotal"
        Me.lvAgingTotal.Size = New System.Drawing.Size(644, 37)
        Me.lvAgingTotal.TabIndex = 2
        Me.lvAgingTotal.UseCompatibleStateImageBehavior = False
        '
        'tpTotals
        '
        Me.tpTotals.Controls.Add(Me.splitlvTotals)
        Me.tpTotals.Location = New System.Drawing.Point(4, 25)
        Me.tpTotals.Name = "tpTotals"
        Me.tpTotals.Size = New System.Drawing.Size(654, 319)
        Me.tpTotals.TabIndex = 1
        Me.tpTotals.Text = "Totals"
        Me.tpTotals.UseVisualStyleBackColor = True
        '
        'splitlvTotals
        '
        Me.splitlvTotals.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.splitlvTotals.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitlvTotals.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.splitlvTotals.Location = New System.Drawing.Point(0, 0)
        Me.splitlvTotals.Name = "splitlvTotals"
        Me.splitlvTotals.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitlvTotals.Panel1
        '
        Me.splitlvTotals.Panel1.Controls.Add(Me.lvTotals)
        '
        'splitlvTotals.Panel2
        '
        Me.splitlvTotals.Panel2.Controls.Add(Me.lvTotalsTotal)
        Me.splitlvTotals.Size = New System.Drawing.Size(654, 319)
        Me.splitlvTotals.SplitterDistance = 273
        Me.splitlvTotals.TabIndex = 1
        '
        'lvTotals
        '
        Me.lvTotals.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvTotals.Location = New System.Drawing.Point(0, 0)
        Me.lvTotals.Name = "lvTotals"
        Me.lvTotals.Size = New System.Drawing.Size(650, 269)
        Me.lvTotals.TabIndex = 0
        Me.lvTotals.UseCompatibleStateImageBehavior = False
        '
        'lvTotalsTotal
        '
        Me.lvTotalsTotal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvTotalsTotal.Location = New System.Drawing.Point(0, 0)
        Me.lvTotalsTotal.Name = "lvTotalsTotal"
        Me.lvTotalsTotal.Size = New System.Drawing.Size(650, 38)
        Me.lvTotalsTotal.TabIndex = 1
        Me.lvTotalsTotal.UseCompatibleStateImageBehavior = False
        '
        'panelAgingSetup
        '
        Me.panelAgingSetup.Controls.Add(Me.Label2)
        Me.panelAgingSetup.Controls.Add(Me.Label3)
        Me.panelAgingSetup.Controls.Add(Me.lvIntervals)
        Me.panelAgingSetup.Controls.Add(Me.Label1)
        Me.panelAgingSetup.Controls.Add(Me.tbEndingDay)
        Me.panelAgingSetup.Controls.Add(Me.tbFormatName)
        Me.panelAgingSetup.Controls.Add(Me.flpFormatButtons)
        Me.panelAgingSetup.Controls.Add(Me.butDashboardFinancialCustomizeHelp)
        Me.panelAgingSetup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelAgingSetup.Location = New System.Drawing.Point(0, 0)
        Me.panelAgingSetup.Name = "panelAgingSetup"
        Me.panelAgingSetup.Size = New System.Drawing.Size(146, 42)
        Me.panelAgingSetup.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(76, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 13)
        Me.Label2.TabIndex = 337
        Me.Label2.Text = "Intervals"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(84, 199)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(62, 13)
        Me.Label3.TabIndex = 339
        Me.Label3.Text = "Ending Day"
        '
        'lvIntervals
        '
        Me.lvIntervals.Location = New System.Drawing.Point(79, 59)
        Me.lvIntervals.Name = "lvIntervals"
        Me.lvIntervals.Size = New System.Drawing.Size(114, 134)
        Me.lvIntervals.TabIndex = 6
        Me.lvIntervals.UseCompatibleStateImageBehavior = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 13)
        Me.Label1.TabIndex = 335
        Me.Label1.Text = "Format Name"
        '
        'tbEndingDay
        '
        Me.tbEndingDay.Location = New System.Drawing.Point(152, 196)
        Me.tbEndingDay.Name = "tbEndingDay"
        Me.tbEndingDay.Size = New System.Drawing.Size(41, 20)
        Me.tbEndingDay.TabIndex = 7
        '
        'tbFormatName
        '
        Me.tbFormatName.Location = New System.Drawing.Point(79, 10)
        Me.tbFormatName.Name = "tbFormatName"
        Me.tbFormatName.Size = New System.Drawing.Size(100, 20)
        Me.tbFormatName.TabIndex = 0
        '
        'flpFormatButtons
        '
        Me.flpFormatButtons.Controls.Add(Me.butCustomizeSave)
        Me.flpFormatButtons.Controls.Add(Me.butCustomizeUndo)
        Me.flpFormatButtons.Controls.Add(Me.butCustomizeNew)
        Me.flpFormatButtons.Controls.Add(Me.butCustomizeRemove)
        Me.flpFormatButtons.Controls.Add(Me.butCloseCustomize)
        Me.flpFormatButtons.Location = New System.Drawing.Point(185, 3)
        Me.flpFormatButtons.Name = "flpFormatButtons"
        Me.flpFormatButtons.Size = New System.Drawing.Size(167, 29)
        Me.flpFormatButtons.TabIndex = 333
        Me.flpFormatButtons.WrapContents = False
        '
        'butCustomizeSave
        '
        Me.butCustomizeSave.Enabled = False
        Me.butCustomizeSave.Image = CType(resources.GetObject("butCustomizeSave.Image"), System.Drawing.Image)
        Me.butCustomizeSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butCustomizeSave.Location = New System.Drawing.Point(3, 3)
        Me.butCustomizeSave.Name = "butCustomizeSave"
        Me.butCustomizeSave.Size = New System.Drawing.Size(23, 23)
        Me.butCustomizeSave.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.butCustomizeSave, "Save")
        Me.butCustomizeSave.UseVisualStyleBackColor = True
        '
        'butCustomizeUndo
        '
        Me.butCustomizeUndo.Enabled = False
        Me.butCustomizeUndo.Image = CType(resources.GetObject("butCustomizeUndo.Image"), System.Drawing.Image)
        Me.butCustomizeUndo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butCustomizeUndo.Location = New System.Drawing.Point(32, 3)
        Me.butCustomizeUndo.Name = "butCustomizeUndo"
        Me.butCustomizeUndo.Size = New System.Drawing.Size(23, 23)
        Me.butCustomizeUndo.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.butCustomizeUndo, "Undo")
        Me.butCustomizeUndo.UseVisualStyleBackColor = True
        '
        'butCustomizeNew
        '
        Me.butCustomizeNew.Image = CType(resources.GetObject("butCustomizeNew.Image"), System.Drawing.Image)
        Me.butCustomizeNew.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butCustomizeNew.Location = New System.Drawing.Point(61, 3)
        Me.butCustomizeNew.Name = "butCustomizeNew"
        Me.butCustomizeNew.Size = New System.Drawing.Size(23, 23)
        Me.butCustomizeNew.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.butCustomizeNew, "New")
        Me.butCustomizeNew.UseVisualStyleBackColor = True
        '
        'butCustomizeRemove
        '
        Me.butCustomizeRemove.Enabled = False
        Me.butCustomizeRemove.Image = CType(resources.GetObject("butCustomizeRemove.Image"), System.Drawing.Image)
        Me.butCustomizeRemove.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butCustomizeRemove.Location = New System.Drawing.Point(90, 3)
        Me.butCustomizeRemove.Name = "butCustomizeRemove"
        Me.butCustomizeRemove.Size = New System.Drawing.Size(23, 23)
        Me.butCustomizeRemove.TabIndex = 4
        Me.butCustomizeRemove.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.butCustomizeRemove, "Remove")
        Me.butCustomizeRemove.UseVisualStyleBackColor = True
        '
        'butCloseCustomize
        '
        Me.butCloseCustomize.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCloseCustomize.Image = CType(resources.GetObject("butCloseCustomize.Image"), System.Drawing.Image)
        Me.butCloseCustomize.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butCloseCustomize.Location = New System.Drawing.Point(119, 3)
        Me.butCloseCustomize.Name = "butCloseCustomize"
        Me.butCloseCustomize.Size = New System.Drawing.Size(23, 23)
        Me.butCloseCustomize.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.butCloseCustomize, "Close")
        Me.butCloseCustomize.UseVisualStyleBackColor = True
        '
        'butDashboardFinancialCustomizeHelp
        '
        Me.butDashboardFinancialCustomizeHelp.Image = CType(resources.GetObject("butDashboardFinancialCustomizeHelp.Image"), System.Drawing.Image)
        Me.butDashboardFinancialCustomizeHelp.Location = New System.Drawing.Point(199, 196)
        Me.butDashboardFinancialCustomizeHelp.Name = "butDashboardFinancialCustomizeHelp"
        Me.butDashboardFinancialCustomizeHelp.Size = New System.Drawing.Size(17, 20)
        Me.butDashboardFinancialCustomizeHelp.TabIndex = 8
        Me.butDashboardFinancialCustomizeHelp.UseVisualStyleBackColor = True
        '
        'cmsLVTotals
        '
        Me.cmsLVTotals.Name = "cmsLVTotals"
        Me.cmsLVTotals.Size = New System.Drawing.Size(61, 4)
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Add.bmp")
        Me.ImageList1.Images.SetKeyName(1, "Erase.bmp")
        Me.ImageList1.Images.SetKeyName(2, "refresh.ico")
        Me.ImageList1.Images.SetKeyName(3, "stop.ico")
        '
        'ucdFinancialEnd
        '
        Me.ucdFinancialEnd.AutoSize = True
        Me.ucdFinancialEnd.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ucdFinancialEnd.DateValue = "  /  /"
        Me.ucdFinancialEnd.Enabled = False
        Me.ucdFinancialEnd.Location = New System.Drawing.Point(531, 28)
        Me.ucdFinancialEnd.Name = "ucdFinancialEnd"
        Me.ucdFinancialEnd.Size = New System.Drawing.Size(93, 23)
        Me.ucdFinancialEnd.TabIndex = 10
        '
        'ucdFinancialStart
        '
        Me.ucdFinancialStart.AutoSize = True
        Me.ucdFinancialStart.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ucdFinancialStart.DateValue = "  /  /"
        Me.ucdFinancialStart.Enabled = False
        Me.ucdFinancialStart.Location = New System.Drawing.Point(531, 3)
        Me.ucdFinancialStart.Name = "ucdFinancialStart"
        Me.ucdFinancialStart.Size = New System.Drawing.Size(93, 23)
        Me.ucdFinancialStart.TabIndex = 9
        '
        'ucDashboard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tcMain)
        Me.Name = "ucDashboard"
        Me.Size = New System.Drawing.Size(684, 454)
        Me.tcMain.ResumeLayout(False)
        Me.tpFinancial.ResumeLayout(False)
        Me.splitFinancial.Panel1.ResumeLayout(False)
        Me.splitFinancial.Panel1.PerformLayout()
        Me.splitFinancial.Panel2.ResumeLayout(False)
        CType(Me.splitFinancial, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitFinancial.ResumeLayout(False)
        Me.splitFinancialDisplay.Panel1.ResumeLayout(False)
        Me.splitFinancialDisplay.Panel2.ResumeLayout(False)
        CType(Me.splitFinancialDisplay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitFinancialDisplay.ResumeLayout(False)
        Me.tcFinancial.ResumeLayout(False)
        Me.tpAging.ResumeLayout(False)
        Me.splitlvAging.Panel1.ResumeLayout(False)
        Me.splitlvAging.Panel2.ResumeLayout(False)
        CType(Me.splitlvAging, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitlvAging.ResumeLayout(False)
        Me.tpTotals.ResumeLayout(False)
        Me.splitlvTotals.Panel1.ResumeLayout(False)
        Me.splitlvTotals.Panel2.ResumeLayout(False)
        CType(Me.splitlvTotals, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitlvTotals.ResumeLayout(False)
        Me.panelAgingSetup.ResumeLayout(False)
        Me.panelAgingSetup.PerformLayout()
        Me.flpFormatButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tcMain As System.Windows.Forms.TabControl
    Friend WithEvents tpFinancial As System.Windows.Forms.TabPage
    Friend WithEvents splitFinancial As System.Windows.Forms.SplitContainer
    Private WithEvents butDashboardFinancialCustomizeHelp As System.Windows.Forms.Button
    Friend WithEvents splitFinancialDisplay As System.Windows.Forms.SplitContainer
    Friend WithEvents lvAging As System.Windows.Forms.ListView
    Friend WithEvents labFinancialLkup As System.Windows.Forms.Label
    Private WithEvents butFinancialLkup As System.Windows.Forms.Button
    Friend WithEvents tbFinancialLkup As System.Windows.Forms.TextBox
    Friend WithEvents labFinancialTypeLkup As System.Windows.Forms.Label
    Friend WithEvents cmsLVAging As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ucdFinancialEnd As ucDate
    Friend WithEvents ucdFinancialStart As ucDate
    Friend WithEvents butFinancialRefresh As System.Windows.Forms.Button
    Friend WithEvents ilButtons As System.Windows.Forms.ImageList
    Friend WithEvents tcFinancial As System.Windows.Forms.TabControl
    Friend WithEvents tpAging As System.Windows.Forms.TabPage
    Friend WithEvents splitlvAging As System.Windows.Forms.SplitContainer
    Friend WithEvents panelAgingSetup As System.Windows.Forms.Panel
    Friend WithEvents tpTotals As System.Windows.Forms.TabPage
    Friend WithEvents splitlvTotals As System.Windows.Forms.SplitContainer
    Friend WithEvents lvTotals As System.Windows.Forms.ListView
    Friend WithEvents cbFinancialIndividual As System.Windows.Forms.CheckBox
    Friend WithEvents rbFinancialSelected As System.Windows.Forms.RadioButton
    Friend WithEvents rbFinancialAll As System.Windows.Forms.RadioButton
    Friend WithEvents combFinancialType As System.Windows.Forms.ComboBox
    Friend WithEvents combFinancialDates As System.Windows.Forms.ComboBox
    Friend WithEvents combAgingFormat As System.Windows.Forms.ComboBox
    Friend WithEvents cmsLVTotals As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents lvTotalsTotal As System.Windows.Forms.ListView
    Friend WithEvents lvAgingTotal As System.Windows.Forms.ListView
    Friend WithEvents flpFormatButtons As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents butCustomizeUndo As System.Windows.Forms.Button
    Friend WithEvents butCustomizeSave As System.Windows.Forms.Button
    Friend WithEvents butCustomizeNew As System.Windows.Forms.Button
    Friend WithEvents butCustomizeRemove As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbFormatName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lvIntervals As System.Windows.Forms.ListView
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbEndingDay As System.Windows.Forms.TextBox
    Friend WithEvents butCloseCustomize As System.Windows.Forms.Button
    Private WithEvents butAgingCustomize As System.Windows.Forms.Button

End Class
