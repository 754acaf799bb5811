' Sets up a user control with three import list views (activity, general contact, responsible
' party) and several export tabs, and loads activity records from the database into the activity
' list. The constructor runs ConfigureControl, which builds each list's columns and restores the
' saved main tab while events are suppressed. LoadData then fills the activity list. Column resize
' and reorder events set one dirty flag per list, and the Validating handler saves only the
' flagged layouts to user settings. The shared mIgnoreEvents flag, while True, stops layout
' changes from being recorded and makes LoadlvActivity return without loading.
Imports System.Data.Odbc
Imports SeltaNia.clsUserSettings.classListViewSettings

Partial Public Class ucSeltaNia
    Inherits System.Windows.Forms.UserControl

#Region "Class Level Constants"
#End Region

#Region "Class Level Variables"
    ''' <summary>
    ''' Replaced with a new instance on every LoadlvActivity call, and read record by record through
    ''' GetNext.
    ''' </summary>
    Private WithEvents mImportActivityCls As classDEImportActivity = Nothing
    ''' <summary>
    ''' Set by user column changes and cleared after the layout is saved or rebuilt, so Validating
    ''' writes each layout only when it has changed.
    ''' </summary>
    Private mUpdateLVActivity As Boolean = False
    Private mUpdateLVGeneralContact As Boolean = False
    Private mUpdateLVImportRP As Boolean = False
    Private mFieldsNeeded As Integer = 0
    ''' <summary>
    ''' True during setup so column changes made by code are not treated as user edits.
    ''' </summary>
    Private mIgnoreEvents As Boolean = False
#End Region

#Region "      Controls"
#End Region

#Region "      Constructors"
    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            ' ConfigureControl also catches its own errors. This outer catch shows any remaining
            ' failure instead of throwing, so construction still completes.
            ConfigureControl()
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub
#End Region

#Region "    Control Methods"
    ''' <summary>
    ''' Runs when focus leaves the control. The activity layout is stored under the current import
    ''' format text, while the other two are stored under gUserID. Each flag is cleared after saving
    ''' so a later validation does not save it again.
    ''' </summary>
    Private Sub ucSeltaNia_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Validating
        If mUpdateLVActivity Then
            classListViewCtrlSetup.UpdateUsersSettings(gDBConnection, lvActivity, MyListViewControl.ImportActivity, Me.cmsLVActivity, Me.combImportActivityFormat.Text)
            mUpdateLVActivity = False
        End If

        If mUpdateLVGeneralContact Then
            classListViewCtrlSetup.UpdateUsersSettings(gDBConnection, lvImportGeneralContact, MyListViewControl.GeneralContact, Me.cmsLVImportGeneralContact, gUserID)
            mUpdateLVGeneralContact = False
        End If

        If mUpdateLVImportRP Then
            classListViewCtrlSetup.UpdateUsersSettings(gDBConnection, lvImportRP, MyListViewControl.ResponsibleParty, Me.cmsLvImportRP, gUserID)
            mUpdateLVImportRP = False
        End If
    End Sub

    Private Sub ConfigureControl()
        Try
            ' Stops the setup calls below from marking any layout as changed.
            mIgnoreEvents = True

            SetupImportActivity()
            ' Reset after each setup so a freshly built layout starts with no pending save.
            mUpdateLVActivity = False

            SetupImportGeneralContact()
            mUpdateLVGeneralContact = False

            SetupImportRP()
            mUpdateLVImportRP = False

            LoadtpExportRP()
            LoadtpExportGC()
            LoadtpExportClient()
            LoadtpExportClientContacts()

            tcMain.SelectedIndex = gUser.SeltaNia(False).TabIndexMain

        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            ' In Finally so events are re-enabled even when a setup step throws.
            mIgnoreEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' Must be called after construction, because LoadlvActivity does nothing while mIgnoreEvents
    ''' is True during ConfigureControl. The Finally block leaves the activity layout clean after
    ''' loading.
    ''' </summary>
    Public Sub LoadData()
        Try
            LoadlvActivity()
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            mIgnoreEvents = False
            mUpdateLVActivity = False
        End Try
    End Sub
#End Region

#Region "      lvActivity"

    ''' <summary>
    ''' Runs from the customize menu item that SetupLVCtrl wires up. CreateViews and SetupNeeded
    ''' start False and are read after the helper call, so the helper reports through them.
    ''' </summary>
    Private Sub tsmiCustomizeActivity_Click(sender As Object, e As EventArgs)
        Dim CreateViews As Boolean = False
        Dim SetupNeeded As Boolean = False

        Try
            ' Customizing is ignored while the control is hidden.
            If Me.Visible = False Then Exit Sub

            classListViewCtrlSetup.tsmiCustomize_Click(sender, e, lvActivity, mLvCtrlActivityCls, CreateViews, SetupNeeded, mUpdateLVActivity)

            ' A full setup rebuilds the column controller, so the rows are reloaded to match the
            ' new columns.
            If SetupNeeded = True Then
                SetupImportActivity()
                CreateViews = True
            End If

            If CreateViews Then LoadlvActivity()
        Catch ex As Exception
            DisplayError(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Marks the layout as changed. The save itself happens in the Validating handler.
    ''' </summary>
    Private Sub lvActivity_ColumnWidthChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles lvActivity.ColumnWidthChanged
        If mIgnoreEvents = True Then Exit Sub
        mUpdateLVActivity = True
    End Sub

    Private Sub lvActivity_ColumnReordered(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnReorderedEventArgs) Handles lvActivity.ColumnReordered
        If mIgnoreEvents = True Then Exit Sub
        mUpdateLVActivity = True
    End Sub

