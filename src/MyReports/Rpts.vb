' Turns a saved report setup into a finished Crystal Reports document, and creates the database
' tables that hold those setups. Print loads the report file and points every table at the chosen
' SQL Server database or Access file through SetConnectionInfo. It then builds the record
' selection from the search ListView (Utils.SetReportSelection and CreateSelectionString) and the
' groups and sorts from the sort ListView (Utils.SetReportSorting), and sends the result to email,
' the viewer or the printer. The two ListViews act as the data model: SetuplvSearch and
' SetuplvSort define column keys that the builders read back with GetlvSubItem. Tables creates the
' schema inside the caller's transaction.
Imports SeltaNia.MyUtils
Imports SeltaNia.MyUtils.General
Imports SeltaNia.MyUtils.LVCtrl
Imports SeltaNia.MyUtils.MyODBC
Imports SeltaNia.MyUtils.OdbcSQL
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportAppServer.DataDefModel
Imports CrystalDecisions.Shared
Imports System.Data.Odbc

Namespace MyReports
''' <summary>
''' Holds only Shared members plus two private nested helper classes, so it is used without creating
''' an instance.
''' </summary>
Public Class Rpts

    ''' <summary>
    ''' Callback that Print invokes after the common PreparedBy and SummaryOnly formulas are set and
    ''' before any selection is applied, so a caller can fill report-specific formulas or override
    ''' the common ones. Nothing ever passes it a subreport.
    ''' </summary>
    Public Delegate Sub SetReportFormulas(ByVal ReportDoc As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal ReportCls As MyReports.classReport)
    ''' <summary>
    ''' Callback that Print invokes after the main report's selection formula is final and before
    ''' grouping and sorting, so it sees and can extend or replace the finished
    ''' RecordSelectionFormula.
    ''' </summary>
    Public Delegate Sub SetReportSelection(ByVal ReportDoc As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal ReportCls As MyReports.classReport)

    ''' <summary>
    ''' Creates the five report tables in a fixed order on one connection and transaction. Each
    ''' creator skips a table that already exists, so calling this again is harmless. Any failure is
    ''' rethrown, leaving the caller to commit or roll back the transaction.
    ''' </summary>
    Public Shared Sub CreateTables(ByVal DBCon As System.Data.Odbc.OdbcConnection, ByVal TablePrefix As String, ByVal DBTrans As System.Data.Odbc.OdbcTransaction)
        Try
            Tables.CreateTableReport(DBCon, DBTrans, TablePrefix)
            Tables.CreateTableReportSetup(DBCon, DBTrans, TablePrefix)
            Tables.CreateTableReportSetupSearch(DBCon, DBTrans, TablePrefix)
            Tables.CreateTableReportSetupSort(DBCon, DBTrans, TablePrefix)
            Tables.CreateTableReportSearchField(DBCon, DBTrans, TablePrefix)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Runs the date-value cleanup in Tables.FixSpecialDateValues on the caller's connection and
    ''' transaction.
    ''' </summary>
    Public Shared Sub FixTables(ByVal DBCon As System.Data.Odbc.OdbcConnection, ByVal DBTrans As System.Data.Odbc.OdbcTransaction)
        Try
            Tables.FixSpecialDateValues(DBCon, DBTrans)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Prints a stored setup by its UID. It builds two ListViews that are never shown, fills them
    ''' from the setup's saved searches and sorts, and passes them to the ListView-based Print
    ''' overload.
    ''' </summary>
    Friend Shared Sub Print(ByVal ServerName As String, ByVal DatabaseName As String, ByVal DBUserID As String, ByVal DBUserPWD As String, ByVal DBConn As System.Data.Odbc.OdbcConnection, ByVal Destination As Destination, ByVal RptCls As MyReports.classReport, ByVal ReportSetupUID As String, ByVal SetRptFormulas As MyReports.Rpts.SetReportFormulas, ByVal SetRptSelection As MyReports.Rpts.SetReportSelection, Optional ByVal UserName As String = "", Optional ByVal ExportFileName As String = "", Optional ByVal EmailAddress As String() = Nothing, Optional ByRef ExcludeDBName As String = "")
        Dim lvSort As New ListView
        Dim lvSearch As New ListView
        Try
            ' The column layouts must be created before loading, because AddTolvSearch and
            ' AddTolvSorts size each new item from the ListView's columns and the builders later
            ' read cells by these column keys.
            SetuplvSearch(lvSearch)
            SetuplvSort(lvSort)
            RptCls.Setups.LoadByUID(ReportSetupUID, False)
            LoadSetuplvSortAndlvSearch(lvSearch, lvSort, RptCls.Setups)
            ' Search is passed as "", but the other overload only uses it when LVSearch is
            ' Nothing, which never happens here.
            Print(ServerName, DatabaseName, DBUserID, DBUserPWD, DBConn, Destination, RptCls, lvSort, lvSearch, SetRptFormulas, SetRptSelection, "", UserName, ExportFileName, EmailAddress, ExcludeDBName)
        Catch ex As Exception
            ' The failure is recognized only by this message text. When it matches, the user is
            ' offered the report runtime installer instead of an error dialog.
            If ex.Message.Contains("Could not load file or assembly") Then
                ReportEngine()
            Else
                DisplayError(ex, Nothing, True, False)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Re-points every table of Report, and of its subreports, at the target database. It builds an
    ''' OLE DB (ADO) property bag for either an Access file or a SQL Server catalog, wraps it in
    ''' logon properties, and assigns the resulting ConnectionInfo to a cloned copy of each table
    ''' before calling SetTableLocation. Print calls this once for the main report and again for
    ''' each subreport document.
    ''' </summary>
    Private Shared Sub SetConnectionInfo(ByVal Report As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal UserID As String, ByVal Password As String, ByVal Server As String, ByVal Database As String, ByVal ExcludeDBNames As String, ByVal IsAccessDB As Boolean)

        Dim CurrentConnectionInfo As New PropertyBag
        Dim CurrentLogonProperties As New PropertyBag
        Dim MyConnectionInfo As New CrystalDecisions.ReportAppServer.DataDefModel.ConnectionInfo
        Dim NewTable As CrystalDecisions.ReportAppServer.DataDefModel.Table

        Try
            With CurrentConnectionInfo
                ' For Access, Data Source receives the file path: Print substitutes DatabaseName
                ' for an empty ServerName before calling here.
                If IsAccessDB Then
                    .Add("Data Source", Server)
                    .Add("Locale Identifier", "1033")
                    .Add("Office Database Type", "Access")
                    .Add("OLE DB Services", "-6")
                    .Add("Provider", "Microsoft.ACE.OLEDB.12.0")
                    .Add("Use DSN Default Properties", False)
                Else
                    .Add("Auto Translate", "-1")
                    .Add("Connect Timeout", "15")
                    .Add("Data Source", Server)
                    .Add("General Timeout", "0")
                    .Add("Initial Catalog", Database)
                    .Add("Provider", "SQLOLEDB")
                    ' Integrated security is chosen only when both UserID and Password are empty.
                    ' For example "sa" with an empty password still uses a SQL login.
                    If UserID = "" And Password = "" Then
                        .Add("Integrated Security", True)
                    Else
                        .Add("Integrated Security", False)
                    End If
                    .Add("Locale Identifier", "1040")
                    .Add("OLE DB Services", "-5")
                    .Add("Tag with column collation when possible", "0")
                    .Add("Use DSN Default Properties", False)
                    .Add("Use Encryption for Data", "0")
                End If
            End With 'CurrentConnectionInfo

            ' The logon bag nests the connection bag under QE_LogonProperties. An Access file gets
            ' an empty QE_DatabaseName because the catalog is the file itself.
            With CurrentLogonProperties
                .Add("Database DLL", "crdb_ado.dll")
                If Not IsAccessDB Then
                    .Add("QE_DatabaseName", Database)
                Else
                    .Add("QE_DatabaseName", "")
                End If
                .Add("QE_DatabaseType", "OLE DB (ADO)")
                .Add("QE_LogonProperties", CurrentConnectionInfo)
                .Add("QE_ServerDescription", Server)
                .Add("QESQLDB", True)
                .Add("SSO Enabled", False)
            End With

            ' A single ConnectionInfo instance is assigned to every table below, so all tables
            ' share the same credentials and attributes.
            With MyConnectionInfo
                .Attributes = CurrentLogonProperties
                .Kind = CrConnectionInfoKindEnum.crConnectionInfoKindCRQE
                .UserName = UserID
                .Password = Password
            End With

            For Each MyTable As CrystalDecisions.ReportAppServer.DataDefModel.Table In Report.ReportClientDocument.DatabaseController.Database.Tables
                NewTable = New CrystalDecisions.ReportAppServer.DataDefModel.Table
                NewTable = MyTable.Clone(True)
                NewTable.ConnectionInfo = MyConnectionInfo
                If Not IsAccessDB Then
                    ' The exclusion test is a case-insensitive substring search. For example, with
                    ' ExcludeDBNames "DbA;DbB" a table whose current QE_DatabaseName is "dbb"
                    ' keeps that database name and its original qualified name, while every other
                    ' table is moved to Database.
                    If ExcludeDBNames.ToLower.Contains(MyTable.ConnectionInfo.Attributes.Item("QE_DatabaseName").ToString.ToLower) Then
                        NewTable.ConnectionInfo.Attributes.Item("QE_DatabaseName") = MyTable.ConnectionInfo.Attributes.Item("QE_DatabaseName")
                    Else
                        NewTable.Name = MyTable.Name
                        NewTable.Alias = MyTable.Alias
                        ' Example: Database "Sales" and table "Orders" give "Sales.dbo.Orders".
                        NewTable.QualifiedName = Database & ".dbo." & MyTable.Name
                    End If
                Else
                    ' Access has no catalog or schema, so the bare table name is used as the
                    ' qualified name.
                    NewTable.QualifiedName = MyTable.Name
                End If
                Report.ReportClientDocument.DatabaseController.SetTableLocation(MyTable, NewTable)
            Next MyTable

            Dim NewSubreportTable As CrystalDecisions.ReportAppServer.DataDefModel.Table
            For Each MySubReport As CrystalDecisions.CrystalReports.Engine.ReportDocument In Report.Subreports
                ' Subreport tables are always rebuilt as Database.dbo.Name. The Access and
                ' exclusion branches above are not applied here.
                For Each MySubreportTable As CrystalDecisions.ReportAppServer.DataDefModel.Table In Report.ReportClientDocument.SubreportController.GetSubreportDatabase(MySubReport.Name).Tables
                    NewSubreportTable = New CrystalDecisions.ReportAppServer.DataDefModel.Table
                    NewSubreportTable.ConnectionInfo = MyConnectionInfo
                    NewSubreportTable.Name = MySubreportTable.Name
                    NewSubreportTable.Alias = MySubreportTable.Alias
                    NewSubreportTable.QualifiedName = Database & ".dbo." & MySubreportTable.Name
                    Report.ReportClientDocument.SubreportController.SetTableLocation(MySubReport.Name, MySubreportTable, NewSubreportTable)
                Next MySubreportTable
            Next MySubReport

        Catch ex As Exception
            ' The error is shown rather than thrown, so Print continues with whatever tables were
            ' re-pointed before the failure.
            DisplayError(ex, True)
        End Try
    End Sub

    Private Shared Sub SetConnectionInfo_Bad(ByVal Report As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal UserID As String, ByVal Password As String, ByVal Server As String, ByVal Database As String, ByVal ExcludeDBName As String)

        Dim NewConnectionInfo As CrystalDecisions.ReportAppServer.DataDefModel.ConnectionInfo
        Dim CurrentPropertyBag As String = ""

        Try
            For Each CurrentConnectionInfo As CrystalDecisions.ReportAppServer.DataDefModel.ConnectionInfo In Report.ReportClientDocument.DatabaseController.GetConnectionInfos(Nothing)
                NewConnectionInfo = CurrentConnectionInfo.Clone(True)
                NewConnectionInfo.UserName = UserID
                NewConnectionInfo.Password = Password
                With NewConnectionInfo
                    .Attributes.Item("QE_LogonProperties")("ServerDescription") = Server
                    CurrentPropertyBag = .Attributes.ToString
                    If Not CurrentPropertyBag.ToLower.Contains(ExcludeDBName.ToLower) Then
                        .Attributes.Item("QE_LogonProperties")("DatabaseName") = Database
                    End If
                End With
                Report.ReportClientDocument.DatabaseController.ReplaceConnection(CurrentConnectionInfo, NewConnectionInfo, Nothing, CrDBOptionsEnum.crDBOptionDoNotVerifyDatabase)
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Full print pipeline: load the report, set connections, apply selection to subreports and the
    ''' main report, run the caller's formula and selection callbacks, reset and apply grouping and
    ''' sorting, then output by Destination. When LVSearch is Nothing, the raw Search text is used
    ''' as the selection. When LVSort is Nothing, sorting is left as stored in the report.
    ''' </summary>
    Friend Shared Sub Print(ByVal ServerName As String, ByVal DatabaseName As String, ByVal DBUserID As String, ByVal DBUserPWD As String, ByVal DBConn As System.Data.Odbc.OdbcConnection, ByVal Destination As Destination, ByVal ReportCls As MyReports.classReport, ByVal LVSort As System.Windows.Forms.ListView, ByVal LVSearch As System.Windows.Forms.ListView, ByVal SetRptFormulas As MyReports.Rpts.SetReportFormulas, ByVal SetRptSelection As MyReports.Rpts.SetReportSelection, Optional ByVal Search As String = Nothing, Optional ByVal UserName As String = "", Optional ByVal ExportFileName As String = "", Optional ByVal EmailAddress As String() = Nothing, Optional ByRef ExcludeDBNames As String = "")

        Dim Report As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing
        Dim fView As New forReportViewer
        Dim rptTable As CrystalDecisions.CrystalReports.Engine.Table = Nothing
        Dim MySubreport As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing
        Dim exportOptions As New ExportOptions
        Dim toDiskOptions As New DiskFileDestinationOptions
        Dim GroupFieldName As String = ""
        Dim IsAccessDB As Boolean = False
        Dim TempSearchString As String = ""
        Dim FileName As String = ""
        Dim TableLogOnInfo As TableLogOnInfo
        Dim FileList() As String

        Try
            Try

                ' The target is treated as an Access file when DatabaseName contains .accdb or
                ' .mdb past its first character.
                IsAccessDB = DatabaseName.IndexOf(".accdb") > 0 Or DatabaseName.IndexOf(".mdb") > 0

                Report = New CrystalDecisions.CrystalReports.Engine.ReportDocument
                FileName = ReportCls.FileName
                ' The report file name comes from the report record and is resolved under
                ' gReportsFolder.
                Report.Load(gReportsFolder & "\" & FileName, CrystalDecisions.Shared.OpenReportMethod.OpenReportByDefault)

                If ServerName = "" Then
                    If IsAccessDB Then ServerName = DatabaseName
                End If

                ' The main report is re-pointed first, and each subreport document is then
                ' re-pointed inside the loop below.
                SetConnectionInfo(Report, DBUserID, DBUserPWD, ServerName, DatabaseName, ExcludeDBNames, IsAccessDB)

                For Each MySubreport In Report.Subreports
                    SetConnectionInfo(MySubreport, DBUserID, DBUserPWD, ServerName, DatabaseName, ExcludeDBNames, IsAccessDB)
                    ' A subreport gets a selection only if it has none yet or defines a formula
                    ' named NeedSelectionSet, which marks it as wanting the search criteria even
                    ' though it already has a formula.
                    If MySubreport.RecordSelectionFormula = "" OrElse Utils.DoesReportFormulaExist(MySubreport, "NeedSelectionSet") Then
                        If Not LVSearch Is Nothing Then
                            Utils.SetReportSelection(DBConn, MySubreport, LVSearch)
                        Else
                            If MySubreport.RecordSelectionFormula.Trim <> "" Then
                                TempSearchString = MySubreport.RecordSelectionFormula & " And "
                            Else
                                TempSearchString = ""
                            End If
                            ' An existing formula is kept and ANDed with Search. For example
                            ' "{T.A} = 1" and Search "{T.B} = 2" give "{T.A} = 1 And {T.B} = 2".
                            MySubreport.DataDefinition.RecordSelectionFormula = TempSearchString & Search
                        End If
                    End If
                Next

                ' The common formulas are set before the caller's callback so the callback can
                ' overwrite them.
                Utils.SetReportCommonFomulas(Report, ReportCls.Name, UserName)

                If Not SetRptFormulas Is Nothing Then
                    SetRptFormulas(Report, ReportCls)
                End If

                ' With a search ListView, the selection and its ReportSelection caption come from
                ' CreateSelectionString. Without one, Search is appended and both caption formulas
                ' are blanked.
                If Not LVSearch Is Nothing Then
                    Utils.SetReportSelection(DBConn, Report, LVSearch)
                Else
                    If Report.RecordSelectionFormula.Trim <> "" Then
                        TempSearchString = Report.RecordSelectionFormula & " And "
                    Else
                        TempSearchString = ""
                    End If
                    Report.RecordSelectionFormula = TempSearchString & Search
                    Report.DataDefinition.FormulaFields.Item("ReportSort").Text = "Formula = """""
                    Report.DataDefinition.FormulaFields.Item("ReportSelection").Text = "Formula = """""
                End If

                If Not SetRptSelection Is Nothing Then
                    SetRptSelection(Report, ReportCls)
                End If

                ' Clears GroupField1 through GroupField10. The first missing formula throws and
                ' ends the loop, so the higher numbers are left unchanged.
                Try
                    For i As Short = 1 To 10
                        GroupFieldName = "GroupField" & i.ToString
                        Report.DataDefinition.FormulaFields.Item(GroupFieldName).Text = ""
                    Next
                Catch ex2 As Exception
                End Try

                ' Sorting is applied only to the main report, and only after the GroupField
                ' formulas are cleared, because SetReportSorting refills them in ListView order.
                If Not LVSort Is Nothing Then
                    Utils.SetReportSorting(DBConn, Report, LVSort)
                End If

                ' Destination is matched by its name, so renaming an enum member silently routes
                ' that member to the unknown-destination message.
                Select Case Destination.ToString
                    Case "Email"
                        ' Example: ExportFileName "Invoice" is exported as Invoice.pdf in the temp
                        ' folder and mailed with the subject "Re: Invoice.pdf".
                        ExportFileName = ExportFileName & ".pdf"

                        With toDiskOptions
                            .DiskFileName = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & ExportFileName
                        End With
                        With exportOptions
                            .ExportDestinationOptions = toDiskOptions
                            .ExportDestinationType = ExportDestinationType.DiskFile
                            .ExportFormatType = ExportFormatType.PortableDocFormat
                        End With

                        Report.Export(exportOptions)
                        FileList = New String() {toDiskOptions.DiskFileName}
                        MyOutlook.EmailDocument("Re: " & ExportFileName, EmailAddress, Nothing, FileList, False, False, False, Nothing)

                    ' The viewer form is shown non-modally, so Print returns while the form still
                    ' uses Report.
                    Case "View"
                        With fView
                            .crvMain.ShowGroupTreeButton = True
                            .crvMain.ShowParameterPanelButton = False
                            .Text = ReportCls.ReportTab.ToString & " - " & ReportCls.ReportGroup & " - " & ReportCls.Name
                            .crvMain.SelectionFormula = Report.RecordSelectionFormula
                            ' The default printer is set before the report is handed to the viewer
                            ' so that printing from the viewer goes there.
                            Report.PrintOptions.PrinterName = DotNetUtils.DefaultPrinterName
                            .crvMain.ReportSource = Report
                            .crvMain.Zoom(85)
                            .WindowState = FormWindowState.Maximized
                            .Show()
                        End With

                    Case "Printer", "Print"
                        With Report
                            .PrintOptions.PrinterName = DotNetUtils.DefaultPrinterName
                            ' Sends pages 1 to 9999 of the report to the default printer.
                            .PrintToPrinter(0, False, 1, 9999)
                        End With
                    Case Else
                        MsgBox("Unknow Print Destination - '" & Destination.ToString & "'")
                End Select
            Catch ex As Exception
                If ex.Message.Contains("Could not load file or assembly") Then
                    ReportEngine()
                Else
                    DisplayError(ex, True)
                End If
            End Try
        Finally
            ' Only the option objects are released. Report is left alive, which the View case
            ' needs because the viewer keeps rendering it after Print returns.
            TableLogOnInfo = Nothing
            toDiskOptions = Nothing
            exportOptions = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Asks whether to install the report runtime and, on Yes, launches the installer package from
    ''' the Redistribute folder under gAppFolder. Both Print methods call this when an assembly
    ''' fails to load.
    ''' </summary>
    Public Shared Sub ReportEngine()
        Dim Result As MsgBoxResult = MsgBoxResult.No
        Try
            Result = MsgBox("This feature requires the Crystal Report Engine. Would you like to install now?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, gMsgTitle)
            If Result = MsgBoxResult.Yes Then
                MsgBox("Please follow the directions for installation. Afterwards, you will need to restart CareManagerPro.")
                DotNetUtils.LaunchProcess(gAppFolder & "\Redistribute\CRRuntime_32bit_13_0_10.msi", Nothing, False, False, True, Nothing)
            End If
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the search ListView into a record selection formula. Rows are joined with And. A run
    ''' of adjacent rows on the same SearchFieldID is wrapped in parentheses and joined with Or,
    ''' provided the second row of the run is not "Not Equal To". The same walk builds a readable
    ''' SelectionText, which is written to the ReportSelection formula when one exists.
    ''' </summary>
    Public Shared Function CreateSelectionString(ByVal DBConn As System.Data.Odbc.OdbcConnection, ByVal MyFormulas As CrystalDecisions.CrystalReports.Engine.FormulaFieldDefinitions, ByVal LVSearch As System.Windows.Forms.ListView, Optional ByVal ForCRW As Boolean = True) As String
        Dim SelectionString As String = ""
        Dim SearchFieldCls As New classSearchField(DBConn, gTablePrefix)
        Dim LastSearchFieldID As String = Nothing
        Dim InGroup As Boolean = False
        Dim SelectionText As String = ""
        Dim WhereText As String = ""
        Dim FormulaText As String = ""
        Dim lvItem As ListViewItem

        Try
            ' SelectionString holds the finished clauses, WhereText holds the clause or open
            ' Or-group being built, and LastSearchFieldID holds the field of the previous
            ' processed row.
            For Each lvItem In LVSearch.Items
                ' A row tagged "skip" is left out of this build only, and its tag is reset so the
                ' next build includes it.
                If lvItem.Tag <> "skip" Then
                    If LastSearchFieldID IsNot Nothing Then
                        If Not InGroup Then
                            ' A group opens when this row repeats the previous field. Example rows
                            ' A=1, A=2, B=3 build " (W1 Or W2) " and then " And W3". The "Not
                            ' Equal To" check applies only to opening a group, so a "Not Equal To"
                            ' row that extends an open group is still ORed.
                            If LastSearchFieldID = GetlvSubItem(lvItem, "SearchFieldID") And Not GetlvSubItem(lvItem, "SearchType") = "Not Equal To" Then
                                WhereText = " (" & WhereText
                                ' The open parenthesis goes before every occurrence of the field's
                                ' display name in SelectionText, including any earlier clause on
                                ' the same field.
                                SelectionText = SelectionText.Replace(SearchFieldCls.DisplayName, "(" & SearchFieldCls.DisplayName)
                                InGroup = True
                            End If
                        ElseIf LastSearchFieldID <> GetlvSubItem(lvItem, "SearchFieldID") Then
                            WhereText = WhereText & ") "
                            SelectionText = SelectionText & ") "
                            InGroup = False
                        End If
                    End If
                    SearchFieldCls.LoadByUID(GetlvSubItem(lvItem, "SearchFieldID"), False)
                    ' Inside a group, the new clause is ORed onto WhereText. Otherwise the
                    ' finished WhereText moves into SelectionString and WhereText starts over.
                    If WhereText <> "" Then
                        If InGroup Then
                            WhereText = WhereText & " Or "
                            SelectionText = SelectionText & " Or "
                        Else
                            If SelectionString <> "" Then
                                SelectionString = SelectionString & " And " & WhereText
                            Else
                                SelectionString = WhereText
                            End If
                            SelectionText = SelectionText & " And "
                            WhereText = ""
                        End If
                    End If
                    ' GenerateWhereClause receives the SearchType text converted back to the enum
                    ' that AddTolvSearch turned into text. ForCRW is passed through to
                    ' classSearchField unchanged.
                    WhereText = WhereText & SearchFieldCls.GenerateWhereClause(classSearchField.StringToEnum(GetlvSubItem(lvItem, "SearchType")), GetlvSubItem(lvItem, "Value1"), GetlvSubItem(lvItem, "Value2"), ForCRW)
                    SelectionText = SelectionText & SearchFieldCls.GenerateSelectionString(GetlvSubItem(lvItem, "SearchType"), GetlvSubItem(lvItem, "Value1"), GetlvSubItem(lvItem, "Value2"))
                    LastSearchFieldID = GetlvSubItem(lvItem, "SearchFieldID")
                Else
                    lvItem.Tag = ""
                End If
            Next

            ' The last clause or group is still in WhereText, so it is flushed here. With no
            ' processed rows the result is "".
            If SelectionString = "" Then
                SelectionString = WhereText
            Else
                SelectionString = SelectionString & " And " & WhereText
            End If
            ' A group still open after the last row is closed here.
            If InGroup Then
                SelectionString = SelectionString & ") "
                SelectionText = SelectionText & ") "
                InGroup = False
            End If

            ' Failure to write the caption is ignored, so a report without a ReportSelection
            ' formula still receives the returned selection string.
            Try
                If MyFormulas IsNot Nothing AndAlso MyFormulas.Item("ReportSelection") IsNot Nothing Then
                    If SelectionText <> "" Then
                        MyFormulas.Item("ReportSelection").Text = "Formula = ""Records Selections: " & SelectionText & """"
                    Else
                        MyFormulas.Item("ReportSelection").Text = "Formula = ""Records Selections: All Records"""
                    End If
                End If
            Catch ex2 As Exception

            End Try

            Return SelectionString
        Catch ex As Exception
            Throw
        Finally
            SearchFieldCls = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Defines the search columns. The keys SearchType, Value1, Value2 and SearchFieldID must match
    ''' the names that CreateSelectionString and AddTolvSearch use with GetlvSubItem and
    ''' SetlvSubItemOld.
    ''' </summary>
    Public Shared Sub SetuplvSearch(ByVal LVSearch As System.Windows.Forms.ListView)
        Try
            With LVSearch
                .FullRowSelect = True
                .GridLines = True
                .HeaderStyle = ColumnHeaderStyle.Clickable
                .HideSelection = False
                .HoverSelection = False
                .MultiSelect = False
                .Scrollable = True
                ' Items are kept ordered by their text, the Table column. Because
                ' CreateSelectionString groups only adjacent rows, this order decides which rows
                ' can be ORed together.
                .Sorting = SortOrder.Ascending
                .View = View.Details
                With .Columns
                    .Add("Table", "Table", 50, HorizontalAlignment.Left, "")
                    .Add("Field", "Field", 75, HorizontalAlignment.Left, "")
                    .Add("SearchType", "Search Type", 75, HorizontalAlignment.Left, "")
                    .Add("Value1", "Value 1", 75, HorizontalAlignment.Left, "")
                    .Add("Value2", "Value 2", 75, HorizontalAlignment.Left, "")
                    ' SearchFieldID has width 0, so it is stored on every row but hidden from the
                    ' user.
                    .Add("SearchFieldID", "SearchFieldID", 0, HorizontalAlignment.Left, "")
                End With '.Columns
            End With
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub 'SetuplvSearch

    ''' <summary>
    ''' Defines the sort columns. Order and GrpOption are hidden (width 0) and carry data that
    ''' SetReportSorting and the sorter need.
    ''' </summary>
    Public Shared Sub SetuplvSort(ByVal LVSorts As System.Windows.Forms.ListView)
        Try
            With LVSorts
                .FullRowSelect = True
                .GridLines = False
                .HeaderStyle = ColumnHeaderStyle.Clickable
                .HideSelection = False
                .HoverSelection = False
                .MultiSelect = False
                .Scrollable = True
                .Sorting = SortOrder.Ascending
                .View = View.Details
                With .Columns
                    .Add("Table", "Table", 75, HorizontalAlignment.Left, "")
                    .Add("Field", "Field", 85, HorizontalAlignment.Left, "")
                    .Add("Asc", "Asc", 40, HorizontalAlignment.Center, "")
                    .Add("Grp", "Grp", 40, HorizontalAlignment.Center, "")
                    .Add("New", "New", 40, HorizontalAlignment.Center, "")
                    .Add("SearchFieldID", "SearchFieldID", 0, HorizontalAlignment.Left, "")
                    .Add("Order", "Order", 0, HorizontalAlignment.Left, "")
                    .Add("GrpOption", "GrpOption", 0, HorizontalAlignment.Center, "")
                End With '.Columns
                ' The classListViewSorter on the hidden Order column takes over from the text sort
                ' set above, so rows follow their stored order rather than their table name.
                .ListViewItemSorter = New classListViewSorter(.Columns.Item("Order").Index, SortOrder.Ascending)
                .Sort()
            End With
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the search list, and the sort list when one is given, from the cursors of a loaded
    ''' classReportSetup. Existing rows are cleared first and no row is left selected.
    ''' </summary>
    Public Shared Sub LoadSetuplvSortAndlvSearch(ByVal LVSearch As ListView, ByVal LVSorts As ListView, ByVal RptSetupCls As classReportSetup)
        Try
            LVSearch.Items.Clear()
            ' GetNext advances the Searches cursor. The current record's values are read through
            ' the With block on each pass.
            While RptSetupCls.Searches.GetNext
                With RptSetupCls.Searches
                    Rpts.AddTolvSearch(LVSearch, .UniqueID, .SearchField.CriteriaGroup, .SearchField.DisplayName, .SearchField.UniqueID, .SearchType, .Value1, .Value2, False)
                End With
            End While
            LVSearch.SelectedItems.Clear()
            If Not LVSorts Is Nothing Then
                LVSorts.Items.Clear()
                While RptSetupCls.Sorts.GetNext
                    With RptSetupCls.Sorts
                        Rpts.AddTolvSorts(LVSorts, .UniqueID, .SearchField.CriteriaGroup, .SearchField.DisplayName, .SearchField.UniqueID, .Ascending, .Group, .GroupOption, .NewPage, .Order, False)
                    End With
                    ' The list is re-sorted after every row, so it stays ordered by the Order
                    ' column throughout loading.
                    LVSorts.Sort()
                End While
                LVSorts.SelectedItems.Clear()
            End If
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Adds or updates one search row keyed by UniqueID. An existing row with that name is
    ''' overwritten in place. Otherwise a new row gets one subitem per column and is named with
    ''' UniqueID, or with a new GUID when UniqueID is empty.
    ''' </summary>
    Friend Shared Sub AddTolvSearch(ByVal LVSearch As ListView, _
                                    ByVal UniqueID As String, _
                                    ByVal SearchTable As String, _
                                    ByVal SearchField As String, _
                                    ByVal SearchFieldID As String, _
                                    ByVal SearchType As modSearchField.SearchType, _
                                    ByVal Value1 As String, _
                                    ByVal Value2 As String, _
                                    ByVal SelectItem As Boolean)

        Dim lvItem As ListViewItem = Nothing
        Dim AddItem As Boolean = False

        Try
            Try
                ' The key lookup returns Nothing when no item has that name, which is what selects
                ' the add path.
                lvItem = LVSearch.Items.Item(UniqueID)
                If lvItem Is Nothing Then
                    AddItem = True
                    lvItem = New ListViewItem
                    LVCtrl.AddSubItems(lvItem, LVSearch)
                    If UniqueID = "" Then
                        lvItem.Name = System.Guid.NewGuid.ToString
                    Else
                        lvItem.Name = UniqueID
                    End If
                End If
                lvItem.Text = SearchTable
                SetlvSubItemOld(lvItem, "Field", SearchField, ListViewItemFormatType.None)
                ' SearchType is stored as display text made by ParseByCase from the enum name.
                ' CreateSelectionString converts it back with StringToEnum and also compares it
                ' with "Not Equal To", so the two spellings must agree.
                SetlvSubItemOld(lvItem, "SearchType", ParseByCase(SearchType.ToString, False), ListViewItemFormatType.None)
                SetlvSubItemOld(lvItem, "Value1", Value1, ListViewItemFormatType.None)
                SetlvSubItemOld(lvItem, "Value2", Value2, ListViewItemFormatType.None)
                SetlvSubItemOld(lvItem, "SearchFieldID", SearchFieldID, ListViewItemFormatType.None)
                ' Only a new row is added, so updating an existing row never creates a duplicate.
                If AddItem Then LVSearch.Items.Add(lvItem)
                If SelectItem Then lvItem.Selected = True
            Catch ex As Exception
                Throw
            End Try
        Finally
            lvItem = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Adds or updates one sort row keyed by UniqueID, the same way AddTolvSearch does, then
    ''' re-sorts the list so the row takes its place by Order.
    ''' </summary>
    Public Shared Sub AddTolvSorts(ByVal LVSorts As ListView, _
                                   ByVal UniqueID As String, _
                                   ByVal SearchTable As String, _
                                   ByVal SearchField As String, _
                                   ByVal SearchFieldID As String, _
                                   ByVal Asc As Boolean, _
                                   ByVal Group As Boolean, _
                                   ByVal GrpOption As String, _
                                   ByVal NewPage As Boolean, _
                                   ByVal Order As Integer, _
                                   ByVal SelectItem As Boolean)

        Dim lvItem As ListViewItem = Nothing
        Dim AddItem As Boolean = False

        Try
            Try
                lvItem = LVSorts.Items.Item(UniqueID)
                If lvItem Is Nothing Then
                    AddItem = True
                    lvItem = New ListViewItem
                    LVCtrl.AddSubItems(lvItem, LVSorts)
                    If UniqueID = "" Then
                        lvItem.Name = System.Guid.NewGuid.ToString
                    Else
                        lvItem.Name = UniqueID
                    End If
                End If
                lvItem.Text = SearchTable
                SetlvSubItemOld(lvItem, "Field", SearchField, ListViewItemFormatType.None)
                SetlvSubItemOld(lvItem, "SearchFieldID", SearchFieldID, ListViewItemFormatType.None)
                ' Group rows store Order with a leading space and sort rows with a leading zero.
                ' For example Order 3 gives " 03" for a group and "003" for a sort, and compared
                ' as text a space sorts before "0".
                If Group Then
                    SetlvSubItemOld(lvItem, "Order", String.Format("{0: 00}", Order), ListViewItemFormatType.None)
                Else
                    SetlvSubItemOld(lvItem, "Order", String.Format("{0:000}", Order), ListViewItemFormatType.None)
                End If
                ' SetReportSorting treats only the exact cell text "X" as true for Asc, Grp and
                ' New.
                SetlvSubItemOld(lvItem, "Asc", CBoolX(Asc), ListViewItemFormatType.None)
                SetlvSubItemOld(lvItem, "Grp", CBoolX(Group), ListViewItemFormatType.None)
                SetlvSubItemOld(lvItem, "New", CBoolX(NewPage), ListViewItemFormatType.None)
                SetlvSubItemOld(lvItem, "GrpOption", GrpOption, ListViewItemFormatType.None)
                If AddItem Then LVSorts.Items.Add(lvItem)
                LVSorts.Sort()
                If SelectItem Then lvItem.Selected = True
            Catch ex As Exception
                Throw
            End Try
        Finally
            lvItem = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Fills the group-option combo for date fields and hides it for other types. Its five texts
    ''' must match the cases SetReportSorting reads from the GrpOption cell.
    ''' </summary>
    Friend Shared Sub LoadGroupOptionCombo(ByVal DDCombo As ComboBox, ByVal DataType As modSearchField.SearchFieldDataType)

        Try
            Select Case DataType
                Case modSearchField.SearchFieldDataType.DateField
                    With DDCombo
                        .Items.Clear()
                        .Visible = True
                        .Items.Add("By Day")
                        .Items.Add("By Week")
                        .Items.Add("By Month")
                        .Items.Add("By Quarter")
                        .Items.Add("By Year")
                        .SelectedIndex = 0
                    End With
                ' The value -1 leaves the combo exactly as it was, neither refilled nor hidden.
                Case -1

                Case Else
                    DDCombo.Visible = False
            End Select
        Catch ex As Exception
            DisplayError(ex, True)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Makes sure the report tab control setup has one page per ReportTab value. It rebuilds the
    ''' pages when none are stored or when LastPageAdded is given but not found among the stored
    ''' page names.
    ''' </summary>
    Public Shared Sub LoadTabCtrl(ByVal TabCtrlCls As classTabCtrlSetup, ByVal LastPageAdded As String)
        Dim Order As Integer = 0
        Try
            With TabCtrlCls
                TabCtrlCls.LoadAll(MyTabControls.Report, "")

                If .Count = 0 OrElse (LastPageAdded IsNot Nothing AndAlso Not .GetByValue("PageName", LastPageAdded)) Then
                    ' The stored "_allusers" pages are removed before the rebuild, so the new page
                    ' orders start from 0 without gaps.
                    .DeleteAll(MyTabControls.Report, "_allusers")
                    ' Pages are created in enum declaration order, skipping None. For example
                    ' three tabs besides None get PageOrder 0, 1 and 2.
                    For Each MyTab As ReportTab In System.Enum.GetValues(GetType(ReportTab))
                        If MyTab <> ReportTab.None Then
                            .Add(True)
                            .PageName = MyTab.ToString
                            .MultiLine = False
                            .TabControl = MyTabControls.Report
                            .PageOrder = Order
                            .Visible = True
                            .Enabled = True
                            .Save()
                            Order += 1
                        End If
                    Next
                End If
            End With
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Class Utils
        ''' <summary>
        ''' Returns True only when the formula lookup succeeds and yields an object. A lookup that
        ''' throws counts as "not present".
        ''' </summary>
        Public Shared Function DoesReportFormulaExist(ByVal RptDoc As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal FormulaName As String) As Boolean
            DoesReportFormulaExist = False
            Try
                Try
                    If Not RptDoc.DataDefinition.FormulaFields.Item(FormulaName) Is Nothing Then
                        DoesReportFormulaExist = True
                    End If
                Catch ex As Exception

                End Try
            Catch ex As Exception
                DisplayError(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Applies the sort ListView to the report's groups and sorts. Each "X" Grp row fills the
        ''' next GroupFieldN and GroupLabelN formulas and the direction of SortFields(N-1). Every
        ''' other row fills the next SortFieldM formula and the sort field that follows all groups.
        ''' A readable summary is written to the ReportSort formula. A report missing a needed
        ''' formula or group shows a message and that row is skipped.
        ''' </summary>
        Public Shared Sub SetReportSorting(ByVal DBConn As System.Data.Odbc.OdbcConnection, ByVal MyReport As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal LVSort As System.Windows.Forms.ListView)

            Dim SearchFieldCls As New classSearchField(DBConn, gTablePrefix)
            Dim GroupDateOption As CrystalDecisions.CrystalReports.Engine.DateTimeGroupOptions
            Dim TempStr As String
            Dim GroupCount As Short
            Dim SortCount As Short
            Dim SortGroupCount As Integer = 0
            Dim SortSortCount As Integer = 0
            Dim ReportSortOrder As String = ""
            Dim FormulaText As String = ""
            Dim SortGroupOption As String = ""
            Dim GroupOptions As String = ""
            Dim FormulaName As String
            Dim lvItemText As String = ""
            Dim ListItem As System.Windows.Forms.ListViewItem = Nothing
            Dim ItemRow As Integer

            GroupCount = 0
            SortCount = 0

            Try
                With MyReport.DataDefinition

                    ' Repeats the GroupField reset done in Print, so the method also starts clean
                    ' when called on its own.
                    Try
                        For i As Short = 1 To 10
                            FormulaName = "GroupField" & i.ToString
                            .FormulaFields.Item(FormulaName).Text = ""
                        Next
                    Catch ex2 As Exception

                    End Try

                    If LVSort.Items.Count > 0 Then
                        ' GroupCount and SortCount are only used in the limit messages below. They
                        ' count the formulas whose names start with GroupField or SortField.
                        CountGroupAndSortFields(.FormulaFields, GroupCount, SortCount)
                        For Each ListItem In LVSort.Items
                            SearchFieldCls.LoadByUID(GetlvSubItem(ListItem, "SearchFieldID"), False)

                            If GetlvSubItem(ListItem, "Grp") = "X" Then
                                SortGroupCount += 1
                                Try
                                    FormulaName = "GroupField" & SortGroupCount.ToString
                                    ' The group formula is the field expression from
                                    ' classSearchField.ToString(True). The label concatenates the
                                    ' display name with the value formatted by
                                    ' ConfigureDBFieldForDisplay.
                                    .FormulaFields.Item(FormulaName).Text = "Formula = " & SearchFieldCls.ToString(True)
                                    FormulaName = "GroupLabel" & SortGroupCount.ToString
                                    .FormulaFields.Item(FormulaName).Text = "Formula = """ & SearchFieldCls.DisplayName & ": "" & " & SearchFieldCls.ConfigureDBFieldForDisplay
                                    GroupOptions = GetlvSubItem(ListItem, "GrpOption")
                                    SortGroupOption = ""
                                    ' Date grouping is changed only for date fields with a
                                    ' non-empty option. Other rows keep whatever grouping the
                                    ' report defines.
                                    If SearchFieldCls.DataType = modSearchField.SearchFieldDataType.DateField AndAlso GroupOptions.Length > 0 Then
                                        Try
                                            ' Group N maps to Groups(N-1), so the report's groups
                                            ' must be laid out in the same order as the GroupField
                                            ' formulas.
                                            GroupDateOption = .Groups.Item(SortGroupCount - 1).GroupOptions
                                            Select Case GroupOptions
                                                Case "By Day", ""
                                                    GroupDateOption.DateTimeCondition = DateTimeCondition.DailyGrouping
                                                    SortGroupOption = "Daily"
                                                Case "By Week"
                                                    GroupDateOption.DateTimeCondition = DateTimeCondition.WeeklyGrouping
                                                    SortGroupOption = "Weekly"
                                                Case "By Month"
                                                    GroupDateOption.DateTimeCondition = DateTimeCondition.MonthlyGrouping
                                                    SortGroupOption = "Monthly"
                                                Case "By Quarter"
                                                    GroupDateOption.DateTimeCondition = DateTimeCondition.QuarterlyGrouping
                                                    SortGroupOption = "Quarterly"
                                                Case "By Year"
                                                    GroupDateOption.DateTimeCondition = DateTimeCondition.YearlyGrouping
                                                    SortGroupOption = "Annually"
                                                Case Else
                                                    MsgBox("Invalid Group Option Type - '" & GroupOptions & "'")
                                                    SortGroupOption = ""
                                            End Select
                                            If SortGroupOption <> "" Then
                                                ' FormulaName still holds GroupLabelN here, so this
                                                ' replaces the label set above with one built from
                                                ' GroupName on the grouped field and period. For
                                                ' example "Monthly" gives labels for each month
                                                ' instead of each date.
                                                .FormulaFields.Item(FormulaName).Text = "Formula = """ & SearchFieldCls.DisplayName & ": "" & GroupName ({@GroupField" & SortGroupCount.ToString & "}, """ & SortGroupOption & """)"
                                            End If
                                        Catch ex4 As Exception
                                            If GroupOptions <> "By Day" Then
                                                MsgBox("This report is not configured to allow Date GroupingBy any option other than 'By Day'", MsgBoxStyle.Information, gMsgTitle)
                                            End If
                                        End Try
                                    End If

                                    ' Example: display name "Visit Date", option "By Month", Asc
                                    ' checked and New Page unchecked append "Visit Date (Grp By
                                    ' Month, Asc); ".
                                    If SortGroupOption <> "" Then
                                        GroupOptions = SearchFieldCls.DisplayName & " (Grp " & GroupOptions & ", "
                                        ReportSortOrder = ReportSortOrder & GroupOptions
                                    Else
                                        ReportSortOrder = ReportSortOrder & SearchFieldCls.DisplayName & " (Grp, "
                                    End If

                                    If GetlvSubItem(ListItem, "Asc") = "X" Then
                                        ReportSortOrder = ReportSortOrder & "Asc"
                                        .SortFields.Item(SortGroupCount - 1).SortDirection = SortDirection.AscendingOrder
                                    Else
                                        .SortFields.Item(SortGroupCount - 1).SortDirection = SortDirection.DescendingOrder
                                        ReportSortOrder = ReportSortOrder & "Desc"
                                    End If

                                    If GetlvSubItem(ListItem, "New") = "X" Then
                                        ReportSortOrder = ReportSortOrder & ", New Page); "

                                        ' New page is set on the group footer area that contains
                                        ' an object named GroupLabelN, compared without regard to
                                        ' case. When no such area exists, the user gets a message
                                        ' instead.
                                        ItemRow = GetAreaIndex(MyReport.ReportDefinition.Areas, "GroupLabel" & SortGroupCount.ToString, AreaSectionKind.GroupFooterArea)
                                        If ItemRow >= 0 Then
                                            MyReport.ReportDefinition.Areas.Item(ItemRow).AreaFormat.EnableNewPageAfter = True
                                        Else
                                            MsgBox("Unable to set New Page Option For Group " & SearchFieldCls.DisplayName, MsgBoxStyle.Information, gMsgTitle)
                                        End If
                                    Else
                                        ReportSortOrder = ReportSortOrder & "); "
                                    End If
                                Catch ex2 As Exception
                                    ReportSortOrder = ReportSortOrder & " - Error Setting Group Sort)"
                                    If GroupCount = 0 Then
                                        MsgBox("This report does not allowing Grouping.", MsgBoxStyle.Information, gMsgTitle)
                                    ElseIf GroupCount = 1 Then
                                        MsgBox("This report will only allow Grouping on 1 Field.", MsgBoxStyle.Information, gMsgTitle)
                                    Else
                                        MsgBox("This report will only allow Grouping on " & GroupCount & " Fields.", MsgBoxStyle.Information, gMsgTitle)
                                    End If

                                End Try
                            Else
                                ' Sort rows are numbered separately from group rows, so the first
                                ' non-group row always fills SortField1 wherever it sits in the
                                ' list.
                                SortSortCount += 1
                                Try
                                    FormulaName = "SortField" & SortSortCount.ToString
                                    .FormulaFields.Item(FormulaName).Text = "Formula = " & SearchFieldCls.ToString(True)
                                    If GetlvSubItem(ListItem, "Asc") = "X" Then
                                        FormulaText = SearchFieldCls.DisplayName & " (Asc); "
                                        ReportSortOrder = ReportSortOrder & FormulaText
                                        ' Sort fields follow the group sort fields. For example
                                        ' with 2 groups, SortField1 drives SortFields(2).
                                        .SortFields.Item(SortSortCount + .Groups.Count - 1).SortDirection = SortDirection.AscendingOrder
                                    Else
                                        FormulaText = SearchFieldCls.DisplayName & " (Desc); "
                                        .SortFields.Item(SortSortCount + .Groups.Count - 1).SortDirection = SortDirection.DescendingOrder
                                        ReportSortOrder = ReportSortOrder & FormulaText
                                    End If
                                Catch ex2 As Exception
                                    ReportSortOrder = ReportSortOrder & " - Error Setting Sort); "
                                    If SortCount = 0 Then
                                        MsgBox("This report does not allowing Sorting.", MsgBoxStyle.Information, gMsgTitle)
                                    ElseIf SortCount = 1 Then
                                        MsgBox("This report will only allow Sorting on 1 Field.", MsgBoxStyle.Information, gMsgTitle)
                                    Else
                                        MsgBox("This report will only allow Sorting on " & SortCount & " Fields.", MsgBoxStyle.Information, gMsgTitle)
                                    End If
                                End Try
                            End If
                        Next
                    Else
                        ' An empty list yields the summary "Unsorted" once the trailing separator
                        ' is removed.
                        ReportSortOrder = "Unsorted; "
                    End If
                    ReportSortOrder = lvItemText & ReportSortOrder
                    ' Removes the final two characters, which are the "; " added after each entry.
                    ' For example "Name (Asc); " becomes "Name (Asc)".
                    ReportSortOrder = ReportSortOrder.Substring(0, ReportSortOrder.Length - 2)
                    Try
                        .FormulaFields.Item("ReportSort").Text = "Formula = ""Report Sorts: " & ReportSortOrder & """"
                    Catch ex3 As Exception

                    End Try
                End With
            Catch ex As Exception
                DisplayError(ex, True)
            End Try
        End Sub

        ''' <summary>
        ''' Finds the first area of the given kind that has a section containing a report object
        ''' named ObjectName, compared without regard to case. Returns that area's index, or -1 when
        ''' none is found.
        ''' </summary>
        Public Shared Function GetAreaIndex(ByVal myAreas As CrystalDecisions.CrystalReports.Engine.Areas, _
                                     ByVal ObjectName As String, _
                                     ByVal AreaKind As CrystalDecisions.Shared.AreaSectionKind) As Object
            Dim ObjectFound As Boolean = False
            Dim iArea As Integer
            Dim iSection As Integer
            Dim iObject As Integer
            Dim intReturn As Integer = 0

            Try
                Try
                    With myAreas
                        For iArea = 0 To .Count - 1
                            If .Item(iArea).Kind = AreaKind Then
                                With .Item(iArea).Sections
                                    For iSection = 0 To .Count - 1
                                        For iObject = 0 To .Item(iSection).ReportObjects.Count - 1
                                            If .Item(iSection).ReportObjects.Item(iObject).Name.ToLower = ObjectName.ToLower Then
                                                ObjectFound = True
                                                ' Exit Try leaves all three loops at once with iArea
                                                ' still pointing at the matching area, which is then
                                                ' returned.
                                                Exit Try
                                            End If
                                        Next
                                    Next
                                End With '.Item(iArea).Sections
                            End If
                        Next 'iArea
                    End With
                Catch ex As Exception
                    DisplayError(ex, True)
                End Try
                If ObjectFound Then
                    intReturn = iArea
                Else
                    intReturn = -1
                End If
            Catch ex As Exception
                DisplayError(ex, True)
            Finally
                GetAreaIndex = intReturn
            End Try

        End Function

        ''' <summary>
        ''' Applies the search ListView to one report document by ANDing the built selection onto
        ''' any existing RecordSelectionFormula. An empty list or an empty built string leaves the
        ''' formula untouched.
        ''' </summary>
        Public Shared Sub SetReportSelection(ByVal DBConn As System.Data.Odbc.OdbcConnection, ByVal MyReport As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal LVSearch As System.Windows.Forms.ListView)
            Try
                If LVSearch.Items.Count > 0 Then
                    ' MyCheckForParameterSubstitution runs on the ListView before the selection
                    ' string is built from it.
                    MyCheckForParameterSubstitution(MyReport, LVSearch)
                    Dim FormulaText As String
                    Dim TempSearchString As String
                    If MyReport.RecordSelectionFormula.Trim <> "" Then
                        TempSearchString = MyReport.RecordSelectionFormula & " And "
                    Else
                        TempSearchString = ""
                    End If

                    FormulaText = Rpts.CreateSelectionString(DBConn, MyReport.DataDefinition.FormulaFields, LVSearch, True)

                    If FormulaText <> "" Then
                        MyReport.RecordSelectionFormula = TempSearchString & FormulaText
                    End If
                End If
            Catch ex As Exception
                DisplayError(ex, True)
            End Try
        End Sub

        ''' <summary>
        ''' Sets PreparedBy to the quoted user name and SummaryOnly from the report name. Each is
        ''' set in its own Try, so a report missing one formula still gets the other.
        ''' </summary>
        Public Shared Sub SetReportCommonFomulas(ByVal MyReport As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal ReportName As String, ByVal UserName As String)
            Try
                Try
                    MyReport.DataDefinition.FormulaFields.Item("PreparedBy").Text = "Formula = " & """" & UserName & """"
                Catch ex As Exception

                End Try

                Try
                    ' Any report name containing "summary" in any case sets the flag. For example
                    ' "Monthly Summary" gives "Formula = True", because Boolean concatenation
                    ' produces True or False.
                    If ReportName.ToLower.IndexOf("summary") >= 0 Then
                        MyReport.DataDefinition.FormulaFields.Item("SummaryOnly").Text = "Formula = " & True
                    Else
                        MyReport.DataDefinition.FormulaFields.Item("SummaryOnly").Text = "Formula = " & False
                    End If
                Catch ex As Exception

                End Try
            Catch ex As Exception
                DisplayError(ex, True)
            End Try
        End Sub

        ''' <summary>
        ''' Adds to the ByRef counters without resetting them, so callers must pass zero-initialized
        ''' values to get totals for one report.
        ''' </summary>
        Public Shared Sub CountGroupAndSortFields(ByVal Formulas As CrystalDecisions.CrystalReports.Engine.FormulaFieldDefinitions, ByRef GroupCount As Short, ByRef SortCount As Short)
            Try
                For Each FormulaField As CrystalDecisions.CrystalReports.Engine.FormulaFieldDefinition In Formulas
                    If FormulaField.Name.StartsWith("GroupField") Then
                        GroupCount += 1
                    ElseIf FormulaField.Name.StartsWith("SortField") Then
                        SortCount += 1
                    End If
                Next
            Catch ex As Exception
                DisplayError(ex, True)
            End Try
        End Sub
    End Class

    Private Class Tables
        ''' <summary>
        ''' Creates the Report table only when it does not exist. The table starts with the UniqueID
        ''' column, receives the rest one by one through Columns.Add, and then gets its primary key.
        ''' Every statement runs on DBTrans.
        ''' </summary>
        Public Shared Sub CreateTableReport(ByVal DBCon As System.Data.Odbc.OdbcConnection, ByVal DBTrans As System.Data.Odbc.OdbcTransaction, ByVal TablePrefix As String)
            Dim TableName As String = TablePrefix & "Report"
            Dim DBComm As System.Data.Odbc.OdbcCommand = New System.Data.Odbc.OdbcCommand("", DBCon, DBTrans)
            Dim tSQL As String = ""
            Try
                If Not MyODBC.Tables.DoesExist(DBCon, DBTrans, TableName, False) Then
                    ' The table is created with only the key column because the other columns are
                    ' added through Columns.Add. The primary key is added last, after all columns
                    ' exist.
                    tSQL = "Create Table [" & TableName & "] ([UniqueID] VarChar(50) Not Null) "
                    DBComm.CommandText = tSQL
                    DBComm.ExecuteNonQuery()

                    Columns.Add(DBCon, DBTrans, TableName, "Name", OdbcType.VarChar, False, 50, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "FileName", OdbcType.VarChar, False, 50, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "ReportGroup", OdbcType.VarChar, False, 30, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "ReportTab", OdbcType.VarChar, False, 30, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "Description", OdbcType.Text, False, -1, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "EnteredDate", OdbcType.DateTime, False, -1, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "EnteredUserID", OdbcType.VarChar, False, 25, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "ModifiedDate", OdbcType.DateTime, False, -1, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "ModifiedUserID", OdbcType.VarChar, False, 25, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "Active", OdbcType.SmallInt, False, -1, Nothing)

                    tSQL = "ALTER TABLE [" & TableName & "] ADD CONSTRAINT PK_" & TableName & " PRIMARY KEY (UniqueID)"
                    DBComm.CommandText = tSQL
                    DBComm.ExecuteNonQuery()
                End If
            Catch ex As Exception
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Creates the ReportSetup table when it is missing, using the same steps as
        ''' CreateTableReport. ReportUniqueID links each setup to its Report row.
        ''' </summary>
        Public Shared Sub CreateTableReportSetup(ByVal DBCon As System.Data.Odbc.OdbcConnection, ByVal DBTrans As System.Data.Odbc.OdbcTransaction, ByVal TablePrefix As String)
            Dim TableName As String = TablePrefix & "ReportSetup"
            Dim DBComm As System.Data.Odbc.OdbcCommand = New System.Data.Odbc.OdbcCommand("", DBCon, DBTrans)
            Dim tSQL As String = ""
            Try
                If Not MyODBC.Tables.DoesExist(DBCon, DBTrans, TableName, False) Then
                    tSQL = "Create Table [" & TableName & "] ([UniqueID] VarChar(50) Not Null) "
                    DBComm.CommandText = tSQL
                    DBComm.ExecuteNonQuery()

                    Columns.Add(DBCon, DBTrans, TableName, "ReportUniqueID", OdbcType.VarChar, False, 50, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "Name", OdbcType.VarChar, False, 50, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "Description", OdbcType.Text, False, -1, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "EnteredDate", OdbcType.DateTime, False, -1, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "EnteredUserID", OdbcType.VarChar, False, 25, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "ModifiedDate", OdbcType.DateTime, False, -1, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "ModifiedUserID", OdbcType.VarChar, False, 25, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "Active", OdbcType.SmallInt, False, -1, Nothing)

                    tSQL = "ALTER TABLE [" & TableName & "] ADD CONSTRAINT PK_" & TableName & " PRIMARY KEY (UniqueID)"
                    DBComm.CommandText = tSQL
                    DBComm.ExecuteNonQuery()
                End If
            Catch ex As Exception
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Creates the ReportSearchField table when it is missing. Each row ties a table name to a
        ''' report through ReportUniqueID.
        ''' </summary>
        Public Shared Sub CreateTableReportSearchField(ByVal DBCon As System.Data.Odbc.OdbcConnection, ByVal DBTrans As System.Data.Odbc.OdbcTransaction, ByVal TablePrefix As String)
            Dim TableName As String = TablePrefix & "ReportSearchField"
            Dim DBComm As System.Data.Odbc.OdbcCommand = New System.Data.Odbc.OdbcCommand("", DBCon, DBTrans)
            Dim tSQL As String = ""
            Try
                If Not MyODBC.Tables.DoesExist(DBCon, DBTrans, TableName, False) Then
                    tSQL = "Create Table [" & TableName & "] ([UniqueID] VarChar(50) Not Null) "
                    DBComm.CommandText = tSQL
                    DBComm.ExecuteNonQuery()

                    Columns.Add(DBCon, DBTrans, TableName, "ReportUniqueID", OdbcType.VarChar, False, 50, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "TableName", OdbcType.VarChar, False, 50, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "EnteredDate", OdbcType.DateTime, False, -1, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "EnteredUserID", OdbcType.VarChar, False, 25, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "ModifiedDate", OdbcType.DateTime, False, -1, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "ModifiedUserID", OdbcType.VarChar, False, 25, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "Active", OdbcType.SmallInt, False, -1, Nothing)

                    tSQL = "ALTER TABLE [" & TableName & "] ADD CONSTRAINT PK_" & TableName & " PRIMARY KEY (UniqueID)"
                    DBComm.CommandText = tSQL
                    DBComm.ExecuteNonQuery()
                End If
            Catch ex As Exception
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Creates the ReportSetupSort table when it is missing. Each row stores one sort or group
        ''' entry of a setup with its order and flags.
        ''' </summary>
        Public Shared Sub CreateTableReportSetupSort(ByVal DBCon As System.Data.Odbc.OdbcConnection, ByVal DBTrans As System.Data.Odbc.OdbcTransaction, ByVal TablePrefix As String)
            Dim TableName As String = TablePrefix & "ReportSetupSort"
            Dim DBComm As System.Data.Odbc.OdbcCommand = New System.Data.Odbc.OdbcCommand("", DBCon, DBTrans)
            Dim tSQL As String = ""
            Try
                If Not MyODBC.Tables.DoesExist(DBCon, DBTrans, TableName, False) Then
                    tSQL = "Create Table [" & TableName & "] ([UniqueID] VarChar(50) Not Null) "
                    DBComm.CommandText = tSQL
                    DBComm.ExecuteNonQuery()

                    Columns.Add(DBCon, DBTrans, TableName, "ReportSetupUniqueID", OdbcType.VarChar, False, 50, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "SearchFieldUniqueID", OdbcType.VarChar, False, 50, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "Order", OdbcType.SmallInt, False, -1, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "Ascending", OdbcType.SmallInt, False, -1, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "Group", OdbcType.SmallInt, False, -1, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "NewPage", OdbcType.SmallInt, False, -1, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "EnteredDate", OdbcType.DateTime, False, -1, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "EnteredUserID", OdbcType.VarChar, False, 25, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "ModifiedDate", OdbcType.DateTime, False, -1, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "ModifiedUserID", OdbcType.VarChar, False, 25, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "Active", OdbcType.SmallInt, False, -1, Nothing)

                    tSQL = "ALTER TABLE [" & TableName & "] ADD CONSTRAINT PK_" & TableName & " PRIMARY KEY (UniqueID)"
                    DBComm.CommandText = tSQL
                    DBComm.ExecuteNonQuery()

                    ' The unique index allows a search field to appear more than once in a setup
                    ' only with a different Order.
                    tSQL = "Create Unique Index [Idx_" & TableName & "1] On [" & TableName & "] ([ReportSetupUniqueID], [SearchFieldUniqueID], [Order] Asc)"
                    DBComm.CommandText = tSQL
                    DBComm.ExecuteNonQuery()
                End If
                ' Runs whether or not the table already existed, so an existing ReportSetupSort
                ' table is also given the GroupOption column read by the sort ListView.
                Columns.Add(DBCon, DBTrans, TableName, "GroupOption", OdbcType.VarChar, False, 50, Nothing)

            Catch ex As Exception
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Creates the ReportSetupSearch table when it is missing. Each row stores one search
        ''' criterion of a setup, with its type and values held as text.
        ''' </summary>
        Public Shared Sub CreateTableReportSetupSearch(ByVal DBCon As System.Data.Odbc.OdbcConnection, ByVal DBTrans As System.Data.Odbc.OdbcTransaction, ByVal TablePrefix As String)
            Dim TableName As String = TablePrefix & "ReportSetupSearch"
            Dim DBComm As System.Data.Odbc.OdbcCommand = New System.Data.Odbc.OdbcCommand("", DBCon, DBTrans)
            Dim tSQL As String = ""
            Try
                If Not MyODBC.Tables.DoesExist(DBCon, DBTrans, TableName, False) Then
                    tSQL = "Create Table [" & TableName & "] ([UniqueID] VarChar(50) Not Null) "
                    DBComm.CommandText = tSQL
                    DBComm.ExecuteNonQuery()

                    Columns.Add(DBCon, DBTrans, TableName, "ReportSetupUniqueID", OdbcType.VarChar, False, 50, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "SearchFieldUniqueID", OdbcType.VarChar, False, 50, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "Order", OdbcType.SmallInt, False, -1, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "SearchType", OdbcType.VarChar, False, 50, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "Value1", OdbcType.VarChar, False, 50, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "Value2", OdbcType.VarChar, False, 50, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "EnteredDate", OdbcType.DateTime, False, -1, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "EnteredUserID", OdbcType.VarChar, False, 25, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "ModifiedDate", OdbcType.DateTime, False, -1, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "ModifiedUserID", OdbcType.VarChar, False, 25, Nothing)
                    Columns.Add(DBCon, DBTrans, TableName, "Active", OdbcType.SmallInt, False, -1, Nothing)

                    tSQL = "ALTER TABLE [" & TableName & "] ADD CONSTRAINT PK_" & TableName & " PRIMARY KEY (UniqueID)"
                    DBComm.CommandText = tSQL
                    DBComm.ExecuteNonQuery()

                    tSQL = "Create Unique Index [Idx_" & TableName & "1] On [" & TableName & "] ([ReportSetupUniqueID], [SearchFieldUniqueID], [Order] Asc)"
                    DBComm.CommandText = tSQL
                    DBComm.ExecuteNonQuery()
                End If
            Catch ex As Exception
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Walks every stored search row on the given transaction and removes one leading "@" from
        ''' Value1 and Value2 of rows on date fields. Only changed rows are saved, and the loader is
        ''' disposed in every case.
        ''' </summary>
        Public Shared Sub FixSpecialDateValues(ByVal DBCon As System.Data.Odbc.OdbcConnection, ByVal DBTrans As System.Data.Odbc.OdbcTransaction)

            Dim rptSetupSearch As New classReportSetupSearch(DBCon, gTablePrefix, DBTrans)
            Dim UpdateRecord As Boolean = False

            Try
                Try
                    rptSetupSearch.LoadAll("", False)
                    With rptSetupSearch
                        Do While .GetNext
                            UpdateRecord = False
                            If .SearchField.DataType = modSearchField.SearchFieldDataType.DateField Then
                                ' Example: "@ABC" becomes "ABC". A value without the prefix is
                                ' left as it is, so running the fix again changes nothing.
                                If .Value1.StartsWith("@") Then
                                    .Value1 = .Value1.Substring(1)
                                    UpdateRecord = True
                                End If
                                If .Value2.StartsWith("@") Then
                                    .Value2 = .Value2.Substring(1)
                                    UpdateRecord = True
                                End If
                            End If
                            If UpdateRecord Then .Save()
                        Loop
                    End With
                Catch ex As Exception
                    Throw
                End Try
            Finally
                DotNetUtils.DisposeObject(rptSetupSearch)
            End Try

        End Sub

    End Class 'Tables
End Class
End Namespace
