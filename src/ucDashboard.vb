' Shows a financial dashboard with two list views, an aging list and a totals list, each over a
' header-less one-row list that holds the grand totals for the same columns. Filter controls
' (client or provider type, one person or all, a date range, and for aging a named column format)
' flag both lists as stale and reload the visible tab through butRefresh_Click. Each load reads
' rows from a data class in a loop that calls Application.DoEvents, so a second click on the
' refresh button can cancel and a filter change can start a newer load that supersedes it. A
' customize panel edits the aging format's day intervals and saves them as a column layout under
' the format's name. The mIgnoreEvents flag suppresses loads and layout tracking while the control
' is being configured or customized.
Option Explicit On
Option Infer Off

Imports System.Data.Odbc
Imports SeltaNia.MyUtils
Imports SeltaNia.MyUtils.LVCtrl
Imports SeltaNia.MyUtils.MyODBC
Imports SeltaNia.MyUtils.General
Imports CSharpUtils


''' <summary>
''' User control behind the dashboard; it reads and writes the current user's saved dashboard
''' preferences (financial type, date option, aging format) as the filters change.
''' </summary>
Public Class ucDashboard
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' The member names double as the text of combFinancialType, which is filled from Enum.GetNames
    ''' and turned back into a value with Enum.Parse, and handlers compare that text to "Clients"
    ''' and "Providers", so renaming a member changes what those comparisons see.
    ''' </summary>
    Public Enum FinancialTypes
        Clients
        Providers
    End Enum

    ''' <summary>
    ''' Column layout object for the aging lists; it is replaced each time SetuplvAging runs, and
    ''' the customize panel reuses it to read and write interval layouts.
    ''' </summary>
    Private mLvCtrlAgingCls As classListViewCtrlSetup = Nothing
    ''' <summary>
    ''' Column layout object for the totals lists, rebuilt by SetuplvTotals and keyed by the user ID
    ''' rather than by a format name.
    ''' </summary>
    Private mLvCtrlTotalsCls As classListViewCtrlSetup = Nothing
    ''' <summary>
    ''' While True, LoadlvAging and LoadlvTotals exit at once and column resize or reorder events
    ''' are not recorded; it is set during configuration and while the customize panel is open.
    ''' </summary>
    Private mIgnoreEvents As Boolean = False
    ''' <summary>
    ''' Set by pressing refresh while a load runs; both load loops test it, so it cancels whichever
    ''' list is loading, and each load clears it when it starts.
    ''' </summary>
    Private mCancel As Boolean = False

    ''' <summary>
    ''' Stale flags: filter handlers set them, a load of that list clears its own, and switching
    ''' tabs reloads only a list whose flag is still set.
    ''' </summary>
    Private mReloadAging As Boolean = False
    Private mReloadTotals As Boolean = False

    ''' <summary>
    ''' Each load of a list counts here, so a load whose DoEvents ran a newer one can stop.
    ''' </summary>
    Private mAgingLoads As Integer = 0
    Private mTotalsLoads As Integer = 0

    ''' <summary>
    ''' Any error while configuring is shown rather than thrown, so the control is still
    ''' constructed, possibly with lists left unset up.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        Try
            'Add any initialization after the InitializeComponent() call.
            ConfigureControl()

        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Saves both list layouts when the control loses focus; the aging layout is saved under the
    ''' selected format name and the totals layout under the user ID, matching the keys SetuplvAging
    ''' and SetuplvTotals load them with.
    ''' </summary>
    Private Sub ucDashboard_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Validating
        mLvCtrlAgingCls.UpdateUsersSettings(Controls, combAgingFormat.Text)
        mLvCtrlTotalsCls.UpdateUsersSettings(Controls, gUserID)

    End Sub

    ''' <summary>
    ''' mIgnoreEvents stays True while the combos are filled and set, so any refresh their change
    ''' handlers trigger returns from the load methods without reading data; the Finally clears it
    ''' even on error.
    ''' </summary>
    Private Sub ConfigureControl()
        Try
            mIgnoreEvents = True

            'Financial Tab
            Call SetupFinancial()

        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            mIgnoreEvents = False
        End Try
    End Sub


    ''' <summary>
    ''' Loads both lists one after the other, then clears the layout-changed flags so that widths
    ''' set while filling are not treated as user changes to save.
    ''' </summary>
    Public Sub LoadData()
        Try
            LoadlvAging()
            LoadlvTotals()
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            mIgnoreEvents = False
            mLvCtrlAgingCls.mNeedsUpdating = False
            mLvCtrlTotalsCls.mNeedsUpdating = False

        End Try

    End Sub


#Region " Listview Control Code "
    ''' <summary>
    ''' Both list views share one column-click handler that passes the user's alternate-row
    ''' preference to the shared sorter.
    ''' </summary>
    Private Sub lvColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvAging.ColumnClick, lvTotals.ColumnClick
        MyUtils.LVCtrl.lvColumnClick(CType(sender, ListView), e, gUser.ListView.AlternateRowHighlight)

    End Sub

    ''' <summary>
    ''' Customize menu handler attached to both context menus by SetupLVCtrl; it works out which
    ''' list the clicked item belongs to and hands it, with that list's layout object, to the shared
    ''' handler.
    ''' </summary>
    Private Sub tsmiCustomize_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim NeedsSetup As Boolean = False
        Dim NeedsLoad As Boolean = False

        Try
            If Me.Visible Then
                ' The clicked item may sit directly in the context menu or one submenu deeper, so
                ' both its owner item's owner and, when present, the grandparent's owner are
                ' compared with the menu.
                If CType(sender, ToolStripItem).OwnerItem.Owner Is cmsLVAging OrElse
                        (CType(sender, ToolStripItem).OwnerItem.OwnerItem IsNot Nothing AndAlso
                        CType(sender, ToolStripItem).OwnerItem.OwnerItem.Owner Is cmsLVAging) Then
                    ' Afterwards NeedsLoad means the columns changed, so the list is rebuilt and
                    ' then, because NeedsSetup is forced True, reloaded; NeedsSetup alone only
                    ' reloads the rows.
                    classListViewCtrlSetup.tsmiCustomize_Click(sender, e, lvAging, mLvCtrlAgingCls, NeedsSetup, NeedsLoad, mLvCtrlAgingCls.mNeedsUpdating)
                    'Panel 1
                    If NeedsLoad Then
                        SetuplvAging()
                        NeedsSetup = True
                        mLvCtrlAgingCls.mNeedsUpdating = False

                    End If

                    ' Reload happens after any column rebuild so rows are added under the new
                    ' columns.
                    If NeedsSetup Then

                        LoadlvAging()

                    End If
                ElseIf CType(sender, ToolStripItem).OwnerItem.Owner Is cmsLVTotals OrElse
                        (CType(sender, ToolStripItem).OwnerItem.OwnerItem IsNot Nothing AndAlso
                        CType(sender, ToolStripItem).OwnerItem.OwnerItem.Owner Is cmsLVTotals) Then
                    classListViewCtrlSetup.tsmiCustomize_Click(sender, e, lvTotals, mLvCtrlTotalsCls, NeedsSetup, NeedsLoad, mLvCtrlTotalsCls.mNeedsUpdating)
                    'Panel 1
                    If NeedsLoad Then
                        SetuplvTotals()
                        NeedsSetup = True
                        mLvCtrlTotalsCls.mNeedsUpdating = False

                    End If

                    If NeedsSetup Then

                        LoadlvTotals()

                    End If

                Else
                    MsgBox("New Sender In tsmiCustomize_Click")


                End If
            End If
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Each list has a totals list under it with the same column order, built from the same layout
    ''' object, so copying the width at the same index keeps the grand-total cells lined up under
    ''' their columns.
    ''' </summary>
    Private Sub lv_ColumnWidthChanged(ByVal sender As Object, _
        ByVal e As ColumnWidthChangedEventArgs) Handles lvAging.ColumnWidthChanged, lvTotals.ColumnWidthChanged

        If Not mIgnoreEvents Then
            If sender Is lvAging Then
                mLvCtrlAgingCls.mNeedsUpdating = True
                lvAgingTotal.Columns(e.ColumnIndex).Width = lvAging.Columns(e.ColumnIndex).Width

            ElseIf sender Is lvTotals Then
                mLvCtrlTotalsCls.mNeedsUpdating = True
                lvTotalsTotal.Columns(e.ColumnIndex).Width = lvTotals.Columns(e.ColumnIndex).Width
            Else
                MsgBox("New Sender In lv_ColumnWidthChanged")

            End If

        End If

    End Sub

    ''' <summary>
    ''' Reordering only marks the layout as changed for saving on Validating.
    ''' </summary>
    Private Sub lv_ColumnReordered(ByVal sender As Object,
        ByVal e As ColumnReorderedEventArgs) Handles lvAging.ColumnReordered, lvTotals.ColumnReordered
        If Not mIgnoreEvents Then
            If sender Is lvAging Then
                mLvCtrlAgingCls.mNeedsUpdating = True

            ElseIf sender Is lvTotals Then
                mLvCtrlTotalsCls.mNeedsUpdating = True
            Else
                MsgBox("New Sender In lv_ColumnReordered")

            End If
        End If

    End Sub


