' Loads activity log rows for a date range and an optional client into a checkable list view,
' previews which short visits can be merged, and saves the merge in one transaction with audit
' records. LoadlvActivity reads the rows and hands each one to AddTolvActivity, which decides
' whether the row is eligible; ineligible rows get a False Tag that lvActivity_ItemChecked uses to
' keep them unchecked. The preview marks the rows it changes in blue. The save writes only blue
' rows and turns them green after the commit. mIgnoreEvents mutes the handlers while the control
' is being set up, and mUpdateLVActivity records column layout changes so they can be stored when
' the control is validated.
Imports SeltaNia.MyUtils
Imports SeltaNia.MyUtils.LVCtrl
Imports SeltaNia.MyUtils.DotNetUtils
Imports SeltaNia.MyUtils.MyODBC

Public Class ucActivityWriteOff
    ''' <summary>
    ''' Reader over the loaded activity rows; LoadlvActivity replaces it on every load and walks it
    ''' with GetNext.
    ''' </summary>
    Private mActivityLogCls As classActivityLog_List = Nothing
    ''' <summary>
    ''' Set when the user resizes or reorders columns; the Validating handler stores the layout once
    ''' and clears it.
    ''' </summary>
    Private mUpdateLVActivity As Boolean = False
    Private mLvCtrlActivityCls As classListViewCtrlSetup = Nothing
    ''' <summary>
    ''' True during setup, so that control changes made by code do not reload the list or write
    ''' settings back.
    ''' </summary>
    Private mIgnoreEvents As Boolean = False
    ''' <summary>
    ''' Set by butRefresh_Click while a load is running; the loop in LoadlvActivity checks it after
    ''' each row.
    ''' </summary>
    Private mCancel As Boolean = False
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            Call ConfigureControl()
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the column layout only when it has changed, so validating an untouched control costs
    ''' no database write.
    ''' </summary>
    Private Sub ucActivityWriteOff_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Validating
        If mUpdateLVActivity Then
            Call classListViewCtrlSetup.UpdateUsersSettings(gDBConnection, lvActivity, MyListViewControl.ActivityWriteOff, cmsLVActivity, gUserID)
            mUpdateLVActivity = False
        End If
    End Sub

    ''' <summary>
    ''' Setup checks the saved radio button, which raises rbDates_CheckedChanged; mIgnoreEvents
    ''' makes LoadlvActivity return at once, so nothing is loaded until LoadData is called.
    ''' </summary>
    Private Sub ConfigureControl()
        Try
            mIgnoreEvents = True
            Call SetupActivityWO()
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            mIgnoreEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' Entry point for the host; the Finally clears both flags, so a layout change recorded during
    ''' the load is not stored.
    ''' </summary>
    Public Sub LoadData()
        Try
            Call LoadlvActivity()
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            mIgnoreEvents = False
            mUpdateLVActivity = False
        End Try
    End Sub


    ''' <summary>
    ''' Wired to the customize menu through SetupLVCtrl. The shared helper reports back through
    ''' LoadMe and ResetMe; a reset rebuilds the columns and forces a reload, and it clears
    ''' mUpdateLVActivity because the layout was just rebuilt from the stored settings.
    ''' </summary>
    Private Sub tsmiCustomizeActivity_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim LoadMe As Boolean = False
        Dim ResetMe As Boolean = False

        Try
            If Me.Visible Then
                Call classListViewCtrlSetup.tsmiCustomize_Click(sender, e, lvActivity, mLvCtrlActivityCls, LoadMe, ResetMe, mUpdateLVActivity)
                If ResetMe Then
                    Call SetupActivityWO()
                    LoadMe = True
                    mUpdateLVActivity = False
                End If

                If LoadMe Then
                    Call LoadlvActivity()
                End If
            End If
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Column events raised while columns are being built during setup are ignored.
    ''' </summary>
    Private Sub lvActivity_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles lvActivity.ColumnWidthChanged
        If mIgnoreEvents Then Exit Sub
        mUpdateLVActivity = True
    End Sub

    Private Sub lvActivity_ColumnReordered(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnReorderedEventArgs) Handles lvActivity.ColumnReordered
        If mIgnoreEvents Then Exit Sub
        mUpdateLVActivity = True
    End Sub


    ''' <summary>
    ''' Assigning the textboxes while mIgnoreEvents is True stops their TextChanged handlers from
    ''' writing the same values back to gSettings.
    ''' </summary>
    Private Sub SetupActivityWO()
        Try
            Call SetuplvActivity()

            tbActivityWORate.Text = gSettings.BELNERENActivityWO.MinsPerUnit
            tbActivityWOMins.Text = gSettings.BELNERENActivityWO.TimeSpanMins

            'the contents of these objects correspond with the names of the radio buttons
            CType(splitImportActivityProcess.Panel1.Controls(gUser.BELNERENActivityWO.WhichDateOption), RadioButton).Checked = True 'set the radio button which has been set
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub


    Private Sub SetuplvActivity()
        Try
            ' A new setup object is built on every call, so a customize reset starts from the
            ' stored column definitions.
            mLvCtrlActivityCls = New classListViewCtrlSetup(gDBConnection, gTablePrefix)

            Call mLvCtrlActivityCls.LoadAll(MyListViewControl.ActivityWriteOff, gUserID) 'this adds collumns to the listview itself

            Call mLvCtrlActivityCls.SetupLVCtrl(lvActivity, cmsLVActivity, AddressOf tsmiCustomizeActivity_Click)
            ' The rows keep the order they are loaded in (client, date, start time), which the preview
            ' walks. None also drops the sorter: Mono's sort keeps one client's rows in order only up
            ' to 16 rows.
            lvActivity.Sorting = SortOrder.None

            'setup check boxes for listview
            lvActivity.GridLines = gUser.ListView.GridLines
            ' The check state decides which rows the preview and the save look at.
            lvActivity.CheckBoxes = True

        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub


    Private Sub LoadlvActivity()
        Dim ItemArray() As ListViewItem = Nothing
        Dim ImportCls As classDEImportActivity = Nothing

        Try
            ' Skipped during ConfigureControl, so the radio button checked at setup does not start
            ' a load.
            If mIgnoreEvents Then Exit Sub

            ' The stop image doubles as the "load in progress" flag that butRefresh_Click tests to
            ' cancel.
            butRefresh.ImageKey = "stop.ico"
            Cursor = Cursors.WaitCursor
            mCancel = False
            lvActivity.Items.Clear()
            ' Lets the cleared list repaint before the query runs.
            System.Windows.Forms.Application.DoEvents()

            mActivityLogCls = New classActivityLog_List(gDBConnection, Nothing)

            ' The rate box is converted with CInt, so text that is not a number throws here and is
            ' reported by the Catch, leaving the list empty.
            mActivityLogCls.Load(ucdStart.DateValue, ucdEnd.DateValue, tbActivityWOClientFilter.Text, CInt(tbActivityWORate.Text))


            Do While mActivityLogCls.GetNext
                If mCancel Then Exit Do
                ' Pumping messages for each row is what lets a click on the refresh button set
                ' mCancel during the loop.
                System.Windows.Forms.Application.DoEvents()

                ' The array grows by one before each AddTolvActivity call, which fills the last slot.
                If ItemArray Is Nothing Then
                    ReDim ItemArray(0)
                Else
                    ReDim Preserve ItemArray(ItemArray.Length)
                End If

                Call AddTolvActivity(mActivityLogCls, False, ItemArray)

                ' Once the buffer holds more than 100000 items it is flushed into the list in one
                ' AddRange. It is then reset to Nothing, so the next row starts a fresh buffer
                ' with ReDim ItemArray(0).
                If ItemArray.Length > 100000 Then
                    Call lvActivity.Items.AddRange(ItemArray)
                    ItemArray = Nothing
                End If
            Loop

            ' Flushes the rows left over after the last full batch, or all rows when there were no
            ' more than 100000.
            If ItemArray IsNot Nothing Then
                Call lvActivity.Items.AddRange(ItemArray)
            End If

            ToolTip1.SetToolTip(lvActivity, "Activities = " & CStr(lvActivity.Items.Count))

            ' Selecting the first row gives the list a current item after a load; an empty result
            ' selects nothing.
            If lvActivity.Items.Count > 0 Then
                lvActivity.Items(0).Selected = True
            End If

        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            butRefresh.ImageKey = "refresh.ico"
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Builds or refreshes one row and decides whether it may be merged. With ItemArray Nothing the
    ''' row is added to the list at once; otherwise it is written into the last slot of the caller's
    ''' buffer and added later.
    ''' </summary>
    Public Sub AddTolvActivity(ByVal ActivityCls As classActivityLog_List, ByVal SelectItem As Boolean, ByRef ItemArray() As ListViewItem)
        Dim lvItem As ListViewItem = Nothing
        Dim NewItem As Boolean = False
        Dim FirstColumnName As String = lvActivity.Columns(0).Name


        Try
            ' The string indexer returns Nothing for an unknown key, so a UniqueID already in the
            ' list updates that row in place instead of adding a second one.
            lvItem = lvActivity.Items(ActivityCls.UniqueID)

            If lvItem Is Nothing Then
                NewItem = True
                lvItem = New ListViewItem
                Call AddSubItems(lvItem, lvActivity)
                lvItem.Name = ActivityCls.UniqueID
                lvItem.ImageIndex = 0
            End If

            Call SetlvSubItem(lvItem, "Client", ActivityCls.Client, FirstColumnName, ListViewItemFormatType.None)
            Call SetlvSubItem(lvItem, "ActivityDate", ActivityCls.ActivityDate, FirstColumnName, ListViewItemFormatType.DateValue)
            Call SetlvSubItem(lvItem, "ActivityStarted", ActivityCls.ActivityStarted, FirstColumnName, ListViewItemFormatType.DateTimeValue)
            Call SetlvSubItem(lvItem, "ActivityEnded", ActivityCls.ActivityEnded, FirstColumnName, ListViewItemFormatType.DateTimeValue)
            Call SetlvSubItem(lvItem, "CareProviderID", ActivityCls.CareProviderID, FirstColumnName, ListViewItemFormatType.None)
            Call SetlvSubItem(lvItem, "ActivityID", ActivityCls.ActivityID, FirstColumnName, ListViewItemFormatType.None)
            Call SetlvSubItem(lvItem, "Units", ActivityCls.Units, FirstColumnName, ListViewItemFormatType.None)
            Call SetlvSubItem(lvItem, "Rate", ActivityCls.Rate, FirstColumnName, ListViewItemFormatType.None)
            Call SetlvSubItem(lvItem, "Price", ActivityCls.Price, FirstColumnName, ListViewItemFormatType.CurrencyValue)
            Call SetlvSubItem(lvItem, "Minutes", ActivityCls.Minutes, FirstColumnName, ListViewItemFormatType.None)
            ' The New columns start blank on each load and are filled only by the preview.
            Call SetlvSubItem(lvItem, "NewMinutes", "", FirstColumnName, ListViewItemFormatType.None)
            Call SetlvSubItem(lvItem, "Fee", ActivityCls.Fee, FirstColumnName, ListViewItemFormatType.CurrencyValue)
            Call SetlvSubItem(lvItem, "NewFee", "", FirstColumnName, ListViewItemFormatType.CurrencyValue)

            ' A row is ineligible when its minutes already reach the per-unit minutes, it has no
            ' minutes, its fee differs from its balance, or it has no fee. With a rate of 15, a
            ' 20-minute row is locked, while a 10-minute row with Fee 30 and Balance 30 stays
            ' checked.
            If ActivityCls.Minutes >= CDbl(tbActivityWORate.Text) Or ActivityCls.Minutes = 0 OrElse ActivityCls.Fee <> ActivityCls.Balance OrElse ActivityCls.Fee = 0 Then
                'activity minutes are greater than set minutes or minutes = 0, or the fee does not match the balance
                lvItem.Checked = False 'only process rows which have been checked 
                If gUser.ListView.InactiveListingFontStyle = InactiveListingFontStyle.Both Or gUser.ListView.InactiveListingFontStyle = InactiveListingFontStyle.Red Then
                    lvItem.ForeColor = Color.Red
                End If

                If gUser.ListView.InactiveListingFontStyle = InactiveListingFontStyle.Both Or gUser.ListView.InactiveListingFontStyle = InactiveListingFontStyle.StrikeThrough Then
                    lvItem.Font = New Font(lvItem.Font, lvItem.Font.Style Or FontStyle.Strikeout)
                End If

                ' The Tag is set before the row joins the list; lvActivity_ItemChecked reads it to
                ' refuse later checks.
                lvItem.Tag = False
            Else
                lvItem.Checked = True
                lvItem.Tag = True
            End If

            If NewItem Then
                ' Only the direct-add path updates the tooltip and alternate row colours; rows
                ' added in bulk from LoadlvActivity skip both.
                If ItemArray Is Nothing Then
                    lvActivity.Items.Add(lvItem)
                    ToolTip1.SetToolTip(lvActivity, "Items = " & CStr(lvActivity.Items.Count))

                    '-------------------------------------------------------
                    ' Apply Alternate Row Highlighting If Needed
                    '-------------------------------------------------------
                    If gUser.ListView.AlternateRowHighlight Then
                        Call SetAlternateRowColor(lvActivity, Color.AliceBlue)
                    End If
                Else
                    ' Fills the slot LoadlvActivity added just before this call.
                    ItemArray(ItemArray.GetUpperBound(0)) = lvItem
                End If
            End If

            If SelectItem Then lvItem.Selected = True

        Catch ex As Exception
            Throw
        Finally
            ' Clears only the local reference; the row stays in the list or in the buffer.
            lvItem = Nothing
        End Try
    End Sub

    Private Sub rbDates_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbLastMonth.CheckedChanged, rbThisMonth.CheckedChanged, rbSelectDates.CheckedChanged

        Dim RB As RadioButton = Nothing
        Dim StartDate As DateTime = Now
        Dim EndDate As DateTime = Now
        Try
            RB = CType(sender, RadioButton)

            ' CheckedChanged fires both for the button being cleared and for the one being set;
            ' only the set one acts.
            If RB.Checked Then
                gUser.BELNERENActivityWO.WhichDateOption = RB.Name

                'responding to RadioButton selection also gives options as to what the end date will be
                If gUser.BELNERENActivityWO.WhichDateOption = "rbLastMonth" Then
                    'code to gets Last day of Last Month
                    EndDate = Now.AddDays(0 - Now.Day) 'gives last day of Last Month
                    'code to gets 1st day of Last Month
                    StartDate = EndDate.AddDays(0 - EndDate.Day + 1)
                ElseIf gUser.BELNERENActivityWO.WhichDateOption = "rbThisMonth" Then
                    'code to get 1st day of This Month
                    StartDate = Now.AddDays(0 - Now.Day + 1) 'gives 1st day of This Month
                    'code to get Last day of This Month
                    EndDate = StartDate.AddMonths(1).AddDays(-1)
                End If

                ' ToShortDateString drops the time of day. For rbSelectDates both dates are still
                ' Now, so the range becomes today until the user edits it.
                ucdStart.DateValue = StartDate.ToShortDateString
                ucdEnd.DateValue = EndDate.ToShortDateString

                Call LoadlvActivity()
            End If

        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Walks the checked rows in list order and groups consecutive rows of one client. The first
    ''' row of a group is its head, and its price, start time and minutes set the limits. A
    ''' following row joins while its price is not above the head's price, its start is less than
    ''' the window minutes after the head's start, and the running minutes stay within the per-unit
    ''' minutes. A joined row gets NewMinutes and NewFee of 0. When the group closes, the head gets
    ''' the summed minutes and its own fee. All touched rows turn blue, which is what the save looks
    ''' for.
    ''' </summary>
    Private Sub butPreviewChanges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butPreviewChanges.Click
        Dim LastItem As ListViewItem = Nothing
        Dim LastDateTime As DateTime = Nothing
        Try
            Cursor = Cursors.WaitCursor

            If lvActivity.CheckedItems.Count = 0 Then
                MsgBox("No Activities Checked For Updating", vbInformation, gMsgTitle)
                Exit Sub
            End If

            Dim ThisLvItem As ListViewItem
            Dim ThisDateTime As DateTime
            Dim RunningMinutes As Integer = 0
            Dim ThisMin As Integer = 0
            Dim LastClient As String = ""
            Dim ThisClient As String = ""
            Dim ChangesMade As Boolean = False
            Dim ChangeCount As Long = 0
            Dim ThisBalance As Decimal = Nothing
            Dim LastBalance As Decimal = Nothing

            For Each ThisLvItem In lvActivity.CheckedItems
                ' The start is rebuilt by parsing the displayed date and time text, so it depends
                ' on that text parsing back under the current culture.
                ThisDateTime = ThisLvItem.SubItems("ActivityDate").Text & " " & ThisLvItem.SubItems("ActivityStarted").Text
                ThisMin = ThisLvItem.SubItems("Minutes").Text

                ThisBalance = CDec(ThisLvItem.SubItems("Price").Text)
                ThisClient = ThisLvItem.Text

                If ThisClient = LastClient Then
                    If ThisBalance <= LastBalance Then 'the charge is a partial and earlier bill exists
                        ' The gap is measured from the head's start, not from the previous row.
                        ' Example with window 60 and rate 15: a head at 09:00 with 5 minutes, then
                        ' 09:20 with 4 minutes, gives 9 running minutes and the 09:20 row is
                        ' zeroed.
                        If DateDiff(DateInterval.Minute, LastDateTime, ThisDateTime) < CDbl(tbActivityWOMins.Text) Then
                            If (RunningMinutes + ThisMin) <= CDbl(tbActivityWORate.Text) Then
                                RunningMinutes = RunningMinutes + ThisMin

                                ThisLvItem.SubItems("NewMinutes").Text = 0 'if there is a previous line item for the same Client, don't write off the units, minutes, or fee
                                ThisLvItem.SubItems("NewFee").Text = 0 'if there is a previous line item for the same Client, don't write off the units, minutes, or fee
                                ThisLvItem.ForeColor = Color.Blue

                                ChangesMade = True
                                ChangeCount = ChangeCount + 1
                            Else
                                ' Closing a group that absorbed rows: continuing the example, a
                                ' 09:40 row with 8 minutes would make 17 minutes, over 15. So the
                                ' 09:00 head gets NewMinutes 9 and keeps its fee, and the 09:40
                                ' row starts a new group.
                                If ChangesMade Then
                                    LastItem.SubItems("NewMinutes").Text = RunningMinutes
                                    LastItem.ForeColor = Color.Blue
                                    LastItem.SubItems("NewFee").Text = LastItem.SubItems("Fee").Text
                                    ChangeCount = ChangeCount + 1
                                End If

                                LastItem = ThisLvItem
                                ' Each branch that starts a new group resets every piece of head
                                ' state together, so the limits always come from a single row.
                                RunningMinutes = CInt(LastItem.SubItems("Minutes").Text)
                                LastDateTime = LastItem.SubItems("ActivityDate").Text & " " & LastItem.SubItems("ActivityStarted").Text
                                LastClient = LastItem.Text
                                LastBalance = CDec(LastItem.SubItems("Price").Text)
                                ChangesMade = False
                            End If
                        Else
                            If ChangesMade Then
                                LastItem.SubItems("NewMinutes").Text = RunningMinutes
                                LastItem.ForeColor = Color.Blue
                                LastItem.SubItems("NewFee").Text = LastItem.SubItems("Fee").Text
                                ChangeCount = ChangeCount + 1
                            End If

                            LastItem = ThisLvItem
                            RunningMinutes = CInt(LastItem.SubItems("Minutes").Text)
                            LastDateTime = LastItem.SubItems("ActivityDate").Text & " " & LastItem.SubItems("ActivityStarted").Text
                            LastClient = LastItem.Text
                            LastBalance = CDec(LastItem.SubItems("Price").Text)
                            ChangesMade = False
                        End If
                    Else 'the charge is a full charge and need to be billed
                        If ChangesMade Then
                            LastItem.SubItems("NewMinutes").Text = RunningMinutes
                            LastItem.ForeColor = Color.Blue
                            LastItem.SubItems("NewFee").Text = LastItem.SubItems("Fee").Text
                            ChangeCount = ChangeCount + 1
                        End If

                        LastItem = ThisLvItem
                        RunningMinutes = CInt(LastItem.SubItems("Minutes").Text)
                        LastDateTime = LastItem.SubItems("ActivityDate").Text & " " & LastItem.SubItems("ActivityStarted").Text
                        LastClient = LastItem.Text
                        LastBalance = CDec(LastItem.SubItems("Price").Text)
                        ChangesMade = False
                    End If
                Else
                    ' A change of client always closes the previous group. ChangesMade is False
                    ' for a group that absorbed nothing, so a single row is left untouched.
                    If ChangesMade Then
                        LastItem.SubItems("NewMinutes").Text = RunningMinutes
                        LastItem.ForeColor = Color.Blue
                        LastItem.SubItems("NewFee").Text = LastItem.SubItems("Fee").Text
                        ChangeCount = ChangeCount + 1
                    End If

                    LastItem = ThisLvItem
                    RunningMinutes = CInt(LastItem.SubItems("Minutes").Text)
                    LastDateTime = LastItem.SubItems("ActivityDate").Text & " " & LastItem.SubItems("ActivityStarted").Text
                    LastClient = LastItem.Text
                    LastBalance = CDec(LastItem.SubItems("Price").Text)
                    ChangesMade = False
                End If
            Next ThisLvItem
            ' The last group has no following row to close it, so it is finished here.
            If ChangesMade Then
                LastItem.SubItems("NewMinutes").Text = RunningMinutes
                LastItem.ForeColor = Color.Blue
                LastItem.SubItems("NewFee").Text = LastItem.SubItems("Fee").Text
                ChangeCount = ChangeCount + 1
            End If

            ' The tooltip is left as it was when nothing qualified for merging.
            If ChangeCount > 0 Then ToolTip1.SetToolTip(lvActivity, "Total Activities = " & CStr(lvActivity.Items.Count) & ", Modified = " & CStr(ChangeCount))

        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub butAdjustActivityHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAdjustActivityHelp.Click
        Const HelpText As String = "This screen allows you to write adjust multiple imported activities into single activity." & vbNewLine & vbNewLine
        Call DisplayHelp(sender, HelpText)
    End Sub


    ''' <summary>
    ''' Val keeps only the leading number, so "12abc" looks up client 12. When the loaded record has
    ''' no positive ID, the box, its Tag and the name label are cleared, which removes the client
    ''' filter.
    ''' </summary>
    Private Sub tbActivityWOClientFilter_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbActivityWOClientFilter.Validating
        Dim PeopleCls As classPeople = Nothing
        Dim ID As Long = 0
        Try
            ID = Val(CType(sender, TextBox).Text.Trim)
            PeopleCls = New classPeople(gDBConnection)
            PeopleCls.LoadByID(ID)

            If PeopleCls.ID > 0 Then
                CType(sender, TextBox).Text = PeopleCls.ID
                labImportActivityClient.Text = PeopleCls.FirstName & " " & PeopleCls.LastName
            Else
                CType(sender, TextBox).Text = ""
                CType(sender, TextBox).Tag = ""
                labImportActivityClient.Text = ""
            End If

        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            DisposeObject(PeopleCls)
        End Try
    End Sub

    Private Sub butlkupPatient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butLkupPatient.Click
        Dim PeopleCls As classPeople = Nothing
        Dim PatientID As String = ""

        Try
            PeopleCls = New classPeople(gDBConnection)

            ' Lookup returns the chosen ID as text; blank or whitespace means the dialog was
            ' closed without a choice, and the current filter stays.
            PatientID = PeopleCls.Lookup(False, "Name", True)
            If Not String.IsNullOrWhiteSpace(PatientID) Then
                PeopleCls.LoadByID(CLng(PatientID))
                tbActivityWOClientFilter.Text = PeopleCls.ID
                labImportActivityClient.Text = PeopleCls.FirstName & " " & PeopleCls.LastName
                ToolTip1.SetToolTip(labImportActivityClient, PeopleCls.FirstName & " " & PeopleCls.LastName)
                tbActivityWOClientFilter.Tag = PatientID
            End If

        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    Private Sub butSaveChanges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSaveChanges.Click
        Dim ActivityCls As classActivityLog = Nothing
        Dim Resp As MsgBoxResult = MsgBoxResult.No
        Dim ThisMin As Integer = 0
        Dim OldPrice As Decimal
        Dim OldBalance As Decimal
        Dim OldMinutes As Integer = 0
        Dim objtrans As Odbc.OdbcTransaction = Nothing
        ' The key has minute resolution, so saves made within the same minute share a batch key.
        Dim ThisBatchKey As String = String.Format("{0:yyyy-MM-dd HH-mm}", Now)

        Try

            If lvActivity.CheckedItems.Count = 0 Then
                MsgBox("No Activities Checked For Updating", vbInformation, gMsgTitle)
                Exit Sub
            End If

            Dim ThisLvItem As ListViewItem

            Resp = MsgBox("Update Selected Activities?", vbQuestion + vbYesNo, gMsgTitle)
            If Resp = MsgBoxResult.Yes Then

                ' The row updates and their audit records run on one transaction; any failure
                ' rolls back all of them, so no row is left changed without its audit entries.
                gDBConnection.Open()
                objtrans = gDBConnection.BeginTransaction
                ActivityCls = New classActivityLog(gDBConnection, objtrans)

                For Each ThisLvItem In lvActivity.CheckedItems
                    ' Only rows the preview turned blue are written. Rows already green from an
                    ' earlier save are skipped unless the preview is run again.
                    If ThisLvItem.ForeColor = Color.Blue Then
                        'LoadByUID adds imported activity data
                        ActivityCls.LoadByUID(ThisLvItem.Name)

                        'data written to users locale is saved to database here
                        ThisMin = CInt(ThisLvItem.SubItems("NewMinutes").Text)
                        OldMinutes = CInt(ThisLvItem.SubItems("Minutes").Text)
                        OldPrice = ActivityCls.Fee
                        OldBalance = ActivityCls.Balance
                        ActivityCls.Minutes = ThisMin
                        ' A zero means the row was absorbed into its group's head, so its fee,
                        ' balance and units are cleared too. Heads keep their fee and get only the
                        ' summed minutes.
                        If ThisMin = 0 Then
                            ActivityCls.Fee = 0
                            ActivityCls.Balance = 0
                            ActivityCls.Units = 0
                        End If
                        ActivityCls.ImportBatchKey = ThisBatchKey
                        ActivityCls.Save()
                        Call AddAuditRecord(ActivityCls.UniqueID, "Minutes", eAuditTrailDataType.Integer, "Modified", OldMinutes, ThisMin, "BELNEREN Activity Adjustment", objtrans)
                        Call AddAuditRecord(ActivityCls.UniqueID, "ImportBatchKey", eAuditTrailDataType.String, "Modified", "", ThisBatchKey, "BELNEREN Activity Adjustment", objtrans)
                        If ThisMin = 0 Then
                            Call AddAuditRecord(ActivityCls.UniqueID, "Fee", eAuditTrailDataType.Currency, "Modified", OldPrice, 0, "BELNEREN Activity Adjustment", objtrans)
                            Call AddAuditRecord(ActivityCls.UniqueID, "Balance", eAuditTrailDataType.Currency, "Modified", OldBalance, 0, "BELNEREN Activity Adjustment", objtrans)
                            Call AddAuditRecord(ActivityCls.UniqueID, "Units", eAuditTrailDataType.Currency, "Modified", 1, 0, "BELNEREN Activity Adjustment", objtrans)
                        End If
                    End If
                Next ThisLvItem
                objtrans.Commit()
                ' Rows turn green only once committed, so a rolled-back save leaves them blue.
                For Each ThisLvItem In lvActivity.CheckedItems
                    If ThisLvItem.ForeColor = Color.Blue Then ThisLvItem.ForeColor = Color.Green
                Next ThisLvItem
            End If

        Catch ex As Exception
            If objtrans IsNot Nothing Then objtrans.Rollback()
            DisplayError(ex, True)
        Finally
            'always dispose of these objects after use
            DisposeObject(objtrans)
            ' Runs on both success and failure, so the shared connection is closed after every
            ' save.
            CloseConn(gDBConnection, False)
        End Try
    End Sub

    Private Sub butRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butRefresh.Click

        Try
            ' With a Nothing sender, a call made while loading goes on to start a new load instead
            ' of cancelling.
            If butRefresh.ImageKey.ToLower = "stop.ico" And Not sender Is Nothing Then
                mCancel = True
                Exit Sub
            End If

            Call LoadlvActivity()

        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    Private Sub lvActivity_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvActivity.ItemChecked
        Try
            ' Undoes a user's check on a row that AddTolvActivity locked. Setting Checked to False
            ' raises this event again, but the row is already unchecked, so the event does not
            ' repeat.
            If e.Item.Tag = False Then
                e.Item.Checked = False
            End If
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Only text that parses as an integer is stored, so a half-typed or invalid value keeps the
    ''' previous setting.
    ''' </summary>
    Private Sub tbActivityWORate_TextChanged(sender As Object, e As EventArgs) Handles tbActivityWORate.TextChanged
        Try
            Dim MinsPerUnit As Integer = 0

            If Not mIgnoreEvents Then
                If Integer.TryParse(tbActivityWORate.Text, MinsPerUnit) Then
                    gSettings.BELNERENActivityWO.MinsPerUnit = MinsPerUnit
                End If
            End If

        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Holds the window in minutes that the preview compares against the gap from each group's head
    ''' start, and is stored the same way as the rate.
    ''' </summary>
    Private Sub tbActivityWOMins_TextChanged(sender As Object, e As EventArgs) Handles tbActivityWOMins.TextChanged
        Try
            Dim TimeSpanMins As Integer = 0

            If Not mIgnoreEvents Then
                If Integer.TryParse(tbActivityWOMins.Text, TimeSpanMins) Then
                    gSettings.BELNERENActivityWO.TimeSpanMins = TimeSpanMins
                End If
            End If

        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub
End Class
