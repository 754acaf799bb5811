' Stores and applies per-user tab page layouts for WinForms tab controls, using a table named from
' a prefix plus CtrlSetupTab. LoadAll fills the inherited record set, falling back from a user's
' own rows to "_System" rows and then to rows with no UserID. SetupTabCtrl turns the loaded rows
' into tab pages and a Customize submenu. tsmiCustomize_Click reacts to clicks on that submenu and
' reports back through ByRef flags, and UpdateUsersSettings writes the menu and tab state back as
' the user's own rows. The row properties read the record at the GetFirst/GetNext cursor and
' return fixed defaults when no valid row is current.
Option Explicit On

Imports System.Data.Odbc
Imports SeltaNia.MyUtils
Imports SeltaNia.MyUtils.MyODBC
Imports SeltaNia.MyUtils.General
''' <summary>
''' Each row describes one page of one tab control for one UserID, which is a real user, "_System",
''' or null for the default layout. It also holds the page's visibility, enabled flag, order and
''' multiline flags.
''' </summary>
Public Class classTabCtrlSetup  'Note - This table is critical on the Server side, this table keeps track of Tab that a User will see (ie a Specialist)
    Inherits classGenericDataAccess
    ''' <summary>
    ''' Holds the full prefixed table name that the SQL in LoadAll is built from.
    ''' </summary>
    Private mTableName As String = Nothing

    ''' <summary>
    ''' The enum names double as menu item keys. Names starting with "Sep" become separators, and
    ''' the rest become clickable items that tsmiCustomize_Click recognises by name.
    ''' </summary>
    Public Enum TabCustomizeItems
        MultiLine
        SepOne
        ResetToDefault
        SepTwo
    End Enum

