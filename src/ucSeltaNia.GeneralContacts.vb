' Exports general contacts from the GeneralContact table to a quoted CSV file, and imports them
' back from a CSV file through a review list view. Export builds an ODBC query from the category,
' inactive and email-only filters, then streams each reader row to disk. Import reads the file
' into lvImportGeneralContact through AddTolvGeneralContact, which checks each row with
' PreProcessGeneralContact and marks bad rows with image index 1. The user can correct category
' and type on selected rows. butImportGeneralContactImport_Click then saves each valid row that
' has not yet been struck out, and strikes it out. The setup methods fill the combos and configure
' the list view before a file is loaded.
Imports System.Data.Odbc
Imports System.IO
Imports SeltaNia.MyUtils
Imports SeltaNia.MyUtils.LVCtrl
Imports SeltaNia.MyUtils.DotNetUtils
Imports SeltaNia.MyUtils.MyODBC

Partial Public Class ucSeltaNia
    Inherits System.Windows.Forms.UserControl

#Region "Variables/Constants"

#End Region

#Region "Export - General Contacts"

#Region "Event Handlers"

    ''' <summary>
    ''' Browse for folder where you want to export the General Contacts
    ''' </summary>
    Private Sub butBrowseExportFileGC_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles butBrowseExportGeneralContacts.Click
        Dim vbAns As MsgBoxResult
        Dim vFolder As String = ""

        ' vbAns is forced to Yes, so the folder dialog always opens.
        vbAns = MsgBoxResult.Yes
        Try
            If vbAns = MsgBoxResult.Yes Then
                ' Starts the dialog at the last saved export folder.
                vFolder = gUser.SeltaNia(False).ExportFolderGC
                vFolder = SelectFolder("Select Folder To Export To", vFolder)
                ' A cancelled dialog gives a blank result, which leaves both the text box and the
                ' saved setting unchanged.
                If vFolder.Trim <> "" Then
                    Me.tbExportFolderGeneralContacts.Text = vFolder
                    gUser.SeltaNia.ExportFolderGC = vFolder
                End If
            End If

        Catch ex As Exception
            DisplayError(ex)
        End Try
    End Sub


#End Region

#Region "GC Export"

    ''' <summary>
    ''' Writes one CSV line per matching contact, with a header built from the query's column
    ''' aliases. When the auto-open box is checked, it then opens the file.
    ''' </summary>
    Public Sub ExportGC()
        Dim vbAns As MsgBoxResult = MsgBoxResult.No

        Dim vCmd As OdbcCommand
        Dim vDR As OdbcDataReader
        Dim vSQL As String
        Dim vWriter As StreamWriter = Nothing
        Dim vExportPath As String = ""
        Dim vExportFile As String

        vCmd = Nothing : vDR = Nothing : vSQL = "" : vExportFile = ""

        Dim vRowLine As String = ""

        Dim vRowData() As Object = Nothing

        Try
            vbAns = MsgBox("This will export General Contacts to the selected folder. Continue?", MsgBoxStyle.YesNo, gMsgTitle)
            If vbAns = MsgBoxResult.Yes Then
                Me.Cursor = Cursors.WaitCursor
                ' The text box may hold a folder or a full file path. An existing folder gives no
                ' file name. Otherwise the last segment is taken. For example, C:\Out\list.csv
                ' becomes folder C:\Out and file list.csv. C:\Out\New, when it is not an existing
                ' folder, keeps no dot, so the path stays C:\Out\New and fails the folder check
                ' below.
                vExportPath = Path.GetFullPath(Me.tbExportFolderGeneralContacts.Text)
                vExportFile = If(System.IO.Directory.Exists(vExportPath), "", Path.GetFileName(vExportPath))
                If vExportFile.Contains(".") Then vExportPath = Path.GetDirectoryName(vExportPath)
                If System.IO.Directory.Exists(vExportPath) = False Then
                    MsgBox("Please specify a valid Export Folder", MsgBoxStyle.Information, gMsgTitle)
                    Exit Sub
                End If

                ' Only a last path segment containing a dot, of a path that is not an existing
                ' folder, is kept as the file name. Anything else writes BELNEREN_GC_Export.csv
                ' into the folder.
                If vExportFile = "" OrElse vExportFile.Contains(".") = False Then
                    vExportFile = "BELNEREN_GC_Export.csv"
                End If


                'build sql statement
                gDBConnection.Open()

                vSQL = "Select GeneralContactID as GCID, Category, GeneralContactType As Type, Company, FirstName, LastName, Address, Address2, " _
                    & "City, State, ZipCode " _
                    & ", Email, Phone, PhoneExt, Fax, Pager as Other, OtherExt, Cell " _
                    & "From GeneralContact "

                ' Index 0 of the category combo stands for all categories, so only rows with some
                ' category are kept. Any other index filters on the chosen text, passed as the
                ' single ODBC parameter added below.
                If Me.combCategoryGC.SelectedIndex = 0 Then
                    vSQL &= "Where Category Is Not Null "
                Else
                    vSQL &= "Where Category = ? "
                End If

                'If this is not checked then do not include inactive records
                If Me.cbIncludeInactiveGC.Checked = False Then
                    ' Each extra filter is appended with And, which relies on the Where clause
                    ' above always being present.
                    vSQL &= " And Active = 1 "
                End If

                If Me.cbOnlyEmailGC.Checked Then
                    vSQL &= "And Email Is Not Null And Email <> ''"
                End If

                vSQL &= "Order By GeneralContactID "


                vCmd = New OdbcCommand(vSQL, gDBConnection)
                ' The parameter is added only when the SQL contains the ? placeholder, so the
                ' count of parameters matches the count of placeholders.
                If Me.combCategoryGC.SelectedIndex <> 0 Then
                    vCmd.Parameters.AddWithValue("@Category", Me.combCategoryGC.Text)
                End If
                vDR = vCmd.ExecuteReader()

                ' StreamWriter creates the file or overwrites an existing one of the same name.
                vWriter = New StreamWriter(vExportPath & "\" & vExportFile)

                vRowLine = ""
                'write header
                For Each vRow As DataRow In vDR.GetSchemaTable().Rows
                    ' Column 0 of the schema table holds the column name, so the header uses the
                    ' aliases, such as GCID, Type and Other.
                    vRowLine &= """" & vRow(0).ToString & ""","
                Next
                ' Removes the trailing comma left by the loop.
                vRowLine = vRowLine.Substring(0, vRowLine.Length - 1)
                vWriter.WriteLine(vRowLine)


                'write values  
                ReDim vRowData(vDR.FieldCount - 1)
                While vDR.Read
                    vRowLine = ""

                    vDR.GetValues(vRowData)

                    For Each vDataItem As Object In vRowData
                        ' Every value is quoted, and embedded quotes are doubled. For example, Say
                        ' "Hi" is written as "Say ""Hi""". A database null turns into an empty
                        ' quoted field, because DBNull.ToString gives an empty string.
                        vRowLine &= """" & vDataItem.ToString.Replace("""", """""") & ""","
                    Next

                    vRowLine = vRowLine.Substring(0, vRowLine.Length - 1)
                    vWriter.WriteLine(vRowLine)
                End While
            End If

        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            ' Closing the writer here flushes the file before the optional launch below opens it.
            If vWriter IsNot Nothing Then
                vWriter.Close()
                vWriter.Dispose()
            End If
            DisposeObject(vDR)
            DisposeObject(vCmd)
            CloseConn(gDBConnection, False)
            Me.Cursor = Cursors.Default

            ' vWriter is non-Nothing only if the file was created, so a cancelled or failed export
            ' does not try to open a file.
            If cbAutoOpenGC.Checked AndAlso vWriter IsNot Nothing Then
                LaunchProcess(vExportPath & "\" & vExportFile, Nothing, False, False, True, Nothing)
            End If
        End Try
    End Sub

#End Region

#End Region

#Region "Import General Contacts"

    ''' <summary>
    ''' Fills the category combo, sets the file box to the saved import folder and configures the
    ''' list view.
    ''' </summary>
    Private Sub SetupImportGeneralContact()
        Try
            LoadGeneralContactCategoryComb(Me.combImportGeneralContactCategory)
            Me.tbImportGeneralContactFile.Text = gUser.Customization.ImportFolder
            SetuplvGeneralContact()
        Catch ex As Exception
            DisplayError(ex)
        End Try
    End Sub

    Private Sub SetupImportRP()
        Try
            LoadRPTypeComb(Me.combImportRPType)
            Me.tbImportRPFile.Text = gUser.Customization.ImportFolder
            SetuplvImportRP()
        Catch ex As Exception
            DisplayError(ex)
        End Try
    End Sub

    Private Sub SetuplvGeneralContact()

        Try
            ' Builds the column layout saved for this user and list view type. It binds the layout
            ' to the list view and its context menu, with the customize handler as the menu
            ' callback.
            mLvCtrlGeneralContactCls = New classListViewCtrlSetup(gDBConnection, gTablePrefix)
            mLvCtrlGeneralContactCls.LoadAll(MyListViewControl.GeneralContact, gUserID)
            mLvCtrlGeneralContactCls.SetupLVCtrl(lvImportGeneralContact, cmsLVImportGeneralContact, AddressOf tsmiCustomizeImportGeneralContact_Click)

            'Set the GridLines based on the preference set in the options panel
            lvImportGeneralContact.GridLines = gUser.ListView.GridLines

        Catch ex As Exception
            DisplayError(ex)
        End Try
    End Sub

    Private Sub SetuplvImportRP()

        Try
            mLvCtrlImportRPCls = New classListViewCtrlSetup(gDBConnection, gTablePrefix)
            mLvCtrlImportRPCls.LoadAll(MyListViewControl.ResponsibleParty, gUserID)
            mLvCtrlImportRPCls.SetupLVCtrl(lvImportRP, cmsLvImportRP, AddressOf tsmiCustomizeImportRP_Click)

            'Set the GridLines based on the preference set in the options panel
            lvImportRP.GridLines = gUser.ListView.GridLines

        Catch ex As Exception
            DisplayError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a row, or updates the row whose item Name equals Fields(0). A new item reads Fields(0)
    ''' through Fields(17), so it needs at least 18 values. An existing item uses only the first
    ''' three. When ItemArray is given, a new item is stored in its last slot for a later AddRange,
    ''' and is not added to the list view.
    ''' </summary>
    Public Sub AddTolvGeneralContact(ByVal Fields() As String, ByVal SelectItem As Boolean, ByRef ItemArray() As ListViewItem)
        Dim vNewItem As Boolean
        Dim vSortColumn As String
        Dim nItem As ListViewItem = Nothing
        Dim vInvalid As String

        vNewItem = False
        vSortColumn = lvImportGeneralContact.Columns.Item(0).Name
        vInvalid = ""

        Try
            '
            'Check to see if item already exists in the listview
            '
            nItem = lvImportGeneralContact.Items(Fields(0))
            If nItem Is Nothing Then
                vNewItem = True
                nItem = New ListViewItem
                AddSubItems(nItem, lvImportGeneralContact)
                nItem.Name = Fields(0)  'GCID

                ' Image index 0 marks a valid row; later checks may switch it to 1.
                nItem.ImageIndex = 0
            End If

            SetlvSubItem(nItem, "GCID", Fields(0), vSortColumn)
            SetlvSubItem(nItem, "Category", Fields(1), vSortColumn)
            SetlvSubItem(nItem, "Type", Fields(2), vSortColumn)

            If vNewItem = True Then
                'GCID,Category,Type,Company,FirstName,LastName,Address,Address2, _
                '    City,State,ZipCode,Email,Phone,PhoneExt,Fax,Other,OtherExt, _
                '    Cell
                SetlvSubItem(nItem, "Company", Fields(3), vSortColumn)
                SetlvSubItem(nItem, "FirstName", Fields(4), vSortColumn)
                SetlvSubItem(nItem, "LastName", Fields(5), vSortColumn)
                SetlvSubItem(nItem, "Address", Fields(6), vSortColumn)
                SetlvSubItem(nItem, "Address2", Fields(7), vSortColumn)
                SetlvSubItem(nItem, "City", Fields(8), vSortColumn)
                SetlvSubItem(nItem, "State", Fields(9), vSortColumn)
                SetlvSubItem(nItem, "ZipCode", Fields(10), vSortColumn)
                SetlvSubItem(nItem, "Email", Fields(11), vSortColumn)
                SetlvSubItem(nItem, "Phone", Fields(12), vSortColumn)
                SetlvSubItem(nItem, "PhoneExt", Fields(13), vSortColumn)
                SetlvSubItem(nItem, "Fax", Fields(14), vSortColumn)
                SetlvSubItem(nItem, "Other", Fields(15), vSortColumn)
                SetlvSubItem(nItem, "OtherExt", Fields(16), vSortColumn)
                SetlvSubItem(nItem, "Cell", Fields(17), vSortColumn)
            End If


            ' Rebuilding the font from the list view's own style clears any strikeout left by an
            ' earlier import.
            If cbIncludeRemoved.Checked Then
                nItem.Font = New Drawing.Font(lvImportGeneralContact.Font, lvImportGeneralContact.Font.Style)
            End If

            ' An empty result means the row is valid. Otherwise the result is one message per
            ' line.
            vInvalid = PreProcessGeneralContact(Fields)
            If vInvalid <> "" Then
                nItem.ImageIndex = 1 'red highlight if client has issue
                nItem.UseItemStyleForSubItems = False

                ' Only Category and Type cells are highlighted in red. A missing GCID sets the red
                ' image only.
                If vInvalid.Contains("Category") Then
                    SetlvSubItemFormat(nItem, "Category", lvImportGeneralContact, Color.Red, True)
                End If

                If vInvalid.Contains("Type") Then
                    SetlvSubItemFormat(nItem, "Type", lvImportGeneralContact, Color.Red, True)
                End If

            ElseIf nItem.ImageIndex = 1 Then 'Check to see if the person was marked as invalid, and just got fixed
                nItem.ImageIndex = 0
                SetlvSubItemFormat(nItem, "Category", lvImportGeneralContact, Nothing, False, True)
                SetlvSubItemFormat(nItem, "Type", lvImportGeneralContact, Nothing, False, True)
            End If

            'Check to see if the item was just added
            If vNewItem = True Then
                If ItemArray Is Nothing Then
                    'Add New Record
                    lvImportGeneralContact.Items.Add(nItem)

                    'UPDATE count of items in the tooltip
                    ToolTip1.SetToolTip(Me.lvImportGeneralContact, "Items = " & lvImportGeneralContact.Items.Count)

                    'Alternate Row Highlighting
                    If gUser.ListView.AlternateRowHighlight Then
                        SetAlternateRowColor(lvImportGeneralContact, Color.AliceBlue)
                    End If
                Else
                    ' The caller has already grown ItemArray by one slot for this item.
                    ItemArray(ItemArray.GetUpperBound(0)) = nItem
                End If

            End If

            If SelectItem Then nItem.Selected = True

        Catch ex As Exception
            Throw
        Finally
            nItem = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' vbAns is forced to Yes, so the file dialog always opens. The parent folder of the chosen
    ''' file becomes the next starting folder.
    ''' </summary>
    Private Sub butImportGeneralContactBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butImportGeneralContactBrowse.Click
        Dim vbAns As MsgBoxResult
        Dim vFile As String = ""

        vbAns = MsgBoxResult.Yes

        Try

            If vbAns = MsgBoxResult.Yes Then
                vFile = gUser.Customization.ImportFolder
                vFile = SelectFile("Select General Contact File To Import", vFile, , "Comma Separated Files (*.csv)|*.csv|Text Files (*.txt)|*.txt")
                If vFile.Trim <> "" Then
                    Me.tbImportGeneralContactFile.Text = vFile
                    gUser.Customization.ImportFolder = My.Computer.FileSystem.GetParentPath(vFile)
                End If
            End If

        Catch ex As Exception
            DisplayError(ex)
        End Try
    End Sub

    Private Sub butImportGeneralContactLoad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butImportGeneralContactLoad.Click
        Try

            If File.Exists(Me.tbImportGeneralContactFile.Text) = False Then
                MsgBox("Unable To Located Selected Import File", MsgBoxStyle.Critical, gMsgTitle)
                Exit Sub
            End If
            LoadGeneralContactFile()
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the list view and reloads it from the selected file. Rows are collected in batches
    ''' and added with AddRange, which avoids adding items to the list view one at a time.
    ''' </summary>
    Private Sub LoadGeneralContactFile()
        Dim vReader As StreamReader = Nothing
        Dim vLine As String = ""
        Dim vFields() As String = Nothing
        Dim vLVItems() As ListViewItem = Nothing

        Try
            If mIgnoreEvents = True Then Exit Sub

            Me.lvImportGeneralContact.Items.Clear()
            ' Lets the cleared list view repaint before a long read.
            Application.DoEvents()
            vReader = New StreamReader(Me.tbImportGeneralContactFile.Text)

            ' Skips the first line of the file as a header.
            vReader.ReadLine()

            While vReader.EndOfStream = False
                vLine = vReader.ReadLine.Trim
                If String.IsNullOrWhiteSpace(vLine) = False Then
                    ' Blank lines are skipped. Each other line is split on commas by ParseLine.
                    vFields = ParseLine(vLine, ",")

                    ' The array grows by one slot per row, so AddTolvGeneralContact can fill the
                    ' last slot.
                    If vLVItems Is Nothing Then
                        ReDim Preserve vLVItems(0)
                    Else
                        ReDim Preserve vLVItems(vLVItems.Length)
                    End If

                    AddTolvGeneralContact(vFields, False, vLVItems)

                    ' Flushes the batch when it reaches 10001 items, then starts a new array.
                    If vLVItems.Length > 10000 Then
                        lvImportGeneralContact.Items.AddRange(vLVItems)
                        vLVItems = Nothing
                    End If
                End If
            End While

            If vLVItems IsNot Nothing Then
                lvImportGeneralContact.Items.AddRange(vLVItems)

            End If

            ToolTip1.SetToolTip(Me.lvImportGeneralContact, "General Contacts = " & lvImportGeneralContact.Items.Count)

            If lvImportGeneralContact.Items.Count > 0 Then
                If gUser.ListView.AlternateRowHighlight Then
                End If
                lvImportGeneralContact.Items(0).Selected = True
            End If
        Catch ex As Exception
            DisplayError(ex)
        Finally
            If vReader IsNot Nothing Then
                vReader.Close()
                vReader.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Checks the category first. Type is checked only when the category is valid and the type is
    ''' not blank, and it must be valid for that category. The GCID check is independent, so a row
    ''' can collect two messages.
    ''' </summary>
    Private Function PreProcessGeneralContact(ByVal Fields() As String, Optional ByVal FromUpdate As Boolean = False) As String
        Dim vInvalid As String

        vInvalid = ""

        Try
            'make sure it's valid before adding to lv
            '1. Category is not correct
            If Not combImportGeneralContactCategory.Items.Contains(Fields(1)) Then
                vInvalid &= "Invalid Category" & ControlChars.NewLine
                '2. If Type is not NULL or Blank then it has to exist in SetupGeneralContact
            ElseIf String.IsNullOrWhiteSpace(Fields(2)) = False AndAlso Not IsValidGeneralContactType(Fields(1), Fields(2)) Then
                vInvalid &= "Invalid Type" & ControlChars.NewLine
            End If

            If String.IsNullOrWhiteSpace(Fields(0)) = True Then
                vInvalid &= "Missing GCID" & ControlChars.NewLine
            End If

        Catch ex As Exception
            DisplayError(ex, True)
        Finally
        End Try


        Return vInvalid
    End Function

    ''' <summary>
    ''' Reloads the type combo to match the chosen category. It also runs when the last-record text
    ''' box changes.
    ''' </summary>
    Private Sub combImportGeneralContactCategory_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles combImportGeneralContactCategory.SelectedIndexChanged, tbImportActivityLastRecord.TextChanged
        Try
            If mIgnoreEvents = True Then Exit Sub
            LoadGeneralContactTypeComb(Me.combImportGeneralContactType, combImportGeneralContactCategory.Text)
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    Private Sub butlvGeneralContactUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butlvGeneralContact.Click
        Dim vbAns As MsgBoxResult = MsgBoxResult.No
        ' Only the first three slots are filled. That is enough, because the selected rows already
        ' exist and AddTolvGeneralContact updates just GCID, Category and Type for existing items.
        Dim vFields() As String = {"", "", "", ""}


        Try
            If Me.lvImportGeneralContact.SelectedItems.Count = 0 Then
                MsgBox("No General Contacts Selected For Updating", MsgBoxStyle.Information, gMsgTitle)
                Exit Sub
            End If

            If Me.combImportGeneralContactCategory.SelectedIndex = -1 Then
                MsgBox("You must select Category with which to Update the selected General Contact(s)", MsgBoxStyle.Information, gMsgTitle)
                Exit Sub
            End If

            vbAns = MsgBox("Update Selected General Contacts?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, gMsgTitle)

            If vbAns = MsgBoxResult.Yes Then
                For Each vItem As ListViewItem In Me.lvImportGeneralContact.SelectedItems
                    vFields(0) = vItem.Name
                    vFields(1) = Me.combImportGeneralContactCategory.Text
                    vFields(2) = Me.combImportGeneralContactType.Text

                    ' Passing Nothing updates the row in place and checks it again.
                    AddTolvGeneralContact(vFields, False, Nothing)
                Next
                ' Clearing the category makes the next update need a fresh choice.
                combImportGeneralContactCategory.SelectedIndex = -1
            End If
        Catch ex As Exception
            DisplayError(ex, True)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Saves each valid row that has not been struck out, then strikes it out, so running the
    ''' import again skips rows already saved.
    ''' </summary>
    Private Sub butImportGeneralContactImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butImportGeneralContactImport.Click
        Dim vGC As classGeneralContact = Nothing
        Dim vbAns As MsgBoxResult = MsgBoxResult.No
        Dim vGeneralContactID As String = ""
        Dim vCategory As String = ""

        Try

            If gActivated = False Then
                MsgBox("Please Contact CaremanagerPro Support regarding activating this Add-On", MsgBoxStyle.Information, gMsgTitle)
                Exit Sub
            End If

            If Me.lvImportGeneralContact.Items.Count = 0 Then
                MsgBox("No General Contact Records Available For Import", MsgBoxStyle.Information, gMsgTitle)
                Exit Sub
            End If

            vbAns = MsgBox("Import All Valid General Contacts?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, gMsgTitle)

            If vbAns = MsgBoxResult.Yes Then
                Me.Cursor = Cursors.WaitCursor

                ' A single contact object is reused for every row and reloaded on each pass.
                vGC = New classGeneralContact(gDBConnection)

                For Each vItem As ListViewItem In Me.lvImportGeneralContact.Items
                    'Once imported, strike out the font.
                    If vItem.ImageIndex = 0 AndAlso vItem.Font.Strikeout = False Then
                        vGeneralContactID = GetlvSubItem(vItem, "GCID")
                        vCategory = GetlvSubItem(vItem, "Category")
                        ' The contact is loaded by GCID and category. When no record is found,
                        ' Add(True) is called before the fields are set, and Save then writes the
                        ' record.
                        vGC.Load(vGeneralContactID, vCategory)
                        With vGC
                            If vGC.mValidRecord = False Then
                                .Add(True)
                            End If

                            .GeneralContactID = vGeneralContactID
                            .Category = vCategory
                            .GeneralContactType = GetlvSubItem(vItem, "Type")
                            .Company = GetlvSubItem(vItem, "Company")
                            .FirstName = GetlvSubItem(vItem, "FirstName")
                            .LastName = GetlvSubItem(vItem, "LastName")
                            .Address = GetlvSubItem(vItem, "Address")
                            .Address2 = GetlvSubItem(vItem, "Address2")
                            .City = GetlvSubItem(vItem, "City")
                            .State = GetlvSubItem(vItem, "State")
                            .ZipCode = GetlvSubItem(vItem, "ZipCode")
                            .Email = GetlvSubItem(vItem, "Email")
                            .Phone = GetlvSubItem(vItem, "Phone")
                            .PhoneExt = GetlvSubItem(vItem, "PhoneExt")
                            .Fax = GetlvSubItem(vItem, "Fax")
                            .Cell = GetlvSubItem(vItem, "Cell")
                            .Other = GetlvSubItem(vItem, "Other")
                            .OtherExt = GetlvSubItem(vItem, "OtherExt")
                            .Save()
                        End With

                        ' The strikeout is what excludes the row from later imports.
                        vItem.Font = New Font(vItem.Font, vItem.Font.Style Or FontStyle.Strikeout)
                        ' Lets the strikeout show while the loop continues.
                        Application.DoEvents()
                    End If
                Next
                MsgBox("Import Complete", MsgBoxStyle.Information, gMsgTitle)
            End If

        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

#Region "EXPORT&IMPORT - Responsible Parties"

#End Region

End Class
