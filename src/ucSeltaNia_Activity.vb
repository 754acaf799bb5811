' Shows activity import records in the lvActivity list view and reads activity rows from a
' delimited file into an import-file record with its detail rows. The browse button picks the file
' and remembers its folder. The import button checks that the file exists, then calls ImportFile
' and LoadlvActivity. ImportFile registers the file, skips header lines for the chosen format and
' parses each row. It filters rows against the last-record box, maps fields by list-view column
' position through GetActivityImportField, normalises each row with PreProcessActivityImport and
' saves it. The format combo's handler sets mFieldsNeeded, which ImportFile relies on, so a format
' must be chosen before importing.
Imports SeltaNia.MyUtils
Imports SeltaNia.MyUtils.LVCtrl
Imports SeltaNia.MyUtils.DotNetUtils
Imports SeltaNia.MyUtils.ErrorHandler
Imports SeltaNia.MyUtils.IO
Imports SeltaNia.MyUtils.ParseFunctions
Imports System.IO
Imports SeltaNia.MyUtils.GetTableUtils
Imports System.ComponentModel

Partial Public Class ucSeltaNia
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"

#End Region

#Region "Activity LV Setup"

    ''' <summary>
    ''' Adds or refreshes the list-view row for one activity record, keyed by its UniqueID. An
    ''' existing row is always updated in place. A new row is added straight to lvActivity when
    ''' ItemArray is Nothing; otherwise it is written into the array's last slot for the caller to
    ''' add in bulk.
    ''' </summary>
    Public Sub AddTolvMain(ByVal ActivityCls As classDEImportActivity, ByVal SelectItem As Boolean, ByRef ItemArray() As ListViewItem)
        Dim lvItem As ListViewItem = Nothing
        Dim AddMode As Boolean = False
        Dim SortCol As String = lvActivity.Columns.Item(0).Name

        Try
            ' Looking up by key returns Nothing when no row has that name, and that alone decides
            ' between add mode and update mode.
            lvItem = lvActivity.Items(ActivityCls.UniqueID)
            If lvItem Is Nothing Then
                AddMode = True
                lvItem = New ListViewItem
                ' The new item is given its sub items for lvActivity before any named value is
                ' written below.
                AddSubItems(lvItem, lvActivity)
                lvItem.Name = ActivityCls.UniqueID
                lvItem.ImageIndex = 0
            End If
            With ActivityCls
                SetlvSubItem(lvItem, "ClientID", .ClientID, SortCol)
                SetlvSubItem(lvItem, "ClientFirst", .ClientFirst, SortCol)
                SetlvSubItem(lvItem, "ClientMiddle", .ClientMiddle, SortCol)
                SetlvSubItem(lvItem, "ClientLast", .ClientLast, SortCol)
                SetlvSubItem(lvItem, "ProviderID", .ProviderID, SortCol)
                ' BizLog activity dates go through the DateTimeSValue format, while every other
                ' format shows a date-only value.
                If combImportActivityFormat.Text = "BizLog" Then
                    SetlvSubItem(lvItem, "ActivityDate", .ActivityDate, SortCol, ListViewItemFormatType.DateTimeSValue)
                Else
                    SetlvSubItem(lvItem, "ActivityDate", .ActivityDate, SortCol, ListViewItemFormatType.DateValue)
                End If
                SetlvSubItem(lvItem, "StartTime", .StartTime, SortCol, ListViewItemFormatType.DateTimeValue)
                SetlvSubItem(lvItem, "EndTime", .EndTime, SortCol, ListViewItemFormatType.DateTimeValue)
                SetlvSubItem(lvItem, "ActivityID", .ActivityID, SortCol)
                SetlvSubItem(lvItem, "ActivityAmount", .ActivityAmount, SortCol)
                SetlvSubItem(lvItem, "ExternalNote", .ExternalNote, SortCol)
                SetlvSubItem(lvItem, "InternalNote", .InternalNote, SortCol)
                SetlvSubItem(lvItem, "ImportUID", .ImportUID, SortCol)

                ' Inactive records get Strikeout added to their current style. An active record
                ' has its font reset to the list's base font only when cbIncludeRemoved is
                ' checked, which clears any earlier strikeout.
                If Not .Active Then
                    lvItem.Font = New Font(lvItem.Font, lvItem.Font.Style Or Drawing.FontStyle.Strikeout)
                ElseIf cbIncludeRemoved.Checked Then
                    lvItem.Font = New System.Drawing.Font(lvActivity.Font, lvActivity.Font.Style)
                End If

                ' Error text is matched by substring, so " Unable To Match Client" colours
                ' ClientID red. UseItemStyleForSubItems must be False for those per-cell colours
                ' to show.
                If .ImportErrors <> "" Then
                    lvItem.ImageIndex = 1
                    lvItem.UseItemStyleForSubItems = False
                    If .ImportErrors.Contains("ActivityID") Then SetlvSubItemFormat(lvItem, "ActivityID", lvActivity, Drawing.Color.Red, True)
                    If .ImportErrors.Contains("ProviderID") Then SetlvSubItemFormat(lvItem, "ProviderID", lvActivity, Drawing.Color.Red, True)
                    If .ImportErrors.Contains("Client") Then SetlvSubItemFormat(lvItem, "ClientID", lvActivity, Drawing.Color.Red, True)
                Else
                    ' Image index 1 marks a row that was shown with errors earlier, so only such
                    ' rows have their three error cells reset once the errors are gone.
                    If lvItem.ImageIndex = 1 Then
                        lvItem.ImageIndex = 0
                        SetlvSubItemFormat(lvItem, "ActivityID", lvActivity, Nothing, False, True)
                        SetlvSubItemFormat(lvItem, "ProviderID", lvActivity, Nothing, False, True)
                        SetlvSubItemFormat(lvItem, "ClientID", lvActivity, Nothing, False, True)
                    End If
                End If
            End With

            If AddMode Then
                If ItemArray Is Nothing Then
                    lvActivity.Items.Add(lvItem)
                    ' The tooltip count and the alternate row colouring are refreshed after each
                    ' single add, and only on this path.
                    Me.ToolTip1.SetToolTip(lvActivity, "Items = " & lvActivity.Items.Count)
                    If gUser.ListView(False).AlternateRowHighlight Then SetAlternateRowColor(lvActivity, Drawing.Color.AliceBlue)
                Else
                    ' The new item goes into the upper-bound slot, so the caller must grow the
                    ' array by one before each call or the previous item is overwritten.
                    ItemArray(ItemArray.GetUpperBound(0)) = lvItem
                End If
            End If

            If SelectItem Then lvItem.Selected = True

        Catch ex As Exception
            Throw
        Finally
            lvItem = Nothing
        End Try

    End Sub