#End Region

#Region "Financial Tab Pages"
#Region "Common Financial Tab Procedures"
    ''' <summary>
    ''' Order matters: the format combo must hold the saved format name before SetuplvAging, because
    ''' that method loads the column layout named by combAgingFormat.Text.
    ''' </summary>
    Private Sub SetupFinancial()
        Try
            mLvCtrlAgingCls = New classListViewCtrlSetup(gDBConnection, gTablePrefix)

            ' Fills the format combo with the stored aging format names.
            classListViewCtrlSetup.LoadComb(MyListViewControl.DashboardAging, Me.combAgingFormat)
            Me.combAgingFormat.Text = gUser.BELNERENDashboardFinancial.AgingFormat

            SetuplvAging()
            SetuplvTotals()

            Me.combFinancialType.Items.Clear()
            ' Type names come straight from the enum, so the saved preference, stored as the
            ' enum's integer, is turned back into the matching name on the next line.
            Me.combFinancialType.Items.AddRange([Enum].GetNames(GetType(FinancialTypes)))

            Me.combFinancialType.Text = CType(gUser.BELNERENDashboardFinancial.FinancialType, FinancialTypes).ToString()

            ' Setting the date option may raise combFinancialDates_SelectedIndexChanged, which
            ' fills the date pickers; its refresh does not load because mIgnoreEvents is still
            ' True.
            Me.combFinancialDates.Text = gUser.BELNERENDashboardFinancial.WhichDateOption

        Catch ex As Exception
            DisplayError(ex, True)
        End Try

    End Sub
