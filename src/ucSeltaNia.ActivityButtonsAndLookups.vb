' Fills and saves records in a staging table of imported activities, then moves the valid ones
' into the main activity log. Lookup combos are filled from code tables, and a few value helpers
' support them. All database work goes through the shared gDBConnection. The adapter methods open
' it and close it again in a Finally block. The add routine opens it once for the whole batch, and
' every row it writes is saved right away. RetrievePrice builds a Pricing query with positional
' ODBC parameters, so each placeholder and its AddWithValue call must appear in the same order.
Imports SeltaNia.MyUtils.StringUtils
Imports System.Data.Odbc
Imports SeltaNia.MyUtils.MyODBC
Imports SeltaNia.MyUtils.DotNetUtils

Partial Public Class ucSeltaNia
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Picks a person through the people lookup and shows them as the replacement client for staged
    ''' activities. An empty return from Lookup means nothing was chosen, and the current fields are
    ''' left as they are.
    ''' </summary>
    Private Sub butlkupPatient_Click(sender As Object, e As EventArgs) Handles butLkupPatient.Click
        Dim clPeople As classPeople = Nothing
        Dim lookupID As String = ""
        Try
            clPeople = New classPeople(gDBConnection)
            lookupID = clPeople.Lookup(False, "Name", True)
            If Not String.IsNullOrWhiteSpace(lookupID) Then
                ' The lookup returns the ID as text, so it is converted to Long before loading.
                ' The textbox then shows the loaded record's ID and the Tag keeps the raw lookup
                ' string.
                clPeople.LoadByID(CLng(lookupID))
                Me.tbImportActivityClient.Text = CStr(clPeople.ID)
                Me.labImportActivityClient.Text = clPeople.FirstName & " " & clPeople.LastName
                Me.ToolTip1.SetToolTip(labImportActivityClient, clPeople.FirstName & " " & clPeople.LastName)
                Me.tbImportActivityClient.Tag = lookupID
            End If
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Applies any filled-in client, activity or provider values to every selected staged activity,
    ''' then re-saves each one and refreshes its row in the main list.
    ''' </summary>
    Private Sub butlvActivityUpdate_Click(sender As Object, e As EventArgs) Handles butlvActivityUpdate.Click
        Dim result As MsgBoxResult = MsgBoxResult.No
        Dim activity As classDEImportActivity = Nothing
        Dim people As classPeople = Nothing
        Try
            If Me.lvActivity.SelectedItems.Count = 0 Then
                MsgBox("No Activities Selected For Updating", MsgBoxStyle.Information, gMsgTitle)
                Exit Sub
            End If
            ' Uses a non-short-circuit And to exit only when all three inputs are empty. Any
            ' single filled value lets the update go ahead.
            If Me.tbImportActivityClient.Text = "" And Me.combImportActivityActivity.Text = "" And Me.combImportActivityProvider.Text = "" Then
                MsgBox("You must select either New Client, Provider and/Or Activity with which to update Selected Activities", MsgBoxStyle.Information, gMsgTitle)
                Exit Sub
            End If
            result = MsgBox("Update Selected Activities?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, gMsgTitle)
            If result = MsgBoxResult.Yes Then
                activity = New classDEImportActivity(gDBConnection)
                people = New classPeople(gDBConnection)
                ' One activity object and one people object are reloaded for each selected item,
                ' so nothing from the previous item remains once LoadByUID runs.
                For Each lvItem As ListViewItem In Me.lvActivity.SelectedItems
                    activity.LoadByUID(lvItem.Name, False)
                    If Not Me.tbImportActivityClient.Text = "" Then
                        ' The client textbox must hold a numeric ID here, because CLng throws on
                        ' anything else and the error handler then stops the whole loop.
                        people.LoadByID(CLng(Me.tbImportActivityClient.Text))
                        activity.ClientID = Me.tbImportActivityClient.Text
                        ' The name format follows the list's columns. With a ClientFirst column
                        ' the parts are stored separately. Otherwise ClientLast gets "Last,
                        ' First", for example "Smith, Ann".
                        If lvActivity.Columns.ContainsKey("ClientFirst") Then
                            activity.ClientFirst = people.FirstName
                            activity.ClientMiddle = people.MiddleName
                            activity.ClientLast = people.LastName
                        Else
                            activity.ClientLast = people.LastName & ", " & people.FirstName
                        End If
                    End If
                    If Not Me.combImportActivityActivity.Text = "" Then
                        activity.ActivityID = Me.combImportActivityActivity.Text
                    End If
                    If Not Me.combImportActivityProvider.Text = "" Then
                        activity.ProviderID = Me.combImportActivityProvider.Text
                    End If
                    ' Runs before the save so the edited values are re-checked. Active is forced
                    ' to True after it, whatever the pre-processing did.
                    Me.PreProcessActivityImport(activity, True)
                    activity.Active = True
                    activity.Save()
                    AddTolvMain(activity, False, Nothing)
                Next
                ' Inputs are cleared only after the whole selection has been processed, so an
                ' exception partway leaves them set for another try.
                Me.tbImportActivityClient.Text = ""
                Me.combImportActivityActivity.SelectedIndex = -1
                Me.combImportActivityProvider.SelectedIndex = -1
                Me.labImportActivityClient.Text = ""
            End If
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Copies every staged activity that is marked valid, not yet added and active into the
    ''' activity log, one row per write. The outcome is recorded on both the staged activity and its
    ''' import file.
    ''' </summary>
    Private Sub butImportActivityAdd_Click(sender As Object, e As EventArgs) Handles butImportActivityAdd.Click
        Dim result As MsgBoxResult = MsgBoxResult.No
        Dim listActivity As classDEImportActivity = Nothing
        Dim listImportFile As classDEImportFile = Nothing
        Dim da As OdbcDataAdapter = Nothing
        Dim importActivityLog As DataTable = New DataTable
        Dim row As DataRow = Nothing
        Dim people As classPeople = Nothing
        Try
            If Not gActivated Then
                MsgBox("Please Contact ElroTia Support regarding activating this Add-On", MsgBoxStyle.Information, gMsgTitle)
                Exit Sub
            End If
            If Me.lvActivity.Items.Count = 0 Then
                MsgBox("No Activities Available For Adding", MsgBoxStyle.Information, gMsgTitle)
                Exit Sub
            End If
            result = MsgBox("Add All Valid Activities Into BELNEREN Activity Log?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, gMsgTitle)
            If result = MsgBoxResult.Yes Then
                Me.Cursor = Cursors.WaitCursor
                ' The connection is opened once for the whole batch and closed only in the Finally
                ' block.
                gDBConnection.Open()

                ' The adapter fills an empty table with the log's schema, and new rows are built
                ' from that schema.
                da = InitalizeAdapter(gDBConnection, "ActivityLog", Nothing, False, False, False, "")
                da.Fill(importActivityLog)
                listImportFile = New classDEImportFile(gDBConnection)
                listActivity = New classDEImportActivity(gDBConnection)
                people = New classPeople(gDBConnection)
                For Each item As ListViewItem In Me.lvActivity.Items
                    ' Image index 0 is the only state that is processed. Items that are already
                    ' added (-1) or that failed fee setup (1) are skipped, so running the add
                    ' again does not repeat them.
                    If item.ImageIndex = 0 Then
                        listActivity.LoadByUID(item.Name, False)
                        If Not listActivity.Added Then
                            If listActivity.Active Then
                                row = importActivityLog.NewRow
                                row("GUID") = Guid.NewGuid
                                row("PeopleID") = listActivity.ClientID
                                row("UserID") = gUserID
                                row("DateEntered") = Now
                                row("Active") = 1
                                ' CRWGUID holds the same GUID as the row key, written in braced
                                ' text form.
                                row("CRWGUID") = "{" & row("GUID").ToString & "}"
                                row("CareProviderID") = listActivity.ProviderID
                                row("ActivityDate") = listActivity.ActivityDate
                                row("ActivityID") = listActivity.ActivityID
                                SetDBField(row, "ActivityStarted", listActivity.StartTime)
                                SetDBField(row, "ActivityEnded", listActivity.EndTime)
                                ' Only activity ID "90834" stores the external note as the
                                ' internal note. In that case HasExternalNote is always 0, and
                                ' HasInternalNote shows whether that note is empty.
                                If listActivity.ActivityID = "90834" Then
                                    SetDBField(row, "InternalNote", listActivity.ExternalNote)
                                    If listActivity.ExternalNote = "" Then
                                        row("HasInternalNote") = 0
                                    Else
                                        row("HasInternalNote") = 1
                                    End If
                                    row("HasExternalNote") = 0
                                Else
                                    SetDBField(row, "Note", listActivity.ExternalNote)
                                    If listActivity.ExternalNote = "" Then
                                        row("HasExternalNote") = 0
                                    Else
                                        row("HasExternalNote") = 1
                                    End If
                                    SetDBField(row, "InternalNote", listActivity.InternalNote)
                                    If listActivity.InternalNote = "" Then
                                        row("HasInternalNote") = 0
                                    Else
                                        row("HasInternalNote") = 1
                                    End If
                                End If
                                row("NonBillable") = 0
                                row("OverrideRP") = 0
                                row("ImportBatchKey") = listActivity.UniqueID
                                ' SetActivityFee decides if the row is written at all. When it
                                ' returns False, nothing reaches the log and the item is flagged
                                ' with image index 1.
                                If Me.SetActivityFee(listActivity, row) Then
                                    importActivityLog.Rows.Add(row)
                                    ' The row is inserted right away. Clearing the table
                                    ' afterwards keeps it at no more than one pending row, so each
                                    ' Update inserts only the current activity.
                                    da.Update(importActivityLog)
                                    AddAuditRecord(row("GUID").ToString, "", -1, "Added", "", "", "BELNEREN Exchange", Nothing)
                                    importActivityLog.Clear()
                                    ' Marking the staged record added stops a later run from
                                    ' inserting it again, even if the list is not reloaded.
                                    listActivity.AddedDate = CStr(Now)
                                    listActivity.Save()
                                    item.ImageIndex = -1
                                    ' The parent import file is reloaded for each activity, so its
                                    ' RecordsAdded counter is raised from the value last saved
                                    ' rather than from a cached one.
                                    listImportFile.LoadByUID(listActivity.DEImportFileUID, False)
                                    listImportFile.RecordsAdded += 1
                                    listImportFile.Save()
                                Else
                                    item.ImageIndex = 1
                                End If
                            End If
                        End If
                    End If
                Next
                ' Reloads the list so it shows the saved states instead of the in-place image
                ' index changes.
                Me.LoadlvActivity()
            End If
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            DisposeObject(da)
            CloseConn(gDBConnection, False)
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Removes each selected staged activity through its own record, then reloads the list. The
    ''' live activity log is never touched here.
    ''' </summary>
    Private Sub butImportActivityRemove_Click(sender As Object, e As EventArgs) Handles butlvActivityRemove.Click
        Dim result As MsgBoxResult = MsgBoxResult.No
        Dim activity As classDEImportActivity = Nothing
        Try
            If Not gActivated Then
                MsgBox("Please Contact ElroTia Support regarding activating this Add-On", MsgBoxStyle.Information, gMsgTitle)
                Exit Sub
            End If
            If Me.lvActivity.SelectedItems.Count = 0 Then
                MsgBox("No Activities Selected For Removal", MsgBoxStyle.Information, gMsgTitle)
                Exit Sub
            End If
            result = MsgBox("Remove All Selected Activities From Temporary Activity Log Table?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, gMsgTitle)
            If result = MsgBoxResult.Yes Then
                activity = New classDEImportActivity(gDBConnection)
                For Each lvItem As ListViewItem In Me.lvActivity.SelectedItems
                    activity.LoadByUID(lvItem.Name, False)
                    activity.Remove()
                Next
                Me.LoadlvActivity()
            End If
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Splits a line on a one-character delimiter and ignores delimiters inside double quotes. For
    ''' example, a,"b,c",d gives a, b,c and d.
    ''' </summary>
    Private Function ParseLine(Line As String, Delimiter As String) As String()
        Dim fieldList As New List(Of String)
        Dim sField As String = ""
        Dim bInQuotes As Boolean = False
        Try
            For Each car As Char In Line
                ' Quote characters switch the quoted state and are never copied. A doubled quote
                ' such as "" switches twice and adds nothing.
                If car = ControlChars.Quote Then
                    bInQuotes = Not bInQuotes
                ElseIf CStr(car) = Delimiter And Not bInQuotes Then
                    fieldList.Add(sField) : sField = ""
                Else
                    sField &= car
                End If
            Next
            ' The last field is always added, so an empty line gives one empty field and a
            ' trailing delimiter gives a final empty field.
            fieldList.Add(sField)
        Catch ex As Exception
            Throw
        End Try
        Return fieldList.ToArray
    End Function

    ''' <summary>
    ''' Fills the combo with active care provider IDs in sorted order. It is cleared first, so a
    ''' failed query leaves it empty or only partly filled.
    ''' </summary>
    Private Sub LoadProvComb(CombCtrl As ComboBox)
        Dim cmd As OdbcCommand = Nothing
        Dim rsp As OdbcDataReader = Nothing
        Try
            CombCtrl.Items.Clear()
            gDBConnection.Open()
            cmd = New OdbcCommand("Select CareProviderID From CareProvider Where Active = 1 Order By CareProviderID", gDBConnection)
            rsp = cmd.ExecuteReader
            While rsp.Read
                CombCtrl.Items.Add(rsp.GetString(0))
            End While
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            DisposeObject(rsp)
            DisposeObject(cmd)
            CloseConn(gDBConnection, False)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the provider combo, but it lists active activity IDs.
    ''' </summary>
    Private Sub LoadActivityComb(CombCtrl As ComboBox)
        Dim cmd As OdbcCommand = Nothing
        Dim rsp As OdbcDataReader = Nothing
        Try
            CombCtrl.Items.Clear()
            gDBConnection.Open()
            cmd = New OdbcCommand("Select ActivityID From Activity Where Active = 1 Order By ActivityID", gDBConnection)
            rsp = cmd.ExecuteReader
            While rsp.Read
                CombCtrl.Items.Add(rsp.GetString(0))
            End While
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            DisposeObject(rsp)
            DisposeObject(cmd)
            CloseConn(gDBConnection, False)
        End Try
    End Sub

    Private Sub LoadGeneralContactCategoryComb(CombCtrl As ComboBox)
        ' Each entry here has a matching case in GetCodeTableTypeGC, which maps it to a code table
        ' system type.
        Dim arrType() As String = {"EMPLOYER", "GENERAL", "HOSPITAL", "INSURANCE", "PHYSICIAN", "PHARMACY", "REFERRAL SOURCE", "ATTORNEY", "FACILITY"}
        Try
            CombCtrl.Items.Clear()
            CombCtrl.Items.AddRange(arrType)
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Lists the active codes for the chosen contact category. A blank category leaves the combo
    ''' empty and runs no query.
    ''' </summary>
    Private Sub LoadGeneralContactTypeComb(CombCtrl As ComboBox, Category As String)
        Dim cmd As OdbcCommand = Nothing
        Dim rsp As OdbcDataReader = Nothing
        Dim cbSQL As String = ""
        Try
            CombCtrl.Items.Clear()
            If Not String.IsNullOrWhiteSpace(Category) Then
                gDBConnection.Open()
                ' The category is first mapped to a system type. An unmapped category gives an
                ' empty type, so the query returns no codes.
                cbSQL = "Select Code From CodeTable Where Active = 1 And SystemType = '" & GetCodeTableTypeGC(Category) & "' "
                cbSQL &= "Order By Code "

                cmd = New OdbcCommand(cbSQL, gDBConnection)
                rsp = cmd.ExecuteReader
                While rsp.Read
                    CombCtrl.Items.Add(rsp.GetString(0))
                End While
            End If
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            DisposeObject(rsp)
            DisposeObject(cmd)
            CloseConn(gDBConnection, False)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a contact category to its code table system type. An unknown category shows a message
    ''' and returns an empty string.
    ''' </summary>
    Public Function GetCodeTableTypeGC(Category As String) As String
        Dim ctType As String = ""
        Try
            Select Case Category
                Case "EMPLOYER"
                    ctType = "EmployerType"
                Case "GENERAL"
                    ctType = "GeneralContactType"
                Case "HOSPITAL"
                    ctType = "HospitalType"
                Case "INSURANCE"
                    ctType = "InsuranceType"
                Case "PHYSICIAN"
                    ctType = "SpecialtyType"
                Case "PHARMACY"
                    ctType = "PharmacyType"
                Case "REFERRAL SOURCE"
                    ctType = "ReferralType"
                Case "ATTORNEY"
                    ctType = "AttorneyType"
                Case "FACILITY"
                    ctType = "FacilityType"
                Case Else
                    MsgBox("New Category Found - " & Category, MsgBoxStyle.Information, gMsgTitle)
            End Select
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
        Return ctType
    End Function

    ''' <summary>
    ''' Returns whether Type is an active code under the category's system type. A null Type is
    ''' bound as an empty string. Any error shows a message and returns False.
    ''' </summary>
    Private Function IsValidGeneralContactType(Category As String, Type As String)
        Dim cmd As OdbcCommand = Nothing
        Dim rsp As OdbcDataReader = Nothing
        Dim cbSQL As String = ""
        Dim valid As Boolean = False
        Try
            gDBConnection.Open()
            cbSQL = "Select Code From CodeTable Where Active = 1 And SystemType = '" & GetCodeTableTypeGC(Category) & "' And Code = ? "
            cmd = New OdbcCommand(cbSQL, gDBConnection)
            cmd.Parameters.AddWithValue("@Code", If(Type, ""))
            rsp = cmd.ExecuteReader
            ' Whether a row exists is all that matters, so no rows are read.
            valid = rsp.HasRows
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            DisposeObject(rsp)
            DisposeObject(cmd)
            CloseConn(gDBConnection, False)
        End Try
        Return valid
    End Function

    ''' <summary>
    ''' Fills the combo with the active codes of the RespPartyType system type.
    ''' </summary>
    Private Sub LoadRPTypeComb(CombCtrl As ComboBox)
        Dim cmd As OdbcCommand = Nothing
        Dim rsp As OdbcDataReader = Nothing
        Dim cbSQL As String = ""

        Try
            CombCtrl.Items.Clear()
            gDBConnection.Open()
            cbSQL = "Select Code From CodeTable Where Active = 1 And SystemType = 'RespPartyType' "
            cbSQL &= "Order By Code "

            cmd = New OdbcCommand(cbSQL, gDBConnection)
            rsp = cmd.ExecuteReader
            While rsp.Read
                CombCtrl.Items.Add(rsp.GetString(0))
            End While
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            DisposeObject(rsp)
            DisposeObject(cmd)
            CloseConn(gDBConnection, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns whether Type is an active RespPartyType code. A null Type is treated as empty, and
    ''' an error returns False.
    ''' </summary>
    Private Function IsValidRPType(Type As String)
        Dim cmd As OdbcCommand = Nothing
        Dim rsp As OdbcDataReader = Nothing
        Dim cbSQL As String = ""
        Dim valid As Boolean = False
        Try
            gDBConnection.Open()
            cbSQL = "Select Code From CodeTable Where Active = 1 And SystemType = 'RespPartyType' And Code = ? "
            cmd = New OdbcCommand(cbSQL, gDBConnection)
            cmd.Parameters.AddWithValue("@Code", If(Type, ""))
            rsp = cmd.ExecuteReader
            valid = rsp.HasRows
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            DisposeObject(rsp)
            DisposeObject(cmd)
            CloseConn(gDBConnection, False)
        End Try
        Return valid
    End Function

    ''' <summary>
    ''' Values that are empty, numeric or not 9 characters long are returned unchanged. Other values
    ''' are rotated and each character is turned into a number.
    ''' </summary>
    Public Function DecryptSSN(SSN As String) As String
        Dim decSSN As String = ""
        Dim sslSSN As String = ""
        Try
            If SSN = "" Or IsNumeric(SSN) Or Len(SSN) <> 9 Then
                decSSN = SSN
                Exit Try
            End If

            ' Moves characters 6 to 9 to the front. For example, "ABCDEFGHI" becomes "FGHIABCDE".
            sslSSN = Mid$(SSN, 6) & Mid$(SSN, 1, 5)
            For x As Int16 = 1 To 9
                ' Each character code minus 64 is appended as decimal text. Tracing the example,
                ' F(70) gives 6 and A(65) gives 1, so the result is "678912345".
                decSSN &= Asc(Mid$(sslSSN, x, 1)) - 64
            Next
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
        Return decSSN
    End Function

    ''' <summary>
    ''' Returns the active Pricing rows that match every given criterion. An empty argument requires
    ''' the matching column to be NULL instead of acting as a wildcard.
    ''' </summary>
    Public Function RetrievePrice(Provider As String, activity As String, client As Long, DayofWeek As Integer, StartTime As String, EndTime As String,
                     PriceSchedule As String, Optional GUID As String = "") As DataTable

        Dim da As OdbcDataAdapter = New OdbcDataAdapter
        Dim dt As DataTable = New DataTable
        Dim selcmd As String = ""
        Try
            selcmd = "Select * From Pricing Where Active = 1 "
            If PriceSchedule <> "" Then
                selcmd &= " And PricingSchedule = ? "
            Else
                selcmd &= " And PricingSchedule Is Null "
            End If
            ' A client-specific price is looked up only when no schedule is given. Otherwise only
            ' rows with PeopleID 0 match.
            If client > 0 And PriceSchedule = "" Then
                selcmd &= " And PeopleID = " & client
            Else
                selcmd &= " And PeopleID = 0"
            End If
            If activity <> "" Then
                selcmd &= " And ActivityID = ? "
            Else
                selcmd &= " And ActivityID Is Null"
            End If
            If Provider <> "" Then
                selcmd &= " And ProviderID = ? "
            Else
                selcmd &= " And ProviderID Is Null"
            End If

            If IsDate(StartTime) Then
                ' Both placeholders are bound to the start value, so a row matches when its time
                ' range contains the start time.
                selcmd &= " And StartTime <= ? " & "And EndTime >= ? "
            Else
                selcmd &= " And StartTime Is Null"
            End If

            If DayofWeek > 0 Then
                ' Matches the day number anywhere in the text of DaysOfWeek. For example, 3
                ' matches "135".
                selcmd &= " And DaysOfWeek Like '%" & DayofWeek & "%' "
            Else
                selcmd &= " And DaysOfWeek Is Null"
            End If
            If GUID <> "" Then
                ' Leaves out the row with this GUID, so a price being edited is not counted as its
                ' own duplicate.
                selcmd &= " And GUID <> ? "
            End If

            da = InitalizeAdapter(gDBConnection, "Pricing", Nothing, False, False, False, "")
            da.SelectCommand.CommandText = selcmd
            ' Parameters are cleared and added in the same order as the placeholders, because ODBC
            ' binds them by position, not by name.
            da.SelectCommand.Parameters.Clear()
            If PriceSchedule <> "" Then da.SelectCommand.Parameters.AddWithValue("@PricingSchedule", PriceSchedule)
            If activity <> "" Then da.SelectCommand.Parameters.AddWithValue("@ActivityID", activity)
            If Provider <> "" Then da.SelectCommand.Parameters.AddWithValue("@ProviderID", Provider)
            If IsDate(StartTime) Then
                Dim startValue As Date = CDate(StartTime)
                ' A time-only string such as "10:30" parses with date 1 January 0001. It is moved
                ' to 30 December 1899 at 10:30 so it compares with times stored on that base date.
                If startValue.Date = Date.MinValue Then
                    startValue = New Date(1899, 12, 30).Add(startValue.TimeOfDay)
                End If
                da.SelectCommand.Parameters.AddWithValue("@StartTime", startValue)
                da.SelectCommand.Parameters.AddWithValue("@EndTime", startValue)
            End If
            If GUID <> "" Then da.SelectCommand.Parameters.AddWithValue("@GUID", ToGuidValue(GUID))
            da.Fill(dt)
        Catch ex As Exception
            ' Errors are rethrown instead of shown, so callers must handle failures.
            Throw
        Finally
            DisposeObject(da)
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Accepts a plain GUID string or one wrapped as {guid ...}. The five-character prefix and the
    ''' closing brace are removed before parsing, and text that is not a valid GUID makes the
    ''' constructor throw.
    ''' </summary>
    Private Shared Function ToGuidValue(value As String) As Guid
        Dim text As String = value.Trim()
        If text.StartsWith("{guid", StringComparison.OrdinalIgnoreCase) AndAlso text.EndsWith("}") Then
            text = text.Substring(5, text.Length - 6).Trim()
        End If
        Return New Guid(text)
    End Function

End Class