#End Region

#Region "Activity Import"

    Private Sub butImportActivityBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butImportActivityBrowse.Click
        Dim Result As MsgBoxResult
        Dim SelectedFile As String = ""

        ' Result is fixed to Yes, so the browse branch always runs.
        Result = MsgBoxResult.Yes
        Try
            If Result = MsgBoxResult.Yes Then
                SelectedFile = gUser.Customization(False).ImportFolder
                ' The dialog starts in the folder stored in the user's customization. A non-blank
                ' choice fills the path box and makes the file's parent folder the new default.
                SelectedFile = SelectFile("Select File To Import", SelectedFile, "", "Comma Separated Files (*.csv)|*.csv|Text Files (*.txt)|*.txt")
                If Not SelectedFile.Trim = "" Then
                    tbImportFileActivity.Text = SelectedFile
                    gUser.Customization(False).ImportFolder = My.Computer.FileSystem.GetParentPath(SelectedFile)
                End If
            End If
        Catch ex As Exception
            DisplayError(ex, True)
        End Try

    End Sub

    Private Sub butImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butImportActivity.Click
        Try
            ' A missing file stops the import before any database record is created.
            If Not File.Exists(tbImportFileActivity.Text) Then
                MsgBox("Unable To Located Selected Import File", MsgBoxStyle.Critical, gMsgTitle)
                Exit Sub
            End If
            ImportFile()
            LoadlvActivity()
        Catch ex As Exception
            DisplayError(ex, True)
        End Try

    End Sub

    Private Sub butHelpImportFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butImportActivityHelp.Click

        ' The help shown depends on the currently selected import format.
        DisplayHelp(sender, combImportActivityFormat.Text)

    End Sub

    ''' <summary>
    ''' Imports the file named in tbImportFileActivity using the selected format, creating one
    ''' import-file record and one detail record per accepted row.
    ''' </summary>
    Private Sub ImportFile()
        Dim dFile As classDEImportFile = Nothing
        Dim Filename As String = ""
        Dim FileCreatedDate As String = ""
        Dim MessageResult As MsgBoxResult
        Dim ImportReader As StreamReader = Nothing
        Dim LastLine As String = ""
        Dim fields() As String = Nothing
        Dim ImportCount As Int64 = 0
        Dim SkipLine As Boolean = False
        Dim LastRecord As String = ""

        MessageResult = MsgBoxResult.Yes
        Try
            Filename = My.Computer.FileSystem.GetFileInfo(tbImportFileActivity.Text).Name
            FileCreatedDate = My.Computer.FileSystem.GetFileInfo(tbImportFileActivity.Text).CreationTime
            dFile = New classDEImportFile(gDBConnection)
            ' The file key is "name|format" plus its creation time, so the same file imported
            ' under a different format counts as a separate import, for example "jan.csv|BizLog".
            dFile.Load(classDEImportFile.ImportFileType.Activity, Filename & "|" & combImportActivityFormat.Text, FileCreatedDate)
            If dFile.mValidRecord Then
                MessageResult = MsgBox("File Already Imported - Re-Import?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, gMsgTitle)
                ' MessageResult starts as Yes, so a new file goes ahead without a prompt.
                ' Answering No for a known file keeps the old record and skips the whole import.
                ' Answering Yes deletes the old record before a new one is added.
                If MessageResult = MsgBoxResult.Yes Then dFile.Delete(True)
            End If
            If MessageResult = MsgBoxResult.Yes Then
                ' The file record is saved before any rows are read, because each detail row
                ' stores dFile.UniqueID.
                dFile.Add(True)
                With dFile
                    .Format = combImportActivityFormat.Text
                    .FileName = Filename & "|" & combImportActivityFormat.Text
                    .FileType = classDEImportFile.ImportFileType.Activity
                    .FileCreatedDate = FileCreatedDate
                    .Save()
                End With
                ImportReader = New StreamReader(tbImportFileActivity.Text)

                ' Header handling: the mileage format skips everything up to the "mileage log
                ' included" marker plus one more line, the generic CSV format skips nothing, and
                ' every other format skips one header line.
                If combImportActivityFormat.Text = "CashBook Mileage (SoftMimo)" Then
                    Do While Not ImportReader.EndOfStream
                        LastLine = ImportReader.ReadLine
                        If LastLine.ToLower.Contains("mileage log included") Then
                            ImportReader.ReadLine()
                            Exit Do
                        End If
                    Loop
                ElseIf combImportActivityFormat.Text = "CSV (Generic)" Then
                    ' Do Nothing
                Else
                    ImportReader.ReadLine()
                End If
                Do While Not ImportReader.EndOfStream
                    SkipLine = False
                    LastLine = ImportReader.ReadLine
                    fields = ParseLine(LastLine, ",")

                    ' Reading stops at a totals row, at the mileage marker, or at a row whose
                    ' first three fields are empty or missing (a blank line), so trailing summary
                    ' content is never imported.
                    If fields(0).ToLower.Contains("total") Then Exit Do
                    If LastLine.ToLower.Contains("mileage log included") Then Exit Do
                    ' Take(3) also copes with rows of fewer than three fields, so a blank line
                    ' ends the import instead of failing.
                    If String.Concat(fields.Take(3)) = "" Then Exit Do

                    If combImportActivityFormat.Text = "TimeTracker (SoftMimo)" Then
                        ' TimeTracker rows whose first field is not numeric are skipped, and
                        ' reading continues with the next line.
                        If Not IsNumeric(fields(0)) Then SkipLine = True
                    End If

                    If Not SkipLine Then
                        ' A record can span several physical lines when a quoted field holds a
                        ' line break, so following lines are appended until the parse yields at
                        ' least mFieldsNeeded fields or the file ends. mFieldsNeeded is set only by
                        ' the format combo's handler, so a format must be selected before importing.
                        Do Until fields.Length >= mFieldsNeeded OrElse ImportReader.EndOfStream
                            ' ReadLine drops the line break, so the continued line is joined
                            ' directly onto the text before it.
                            LastLine = LastLine & ImportReader.ReadLine
                            fields = ParseLine(LastLine, ",")
                        Loop
                        ' The last-record filter skips rows whose first field is at or below the
                        ' value in tbImportActivityLastRecord, and only when that box is enabled.
                        ' LastRecord keeps the highest value seen among accepted rows. Example:
                        ' box 105 and rows 104, 105, 106, 107 import only 106 and 107, and the box
                        ' becomes 107.
                        Select Case combImportActivityFormat.Text
                            Case "BizLog"
                                If tbImportActivityLastRecord.Enabled AndAlso IsDate(tbImportActivityLastRecord.Text) AndAlso Convert.ToDateTime(tbImportActivityLastRecord.Text) >= CDate(fields(0)) Then
                                    SkipLine = True
                                Else
                                    If Not IsDate(LastRecord) OrElse Convert.ToDateTime(LastRecord) < CDate(fields(0)) Then LastRecord = fields(0)
                                End If
                            Case "CashBook (SoftMimo)", "TimeTracker (SoftMimo)", "CashBook Mileage (SoftMimo)"
                                ' For the SoftMimo formats the first field is compared as a whole
                                ' number; BizLog compares it as a date.
                                If tbImportActivityLastRecord.Enabled AndAlso IsNumeric(tbImportActivityLastRecord.Text) AndAlso Convert.ToInt64(tbImportActivityLastRecord.Text) >= fields(0) Then
                                    SkipLine = True
                                Else
                                    If Not IsNumeric(LastRecord) OrElse Convert.ToInt64(LastRecord) < fields(0) Then LastRecord = fields(0)
                                    SkipLine = False
                                End If
                            Case "CSV (Generic)"
                                ' Do Nothing
                            Case "Chromata"
                                ' Do Nothing  -- No Skip As Chromata Export Has No Date
                            Case Else
                                ' An unknown format shows this message for every row, and the row
                                ' is still imported because SkipLine stays False.
                                MsgBox("New Last Record Formula Needed", MsgBoxStyle.OkOnly)
                        End Select
                    End If

                    If Not SkipLine Then
                        ' A new detail record is added, its fields are filled from the row by
                        ' column position, and it is then normalised before being saved.
                        dFile.ActivityDetail.Add(True)
                        With dFile.ActivityDetail
                            .DEImportFileUID = dFile.UniqueID
                            .ClientID = GetActivityImportField("ClientID", fields)
                            .ClientFirst = GetActivityImportField("ClientFirst", fields)
                            .ClientMiddle = GetActivityImportField("ClientMiddle", fields)
                            .ClientLast = GetActivityImportField("ClientLast", fields)
                            .ProviderID = GetActivityImportField("ProviderID", fields)
                            .ActivityDate = GetActivityImportField("ActivityDate", fields)
                            .StartTime = GetActivityImportField("StartTime", fields)
                            .EndTime = GetActivityImportField("EndTime", fields)
                            .ActivityID = GetActivityImportField("ActivityID", fields)
                            .ActivityAmount = GetActivityImportField("ActivityAmount", fields)
                            .ExternalNote = GetActivityImportField("ExternalNote", fields)
                            .InternalNote = GetActivityImportField("InternalNote", fields)
                            ' FromUpdate is False here, so the format-specific amount conversion
                            ' is applied to the raw file value.
                            PreProcessActivityImport(dFile.ActivityDetail, False)
                            ' ImportUID keeps the row's raw first field, set after preprocessing.
                            .ImportUID = fields(0)
                            .Save()
                        End With
                        ImportCount += 1
                    End If
                Loop

                ' The file record is reloaded by its UniqueID before the count is stored.
                ' ImportCount counts saved rows only, not skipped ones.
                dFile.LoadByUID(dFile.UniqueID, False)
                dFile.RecordsImported = ImportCount
                dFile.Save()

                ' LastRecord stays empty when no row passed the filter or the format has no
                ' filter, and then the box is left as it was. Setting the box fires its
                ' TextChanged handler, which saves the value to the user settings.
                If LastRecord <> "" Then tbImportActivityLastRecord.Text = LastRecord
            End If

        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            ' The reader is disposed even when the import fails partway.
            DisposeObject(ImportReader)
        End Try

    End Sub

    ''' <summary>
    ''' Uses the position of the named column in lvActivity as the field index, so the list view's
    ''' column order defines the file layout. Example: if ProviderID is column 4, field 4 is
    ''' returned. A missing column or a short row gives "".
    ''' </summary>
    Private Function GetActivityImportField(ByRef WhichField As String, ByVal Fields() As String) As String
        Dim Result As String = ""
        Dim lvColNum As Integer = 0

        Try

            If lvActivity.Columns.ContainsKey(WhichField) Then
                lvColNum = lvActivity.Columns(WhichField).Index
                If Fields.Length > lvColNum Then Result = Fields(lvColNum)
            End If

        Catch ex As Exception
            DisplayError(ex, True)
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Clears and rebuilds ImportErrors, converts ActivityAmount according to the format, fills in
    ''' the default provider and activity, and resolves the client to a single person record.
    ''' </summary>
    Private Sub PreProcessActivityImport(ByVal DEActivity As classDEImportActivity, Optional ByVal FromUpdate As Boolean = False)
        Dim People As classPeople = Nothing
        Dim Pieces() As String
        Dim ClientID As Int64 = 0
        Dim Parts() As String

        Try
            People = New classPeople(gDBConnection)
            DEActivity.ImportErrors = ""

            ' A blank amount becomes 0, so the Contains and sign checks below always have a value
            ' to work on.
            If String.IsNullOrWhiteSpace(DEActivity.ActivityAmount) Then DEActivity.ActivityAmount = 0
            If combImportActivityFormat.Text = "BizLog" AndAlso Not FromUpdate Then
                If DEActivity.ActivityAmount.Contains(":") Then
                    Pieces = DEActivity.ActivityAmount.Split(":"c)
                    ' A BizLog value with three parts keeps only the first part times 60, so
                    ' "2:30:00" gives 120. Any other colon value keeps the first part and adds 1
                    ' when the second part is above zero, so "1:15" gives 2. A value without a
                    ' colon becomes 1.
                    If Pieces.Length = 3 Then
                        DEActivity.ActivityAmount = Convert.ToInt32(Pieces(0)) * 60
                    Else
                        If Not String.IsNullOrWhiteSpace(Pieces(0)) Then
                            DEActivity.ActivityAmount = Pieces(0)
                        Else
                            DEActivity.ActivityAmount = 0
                        End If
                        If Not String.IsNullOrWhiteSpace(Pieces(1)) AndAlso Convert.ToInt32(Pieces(1)) > 0 Then
                            DEActivity.ActivityAmount += 1
                        End If
                    End If
                Else
                    DEActivity.ActivityAmount = 1
                End If
            ElseIf combImportActivityFormat.Text = "Chromata" Then
                If Not FromUpdate Then
                    ' Chromata amounts are multiplied by 60 and rounded after adding 0.5. For
                    ' example, 1.25 gives 75.5, which Math.Round's default midpoint rule turns
                    ' into 76.
                    DEActivity.ActivityAmount = Math.Round((DEActivity.ActivityAmount * 60) + 0.5, 0)
                End If
            Else
                ' Other formats read "h:m" as h times 60 plus m, so "1:30" gives 90. A value
                ' without a colon is kept as it is.
                If DEActivity.ActivityAmount.Contains(":") Then
                    Pieces = DEActivity.ActivityAmount.Split(":"c)
                    If Not String.IsNullOrWhiteSpace(Pieces(0)) Then
                        DEActivity.ActivityAmount = Convert.ToInt32(Pieces(0)) * 60
                    Else
                        DEActivity.ActivityAmount = 0
                    End If
                    If Not String.IsNullOrWhiteSpace(Pieces(1)) Then DEActivity.ActivityAmount += Convert.ToInt32(Pieces(1))
                End If
            End If
            ' Negative amounts are stored as their absolute value.
            If DEActivity.ActivityAmount < 0 Then DEActivity.ActivityAmount = -DEActivity.ActivityAmount

            ' A blank provider takes the default when one is set. Otherwise the provider must
            ' appear in the default-provider combo's list, or an error is recorded.
            If DEActivity.ProviderID = "" AndAlso combImportActivityDefaultProvider.Text <> "" Then
                DEActivity.ProviderID = combImportActivityDefaultProvider.Text
            ElseIf Not combImportActivityDefaultProvider.Items.Contains(DEActivity.ProviderID) Then
                DEActivity.ImportErrors &= " Invalid ProviderID" & vbNewLine
            End If

            ' A blank activity takes the default when one is set. Otherwise the value is checked
            ' against the combo's list as given and also in upper case before it is marked
            ' invalid.
            If DEActivity.ActivityID = "" AndAlso combImportActivityDefaultActivity.Text <> "" Then
                DEActivity.ActivityID = combImportActivityDefaultActivity.Text
            ElseIf Not combImportActivityDefaultActivity.Items.Contains(DEActivity.ActivityID) AndAlso Not combImportActivityDefaultActivity.Items.Contains(DEActivity.ActivityID.ToUpper) AndAlso Not combImportActivityDefaultActivity.Items.Contains(String.Format(CStr(3), DEActivity.ActivityID)) Then
                DEActivity.ImportErrors &= " Invalid ActivityID" & vbNewLine
            End If

            ' A ClientID that parses as a number is looked up by ID. With no first name,
            ' ClientLast is treated as a full name: "Last, First" or "Last, First, Middle" when it
            ' contains ", ", otherwise "First Last" or "First Middle Last" split on spaces. Any
            ' other part count triggers no lookup.
            If DEActivity.ClientID <> "" Then
                If Int64.TryParse(DEActivity.ClientID, ClientID) Then People.LoadByID(ClientID)
            ElseIf DEActivity.ClientFirst = "" Then
                If DEActivity.ClientLast.Contains(", ") Then
                    Parts = DEActivity.ClientLast.Replace(", ", ",").Split(","c)
                    If Parts.Length = 3 Then
                        People.LoadByName(Parts(1), Parts(2), Parts(0))
                    ElseIf Parts.Length = 2 Then
                        People.LoadByName(Parts(1), "", Parts(0))
                    End If
                Else
                    Parts = DEActivity.ClientLast.Split(" "c)
                    If Parts.Length = 3 Then
                        People.LoadByName(Parts(0), Parts(1), Parts(2))
                    ElseIf Parts.Length = 2 Then
                        People.LoadByName(Parts(0), "", Parts(1))
                    End If
                End If
            Else
                People.LoadByName(DEActivity.ClientFirst, DEActivity.ClientMiddle, DEActivity.ClientLast)
            End If

            ' Exactly one matching person is required. Zero or several matches record an error,
            ' and a single match overwrites ClientID with that person's ID.
            If People.Count <> 1 Then
                DEActivity.ImportErrors &= " Unable To Match Client" & vbNewLine
            Else
                DEActivity.ClientID = People.ID
            End If

        Catch ex As Exception
            DisplayError(ex, True)
        End Try

    End Sub

#End Region

    Private Sub combImportActivityFormat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles combImportActivityFormat.SelectedIndexChanged

        Try
            If Not mIgnoreEvents Then

                ' Before switching, the list view's settings are saved under the previously stored
                ' format, and only when mUpdateLVActivity is set. The Finally block clears that
                ' flag on every call.
                If mUpdateLVActivity AndAlso gUser.SeltaNia(False).ActivityImportFormat <> "" Then
                    classListViewCtrlSetup.UpdateUsersSettings(gDBConnection, lvActivity, MyListViewControl.ImportActivity, cmsLVActivity, gUser.SeltaNia(False).ActivityImportFormat)
                    mUpdateLVActivity = False
                End If

                gUser.SeltaNia(False).ActivityImportFormat = combImportActivityFormat.Text

                ' The list view is rebuilt and reloaded for the new format only when events are
                ' not being ignored.
                SetuplvActivity()
                LoadlvActivity()

            End If

            ' mFieldsNeeded is set even while events are ignored. ImportFile keeps joining lines
            ' until a row has at least this many fields.
            Select Case combImportActivityFormat.Text
                Case "BizLog", "CashBook (SoftMimo)"
                    mFieldsNeeded = 11
                Case "CashBook Mileage (SoftMimo)"
                    mFieldsNeeded = 17
                Case "TimeTracker (SoftMimo)"
                    mFieldsNeeded = 12
                Case "CSV (Generic)"
                    mFieldsNeeded = 11
                Case "Chromata"
                    ' Chromata has no usable last-record key, so the last-record checkbox is
                    ' forced on and locked, and the box is disabled so ImportFile skips its
                    ' filter.
                    mFieldsNeeded = 7
                    cbDisableLastRecord.Checked = True
                    cbDisableLastRecord.Enabled = False
                    tbImportActivityLastRecord.Enabled = False
                Case Else
                    MsgBox("New Last Record Formula Needed", MsgBoxStyle.OkOnly)
            End Select
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            mUpdateLVActivity = False
        End Try

    End Sub

    Private Sub combImportActivityDefaultActivity_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles combImportActivityDefaultActivity.SelectedIndexChanged

        Try
            If Not mIgnoreEvents Then
                ' The chosen default activity is saved to the user settings only when events are
                ' not being ignored.
                gUser.SeltaNia(False).ActivityImportActivity = combImportActivityDefaultActivity.Text
            End If

        Catch ex As Exception
            DisplayError(ex, True)
        End Try

    End Sub

    Private Sub combImportActivityDefaultProvider_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles combImportActivityDefaultProvider.SelectedIndexChanged, tbImportActivityLastRecord.TextChanged
        Try
            ' Provider, last record and the disable flag are stored as one pipe-joined string, for
            ' example "provider|105|True". The same handler serves both the provider combo and the
            ' last-record box, so changing either one saves all three.
            If Not mIgnoreEvents Then gUser.SeltaNia(False).ActivityImportProvider = combImportActivityDefaultProvider.Text & "|" & tbImportActivityLastRecord.Text & "|" & cbDisableLastRecord.Checked
        Catch ex As Exception
            DisplayError(ex, True)
        End Try

    End Sub

    Private Sub tbPatientFilter_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbImportActivityClient.Validating
        Dim ClientID As Int64 = 0
        Dim ClientRecord As classPeople = Nothing

        Try
            ' Val reads only a leading number, so non-numeric text gives ID 0, which never passes
            ' the check below.
            ClientID = Val(CType(sender, TextBox).Text.Trim)
            ClientRecord = New classPeople(gDBConnection)
            ClientRecord.LoadByID(ClientID)
            ' On a match the box is rewritten with the record's ID and the label shows the first
            ' and last name. Otherwise the box, its Tag and the label are all cleared.
            If ClientRecord.ID > 0 Then
                CType(sender, TextBox).Text = ClientRecord.ID
                labImportActivityClient.Text = ClientRecord.FirstName & " " & ClientRecord.LastName
            Else
                CType(sender, TextBox).Text = ""
                CType(sender, TextBox).Tag = ""
                labImportActivityClient.Text = ""
            End If

        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            DisposeObject(ClientRecord)
        End Try

    End Sub

End Class