#End Region
#Region "Aging Tab"

    ''' <summary>
    ''' Builds the aging columns for the format currently in combAgingFormat; both the rows list and
    ''' its totals list get the same layout, and only the rows list gets the context menu.
    ''' </summary>
    Private Sub SetuplvAging()

        Try


            ' A fresh layout object drops anything left from a previous format before the named
            ' layout is loaded.
            mLvCtrlAgingCls = New classListViewCtrlSetup(gDBConnection, gTablePrefix)

            'TotalsTotal
            mLvCtrlAgingCls.LoadAll(MyListViewControl.DashboardAging, Me.combAgingFormat.Text)

            mLvCtrlAgingCls.SetupLVCtrl(lvAgingTotal, Nothing, Nothing)

            ' The totals list has no header so it reads as a footer row under the main list.
            lvAgingTotal.HeaderStyle = ColumnHeaderStyle.None

            mLvCtrlAgingCls.SetupLVCtrl(lvAging, cmsLVAging, AddressOf tsmiCustomize_Click)

            lvAging.GridLines = gUser.ListView.GridLines

            ' The Description column header shows the selected financial type, for example
            ' "Clients".
            lvAging.Columns("Description").Text = Me.combFinancialType.Text

        Catch ex As Exception
            DisplayError(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the totals columns from the layout stored under the user ID, in the same way
    ''' SetuplvAging does for the aging format.
    ''' </summary>
    Private Sub SetuplvTotals()

        Try
            mLvCtrlTotalsCls = New classListViewCtrlSetup(gDBConnection, gTablePrefix)

            'TotalsTotal
            mLvCtrlTotalsCls.LoadAll(MyListViewControl.DashboardTotals, gUserID)

            mLvCtrlTotalsCls.SetupLVCtrl(lvTotalsTotal, Nothing, Nothing)

            lvTotalsTotal.HeaderStyle = ColumnHeaderStyle.None

            'Totals
            mLvCtrlTotalsCls.SetupLVCtrl(lvTotals, cmsLVTotals, AddressOf tsmiCustomize_Click)

            lvTotals.GridLines = gUser.ListView.GridLines

            lvTotals.Columns("Description").Text = combFinancialType.Text

        Catch ex As Exception
            DisplayError(ex, True)
        End Try

    End Sub


    ''' <summary>
    ''' Fills lvAging with one row per record from the current filters and lvAgingTotal with one row
    ''' of column sums; the refresh button shows a stop icon for the duration so a second click
    ''' cancels.
    ''' </summary>
    Private Sub LoadlvAging()

        Dim TotalsTotalCls As classDashboardAging_List = Nothing
        Dim AgingCls As classDashboardAging_List = Nothing

        Dim AgingArray() As ListViewItem = Nothing

        Dim SaveNeedsUpdating As Boolean = False
        Dim ThisLoad As Integer = 0


        Try

            ' Guards make loads no-ops during configuration, while customizing, and before a
            ' financial type is chosen, since Enum.Parse below needs a type name.
            If mIgnoreEvents Then
                Exit Sub

            End If

            If Me.combFinancialType.Text = "" Then
                Exit Sub
            End If

            ' Clearing the stale flag and taking a load number comes first, so a newer load
            ' started from a DoEvents call below bumps mAgingLoads and this load sees a different
            ' number and returns.
            mReloadAging = False
            mAgingLoads += 1
            ThisLoad = mAgingLoads

            ' Retitling the Description header can raise column events, so the layout-changed flag
            ' is saved before and restored after it.
            SaveNeedsUpdating = mLvCtrlAgingCls.mNeedsUpdating

            Me.lvAging.Columns("Description").Text = combFinancialType.Text

            mLvCtrlAgingCls.mNeedsUpdating = SaveNeedsUpdating

            ' The stop icon is what butRefresh_Click tests to treat a click as cancel rather than
            ' as a new load.
            butFinancialRefresh.ImageKey = "stop.ico"

            Cursor = Cursors.WaitCursor

            mCancel = False

            ' Both lists are emptied before reading, so a cancelled or superseded load leaves only
            ' what it added.
            lvAging.Items.Clear()
            lvAgingTotal.Items.Clear()

            Application.DoEvents()
            ' A filter changed during DoEvents has run a newer load, which filled the lists.
            If ThisLoad <> mAgingLoads Then Exit Sub

            'Do Totals
            TotalsTotalCls = New classDashboardAging_List(gDBConnection, Nothing)

            ' The totals row is a data object loaded with fixed arguments and then given a single
            ' added record named "Totals"; marking it Active keeps AddTolvAging from drawing it in
            ' the inactive style.
            TotalsTotalCls.Load(FinancialTypes.Clients, lvAging, False, "", "", "-5")

            ' by definition the totals cls is active
            'It is also a pseudo Object (0 - just like a negative object), 
            'so we will check for <system> UniqueID elsewhere
            TotalsTotalCls.Add()
            TotalsTotalCls.UniqueID = "Totals"
            TotalsTotalCls.Active = True


            ' The main query uses the current type, the one-person-or-all checkbox, both dates as
            ' text and the lookup box, so every filter control feeds this call.
            AgingCls = New classDashboardAging_List(gDBConnection, Nothing)

            ' Enum.Parse turns the combo text back into a FinancialTypes value; text that is not a
            ' member name throws and is shown by the Catch.
            AgingCls.Load(CType([Enum].Parse(GetType(FinancialTypes), combFinancialType.Text), FinancialTypes),
                    lvAging, cbFinancialIndividual.Checked, ucdFinancialStart.DateValue, ucdFinancialEnd.DateValue, tbFinancialLkup.Text)


            ' The loop stops at end of data or when mCancel is set, and the load ends when a newer
            ' one ran. On cancel, the rows read so far stay shown and the totals row sums only
            ' those rows.
            Do While AgingCls.GetNext AndAlso Not mCancel

                Application.DoEvents()
                If ThisLoad <> mAgingLoads Then Exit Sub

                ' The buffer grows by one slot per row so AddTolvAging can place the new item at
                ' the last index: the first row makes a one-slot array with index 0, the second
                ' row makes index 1, and so on.
                If AgingArray Is Nothing Then
                    ReDim Preserve AgingArray(0)

                Else
                    ReDim Preserve AgingArray(AgingArray.Length)

                End If

                'Do Individual
                AddTolvAging(lvAging, AgingCls, False, AgingArray)

                'Update totals 

                For Each col As ColumnHeader In lvAging.Columns
                    ' The totals record is indexed by column name, so each numeric column is
                    ' summed; with two rows showing 100 and 50 in one interval column, the totals
                    ' row shows 150 there.
                    If col.Name <> "Description" Then
                        TotalsTotalCls(col.Name) += AgingCls(col.Name)
                    End If
                Next

                ' Rows are buffered and added with AddRange rather than one at a time; past 100000
                ' buffered items the buffer is flushed and restarted at Nothing, so the next row
                ' starts a new one-slot array.
                If AgingArray.Length > 100000 Then
                    lvAging.Items.AddRange(AgingArray)
                    AgingArray = Nothing

                End If


            Loop

            ' Flushes the remainder left after the loop ends or is cancelled.
            If AgingArray IsNot Nothing Then
                lvAging.Items.AddRange(AgingArray)
            End If

            'Update totals
            ToolTip1.SetToolTip(lvAging, "Records = " & lvAging.Items.Count)

            ' Alternate-row coloring and selecting the first row happen once after all rows are
            ' in, since the buffered path skips the per-row coloring.
            If lvAging.Items.Count > 0 Then
                If gUser.ListView.AlternateRowHighlight Then
                    SetAlternateRowColor(lvAging, Color.AliceBlue)

                End If

                lvAging.Items(0).Selected = True
            End If


            'Totals
            AddTolvAging(lvAgingTotal, TotalsTotalCls, False, Nothing)

        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            butFinancialRefresh.ImageKey = "refresh.ico"

            Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' Adds or updates one row for a record: the row's Name is the record's UniqueID, so a record
    ''' already shown in LVCtrl is updated in place; a new row goes straight into the list when
    ''' ItemArray is Nothing, otherwise into the last slot of the caller's buffer.
    ''' </summary>
    Public Sub AddTolvAging(ByVal LVCtrl As ListView, ByVal DashboardCls As classDashboardAging_List, ByVal SelectItem As Boolean, ByRef ItemArray() As ListViewItem)
        Dim lvi As ListViewItem = Nothing
        Dim NewItem As Boolean = False
        ' The first column's name is passed through to every SetlvSubItem call for this row.
        Dim DescriptionText As String = LVCtrl.Columns(0).Name

        Try

            ' Items is looked up by the key, which is the item Name; Nothing means no row with
            ' that UniqueID is in the list yet.
            lvi = LVCtrl.Items(DashboardCls.UniqueID)
            If lvi Is Nothing Then
                NewItem = True

                lvi = New ListViewItem()

                ' Sub-items are created for every column first so that each SetlvSubItem call
                ' below finds its column's cell.
                AddSubItems(lvi, LVCtrl)

                lvi.Name = DashboardCls.UniqueID
                lvi.ImageIndex = 0

            End If

            ' Description shows the UniqueID; every other column is taken from the record by
            ' column name and formatted as currency, so the row follows whatever columns the
            ' current format defines.
            SetlvSubItem(lvi, "Description", DashboardCls.UniqueID, DescriptionText, ListViewItemFormatType.None)

            For Each col As ColumnHeader In LVCtrl.Columns
                If col.Name <> "Description" Then
                    SetlvSubItem(lvi, col.Name, CStr(DashboardCls(col.Name)), DescriptionText, ListViewItemFormatType.CurrencyValue)

                End If
            Next

            ' Inactive records are styled by the user's preference: red text, strikeout, or both;
            ' "<System>" records are excluded.
            If Not DashboardCls.Active AndAlso
                DashboardCls.UniqueID <> "<System>" Then

                ' Both branches are tested separately so the Both setting applies red and
                ' strikeout together.
                If gUser.ListView.InactiveListingFontStyle = InactiveListingFontStyle.Both Or
                    gUser.ListView.InactiveListingFontStyle = InactiveListingFontStyle.Red Then
                    lvi.ForeColor = Color.Red
                End If

                If gUser.ListView.InactiveListingFontStyle = InactiveListingFontStyle.Both Or
                    gUser.ListView.InactiveListingFontStyle = InactiveListingFontStyle.StrikeThrough Then
                    lvi.Font = New Font(lvi.Font, lvi.Font.Style Or FontStyle.Strikeout)
                End If

            End If

            ' Only a newly created item is placed; an updated one is already in the list.
            If NewItem Then

                ' Adding directly recomputes the tooltip count and alternate colors after each
                ' item, which suits the one-row totals lists; bulk loads pass a buffer instead and
                ' do these once at the end.
                If ItemArray Is Nothing Then
                    LVCtrl.Items.Add(lvi)

                    ToolTip1.SetToolTip(LVCtrl, "Items = " & LVCtrl.Items.Count)

                    If gUser.ListView.AlternateRowHighlight Then
                        SetAlternateRowColor(LVCtrl, Color.AliceBlue)

                    End If
                Else
                    ' The caller enlarged the buffer by one just before this call, so the upper
                    ' bound is the empty slot for this item.
                    ItemArray(ItemArray.GetUpperBound(0)) = lvi

                End If

            End If

            If SelectItem Then
                lvi.Selected = True

            End If

        Catch ex As Exception
            Throw
        Finally
            lvi = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Works as LoadlvAging does, but for the totals list: a fixed set of Fees, Payments and
    ''' WriteOffs sums feeds the grand-total row, and its own load counter mTotalsLoads decides
    ''' whether this load was superseded.
    ''' </summary>
    Private Sub LoadlvTotals()

        Dim TotalsTotalCls As classDashboardTotals_List = Nothing
        Dim TotalsCls As classDashboardTotals_List = Nothing

        Dim TotalsArray() As ListViewItem = Nothing
        Dim SaveNeedsUpdating As Boolean = False
        Dim ThisLoad As Integer = 0

        Try
            If mIgnoreEvents Then
                Exit Sub
            End If

            If Me.combFinancialType.Text = "" Then
                Exit Sub
            End If

            ' Same ordering as in LoadlvAging: take a load number before any DoEvents so a newer
            ' load can be detected.
            mReloadTotals = False
            mTotalsLoads += 1
            ThisLoad = mTotalsLoads

            ' Preserves the layout-changed flag across the header retitle, as in LoadlvAging.
            SaveNeedsUpdating = mLvCtrlTotalsCls.mNeedsUpdating

            Me.lvTotals.Columns("Description").Text = combFinancialType.Text

            mLvCtrlTotalsCls.mNeedsUpdating = SaveNeedsUpdating

            butFinancialRefresh.ImageKey = "stop.ico"

            Cursor = Cursors.WaitCursor

            mCancel = False

            lvTotals.Items.Clear()
            lvTotalsTotal.Items.Clear()

            ' Lets pending clicks and filter changes run; if one started a newer totals load, this
            ' one stops here and leaves the lists to it.
            Application.DoEvents()
            If ThisLoad <> mTotalsLoads Then Exit Sub

            'Do Totals
            TotalsTotalCls = New classDashboardTotals_List(gDBConnection, Nothing)

            ' The totals row is built the same way as in LoadlvAging: fixed arguments, one added
            ' record named "Totals", marked Active.
            TotalsTotalCls.Load(FinancialTypes.Clients, False, "", "", "-5")

            ' by definition the totals cls is active The Activities Total represents non selectable items in the lv
            'It is also a psuedo client/provider (0 - just like a negative client/provider), 
            'so we will check for <system> uniqueid elsewhere
            TotalsTotalCls.Add()
            TotalsTotalCls.UniqueID = "Totals"
            TotalsTotalCls.Active = True


            TotalsCls = New classDashboardTotals_List(gDBConnection, Nothing)

            TotalsCls.Load(CType([Enum].Parse(GetType(FinancialTypes), combFinancialType.Text), FinancialTypes), cbFinancialIndividual.Checked, ucdFinancialStart.DateValue, ucdFinancialEnd.DateValue, tbFinancialLkup.Text)


            ' Each pass yields to the UI, stops if superseded, buffers the row, and adds its Fees,
            ' Payments and WriteOffs into the totals record; Balance is not summed here but read
            ' from the totals record when its row is drawn.
            Do While TotalsCls.GetNext AndAlso Not mCancel

                Application.DoEvents()
                If ThisLoad <> mTotalsLoads Then Exit Sub

                ' Same grow-by-one buffer as the aging loop, with the same 100000 flush threshold
                ' below.
                If TotalsArray Is Nothing Then
                    ReDim Preserve TotalsArray(0)

                Else
                    ReDim Preserve TotalsArray(TotalsArray.Length)

                End If

                'Do Individual
                AddTolvTotals(lvTotals, TotalsCls, False, TotalsArray)

                'Update totals 
                'Handles the Totals row but maintains the provider/clientID
                TotalsTotalCls.Fees += TotalsCls.Fees
                TotalsTotalCls.Payments += TotalsCls.Payments
                TotalsTotalCls.WriteOffs += TotalsCls.WriteOffs

                If TotalsArray.Length > 100000 Then
                    lvTotals.Items.AddRange(TotalsArray)
                    TotalsArray = Nothing

                End If


            Loop

            If TotalsArray IsNot Nothing Then
                lvTotals.Items.AddRange(TotalsArray)
            End If

            'Update Totals
            ToolTip1.SetToolTip(lvTotals, "Activities = " & lvTotals.Items.Count)

            If lvTotals.Items.Count > 0 Then
                If gUser.ListView.AlternateRowHighlight Then
                    SetAlternateRowColor(lvTotals, Color.AliceBlue)

                End If

                lvTotals.Items(0).Selected = True
            End If


            'Totals
            AddTolvTotals(lvTotalsTotal, TotalsTotalCls, False, Nothing)

        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            butFinancialRefresh.ImageKey = "refresh.ico"

            Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' Totals-list counterpart of AddTolvAging with the four money columns named explicitly instead
    ''' of read from the layout; rows are keyed by UniqueID and placed directly or into the caller's
    ''' buffer in the same way.
    ''' </summary>
    Public Sub AddTolvTotals(ByVal LVCtrl As ListView, ByVal DashboardCls As classDashboardTotals_List, ByVal SelectItem As Boolean, ByRef ItemArray() As ListViewItem)
        Dim lvi As ListViewItem = Nothing
        Dim NewItem As Boolean = False
        Dim DescriptionText As String = LVCtrl.Columns(0).Name

        Try

            lvi = LVCtrl.Items(DashboardCls.UniqueID)
            If lvi Is Nothing Then
                NewItem = True

                lvi = New ListViewItem()

                AddSubItems(lvi, LVCtrl)

                lvi.Name = DashboardCls.UniqueID
                lvi.ImageIndex = 0

            End If

            ' Description shows the UniqueID; Fees, Payments, WriteOffs and Balance are formatted
            ' as currency.
            SetlvSubItem(lvi, "Description", DashboardCls.UniqueID, DescriptionText, ListViewItemFormatType.None)

            SetlvSubItem(lvi, "Fees", CStr(DashboardCls.Fees), DescriptionText, ListViewItemFormatType.CurrencyValue)
            SetlvSubItem(lvi, "Payments", CStr(DashboardCls.Payments), DescriptionText, ListViewItemFormatType.CurrencyValue)
            SetlvSubItem(lvi, "WriteOffs", CStr(DashboardCls.WriteOffs), DescriptionText, ListViewItemFormatType.CurrencyValue)
            ' Balance is taken from the record as it stands.
            SetlvSubItem(lvi, "Balance", CStr(DashboardCls.Balance), DescriptionText, ListViewItemFormatType.CurrencyValue)

            If Not DashboardCls.Active AndAlso
                DashboardCls.UniqueID <> "<System>" Then

                If gUser.ListView.InactiveListingFontStyle = InactiveListingFontStyle.Both Or
                    gUser.ListView.InactiveListingFontStyle = InactiveListingFontStyle.Red Then
                    lvi.ForeColor = Color.Red
                End If

                If gUser.ListView.InactiveListingFontStyle = InactiveListingFontStyle.Both Or
                    gUser.ListView.InactiveListingFontStyle = InactiveListingFontStyle.StrikeThrough Then
                    lvi.Font = New Font(lvi.Font, lvi.Font.Style Or FontStyle.Strikeout)
                End If

            End If


            If NewItem Then

                If ItemArray Is Nothing Then
                    LVCtrl.Items.Add(lvi)

                    ToolTip1.SetToolTip(LVCtrl, "Items = " & LVCtrl.Items.Count)

                    If gUser.ListView.AlternateRowHighlight Then
                        SetAlternateRowColor(LVCtrl, Color.AliceBlue)

                    End If
                Else
                    ItemArray(ItemArray.GetUpperBound(0)) = lvi

                End If

            End If

            If SelectItem Then
                lvi.Selected = True

            End If

        Catch ex As Exception
            Throw
        Finally
            lvi = Nothing

        End Try

    End Sub

#End Region
#End Region

    Private Sub butDashboardFinancialCustomizeHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butDashboardFinancialCustomizeHelp.Click
        DisplayHelp(sender, "")

    End Sub

    ''' <summary>
    ''' Resolves a typed ID when the lookup box loses focus; the box and its name label are cleared
    ''' first, so an ID that matches nothing leaves both empty and triggers no reload.
    ''' </summary>
    Private Sub tbFinancialLkup_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbFinancialLkup.Validating
        Dim LookupText As String = ""
        Dim PayerCls As classPeople = Nothing
        Dim ProviderCls As classCareProvider = Nothing

        Try

            ' The typed text is kept before the box is cleared so it can still be looked up.
            LookupText = CType(sender, TextBox).Text.Trim

            CType(sender, TextBox).Text = ""

            Me.labFinancialLkup.Text = ""

            ToolTip1.SetToolTip(labFinancialLkup, "")

            ' Clients are looked up by a numeric ID and providers by the ID text as typed; any
            ' other type text throws and is shown as an error.
            If combFinancialType.Text = "Clients" Then

                PayerCls = New classPeople(gDBConnection)

                ' Val reads the leading number of the text, so "12ab" looks up 12 and text with no
                ' leading digits looks up 0.
                PayerCls.LoadByID(CLng(Val(LookupText)))

                ' A loaded ID above zero means the client was found; the box then shows the stored
                ' ID and the label shows first and last name.
                If PayerCls.ID > 0 Then

                    CType(sender, TextBox).Text = CStr(PayerCls.ID)
                    Me.labFinancialLkup.Text = PayerCls.FirstName & " " & PayerCls.LastName

                    ToolTip1.SetToolTip(labFinancialLkup, PayerCls.FirstName & " " & PayerCls.LastName)

                    ' A Nothing sender makes butRefresh_Click load the visible tab rather than
                    ' treat the call as a cancel.
                    butRefresh_Click(Nothing, Nothing)

                End If
            ElseIf combFinancialType.Text = "Providers" Then
                ProviderCls = New classCareProvider(gDBConnection)

                ProviderCls.LoadByID(LookupText)

                ' For providers, mValidRecord marks a found record, and the box is set to the
                ' stored ProviderID.
                If ProviderCls.mValidRecord Then

                    CType(sender, TextBox).Text = ProviderCls.ProviderID
                    Me.labFinancialLkup.Text = ProviderCls.FirstName & " " & ProviderCls.LastName

                    ToolTip1.SetToolTip(labFinancialLkup, ProviderCls.FirstName & " " & ProviderCls.LastName)

                    butRefresh_Click(Nothing, Nothing)

                End If
            Else
                ' Reached only if the type combo holds text other than the two enum names.
                Throw New ApplicationException("New Financial Type = '" & combFinancialType.Text & "'")

            End If

        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            Call DisposeObject(PayerCls)

        End Try

    End Sub

    ''' <summary>
    ''' Opens the pick dialog for the current type and, when something is chosen, fills the lookup
    ''' box and name label and reloads the visible tab.
    ''' </summary>
    Private Sub butFinanciallkup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butFinancialLkup.Click
        Dim PayerCls As classPeople = Nothing
        Dim ProviderCls As classCareProvider = Nothing
        Dim LookupText As String = ""

        Try
            If combFinancialType.Text = "Clients" Then

                PayerCls = New classPeople(gDBConnection)

                ' A blank or whitespace result means nothing was picked, and the filters stay as
                ' they were.
                LookupText = PayerCls.Lookup(False, "Name", True)

                ' A client pick returns the ID as text, which CLng converts for loading.
                If Not String.IsNullOrWhiteSpace(LookupText) Then
                    PayerCls.LoadByID(CLng(LookupText))

                    Me.tbFinancialLkup.Text = CStr(PayerCls.ID)
                    Me.labFinancialLkup.Text = PayerCls.FirstName & " " & PayerCls.LastName

                    ToolTip1.SetToolTip(labFinancialLkup, PayerCls.FirstName & " " & PayerCls.LastName)

                    butRefresh_Click(Nothing, Nothing)
                End If

            ElseIf combFinancialType.Text = "Providers" Then
                ProviderCls = New classCareProvider(gDBConnection)

                LookupText = ProviderCls.Lookup(False, "Name", True)
                If Not String.IsNullOrWhiteSpace(LookupText) Then
                    ProviderCls.LoadByID(LookupText)

                    Me.tbFinancialLkup.Text = ProviderCls.ProviderID
                    Me.labFinancialLkup.Text = ProviderCls.FirstName & " " & ProviderCls.LastName

                    ToolTip1.SetToolTip(labFinancialLkup, ProviderCls.FirstName & " " & ProviderCls.LastName)

                    butRefresh_Click(Nothing, Nothing)
                End If
            Else
                Throw New ApplicationException("New Financial Type = '" & combFinancialType.Text & "'")

            End If

        Catch ex As Exception
            DisplayError(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Saves minute adjustments for checked aging rows in one ODBC transaction with audit records,
    ''' then marks the saved rows green.
    ''' </summary>
    Private Sub butSaveChanges_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ans As MsgBoxResult = MsgBoxResult.No
        Dim Activity As classActivityLog = Nothing
        Dim Trans As OdbcTransaction = Nothing
        Dim NewMinutes As Integer = 0
        ' All rows saved in one click share this timestamp, written to ImportBatchKey and audited,
        ' with minutes as the last part and hyphens in place of colons.
        Dim PrintDate As String = String.Format("{0:yyyy-MM-dd HH-mm}", Now())

        Dim Minutes As Integer = 0
        Dim Fee As Decimal = 0
        Dim Balance As Decimal = 0

        Try

            ' Nothing is opened or asked when no rows are checked.
            If lvAging.CheckedItems.Count = 0 Then
                MsgBox("No Activities Checked For Updating", MsgBoxStyle.Information, gMsgTitle)
                Exit Sub
            End If

            ans = MsgBox("Update Selected Activities?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, gMsgTitle)

            If ans = MsgBoxResult.Yes Then

                ' The connection is opened here and closed in the Finally, so the transaction and
                ' every Save and audit record share it.
                gDBConnection.Open()
                Trans = gDBConnection.BeginTransaction

                ' The activity object is bound to the transaction so its loads and saves take part
                ' in it.
                Activity = New classActivityLog(gDBConnection, Trans)

                For Each lvi As ListViewItem In lvAging.CheckedItems
                    ' Only modified entries (Color=Blue) are treated
                    If lvi.ForeColor = Color.Blue Then

                        ' Each list item's Name holds the activity's unique ID used to load it.
                        Activity.LoadByUID(lvi.Name)

                        ' CInt on the sub-item text throws on non-numeric text, which rolls the
                        ' whole transaction back through the Catch.
                        NewMinutes = CInt(lvi.SubItems("NewMinutes").Text)
                        Minutes = CInt(lvi.SubItems("Minutes").Text)
                        Fee = Activity.Fee
                        Balance = Activity.Balance
                        Activity.Minutes = NewMinutes

                        ' With zero new minutes, fee, balance and units are zeroed so the activity
                        ' records the adjustment without carrying a value.
                        If NewMinutes = 0 Then
                            'Adjustment holds no value -- Purely for auditing
                            Activity.Fee = 0
                            Activity.Balance = 0
                            Activity.Units = 0

                        End If

                        Activity.ImportBatchKey = PrintDate

                        ' Audit rows follow the save within the same transaction: minutes and
                        ' batch key always, plus fee, balance and units when zeroed, so a rollback
                        ' also removes them.
                        Activity.Save()

                        'Add non Activity auditing 
                        'can, but will not add view; these are in Activity trigger
                        AddAuditRecord(Activity.UniqueID, "Minutes", 3, "Modified", CStr(Minutes), CStr(NewMinutes), "BELNEREN Activity Adjustment", Trans)
                        AddAuditRecord(Activity.UniqueID, "ImportBatchKey", 202, "Modified", "", PrintDate, "BELNEREN Activity Adjustment", Trans)

                        If NewMinutes = 0 Then
                            AddAuditRecord(Activity.UniqueID, "Fee", 6, "Modified", CStr(Fee), CStr(0), "BELNEREN Activity Adjustment", Trans)
                            AddAuditRecord(Activity.UniqueID, "Balance", 6, "Modified", CStr(Balance), CStr(0), "BELNEREN Activity Adjustment", Trans)
                            AddAuditRecord(Activity.UniqueID, "Units", 6, "Modified", CStr(1), CStr(0), "BELNEREN Activity Adjustment", Trans)

                        End If

                    End If


                Next

                ' Commit comes only after every checked row is saved and audited; any exception
                ' before it reaches the Rollback below.
                Trans.Commit()
                ' Rows turn green only once committed, so a rolled-back save leaves them blue.
                For Each lvi As ListViewItem In lvAging.CheckedItems
                    If lvi.ForeColor = Color.Blue Then lvi.ForeColor = Color.Green
                Next
            End If

        Catch ex As Exception
            ' Trans is Nothing when the failure happened before BeginTransaction, in which case
            ' there is nothing to roll back.
            If Trans IsNot Nothing Then
                Trans.Rollback()

            End If
            DisplayError(ex, True)
        Finally
            Call DisposeObject(Trans)

            ' Closes the shared connection whether the save succeeded or failed.
            Call CloseConn(gDBConnection, False)


        End Try

    End Sub

    ''' <summary>
    ''' Refresh doubles as cancel: a user click while the stop icon shows sets mCancel, and every
    ''' other case reloads the visible tab.
    ''' </summary>
    Private Sub butRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butFinancialRefresh.Click

        Try

            'Pushing the button when running
            If butFinancialRefresh.ImageKey.ToLower = "stop.ico" And
                Not sender Is Nothing Then
                ' Calls from code pass a Nothing sender and so never cancel; a call during a
                ' running load starts a newer load, which ends the running one through the load
                ' counter.
                mCancel = True

            Else
                ' Only the visible tab is loaded; the other keeps its stale flag until its tab is
                ' selected.
                If tcFinancial.SelectedTab Is tpAging Then
                    LoadlvAging()

                Else
                    LoadlvTotals()

                End If
            End If

        Catch ex As Exception
            DisplayError(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Switching between clients and providers stores the preference, relabels the filter controls,
    ''' clears the lookup because IDs differ by type, marks both lists stale and reloads the visible
    ''' one.
    ''' </summary>
    Private Sub combFinancialType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles combFinancialType.SelectedIndexChanged
        Dim ListName As String = ""

        Try

            ' ListName is the singular label: "Clients" gives "Client", so the radio buttons read
            ' "All Clients" and "Select Client".
            Select Case combFinancialType.Text


                Case "Clients"
                    ListName = "Client"
                    gUser.BELNERENDashboardFinancial.FinancialType = FinancialTypes.Clients

                Case "Providers"
                    ListName = "Provider"
                    gUser.BELNERENDashboardFinancial.FinancialType = FinancialTypes.Providers

                Case Else
                    MsgBox("New Financial Type")

            End Select

            rbFinancialAll.Text = "All " & ListName & "s"
            rbFinancialSelected.Text = "Select " & ListName

            labFinancialTypeLkup.Text = ListName


            ' A client ID would not be valid for providers and the reverse, so the lookup and its
            ' label are reset.
            tbFinancialLkup.Text = ""
            labFinancialLkup.Text = ""

            ToolTip1.SetToolTip(labFinancialLkup, "")

            ' Both lists are marked stale; the refresh below reloads only the visible one and the
            ' stale flag makes the other reload when its tab is selected.
            mReloadTotals = True
            mReloadAging = True

            butRefresh_Click(Nothing, Nothing)

        Catch ex As Exception
            DisplayError(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Format controls are shown only on the aging tab, and switching tabs reloads the newly shown
    ''' list only when a filter changed since its last load.
    ''' </summary>
    Private Sub tcFinancial_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tcFinancial.SelectedIndexChanged

        Try

            If tcFinancial.SelectedTab Is tpAging Then
                combAgingFormat.Visible = True
                butAgingCustomize.Visible = True

                If mReloadAging Then
                    butRefresh_Click(Nothing, Nothing)

                End If
            Else
                combAgingFormat.Visible = False
                butAgingCustomize.Visible = False

                If mReloadTotals Then
                    butRefresh_Click(Nothing, Nothing)
                End If
            End If

        Catch ex As Exception
            DisplayError(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Toggles between the lists and the customize panel; while the panel is open mIgnoreEvents
    ''' blocks loads, and closing it clears the flag and reloads.
    ''' </summary>
    Private Sub butAgingCustomize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butAgingCustomize.Click

        Try

            If splitFinancialDisplay.Panel2Collapsed Then
                splitFinancialDisplay.Panel2Collapsed = False
                splitFinancialDisplay.Panel1Collapsed = True
                ' Set before ConfigureCustomize so loads triggered while the panel fills do
                ' nothing.
                mIgnoreEvents = True
                ConfigureCustomize()

            Else
                splitFinancialDisplay.Panel1Collapsed = False
                splitFinancialDisplay.Panel2Collapsed = True
                mIgnoreEvents = False
                butRefresh_Click(Nothing, Nothing)

            End If

        Catch ex As Exception
            DisplayError(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Only rbFinancialAll's event is handled; the handler reads both buttons and enables the
    ''' individual checkbox for All and the lookup box and button for Selected.
    ''' </summary>
    Private Sub rbFinancialCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbFinancialAll.CheckedChanged
        Try

            cbFinancialIndividual.Enabled = rbFinancialAll.Checked

            tbFinancialLkup.Enabled = rbFinancialSelected.Checked

            butFinancialLkup.Enabled = rbFinancialSelected.Checked

            ' Choosing All clears any chosen person and reloads at once; choosing Selected waits
            ' for a lookup, which reloads on a match.
            If rbFinancialAll.Checked Then
                tbFinancialLkup.Text = ""
                labFinancialLkup.Text = ""

                ToolTip1.SetToolTip(labFinancialLkup, "")

                butRefresh_Click(Nothing, Nothing)
            End If

            ' Set after the refresh above, so the flags stay set and the other tab reloads when it
            ' is next shown.
            mReloadTotals = True
            mReloadAging = True

        Catch ex As Exception
            DisplayError(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Changing the format stores it as the user's preference, rebuilds the aging columns for it
    ''' and reloads; if the customize panel is open its interval list is refilled for the new
    ''' format.
    ''' </summary>
    Private Sub combAgingFormat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles combAgingFormat.SelectedIndexChanged

        Try
            gUser.BELNERENDashboardFinancial.AgingFormat = Me.combAgingFormat.Text

            SetuplvAging()

            ' While the customize panel is open mIgnoreEvents is True, so this refresh does not
            ' load rows.
            butRefresh_Click(Nothing, Nothing)


            If Not splitFinancialDisplay.Panel2Collapsed Then
                ConfigureCustomize()

            End If
        Catch ex As Exception
            DisplayError(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Date option handler: "Select" enables the pickers for manual entry, "All" blanks both dates,
    ''' and any other option fills both dates from the matching calendar selection.
    ''' </summary>
    Private Sub combFinancialDates_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles combFinancialDates.SelectedIndexChanged
        Dim Selection As CalendarDateSelection = Nothing
        Dim StartDate As Date = Now
        Dim EndDate As Date = Now

        Try
            gUser.BELNERENDashboardFinancial.WhichDateOption = Me.combFinancialDates.Text

            ' The manual case returns before marking the lists stale or reloading; picker edits
            ' then mark them stale through ucDate_DateChanged, and the data reloads on the next
            ' refresh or tab switch.
            If Me.combFinancialDates.Text = "Select" Then
                ucdFinancialStart.Enabled = True
                ucdFinancialEnd.Enabled = True
                Exit Sub
            Else
                ucdFinancialStart.Enabled = False
                ucdFinancialEnd.Enabled = False

                If Me.combFinancialDates.Text <> "All" Then
                    ' Option text maps to the CalendarDateSelection member of the same name with
                    ' its spaces removed; text that matches no member throws in Enum.Parse.
                    Selection = CType([Enum].Parse(GetType(CalendarDateSelection), combFinancialDates.Text.Replace(" ", "")), CalendarDateSelection)

                    ' GetCalendarDate gives the end of the range when passed True and the start
                    ' when passed False.
                    ucdFinancialEnd.DateValue() = CStr(GetCalendarDate(Selection, True))
                    ucdFinancialStart.DateValue() = CStr(GetCalendarDate(Selection, False))
                Else
                    ' Empty date strings are passed unchanged to the data classes' Load calls as
                    ' the start and end filters.
                    ucdFinancialEnd.DateValue = ""
                    ucdFinancialStart.DateValue = ""
                End If
            End If

            mReloadTotals = True
            mReloadAging = True

            butRefresh_Click(Nothing, Nothing)

        Catch ex As Exception
            DisplayError(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Toggling per-person detail changes the query, so both lists are marked stale and the visible
    ''' one reloads.
    ''' </summary>
    Private Sub cbFinancialIndividual_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbFinancialIndividual.CheckedChanged
        mReloadTotals = True
        mReloadAging = True

        butRefresh_Click(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Date edits only mark the lists stale; the reload waits for an explicit refresh or a tab
    ''' switch.
    ''' </summary>
    Private Sub ucDate_DateChanged(Sender As Object, e As EventArgs) Handles ucdFinancialEnd.DateChanged, ucdFinancialStart.DateChanged
        mReloadTotals = True
        mReloadAging = True

    End Sub

#Region " Aging Customize Panel "

    ''' <summary>
    ''' Deletes the stored layout rows for the current format, except the "Standard" format, then
    ''' selects "Standard" and refills the panel.
    ''' </summary>
    Private Sub butCustomizeRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butCustomizeRemove.Click
        Dim ans As MsgBoxResult = MsgBoxResult.No

        Try
            If mLvCtrlAgingCls.mValidRecord Then
                ' Aging formats are stored under their format name in the UserID field, as LoadAll
                ' in SetuplvAging is given the format name, so "Standard" here is the format's
                ' name.
                If mLvCtrlAgingCls.UserID = "Standard" Then
                    MsgBox("You may not remove this Format", MsgBoxStyle.Information, gMsgTitle)

                Else
                    ans = MsgBox("Remove Current Format?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, gMsgTitle)

                    If ans = MsgBoxResult.Yes Then

                        ' The combo is refilled after deleting so the removed name no longer
                        ' appears.
                        mLvCtrlAgingCls.DeleteAll(MyListViewControl.DashboardAging, mLvCtrlAgingCls.UserID)

                        'reload Aging Format
                        classListViewCtrlSetup.LoadComb(MyListViewControl.DashboardAging, Me.combAgingFormat)
                        Me.combAgingFormat.Text = "Standard"

                        ConfigureCustomize()

                    End If
                End If

            End If

        Catch ex As Exception
            DisplayError(ex, True)

        End Try


    End Sub

    ''' <summary>
    ''' Undo discards panel edits by reloading the intervals from the stored layout.
    ''' </summary>
    Private Sub butCustomizeUndo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butCustomizeUndo.Click
        Dim ans As MsgBoxResult = MsgBoxResult.Yes

        Try

            ans = MsgBox("Cancel Changes?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, gMsgTitle)

            If ans = MsgBoxResult.Yes Then
                ConfigureCustomize()
            End If


        Catch ex As Exception
            DisplayError(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Starts a new format named "New", which IsValidDataCustomize rejects, so it must be renamed
    ''' before saving.
    ''' </summary>
    Private Sub butCustomizeNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butCustomizeNew.Click
        Dim ans As MsgBoxResult = MsgBoxResult.Yes

        Try

            ' Undo is enabled exactly when Save is, through butCustomizeSave_EnabledChanged, so
            ' this means there are unsaved changes.
            If butCustomizeUndo.Enabled Then
                ' AbortRetryIgnore (2) Or OkCancel (1) is 3, the YesNoCancel button set, so the
                ' answer is Yes, No or Cancel as compared below.
                ans = MsgBox("Save Current Changes Before Adding New Record?", MsgBoxStyle.Question Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.OkCancel, gMsgTitle)

                If ans = MsgBoxResult.Yes Then
                    butCustomizeSave_Click(Nothing, Nothing)

                ElseIf ans = MsgBoxResult.No Then
                    ' Disabling Save also disables Undo, which lets the check below proceed with
                    ' the new format; Cancel leaves both enabled and skips it, and Yes proceeds
                    ' only if the save succeeded and disabled Save.
                    butCustomizeSave.Enabled = False
                End If
            End If

            ' A new format starts as an editable copy of the intervals already shown.
            If Not butCustomizeUndo.Enabled Then
                tbFormatName.Text = "New"

                lvIntervals.Enabled = True
                tbEndingDay.Enabled = True

                butCustomizeSave.Enabled = True
                butCustomizeRemove.Enabled = False

            End If


        Catch ex As Exception
            DisplayError(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Validates the name, rewrites the layout under it, then refills the format combo and selects
    ''' the saved name.
    ''' </summary>
    Private Sub butCustomizeSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butCustomizeSave.Click

        Try
            If IsValidDataCustomize() Then
                If SaveDataCustomize() Then
                    butCustomizeSave.Enabled = False
                    butCustomizeNew.Enabled = True

                    'reload Aging Format
                    classListViewCtrlSetup.LoadComb(MyListViewControl.DashboardAging, Me.combAgingFormat)

                    ' Selecting the saved name goes through the format combo's change handler, if
                    ' raised, which rebuilds the aging columns and the interval list.
                    Me.combAgingFormat.Text = tbFormatName.Text

                End If

            End If

        Catch ex As Exception
            DisplayError(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Keeps Undo in step with Save so Undo is only available when there is something to undo;
    ''' nothing is changed until the control has a parent.
    ''' </summary>
    Private Sub butCustomizeSave_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles butCustomizeSave.EnabledChanged
        If Parent IsNot Nothing Then
            butCustomizeUndo.Enabled = CType(sender, Button).Enabled

        End If

    End Sub

    ''' <summary>
    ''' Leaves the customize panel without saving, re-enables loads and reloads the visible tab.
    ''' </summary>
    Private Sub butCloseCustomize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butCloseCustomize.Click

        Try
            splitFinancialDisplay.Panel1Collapsed = False
            splitFinancialDisplay.Panel2Collapsed = True
            mIgnoreEvents = False
            butRefresh_Click(Nothing, Nothing)


        Catch ex As Exception
            DisplayError(ex, True)
        End Try


    End Sub

    ''' <summary>
    ''' Fills the customize panel from the selected format; "Standard" is read-only, so its
    ''' intervals and ending day cannot be edited or removed.
    ''' </summary>
    Private Sub ConfigureCustomize()
        Try

            ' Setting the name raises tbFormatName_TextChanged, which enables Save;
            ' LoadlvIntervals runs afterwards and disables it again, so the panel opens with no
            ' pending change.
            tbFormatName.Text = combAgingFormat.Text

            'It is a read only format if "Standard"
            butCustomizeRemove.Enabled = (combAgingFormat.Text <> "Standard")

            lvIntervals.Enabled = (combAgingFormat.Text <> "Standard")
            tbEndingDay.Enabled = (combAgingFormat.Text <> "Standard")


            SetuplvIntervals()

            LoadlvIntervals()


        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' A single unlabeled column lists the intervals; columns and items are cleared first so
    ''' repeated calls do not stack them.
    ''' </summary>
    Private Sub SetuplvIntervals()
        Try
            With lvIntervals
                .AllowColumnReorder = True
                .FullRowSelect = True
                .GridLines = True

                .HeaderStyle = ColumnHeaderStyle.None
                .HideSelection = False
                .HoverSelection = False

                .MultiSelect = False
                .Scrollable = True
                .View = View.Details

                'remove previous columns
                .Columns.Clear()

                'Delete previous items
                .Items.Clear()

                'Add Column Headers
                .Columns.Add("Interval", "Interval", 90, HorizontalAlignment.Left, "")

            End With

        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Reads the stored layout for the selected format and lists only the interval columns, those
    ''' whose names contain "-" or "&gt;", so Description, N/A and Total are left out.
    ''' </summary>
    Private Sub LoadlvIntervals()

        Try

            lvIntervals.Items.Clear()

            ' Reloading the shared aging layout object for the selected format so its records can
            ' be walked.
            mLvCtrlAgingCls.LoadAll(MyListViewControl.DashboardAging, combAgingFormat.Text)

            Do While mLvCtrlAgingCls.GetNext

                If mLvCtrlAgingCls.ColumnName.Contains("-") OrElse
                    mLvCtrlAgingCls.ColumnName.Contains(">") Then

                    lvIntervals.Items.Add(mLvCtrlAgingCls.ColumnName)

                End If

            Loop

            ' GetFirst is called on the layout object after the scan.
            mLvCtrlAgingCls.GetFirst()

            ' Selecting the first interval raises lvIntervals_SelectedIndexChanged, which fills
            ' the ending day; with no intervals the box and its original-value Tag are cleared
            ' instead.
            If lvIntervals.Items.Count > 0 Then
                lvIntervals.Items.Item(0).Selected = True
            Else
                tbEndingDay.Text = ""
                tbEndingDay.Tag = ""
            End If

            ' Filling the list is not an edit, so Save, and through it Undo, end disabled.
            butCustomizeSave.Enabled = False

        Catch ex As Exception
            Throw

        End Try

    End Sub

    ''' <summary>
    ''' Rejects the placeholder "New", an empty name, and "Standard"; the name is trimmed and
    ''' compared without case for "new" and "standard", so "  STANDARD " is rejected too.
    ''' </summary>
    Private Function IsValidDataCustomize() As Boolean
        Dim msg As String = ""

        Try
            If Me.tbFormatName.Text.Trim.ToLower = "new" Then
                msg &= "Please enter a different Format Name than 'New'"

            ElseIf Me.tbFormatName.Text.Trim = "" Then
                msg &= "Please enter a Format Name"

            ElseIf Me.tbFormatName.Text.Trim.ToLower = "standard" Then
                msg &= "You may not modify the 'Standard' Format"

            End If

            ' A non-empty message converts to True, so any failed check shows the message and
            ' returns False.
            If msg.Length Then
                MsgBox(msg, MsgBoxStyle.Information, gMsgTitle)
                Return False

            Else

                Return True

            End If


        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Rewrites the format's layout from scratch: existing rows for the name are deleted, then
    ''' Description, N/A, each interval in list order and Total are added, so saved columns follow
    ''' the list's order.
    ''' </summary>
    Private Function SaveDataCustomize() As Boolean
        Dim Count As Integer = 0

        Try

            With mLvCtrlAgingCls


                'New UserID 
                .LoadAll(MyListViewControl.DashboardAging, tbFormatName.Text)

                ' Deleting first means saving the same name twice replaces its layout rather than
                ' adding duplicate columns.
                .DeleteAll(MyListViewControl.DashboardAging, tbFormatName.Text)


                ' Description is left-aligned at width 100; all value columns are right-aligned at
                ' width 90.
                .Add("Description", "Description", 100, Count, MyListViewControl.DashboardAging, HorizontalAlignment.Left, True, True, "", tbFormatName.Text, True)
                .Add("N/A", "N/A", 90, Count, MyListViewControl.DashboardAging, HorizontalAlignment.Right, True, True, "", tbFormatName.Text, True)

                For Each lvi As ListViewItem In lvIntervals.Items
                    .Add(lvi.Text, lvi.Text, 90, Count, MyListViewControl.DashboardAging, HorizontalAlignment.Right, True, True, "", tbFormatName.Text, True)
                Next

                ' Total is added last so it is the rightmost column after the intervals.
                .Add("Total", "Total", 90, Count, MyListViewControl.DashboardAging, HorizontalAlignment.Right, True, True, "", tbFormatName.Text, True)

            End With

            Return True

        Catch ex As Exception
            Throw

        End Try

    End Function


#Region "lvIntervals"

    ''' <summary>
    ''' Shows the selected interval's end day for editing and keeps it in Tag, so
    ''' tbEndingDay_Validating can tell whether the text was changed; "31-60" shows 60.
    ''' </summary>
    Private Sub lvIntervals_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvIntervals.SelectedIndexChanged
        Dim EndingDay() As String = Nothing
        Dim Text As String = ""

        Try

            If lvIntervals.SelectedItems.Count > 0 Then


                Text = lvIntervals.SelectedItems(0).Text

                ' An open interval such as ">90" has no end day, so the box and Tag are blank,
                ' which tbEndingDay_Validating treats as adding the next interval.
                If Text.Contains("-") Then
                    EndingDay = Text.Split("-"c)
                    tbEndingDay.Text = EndingDay(1)
                    tbEndingDay.Tag = EndingDay(1)

                Else
                    tbEndingDay.Text = ""
                    tbEndingDay.Tag = ""

                End If

            End If

        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Applies an edited end day to the selected interval: blank text removes it and the intervals
    ''' after it, a day on the open interval splits off a new range, and a changed end day resizes
    ''' the following ranges.
    ''' </summary>
    Private Sub tbEndingDay_Validating(ByVal sender As Object,
        ByVal e As System.ComponentModel.CancelEventArgs) Handles tbEndingDay.Validating

        Dim Intervals() As String = Nothing
        Dim AddCount As Integer = 0
        Dim Success As Boolean = True

        Try

            If lvIntervals.SelectedItems.Count > 0 Then

                ' Tag holds the value shown when the interval was selected, so an unchanged box
                ' does nothing.
                If tbEndingDay.Text <> tbEndingDay.Tag.ToString() Then
                    'Changing an interval
                    If String.IsNullOrWhiteSpace(tbEndingDay.Text) Then
                        'Deleting an Interval
                        Intervals = lvIntervals.SelectedItems(0).Text.Split("-"c)
                        ' Removing "31-60" turns it into ">30", open from the day before its
                        ' start, and every interval after it is deleted.
                        lvIntervals.SelectedItems(0).Text = ">" & (Val(Intervals(0)) - 1)
                        tbEndingDay.Tag = ""

                        ' Items are removed from the end back to just after the selection so
                        ' earlier indexes stay valid during removal.
                        For i As Integer = lvIntervals.Items.Count - 1 To lvIntervals.SelectedItems(0).Index + 1 Step -1
                            lvIntervals.Items.RemoveAt(i)

                        Next
                        butCustomizeSave.Enabled = True

                    ElseIf String.IsNullOrWhiteSpace(tbEndingDay.Tag.ToString()) Then
                        'Adding the next interval
                        Intervals = lvIntervals.SelectedItems(0).Text.Split(">"c)
                        ' On an open interval ">n", the new end must exceed n. Entering 120 on
                        ' ">90" gives "91-120", and a new ">120" is added after it.
                        If Val(tbEndingDay.Text) <= Val(Intervals(1)) Then
                            MsgBox("Ending Day Must Be Greater Than " & Intervals(1), MsgBoxStyle.Information, gMsgTitle)
                            e.Cancel = True

                        Else
                            ' Interval text is built from Val results, so a typed value such as
                            ' "120" is taken at its leading number.
                            lvIntervals.SelectedItems(0).Text = (Val(Intervals(1)) + 1) & "-" & tbEndingDay.Text
                            tbEndingDay.Tag = tbEndingDay.Text

                            lvIntervals.Items.Add(">" & tbEndingDay.Text,
                                ">" & tbEndingDay.Text, "")

                            butCustomizeSave.Enabled = True

                        End If

                    Else
                        'changing
                        Intervals = lvIntervals.SelectedItems(0).Text.Split("-"c)

                        ' The end must exceed the start, so a range always covers at least two
                        ' days; on "31-60", entering 31 or less is refused and focus stays in the
                        ' box.
                        If Val(tbEndingDay.Text) <= Val(Intervals(0)) Then
                            MsgBox("Ending Day Must Be Greater Than " & Intervals(0), MsgBoxStyle.Information, gMsgTitle)
                            e.Cancel = True

                        Else
                            ' The selected interval keeps its start and takes the new end.
                            lvIntervals.SelectedItems(0).Text = Intervals(0) & "-" & tbEndingDay.Text
                            tbEndingDay.Tag = tbEndingDay.Text

                            'Text changed
                            AddCount = CInt(Val(tbEndingDay.Text) - Val(Intervals(0)) + 1)

                            ' Each later interval starts the day after its predecessor's end and
                            ' takes the width of the edited one: from
                            ' "0-30","31-60","61-90",">90", entering 75 on "31-60" gives width
                            ' 75-31+1 = 45, so "61-90" becomes "76-120" and ">90" becomes ">120".
                            For i As Integer = lvIntervals.SelectedItems(0).Index + 1 To _
                                    lvIntervals.Items.Count - 1
                                Intervals = lvIntervals.Items.Item(i - 1).Text.Split("-"c)

                                ' The last item always becomes open-ended from the previous
                                ' item's end.
                                If i = lvIntervals.Items.Count - 1 Then
                                    lvIntervals.Items.Item(i).Text = ">" & Val(Intervals(1))

                                Else
                                    ' Reads the predecessor just rewritten in this loop, so the
                                    ' shift carries through every following interval.
                                    lvIntervals.Items.Item(i).Text =
                                    (Val(Intervals(1)) + 1).ToString & "-" & CStr(Val(Intervals(1)) + AddCount)

                                End If
                            Next

                            butCustomizeSave.Enabled = True

                        End If

                    End If

                End If

            End If

        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Any name edit counts as a change to save, and through butCustomizeSave_EnabledChanged also
    ''' enables Undo.
    ''' </summary>
    Private Sub tbFormatName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbFormatName.TextChanged
        butCustomizeSave.Enabled = True
    End Sub

#End Region

#End Region


End Class
