' Stores per-user column layouts for WinForms ListView controls, one row per column keyed by
' ListViewControl and UserID, in a table named from the table prefix plus "CtrlSetupListView".
' LoadAll picks one user's rows, falling back to "_System" rows and then to rows with no UserID.
' SetupLVCtrl then builds the ListView's headers and a "Customize" context menu from the loaded
' rows. Menu clicks go through tsmiCustomize_Click, which edits the live headers and sets ByRef
' flags for the caller. UpdateUsersSettings later writes header order, width and check marks back
' to the user's rows, first copying a fallback set to the user with CopyToUser.
Imports System.Data.Odbc
Imports SeltaNia.MyUtils.General
Imports SeltaNia.MyUtils.MyODBC
Imports SeltaNia.MyUtils.DotNetUtils

''' <summary>
''' Each instance holds a loaded set of rows with a current position inherited from
''' classGenericDataAccess; the properties at the end read and write the current row through mRow.
''' </summary>
Public Class classListViewCtrlSetup
    Inherits classGenericDataAccess

    ''' <summary>
    ''' Entries of the Customize submenu, added in declaration order by InitializeCustomizeMenu.
    ''' Names starting with "Sep" become separators; the others become items whose Name is the enum
    ''' name, so tsmiCustomize_Click can turn it back into a value with Enum.TryParse.
    ''' </summary>
    Public Enum LVCustomizeItems
        AlternateRowHighlight
        GridLines
        InactiveFontStyle
        SepOne
        ''' <summary>
        ''' Handled in tsmiCustomize_Click by calling ResetToDefaults.
        ''' </summary>
        ResetToDefault
        SepTwo
    End Enum

    ''' <summary>
    ''' The same name is passed to the base constructor and used in every query built by hand in
    ''' this class.
    ''' </summary>
    Private mTableName As String = Nothing
    ''' <summary>
    ''' Name of the ListView last passed to SetupLVCtrl, so the instance UpdateUsersSettings can
    ''' find that control again among a form's controls.
    ''' </summary>
    Private mLVName As String = ""
    ''' <summary>
    ''' Only ever cleared in this class; the instance UpdateUsersSettings saves nothing unless it
    ''' has been set True.
    ''' </summary>
    Public mNeedsUpdating As Boolean = False

    Public Sub New(ByVal DBCon As OdbcConnection, ByVal TablePrefix As String, Optional ByVal DBTrans As OdbcTransaction = Nothing)
        MyBase.New(TablePrefix & "CtrlSetupListView", DBCon, DBTrans)

        mTableName = TablePrefix & "CtrlSetupListView"
    End Sub

    ''' <summary>
    ''' Loads the rows for UID through LoadByUID; a load error goes to DisplayError instead of being
    ''' thrown, so construction itself does not fail on it.
    ''' </summary>
    Public Sub New(ByVal DBCon As OdbcConnection, ByVal UID As String, ByVal TablePrefix As String, Optional ByVal DBTrans As OdbcTransaction = Nothing)
        MyBase.New(TablePrefix & "CtrlSetupListView", DBCon, DBTrans)
        mTableName = TablePrefix & "CtrlSetupListView"

        Try
            LoadByUID(UID, False)
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Connection-string form passed on to the base class, with no transaction.
    ''' </summary>
    Friend Sub New(ByVal DBConStr As String, ByVal TablePrefix As String)
        MyBase.New(TablePrefix & "CtrlSetupListView", DBConStr)
        mTableName = TablePrefix & "CtrlSetupListView"
    End Sub

    ''' <summary>
    ''' Starts a new row, fills it, saves it at once and then advances ColOrder by one. A caller
    ''' starting at 0 and calling three times gets orders 0, 1 and 2, and is left holding 3.
    ''' </summary>
    Friend Overloads Sub Add(ByVal ColName As String, ByVal ColText As String, ByVal ColWidth As Integer, ByRef ColOrder As Integer, ByVal LVCtrl As MyListViewControl, _
                   Optional ByVal ColAlign As HorizontalAlignment = HorizontalAlignment.Left, _
                   Optional ByVal IsEnabled As Boolean = True, Optional ByVal IsVisible As Boolean = True, Optional ByVal Enabled_Key As String = "", _
                   Optional ByVal User_ID As String = "", Optional ByVal DisableRemoval As Boolean = False)
        Try
            ' Starts a new row through the base Add; the setters below write into that row before
            ' Save.
            Add(True)
            With Me
                .ColumnName = ColName
                .ColumnText = ColText
                .ColumnWidth = ColWidth
                .ColumnAlignment = ColAlign
                .ColumnOrder = ColOrder
                .Enabled = IsEnabled
                .EnabledKey = Enabled_Key
                .Visible = IsVisible
                .ListViewControl = LVCtrl
                .UserID = User_ID
                .DisableColumnRemoval = DisableRemoval
                .Save()
            End With
            ' Reached only when Save did not throw, so a failed insert leaves the caller's counter
            ' unchanged.
            ColOrder += 1
        Catch ex As Exception
            Throw
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Loads the rows for one ListView with a fallback chain: the user's own rows, then rows with
    ''' UserID "_System", then rows with a null UserID. For user "U1" the first query filters on
    ''' UserID = 'U1', and the next two run only while Count is still 0. An empty User_ID loads only
    ''' the null-user rows, with no fallback.
    ''' </summary>
    Friend Overloads Sub LoadAll(ByVal LVCtrl As MyListViewControl, ByVal User_ID As String)
        Dim SQL As String = ""

        Try
            SQL = "Select * From " & mTableName & " Where ListViewControl = '" & LVCtrl.ToString & "' "
            ' The special value "_allusers" adds no UserID filter and no Order By, so every user's
            ' rows for the control are loaded.
            If User_ID <> "_allusers" Then
                If User_ID = "" Then
                    SQL &= "And UserID Is Null "
                Else
                    ' Single quotes in the user ID are doubled so the value stays one SQL string
                    ' literal.
                    SQL &= "And UserID = '" & User_ID.Replace("'", "''") & "' "
                End If
                SQL &= "Order By ColumnOrder"
            Else
                ' Clearing User_ID here keeps both fallback queries below from running.
                User_ID = ""
            End If
            Load(SQL, False)

            ' Callers detect that a fallback happened by comparing the loaded UserID with the one
            ' they asked for, as UpdateUsersSettings does.
            If Count = 0 AndAlso User_ID <> "" Then
                SQL = "Select * From " & mTableName & " Where ListViewControl = '" & LVCtrl.ToString & "' "
                SQL &= "And UserID = '_System' "
                SQL &= "Order By ColumnOrder"
                Load(SQL, False)
            End If
            ' Last fallback: the rows with no UserID.
            If Count = 0 AndAlso User_ID <> "" Then
                SQL = "Select * From " & mTableName & " Where ListViewControl = '" & LVCtrl.ToString & "' "
                SQL &= "And UserID Is Null "
                SQL &= "Order By ColumnOrder"
                Load(SQL, False)
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Deletes only when the loaded rows really carry User_ID, as read from the current record, or
    ''' when "_allusers" was asked for. A user with no rows of their own therefore does not have the
    ''' "_System" or null-user rows deleted for them. An empty User_ID matches null-user rows,
    ''' because UserID reads DBNull as "".
    ''' </summary>
    Friend Overloads Sub DeleteAll(ByVal LVCtrl As MyListViewControl, ByVal User_ID As String)
        Try
            'Get All Items
            LoadAll(LVCtrl, User_ID)
            If Count > 0 Then
                'If We Have a Match or if We're Deleting Everything
                If UserID = User_ID OrElse User_ID = "_allusers" Then
                    'Then Clear Them
                    MyBase.DeleteAll()
                End If
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a copy of each row GetNext yields from this instance under User_ID, using a second
    ''' instance that shares the connection and transaction. The caller loads the source set first,
    ''' as UpdateUsersSettings does after a LoadAll that fell back.
    ''' </summary>
    Public Sub CopyToUser(ByVal User_ID As String)
        Dim LocalCls As classListViewCtrlSetup = Nothing

        Try
            'Make a Cls to Add the Header Columns
            LocalCls = New classListViewCtrlSetup(mDBCon, gTablePrefix, mDBTrans)
            With LocalCls
                'Loop Through the List of Header Columns
                While GetNext()
                    .Add(True)
                    .ColumnAlignment = ColumnAlignment
                    .ColumnName = ColumnName
                    .ColumnOrder = ColumnOrder
                    .ColumnText = ColumnText
                    .ColumnWidth = ColumnWidth
                    .Enabled = Enabled
                    .EnabledKey = EnabledKey
                    .Visible = Visible
                    .ListViewControl = ListViewControl
                    .UserID = User_ID
                    .DisableColumnRemoval = DisableColumnRemoval
                    .Save()
                End While
            End With

        Catch ex As Exception
            Throw
        Finally
            DisposeObject(LocalCls)
        End Try
    End Sub

    ''' <summary>
    ''' Resets LVCtrl to a details view with reorderable, clickable headers. It then adds a header
    ''' for each loaded row that is Enabled, Visible and not excluded by
    ''' MyCheckEnabledKey(EnabledKey), in the order GetNext yields them. Each such row without
    ''' DisableColumnRemoval also gets a checkable Customize item, and hidden columns show up
    ''' unchecked. Errors are shown rather than thrown.
    ''' </summary>
    Public Sub SetupLVCtrl(ByVal LVCtrl As ListView, ByVal CMSCtrl As ContextMenuStrip, ByVal OnClick As EventHandler)
        Dim tsmiCustomize As ToolStripMenuItem = Nothing
        Dim ColMenu As ToolStripMenuItem = Nothing

        Try
            ' Without a context menu there is no Customize item; the menu step in the loop below
            ' checks CMSCtrl again and is skipped.
            If CMSCtrl IsNot Nothing Then
                InitializeCustomizeMenu(CMSCtrl, OnClick)
                tsmiCustomize = CType(CMSCtrl.Items.Item("tsmiCustomize"), ToolStripMenuItem)
            End If

            ' Remembered so the instance UpdateUsersSettings can find this control by name later.
            mLVName = LVCtrl.Name

            ' Assigned even when CMSCtrl is Nothing, which leaves the ListView with no context
            ' menu.
            LVCtrl.ContextMenuStrip = CMSCtrl
            With LVCtrl
                .AllowColumnReorder = True
                .FullRowSelect = True
                .GridLines = False
                .HeaderStyle = ColumnHeaderStyle.Clickable
                .HideSelection = False
                .HoverSelection = False
                .MultiSelect = True
                .Scrollable = True
                .Sorting = SortOrder.Ascending
                .ListViewItemSorter = New classListViewSorter
                .View = View.Details
                ' Existing headers and items are cleared, so the caller fills the items again
                ' after this call.
                .Columns.Clear()
                .Items.Clear()
            End With

            While GetNext()
                ' A row for which MyCheckEnabledKey returns True is left out entirely, with no
                ' header and no menu item.
                If Enabled AndAlso Not (MyCheckEnabledKey(EnabledKey)) Then
                    If Visible Then
                        LVCtrl.Columns.Add(ColumnName, ColumnText, ColumnWidth, ColumnAlignment, "")
                    End If
                    If CMSCtrl IsNot Nothing AndAlso Not (DisableColumnRemoval) Then
                        ' The item's Name is ColumnName, the same key as the header, so
                        ' tsmiCustomize_Click and UpdateUsersSettings can match the two.
                        ColMenu = New ToolStripMenuItem(ColumnText, Nothing, OnClick, ColumnName)
                        ColMenu.Checked = Visible
                        tsmiCustomize.DropDownItems.Add(ColMenu)
                    End If
                End If
            End While

            ' Replaces the sorter set above with one constructed with 0 and SortOrder.Ascending.
            LVCtrl.ListViewItemSorter = New classListViewSorter(0, SortOrder.Ascending)
            ' Returns the record position to the first row after the walk.
            GetFirst()
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the Customize item and its fixed submenu from LVCustomizeItems; SetupLVCtrl calls it
    ''' on every setup.
    ''' </summary>
    Private Sub InitializeCustomizeMenu(ByVal CMSCtrl As ContextMenuStrip, ByVal OnClick As EventHandler)
        Dim LVMenu As ToolStripMenuItem = Nothing
        Dim LVMenuComb As ToolStripComboBox = Nothing
        Dim LVSubMenu As ToolStripMenuItem = Nothing
        Dim LVSep As ToolStripSeparator = Nothing

        Dim State As LVCustomizeItems
        Dim TempState As String

        Try
            ' An existing Customize item is removed so repeated setups don't stack menus. A
            ' separator is added only when the menu has other items but no Customize item, so
            ' rebuilding does not add another separator each time.
            If CMSCtrl.Items.Item("tsmiCustomize") IsNot Nothing Then
                CMSCtrl.Items.RemoveByKey("tsmiCustomize")
            ElseIf CMSCtrl.Items.Count > 0 Then
                LVSep = New ToolStripSeparator
                CMSCtrl.Items.Add(LVSep)
            End If
            LVMenu = New ToolStripMenuItem("Customize", Nothing, Nothing, "tsmiCustomize")
            CMSCtrl.Items.Add(LVMenu)

            ' Enum.GetValues returns values in numeric order, which here is declaration order, so
            ' the submenu follows the enum.
            For Each State In System.Enum.GetValues(GetType(LVCustomizeItems))
                If State.ToString.StartsWith("Sep") Then
                    LVSep = New ToolStripSeparator
                    LVSep.Name = State.ToString
                    ' Exactly one of LVSubMenu and LVSep is set on each pass; the Is Nothing test
                    ' below picks which one is added.
                    LVSubMenu = Nothing
                Else
                    ' ParseByCase is applied only to the display text; the Name stays the raw enum
                    ' name for TryParse in the click handler.
                    LVSubMenu = New ToolStripMenuItem(ParseByCase(State.ToString), Nothing, OnClick, State.ToString)
                    LVSep = Nothing
                End If
                Select Case State
                    Case LVCustomizeItems.AlternateRowHighlight
                        ' Check marks start from the settings stored on gUser.
                        LVSubMenu.Checked = gUser.ListView.AlternateRowHighlight
                    Case LVCustomizeItems.GridLines
                        LVSubMenu.Checked = gUser.ListView.GridLines
                    Case LVCustomizeItems.InactiveFontStyle
                        ' The combo box lists each InactiveListingFontStyle name except "Null".
                        ' Its Name "tscbInactiveFontStyle" does not parse as an LVCustomizeItems
                        ' value, which is how tsmiCustomize_Click tells it apart.
                        LVMenuComb = New ToolStripComboBox("tscbInactiveFontStyle")
                        LVMenuComb.DropDownStyle = ComboBoxStyle.DropDownList
                        For Each TempState In System.Enum.GetNames(GetType(InactiveListingFontStyle))
                            If TempState <> "Null" Then LVMenuComb.Items.Add(TempState)
                        Next TempState
                        ' Preselects the user's current style by its name.
                        LVMenuComb.Text = gUser.ListView.InactiveListingFontStyle.ToString
                        ' Shares the menu's OnClick handler, so choosing a style reaches
                        ' tsmiCustomize_Click with the combo box as sender.
                        AddHandler LVMenuComb.SelectedIndexChanged, OnClick
                        LVSubMenu.DropDownItems.Add(LVMenuComb)
                End Select
                If LVSubMenu Is Nothing Then
                    LVMenu.DropDownItems.Add(LVSep)
                Else
                    LVMenu.DropDownItems.Add(LVSubMenu)
                End If
            Next State
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            LVMenu = Nothing
            LVMenuComb = Nothing
            LVSubMenu = Nothing
            LVSep = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Puts the rows back to the null-UserID defaults. When the rows belong to someone other than
    ''' gUser.UserID, the null-user rows are loaded. If that leaves no valid record, the user's rows
    ''' are deleted and rebuilt from a copy. For gUser's own rows, the defaults are either loaded in
    ''' their place or written over them, with disabled columns kept disabled.
    ''' </summary>
    Public Sub ResetToDefaults()
        Dim DisabledColNames As New Collection
        ' Captured before any reload, because LoadAll replaces the current rows.
        Dim TempListControl As MyListViewControl = ListViewControl
        Dim TempUID As String = ""
        Dim TempLV As MyListViewControl = MyListViewControl.None
        Dim LocalList As classListViewCtrlSetup = Nothing

        Try
            GetFirst()
            If UserID <> gUser.UserID Then
                TempUID = UserID
                TempLV = ListViewControl
                LoadAll(ListViewControl, "")
                ' Taken when loading the null-user rows leaves no valid current record; otherwise
                ' this branch ends with those rows loaded and nothing saved.
                If Not (mValidRecord) Then
                    DeleteAll(TempLV, TempUID)
                    ' Source rows are those for "_" plus the user ID, so "U1" loads "_U1". LoadAll
                    ' falls back to "_System" and then null-user rows when there are none.
                    LoadAll(TempLV, "_" & TempUID)
                    CopyToUser(TempUID)
                    Exit Sub
                End If
            Else
                While GetNext()
                    If Not (Enabled) Then
                        ' Keyed by ColumnName, so a second row with the same name would make
                        ' Collection.Add throw.
                        DisabledColNames.Add(ColumnName, ColumnName)
                    End If
                End While

                ' With no disabled columns the user's rows are deleted and the defaults loaded.
                ' From then on LoadAll for this user finds no rows of their own and falls back.
                If DisabledColNames.Count = 0 Then
                    GetFirst()
                    MyBase.DeleteAll()
                    LoadAll(TempListControl, "")
                Else
                    GetFirst()
                    ' Defaults are read through a second instance while this one's rows are
                    ' overwritten in place, keeping their UserID and DisableColumnRemoval.
                    LocalList = New classListViewCtrlSetup(mDBCon, gTablePrefix)
                    LocalList.LoadAll(ListViewControl, "")
                    While LocalList.GetNext
                        ' Pairs rows by position: the n-th default row overwrites the n-th row of
                        ' this instance.
                        GetNext()
                        With LocalList
                            ColumnAlignment = .ColumnAlignment
                            ColumnName = .ColumnName
                            ColumnOrder = .ColumnOrder
                            ColumnText = .ColumnText
                            ColumnWidth = .ColumnWidth
                            EnabledKey = .EnabledKey
                            Visible = .Visible
                            Enabled = .Enabled
                            ' A column the user had disabled stays disabled even when the default
                            ' row enables it.
                            If DisabledColNames.Contains(LocalList.ColumnName) Then
                                Enabled = False
                            End If
                            Save()
                        End With
                    End While
                End If
            End If

        Catch ex As Exception
            Throw
        Finally
            DisposeObject(LocalList)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the layout of the ListView named in SetupLVCtrl only when mNeedsUpdating is set. Find
    ''' with True also searches nested controls.
    ''' </summary>
    Public Sub UpdateUsersSettings(ByVal Controls As Control.ControlCollection, ByVal User_ID As String)
        Dim lvCtrl As ListView = Nothing

        Try
            If mNeedsUpdating Then
                lvCtrl = CType(Controls.Find(mLVName, True)(0), ListView)
                UpdateUsersSettings(mDBCon, lvCtrl, ListViewControl, lvCtrl.ContextMenuStrip, User_ID)
                ' Cleared after the shared overload returns; that overload shows its own errors
                ' instead of throwing, so the flag is cleared even when saving failed there.
                mNeedsUpdating = False
            End If
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' When the table is missing, creates it with its columns, a primary key on UniqueID and an
    ''' index, and returns True only in that case. DisableColumnRemoval is passed to Columns.Add on
    ''' every call, whether or not the table was just created.
    ''' </summary>
    Public Shared Function CreateTable(ByVal DBCon As OdbcConnection, ByVal TablePrefix As String, ByVal DBTrans As OdbcTransaction) As Boolean
        Dim TableName As String = TablePrefix & "CtrlSetupListView"
        Dim comm As New OdbcCommand("", DBCon, DBTrans)
        Dim SQL As String = ""
        Dim rCreate As Boolean = False

        Try
            If Tables.DoesExist(DBCon, DBTrans, TableName, False) = False Then
                ' Created with only the key column; the other columns are added one at a time
                ' below.
                SQL = "Create Table [" & TableName & "] ([UniqueID] VarChar (50) Not Null)"
                comm.CommandText = SQL
                comm.ExecuteNonQuery()

                Columns.Add(DBCon, DBTrans, TableName, "ListViewControl", OdbcType.VarChar, False, 100, Nothing)
                Columns.Add(DBCon, DBTrans, TableName, "ColumnName", OdbcType.VarChar, False, 100, Nothing)
                Columns.Add(DBCon, DBTrans, TableName, "ColumnText", OdbcType.VarChar, False, 100, Nothing)
                Columns.Add(DBCon, DBTrans, TableName, "ColumnOrder", OdbcType.Int, False, -1, Nothing)
                Columns.Add(DBCon, DBTrans, TableName, "ColumnWidth", OdbcType.Int, False, -1, Nothing)
                Columns.Add(DBCon, DBTrans, TableName, "ColumnAlignment", OdbcType.Int, False, -1, Nothing)
                Columns.Add(DBCon, DBTrans, TableName, "UserID", OdbcType.VarChar, False, 50, Nothing)
                ' Visible, Enabled and DisableColumnRemoval are SmallInt flags, read back through
                ' Convert.ToBoolean in the properties.
                Columns.Add(DBCon, DBTrans, TableName, "Visible", OdbcType.SmallInt, False, -1, Nothing)
                Columns.Add(DBCon, DBTrans, TableName, "Enabled", OdbcType.SmallInt, False, -1, Nothing)
                Columns.Add(DBCon, DBTrans, TableName, "EnabledKey", OdbcType.VarChar, False, 100, Nothing)
                Columns.Add(DBCon, DBTrans, TableName, "EnteredDate", OdbcType.DateTime, False, -1, Nothing)
                Columns.Add(DBCon, DBTrans, TableName, "EnteredUserID", OdbcType.VarChar, False, 25, Nothing)
                Columns.Add(DBCon, DBTrans, TableName, "ModifiedDate", OdbcType.DateTime, False, -1, Nothing)
                Columns.Add(DBCon, DBTrans, TableName, "ModifiedUserID", OdbcType.VarChar, False, 25, Nothing)

                SQL = "ALTER TABLE " & TableName & " ADD CONSTRAINT PK_" & TableName & " PRIMARY KEY (UniqueID)"
                comm.CommandText = SQL
                comm.ExecuteNonQuery()

                ' The index column order matches LoadAll's filter on UserID and ListViewControl
                ' and its Order By ColumnOrder.
                SQL = "Create Index IDX01_" & TableName & " On [" & TableName & "] ([UserID], [ListViewControl], [ColumnOrder])"
                comm.CommandText = SQL
                comm.ExecuteNonQuery()

                rCreate = True
            End If

            Columns.Add(DBCon, DBTrans, TableName, "DisableColumnRemoval", OdbcType.SmallInt, False, -1, Nothing)
        Catch ex As Exception
            Throw
        Finally
            comm.Dispose()
        End Try

        Return rCreate
    End Function

    ''' <summary>
    ''' Writes the live layout of LVCtrl back to User_ID's rows. If LoadAll fell back, the fallback
    ''' rows are copied to the user and reloaded first, and a second mismatch raises an error that
    ''' DisplayError shows. Each row then takes its order and width from the header or the menu
    ''' check mark and is saved.
    ''' </summary>
    Friend Shared Sub UpdateUsersSettings(ByVal DBCon As OdbcConnection, ByVal LVCtrl As ListView, ByVal WhichLVCtrl As MyListViewControl, ByVal CMSCtrl As ContextMenuStrip, _
                                    ByVal User_ID As String)
        Dim LVCtrlCls As classListViewCtrlSetup = Nothing
        Dim tsmiCustomize As ToolStripMenuItem = Nothing
        Dim tsmiCurrLVItem As ToolStripMenuItem = Nothing
        ' Columns without a header get orders 100, 101 and so on in row order. Two hidden columns
        ' therefore get 100 and 101, sorting after shown columns whose DisplayIndex starts at 0.
        Dim ColOffset As Integer = 100

        Try
            'Get The LVCls
            LVCtrlCls = New classListViewCtrlSetup(DBCon, gTablePrefix)
            LVCtrlCls.LoadAll(WhichLVCtrl, User_ID)
            ' UserID comes from the loaded current record; a mismatch means LoadAll returned a
            ' fallback set.
            If LVCtrlCls.UserID <> User_ID Then
                LVCtrlCls.CopyToUser(User_ID)
                LVCtrlCls.LoadAll(WhichLVCtrl, User_ID)
                If LVCtrlCls.UserID <> User_ID Then
                    Throw New ApplicationException("Unable To Create New ListView Column Configuration")
                End If
            End If

            ' Looks up the Customize item by the key InitializeCustomizeMenu gave it.
            tsmiCustomize = CType(CMSCtrl.Items("tsmiCustomize"), ToolStripMenuItem)

            'Save The Settings
            While LVCtrlCls.GetNext
                ' Columns that cannot be removed have no menu item, so their order and width come
                ' straight from the ListView header. One with no header (hidden, disabled or
                ' excluded by its EnabledKey) keeps its stored row.
                If LVCtrlCls.DisableColumnRemoval Then
                    If LVCtrl.Columns.ContainsKey(LVCtrlCls.ColumnName) Then
                        LVCtrlCls.ColumnOrder = LVCtrl.Columns.Item(LVCtrlCls.ColumnName).DisplayIndex
                        LVCtrlCls.ColumnWidth = LVCtrl.Columns.Item(LVCtrlCls.ColumnName).Width
                    End If
                Else
                    ' Looked up by ColumnName, the key SetupLVCtrl gave each column's menu item.
                    tsmiCurrLVItem = CType(tsmiCustomize.DropDownItems.Item(LVCtrlCls.ColumnName), ToolStripMenuItem)
                    ' No menu item means SetupLVCtrl left the column out, as disabled or excluded
                    ' by its EnabledKey. Either way it is saved as hidden and disabled.
                    If tsmiCurrLVItem Is Nothing Then
                        LVCtrlCls.Visible = False
                        LVCtrlCls.Enabled = False
                        LVCtrlCls.ColumnOrder = ColOffset
                        ColOffset += 1
                    Else
                        ' The check mark, which tsmiCustomize_Click flips together with the
                        ' header, decides Visible.
                        LVCtrlCls.Visible = tsmiCurrLVItem.Checked
                        If tsmiCurrLVItem.Checked Then
                            ' DisplayIndex records any drag reordering, since SetupLVCtrl turns
                            ' AllowColumnReorder on.
                            LVCtrlCls.ColumnOrder = LVCtrl.Columns.Item(LVCtrlCls.ColumnName).DisplayIndex
                            LVCtrlCls.ColumnWidth = LVCtrl.Columns.Item(LVCtrlCls.ColumnName).Width
                        Else
                            ' An unchecked column keeps its stored width and only moves to the end
                            ' of the order.
                            LVCtrlCls.ColumnOrder = ColOffset
                            ColOffset += 1
                        End If
                    End If
                End If
                LVCtrlCls.Save()
            End While
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            DisposeObject(LVCtrlCls)
            tsmiCurrLVItem = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Handles every item SetupLVCtrl wires to OnClick; the caller passes its ListView and setup
    ''' instance and acts on the ByRef flags afterwards. Reload is raised for row highlighting, font
    ''' style or a column being shown. SetupLV is raised after a reset. UpdateSettings is raised
    ''' when a column is shown or hidden, and cleared by a reset.
    ''' </summary>
    Public Shared Sub tsmiCustomize_Click(ByVal sender As Object, ByVal e As EventArgs, ByVal LVCtrl As ListView, ByVal LVCtrlCls As classListViewCtrlSetup, _
                                          ByRef Reload As Boolean, ByRef SetupLV As Boolean, ByRef UpdateSettings As Boolean)
        Dim tsmiCurrCustItem As ToolStripItem = CType(sender, ToolStripItem)
        Dim tsmiCurrLVItem As ToolStripMenuItem = Nothing
        Dim LVCust As LVCustomizeItems

        Try
            ' Senders are told apart by Name: LVCustomizeItems names are menu entries,
            ' "tscbInactiveFontStyle" is the combo box, and any other name is a column item named
            ' by ColumnName.
            If System.Enum.TryParse(tsmiCurrCustItem.Name, LVCust) Then
                tsmiCurrLVItem = CType(sender, ToolStripMenuItem)
                Select Case LVCust
                    Case LVCustomizeItems.AlternateRowHighlight
                        tsmiCurrLVItem.Checked = Not (tsmiCurrLVItem.Checked)
                        gUser.ListView(True).AlternateRowHighlight = tsmiCurrLVItem.Checked
                        Reload = True
                    Case LVCustomizeItems.GridLines
                        tsmiCurrLVItem.Checked = Not (tsmiCurrLVItem.Checked)
                        gUser.ListView(True).GridLines = tsmiCurrLVItem.Checked
                        ' Grid lines are applied to the control directly, so no Reload is
                        ' requested.
                        LVCtrl.GridLines = tsmiCurrLVItem.Checked

                    Case LVCustomizeItems.InactiveFontStyle
                        ' A click on the entry itself only opens its submenu with the combo box.
                    Case LVCustomizeItems.ResetToDefault
                        LVCtrlCls.ResetToDefaults()
                        SetupLV = True
                        ' ResetToDefaults has already written the rows, so no save of the current
                        ' layout is requested.
                        UpdateSettings = False

                    Case Else
                        MsgBox("Menu Item Not Yet Configured", MsgBoxStyle.Information, gMsgTitle)
                End Select
            ElseIf tsmiCurrCustItem.Name = "tscbInactiveFontStyle" Then
                ' The combo box Text is the chosen enum name, parsed back into
                ' InactiveListingFontStyle.
                gUser.ListView(True).InactiveListingFontStyle = CType([Enum].Parse(GetType(InactiveListingFontStyle), tsmiCurrCustItem.Text), InactiveListingFontStyle)
                Reload = True
            Else
                tsmiCurrLVItem = CType(sender, ToolStripMenuItem)
                ' A checked item means its column is shown, so this refuses to hide the only
                ' remaining header and leaves the check mark as it was.
                If tsmiCurrLVItem.Checked AndAlso LVCtrl.Columns.Count = 1 Then
                    MsgBox("You may not hide the last available Column", MsgBoxStyle.Information, gMsgTitle)
                    Exit Sub
                Else
                    'Update Columns Here
                    UpdateSettings = True
                    ' Flipped before the branch, so Checked now means the column is being shown.
                    tsmiCurrLVItem.Checked = Not (tsmiCurrLVItem.Checked)
                    If tsmiCurrLVItem.Checked Then
                        ' Walks the loaded rows to the one whose ColumnName matches the item Name,
                        ' for its text, width and alignment.
                        LVCtrlCls.GetFirst()
                        While LVCtrlCls.ColumnName <> tsmiCurrCustItem.Name
                            LVCtrlCls.GetNext()
                        End While
                        ' The header is added at the end; its final position is saved later from
                        ' DisplayIndex by UpdateUsersSettings.
                        LVCtrl.Columns.Add(LVCtrlCls.ColumnName, LVCtrlCls.ColumnText, LVCtrlCls.ColumnWidth, LVCtrlCls.ColumnAlignment, "")
                        Reload = True
                    Else
                        LVCtrl.Columns.RemoveByKey(tsmiCurrCustItem.Name)
                    End If
                End If
            End If
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            tsmiCurrCustItem = Nothing
            tsmiCurrLVItem = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Stored as the enum name and parsed case-insensitively; reads as None when there is no valid
    ''' record or the field is DBNull.
    ''' </summary>
    Friend Property ListViewControl() As MyListViewControl
        Get
            If mValidRecord AndAlso mRow("ListViewControl") IsNot System.DBNull.Value Then
                Return CType([Enum].Parse(GetType(MyListViewControl), CStr(mRow("ListViewControl")), True), MyListViewControl)
            Else
                Return MyListViewControl.None
            End If
        End Get
        Set(ByVal value As MyListViewControl)
            SetDBField(mRow, "ListViewControl", value.ToString)
        End Set
    End Property
    ''' <summary>
    ''' The key shared by the ListView header, the Customize item and DisabledColNames in
    ''' ResetToDefaults.
    ''' </summary>
    Public Property ColumnName() As String
        Get
            If mValidRecord AndAlso mRow("ColumnName") IsNot System.DBNull.Value Then
                Return mRow("ColumnName").ToString
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "ColumnName", value)
        End Set
    End Property
    Public Property ColumnText() As String
        Get
            If mValidRecord AndAlso mRow("ColumnText") IsNot System.DBNull.Value Then
                Return mRow("ColumnText").ToString
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "ColumnText", value)
        End Set
    End Property
    Public Property ColumnOrder() As Integer
        Get
            If mValidRecord AndAlso mRow("ColumnOrder") IsNot System.DBNull.Value Then
                Return Convert.ToInt32(mRow("ColumnOrder"))
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Integer)
            SetDBField(mRow, "ColumnOrder", value)
        End Set
    End Property
    ''' <summary>
    ''' Reads as 100 when unset, unlike ColumnOrder, which reads as 0.
    ''' </summary>
    Public Property ColumnWidth() As Integer
        Get
            If mValidRecord AndAlso mRow("ColumnWidth") IsNot System.DBNull.Value Then
                Return Convert.ToInt32(mRow("ColumnWidth"))
            Else
                Return 100
            End If
        End Get
        Set(ByVal value As Integer)
            SetDBField(mRow, "ColumnWidth", value)
        End Set
    End Property
    ''' <summary>
    ''' Stored as the integer value of HorizontalAlignment; reads as Left when unset.
    ''' </summary>
    Public Property ColumnAlignment() As HorizontalAlignment
        Get
            If mValidRecord AndAlso mRow("ColumnAlignment") IsNot System.DBNull.Value Then
                Return CType(Convert.ToInt32(mRow("ColumnAlignment")), HorizontalAlignment)
            Else
                Return HorizontalAlignment.Left
            End If
        End Get
        Set(ByVal value As HorizontalAlignment)
            SetDBField(mRow, "ColumnAlignment", value)
        End Set
    End Property
    ''' <summary>
    ''' Both null and a missing record read as "", so an empty UserID compares equal to the rows
    ''' LoadAll finds with "UserID Is Null".
    ''' </summary>
    Public Property UserID() As String
        Get
            If mValidRecord AndAlso mRow("UserID") IsNot System.DBNull.Value Then
                Return mRow("UserID").ToString
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "UserID", value)
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other flags, this one reads as True when there is no valid record or the field is
    ''' DBNull.
    ''' </summary>
    Public Property Visible() As Boolean
        Get
            If mValidRecord = False OrElse mRow("Visible") Is System.DBNull.Value OrElse Convert.ToBoolean(mRow("Visible")) Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            SetDBField(mRow, "Visible", value)
        End Set
    End Property
    ''' <summary>
    ''' DBNull reads as False, and SetupLVCtrl then gives that row no header and no menu item.
    ''' </summary>
    Public Property Enabled() As Boolean
        Get
            If mValidRecord AndAlso mRow("Enabled") IsNot System.DBNull.Value Then
                Return Convert.ToBoolean(mRow("Enabled"))
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            SetDBField(mRow, "Enabled", value)
        End Set
    End Property
    ''' <summary>
    ''' SetupLVCtrl passes this to MyCheckEnabledKey; reads as "" when unset.
    ''' </summary>
    Public Property EnabledKey() As String
        Get
            If mValidRecord AndAlso mRow("EnabledKey") IsNot System.DBNull.Value Then
                Return mRow("EnabledKey").ToString
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "EnabledKey", value)
        End Set
    End Property
    ''' <summary>
    ''' DBNull reads as False, so such a column gets a Customize item and its visibility follows the
    ''' check mark.
    ''' </summary>
    Public Property DisableColumnRemoval() As Boolean
        Get
            If mValidRecord AndAlso mRow("DisableColumnRemoval") IsNot System.DBNull.Value Then
                Return Convert.ToBoolean(mRow("DisableColumnRemoval"))
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            SetDBField(mRow, "DisableColumnRemoval", value)
        End Set
    End Property

    ''' <summary>
    ''' Fills CombCtrl with the distinct user IDs that have rows for LVCtrl, sorted by UserID. IDs
    ''' starting with "_", such as "_System", are left out, and "Standard" goes first when present.
    ''' </summary>
    Friend Shared Sub LoadComb(ByVal LVCtrl As MyListViewControl, ByVal CombCtrl As ComboBox)
        Dim LocalList As classListViewCtrlSetup = Nothing
        Dim SQL As String = ""
        Dim StandardLV As Boolean = False

        Try
            LocalList = New classListViewCtrlSetup(gDBConnection, gTablePrefix)

            ' The query returns only UserID, so only that property carries data on these rows.
            SQL = "Select Distinct UserID From " & LocalList.mTableName & " Where ListViewControl = '" & LVCtrl.ToString & "' "
            SQL &= "Order By UserID "
            LocalList.Load(SQL, False)

            CombCtrl.Items.Clear()
            While LocalList.GetNext
                ' A null UserID reads as "" and is added as an empty entry, since it is neither
                ' "Standard" nor starts with "_".
                If LocalList.UserID = "Standard" Then
                    StandardLV = True
                ElseIf LocalList.UserID.StartsWith("_") Then
                Else
                    CombCtrl.Items.Add(LocalList.UserID)
                End If
            End While
            ' Inserted after the loop so it sits at index 0, ahead of the sorted IDs.
            If StandardLV Then CombCtrl.Items.Insert(0, "Standard")
        Catch ex As Exception
            Throw
        End Try
    End Sub

End Class