#Region " Public Functions "

    ''' <summary>
    ''' Opens on the table without loading anything, so the record set stays empty until LoadAll or
    ''' another load call is made.
    ''' </summary>
    Sub New(ByVal DBCon As OdbcConnection, ByVal TablePrefix As String, Optional ByVal DBTrans As OdbcTransaction = Nothing)
        MyBase.New(TablePrefix + "CtrlSetupTab", DBCon, DBTrans, False, False, False)
        mTableName = TablePrefix + "CtrlSetupTab"
    End Sub

    ''' <summary>
    ''' Loads the rows for UID straight away. A failure is shown to the user and swallowed, so the
    ''' object may be left with no rows.
    ''' </summary>
    Sub New(ByVal DBCon As OdbcConnection, ByVal UID As String, ByVal TablePrefix As String, Optional ByVal DBTrans As OdbcTransaction = Nothing)
        MyBase.New(TablePrefix + "CtrlSetupTab", DBCon, DBTrans, False, False, False)
        mTableName = TablePrefix + "CtrlSetupTab"
        Try
            LoadByUID(UID, False)
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Uses a connection string instead of an open connection and loads nothing.
    ''' </summary>
    Friend Sub New(ByVal DBConStr As String, ByVal TablePrefix As String)
        MyBase.New(TablePrefix + "CtrlSetupTab", DBConStr)
        mTableName = TablePrefix + "CtrlSetupTab"
    End Sub

    'Loads all tab pages for this TabCtrl, then looks if a user(if sepcified) has any entries - else keep existing entries - else use System 
    'or if looking for _allusers entries but they don't exist, revert to empty entries
    Friend Overloads Sub LoadAll(ByVal TabCtrl As modDeclarations.MyTabControls, ByVal User_ID As String)
        Dim strSQL As String = ""

        Try
            ' The lookup falls back in order. With "U1", if "U1" has no rows the "_System" rows
            ' are loaded, and if those are also missing the null-user rows are loaded. With "",
            ' only the null-user rows are loaded, and with "_allusers" every row for the control
            ' is loaded unordered.
            strSQL = "Select * From " & mTableName & " Where TabControl = '" & TabCtrl.ToString & "' "
            If User_ID <> "_allusers" Then
                If User_ID = "" Then
                    strSQL &= "And UserID Is Null "
                Else
                    strSQL += "And UserID = '" & User_ID.Replace("'", "''") & "' "
                End If
                strSQL &= "Order By PageOrder"
            Else
                ' Blanking the id turns off both fallback queries below, so an empty "_allusers"
                ' result stays empty.
                User_ID = ""
            End If
            Load(strSQL, False)
            ' Count reflects the load just made. Each fallback Load replaces the whole record set.
            If Count = 0 AndAlso User_ID <> "" Then
                strSQL = "Select * From " & mTableName & " Where TabControl = '" & TabCtrl.ToString & "' "
                strSQL &= "And UserID = '_System' "
                strSQL &= "Order By PageOrder"
                Load(strSQL, False)
            End If
            If Count = 0 AndAlso User_ID <> "" Then
                strSQL = "Select * From " & mTableName & " Where TabControl = '" & TabCtrl.ToString & "' "
                strSQL &= "And UserID Is Null "
                strSQL &= "Order By PageOrder"
                Load(strSQL, False)
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Reloads with the LoadAll fallbacks, then deletes only when the current record belongs to
    ''' User_ID or "_allusers" was asked for. This way a user whose lookup fell back to "_System" or
    ''' default rows never deletes those shared rows.
    ''' </summary>
    Friend Overloads Sub DeleteAll(ByVal TabCtrl As modDeclarations.MyTabControls, ByVal User_ID As String)
        Try
            LoadAll(TabCtrl, User_ID)
            If Count > 0 Then
                If UserID = User_ID OrElse User_ID = "_allusers" Then
                    MyBase.DeleteAll()
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Walks the record set with GetNext from the current cursor and writes one new row per record
    ''' under User_ID, using a separate instance on the same connection. The source rows are left
    ''' unchanged.
    ''' </summary>
    Public Sub CopyToUser(ByVal User_ID As String)
        Dim LocalCls As classTabCtrlSetup = Nothing

        Try
            LocalCls = New classTabCtrlSetup(mDBCon, gTablePrefix)
            While GetNext()
                With LocalCls
                    ' Add(True) starts a fresh row in the helper. The property sets below fill it,
                    ' and Save writes it.
                    .Add(True)
                    .Enabled = Enabled
                    .MultiLine = MultiLine
                    .PageName = PageName
                    .Visible = Visible
                    .PageOrder = PageOrder
                    .TabControl = TabControl
                    .UserID = User_ID
                    .Save()
                End With
            End While

        Catch ex As Exception
            Throw
        Finally
            ' The helper is disposed even when a copy fails part way.
            DisposeObject(LocalCls)
        End Try
    End Sub

    ''' <summary>
    ''' Runs in two modes. Without HiddenPages, the control is emptied and each enabled, visible
    ''' record gets a new empty page plus a checked menu item, while enabled hidden records get an
    ''' unchecked item. With HiddenPages, existing page objects are moved between the two controls
    ''' and re-added in record order. Disabled records never get a menu item.
    ''' </summary>
    Public Sub SetupTabCtrl(ByVal TabCtrl As TabControl, ByVal CMSCtrl As ContextMenuStrip, ByVal OnClick As EventHandler, Optional ByVal HiddenPages As TabControl = Nothing)
        Dim tsmiCustomize As ToolStripMenuItem = Nothing
        Dim CurrPage As TabPage = Nothing
        ' Collects the pages to show, keyed by page name, so TabCtrl can be rebuilt in record
        ' order after the loop.
        Dim lstShownPages As New Collection

        Try
            InitializeCustomizeMenu(CMSCtrl, OnClick)
            ' The item was just added by InitializeCustomizeMenu, so the lookup by key finds it.
            tsmiCustomize = CType(CMSCtrl.Items("tsmiCustomize"), ToolStripMenuItem)

            If HiddenPages Is Nothing Then
                TabCtrl.TabPages.Clear()
            End If
            TabCtrl.AllowDrop = True
            ' MultiLine is read before the loop starts, so it comes from whichever record is
            ' current at this point.
            TabCtrl.Multiline = MultiLine
            CType(tsmiCustomize.DropDownItems(TabCustomizeItems.MultiLine.ToString), ToolStripMenuItem).Checked = MultiLine

            While GetNext()
                If Not HiddenPages Is Nothing Then       'Loading hidden pages
                    ' A disabled page is dropped from both controls and gets no menu item. An
                    ' enabled but hidden page is parked in HiddenPages and gets an unchecked item.
                    If Not Enabled OrElse Not Visible Then
                        If TabCtrl.TabPages.ContainsKey(PageName) Then
                            If Enabled Then
                                HiddenPages.TabPages.Add(TabCtrl.TabPages(PageName))
                            End If
                            TabCtrl.TabPages.RemoveByKey(PageName)
                        End If
                        If Enabled Then tsmiCustomize.DropDownItems.Add(New ToolStripMenuItem(PageText, Nothing, OnClick, PageName))
                    ElseIf TabCtrl.TabPages.ContainsKey(PageName) Then
                        ' The page is already on TabCtrl and only queued here. The Clear below
                        ' then re-adds it in record order.
                        lstShownPages.Add(TabCtrl.TabPages(PageName), PageName)
                    Else
                        ' A visible page parked in HiddenPages is taken back out so it can be
                        ' shown again.
                        lstShownPages.Add(HiddenPages.TabPages(PageName), PageName)
                        HiddenPages.TabPages.RemoveByKey(PageName)
                    End If
                Else
                    If Enabled Then
                        Dim Pageitem As New ToolStripMenuItem(PageText, Nothing, OnClick, PageName)
                        If Visible Then
                            CurrPage = New TabPage(PageText)
                            CurrPage.Name = PageName
                            TabCtrl.TabPages.Add(CurrPage)
                            Pageitem.Checked = True
                        Else
                            Pageitem.Checked = False
                        End If

                        tsmiCustomize.DropDownItems.Add(Pageitem)
                    End If
                End If

            End While

            ' Clearing and re-adding puts the shown pages in PageOrder sequence. Their checked
            ' menu items are appended after the unchecked items added inside the loop.
            If Not HiddenPages Is Nothing Then
                TabCtrl.TabPages.Clear()
                For Each CurrPage In lstShownPages
                    TabCtrl.TabPages.Add(CurrPage)

                    Dim tsmiCustPage As New ToolStripMenuItem(CurrPage.Text, Nothing, OnClick, CurrPage.Name)
                    tsmiCustPage.Checked = Not HiddenPages.TabPages.ContainsKey(PageName)

                    tsmiCustomize.DropDownItems.Add(tsmiCustPage)
                Next
            End If

        Catch ex As Exception
            ' Errors are shown to the user, not rethrown, so the caller carries on with whatever
            ' pages were set up.
            DisplayError(ex, True)
        Finally
            tsmiCustomize = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the Customize submenu from the enum in declaration order: the multiline toggle, a
    ''' separator, the reset item, then another separator. Page items added later by SetupTabCtrl
    ''' follow the second separator.
    ''' </summary>
    Private Sub InitializeCustomizeMenu(ByVal CMSCtrl As ContextMenuStrip, ByVal OnClick As EventHandler)
        Dim tsmiCustomize As ToolStripMenuItem = Nothing
        Dim tsmiCustItem As ToolStripMenuItem = Nothing
        Dim tsmiSeperator As ToolStripSeparator = Nothing

        Try
            'Clean out old Customize Menu's\Seperators
            If CMSCtrl.Items("tsmiCustomize") IsNot Nothing Then
                ' Removing the old item keeps repeated setups from stacking Customize entries. The
                ' separator added on the first call stays, so no new one is added here.
                CMSCtrl.Items.RemoveByKey("tsmiCustomize")
            Else
                If CMSCtrl.Items.Count > 0 Then
                    ' A separator is added only on the first setup, and only when the menu already
                    ' holds other items to keep apart from Customize.
                    tsmiSeperator = New ToolStripSeparator
                    CMSCtrl.Items.Add(tsmiSeperator)    'Add Seperator to seperate from Context Menu
                End If
            End If

            tsmiCustomize = New ToolStripMenuItem("Customize", Nothing, Nothing, "tsmiCustomize")
            CMSCtrl.Items.Add(tsmiCustomize)

            For Each CustItem As TabCustomizeItems In System.Enum.GetValues(GetType(TabCustomizeItems))
                If CustItem.ToString.StartsWith("Sep") Then
                    tsmiSeperator = New ToolStripSeparator
                    tsmiSeperator.Name = CustItem.ToString
                    tsmiCustItem = Nothing
                Else
                    ' The display text comes from the enum name through ParseByCase. The item name
                    ' stays the raw enum name for tsmiCustomize_Click to match.
                    tsmiCustItem = New ToolStripMenuItem(ParseByCase(CustItem.ToString, False), Nothing, OnClick, CustItem.ToString)
                    tsmiSeperator = Nothing
                End If

                Select Case CustItem
                    Case TabCustomizeItems.MultiLine
                        ' Only MultiLine reaches this case, and its item is never Nothing, so
                        ' setting Checked is sound here.
                        tsmiCustItem.Checked = MultiLine
                End Select
                If tsmiCustItem Is Nothing Then
                    tsmiCustomize.DropDownItems.Add(tsmiSeperator)
                Else
                    tsmiCustomize.DropDownItems.Add(tsmiCustItem)
                End If
            Next
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            tsmiCustomize = Nothing
            tsmiCustItem = Nothing
            tsmiSeperator = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' If the loaded rows are the current user's own and none is disabled, those rows are deleted
    ''' and the default rows are reloaded. If some are disabled, the user's rows are overwritten in
    ''' place with the default values and the disabled pages stay disabled. Otherwise only the
    ''' in-memory set is switched to the defaults.
    ''' </summary>
    Public Sub ResetToDefaults()
        Dim lstDisabledPages As New Collection
        Dim loopTabCtrl As classTabCtrlSetup = Nothing
        ' TabControl is captured before any delete, because once no record is valid the property
        ' returns None.
        Dim tblTabCtrl As modDeclarations.MyTabControls = TabControl

        Try
            ' Positions on the first record so that UserID reads a real row.
            GetFirst()
            If UserID = gUserID Then
                While GetNext()
                    If Not Enabled Then lstDisabledPages.Add(PageName, PageName)
                End While
                If lstDisabledPages.Count = 0 Then                  'Just reset TabCtrl Settings to Defaults
                    MyBase.DeleteAll()                              'Delete all user TabCtrlSetup records
                    LoadAll(tblTabCtrl, "")    'Reload default settings
                Else
                    ' Rows are paired by position. The n-th default row in PageOrder overwrites
                    ' the n-th user row, page name included.
                    GetFirst()        'Settings exist for this User, get instance of defaults to overwrite user's settings
                    loopTabCtrl = New classTabCtrlSetup(mDBCon, gTablePrefix)
                    loopTabCtrl.LoadAll(TabControl, "")
                    While loopTabCtrl.GetNext()
                        GetNext()       'Goto record to be updated
                        With loopTabCtrl
                            PageName = .PageName
                            PageOrder = .PageOrder
                            MultiLine = .MultiLine
                            Visible = .Visible
                            Enabled = .Enabled
                        End With
                        ' lstDisabledPages is keyed by page name, so Contains tests the key, and a
                        ' page the user had disabled stays disabled after the reset.
                        If lstDisabledPages.Contains(loopTabCtrl.PageName) Then Enabled = False
                        Save()
                    End While
                End If
            Else        'Just reset User setting, default to any System User setting
                ' The loaded rows are not this user's own, so nothing is deleted and only the
                ' record set is replaced.
                LoadAll(TabControl, "")
            End If

        Catch ex As Exception
            Throw
        Finally
            DisposeObject(loopTabCtrl)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when it creates the table, and False when the table already exists. The
    ''' table starts with just UniqueID, gets the other columns from the helper, then a primary key
    ''' and an index on UserID, TabControl and PageOrder, matching how LoadAll filters and sorts.
    ''' </summary>
    Public Shared Function CreateTable(ByVal DBCon As OdbcConnection, ByVal TablePrefix As String, ByVal DBTrans As OdbcTransaction) As Boolean
        Dim tblName As String = TablePrefix + "CtrlSetupTab"
        Dim dbCmd As New OdbcCommand("", DBCon, DBTrans)
        Dim strSQL As String = ""
        Dim bolReturn As Boolean = False

        Try
            If Not MyODBC.Tables.DoesExist(DBCon, DBTrans, tblName, False) Then
                strSQL = "Create Table [" & tblName & "] " & _
                        "([UniqueID] VarChar (50) Not Null)"
                dbCmd.CommandText = strSQL
                dbCmd.ExecuteNonQuery()

                MyODBC.Columns.Add(DBCon, DBTrans, tblName, "TabControl", OdbcType.VarChar, False, 100, Nothing)
                MyODBC.Columns.Add(DBCon, DBTrans, tblName, "PageName", OdbcType.VarChar, False, 100, Nothing)
                MyODBC.Columns.Add(DBCon, DBTrans, tblName, "UserID", OdbcType.VarChar, False, 50, Nothing)
                ' A length of -1 is passed for the numeric and date columns, where no size
                ' applies.
                MyODBC.Columns.Add(DBCon, DBTrans, tblName, "Visible", OdbcType.SmallInt, False, -1, Nothing)              'As of 4.2.1
                MyODBC.Columns.Add(DBCon, DBTrans, tblName, "Enabled", OdbcType.SmallInt, False, -1, Nothing)              'As of 4.2.1
                MyODBC.Columns.Add(DBCon, DBTrans, tblName, "PageOrder", OdbcType.SmallInt, False, -1, Nothing)
                MyODBC.Columns.Add(DBCon, DBTrans, tblName, "Multiline", OdbcType.SmallInt, False, -1, Nothing)
                MyODBC.Columns.Add(DBCon, DBTrans, tblName, "EnteredDate", OdbcType.DateTime, False, -1, Nothing)
                MyODBC.Columns.Add(DBCon, DBTrans, tblName, "EnteredUserID", OdbcType.VarChar, False, 25, Nothing)
                MyODBC.Columns.Add(DBCon, DBTrans, tblName, "ModifiedDate", OdbcType.DateTime, False, -1, Nothing)
                MyODBC.Columns.Add(DBCon, DBTrans, tblName, "ModifiedUserID", OdbcType.VarChar, False, 25, Nothing)

                strSQL = "ALTER TABLE " & tblName & " ADD CONSTRAINT PK_" & tblName & " PRIMARY KEY (UniqueID)"
                dbCmd.CommandText = strSQL
                dbCmd.ExecuteNonQuery()

                strSQL = "Create Index IDX01_" & tblName & " On [" & tblName & "] ([UserID], [TabControl], [PageOrder])"
                dbCmd.CommandText = strSQL
                dbCmd.ExecuteNonQuery()

                bolReturn = True
            End If
        Catch ex As Exception
            Throw
        Finally
            ' The command is disposed on both success and failure. Exceptions still reach the
            ' caller through the rethrow.
            dbCmd.Dispose()
        End Try

        Return bolReturn
    End Function

    ''' <summary>
    ''' Makes sure the current user owns rows first: if LoadAll fell back to shared rows, they are
    ''' copied to gUserID and reloaded. Each row then takes the multiline flag, its visibility and
    ''' its order from the menu and the tab control. For example, A checked at tab index 0, B
    ''' unchecked and C missing from the menu save orders 0, 100 and 101.
    ''' </summary>
    Friend Shared Sub UpdateUsersSettings(ByVal TabCtrl As TabControl, ByVal WhichTabCtrl As modDeclarations.MyTabControls, ByVal CMSCtrl As ContextMenuStrip)
        Dim tsmiCustomize As ToolStripMenuItem = Nothing
        Dim tsmiPage As ToolStripMenuItem = Nothing
        Dim TabControlCls As classTabCtrlSetup = Nothing
        ' Hidden and removed pages are numbered from 100 upward in record order, which sorts them
        ' after the shown pages.
        Dim intPageSeq As Integer = 100     'Items not used - Set to Last

        Try
            TabControlCls = New classTabCtrlSetup(gDBConnection, gTablePrefix)
            TabControlCls.LoadAll(WhichTabCtrl, gUserID)
            If TabControlCls.UserID <> gUserID Then
                TabControlCls.CopyToUser(gUserID)
                TabControlCls.LoadAll(WhichTabCtrl, gUserID)
                ' The error is thrown if the copy still left no rows for this user, and the Catch
                ' below then displays it.
                If TabControlCls.UserID <> gUserID Then
                    Throw New ApplicationException("Unable To Create New Tab Control Tab Pages Configuration")
                End If
            End If

            tsmiCustomize = DirectCast(CMSCtrl.Items("tsmiCustomize"), ToolStripMenuItem)
            While TabControlCls.GetNext
                ' The same multiline state is saved on every row of this control.
                tsmiPage = CType(tsmiCustomize.DropDownItems(TabCustomizeItems.MultiLine.ToString), ToolStripMenuItem)
                TabControlCls.MultiLine = tsmiPage.Checked
                tsmiPage = CType(tsmiCustomize.DropDownItems(TabControlCls.PageName), ToolStripMenuItem)
                ' The string indexer of the item collection returns Nothing when no item has that
                ' key.
                If tsmiPage Is Nothing Then               'Deleted from ContextMenu - Hide it!
                    TabControlCls.Visible = False
                    TabControlCls.Enabled = False   'ie as of 4.2.1 this controls if user can access screens via the Customize Menu Item
                    TabControlCls.PageOrder = intPageSeq
                    intPageSeq += 1
                Else
                    TabControlCls.Visible = tsmiPage.Checked
                    If tsmiPage.Checked Then
                        ' Shown pages store their current position on the tab control, so a
                        ' drag-reordered layout is kept.
                        TabControlCls.PageOrder = MyUtils.TabCtrl.GetTabPageIndex(TabCtrl.TabPages.Item(TabControlCls.PageName))
                    Else
                        TabControlCls.PageOrder = intPageSeq
                        intPageSeq += 1
                    End If
                End If
                TabControlCls.Save()
            End While
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            DisposeObject(TabControlCls)
            tsmiPage = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' A shared click handler for every Customize item. The ByRef flags tell the caller what to do
    ''' next: SetupTabPage means a page was added back and needs filling, SetupTabCtrl follows a
    ''' reset, and UpdateSettings says whether the layout should be saved.
    ''' </summary>
    Public Shared Sub tsmiCustomize_Click(ByVal sender As Object, ByVal e As System.EventArgs, ByVal TabCtrl As TabControl, ByVal TabCtrlCls As classTabCtrlSetup, ByRef SetupTabPage As Boolean, ByRef SetupTabCtrl As Boolean, ByRef UpdateSettings As Boolean)
        Dim ClickItem As ToolStripItem = DirectCast(sender, ToolStripItem)
        Dim tsmiPage As ToolStripMenuItem = Nothing
        Dim TabCust As TabCustomizeItems

        Try
            ' Items whose name matches a TabCustomizeItems name are the fixed Customize items.
            ' Every other clicked item is treated as a page toggle.
            If [Enum].GetNames(TabCust.GetType).Contains(ClickItem.Name) Then     'Must then be Init Customize Items
                tsmiPage = DirectCast(sender, ToolStripMenuItem)
                TabCust = CType(StringToEnum(TabCust.GetType, ClickItem.Name), TabCustomizeItems)
                Select Case TabCust
                    Case TabCustomizeItems.MultiLine
                        tsmiPage.Checked = Not tsmiPage.Checked
                        TabCtrl.Multiline = tsmiPage.Checked
                    Case TabCustomizeItems.ResetToDefault
                        tsmiPage.Checked = False
                        TabCtrlCls.ResetToDefaults()
                        SetupTabCtrl = True
                        UpdateSettings = False
                        ' The reset has already been written, but the open control keeps its
                        ' current pages until it is reloaded.
                        MsgBox("Please Close and Reload Control to see Original Tab Configuration", MsgBoxStyle.Information, gMsgTitle)
                    Case Else
                        MsgBox("Menu Item Not Yet Configured", MsgBoxStyle.Information, gMsgTitle)
                End Select
                Exit Sub
            End If

            tsmiPage = DirectCast(sender, ToolStripMenuItem)
            ' A checked item means the page is shown. The last remaining page cannot be hidden,
            ' and UpdateSettings is then left as it was.
            If tsmiPage.Checked AndAlso TabCtrl.TabPages.Count = 1 Then
                MsgBox("You may not hide the last available Page", MsgBoxStyle.Information, gMsgTitle)
            Else
                UpdateSettings = True
                tsmiPage.Checked = Not tsmiPage.Checked
                If tsmiPage.Checked Then     'Add tab Back
                    ' Scans the records for the clicked page name. This relies on a record with
                    ' that name existing.
                    TabCtrlCls.GetFirst()
                    While TabCtrlCls.PageName <> ClickItem.Name
                        TabCtrlCls.GetNext()
                    End While
                    ' Adds a new empty page, keyed by name, with the derived text. SetupTabPage
                    ' asks the caller to fill it.
                    TabCtrl.TabPages.Add(TabCtrlCls.PageName, TabCtrlCls.PageText)
                    TabCtrl.SelectedTab = TabCtrl.TabPages(TabCtrlCls.PageName)      'Preselect Tab, b/c you probably want to start working in it
                    SetupTabPage = True
                Else                        'Remove tab from control
                    TabCtrl.TabPages.RemoveByKey(ClickItem.Name)
                End If
            End If
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            ClickItem = Nothing
            tsmiPage = Nothing
        End Try
    End Sub

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' The stored name is parsed case-insensitively. A name the enum lacks shows a message and
    ''' gives None, and when no record is current the result is also None.
    ''' </summary>
    Friend Property TabControl() As modDeclarations.MyTabControls
        Get
            If mValidRecord Then
                Try
                    Return CType([Enum].Parse(GetType(MyTabControls), mRow("TabControl"), True), MyTabControls)
                Catch ex As Exception
                    MsgBox("New TabControl - " & mRow("TabControl"), MsgBoxStyle.Information, gMsgTitle)
                    Return MyTabControls.None
                End Try
            Else
                Return MyTabControls.None
            End If
        End Get
        Set(ByVal value As modDeclarations.MyTabControls)
            SetDBField(mRow, "TabControl", value.ToString)
        End Set
    End Property

    Property PageName() As String
        Get
            If mValidRecord AndAlso mRow("PageName") IsNot System.DBNull.Value Then
                Return mRow("PageName").ToString
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "PageName", Value)
        End Set
    End Property

    ''' <summary>
    ''' Derives the display text from the stored page name with ParseByCase. No separate text column
    ''' exists.
    ''' </summary>
    ReadOnly Property PageText() As String
        Get
            If mValidRecord AndAlso mRow("PageName") IsNot DBNull.Value Then
                Return ParseByCase(PageName, False)
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' A null UserID converts to "" through ToString, so default rows report "". That empty string
    ''' is what LoadAll and DeleteAll compare against.
    ''' </summary>
    Property UserID() As String
        Get
            Dim strReturn As String
            If mValidRecord Then
                Try
                    strReturn = mRow("UserID").ToString
                Catch ex As Exception
                    strReturn = ""
                End Try
                Return strReturn
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "UserID", Value)
        End Set
    End Property

    ''' <summary>
    ''' A value that cannot be converted, such as a null, counts as visible, as does the absence of
    ''' a current record.
    ''' </summary>
    Property Visible() As Boolean
        Get
            If mValidRecord Then
                Try
                    Return Convert.ToBoolean(mRow("Visible"))
                Catch ex As Exception
                    Return True
                End Try
            Else
                Return True
            End If
        End Get
        Set(ByVal Value As Boolean)
            SetDBField(mRow, "Visible", Value)
        End Set
    End Property

    ''' <summary>
    ''' A missing or unreadable flag counts as disabled, so SetupTabCtrl gives such a page neither a
    ''' tab nor a menu item.
    ''' </summary>
    Property Enabled() As Boolean
        Get
            If mValidRecord Then
                Try
                    Return Convert.ToBoolean(mRow("Enabled"))
                Catch ex As Exception
                    Return False
                End Try
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            SetDBField(mRow, "Enabled", Value)
        End Set
    End Property

    ''' <summary>
    ''' Returns -1 when no record is current or the stored value cannot be converted.
    ''' </summary>
    Property PageOrder() As Integer
        Get
            If mValidRecord Then
                Try
                    Return Convert.ToInt32(mRow("PageOrder"))
                Catch ex As Exception
                    Return -1
                End Try
            Else
                Return -1
            End If
        End Get
        Set(ByVal Value As Integer)
            SetDBField(mRow, "PageOrder", Value)
        End Set
    End Property

    ''' <summary>
    ''' A null or unreadable value turns multiline off, which is also what SetupTabCtrl applies when
    ''' no record is current.
    ''' </summary>
    Property MultiLine() As Boolean
        Get
            If mValidRecord Then
                Try
                    Return Convert.ToBoolean(mRow("MultiLine"))
                Catch ex As Exception
                    Return False
                End Try
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            SetDBField(mRow, "MultiLine", Value)
        End Set
    End Property
#End Region

End Class
