' Brings an existing database schema and its stored list-view column layouts up to date, with
' every statement running on the caller's connection and transaction. Update is the only entry
' point: it creates missing tables first, then the list-view setup table, then loads default
' column layouts through one shared classListViewCtrlSetup object, then adds late columns to older
' tables, and last runs data fixes chosen by the incoming schema version. Each step checks before
' it writes: tables are created only when absent, columns only when missing, layouts only when
' their marker column is gone. Every Catch rethrows, so a failure anywhere reaches the caller,
' which holds the transaction.
Imports System.Data.Odbc
Imports SeltaNia.MyUtils
Imports SeltaNia.modDeclarations
Imports SeltaNia.MyReports

Module modDatabaseUpdate
    ''' <summary>
    ''' DBVer is the schema version the database had before this run, and only FixTables reads it.
    ''' The order of the five steps matters: tables and the setup table must exist before layouts
    ''' are written into them, and the data fixes run last, after every table and column is in
    ''' place.
    ''' </summary>
    Friend Sub Update(ByVal DBCon As OdbcConnection, ByVal DBTrans As OdbcTransaction, ByVal DBVer As Decimal)
        Dim objLVCtrl As classListViewCtrlSetup

        objLVCtrl = Nothing
        Try
            ' Creates the version table, the two setting tables and the import tables when they
            ' are missing.
            CreateTables.Create(DBCon, DBTrans, DBVer)

            ' The setup table is created before the object below is built over the same
            ' connection, prefix and transaction, so layout reads and writes have a table to use.
            classListViewCtrlSetup.CreateTable(DBCon, gTablePrefix, DBTrans)

            ' One instance is shared by every layout loader; each loader reloads it with LoadAll
            ' before checking Count, so state left by one loader does not decide the next.
            objLVCtrl = New classListViewCtrlSetup(DBCon, gTablePrefix, DBTrans)
            LoadLVCtrl.Load(objLVCtrl)

            ' Runs after CreateTables, so an Application column is added only to setting and
            ' version tables that already existed without it.
            AlterTables(DBCon, DBTrans)

            ' Passed the pre-update DBVer, so each fix is applied only to databases older than the
            ' version that needs it.
            FixTables.Fix(DBCon, DBTrans, DBVer)

        Catch ex As Exception
            ' Throw with no argument rethrows the same exception with its stack trace intact; no
            ' step inside the transaction is rolled back here.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a fixed '_DE' user row into the bracketed [User] table when no row with that UserID
    ''' exists, so repeated runs add it at most once.
    ''' </summary>
    Private Sub AddUser(ByVal DBCon As OdbcConnection, ByVal DBTrans As OdbcTransaction)
        Dim sTable As String
        Dim dbcmd As OdbcCommand
        Dim sSQL As String
        Dim oRes As Object

        sTable = "[User]"
        ' The UserID is a literal in the SQL text, so the same command is reused below for the
        ' insert by swapping CommandText.
        dbcmd = New OdbcCommand("Select UserID From " & sTable & " Where UserID = '_DE'", DBCon, DBTrans)
        sSQL = ""
        oRes = Nothing
        Try
            oRes = dbcmd.ExecuteScalar()
            ' ExecuteScalar returns Nothing when the query finds no row, and DBNull.Value when the
            ' row's first column is null; both mean the user is treated as missing.
            If oRes Is Nothing OrElse oRes Is DBNull.Value Then
                'UserID,Password, Active, UserRole, ClientAccess
                sSQL = "Insert Into " & sTable & " (UserID, Password, Active, UserRole, ClientAccess ) Values('_DE', '<PASSWORD>', '0', 'Standard', 1)"
                ' Active is stored as '0' and ClientAccess as 1, so the row is created inactive.
                dbcmd.CommandText = sSQL
                dbcmd.ExecuteNonQuery()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Each call adds a missing Application column to one table and fills it; the three tables are
    ''' handled independently and any failure stops the rest.
    ''' </summary>
    Private Sub AlterTables(ByVal DBCon As OdbcConnection, ByVal DBTrans As OdbcTransaction)
        Try
            AlterTableNetSetting(DBCon, DBTrans)
            AlterTableNetUserSetting(DBCon, DBTrans)
            AlterTableNetDBVersion(DBCon, DBTrans)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Table names here are literal and do not use gTablePrefix. When the Application column is
    ''' missing it is added as VarChar(100) and then stamped on every existing row.
    ''' </summary>
    Private Sub AlterTableNetSetting(ByVal DBCon As OdbcConnection, ByVal DBTrans As OdbcTransaction)
        Dim sTable As String
        Dim dbcmd As OdbcCommand

        sTable = "NetSetting"
        dbcmd = Nothing
        Try
            If Not MyODBC.Columns.DoesExist(DBCon, DBTrans, sTable, "Application") Then
                ' Only runs when the column is absent, so a database updated once is not stamped
                ' again with a different product name.
                MyODBC.Columns.Add(DBCon, DBTrans, sTable, "Application", OdbcType.VarChar, False, 100, Nothing)
                ' The Update has no Where clause, so every row in the table receives the same
                ' value.
                dbcmd = New OdbcCommand("Update " & sTable & " Set Application = ?", DBCon, DBTrans)
                ' ODBC parameters bind by position to the ? marker, so the name given here does
                ' not have to match the column; the value is the running application's product
                ' name.
                dbcmd.Parameters.AddWithValue("Application", Application.ProductName)
                dbcmd.ExecuteNonQuery()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as AlterTableNetSetting, applied to NetUserSetting: add the VarChar(100)
    ''' Application column if missing, then stamp all rows with the product name.
    ''' </summary>
    Private Sub AlterTableNetUserSetting(ByVal DBCon As OdbcConnection, ByVal DBTrans As OdbcTransaction)
        Dim sTable As String
        Dim dbcmd As OdbcCommand
        sTable = "NetUserSetting"
        dbcmd = Nothing
        Try
            If Not MyODBC.Columns.DoesExist(DBCon, DBTrans, sTable, "Application") Then
                MyODBC.Columns.Add(DBCon, DBTrans, sTable, "Application", OdbcType.VarChar, False, 100, Nothing)
                dbcmd = New OdbcCommand("Update " & sTable & " Set Application = ?", DBCon, DBTrans)
                dbcmd.Parameters.AddWithValue("Application", Application.ProductName)
                dbcmd.ExecuteNonQuery()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same steps again for NetDBVersion, so the version rows also carry the application's product
    ''' name once the column first appears.
    ''' </summary>
    Private Sub AlterTableNetDBVersion(ByVal DBCon As OdbcConnection, ByVal DBTrans As OdbcTransaction)
        Dim sTable As String
        Dim dbcmd As OdbcCommand
        sTable = "NetDBVersion"
        dbcmd = Nothing
        Try
            If Not MyODBC.Columns.DoesExist(DBCon, DBTrans, sTable, "Application") Then
                MyODBC.Columns.Add(DBCon, DBTrans, sTable, "Application", OdbcType.VarChar, False, 100, Nothing)
                dbcmd = New OdbcCommand("Update " & sTable & " Set Application = ?", DBCon, DBTrans)
                dbcmd.Parameters.AddWithValue("Application", Application.ProductName)
                dbcmd.ExecuteNonQuery()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Creates the tables this update depends on; each creator either builds a whole table or
    ''' leaves an existing one untouched.
    ''' </summary>
    Private Class CreateTables
        Public Shared Sub Create(ByVal DBCon As OdbcConnection, ByVal DBTrans As OdbcTransaction, ByVal DBVer As Decimal)
            Try
                ' The class helpers take gTablePrefix as their table name base, unlike the import
                ' tables below, which use fixed names.
                classDBVersion.CreateTable(DBCon, gTablePrefix, DBTrans)
                classSetting.CreateTable(DBCon, gTablePrefix, DBTrans)
                ' The same setting-table layout is created a second time under the prefix plus
                ' "User", giving a separate table for per-user settings.
                classSetting.CreateTable(DBCon, gTablePrefix & "User", DBTrans)

                ' Import file records are created before import activity records; the activity
                ' table carries a DEImportFileUID column indexed for lookup.
                CreateDEImportFile(DBCon, DBTrans)
                CreateDEImportActivity(DBCon, DBTrans)
            Catch ex As Exception
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Builds DEImportFile in stages when it is missing: a one-column table, then each further
        ''' column through MyODBC.Columns.Add, then the primary key and a lookup index. An existing
        ''' table is skipped entirely, so columns added here later would not reach older databases
        ''' unless added outside the existence check.
        ''' </summary>
        Private Shared Sub CreateDEImportFile(ByVal DBCon As OdbcConnection, ByVal DBTrans As OdbcTransaction)
            Dim sTable As String
            Dim dbcmd As OdbcCommand
            Dim sSQL As String
            Dim sIndexSQL As String

            sTable = "DEImportFile"
            dbcmd = New OdbcCommand("", DBCon, DBTrans)
            sSQL = ""
            Try
                ' The whole build sits inside this check, which keeps reruns from failing on a
                ' table that already exists.
                If Not MyODBC.Tables.DoesExist(DBCon, DBTrans, sTable, False) Then
                    ' The table starts with only UniqueID, declared Not Null so it can become the
                    ' primary key after the other columns are in.
                    sSQL = "Create Table [" & sTable & "] ([UniqueID] VarChar (50) Not Null)"
                    dbcmd.CommandText = sSQL
                    dbcmd.ExecuteNonQuery()

                    ' The size argument is the column length for VarChar columns; fixed-size types
                    ' such as DateTime, Int and SmallInt pass -1.
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "FileType", OdbcType.VarChar, False, 50, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "Format", OdbcType.VarChar, False, 50, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "FileName", OdbcType.VarChar, False, 250, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "FileCreatedDate", OdbcType.DateTime, False, -1, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "RecordsImported", OdbcType.Int, False, -1, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "RecordsAdded", OdbcType.Int, False, -1, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "Active", OdbcType.SmallInt, False, -1, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "EnteredDate", OdbcType.DateTime, False, -1, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "EnteredUserID", OdbcType.VarChar, False, 50, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "ModifiedDate", OdbcType.DateTime, False, -1, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "ModifiedUserID", OdbcType.VarChar, False, 50, Nothing)

                    ' The key is added after all columns, named PK_ plus the table name, giving
                    ' PK_DEImportFile here.
                    sSQL = "ALTER TABLE [" & sTable & "] ADD CONSTRAINT PK_" & sTable & " PRIMARY KEY (UniqueID)"
                    dbcmd.CommandText = sSQL
                    dbcmd.ExecuteNonQuery()

                    ' A composite index on file name and file date, named IDX01_DEImportFile.
                    sIndexSQL = "Create Index IDX01_" & sTable & " On [" & sTable & "] (FileName, FileCreatedDate)"
                    dbcmd.CommandText = sIndexSQL
                    dbcmd.ExecuteNonQuery()
                End If
            Catch ex As Exception
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Builds DEImportActivity the same staged way as DEImportFile when missing, then adds
        ''' ImportUID on every run, whether or not the table was just created.
        ''' </summary>
        Private Shared Sub CreateDEImportActivity(ByVal DBCon As OdbcConnection, ByVal DBTrans As OdbcTransaction)
            Dim sTable As String
            Dim dbcmd As OdbcCommand
            Dim sSQL As String
            Dim sIndexSQL As String

            sTable = "DEImportActivity"
            dbcmd = New OdbcCommand("", DBCon, DBTrans)
            sSQL = ""
            Try
                If Not MyODBC.Tables.DoesExist(DBCon, DBTrans, sTable, False) Then
                    sSQL = "Create Table [" & sTable & "] ([UniqueID] VarChar (50) Not Null)"
                    dbcmd.CommandText = sSQL
                    dbcmd.ExecuteNonQuery()

                    ' Indexed below as IDX02, so activity rows can be found by this value.
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "DEImportFileUID", OdbcType.VarChar, False, 50, Nothing)
                    ' Client, provider, activity and amount fields are all VarChar(250), so
                    ' imported values are kept as text rather than as numbers.
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "ClientID", OdbcType.VarChar, False, 250, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "ClientFirst", OdbcType.VarChar, False, 250, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "ClientMiddle", OdbcType.VarChar, False, 250, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "ClientLast", OdbcType.VarChar, False, 250, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "ProviderID", OdbcType.VarChar, False, 250, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "ActivityDate", OdbcType.DateTime, False, -1, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "StartTime", OdbcType.DateTime, False, -1, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "EndTime", OdbcType.DateTime, False, -1, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "ActivityID", OdbcType.VarChar, False, 250, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "ActivityAmount", OdbcType.VarChar, False, 250, Nothing)
                    ' Text columns pass 0 for size, unlike the -1 used for fixed-size types.
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "ExternalNote", OdbcType.Text, False, 0, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "InternalNote", OdbcType.Text, False, 0, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "ImportErrors", OdbcType.Text, False, 0, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "AddedDate", OdbcType.DateTime, False, -1, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "Active", OdbcType.SmallInt, False, -1, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "EnteredDate", OdbcType.DateTime, False, -1, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "EnteredUserID", OdbcType.VarChar, False, 50, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "ModifiedDate", OdbcType.DateTime, False, -1, Nothing)
                    MyODBC.Columns.Add(DBCon, DBTrans, sTable, "ModifiedUserID", OdbcType.VarChar, False, 50, Nothing)

                    sSQL = "ALTER TABLE [" & sTable & "] ADD CONSTRAINT PK_" & sTable & " PRIMARY KEY (UniqueID)"
                    dbcmd.CommandText = sSQL
                    dbcmd.ExecuteNonQuery()

                    ' Indexes AddedDate as IDX01_DEImportActivity.
                    sIndexSQL = "Create Index IDX01_" & sTable & " On [" & sTable & "] ([AddedDate])"
                    dbcmd.CommandText = sIndexSQL
                    dbcmd.ExecuteNonQuery()

                    ' The second index uses the IDX02_ prefix so its name differs from the first
                    ' on the same table.
                    sIndexSQL = "Create Index IDX02_" & sTable & " On [" & sTable & "] ([DEImportFileUID])"
                    dbcmd.CommandText = sIndexSQL
                    dbcmd.ExecuteNonQuery()
                End If
                ' Outside the existence check, so tables created by earlier runs also receive
                ' ImportUID; the SoftMimo layouts below key their first column on it.
                MyODBC.Columns.Add(DBCon, DBTrans, sTable, "ImportUID", OdbcType.VarChar, False, 50, Nothing)
            Catch ex As Exception
                Throw
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Writes default column layouts into the setup table through the shared classListViewCtrlSetup
    ''' object; each loader rewrites its layout only when that layout is empty or lacks its marker
    ''' column.
    ''' </summary>
    Private Class LoadLVCtrl
        ''' <summary>
        ''' The loaders are independent and run in a fixed order; an exception in one stops the
        ''' rest, because each rethrows.
        ''' </summary>
        Public Shared Sub Load(ByVal LVCtrlCls As classListViewCtrlSetup)
            Try
                LoadImportActivityCSVGeneric(LVCtrlCls)
                LoadImportActivityBizLog(LVCtrlCls)
                LoadImportActivityCashBookSoftMimo(LVCtrlCls)
                LoadImportActivityTimeTrackerSoftMimo(LVCtrlCls)
                LoadImportActivityWriteOff(LVCtrlCls)
                LoadImportActivityCashBookMileageSoftMimo(LVCtrlCls)
                LoadDashboardAgingStandard(LVCtrlCls)
                LoadDashboardTotals(LVCtrlCls)
                LoadImportActivityChromata(LVCtrlCls)
                LoadImportGeneralContact(LVCtrlCls)
                LoadImportRP(LVCtrlCls)
            Catch ex As Exception
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Default import layout for generic CSV files. The column keys match DEImportActivity's
        ''' column names, and each is added with False as the last argument.
        ''' </summary>
        Private Shared Sub LoadImportActivityCSVGeneric(ByVal LVCtrlCls As classListViewCtrlSetup)
            Dim LVType As MyListViewControl = MyListViewControl.ImportActivity
            Dim iDisplayRow As Integer = 0
            Dim lvName As String = "CSV (Generic)"
            Dim lvSourceName As String = "_CSV (Generic)"

            Try
                With LVCtrlCls
                    'Add delete first before checking .count (count =0 - false) (count > 0 true) (can be active (true) or deleted (false))
                    'but, also, will recover by default setting
                    .LoadAll(LVType, lvName)
                    ' ClientID is the marker: a stored layout with no rows, or one whose rows lack
                    ' ColumnName "ClientID", is treated as outdated. With Count = 0 the OrElse
                    ' short-circuits and GetByValue is not called.
                    If .Count = 0 OrElse Not .GetByValue("ColumnName", "ClientID") Then
                        ' Clears the named layout before adding, so a partial or outdated set is
                        ' replaced rather than merged with the new rows.
                        .DeleteAll(LVType, lvName)

                        ' iDisplayRow stays 0 for every column in every loader; each column
                        ' differs by key, header, width and alignment.
                        .Add("ClientID", "Client ID", 100, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)
                        .Add("ClientFirst", "Client First", 105, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)
                        .Add("ClientMiddle", "Client Middle", 105, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)
                        .Add("ClientLast", "Client Last", 105, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)
                        .Add("ProviderID", "Provider ID", 105, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)
                        .Add("ActivityDate", "Activity Date", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)
                        .Add("StartTime", "Start Time", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)
                        .Add("EndTime", "End Time", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)
                        .Add("ActivityID", "Activity ID", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)
                        .Add("ActivityAmount", "Amount", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)
                        .Add("ExternalNote", "External Note", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)
                        .Add("InternalNote", "Internal Note", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)

                        ' The underscore-prefixed copy is cleared first, then the layout just
                        ' written is reloaded and passed to CopyToUser under that name, so the
                        ' copy follows the new defaults.
                        .DeleteAll(LVType, lvSourceName)
                        .LoadAll(LVType, lvName)
                        .CopyToUser(lvSourceName)
                    End If
                End With
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Layout for BizLog call records; source fields are mapped onto shared keys where
        ''' DEImportActivity has a column, and extra fields such as CallNumber, Reason and
        ''' VoiceFileName keep their own keys.
        ''' </summary>
        Private Shared Sub LoadImportActivityBizLog(ByVal LVCtrlCls As classListViewCtrlSetup)
            Dim LVType As MyListViewControl = MyListViewControl.ImportActivity
            Dim iDisplayRow As Integer = 0
            Dim lvName As String = "BizLog"
            Dim lvSourceName As String = "_BizLog"

            Try
                With LVCtrlCls
                    'Add delete first before checking .count (count =0 - false) (count > 0 true) (can be active (true) or deleted (false))
                    'but, also, will recover by default setting
                    .LoadAll(LVType, lvName)
                    ' ActivityDate is the marker here, so a stored BizLog layout without that key
                    ' is rebuilt.
                    If .Count = 0 OrElse Not .GetByValue("ColumnName", "ActivityDate") Then
                        .DeleteAll(LVType, lvName)

                        ' The key ActivityDate is shown with the source's own header, Call Date;
                        ' the key is what ties the column to data, the header is only its label.
                        .Add("ActivityDate", "Call Date", 100, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("CallNumber", "Call Number", 105, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("CallType", "Call Type", 105, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        ' The call duration lands in the ActivityAmount key, which
                        ' DEImportActivity stores as VarChar(250) text.
                        .Add("ActivityAmount", "Duration", 105, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("Reason", "Reason", 105, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("ClientLast", "Client", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("ExternalNote", "Notes", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("InternalNote", "Subject", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("Matter", "Matter", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("RawDate", "Raw Date", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("VoiceFileName", "Voice Filename", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)

                        ' These three columns differ from the ones above only in the last
                        ' argument, passed False instead of True.
                        .Add("ClientID", "Client ID", 100, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)
                        .Add("ProviderID", "Provider ID", 105, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)
                        .Add("ActivityID", "Activity ID", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)

                        .DeleteAll(LVType, lvSourceName)
                        .LoadAll(LVType, lvName)
                        .CopyToUser(lvSourceName)
                    End If
                End With
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Layout for SoftMimo CashBook exports; the transaction id is keyed as ImportUID, the
        ''' column added to DEImportActivity on every update.
        ''' </summary>
        Private Shared Sub LoadImportActivityCashBookSoftMimo(ByVal LVCtrlCls As classListViewCtrlSetup)
            Dim LVType As MyListViewControl = MyListViewControl.ImportActivity
            Dim iDisplayRow As Integer = 0
            Dim lvName As String = "CashBook (SoftMimo)"
            Dim lvSourceName As String = "_CashBook (SoftMimo)"

            Try
                With LVCtrlCls
                    'Add delete first before checking .count (count =0 - false) (count > 0 true) (can be active (true) or deleted (false))
                    'but, also, will recover by default setting
                    .LoadAll(LVType, lvName)
                    ' ImportUID is the marker, so a CashBook layout written before that key
                    ' existed is replaced on the next update.
                    If .Count = 0 OrElse Not .GetByValue("ColumnName", "ImportUID") Then
                        .DeleteAll(LVType, lvName)

                        .Add("ImportUID", "Transaction ID", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("IncomeCategory", "Income Category", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("ExpenseCategory", "Expense Category", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        ' The transaction value is mapped to ActivityAmount, and the account name
                        ' below to ClientLast.
                        .Add("ActivityAmount", "Value", 105, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("Type", "Type", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("Payer", "Payer", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("Payee", "Payee", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("ClientLast", "Account", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("ActivityDate", "Date", 100, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("Time", "Time", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("ExternalNote", "Remarks", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)

                        .Add("ClientID", "Client ID", 100, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)
                        .Add("ProviderID", "Provider ID", 105, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)
                        .Add("ActivityID", "Activity ID", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)

                        .DeleteAll(LVType, lvSourceName)
                        .LoadAll(LVType, lvName)
                        .CopyToUser(lvSourceName)
                    End If
                End With
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Layout for SoftMimo TimeTracker exports, also keyed on ImportUID; working hours map to
        ''' ActivityAmount and the start time to ActivityDate.
        ''' </summary>
        Private Shared Sub LoadImportActivityTimeTrackerSoftMimo(ByVal LVCtrlCls As classListViewCtrlSetup)
            Dim LVType As MyListViewControl = MyListViewControl.ImportActivity
            Dim iDisplayRow As Integer = 0
            Dim lvName As String = "TimeTracker (SoftMimo)"
            Dim lvSourceName As String = "_TimeTracker (SoftMimo)"

            Try
                With LVCtrlCls
                    'Add delete first before checking .count (count =0 - false) (count > 0 true) (can be active (true) or deleted (false))
                    'but, also, will recover by default setting
                    .LoadAll(LVType, lvName)
                    If .Count = 0 OrElse Not .GetByValue("ColumnName", "ImportUID") Then
                        .DeleteAll(LVType, lvName)

                        .Add("ImportUID", "Time ID", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("ClientLast", "Client", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("Project", "Project", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        ' Task maps to ActivityID and, unlike its neighbours, is added with False
                        ' as the last argument.
                        .Add("ActivityID", "Task", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)
                        .Add("BreakHours", "Break Hours", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("ActivityAmount", "Working Hours", 105, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("HourlyRate", "Hourly Rate", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("Amount", "Amount", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("TimeType", "Time Type", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("ActivityDate", "Start Time", 100, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("EndTime", "End Time", 105, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("ExternalNote", "Notes", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)

                        .Add("ClientID", "Client ID", 100, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)
                        .Add("ProviderID", "Provider ID", 105, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)

                        .DeleteAll(LVType, lvSourceName)
                        .LoadAll(LVType, lvName)
                        .CopyToUser(lvSourceName)
                    End If
                End With
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Write-off layout, checked against the current user's stored layout through gUserID but
        ''' rebuilt under "_allusers" with an empty layout name, and with no copy step afterward.
        ''' </summary>
        Private Shared Sub LoadImportActivityWriteOff(ByVal LVCtrlCls As classListViewCtrlSetup)
            Dim LVType As MyListViewControl = MyListViewControl.ActivityWriteOff
            Dim iDisplayRow As Integer = 0
            Try
                With LVCtrlCls
                    'Add delete first before checking .count (count =0 - false) (count > 0 true) (can be active (true) or deleted (false))
                    'but, also, will recover by default setting
                    .LoadAll(LVType, gUserID)
                    ' Price is the marker; when the user's layout has no Price column, the shared
                    ' "_allusers" set is cleared and rewritten.
                    If .Count = 0 OrElse Not .GetByValue("ColumnName", "Price") Then
                        .DeleteAll(LVType, "_allusers")

                        ' An empty string is passed as the layout name, unlike the import loaders,
                        ' which pass lvName.
                        .Add("Client", "Client", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("ActivityDate", "Activity Date", 100, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("ActivityStarted", "Started", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("ActivityEnded", "Ended", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("CareProviderID", "Provider ID", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", False)
                        .Add("ActivityID", "Activity ID", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", False)
                        .Add("Units", "Units", 40, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", False)
                        .Add("Rate", "Rate", 60, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", False)
                        .Add("Price", "Price", 60, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", False)
                        .Add("Minutes", "Minutes", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", False)
                        ' NewMinutes and NewFee sit next to Minutes and Fee and take True as the
                        ' last argument, while the original values take False.
                        .Add("NewMinutes", "New Minutes", 80, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("Fee", "Fee", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", False)
                        .Add("NewFee", "New Fee", 80, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                    End If
                End With
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Layout for SoftMimo CashBook mileage exports, again keyed on ImportUID; mileage maps to
        ''' ActivityAmount, the account to ClientLast, the start date to ActivityDate and the stop
        ''' time to EndTime.
        ''' </summary>
        Private Shared Sub LoadImportActivityCashBookMileageSoftMimo(ByVal LVCtrlCls As classListViewCtrlSetup)
            Dim LVType As MyListViewControl = MyListViewControl.ImportActivity
            Dim iDisplayRow As Integer = 0
            Dim lvName As String = "CashBook Mileage (SoftMimo)"
            Dim lvSourceName As String = "_CashBook Mileage (SoftMimo)"

            Try
                With LVCtrlCls
                    'Add delete first before checking .count (count =0 - false) (count > 0 true) (can be active (true) or deleted (false))
                    'but, also, will recover by default setting
                    .LoadAll(LVType, lvName)
                    If .Count = 0 OrElse Not .GetByValue("ColumnName", "ImportUID") Then
                        .DeleteAll(LVType, lvName)

                        .Add("ImportUID", "Trip ID", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("Vehicle", "Vehicle", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("TripStartOdometer", "Start Odometer", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("TripStopOdometer", "Stop Odometer", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("ActivityAmount", "Mileage", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("ReimbursementRate", "Reimbursement Rate", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("FuelToll", "Fuel Toll", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("ReimbursementValue", "Reimbursement Value", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("TripType", "Trip Type", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("ClientLast", "Account", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("ActivityDate", "Start Date", 100, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        ' The trip start and stop times take False as the last argument, while the
                        ' other trip fields take True.
                        .Add("TripStartTime", "Start Time", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)
                        .Add("TripStopDate", "Stop Date", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("EndTime", "Stop Time", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)
                        .Add("Payer", "Payer", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("Itinerary", "Itinerary", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("InternalNote", "Note", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)

                        .Add("ClientID", "Client ID", 100, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)
                        .Add("ProviderID", "Provider ID", 105, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)
                        .Add("ActivityID", "Activity ID", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)

                        .DeleteAll(LVType, lvSourceName)
                        .LoadAll(LVType, lvName)
                        .CopyToUser(lvSourceName)
                    End If
                End With
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Standard aging layout for the dashboard: a Description column followed by right-aligned
        ''' buckets and a total.
        ''' </summary>
        Private Shared Sub LoadDashboardAgingStandard(ByVal LVCtrlCls As classListViewCtrlSetup)
            Dim LVType As MyListViewControl = MyListViewControl.DashboardAging
            Dim iDisplayRow As Integer = 0
            Dim lvName As String = "Standard"
            Dim lvSourceName As String = "_Standard"

            Try
                With LVCtrlCls
                    'Add delete first before checking .count (count =0 - false) (count > 0 true) (can be active (true) or deleted (false))
                    'but, also, will recover by default setting
                    .LoadAll(LVType, lvName)
                    ' The N/A bucket is the marker, so a stored aging layout lacking it is rebuilt
                    ' in full.
                    If .Count = 0 OrElse Not .GetByValue("ColumnName", "N/A") Then
                        .DeleteAll(LVType, lvName)

                        .Add("Description", "Description", 100, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("N/A", "N/A", 90, iDisplayRow, LVType, HorizontalAlignment.Right, True, True, "", lvName, True)
                        .Add("0-30", "0-30", 90, iDisplayRow, LVType, HorizontalAlignment.Right, True, True, "", lvName, True)
                        .Add("31-60", "31-60", 90, iDisplayRow, LVType, HorizontalAlignment.Right, True, True, "", lvName, True)
                        .Add("61-90", "61-90", 90, iDisplayRow, LVType, HorizontalAlignment.Right, True, True, "", lvName, True)
                        .Add("91-120", "91-120", 90, iDisplayRow, LVType, HorizontalAlignment.Right, True, True, "", lvName, True)
                        ' The key is ">120" while the header shows "> 120" with a space; code that
                        ' looks up this column must use the key.
                        .Add(">120", "> 120", 90, iDisplayRow, LVType, HorizontalAlignment.Right, True, True, "", lvName, True)
                        .Add("Total", "Total", 90, iDisplayRow, LVType, HorizontalAlignment.Right, True, True, "", lvName, True)

                        .DeleteAll(LVType, lvSourceName)
                        .LoadAll(LVType, lvName)
                        .CopyToUser(lvSourceName)
                    End If
                End With
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Dashboard totals layout, handled like the write-off layout: checked for the current
        ''' user, rebuilt under "_allusers" with an empty layout name and no copy step.
        ''' </summary>
        Private Shared Sub LoadDashboardTotals(ByVal LVCtrlCls As classListViewCtrlSetup)
            Dim LVType As MyListViewControl = MyListViewControl.DashboardTotals
            Dim iDisplayRow As Integer = 0
            Try
                With LVCtrlCls
                    'Add delete first before checking .count (count =0 - false) (count > 0 true) (can be active (true) or deleted (false))
                    'but, also, will recover by default setting
                    .LoadAll(LVType, gUserID)
                    ' Description is the marker; a totals layout without it is cleared and
                    ' rewritten as Description plus four right-aligned amount columns.
                    If .Count = 0 OrElse Not .GetByValue("ColumnName", "Description") Then
                        .DeleteAll(LVType, "_allusers")

                        .Add("Description", "Description", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("Fees", "Fees", 90, iDisplayRow, LVType, HorizontalAlignment.Right, True, True, "", "", True)
                        .Add("Payments", "Payments", 90, iDisplayRow, LVType, HorizontalAlignment.Right, True, True, "", "", True)
                        .Add("WriteOffs", "WriteOffs", 90, iDisplayRow, LVType, HorizontalAlignment.Right, True, True, "", "", True)
                        .Add("Balance", "Balance", 90, iDisplayRow, LVType, HorizontalAlignment.Right, True, True, "", "", True)
                    End If
                End With
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Layout for Chromata exports; the day maps to ActivityDate, the annotation to
        ''' ExternalNote and minutes to ActivityAmount, while Activity and Hours keep their own
        ''' keys.
        ''' </summary>
        Private Shared Sub LoadImportActivityChromata(ByVal LVCtrlCls As classListViewCtrlSetup)
            Dim LVType As MyListViewControl = MyListViewControl.ImportActivity
            Dim iDisplayRow As Integer = 0
            Dim lvName As String = "Chromata"
            Dim lvSourceName As String = "_Chromata"

            Try
                With LVCtrlCls
                    'Add delete first before checking .count (count =0 - false) (count > 0 true) (can be active (true) or deleted (false))
                    'but, also, will recover by default setting
                    .LoadAll(LVType, lvName)
                    ' ActivityDate is the marker, the same key used by the BizLog layout, but each
                    ' layout is loaded under its own name so the checks do not mix.
                    If .Count = 0 OrElse Not .GetByValue("ColumnName", "ActivityDate") Then
                        .DeleteAll(LVType, lvName)

                        .Add("ActivityDate", "Day", 100, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("ClientLast", "Client", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("Project", "Project", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("ExternalNote", "Annotation", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("Activity", "Activity", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("Hours", "Hours", 50, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)
                        .Add("ActivityAmount", "Minutes", 105, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, True)

                        .Add("ClientID", "Client ID", 100, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)
                        .Add("ProviderID", "Provider ID", 105, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)
                        .Add("ActivityID", "Activity ID", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", lvName, False)

                        .DeleteAll(LVType, lvSourceName)
                        .LoadAll(LVType, lvName)
                        .CopyToUser(lvSourceName)
                    End If
                End With
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Contact list layout, per-user check against gUserID with the rebuild written to
        ''' "_allusers" and an empty layout name, like the other user-level loaders.
        ''' </summary>
        Private Shared Sub LoadImportGeneralContact(ByVal LVCtrlCls As classListViewCtrlSetup)
            Dim LVType As MyListViewControl = MyListViewControl.GeneralContact
            Dim iDisplayRow As Integer = 0
            Try
                With LVCtrlCls
                    'Add delete first before checking .count (count =0 - false) (count > 0 true) (can be active (true) or deleted (false))
                    'but, also, will recover by default setting
                    .LoadAll(LVType, gUserID)
                    ' PhoneExt is the marker, so a contact layout lacking the phone extension
                    ' column is rebuilt with the whole set, including OtherExt.
                    If .Count = 0 OrElse Not .GetByValue("ColumnName", "PhoneExt") Then
                        .DeleteAll(LVType, "_allusers")

                        .Add("Category", "Category", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("Type", "Type", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("GCID", "GCID", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("Company", "Company", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("FirstName", "FirstName", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("LastName", "LastName", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("Address", "Address", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("Address2", "Address2", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("City", "City", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("State", "State", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("ZipCode", "ZipCode", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("Email", "Email", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("Phone", "Phone", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("PhoneExt", "PhoneExt", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("Fax", "Fax", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("Other", "Other", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("OtherExt", "OtherExt", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("Cell", "Cell", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                    End If
                End With
            Catch e As Exception
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Layout for the ResponsibleParty list, following the same per-user check and "_allusers"
        ''' rebuild as the contact layout, with RPID as its first column.
        ''' </summary>
        Private Shared Sub LoadImportRP(ByVal LVCtrlCls As classListViewCtrlSetup)
            Dim LVType As MyListViewControl = MyListViewControl.ResponsibleParty
            Dim iDisplayRow As Integer = 0
            Try
                With LVCtrlCls
                    'Add delete first before checking .count (count =0 - false) (count > 0 true) (can be active (true) or deleted (false))
                    'but, also, will recover by default setting
                    .LoadAll(LVType, gUserID)
                    ' RPID is the marker; a stored layout without it is cleared and all seventeen
                    ' columns are added again.
                    If .Count = 0 OrElse Not .GetByValue("ColumnName", "RPID") Then
                        .DeleteAll(LVType, "_allusers")

                        .Add("RPID", "RPID", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("Type", "Type", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("Company", "Company", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("FirstName", "FirstName", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("LastName", "LastName", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("Address", "Address", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("Address2", "Address2", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("City", "City", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("State", "State", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("ZipCode", "ZipCode", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("Email", "Email", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("Phone", "Phone", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("Fax", "Fax", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("Cell", "Cell", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("Office", "Office", 130, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("BDay", "BDay", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                        .Add("SSN", "SSN", 90, iDisplayRow, LVType, HorizontalAlignment.Left, True, True, "", "", True)
                    End If
                End With
            Catch e As Exception
                Throw
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Holds data fixes keyed to the schema version before this update; it runs after all tables
    ''' and columns exist.
    ''' </summary>
    Private Class FixTables
        ''' <summary>
        ''' Fixes run in sequence, and a failure in one stops the update through the rethrow.
        ''' </summary>
        Public Shared Sub Fix(ByVal DBCon As OdbcConnection, ByVal DBTrans As OdbcTransaction, ByVal DBVer As Decimal)
            Try
                FixActivityLog(DBCon, DBTrans, DBVer)
            Catch ex As Exception
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' Fills the two note flags on ActivityLog rows whose HasExternalNote is null, but only for
        ''' databases older than version 1.11.
        ''' </summary>
        Private Shared Sub FixActivityLog(ByVal DBCon As OdbcConnection, ByVal DBTrans As OdbcTransaction, ByVal DBVer As Decimal)
            Dim dbcmd As OdbcCommand = Nothing
            Try
                ' DBVer is Decimal, so 1.1 counts as less than 1.11 and the fix runs, while 1.11
                ' and 1.2 skip it.
                If DBVer < 1.11 Then
                    ' Only rows with a null HasExternalNote change, so running it again finds
                    ' nothing to update; those rows get HasInternalNote = 1 and HasExternalNote =
                    ' 0.
                    dbcmd = New OdbcCommand("Update ActivityLog Set HasInternalNote = 1, HasExternalNote = 0 Where HasExternalNote Is Null", DBCon, DBTrans)
                    dbcmd.ExecuteNonQuery()
                End If
            Catch ex As Exception
                Throw
            End Try
        End Sub
    End Class
End Module