#End Region

#Region "      lvImportGeneralContact"
    Private Sub tsmiCustomizeImportGeneralContact_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim CreateViews As Boolean = False
        Dim SetupNeeded As Boolean = False

        Try
            If Me.Visible = False Then Exit Sub

            ' Follows the same flow as the activity customize handler, but reloads the general
            ' contact file.
            classListViewCtrlSetup.tsmiCustomize_Click(sender, e, Me.lvImportGeneralContact, mLvCtrlGeneralContactCls, CreateViews, SetupNeeded, mUpdateLVGeneralContact)

            If SetupNeeded = True Then
                SetupImportGeneralContact()
                CreateViews = True
            End If

            If CreateViews = True Then
                LoadGeneralContactFile()
            End If
        Catch ex As Exception
            modErrorHandler.DisplayError(ex, True)
        End Try
    End Sub

    Private Sub lvImportGeneralContact_ColumnWidthChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles lvImportGeneralContact.ColumnWidthChanged
        If mIgnoreEvents = True Then Exit Sub
        mUpdateLVGeneralContact = True
    End Sub

    Private Sub lvImportGeneralContact_ColumnReordered(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnReorderedEventArgs) Handles lvImportGeneralContact.ColumnReordered
        If mIgnoreEvents = True Then Exit Sub
        mUpdateLVGeneralContact = True
    End Sub
#End Region

#Region "      lvImportRP"

    Private Sub tsmiCustomizeImportRP_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim CreateViews As Boolean = False
        Dim SetupNeeded As Boolean = False

        Try
            If Me.Visible = False Then Exit Sub

            ' Follows the same flow again, reloading the RP file when needed.
            classListViewCtrlSetup.tsmiCustomize_Click(sender, e, lvImportRP, mLvCtrlImportRPCls, CreateViews, SetupNeeded, mUpdateLVImportRP)

            If SetupNeeded = True Then
                SetupImportRP()
                CreateViews = True
            End If

            If CreateViews Then LoadRPFile()
        Catch ex As Exception
            DisplayError(ex, True)
        End Try

    End Sub

    Private Sub lvImportRP_ColumnWidthChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles lvImportRP.ColumnWidthChanged
        If mIgnoreEvents = True Then Exit Sub
        mUpdateLVImportRP = True
    End Sub

    Private Sub lvImportRP_ColumnReordered(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnReorderedEventArgs) Handles lvImportRP.ColumnReordered
        If mIgnoreEvents = True Then Exit Sub
        mUpdateLVImportRP = True
    End Sub

#End Region

