' Imports responsible-party rows from a comma-separated file into the lvImportRP list view, lets
' the user fix their Type, and saves the valid rows to the database; it also exports client
' records to a CSV file and keeps the client and client-contact export settings. On import, the
' browse button fills tbImportRPFile, and Load calls LoadRPFile, which parses each line and passes
' it to AddTolvRP, which checks it with PreProcessRP. Each list item carries its state on the item
' itself: ImageIndex 0 means valid and 1 means it has warnings, and a strikeout font means the row
' was already imported. The import button reads only items that are valid and not struck out.
' ExportClient opens gDBConnection, streams a People query to the file, and always releases the
' writer, reader, command and connection in its Finally block.
Imports System.IO
Imports System.Data.Odbc
Imports SeltaNia.MyUtils
Imports SeltaNia.MyUtils.MyODBC

Partial Public Class ucSeltaNia
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Adds a row or refreshes an existing one, found by its key Fields(0). A new row takes all 17
    ''' fields, so Fields needs at least 17 elements then. An existing row only has its RPID and
    ''' Type overwritten, which is why the update button can pass a four-element array. When
    ''' ItemArray is Nothing the new item goes straight into the list view; otherwise it fills the
    ''' last slot of the caller's array and the caller adds it later.
    ''' </summary>
    Public Sub AddTolvRP(ByVal Fields() As String, ByVal SelectItem As Boolean, ByRef ItemArray() As ListViewItem)

        Dim objItemX As ListViewItem = Nothing
        Dim blnNewItem As Boolean
        Dim strWarningMessage As String
        Dim strKey As String

        blnNewItem = False
        strKey = lvImportRP.Columns(0).Name

        Try

            strWarningMessage = ""

            ' The lookup only finds items already in lvImportRP, not items still waiting in
            ' ItemArray, and it returns Nothing when no item has that Name.
            objItemX = lvImportRP.Items.Item(Fields(0))
            If objItemX Is Nothing Then
                blnNewItem = True
                objItemX = New ListViewItem
                LVCtrl.AddSubItems(objItemX, Me.lvImportRP)
                objItemX.Name = Fields(0)
                ' Image 0 marks the row as importable; it is switched to 1 below when PreProcessRP
                ' reports a warning.
                objItemX.ImageIndex = 0
            Else
            End If

            mImportedRP.Item = objItemX 'Protects the Imported Items from being edited

            LVCtrl.SetlvSubItem(objItemX, "RPID", Fields(0), strKey, MyUtils.ListViewItemFormatType.None)
            LVCtrl.SetlvSubItem(objItemX, "Type", Fields(1), strKey, MyUtils.ListViewItemFormatType.None)

            ' Existing rows keep their other columns, so re-running a row through the update
            ' button does not blank its address and contact data.
            If blnNewItem Then
                LVCtrl.SetlvSubItem(objItemX, "Company", Fields(2), strKey, MyUtils.ListViewItemFormatType.None)
                LVCtrl.SetlvSubItem(objItemX, "FirstName", Fields(3), strKey, MyUtils.ListViewItemFormatType.None)
                LVCtrl.SetlvSubItem(objItemX, "LastName", Fields(4), strKey, MyUtils.ListViewItemFormatType.None)
                LVCtrl.SetlvSubItem(objItemX, "Address", Fields(5), strKey, MyUtils.ListViewItemFormatType.None)
                LVCtrl.SetlvSubItem(objItemX, "Address2", Fields(6), strKey, MyUtils.ListViewItemFormatType.None)
                LVCtrl.SetlvSubItem(objItemX, "City", Fields(7), strKey, MyUtils.ListViewItemFormatType.None)
                LVCtrl.SetlvSubItem(objItemX, "State", Fields(8), strKey, MyUtils.ListViewItemFormatType.None)
                LVCtrl.SetlvSubItem(objItemX, "ZipCode", Fields(9), strKey, MyUtils.ListViewItemFormatType.None)
                LVCtrl.SetlvSubItem(objItemX, "Email", Fields(10), strKey, MyUtils.ListViewItemFormatType.None)
                LVCtrl.SetlvSubItem(objItemX, "Phone", Fields(11), strKey, MyUtils.ListViewItemFormatType.None)
                LVCtrl.SetlvSubItem(objItemX, "Fax", Fields(12), strKey, MyUtils.ListViewItemFormatType.None)
                LVCtrl.SetlvSubItem(objItemX, "Cell", Fields(13), strKey, MyUtils.ListViewItemFormatType.None)
                LVCtrl.SetlvSubItem(objItemX, "Office", Fields(14), strKey, MyUtils.ListViewItemFormatType.None)
                LVCtrl.SetlvSubItem(objItemX, "BDay", Fields(15), strKey, MyUtils.ListViewItemFormatType.None)
                LVCtrl.SetlvSubItem(objItemX, "SSN", Fields(16), strKey, MyUtils.ListViewItemFormatType.None)


            Else
            End If

            ' The font is replaced with one in the list view's own style, so a strikeout set by
            ' the import is dropped and the row can be imported again.
            If cbIncludeRemoved.Checked = True Then
                objItemX.Font = New System.Drawing.Font(lvImportRP.Font, lvImportRP.Font.Style)
            End If

            ' An empty result means the fields passed every check.
            strWarningMessage = PreProcessRP(Fields)

            ' Image 1 keeps the row out of the import. Per-subitem styling is turned on so that
            ' only the Type cell is painted red, and only when the warning mentions Type; a
            ' missing RPID changes just the image.
            If strWarningMessage <> "" Then
                objItemX.ImageIndex = 1
                objItemX.UseItemStyleForSubItems = False
                If strWarningMessage.Contains("Type") Then LVCtrl.SetlvSubItemFormat(objItemX, "Type", Me.lvImportRP, Color.Red, True, False)
            Else
                ' A row that had warnings and is now clean gets image 0 back, and its Type cell
                ' formatting is reset.
                If objItemX.ImageIndex = 1 Then
                    objItemX.ImageIndex = 0
                    LVCtrl.SetlvSubItemFormat(objItemX, "Type", Me.lvImportRP, Nothing, False, True)
                End If
            End If

            ' Existing rows are already in the list view, so only new ones need to be placed.
            If blnNewItem Then

                ' The update button passes Nothing. LoadRPFile grows its array by one before each
                ' call, so the upper bound is always the empty slot meant for this item.
                If ItemArray Is Nothing Then

                    lvImportRP.Items.Add(objItemX)

                    ToolTip1.SetToolTip(lvImportRP, "Items = " & lvImportRP.Items.Count)

                    If gUser.ListView.AlternateRowHighlight Then
                        LVCtrl.SetAlternateRowColor(lvImportRP, Color.AliceBlue)
                    End If

                Else
                    ItemArray(ItemArray.GetUpperBound(0)) = objItemX
                End If

            End If

            If SelectItem Then objItemX.Selected = True

        Catch ex As Exception
            ' Rethrown so that the caller's handler reports the error.
            Throw

        Finally
            'Clean Up Memory
            '--------------------------------------------------------------
            objItemX = Nothing
        End Try

    End Sub

#Region "NewImport Window sub Routines"

    ''' <summary>
    ''' Opens the file picker in the saved ImportFolder. When a non-blank path comes back, it is
    ''' shown in the text box and its parent folder is saved as the next starting folder.
    ''' </summary>
    Private Sub butBrowseImportRP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBrowseImportRP.Click

        Dim strFile As String = "", dlgResults As MsgBoxResult = MsgBoxResult.Yes

        Try
            If dlgResults = MsgBoxResult.Yes Then
                strFile = gUser.Customization.ImportFolder
                strFile = MyUtils.DotNetUtils.SelectFile("Select Responsible Party File To Import", strFile, "", "Comma Separated Files (*.csv)|*.csv|Text Files (*.txt)|*.txt")
            Else
            End If

            If strFile.Trim <> "" Then
                tbImportRPFile.Text = strFile
                gUser.Customization.ImportFolder = My.Computer.FileSystem.GetParentPath(strFile)
            Else
            End If

        Catch ex As Exception
            'Log and Display Error Message
            'Include the name of the function in the 2nd paramenter
            '--------------------------------------------------------------
            DisplayError(ex, True)
        End Try

    End Sub

    Private Sub butImportRPLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butImportRPLoad.Click

        Try
            ' Checked first so that a missing file gives a message instead of an exception from
            ' the StreamReader in LoadRPFile.
            If System.IO.File.Exists(tbImportRPFile.Text) = False Then
                MsgBox("Unable To Located Selected Import File", MsgBoxStyle.Critical, gMsgTitle)
                Exit Sub
            End If

            LoadRPFile()

        Catch ex As Exception
            'Log and Display Error Message
            'Include the name of the function in the 2nd paramenter
            '--------------------------------------------------------------
            DisplayError(ex, True)
        End Try


    End Sub

    ''' <summary>
    ''' Rebuilds the import list from the chosen file. Every non-blank line after the header is
    ''' split on commas and turned into an item through AddTolvRP. Items are collected in an array
    ''' and handed to the list view in batches, not one at a time.
    ''' </summary>
    Private Sub LoadRPFile()

        Dim objFile As StreamReader = Nothing
        Dim strLine As String = ""
        Dim strFields() As String = Nothing, objItems() As ListViewItem = Nothing

        Try

            If mIgnoreEvents Then Exit Sub

            'Reset The ListView Object
            '----------------------------------------------------------------
            lvImportRP.Items.Clear()
            ' Lets the cleared list repaint before the file is read.
            Application.DoEvents()

            objFile = New StreamReader(tbImportRPFile.Text)

            'First Line is the Headers
            '----------------------------------------------------------------
            objFile.ReadLine()

            Do While Not objFile.EndOfStream ' Loop until end of file.

                strLine = objFile.ReadLine.Trim

                If String.IsNullOrWhiteSpace(strLine) Then Continue Do

                ' The field count depends on ParseLine; a new item needs at least 17 fields or
                ' AddTolvRP fails.
                strFields = ParseLine(strLine, ",")

                ' The array grows by one slot per line: Nothing becomes one slot (index 0), then
                ' ReDim Preserve objItems(1) gives two, and so on, so the newest slot is always
                ' the upper bound.
                If objItems Is Nothing Then
                    ReDim objItems(0)
                Else
                    ReDim Preserve objItems(objItems.Length)
                End If

                AddTolvRP(strFields, False, objItems)

                ' The batch is flushed once it holds 10001 items; setting it to Nothing makes the
                ' next line start a fresh array.
                If objItems.Length > 10000 Then
                    lvImportRP.Items.AddRange(objItems)
                    objItems = Nothing
                End If

            Loop

            ' Adds the last, partial batch.
            If Not objItems Is Nothing Then lvImportRP.Items.AddRange(objItems)

            ToolTip1.SetToolTip(lvImportRP, "Responsible Parties = " & lvImportRP.Items.Count)

            If lvImportRP.Items.Count > 0 Then
                If gUser.ListView.AlternateRowHighlight Then
                End If

                lvImportRP.Items.Item(0).Selected = True

            Else
            End If

        Catch ex As Exception
            'Log and Display Error Message
            'Include the name of the function in the 2nd paramenter
            '--------------------------------------------------------------
            DisplayError(ex, True)
        Finally
            ' Runs after errors too, so the file handle is always released.
            If objFile IsNot Nothing Then
                objFile.Close()
                objFile.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Returns one line per problem, or an empty string when there is none. A blank RPID is
    ''' reported. Type is checked only when it is filled in, so a blank Type passes. If an exception
    ''' occurs, it is displayed and the warnings gathered so far are returned.
    ''' </summary>
    Private Function PreProcessRP(ByVal Fields() As String, Optional ByVal FromUpdate As Boolean = False) As String

        Dim strWarning As String = ""

        Try
            If String.IsNullOrWhiteSpace(Fields(0)) Then strWarning &= "Missing RPID" & vbCrLf

            If Not String.IsNullOrWhiteSpace(Fields(1)) AndAlso Not IsValidRPType(Fields(1)) Then strWarning &= "Invalid Type" & vbCrLf

        Catch ex As Exception
            'Log and Display Error Message
            'Include the name of the function in the 2nd paramenter
            '--------------------------------------------------------------
            DisplayError(ex, True)
        End Try

        Return strWarning

    End Function

    ''' <summary>
    ''' For each selected row, passes the item's Name as the ID and the combo text as the new Type.
    ''' Because the item already exists, AddTolvRP replaces only those two values and checks the row
    ''' again; the last two array slots stay empty. An empty combo sets Type to blank, which passes
    ''' the check. The combo is cleared afterwards.
    ''' </summary>
    Private Sub butlvImportRPUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butlvImportRPUpdate.Click

        Dim dlgResults As MsgBoxResult = MsgBoxResult.No
        Dim strReplace(3) As String
        Dim objItemX As ListViewItem

        Try

            strReplace(0) = ""
            strReplace(1) = ""
            strReplace(2) = ""
            strReplace(3) = ""

            If lvImportRP.SelectedItems.Count = 0 Then
                MsgBox("No Responsible Parties Selected For Updating", MsgBoxStyle.Information, gMsgTitle)
                Exit Sub
            Else
            End If

            dlgResults = MsgBox("Update Selected Responsible Parties?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, gMsgTitle)

            If dlgResults = MsgBoxResult.Yes Then

                For Each objItemX In lvImportRP.SelectedItems
                    strReplace(0) = objItemX.Name
                    strReplace(1) = combImportRPType.Text
                    Me.AddTolvRP(strReplace, False, Nothing)
                Next
                combImportRPType.SelectedIndex = -1

            Else
            End If

        Catch ex As Exception
            'Log and Display Error Message
            'Include the name of the function in the 2nd paramenter
            '--------------------------------------------------------------
            DisplayError(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Saves every row that has image 0 and no strikeout, reusing one classResponsibleParty object
    ''' throughout. The add-on must be activated first.
    ''' </summary>
    Private Sub butImportRPImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butImportRPImport.Click

        Dim dlgResults As MsgBoxResult = MsgBoxResult.No
        Dim objRP As classResponsibleParty = Nothing
        Dim strKey As String = ""
        Dim objItem As ListViewItem

        Try

            If gActivated = False Then
                MsgBox("Please Contact ElroTia Support regarding activating this Add-On", MsgBoxStyle.Information, gMsgTitle)
                Exit Sub
            End If

            If lvImportRP.Items.Count = 0 Then
                MsgBox("No Responsible Party Records Available For Import", MsgBoxStyle.Information, gMsgTitle)
                Exit Sub
            End If

            dlgResults = MsgBox("Import All Valid Responsible Parties?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, gMsgTitle)

            If dlgResults = MsgBoxResult.Yes Then

                Me.Cursor = Cursors.WaitCursor
                objRP = New classResponsibleParty(gDBConnection)

                For Each objItem In lvImportRP.Items

                    If objItem.ImageIndex = 0 AndAlso _
                        objItem.Font.Strikeout = False Then

                        strKey = LVCtrl.GetlvSubItem(objItem, "RPID")
                        ' When LoadByID leaves mValidRecord False, Add(True) is called first; in
                        ' both cases every field is then set from the row before Save.
                        objRP.LoadByID(strKey)

                        With objRP
                            If objRP.mValidRecord = False Then .Add(True)
                            .RespPartyID = strKey
                            .RespPartyType = LVCtrl.GetlvSubItem(objItem, "Type")
                            .Company = LVCtrl.GetlvSubItem(objItem, "Company")
                            .FirstName = LVCtrl.GetlvSubItem(objItem, "FirstName")
                            .LastName = LVCtrl.GetlvSubItem(objItem, "LastName")
                            .Address = LVCtrl.GetlvSubItem(objItem, "Address")
                            .Address2 = LVCtrl.GetlvSubItem(objItem, "Address2")
                            .City = LVCtrl.GetlvSubItem(objItem, "City")
                            .State = LVCtrl.GetlvSubItem(objItem, "State")
                            .ZipCode = LVCtrl.GetlvSubItem(objItem, "ZipCode")
                            .Email = LVCtrl.GetlvSubItem(objItem, "Email")
                            .Phone = LVCtrl.GetlvSubItem(objItem, "Phone")
                            .Fax = LVCtrl.GetlvSubItem(objItem, "Fax")
                            .Cell = LVCtrl.GetlvSubItem(objItem, "Cell")
                            .Office = LVCtrl.GetlvSubItem(objItem, "Office")
                            .BirthDate = LVCtrl.GetlvSubItem(objItem, "BDay")
                            .SSN = LVCtrl.GetlvSubItem(objItem, "SSN")

                            .Save()
                        End With

                        ' The strikeout marks the row as imported, so a second run skips it. If an
                        ' error stops the loop, the earlier rows are already saved and struck out.
                        objItem.Font = New System.Drawing.Font(objItem.Font, objItem.Font.Style Or Drawing.FontStyle.Strikeout)
                        ' Repaints after each row so the strikeout shows while the loop runs.
                        Application.DoEvents()
                    End If

                Next
                MsgBox("Import Complete", MsgBoxStyle.Information, gMsgTitle)

            Else
            End If

        Catch ex As Exception
            'Log and Display Error Message
            'Include the name of the function in the 2nd paramenter
            '--------------------------------------------------------------
            DisplayError(ex, True)
        Finally
            ' Restores the cursor even when the user answered No or an error occurred.
            Me.Cursor = Cursors.Default
        End Try

    End Sub

#End Region

#Region "Export Clients sub Routines"

    ''' <summary>
    ''' Copies the saved client export settings into the controls; butExportClient_Click writes them
    ''' back before exporting.
    ''' </summary>
    Private Sub LoadtpExportClient()

        Try
            With gUser.SeltaNia
                tbExportFolderClient.Text = .ExportFolderClient
                combExportFormatClient.Text = .ExportFormatClient
                cbAutoOpenClient.Checked = .AutoOpenClient
                cbIncludeInactiveClient.Checked = .IncludeInactiveClient
                cbOnlyEmailClient.Checked = .EmailOnlyClient
            End With

        Catch ex As Exception
            'Log and Display Error Message
            'Include the name of the function in the 2nd paramenter
            '--------------------------------------------------------------
            DisplayError(ex, True)

        End Try

    End Sub

    Private Sub butExportClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butExportClient.Click

        Try

            With gUser.SeltaNia
                .ExportFolderClient = tbExportFolderClient.Text
                .ExportFormatClient = combExportFormatClient.Text
                .AutoOpenClient = cbAutoOpenClient.Checked
                .IncludeInactiveClient = cbIncludeInactiveClient.Checked
                .EmailOnlyClient = cbOnlyEmailClient.Checked
            End With

            ExportClient()

        Catch ex As Exception
            'Log and Display Error Message
            'Include the name of the function in the 2nd paramenter
            '--------------------------------------------------------------
            DisplayError(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Starts the folder picker at the saved export folder, and stores any non-blank choice both in
    ''' the text box and in the settings.
    ''' </summary>
    Private Sub butBrowseClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBrowseFolderClient.Click

        Dim strFolder As String = "", dlgResults As MsgBoxResult = MsgBoxResult.Yes

        Try
            If dlgResults = MsgBoxResult.Yes Then
                strFolder = gUser.SeltaNia.ExportFolderClient
                strFolder = MyUtils.DotNetUtils.SelectFolder("Select Folder To Export To", strFolder, False)
            Else
            End If

            If strFolder.Trim <> "" Then
                tbExportFolderClient.Text = strFolder
                gUser.SeltaNia.ExportFolderClient = strFolder
            Else
            End If

        Catch ex As Exception
            'Log and Display Error Message
            'Include the name of the function in the 2nd paramenter
            '--------------------------------------------------------------
            DisplayError(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Writes a quoted CSV file holding a header row and one row per People record. Every column
    ''' except the last has its embedded quotes doubled; the last column is decrypted with
    ''' DecryptSSN.
    ''' </summary>
    Public Sub ExportClient()

        Dim dlgResults As MsgBoxResult = MsgBoxResult.No
        Dim objCmd As OdbcCommand = Nothing
        Dim objReader As OdbcDataReader = Nothing
        Dim strCommand As String = ""
        Dim strm As StreamWriter = Nothing
        Dim strFolder As String = ""
        Dim strFile As String = ""
        Dim strExportLine As String = ""
        Dim objFields() As Object = Nothing
        Dim objField As Object = Nothing

        Try
            dlgResults = MsgBox("This will export Clients to the selected folder. Continue?", MsgBoxStyle.YesNo, gMsgTitle)

            If dlgResults = MsgBoxResult.Yes Then
                Me.Cursor = Cursors.WaitCursor
                ' A relative path is resolved against the current directory. Empty text makes
                ' GetFullPath throw, and the handler below shows the error.
                strFolder = System.IO.Path.GetFullPath(tbExportFolderClient.Text)
                ' Only a last path segment containing a dot, of a path that is not an existing
                ' folder, is used as the file name, and the folder is the path before it. For the
                ' folder "C:\Exports" the file becomes C:\Exports\BELNEREN_Client_Export.csv.
                strFile = If(Directory.Exists(strFolder), "", System.IO.Path.GetFileName(strFolder))
                If strFile.Contains(".") Then strFolder = System.IO.Path.GetDirectoryName(strFolder)

                ' The folder is never created; it must already exist.
                If Directory.Exists(strFolder) Then
                Else
                    MsgBox("Please specify a valid Export Folder", MsgBoxStyle.Information, gMsgTitle)
                    Exit Sub
                End If

                ' Uses the default name whenever the path supplied no file name.
                If strFile = "" OrElse Not strFile.Contains(".") Then
                    strFile = "BELNEREN_Client_Export.csv"
                End If

                ' Opened here and always closed by CloseConn in Finally.
                gDBConnection.Open()

                ' Column order matters: the write loop treats only the last column, SS, as the
                ' SSN. BirthPlace is exported under the name Email, and the email-only filter
                ' tests that same column.
                strCommand = "Select ID as ClientID, FirstName, MiddleName, LastName, Address, Address2, City, State, ZipCode , Gender, BirthPlace As Email, Phone, Cell As AltPhone, AltPhoneType, BirthDate, SS From People "
                strCommand &= "Where ID > 0 "

                ' Inactive records are left out unless the box is checked.
                If cbIncludeInactiveClient.Checked = False Then
                    strCommand &= "And Active = 1 "
                Else
                End If

                If cbOnlyEmailClient.Checked = True Then
                    strCommand &= "And Birthplace Is Not Null And Birthplace <> ''"
                End If

                strCommand &= "Order By ID "

                'Load Client Columns
                objCmd = New OdbcCommand(strCommand, gDBConnection)
                objReader = objCmd.ExecuteReader


                ' An existing file with the same name is overwritten.
                strm = New StreamWriter(strFolder & "\" & strFile)

                strExportLine = ""

                ' Column 0 of each schema row is the column name, so the header uses the aliases
                ' from the query, such as ClientID and AltPhone.
                For Each objRow As DataRow In objReader.GetSchemaTable.Rows
                    strExportLine &= """" & objRow.Item(0).ToString & ""","
                Next

                'Remove the Trailing comma from the Header record
                strExportLine = strExportLine.Substring(0, strExportLine.Length - 1)

                strm.WriteLine(strExportLine)

                ' Sized once to the column count and reused for every record.
                ReDim objFields(objReader.FieldCount - 1)

                Do While objReader.Read

                    strExportLine = ""

                    objReader.GetValues(objFields)

                    'Build the Export Line enclosing the string fields in quotes to protect against fields containing commas and spaces
                    For i As Int16 = 0 To objFields.Length - 2

                        ' Each value is quoted and its quotes are doubled; for example, Bob "B"
                        ' becomes "Bob ""B""". A database null prints as "".
                        objField = objFields(i)
                        strExportLine &= """" & objField.ToString.Replace("""", """""") & ""","

                    Next

                    'Decrypt the SSN for the Export
                    objField = objFields(objFields.Length - 1)
                    ' The last column gets no trailing comma, and its decrypted text is quoted
                    ' without doubling any quotes.
                    strExportLine &= """" & DecryptSSN(objField.ToString) & """"

                    strm.WriteLine(strExportLine)
                Loop
            Else
            End If

        Catch ex As Exception
            'Log and Display Error Message
            'Include the name of the function in the 2nd paramenter
            '--------------------------------------------------------------
            DisplayError(ex, True)
        Finally
            ' The writer is closed first so the file is complete before it is opened.
            If strm IsNot Nothing Then
                strm.Close()
                strm.Dispose()
            End If
            DisposeObject(objReader)
            DisposeObject(objCmd)
            CloseConn(gDBConnection, False)
            Me.Cursor = Cursors.Default
            ' When the user answered No, strFolder and strFile stay empty, so the check fails.
            ' After a mid-export error, the partly written file still opens.
            If Me.cbAutoOpenClient.Checked AndAlso File.Exists(strFolder & "\" & strFile) Then
                LaunchProcess(strFolder & "\" & strFile, Nothing, False, False, True, Nothing)
            Else
            End If

        End Try

    End Sub

#End Region

#Region "Export Client Contact Info sub Routines"

    ''' <summary>
    ''' Copies the saved client-contact export settings into their controls.
    ''' </summary>
    Private Sub LoadtpExportClientContacts()

        Try
            With gUser.SeltaNia
                tbExportFolderCC.Text = .ExportFolderCC
                combExportFormatCC.Text = .ExportFormatCC
                cbAutoOpenCC.Checked = .AutoOpenCC
                cbIncludeInactiveCC.Checked = .IncludeInactiveCC
                cbOnlyEmailCC.Checked = .EmailOnlyCC
            End With

        Catch ex As Exception
            'Log and Display Error Message
            'Include the name of the function in the 2nd paramenter
            '--------------------------------------------------------------
            DisplayError(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Stores the control values in gUser.SeltaNia before ExportCC runs, matching the client export
    ''' button.
    ''' </summary>
    Private Sub butExportCC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butExportCC.Click

        Try

            With gUser.SeltaNia
                .ExportFolderCC = tbExportFolderCC.Text
                .ExportFormatCC = combExportFormatCC.Text
                .AutoOpenCC = cbAutoOpenCC.Checked
                .IncludeInactiveCC = cbIncludeInactiveCC.Checked
                .EmailOnlyCC = cbOnlyEmailCC.Checked
            End With

            ExportCC()

        Catch ex As Exception
            'Log and Display Error Message
            'Include the name of the function in the 2nd paramenter
            '--------------------------------------------------------------
            DisplayError(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Same flow as the client folder browse, using the client-contact folder setting.
    ''' </summary>
    Private Sub butBrowseCC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBrowseFolderCC.Click

        Dim strFolder As String = "", dlgResults As MsgBoxResult = MsgBoxResult.Yes

        Try
            If dlgResults = MsgBoxResult.Yes Then
                strFolder = gUser.SeltaNia.ExportFolderCC
                strFolder = MyUtils.DotNetUtils.SelectFolder("Select Folder To Export To", strFolder, False)
            Else
            End If

            If strFolder.Trim <> "" Then
                tbExportFolderCC.Text = strFolder
                gUser.SeltaNia.ExportFolderCC = strFolder
            Else
            End If

        Catch ex As Exception
            'Log and Display Error Message
            'Include the name of the function in the 2nd paramenter
            '--------------------------------------------------------------
            DisplayError(ex, True)
        End Try


    End Sub

#End Region

End Class
