<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucActivityWriteOff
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucActivityWriteOff))
        Me.tcMain = New System.Windows.Forms.TabControl()
        Me.tpImportActivity = New System.Windows.Forms.TabPage()
        Me.tcAdjustActivity = New System.Windows.Forms.TabControl()
        Me.tpActivityProcess = New System.Windows.Forms.TabPage()
        Me.splitImportActivityProcess = New System.Windows.Forms.SplitContainer()
        Me.butSaveChanges = New System.Windows.Forms.Button()
        Me.butPreviewChanges = New System.Windows.Forms.Button()
        Me.butRefresh = New System.Windows.Forms.Button()
        Me.ilButtons = New System.Windows.Forms.ImageList(Me.components)
        Me.labImportActivityClient = New System.Windows.Forms.Label()
        Me.rbSelectDates = New System.Windows.Forms.RadioButton()
        Me.rbThisMonth = New System.Windows.Forms.RadioButton()
        Me.rbLastMonth = New System.Windows.Forms.RadioButton()
        Me.butLkupPatient = New System.Windows.Forms.Button()
        Me.tbActivityWOClientFilter = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.butAdjustActivityHelp = New System.Windows.Forms.Button()
        Me.splitlvActivity = New System.Windows.Forms.SplitContainer()
        Me.lvActivity = New System.Windows.Forms.ListView()
        Me.cmsLVActivity = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tbActivityWORate = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbActivityWOMins = New System.Windows.Forms.TextBox()
        Me.ucdEnd = New SeltaNia.ucDate()
        Me.ucdStart = New SeltaNia.ucDate()
        Me.tcMain.SuspendLayout()
        Me.tpImportActivity.SuspendLayout()
        Me.tcAdjustActivity.SuspendLayout()
        Me.tpActivityProcess.SuspendLayout()
        CType(Me.splitImportActivityProcess, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitImportActivityProcess.Panel1.SuspendLayout()
        Me.splitImportActivityProcess.Panel2.SuspendLayout()
        Me.splitImportActivityProcess.SuspendLayout()
        CType(Me.splitlvActivity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitlvActivity.Panel1.SuspendLayout()
        Me.splitlvActivity.SuspendLayout()
        Me.SuspendLayout()
        '
        'tcMain
        '
        Me.tcMain.Controls.Add(Me.tpImportActivity)
        Me.tcMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcMain.Location = New System.Drawing.Point(0, 0)
        Me.tcMain.Name = "tcMain"
        Me.tcMain.SelectedIndex = 0
        Me.tcMain.Size = New System.Drawing.Size(684, 454)
        Me.tcMain.TabIndex = 1
        '
        'tpImportActivity
        '
        Me.tpImportActivity.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tpImportActivity.Controls.Add(Me.tcAdjustActivity)
        Me.tpImportActivity.Location = New System.Drawing.Point(4, 22)
        Me.tpImportActivity.Name = "tpImportActivity"
        Me.tpImportActivity.Padding = New System.Windows.Forms.Padding(3)
        Me.tpImportActivity.Size = New System.Drawing.Size(676, 428)
        Me.tpImportActivity.TabIndex = 0
        Me.tpImportActivity.Text = "Activities"
        Me.tpImportActivity.UseVisualStyleBackColor = True
        '
        'tcAdjustActivity
        '
        Me.tcAdjustActivity.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.tcAdjustActivity.Controls.Add(Me.tpActivityProcess)
        Me.tcAdjustActivity.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcAdjustActivity.Location = New System.Drawing.Point(3, 3)
        Me.tcAdjustActivity.Name = "tcAdjustActivity"
        Me.tcAdjustActivity.SelectedIndex = 0
        Me.tcAdjustActivity.Size = New System.Drawing.Size(666, 418)
        Me.tcAdjustActivity.TabIndex = 0
        '
        'tpActivityProcess
        '
        Me.tpActivityProcess.Controls.Add(Me.splitImportActivityProcess)
        Me.tpActivityProcess.Location = New System.Drawing.Point(4, 25)
        Me.tpActivityProcess.Name = "tpActivityProcess"
        Me.tpActivityProcess.Padding = New System.Windows.Forms.Padding(3)
        Me.tpActivityProcess.Size = New System.Drawing.Size(658, 389)
        Me.tpActivityProcess.TabIndex = 0
        Me.tpActivityProcess.Text = "Process"
        Me.tpActivityProcess.UseVisualStyleBackColor = True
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
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.tbActivityWOMins)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.tbActivityWORate)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.Label2)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.Label1)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.butSaveChanges)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.butPreviewChanges)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.butRefresh)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.ucdEnd)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.labImportActivityClient)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.ucdStart)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.rbSelectDates)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.rbThisMonth)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.rbLastMonth)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.butLkupPatient)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.tbActivityWOClientFilter)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.Label8)
        Me.splitImportActivityProcess.Panel1.Controls.Add(Me.butAdjustActivityHelp)
        '
        'splitImportActivityProcess.Panel2
        '
        Me.splitImportActivityProcess.Panel2.Controls.Add(Me.splitlvActivity)
        Me.splitImportActivityProcess.Size = New System.Drawing.Size(652, 383)
        Me.splitImportActivityProcess.SplitterDistance = 62
        Me.splitImportActivityProcess.TabIndex = 0
        '
        'butSaveChanges
        '
        Me.butSaveChanges.Image = CType(resources.GetObject("butSaveChanges.Image"), System.Drawing.Image)
        Me.butSaveChanges.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butSaveChanges.Location = New System.Drawing.Point(518, 32)
        Me.butSaveChanges.Name = "butSaveChanges"
        Me.butSaveChanges.Size = New System.Drawing.Size(107, 23)
        Me.butSaveChanges.TabIndex = 11
        Me.butSaveChanges.Text = "Save Changes"
        Me.butSaveChanges.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.butSaveChanges, "Save Proposed Changes To CareManager Pro")
        Me.butSaveChanges.UseVisualStyleBackColor = True
        '
        'butPreviewChanges
        '
        Me.butPreviewChanges.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butPreviewChanges.Location = New System.Drawing.Point(410, 31)
        Me.butPreviewChanges.Name = "butPreviewChanges"
        Me.butPreviewChanges.Size = New System.Drawing.Size(102, 23)
        Me.butPreviewChanges.TabIndex = 10
        Me.butPreviewChanges.Text = "Preview Changes"
        Me.ToolTip1.SetToolTip(Me.butPreviewChanges, "Display Proposed Changes")
        Me.butPreviewChanges.UseVisualStyleBackColor = True
        '
        'butRefresh
        '
        Me.butRefresh.ImageKey = "refresh.ico"
        Me.butRefresh.ImageList = Me.ilButtons
        Me.butRefresh.Location = New System.Drawing.Point(618, 1)
        Me.butRefresh.Name = "butRefresh"
        Me.butRefresh.Size = New System.Drawing.Size(29, 22)
        Me.butRefresh.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.butRefresh, "Load Activities")
        Me.butRefresh.UseVisualStyleBackColor = True
        '
        'ilButtons
        '
        Me.ilButtons.ImageStream = CType(resources.GetObject("ilButtons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilButtons.TransparentColor = System.Drawing.Color.Transparent
        Me.ilButtons.Images.SetKeyName(0, "refresh.ico")
        Me.ilButtons.Images.SetKeyName(1, "stop.ico")
        '
        'labImportActivityClient
        '
        Me.labImportActivityClient.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labImportActivityClient.Location = New System.Drawing.Point(518, 2)
        Me.labImportActivityClient.Name = "labImportActivityClient"
        Me.labImportActivityClient.Size = New System.Drawing.Size(94, 22)
        Me.labImportActivityClient.TabIndex = 319
        '
        'rbSelectDates
        '
        Me.rbSelectDates.AutoSize = True
        Me.rbSelectDates.Location = New System.Drawing.Point(182, 7)
        Me.rbSelectDates.Name = "rbSelectDates"
        Me.rbSelectDates.Size = New System.Drawing.Size(86, 17)
        Me.rbSelectDates.TabIndex = 2
        Me.rbSelectDates.TabStop = True
        Me.rbSelectDates.Text = "Select Dates"
        Me.rbSelectDates.UseVisualStyleBackColor = True
        '
        'rbThisMonth
        '
        Me.rbThisMonth.AutoSize = True
        Me.rbThisMonth.Location = New System.Drawing.Point(98, 7)
        Me.rbThisMonth.Name = "rbThisMonth"
        Me.rbThisMonth.Size = New System.Drawing.Size(78, 17)
        Me.rbThisMonth.TabIndex = 1
        Me.rbThisMonth.TabStop = True
        Me.rbThisMonth.Text = "This Month"
        Me.rbThisMonth.UseVisualStyleBackColor = True
        '
        'rbLastMonth
        '
        Me.rbLastMonth.AutoSize = True
        Me.rbLastMonth.Location = New System.Drawing.Point(14, 7)
        Me.rbLastMonth.Name = "rbLastMonth"
        Me.rbLastMonth.Size = New System.Drawing.Size(78, 17)
        Me.rbLastMonth.TabIndex = 0
        Me.rbLastMonth.TabStop = True
        Me.rbLastMonth.Text = "Last Month"
        Me.rbLastMonth.UseVisualStyleBackColor = True
        '
        'butLkupPatient
        '
        Me.butLkupPatient.Image = CType(resources.GetObject("butLkupPatient.Image"), System.Drawing.Image)
        Me.butLkupPatient.Location = New System.Drawing.Point(486, 0)
        Me.butLkupPatient.Name = "butLkupPatient"
        Me.butLkupPatient.Size = New System.Drawing.Size(26, 23)
        Me.butLkupPatient.TabIndex = 8
        Me.butLkupPatient.UseVisualStyleBackColor = True
        '
        'tbActivityWOClientFilter
        '
        Me.tbActivityWOClientFilter.Location = New System.Drawing.Point(451, 3)
        Me.tbActivityWOClientFilter.Name = "tbActivityWOClientFilter"
        Me.tbActivityWOClientFilter.Size = New System.Drawing.Size(29, 20)
        Me.tbActivityWOClientFilter.TabIndex = 7
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(412, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(33, 13)
        Me.Label8.TabIndex = 318
        Me.Label8.Text = "Client"
        '
        'butAdjustActivityHelp
        '
        Me.butAdjustActivityHelp.Image = CType(resources.GetObject("butAdjustActivityHelp.Image"), System.Drawing.Image)
        Me.butAdjustActivityHelp.Location = New System.Drawing.Point(631, 34)
        Me.butAdjustActivityHelp.Name = "butAdjustActivityHelp"
        Me.butAdjustActivityHelp.Size = New System.Drawing.Size(17, 20)
        Me.butAdjustActivityHelp.TabIndex = 12
        Me.butAdjustActivityHelp.UseVisualStyleBackColor = True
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
        Me.splitlvActivity.Panel2Collapsed = True
        Me.splitlvActivity.Size = New System.Drawing.Size(652, 317)
        Me.splitlvActivity.SplitterDistance = 263
        Me.splitlvActivity.TabIndex = 0
        '
        'lvActivity
        '
        Me.lvActivity.ContextMenuStrip = Me.cmsLVActivity
        Me.lvActivity.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvActivity.Location = New System.Drawing.Point(0, 0)
        Me.lvActivity.Name = "lvActivity"
        Me.lvActivity.Size = New System.Drawing.Size(648, 313)
        Me.lvActivity.TabIndex = 0
        Me.lvActivity.UseCompatibleStateImageBehavior = False
        '
        'cmsLVActivity
        '
        Me.cmsLVActivity.Name = "cmsContract"
        Me.cmsLVActivity.Size = New System.Drawing.Size(61, 4)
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
        'tbActivityWORate
        '
        Me.tbActivityWORate.Location = New System.Drawing.Point(366, 6)
        Me.tbActivityWORate.Name = "tbActivityWORate"
        Me.tbActivityWORate.Size = New System.Drawing.Size(29, 20)
        Me.tbActivityWORate.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(276, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 13)
        Me.Label1.TabIndex = 329
        Me.Label1.Text = "Mins Per Unit"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(276, 34)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 13)
        Me.Label2.TabIndex = 329
        Me.Label2.Text = "Timespan (Mins)"
        '
        'tbActivityWOMins
        '
        Me.tbActivityWOMins.Location = New System.Drawing.Point(366, 30)
        Me.tbActivityWOMins.Name = "tbActivityWOMins"
        Me.tbActivityWOMins.Size = New System.Drawing.Size(29, 20)
        Me.tbActivityWOMins.TabIndex = 6
        '
        'ucdEnd
        '
        Me.ucdEnd.AutoSize = True
        Me.ucdEnd.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ucdEnd.DateValue = "  /  /"
        Me.ucdEnd.Location = New System.Drawing.Point(142, 30)
        Me.ucdEnd.Name = "ucdEnd"
        Me.ucdEnd.Size = New System.Drawing.Size(93, 23)
        Me.ucdEnd.TabIndex = 4
        '
        'ucdStart
        '
        Me.ucdStart.AutoSize = True
        Me.ucdStart.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ucdStart.DateValue = "  /  /"
        Me.ucdStart.Location = New System.Drawing.Point(43, 31)
        Me.ucdStart.Name = "ucdStart"
        Me.ucdStart.Size = New System.Drawing.Size(93, 23)
        Me.ucdStart.TabIndex = 3
        '
        'ucActivityWriteOff
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tcMain)
        Me.Name = "ucActivityWriteOff"
        Me.Size = New System.Drawing.Size(684, 454)
        Me.tcMain.ResumeLayout(False)
        Me.tpImportActivity.ResumeLayout(False)
        Me.tcAdjustActivity.ResumeLayout(False)
        Me.tpActivityProcess.ResumeLayout(False)
        Me.splitImportActivityProcess.Panel1.ResumeLayout(False)
        Me.splitImportActivityProcess.Panel1.PerformLayout()
        Me.splitImportActivityProcess.Panel2.ResumeLayout(False)
        CType(Me.splitImportActivityProcess, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitImportActivityProcess.ResumeLayout(False)
        Me.splitlvActivity.Panel1.ResumeLayout(False)
        CType(Me.splitlvActivity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitlvActivity.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tcMain As System.Windows.Forms.TabControl
    Friend WithEvents tpImportActivity As System.Windows.Forms.TabPage
    Friend WithEvents tcAdjustActivity As System.Windows.Forms.TabControl
    Friend WithEvents tpActivityProcess As System.Windows.Forms.TabPage
    Friend WithEvents splitImportActivityProcess As System.Windows.Forms.SplitContainer
    Private WithEvents butAdjustActivityHelp As System.Windows.Forms.Button
    Friend WithEvents butPreviewChanges As System.Windows.Forms.Button
    Friend WithEvents splitlvActivity As System.Windows.Forms.SplitContainer
    Friend WithEvents lvActivity As System.Windows.Forms.ListView
    Friend WithEvents butSaveChanges As System.Windows.Forms.Button
    Friend WithEvents labImportActivityClient As System.Windows.Forms.Label
    Private WithEvents butLkupPatient As System.Windows.Forms.Button
    Friend WithEvents tbActivityWOClientFilter As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmsLVActivity As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents rbSelectDates As System.Windows.Forms.RadioButton
    Friend WithEvents rbThisMonth As System.Windows.Forms.RadioButton
    Friend WithEvents rbLastMonth As System.Windows.Forms.RadioButton
    Friend WithEvents ucdEnd As ucDate
    Friend WithEvents ucdStart As ucDate
    Friend WithEvents butRefresh As System.Windows.Forms.Button
    Friend WithEvents ilButtons As System.Windows.Forms.ImageList
    Friend WithEvents tbActivityWOMins As System.Windows.Forms.TextBox
    Friend WithEvents tbActivityWORate As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
