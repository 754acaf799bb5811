<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucSelectionValue
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.combValue = New System.Windows.Forms.ComboBox
        Me.tbValue = New System.Windows.Forms.TextBox
        Me.butLkupValue = New System.Windows.Forms.Button
        Me.ucdValue = New SeltaNia.ucDate
        Me.SuspendLayout()
        '
        'combValue
        '
        Me.combValue.FormattingEnabled = True
        Me.combValue.Location = New System.Drawing.Point(0, 0)
        Me.combValue.Name = "combValue"
        Me.combValue.Size = New System.Drawing.Size(118, 21)
        Me.combValue.TabIndex = 10
        '
        'tbValue
        '
        Me.tbValue.Location = New System.Drawing.Point(0, 0)
        Me.tbValue.Name = "tbValue"
        Me.tbValue.Size = New System.Drawing.Size(118, 20)
        Me.tbValue.TabIndex = 11
        '
        'butLkupValue
        '
        Me.butLkupValue.Location = New System.Drawing.Point(97, 0)
        Me.butLkupValue.Name = "butLkupValue"
        Me.butLkupValue.Size = New System.Drawing.Size(24, 23)
        Me.butLkupValue.TabIndex = 12
        Me.butLkupValue.UseVisualStyleBackColor = True
        '
        'ucdValue
        '
        Me.ucdValue.AutoSize = True
        Me.ucdValue.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ucdValue.DateValue = "  /  /"
        Me.ucdValue.Location = New System.Drawing.Point(0, 0)
        Me.ucdValue.Name = "ucdValue"
        Me.ucdValue.Size = New System.Drawing.Size(93, 23)
        Me.ucdValue.TabIndex = 9
        '
        'ucSelectionValue
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ucdValue)
        Me.Controls.Add(Me.combValue)
        Me.Controls.Add(Me.tbValue)
        Me.Controls.Add(Me.butLkupValue)
        Me.Name = "ucSelectionValue"
        Me.Size = New System.Drawing.Size(121, 23)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ucdValue As SeltaNia.ucDate
    Friend WithEvents combValue As System.Windows.Forms.ComboBox
    Friend WithEvents tbValue As System.Windows.Forms.TextBox
    Friend WithEvents butLkupValue As System.Windows.Forms.Button

End Class