#Region "      Import Activity"

    Private Sub SetupImportActivity()
        Try
            ' Removes the charges log page each time setup runs.
            tcImportActivity.TabPages.Remove(tpImportChargesLog)

            ' Must be set before SetuplvActivity, because its column layout is loaded by this
            ' format text.
            combImportActivityFormat.Text = gUser.SeltaNia(False).ActivityImportFormat

            Call LoadProvComb(combImportActivityDefaultProvider)           'Note:  This needs to load first
            Call LoadProvComb(Me.combImportActivityProvider)
            Call LoadActivityComb(Me.combImportActivityDefaultActivity)
            Call LoadActivityComb(Me.combImportActivityActivity)

            tbImportFileActivity.Text = gUser.Customization(False).ImportFolder
            SetuplvActivity()
        Catch ex As Exception
            modErrorHandler.DisplayError(ex, True)
        End Try
    End Sub

    Private Sub SetuplvActivity()
        Dim DefaultProvider As String = Nothing
        Dim ImportField() As String = Nothing

        Try
            ' A new controller replaces the previous one on each setup.
            mLvCtrlActivityCls = New classListViewCtrlSetup(gDBConnection, gTablePrefix)

            mLvCtrlActivityCls.LoadAll(MyListViewControl.ImportActivity, combImportActivityFormat.Text)
            mLvCtrlActivityCls.SetupLVCtrl(lvActivity, Me.cmsLVActivity, AddressOf tsmiCustomizeActivity_Click)
            lvActivity.GridLines = gUser.ListView(False).GridLines

            DefaultProvider = gUser.SeltaNia(False).ActivityImportProvider
            ' The saved setting holds provider, last record and disable flag, separated by "|".
            ' For example, "P1|1500|True" sets the provider to P1, the last record to 1500 and
            ' checks the box. A third part that CBool cannot convert throws, and the catch below
            ' reports it.
            ImportField = DefaultProvider.Split("|"c)
            combImportActivityDefaultProvider.Text = ImportField(0)

            combImportActivityDefaultActivity.Text = gUser.SeltaNia(False).ActivityImportActivity

            ' With one part only, the last record is cleared and the box is unchecked.
            If ImportField.Length > 1 Then
                tbImportActivityLastRecord.Text = ImportField(1)

                If ImportField.Length > 2 Then
                    cbDisableLastRecord.Checked = CBool(ImportField(2))
                Else
                    cbDisableLastRecord.Checked = False
                End If
            Else
                tbImportActivityLastRecord.Text = ""
                cbDisableLastRecord.Checked = False
            End If

        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    Private Sub LoadlvActivity()
        Dim LVItems() As ListViewItem = Nothing

        Try
            ' Skips loading while setup is running.
            If mIgnoreEvents Then Exit Sub

            lvActivity.Items.Clear()
            ' Lets the cleared list repaint before the possibly long load starts.
            Application.DoEvents()

            mImportActivityCls = New classDEImportActivity(gDBConnection)

            ' The include-removed box is inverted here: checking it passes False to the third
            ' argument.
            mImportActivityCls.LoadAll(combImportActivityFormat.Text, cbAddedOnly.Checked, Not (cbIncludeRemoved.Checked))

            While mImportActivityCls.GetNext
                Application.DoEvents()

                ' Grows the buffer by one slot per record. ReDim LVItems(0) gives one slot, and
                ' ReDim Preserve to the old length adds one slot at the end. For example, length 3
                ' becomes upper bound 3, which is length 4.
                If LVItems Is Nothing Then
                    ReDim LVItems(0)
                Else
                    ReDim Preserve LVItems(LVItems.Length)
                End If
                AddTolvMain(mImportActivityCls, False, LVItems)

                ' Once the buffer passes 10000 items (at 10001), they are added in one AddRange
                ' and the buffer restarts. This keeps the array copies from ReDim Preserve
                ' bounded.
                If LVItems.Length > 10000 Then
                    lvActivity.Items.AddRange(LVItems)
                    LVItems = Nothing

                End If
            End While

            ' Adds the final partial batch.
            If LVItems IsNot Nothing Then
                lvActivity.Items.AddRange(LVItems)
            End If
            ToolTip1.SetToolTip(lvActivity, "Activities = " & lvActivity.Items.Count)

            If lvActivity.Items.Count > 0 Then
                Dim AlternateRowHighlight As Boolean = gUser.ListView(False).AlternateRowHighlight

                ' Selects the first row only when the list is not empty, since indexing an empty
                ' list would throw.
                lvActivity.Items(0).Selected = True
            End If

        Catch ex As Exception
            modErrorHandler.DisplayError(ex, True)
        Finally

        End Try
    End Sub

#End Region


End Class
