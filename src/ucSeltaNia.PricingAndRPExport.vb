' Works out what an imported activity costs, writes the result into an activity row, and exports
' responsible parties to a CSV file, all as part of one user control. DeterminePricing tries price
' lookups from the most specific to the most general and hands the first match to SetActivityFee
' and CheckPricing_Click, which turn it into a fee. The tab handlers store user choices in the
' shared gUser.SeltaNia(False) settings before they act. Database work goes through the shared
' gDBConnection.
Imports System.IO
Imports System.Data.Odbc

Partial Public Class ucSeltaNia
    Inherits UserControl

    ''' <summary>
    ''' Returns the first row of the first lookup that finds anything, trying client-level rows
    ''' before rows with client 0. With a client pricing schedule it walks client+activity+provider,
    ''' client+activity, schedule rows for the activity, client+provider and then client alone. Only
    ''' then does it move to the common fallbacks below. If every lookup comes back empty,
    ''' dt.Rows(0) throws at the Return.
    ''' </summary>
    Public Function DeterminePricing(ByVal Client_ID As Long, ByVal ActivityID As String, ByVal ProviderID As String, ByVal StartTime As String, ByVal EndTime As String, ByVal DayofWeek As Integer) As DataRow
        Dim dt As DataTable = New DataTable
        Dim dtTMP As DataTable = New DataTable
        Dim CID As Long
        Dim pricingSchedule As String

        Try
            Dim clientPP As Boolean = False
            ' An empty string here means no schedule, and that sends control to the Else branch,
            ' which does a single lookup instead of the client-level chain.
            pricingSchedule = GetClientPricingSchedule(Client_ID)
            If pricingSchedule <> "" Then
                CID = Client_ID
                dt = DeterminePricingByIDs(CID, ActivityID, ProviderID, StartTime, EndTime, DayofWeek, "")
                If dt.Rows.Count = 0 Then
                    dt = DeterminePricingByIDs(CID, ActivityID, "", StartTime, EndTime, DayofWeek, "")
                End If
                If dt.Rows.Count = 0 Then
                    ' Client 0 with the schedule name asks for the schedule's general row for this
                    ' activity. Only a flat or per-item row is taken over. Any other price type
                    ' leaves dt empty, so the lookups that follow keep going.
                    dtTMP = DeterminePricingByIDs(0, ActivityID, "", StartTime, EndTime, DayofWeek, pricingSchedule)
                    If dtTMP.Rows.Count > 0 Then
                        If dtTMP.Rows(0).Item("PriceType") = gePriceType.gprtFlat Or dtTMP.Rows(0).Item("PriceType") = gePriceType.gprtPerItem Then
                            ' dt still holds the empty table from the last lookup, so NewRow gets
                            ' that schema. The column-by-index copy relies on both lookups
                            ' returning the same column order.
                            Dim drNew As DataRow = dt.NewRow
                            For I As Integer = 0 To dtTMP.Columns.Count - 1
                                drNew(I) = dtTMP.Rows(0).Item(I)
                            Next
                            dt.Rows.Add(drNew)
                            ' clientPP marks that dt holds a borrowed general flat or per-item
                            ' row. This lets the provider-specific check further down take its
                            ' place.
                            clientPP = True
                        End If
                    ElseIf pricingSchedule <> "" Then
                        ' Inside this branch pricingSchedule is known to be non-empty, so this
                        ' always runs when the schedule lookup found nothing. It retries the
                        ' activity with client 0 and no schedule.
                        dtTMP = DeterminePricingByIDs(0, ActivityID, "", StartTime, EndTime, DayofWeek, "")
                        If dtTMP.Rows.Count > 0 Then
                            If dtTMP.Rows(0).Item("PriceType") = gePriceType.gprtFlat Or dtTMP.Rows(0).Item("PriceType") = gePriceType.gprtPerItem Then
                                Dim drNew As DataRow = dt.NewRow
                                For I As Integer = 0 To dtTMP.Columns.Count - 1
                                    drNew(I) = dtTMP.Rows(0).Item(I)
                                Next
                                dt.Rows.Add(drNew)
                                clientPP = True
                            End If
                        End If
                    End If
                End If
                If dt.Rows.Count = 0 Then
                    dt = DeterminePricingByIDs(CID, "", ProviderID, StartTime, EndTime, DayofWeek, "")
                End If
                If dt.Rows.Count = 0 Then
                    dt = DeterminePricingByIDs(CID, "", "", StartTime, EndTime, DayofWeek, "")
                End If
                ' Setting CID to 0 makes the common fallbacks below search general rows only,
                ' because the client-level ones have already failed.
                If dt.Rows.Count = 0 Then
                    CID = 0
                End If
            Else ' no pricing schedule being used for the client. skip the checks for different levels in the schedule
                CID = Client_ID
                ' This lookup passes -1 for every ID. CID keeps the real client so that the
                ' fallbacks below still try client-level rows.
                dt = DeterminePricingByIDs(-1, "-1", "-1", StartTime, EndTime, DayofWeek)
            End If
            If dt.Rows.Count = 0 Then
                ' The common cascade passes pricingSchedule, which is empty when the client has
                ' none. It repeats the client and activity search order used above.
                dt = DeterminePricingByIDs(CID, ActivityID, ProviderID, StartTime, EndTime, DayofWeek, pricingSchedule)
            End If
            If dt.Rows.Count = 0 Then
                dt = DeterminePricingByIDs(CID, ActivityID, "", StartTime, EndTime, DayofWeek, pricingSchedule)
            End If
            If dt.Rows.Count = 0 Then
                dtTMP = DeterminePricingByIDs(0, ActivityID, "", StartTime, EndTime, DayofWeek, pricingSchedule)
                If dtTMP.Rows.Count > 0 Then
                    If dtTMP.Rows(0).Item("PriceType") = gePriceType.gprtFlat Or dtTMP.Rows(0).Item("PriceType") = gePriceType.gprtPerItem Then
                        Dim drNew As DataRow = dt.NewRow
                        For I As Integer = 0 To dtTMP.Columns.Count - 1
                            drNew(I) = dtTMP.Rows(0).Item(I)
                        Next
                        dt.Rows.Add(drNew)
                        clientPP = True
                    End If
                ElseIf pricingSchedule <> "" Then
                    dtTMP = DeterminePricingByIDs(0, ActivityID, "", StartTime, EndTime, DayofWeek, "")
                    If dtTMP.Rows.Count > 0 Then
                        If dtTMP.Rows(0).Item("PriceType") = gePriceType.gprtFlat Or dtTMP.Rows(0).Item("PriceType") = gePriceType.gprtPerItem Then
                            Dim drNew As DataRow = dt.NewRow
                            For I As Integer = 0 To dtTMP.Columns.Count - 1
                                drNew(I) = dtTMP.Rows(0).Item(I)
                            Next
                            dt.Rows.Add(drNew)
                            clientPP = True
                        End If
                    End If
                End If
            End If
            If dt.Rows.Count = 0 Then
                dt = DeterminePricingByIDs(CID, "", ProviderID, StartTime, EndTime, DayofWeek, pricingSchedule)
            End If
            ' This runs when nothing was found, and also when the row held is a borrowed general
            ' flat or per-item row. It looks for a general row that matches both the activity and
            ' the provider. Clearing clientPP afterwards records that the borrowed row is no
            ' longer the one returned.
            If dt.Rows.Count = 0 Or clientPP = True Then
                dtTMP = DeterminePricingByIDs(0, ActivityID, ProviderID, StartTime, EndTime, DayofWeek, pricingSchedule)
                If dtTMP.Rows.Count > 0 Then
                    Dim drNew As DataRow = dt.NewRow
                    For I As Integer = 0 To dtTMP.Columns.Count - 1
                        drNew(I) = dtTMP.Rows(0).Item(I)
                    Next
                    ' Put first, so it is returned ahead of the general flat or per-item row.
                    dt.Rows.InsertAt(drNew, 0)
                    clientPP = False
                End If
            End If
            ' These are the last fallbacks, from broadest client match to fully general. For
            ' example, with no client rows at all the chain ends at client 0 with blank activity
            ' and provider, which is the schedule-wide default.
            If dt.Rows.Count = 0 Then
                dt = DeterminePricingByIDs(CID, "", "", StartTime, EndTime, DayofWeek, pricingSchedule)
            End If
            If dt.Rows.Count = 0 Then
                dt = DeterminePricingByIDs(0, ActivityID, "", StartTime, EndTime, DayofWeek, pricingSchedule)
            End If
            If dt.Rows.Count = 0 Then
                dt = DeterminePricingByIDs(0, "", ProviderID, StartTime, EndTime, DayofWeek, pricingSchedule)
            End If
            If dt.Rows.Count = 0 Then
                dt = DeterminePricingByIDs(0, "", "", StartTime, EndTime, DayofWeek, pricingSchedule)
            End If

        Catch ex As Exception
            Throw
        End Try
        Return dt.Rows(0)
    End Function

    ''' <summary>
    ''' Returns the first non-empty result while dropping limits one step at a time. The order is
    ''' the given weekday with the time window, then day 0 with the window, then the weekday with
    ''' blank times, then day 0 with blank times. Weekday() supplies 1 to 7, so 0 is outside the
    ''' normal range.
    ''' </summary>
    Private Function DeterminePricingByIDs(ByVal ClientID As Long, ByVal ActivityID As String, ByVal ProviderID As String, ByVal StartTime As String, ByVal EndTime As String, ByVal DayofWeek As Integer, Optional ByVal PriceSchedule As String = "") As DataTable
        Dim dt As DataTable = Nothing

        Try
            ' The time-window attempts run only when StartTime parses as a date. Otherwise dt
            ' stays Nothing, and the Nothing checks below let the blank-time attempts run.
            If IsDate(StartTime) Then
                dt = RetrievePrice(ProviderID, ActivityID, ClientID, DayofWeek, StartTime, EndTime, PriceSchedule, "")
                If dt.Rows.Count = 0 Then
                    dt = RetrievePrice(ProviderID, ActivityID, ClientID, 0, StartTime, EndTime, PriceSchedule, "")
                End If
            End If
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                dt = RetrievePrice(ProviderID, ActivityID, ClientID, DayofWeek, "", "", PriceSchedule, "")
            End If
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                dt = RetrievePrice(ProviderID, ActivityID, ClientID, 0, "", "", PriceSchedule, "")
            End If

        Catch ex As Exception
            Throw
        End Try

        Return dt
    End Function


    ''' <summary>
    ''' Returns the client's pricing schedule name, or an empty string when there is no row or the
    ''' column is NULL. ExecuteScalar gives Nothing and DBNull for those two cases.
    ''' </summary>
    Public Function GetClientPricingSchedule(ByVal PeopleID As Long) As String
        Dim cmd As OdbcCommand = New OdbcCommand("Select PricingSchedule From CaseBillingOther Where PeopleID = ?", gDBConnection)
        ' ODBC binds "?" placeholders by position, so the parameter name plays no part in
        ' matching. Only the order of added parameters counts.
        cmd.Parameters.AddWithValue("@PeopleID", PeopleID)
        Dim schedule As String = ""
        Try
            Dim val As Object = cmd.ExecuteScalar
            If val IsNot Nothing AndAlso val IsNot DBNull.Value Then
                schedule = val.ToString
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return schedule
    End Function


    ''' <summary>
    ''' Prices one imported activity and writes Fee, Price, Minutes, Rate, Units, ItemCount and
    ''' Balance into ALRow. It returns False after showing the error when any step throws. In that
    ''' case ALRow may have only the zeroed columns, or be partly filled.
    ''' </summary>
    Private Function SetActivityFee(ByVal DEActivity As classDEImportActivity, ByVal ALRow As DataRow) As Boolean

        Dim dr As DataRow
        Dim intUnitsCount As Integer = 0
        Dim success As Boolean = False
        Dim tcount As Decimal = 0.0
        Try
            ' The numeric columns are zeroed first, so columns that a price type does not set keep
            ' 0 rather than any earlier value.
            ALRow("Units") = 0
            ALRow("Minutes") = 0
            ALRow("Price") = 0
            ALRow("Rate") = 0
            ALRow("ItemCount") = 0
            With DEActivity
                dr = DeterminePricing(CLng(.ClientID), .ActivityID, .ProviderID, .StartTime, .EndTime, Weekday(CDate(.ActivityDate)))
                If dr.Item("PriceType") = gePriceType.gprtPerItem Then
                    ' If ActivityAmount does not parse, TryParse leaves tcount at 0 and the fee
                    ' becomes 0. The Convert.ToDecimal below throws instead, which sends control
                    ' to the Catch and returns False.
                    Decimal.TryParse(DEActivity.ActivityAmount, tcount)
                    ALRow("Fee") = Decimal.Round(tcount * Convert.ToDecimal(dr.Item("PerItem")), 2)
                    ALRow("Price") = Convert.ToDecimal(dr.Item("PerItem"))
                    ALRow("ItemCount") = Convert.ToDecimal(DEActivity.ActivityAmount)
                    Dim sTime As Date
                    Dim eTime As Date
                    If Date.TryParse(DEActivity.StartTime, sTime) AndAlso Date.TryParse(DEActivity.EndTime, eTime) Then
                        ALRow("Minutes") = DateDiff(DateInterval.Minute, sTime, eTime)
                    End If
                ElseIf dr.Item("PriceType") = gePriceType.gprtFlat Then
                    Decimal.TryParse(DEActivity.ActivityAmount, tcount)
                    ALRow("Fee") = tcount
                    ' A non-zero parsed amount is used as the flat fee itself. Only an amount of
                    ' 0, or one that cannot be parsed, falls back to the row's FlatRate.
                    If ALRow("Fee") = 0 Then
                        ALRow("Fee") = Decimal.Round(Convert.ToDecimal(dr.Item("FlatRate")), 2)
                    End If
                    Dim sTime As Date
                    Dim eTime As Date
                    ALRow("Price") = Decimal.Round(Convert.ToDecimal(dr.Item("FlatRate")), 2)
                    If Date.TryParse(DEActivity.StartTime, sTime) AndAlso Date.TryParse(DEActivity.EndTime, eTime) Then
                        ALRow("Minutes") = DateDiff(DateInterval.Minute, sTime, eTime)
                    End If
                Else
                    If gBELNERENSettings.PricingType = PricingType.Hourly Then
                        Decimal.TryParse(DEActivity.ActivityAmount, tcount)
                        ' ActivityAmount is read as minutes here. For example, 90 minutes at an
                        ' HourlyPrice of 40 gives 90 × 0.6667, which rounds to a fee of 60.00.
                        ALRow("Fee") = Decimal.Round(tcount * Convert.ToDecimal(dr.Item("HourlyPrice") / 60), 2)
                        ALRow("Minutes") = Convert.ToInt32(tcount)
                        ALRow("Price") = Decimal.Round(Convert.ToDecimal(dr.Item("HourlyPrice")), 2)
                    Else
                        Decimal.TryParse(DEActivity.ActivityAmount, tcount)
                        ' Minutes are rounded up to whole billing units by adding 0.99 and
                        ' truncating. For example, 50 minutes at a Rate of 15 gives 3.33 + 0.99 =
                        ' 4.32, so 4 units, while 45 minutes gives 3.99, so 3 units. A Rate of 0
                        ' throws DivideByZeroException, which the Catch handles.
                        intUnitsCount = Convert.ToInt32(Decimal.Truncate((tcount / (Convert.ToInt32(dr.Item("Rate")))) + 0.99))
                        ALRow("Fee") = Decimal.Round(intUnitsCount * Convert.ToDecimal(dr.Item("Price")), 2)
                        ALRow("Minutes") = tcount
                        ALRow("Price") = Decimal.Round(Convert.ToDecimal(dr.Item("Price")), 2)
                        ALRow("Rate") = Convert.ToInt32(dr.Item("Rate"))
                        ALRow("Units") = intUnitsCount
                    End If
                End If
                ' Balance starts equal to the fee just calculated.
                ALRow("Balance") = ALRow("Fee")
            End With
            success = True
        Catch ex As Exception

            ' The message comes first and the detailed error follows it, so the user knows the
            ' activity was skipped before seeing the exception.
            MsgBox("Fee Calculation For Current Activity Failed so it will not be Added to BELNEREN. Following this message, the error will be displayed. Please Contact BELNEREN Support with the information displayed in that message", MsgBoxStyle.Critical, gMsgTitle)
            DisplayError(ex, True)
        End Try
        Return success
    End Function


    ''' <summary>
    ''' Shows, one message box per item, the fee that would be charged for each list item whose
    ''' ImageIndex is 0. The same pricing rules as SetActivityFee apply, but nothing is saved. One
    ''' classDEImportActivity is reloaded by the item's Name for each row.
    ''' </summary>
    Private Sub CheckPricing_Click(ByVal sender As Object, ByVal e As EventArgs)

        Dim SelectedLVI As ListViewItem
        Dim AL As classDEImportActivity = Nothing
        Dim dr As DataRow
        Dim Total As Decimal = 0.0

        Try
            Dim intUnitsCount As Integer = 0
            AL = New classDEImportActivity(gDBConnection)
            For Each SelectedLVI In lvActivity.Items
                If SelectedLVI.ImageIndex = 0 Then
                    AL.LoadByUID(SelectedLVI.Name, False)
                Else
                    Continue For
                End If
                With AL
                    ' The Try wraps the whole loop, so the first activity that fails to price
                    ' stops the checks for all items after it.
                    dr = DeterminePricing(CLng(.ClientID), .ActivityID, .ProviderID, .StartTime, .EndTime, Weekday(CDate(.ActivityDate)))
                    If dr.Item("PriceType") = gePriceType.gprtPerItem Then
                        ' Convert.ToInt32 rounds a fractional amount to the nearest even integer
                        ' and throws on text that is not a number. SetActivityFee instead uses
                        ' TryParse with a decimal.
                        Total = Decimal.Round(Convert.ToInt32(AL.ActivityAmount) * Convert.ToDecimal(dr.Item("PerItem")), 2)
                    ElseIf dr.Item("PriceType") = gePriceType.gprtFlat Then
                        Total = Convert.ToDecimal(dr.Item("FlatRate"))
                    Else
                        If gBELNERENSettings.PricingType = PricingType.Hourly Then
                            Total = Decimal.Round(Convert.ToInt32(AL.ActivityAmount) * Convert.ToDecimal(dr.Item("HourlyPrice") / 60), 2)
                        Else
                            ' This uses the same round-up-to-units rule as SetActivityFee. For
                            ' example, an amount of 31 at a Rate of 15 gives 2.07 + 0.99, so 3
                            ' units.
                            intUnitsCount = Convert.ToInt32(Decimal.Truncate(Convert.ToInt32(AL.ActivityAmount) / (Convert.ToInt32(dr.Item("Rate"))) + 0.99))
                            Total = Decimal.Round(intUnitsCount * Convert.ToDecimal(dr.Item("Price")), 2)
                        End If
                    End If
                End With
                MsgBox(Total)
            Next
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub


#Region "Activity Specific"

    Private Sub cbIncludeRemoved_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbIncludeRemoved.CheckedChanged
        LoadlvActivity()
    End Sub


    Private Sub cbAddedOnly_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbAddedOnly.CheckedChanged
        Try
            ' With only added items shown, the include-removed filter and the second panel are
            ' turned off, and then the list is reloaded under the new filter.
            cbIncludeRemoved.Enabled = Not cbAddedOnly.Checked
            splitlvActivity.Panel2.Enabled = Not cbAddedOnly.Checked
            LoadlvActivity()
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    Private Sub cbDisableLastRecord_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbDisableLastRecord.CheckedChanged
        Try
            ' No setting is saved while mIgnoreEvents is set. The enabled state of the text box
            ' below is still updated.
            If Not mIgnoreEvents Then
                With gUser.SeltaNia(False)
                    ' The three values are stored as one pipe-separated string: provider text,
                    ' last record text, then "True" or "False".
                    .ActivityImportProvider = Me.combImportActivityDefaultProvider.Text & "|" & Me.tbImportActivityLastRecord.Text & "|" & cbDisableLastRecord.Checked
                End With
            End If
            Me.tbImportActivityLastRecord.Enabled = Not cbDisableLastRecord.Checked
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

#End Region

    Private Sub tcMain_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tcMain.SelectedIndexChanged
        Try
            ' Stores the selected tab index in the user's settings.
            gUser.SeltaNia(False).TabIndexMain = Me.tcMain.SelectedIndex
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    Private Sub lvColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles lvActivity.ColumnClick, lvImportGeneralContact.ColumnClick
        ' One handler serves both list views, so column-click sorting behaves the same in each.
        MyUtils.LVCtrl.lvColumnClick(CType(sender, ListView), e, False)
    End Sub
#Region "Tab Export"

    ''' <summary>
    ''' Load Export RP Tab
    ''' </summary>
    Private Sub LoadtpExportRP()
        ' Copies the saved RP export settings into the tab's controls.
        Try
            With gUser.SeltaNia(False)
                tbExportFolderRP.Text = .ExportFolderRP
                combExportFormatRP.Text = .ExportFormatRP
                cbAutoOpenRP.Checked = .AutoOpenRP
                cbIncludeInactiveRP.Checked = .IncludeInactiveRP
                cbOnlyEmailRP.Checked = .EmailOnlyRP
            End With
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    Private Sub butExportRP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butExportRP.Click
        Try
            With gUser.SeltaNia(False)
                ' The settings are saved before the export runs, so ExportRP and the next load of
                ' the tab both see the current choices.
                .AutoOpenRP = cbAutoOpenRP.Checked
                .IncludeInactiveRP = cbIncludeInactiveRP.Checked
                .ExportFolderRP = tbExportFolderRP.Text
                .ExportFormatRP = combExportFormatRP.Text
                .EmailOnlyRP = cbOnlyEmailRP.Checked
            End With

            ExportRP()

        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub


    Private Sub butBrowseExportFileRP_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butBrowseExportFileRP.Click
        Dim exportFolder As String = ""
        Dim result As MsgBoxResult = MsgBoxResult.Yes
        Try
            ' result is set to Yes above, so the folder picker always opens.
            If result = MsgBoxResult.Yes Then
                exportFolder = gUser.SeltaNia(False).ExportFolderRP
                exportFolder = MyUtils.DotNetUtils.SelectFolder("Select Folder To Export To", exportFolder, False)
                ' A blank result from the picker leaves both the text box and the saved folder
                ' unchanged.
                If Not exportFolder.Trim = "" Then
                    tbExportFolderRP.Text = exportFolder
                    gUser.SeltaNia(False).ExportFolderRP = exportFolder
                End If
            End If
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Writes responsible parties to a CSV file after the user confirms. There is one header line
    ''' of column names, then one quoted line per row, with the last column passed through
    ''' DecryptSSN. The Finally block closes the writer, reader, command and connection, and may
    ''' open the file.
    ''' </summary>
    Public Sub ExportRP()
        Dim respm As MsgBoxResult = MsgBoxResult.No
        Dim cmd As OdbcCommand
        Dim dr As OdbcDataReader
        Dim sql As String
        Dim sw As StreamWriter = Nothing
        Dim exportFileName As String
        Dim value As Object
        Dim exportFolderPath As String = ""
        exportFileName = ""
        cmd = Nothing
        dr = Nothing
        sql = ""
        Dim exportLine As String = ""
        Dim rowValues() As Object = Nothing
        value = Nothing
        Try
            respm = MsgBox("This will export Reposible Parties to the selected folder. Continue?", MsgBoxStyle.YesNo, gMsgTitle)
            If respm = MsgBoxResult.Yes Then
                Me.Cursor = Cursors.WaitCursor
                ' The text box may hold a folder or a full file path. If the path is not an
                ' existing folder, its last segment is taken as a file name, but only when it
                ' contains a dot. For example, "C:\Out\rp.csv" gives file rp.csv in C:\Out, while
                ' "C:\Out\New" stays a folder path and fails the check below unless it exists. An
                ' empty text box makes GetFullPath throw, and the Catch shows that error.
                exportFolderPath = System.IO.Path.GetFullPath(tbExportFolderRP.Text)
                exportFileName = If(IO.Directory.Exists(exportFolderPath), "", System.IO.Path.GetFileName(exportFolderPath))
                If exportFileName.Contains(".") Then exportFolderPath = System.IO.Path.GetDirectoryName(exportFolderPath)
                If Not IO.Directory.Exists(exportFolderPath) Then
                    MsgBox("Please specify a valid Export Folder", MsgBoxStyle.Information, gMsgTitle)
                    ' Returning here still runs the Finally block, so the cursor is restored and
                    ' the connection close is still called.
                    Return
                End If

                ' The default file name is used when a folder was given, or when no file name with
                ' an extension could be taken from the path.
                If exportFileName = "" OrElse Not exportFileName.Contains(".") Then
                    exportFileName = "BELNEREN_RP_Export.csv"
                End If

                gDBConnection.Open()
                ' The column order matters: the row loop below treats the last selected column,
                ' SS, differently from all the others.
                sql = "Select RespPartyID as RPID, RespPartyType As Type, Company, FirstName, LastName, Address, Address2, City, State, ZipCode , Email, Phone, Fax, Office, Cell, BirthDate, SS From RespParty "
                sql &= "Where RespPartyID Is Not Null "
                ' Each optional filter is added to the WHERE clause only when its checkbox is
                ' ticked.
                If Not cbIncludeInactiveRP.Checked Then
                    sql &= "And Active = 1 "
                End If
                If cbOnlyEmailRP.Checked Then
                    sql &= "And Email Is Not Null And Email <> ''"
                End If
                sql &= "Order By RespPartyID "
                cmd = New OdbcCommand(sql, gDBConnection)
                dr = cmd.ExecuteReader()
                sw = New StreamWriter(exportFolderPath & "\" & exportFileName)
                exportLine = ""
                ' Each schema table row describes one result column, and its first item is the
                ' column name. The header therefore uses the aliases, such as RPID and Type.
                For Each drow As DataRow In dr.GetSchemaTable.Rows
                    exportLine &= """" & drow.Item(0).ToString & ""","
                Next

                ' Removes the comma left after the last header field.
                exportLine = exportLine.Substring(0, exportLine.Length - 1)
                sw.WriteLine(exportLine)
                ' rowValues is sized once to the column count and reused by GetValues for every
                ' row.
                ReDim rowValues(dr.FieldCount - 1)

                Do While dr.Read()
                    exportLine = ""
                    dr.GetValues(rowValues)

                    ' Every column except the last is quoted, with inner quotes doubled. DBNull
                    ' values become empty quoted fields.
                    For j As Int16 = 0 To (rowValues.Length - 2)

                        value = rowValues(j)
                        exportLine &= """" & value.ToString.Replace("""", """""") & ""","
                    Next
                    ' The last column is passed through DecryptSSN before it is quoted.
                    value = rowValues(rowValues.Length - 1)
                    exportLine &= """" & DecryptSSN(value.ToString) & """"

                    sw.WriteLine(exportLine)
                Loop

            End If
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            If sw IsNot Nothing Then
                sw.Close()
                sw.Dispose()
            End If
            MyUtils.DotNetUtils.DisposeObject(dr)
            MyUtils.DotNetUtils.DisposeObject(cmd)
            MyUtils.MyODBC.CloseConn(gDBConnection, False)
            Me.Cursor = Cursors.Default
            ' The file is opened only when auto-open is ticked and the writer was created. That
            ' can include a run that failed partway through writing.
            If cbAutoOpenRP.Checked = True AndAlso sw IsNot Nothing Then
                MyUtils.DotNetUtils.LaunchProcess(exportFolderPath & "\" & exportFileName, Nothing, False, False, True, Nothing)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Load Export GC Tab
    ''' </summary>
    Private Sub LoadtpExportGC()
        Try
            With gUser.SeltaNia(False)
                tbExportFolderGeneralContacts.Text = .ExportFolderGC
                combExportFormatGeneralContacts.Text = .ExportFormatGC
                cbAutoOpenGC.Checked = .AutoOpenGC
                cbIncludeInactiveGC.Checked = .IncludeInactiveGC
                cbOnlyEmailGC.Checked = .EmailOnlyGC
            End With
            ' Selects the first category. This throws if the combo box has no items, and the Catch
            ' then shows the error.
            combCategoryGC.SelectedIndex = 0
        Catch ex As Exception
            DisplayError(ex, True)
        End Try

    End Sub

    Private Sub butExportGC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butExportGeneralContacts.Click
        Try
            With gUser.SeltaNia(False)
                ' Saves the GC export choices to the user's settings, then starts the export.
                .AutoOpenGC = cbAutoOpenGC.Checked
                .IncludeInactiveGC = cbIncludeInactiveGC.Checked
                .ExportFolderGC = tbExportFolderGeneralContacts.Text
                .ExportFormatGC = combExportFormatGeneralContacts.Text
                .EmailOnlyGC = cbOnlyEmailGC.Checked
            End With

            ExportGC()
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub
#End Region

End Class
