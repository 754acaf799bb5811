' Declares the designer-built layout of a user control whose controls cover importing general
' contacts and RP files and exporting client and client-contact data. Dispose releases the
' designer's component container before handing off to the base control. Three list-view setup
' fields and one imported-row holder keep state alongside the controls. The holder is a private
' reference type, so the same holder object stays in the field while its single item is replaced.
Imports CSharpUtils

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ucSeltaNia
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally ensures the base control is disposed even if releasing the container throws.
        Try
            ' When disposing is False, disposal comes from finalization, so the managed container
            ' is left alone; components stays Nothing when the designer created no container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The import, export and list controls below are WithEvents, so handlers declared with Handles
    ''' clauses attach to them once they are assigned.
    ''' </summary>
    Friend WithEvents combImportGeneralContactType As System.Windows.Forms.ComboBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents combImportGeneralContactCategory As System.Windows.Forms.ComboBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents cmsLVImportGeneralContact As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents butImportRPLoad As System.Windows.Forms.Button
    Friend WithEvents butBrowseImportRP As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents tbImportRPFile As System.Windows.Forms.TextBox
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents lvImportRP As System.Windows.Forms.ListView
    Friend WithEvents butImportRPImport As System.Windows.Forms.Button
    Friend WithEvents butlvImportRPUpdate As System.Windows.Forms.Button
    Friend WithEvents combImportRPType As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents cmsLvImportRP As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tpClients As System.Windows.Forms.TabPage
    Friend WithEvents tpClientContacts As System.Windows.Forms.TabPage
    ''' <summary>
    ''' The Client and CC groups mirror each other: each has a folder box, browse and export
    ''' buttons, a format combo and three option checkboxes.
    ''' </summary>
    Friend WithEvents cbOnlyEmailClient As System.Windows.Forms.CheckBox
    Friend WithEvents cbAutoOpenClient As System.Windows.Forms.CheckBox
    Friend WithEvents cbIncludeInactiveClient As System.Windows.Forms.CheckBox
    Friend WithEvents combExportFormatClient As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents butExportClient As System.Windows.Forms.Button
    Friend WithEvents butBrowseFolderClient As System.Windows.Forms.Button
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents tbExportFolderClient As System.Windows.Forms.TextBox
    Friend WithEvents cbOnlyEmailCC As System.Windows.Forms.CheckBox
    Friend WithEvents cbAutoOpenCC As System.Windows.Forms.CheckBox
    Friend WithEvents cbIncludeInactiveCC As System.Windows.Forms.CheckBox
    Friend WithEvents combExportFormatCC As System.Windows.Forms.ComboBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents butExportCC As System.Windows.Forms.Button
    Friend WithEvents butBrowseFolderCC As System.Windows.Forms.Button
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents tbExportFolderCC As System.Windows.Forms.TextBox
    Friend WithEvents cbOnlyEmailGC As System.Windows.Forms.CheckBox
    Friend WithEvents cbOnlyEmailRP As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' None of the three setup fields is initialized here, so each starts as Nothing.
    ''' </summary>
    Private mLvCtrlActivityCls As classListViewCtrlSetup


    Private mLvCtrlGeneralContactCls As classListViewCtrlSetup

    Private mLvCtrlImportRPCls As classListViewCtrlSetup

    ''' <summary>
    ''' Holds the imported row last loaded into lvImportRP; the list takes no label edits, so its rows stay as imported.
    ''' </summary>
    Private mImportedRP As New ImportedItemBlock

    ''' <summary>
    ''' Being a class rather than a structure, the block can be shared by reference, and its Item
    ''' can change without replacing mImportedRP.
    ''' </summary>
    Private Class ImportedItemBlock
        ''' <summary>
        ''' Starts as Nothing; mImportedRP itself is created with New, so it is never Nothing at
        ''' construction.
        ''' </summary>
        Friend Item As ListViewItem
    End Class

End Class
