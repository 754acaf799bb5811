<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class forLookup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(forLookup))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.lvMain = New System.Windows.Forms.ListView
        Me.butNew = New System.Windows.Forms.Button
        Me.butSelect = New System.Windows.Forms.Button
        Me.butClose = New System.Windows.Forms.Button
        Me.tbCriteria = New System.Windows.Forms.TextBox
        Me.combSelectType = New System.Windows.Forms.ComboBox
        Me.combSelectField = New System.Windows.Forms.ComboBox
        Me.butEdit = New System.Windows.Forms.Button
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.lvMain)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.butEdit)
        Me.SplitContainer1.Panel2.Controls.Add(Me.butNew)
        Me.SplitContainer1.Panel2.Controls.Add(Me.butSelect)
        Me.SplitContainer1.Panel2.Controls.Add(Me.butClose)
        Me.SplitContainer1.Panel2.Controls.Add(Me.tbCriteria)
        Me.SplitContainer1.Panel2.Controls.Add(Me.combSelectType)
        Me.SplitContainer1.Panel2.Controls.Add(Me.combSelectField)
        Me.SplitContainer1.Size = New System.Drawing.Size(664, 266)
        Me.SplitContainer1.SplitterDistance = 205
        Me.SplitContainer1.TabIndex = 0
        Me.SplitContainer1.TabStop = False
        '
        'lvMain
        '
        Me.lvMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvMain.Location = New System.Drawing.Point(0, 0)
        Me.lvMain.Name = "lvMain"
        Me.lvMain.Size = New System.Drawing.Size(664, 205)
        Me.lvMain.TabIndex = 0
        Me.lvMain.TabStop = False
        Me.lvMain.UseCompatibleStateImageBehavior = False
        '
        'butNew
        '
        Me.butNew.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.butNew.Image = CType(resources.GetObject("butNew.Image"), System.Drawing.Image)
        Me.butNew.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butNew.Location = New System.Drawing.Point(591, 24)
        Me.butNew.Name = "butNew"
        Me.butNew.Size = New System.Drawing.Size(61, 23)
        Me.butNew.TabIndex = 3
        Me.butNew.Text = "  New"
        Me.butNew.UseVisualStyleBackColor = True
        '
        'butSelect
        '
        Me.butSelect.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.butSelect.Image = CType(resources.GetObject("butSelect.Image"), System.Drawing.Image)
        Me.butSelect.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butSelect.Location = New System.Drawing.Point(384, 24)
        Me.butSelect.Name = "butSelect"
        Me.butSelect.Size = New System.Drawing.Size(61, 23)
        Me.butSelect.TabIndex = 1
        Me.butSelect.Text = "Select"
        Me.butSelect.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.butSelect.UseVisualStyleBackColor = True
        '
        'butClose
        '
        Me.butClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butClose.Image = CType(resources.GetObject("butClose.Image"), System.Drawing.Image)
        Me.butClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butClose.Location = New System.Drawing.Point(451, 24)
        Me.butClose.Name = "butClose"
        Me.butClose.Size = New System.Drawing.Size(61, 23)
        Me.butClose.TabIndex = 2
        Me.butClose.Text = "Close"
        Me.butClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.butClose.UseVisualStyleBackColor = True
        '
        'tbCriteria
        '
        Me.tbCriteria.Location = New System.Drawing.Point(266, 25)
        Me.tbCriteria.Name = "tbCriteria"
        Me.tbCriteria.Size = New System.Drawing.Size(100, 20)
        Me.tbCriteria.TabIndex = 0
        '
        'combSelectType
        '
        Me.combSelectType.FormattingEnabled = True
        Me.combSelectType.Items.AddRange(New Object() {"Starts With", "Contains", "Equals"})
        Me.combSelectType.Location = New System.Drawing.Point(139, 24)
        Me.combSelectType.Name = "combSelectType"
        Me.combSelectType.Size = New System.Drawing.Size(121, 21)
        Me.combSelectType.TabIndex = 5
        '
        'combSelectField
        '
        Me.combSelectField.FormattingEnabled = True
        Me.combSelectField.Location = New System.Drawing.Point(12, 23)
        Me.combSelectField.Name = "combSelectField"
        Me.combSelectField.Size = New System.Drawing.Size(121, 21)
        Me.combSelectField.Sorted = True
        Me.combSelectField.TabIndex = 4
        '
        'butEdit
        '
        Me.butEdit.DialogResult = System.Windows.Forms.DialogResult.No
        Me.butEdit.Image = CType(resources.GetObject("butEdit.Image"), System.Drawing.Image)
        Me.butEdit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butEdit.Location = New System.Drawing.Point(524, 24)
        Me.butEdit.Name = "butEdit"
        Me.butEdit.Size = New System.Drawing.Size(61, 23)
        Me.butEdit.TabIndex = 6
        Me.butEdit.Text = " Edit"
        Me.butEdit.UseVisualStyleBackColor = True
        '
        'forLookup
        '
        Me.AcceptButton = Me.butSelect
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.butClose
        Me.ClientSize = New System.Drawing.Size(664, 266)
        Me.ControlBox = False
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "forLookup"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Lookup"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lvMain As System.Windows.Forms.ListView
    Friend WithEvents tbCriteria As System.Windows.Forms.TextBox
    Friend WithEvents combSelectType As System.Windows.Forms.ComboBox
    Friend WithEvents combSelectField As System.Windows.Forms.ComboBox
    Friend WithEvents butClose As System.Windows.Forms.Button
    Friend WithEvents butSelect As System.Windows.Forms.Button
    Friend WithEvents butNew As System.Windows.Forms.Button
    Friend WithEvents butEdit As System.Windows.Forms.Button
End Class
