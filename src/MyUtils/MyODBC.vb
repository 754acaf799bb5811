' Wraps ODBC work against SQL Server or Access: opening connections, building data adapters with
' generated commands, writing values into DataRow fields, settling edits that clash with another
' user's, running backup, restore, create, attach and shrink statements, and changing indexes,
' columns and tables. LogOnServer tries each SQL Server client driver in turn and records in
' GlobalVars whether the target is Access, the server's major version and the driver that worked.
' Indexes, Tables and GetNewGUID read those flags to pick their SQL. InitalizeAdapter builds the
' adapter that MergeRows fills and saves, and SetDBField hands string columns to SetDBFieldString.
' Several helpers open a closed connection themselves and close it again when done.
Imports System.Data.Odbc
Imports SeltaNia.DotNetUtils
Imports SeltaNia.SharedUtils

Namespace MyUtils
''' <summary>
''' Shared ODBC helpers for SQL Server and Access. Several methods pick their SQL from the shared
''' GlobalVars flags that LogOnServer sets, so LogOnServer must run first.
''' </summary>
Friend Class MyODBC

#Region "Common"
    ''' <summary>
    ''' For every non-nullable column that is null in DRow, stores a placeholder so the row can be
    ''' saved. It tries an empty string, then zero, then the current time, and relies on the
    ''' column's type conversion throwing when a value does not fit. An Int32 column rejects "" and
    ''' takes 0. A DateTime column rejects both and gets Date.Now. Nullable columns and columns that
    ''' already hold a value are left alone.
    ''' </summary>
    Public Shared Sub SetNullFields(ByVal DTable As DataTable, ByRef DRow As DataRow)
        Try
            For Each col As DataColumn In DTable.Columns
                If col.AllowDBNull = False Then
                    If DRow.IsNull(col) = True Then
                        Try
                            ' The assignment converts through the column's DataType, so an
                            ' exception here only means "" does not fit, and the next candidate is
                            ' tried.
                            DRow.Item(col) = ""
                        Catch
                            Try
                                DRow.Item(col) = 0
                            Catch
                                DRow.Item(col) = Date.Now
                            End Try
                        End Try
                    End If
                End If
            Next
        Catch
            ' If even the last fallback fails, for a column type that accepts none of the three
            ' values, that exception reaches the caller.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Builds an adapter whose select matches no rows (Where 1=2), so it carries only the schema,
    ''' and lets OdbcCommandBuilder derive the write commands from it. Two adapters share one select
    ''' command. The insert command comes from the second builder, is trimmed of s_ and some Gen_
    ''' columns, and is then given to the returned adapter. Update and delete come from the first
    ''' builder. The returned adapter always has a select, has an insert unless SkipInsert, and has
    ''' update and delete unless NoUID.
    ''' </summary>
    Public Shared Function InitalizeAdapter(ByVal DBCon As OdbcConnection, ByVal TableName As String, Optional ByVal DBTrans As OdbcTransaction = Nothing, Optional ByVal NoUID As Boolean = False, Optional ByVal SkipInsert As Boolean = False, Optional ByVal SkipBrackets As Boolean = False, Optional ByVal SelectCommandText As String = "") As OdbcDataAdapter
        Dim myAdapter As OdbcDataAdapter
        Dim myAdapter2 As OdbcDataAdapter
        Dim ExMsg As String

        Try
            myAdapter = New OdbcDataAdapter
            myAdapter2 = New OdbcDataAdapter

            'Define Adapter
            Dim mycmd As New OdbcCommand("", DBCon, DBTrans)
            Dim parr() As OdbcParameter = Nothing

            ' A custom select forces both NoUID and SkipInsert, so such an adapter only reads. "
            ' Where 1=2" is appended to the caller's text, so "Select A, B From T" becomes "Select
            ' A, B From T Where 1=2", and the text must end where a Where clause can follow.
            If SelectCommandText = "" Then
                mycmd.CommandText = "Select * From " & TableName & " Where 1=2"
            Else
                NoUID = True
                SkipInsert = True
                mycmd.CommandText = SelectCommandText & " Where 1=2"
            End If


            ' Both adapters hold this same command object, so the timeouts set later through
            ' myAdapter.SelectCommand apply to myAdapter2 as well.
            myAdapter.SelectCommand = mycmd
            myAdapter2.SelectCommand = mycmd
            ' This builder is bound to the adapter that is returned, and its generated update and
            ' delete commands are the ones the caller gets.
            Dim cb As New OdbcCommandBuilder(myAdapter)
            If SkipBrackets = False Then
                ' The column patterns cut below are written with the same quotes.
                cb.QuotePrefix = "["
                cb.QuoteSuffix = "]"
            End If
            Dim cb2 As New OdbcCommandBuilder(myAdapter2)
            If SkipBrackets = False Then
                cb2.QuotePrefix = "["
                cb2.QuoteSuffix = "]"
            End If

            If SkipInsert = False Then
                ' When a caller later fills a table through the adapter, key columns and column
                ' constraints are loaded along with names and types.
                myAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
                myAdapter2.MissingSchemaAction = MissingSchemaAction.AddWithKey

                ' GetInsertCommand reads the schema through the shared select and returns text
                ' with one "?" placeholder, and one parameter, for each writable column in column
                ' order.
                myAdapter2.InsertCommand = cb2.GetInsertCommand()

                ' The 30-second connection timeout is set only while the connection is closed,
                ' where it governs the next Open. The 999-second command timeout is set either
                ' way.
                If DBCon.State = ConnectionState.Closed Then
                    myAdapter2.InsertCommand.Connection.ConnectionTimeout = 30
                End If
                myAdapter2.InsertCommand.CommandTimeout = 999


                ' Reading the prefix and suffix back from the builder keeps the name patterns
                ' below in step with the quoting chosen above.
                Dim QP As String = cb2.QuotePrefix, QS As String = cb2.QuoteSuffix
                With myAdapter2.InsertCommand
                    ' s_GUID in the insert text marks a table with the s_ columns. This branch
                    ' strips them, and any Gen_ columns listed, from both the text and the
                    ' parameter collection. ODBC binds "?" placeholders by position, so the two
                    ' must shrink by the same count.
                    If .CommandText.Contains("s_GUID") = True Then
                        ' The four quoted names must sit next to each other, in this order, in
                        ' the generated column list. Every placeholder is a bare "?", so cutting
                        ' four from the end keeps the count right: "([A], [B], [s_ColLineage],
                        ' [s_Generation], [s_GUID], [s_Lineage]) VALUES (?, ?, ?, ?, ?, ?)"
                        ' becomes "([A], [B]) VALUES (?, ?)". With SkipBrackets the names are bare.
                        .CommandText = .CommandText.Replace(", " & QP & "s_ColLineage" & QS & ", " & QP & "s_Generation" & QS & ", " & QP & "s_GUID" & QS & ", " & QP & "s_Lineage" & QS, "")
                        .CommandText = .CommandText.Replace(", ?, ?, ?, ?)", ")")
                        ' Each Gen_ column found is removed like the s_ block: its quoted name
                        ' with the leading comma, plus the last ", ?" before the closing
                        ' parenthesis. All placeholders are alike, so dropping the last one keeps
                        ' the values list the same length as the column list.
                        If .CommandText.Contains("Gen_BillingComment") = True Then
                            .CommandText = .CommandText.Replace(", " & QP & "Gen_BillingComment" & QS, "")
                            .CommandText = .CommandText.Replace(", ?)", ")")
                        End If
                        If .CommandText.Contains("Gen_MemoValue") = True Then
                            .CommandText = .CommandText.Replace(", " & QP & "Gen_MemoValue" & QS, "")
                            .CommandText = .CommandText.Replace(", ?)", ")")
                        End If
                        If .CommandText.Contains("Gen_ImageValue") = True Then
                            .CommandText = .CommandText.Replace(", " & QP & "Gen_ImageValue" & QS, "")
                            .CommandText = .CommandText.Replace(", ?)", ")")
                        End If
                        If .CommandText.Contains("Gen_ExternalNote") = True Then
                            .CommandText = .CommandText.Replace(", " & QP & "Gen_ExternalNote" & QS, "")
                            .CommandText = .CommandText.Replace(", ?)", ")")
                        End If
                        If .CommandText.Contains("Gen_InternalNote") = True Then
                            .CommandText = .CommandText.Replace(", " & QP & "Gen_InternalNote" & QS, "")
                            .CommandText = .CommandText.Replace(", ?)", ")")
                        End If
                        If .CommandText.Contains("Gen_ImportErrors") = True Then
                            .CommandText = .CommandText.Replace(", " & QP & "Gen_ImportErrors" & QS, "")
                            .CommandText = .CommandText.Replace(", ?)", ")")
                        End If
                        If .CommandText.Contains("Gen_Note") = True Then
                            .CommandText = .CommandText.Replace(", " & QP & "Gen_Note" & QS, "")
                            .CommandText = .CommandText.Replace(", ?)", ")")
                        End If

                        ' The parameters are copied to an array first, so the loop can remove
                        ' entries from the live collection without enumerating the collection it
                        ' is changing.
                        ReDim parr(.Parameters.Count - 1)
                        .Parameters.CopyTo(parr, 0)

                        ' Matching is by SourceColumn, and the parameters that remain keep their
                        ' relative order, which lines them up with the placeholders left in the
                        ' text.
                        For Each param As OdbcParameter In parr
                            If param.SourceColumn = "s_ColLineage" _
                            OrElse param.SourceColumn = "s_Generation" _
                            OrElse param.SourceColumn = "s_GUID" _
                            OrElse param.SourceColumn = "s_Lineage" _
                            OrElse param.SourceColumn = "Gen_BillingComment" _
                            OrElse param.SourceColumn = "Gen_MemoValue" _
                            OrElse param.SourceColumn = "Gen_ImageValue" _
                            OrElse param.SourceColumn = "Gen_ExternalNote" _
                            OrElse param.SourceColumn = "Gen_InternalNote" _
                            OrElse param.SourceColumn = "Gen_ImportErrors" _
                            OrElse param.SourceColumn = "Gen_Note" Then
                                .Parameters.Remove(param)
                            End If
                        Next
                    ElseIf TableName = "ActivityLog" Then
                        If .CommandText.Contains("s_Generation") = True Then
                            ' GUID is matched with its trailing comma instead of a leading one.
                            .CommandText = .CommandText.Replace("[GUID],", "")
                            .CommandText = .CommandText.Replace(", ?)", ")")
                            .CommandText = .CommandText.Replace(", [s_Generation]", "")
                            .CommandText = .CommandText.Replace(", ?)", ")")
                            .CommandText = .CommandText.Replace(", [s_Lineage]", "")
                            .CommandText = .CommandText.Replace(", ?)", ")")
                            .CommandText = .CommandText.Replace(", [s_ColLineage]", "")
                            .CommandText = .CommandText.Replace(", ?)", ")")
                            .CommandText = .CommandText.Replace(", [Gen_InternalNote]", "")
                            .CommandText = .CommandText.Replace(", ?)", ")")
                            .CommandText = .CommandText.Replace(", [Gen_GCMNote]", "")
                            .CommandText = .CommandText.Replace(", ?)", ")")
                            .CommandText = .CommandText.Replace(", [Gen_Note]", "")
                            .CommandText = .CommandText.Replace(", ?)", ")")

                            ReDim parr(.Parameters.Count - 1)
                            .Parameters.CopyTo(parr, 0)

                            For Each param As OdbcParameter In parr
                                If param.SourceColumn = "s_ColLineage" _
                                OrElse param.SourceColumn = "s_Generation" _
                                OrElse param.SourceColumn = "GUID" _
                                OrElse param.SourceColumn = "s_Lineage" _
                                OrElse param.SourceColumn = "Gen_InternalNote" _
                                OrElse param.SourceColumn = "Gen_GCMNote" _
                                OrElse param.SourceColumn = "Gen_Note" Then
                                    .Parameters.Remove(param)
                                End If
                            Next
                        End If
                    End If
                End With
                ' The trimmed insert command, with its reduced parameter set, becomes the returned
                ' adapter's insert. myAdapter2 is not returned.
                myAdapter.InsertCommand = myAdapter2.InsertCommand

            End If

            ' GetUpdateCommand and GetDeleteCommand need a key column in the select's schema and
            ' throw without one. NoUID, which a custom select also sets, skips them.
            If NoUID = False Then
                myAdapter.DeleteCommand = cb.GetDeleteCommand()
                myAdapter.UpdateCommand = cb.GetUpdateCommand()

                If DBCon.State = ConnectionState.Closed Then
                    myAdapter.DeleteCommand.Connection.ConnectionTimeout = 30
                    myAdapter.UpdateCommand.Connection.ConnectionTimeout = 30
                End If
                myAdapter.DeleteCommand.CommandTimeout = 999
                myAdapter.UpdateCommand.CommandTimeout = 999
            End If
            ' The select command's timeouts are set on every path, including read-only adapters.
            If DBCon.State = ConnectionState.Closed Then
                myAdapter.SelectCommand.Connection.ConnectionTimeout = 30
            End If
            myAdapter.SelectCommand.CommandTimeout = 999

            Return myAdapter
        Catch ex As Exception
            ExMsg = ex.ToString
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Opens ODBCConn against an Access file when Server is empty, a DSN when Database is empty, or
    ''' otherwise a SQL Server through a named client driver. On success it sets
    ''' GlobalVars.mSqlClient, SQLVersion and, for a DSN, mDBName and mServerName. An Access logon
    ''' sets mIsMSAccessDB, and mLogonErrorMsg holds the last failure message. It returns True at
    ''' the first driver that opens, and False when all fail without ThrowError. Only the last list
    ''' entry's failure is reported. Access and DSN strings do not name a driver, yet a failure with
    ''' them is still retried once for each list entry.
    ''' </summary>
    Public Shared Function LogOnServer(ByRef ODBCConn As OdbcConnection, ByVal Server As String, ByVal Database As String, ByVal UserID As String, ByVal Pwd As String, ByRef GlobalConnectionString As String, Optional ByVal MyEventLog As EventLog = Nothing, Optional ByVal IgnoreError As Boolean = False, Optional ByVal ThrowError As Boolean = False) As Boolean
        Dim sSQL As String
        Dim SqlClientList As String()
        Dim IsSuccess As Boolean
        Dim ProductVersion As String
        Dim SqlClient As String
        Dim VersionCmd As OdbcCommand = Nothing

        sSQL = ""
        IsSuccess = False
        ' Drivers are tried in this order, and the loop stops at the first one that opens.
        SqlClientList = {"SQL Native Client", "SQL Server Native Client 10.0", "SQL Server Native Client 11.0"}

        For Each SqlClient In SqlClientList

            ' The message is cleared on every pass, so after a successful logon it is empty.
            GlobalVars.mLogonErrorMsg = ""
            ' A driver already stored in mSqlClient, such as the one that worked on an earlier
            ' logon, is tried on the first pass instead of the list's first entry. If it fails,
            ' the catch clears mSqlClient, so the second pass uses "SQL Server Native Client 10.0"
            ' and the list's first entry is not tried.
            If GlobalVars.mSqlClient = "" Then
                GlobalVars.mSqlClient = SqlClient
            End If

            Try
                If ODBCConn Is Nothing Then
                    ODBCConn = New OdbcConnection
                ElseIf ODBCConn.State = ConnectionState.Open Then
                    ODBCConn.Close()
                End If
                With ODBCConn
                    ' With no server, Database is the path to an Access file, and PWD is added
                    ' only when a password is given.
                    If Server = "" Then
                        If Pwd = "" Then
                            .ConnectionString = "Driver={Microsoft Access Driver (*.mdb, *.accdb)};Dbq=" & Database & ";"
                        Else
                            .ConnectionString = "Driver={Microsoft Access Driver (*.mdb, *.accdb)};PWD=" & Pwd & ";Dbq=" & Database & ";"
                        End If
                        ' mIsMSAccessDB is set here only. The SQL Server branches leave it at
                        ' whatever value it already holds, and the version query below runs only
                        ' while it is False.
                        GlobalVars.mIsMSAccessDB = True
                    Else
                        ' With no database, Server is used as a DSN name, and credentials are
                        ' added only when UserID is given. MARS_Connection=yes lets several result
                        ' sets stay open at once on the one connection.
                        If Database = "" Then
                            If UserID = "" Then
                                .ConnectionString = "DSN=" & Server & ";MARS_Connection=yes;"
                            Else
                                .ConnectionString = "DSN=" & Server & ";Pwd=" & Pwd & ";UID=" & UserID & ";Trusted_Connection=No;MARS_Connection=yes;"
                            End If
                            ' Only the DSN path sets a login timeout here. The driver paths keep
                            ' the connection's current value.
                            .ConnectionTimeout = 30
                        Else
                            ' An empty UserID selects Windows authentication
                            ' (Trusted_Connection=Yes). The Pwd and UID keys are still written,
                            ' with UID empty.
                            If UserID = "" Then
                                .ConnectionString = "Driver={" & GlobalVars.mSqlClient & "};Pwd=" & Pwd & ";UID=" & UserID & ";Trusted_Connection=Yes;Database=" & Database & ";Server=" & Server & ";MARS_Connection=yes;"
                            Else
                                .ConnectionString = "Driver={" & GlobalVars.mSqlClient & "};Pwd=" & Pwd & ";UID=" & UserID & ";Trusted_Connection=No;Database=" & Database & ";Server=" & Server & ";MARS_Connection=yes;"
                            End If
                        End If
                    End If

                    ' The caller opts in by passing any non-Nothing string, even "". It receives
                    ' this string, and the DSN path below may replace it.
                    If GlobalConnectionString IsNot Nothing Then
                        GlobalConnectionString = .ConnectionString
                    End If

                    .Open()

                    ' Reads the server's product version and keeps its major part. For
                    ' "10.50.1600.1", the text before the first dot is "10", so SQLVersion becomes
                    ' 10. A reply with no dot, or a server that rejects ServerProperty, makes the
                    ' conversion or query throw, which gives -1.
                    If GlobalVars.mIsMSAccessDB = False Then
                        Try
                            sSQL = "Select ServerProperty('productversion')"
                            VersionCmd = New OdbcCommand(sSQL, ODBCConn)
                            ProductVersion = VersionCmd.ExecuteScalar
                            GlobalVars.SQLVersion = Convert.ToInt64(ProductVersion.Substring(0, ProductVersion.IndexOf(".")))
                        Catch ex As Exception
                            GlobalVars.SQLVersion = -1
                        End Try
                    End If

                    ' For a DSN logon, the real database and server are read from the open
                    ' connection. When the version query worked, the connection is reopened with a
                    ' driver-based string naming them directly, so the stored connection string
                    ' names driver, database and server instead of the DSN.
                    If Database = "" Then
                        GlobalVars.mDBName = .Database
                        GlobalVars.mServerName = .DataSource
                        If GlobalVars.SQLVersion > -1 Then
                            .Close()
                            If UserID = "" Then
                                .ConnectionString = "Driver={" & GlobalVars.mSqlClient & "};Pwd=" & Pwd & ";UID=" & UserID & ";Trusted_Connection=Yes;Database=" & GlobalVars.mDBName & ";Server=" & GlobalVars.mServerName & ";MARS_Connection=yes;"
                            Else
                                .ConnectionString = "Driver={" & GlobalVars.mSqlClient & "};Pwd=" & Pwd & ";UID=" & UserID & ";Trusted_Connection=No;Database=" & GlobalVars.mDBName & ";Server=" & GlobalVars.mServerName & ";MARS_Connection=yes;"
                            End If

                            If GlobalConnectionString IsNot Nothing Then
                                GlobalConnectionString = .ConnectionString
                            End If

                            .Open()
                        End If

                    End If

                End With

                ' Reached only when every Open in this pass succeeded.
                IsSuccess = True
            Catch ex As Exception
                ' Failures on earlier drivers pass silently to the next pass. With ThrowError, the
                ' exception leaves the loop at once, before mSqlClient is cleared and before
                ' mLogonErrorMsg is set.
                If SqlClient = SqlClientList(SqlClientList.GetUpperBound(0)) Then
                    If ThrowError = True Then
                        Throw
                    End If
                    If Not IgnoreError Then
                        If MyEventLog IsNot Nothing Then
                            DisplayError(ex, MyEventLog, True, False)
                        Else
                            ' IgnoreError is always False on this path, because of the test above.
                            DisplayError(ex, IgnoreError)
                        End If
                    End If
                    GlobalVars.mLogonErrorMsg = ex.Message
                    IsSuccess = False
                End If
                ' Clearing the driver lets the top of the loop assign the next list entry on the
                ' following pass.
                GlobalVars.mSqlClient = ""
            End Try
            If IsSuccess = True Then
                Exit For
            End If
        Next
        Return IsSuccess
    End Function

#End Region

#Region "Common Utilites"

    ''' <summary>
    ''' Stores text into a column of DRow, looking the column up in DTable. Blank or whitespace-only
    ''' text on a nullable column becomes DBNull. Text longer than a positive MaxLength is cut with
    ''' Mid, so with MaxLength 5, "abcdefg" becomes "abcde". Other text is stored as given,
    ''' untrimmed. NewValue must not be Nothing, since Trim is called on it.
    ''' </summary>
    Public Shared Sub SetDBFieldOld(ByVal DTable As DataTable, ByVal DRow As DataRow, _
      ByVal Column As String, ByVal NewValue As String)

        Dim DCol As DataColumn = DTable.Columns(Column)
        Try
            If (DCol.AllowDBNull = True) AndAlso (NewValue.Trim = "") Then
                DRow.Item(Column) = DBNull.Value
            Else
                If Len(NewValue) > DCol.MaxLength AndAlso DCol.MaxLength > 0 Then
                    DRow.Item(Column) = Mid(NewValue, 1, DCol.MaxLength)
                Else
                    DRow.Item(Column) = NewValue
                End If
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Converts NewValue to the column's DataType and writes it, mostly only when it differs from
    ''' the stored value, so a field that already holds it is left untouched. Nothing for DRow makes
    ''' the call do nothing, and a failed conversion, such as "x" into an Int32 column, reaches the
    ''' caller. NewValue itself must not be Nothing, since ToString is called on it.
    ''' </summary>
    Public Shared Sub SetDBField(ByVal DRow As DataRow, ByVal Column As String, ByVal NewValue As Object)

        Dim DCol As DataColumn = Nothing

        Try
            If DRow Is Nothing = False Then
                DCol = DRow.Table.Columns(Column)

                ' A null field given a blank value on a nullable column stays null. Without this
                ' exit, "" would be written to a string column or fail to convert for a numeric
                ' one.
                If IsDBNull(DRow(Column)) = True AndAlso NewValue.ToString.Trim = "" AndAlso DCol.AllowDBNull = True Then
                    Exit Sub
                End If

                ' Types are matched by their full names, for example "System.String".
                Dim sType As String = DCol.DataType.ToString
                If sType = GetType(String).ToString Then
                    ' Strings are trimmed and passed to SetDBFieldString, which handles nulls and
                    ' truncation. Its report of truncated text is not used here.
                    SetDBFieldString(DRow, Column, NewValue.ToString.Trim)
                ElseIf sType = GetType(Date).ToString Then
                    ' Anything IsDate rejects, such as "abc", stores DBNull. On a non-nullable
                    ' column that assignment throws.
                    If IsDate(NewValue) = False Then
                        DRow(Column) = DBNull.Value
                    ElseIf IsDBNull(DRow(Column)) OrElse CDate(DRow(Column)) <> CDate(NewValue) Then
                        ' A value whose date part is Date.MinValue, such as the time-only string
                        ' "14:30" that CDate reads as 1/1/0001 14:30, is stored as
                        ' GlobalVars.mMinDateAccess followed by a space and the original value.
                        If CDate(NewValue).Date = Date.MinValue Then
                            DRow(Column) = GlobalVars.mMinDateAccess & " " & NewValue
                        Else
                            DRow(Column) = NewValue
                        End If
                    End If
                ElseIf sType = GetType(Decimal).ToString Then
                    ' The comparison uses the unrounded value, but storage rounds to two places
                    ' with Decimal.Round's default to-even rule. 2.345 is stored as 2.34, and
                    ' passing 2.345 again rewrites it each time.
                    If IsDBNull(DRow(Column)) OrElse Convert.ToDecimal(DRow(Column)) <> Convert.ToDecimal(NewValue) Then
                        DRow(Column) = Decimal.Round(Convert.ToDecimal(NewValue), 2)
                    End If
                ElseIf sType = GetType(Short).ToString Then
                    ' Each numeric type is compared and stored in its own width. An out-of-range
                    ' value throws OverflowException, and blank text on a non-null numeric field
                    ' throws FormatException.
                    If IsDBNull(DRow(Column)) OrElse Convert.ToInt16(DRow(Column)) <> Convert.ToInt16(NewValue) Then
                        DRow(Column) = Convert.ToInt16(NewValue)
                    End If
                ElseIf sType = GetType(Integer).ToString Then
                    If IsDBNull(DRow(Column)) OrElse Convert.ToInt32(DRow(Column)) <> Convert.ToInt32(NewValue) Then
                        DRow(Column) = Convert.ToInt32(NewValue)
                    End If
                ElseIf sType = GetType(Int64).ToString Then
                    If IsDBNull(DRow(Column)) OrElse Convert.ToInt64(DRow(Column)) <> Convert.ToInt64(NewValue) Then
                        DRow(Column) = Convert.ToInt64(NewValue)
                    End If
                ElseIf sType = GetType(Double).ToString Then
                    If IsDBNull(DRow(Column)) OrElse Convert.ToDouble(DRow(Column)) <> Convert.ToDouble(NewValue) Then
                        DRow(Column) = Convert.ToDouble(NewValue)
                    End If
                ElseIf sType = GetType(Single).ToString Then
                    If IsDBNull(DRow(Column)) OrElse Convert.ToSingle(DRow(Column)) <> Convert.ToSingle(NewValue) Then
                        DRow(Column) = Convert.ToSingle(NewValue)
                    End If
                ElseIf sType = GetType(Guid).ToString Then
                    ' Guid and Boolean values are written without comparing, and a malformed Guid
                    ' string throws from the Guid constructor.
                    DRow(Column) = New Guid(NewValue.ToString)
                ElseIf sType = GetType(Boolean).ToString Then
                    DRow(Column) = Convert.ToBoolean(NewValue)
                Else
                    ' Any other type, such as Byte, is not written. A message box names the type,
                    ' and the call returns normally.
                    MsgBox("New DataType In SetDBField - '" & DCol.DataType.ToString)
                End If

            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Writes text into a string column and returns Nothing, unless the text had to be truncated.
    ''' With MaxLength 3, "abcd" stores "abc" and returns a five-slot array of table name, column
    ''' name, "abcd", "abc" and Nothing. Empty text on a nullable column becomes DBNull.
    ''' </summary>
    Public Shared Function SetDBFieldString(ByVal DRow As DataRow, ByVal Column As String, ByVal NewValue As String) As String()
        Dim DCol As DataColumn = DRow.Table.Columns(Column)
        Dim ErrData As String() = Nothing

        Try
            ' DBNull's ToString is "", so a null field and "" compare equal here. The second test
            ' still forces a write when the column is non-nullable, which then stores "" through
            ' the last branch.
            If DRow(Column).ToString <> NewValue OrElse (DRow(Column) Is DBNull.Value And DCol.AllowDBNull = False) Then
                If (DCol.AllowDBNull = True) AndAlso (NewValue = "") Then
                    DRow(Column) = DBNull.Value
                ElseIf Len(NewValue) > DCol.MaxLength AndAlso DCol.MaxLength > 0 Then
                    DRow(Column) = NewValue.Substring(0, DCol.MaxLength)
                    ReDim ErrData(4)
                    ErrData(0) = DRow.Table.TableName
                    ErrData(1) = Column
                    ErrData(2) = NewValue
                    ErrData(3) = DRow(Column)
                Else
                    DRow(Column) = NewValue
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
        Return ErrData

    End Function

#End Region


    ''' <summary>
    ''' Settles a save that clashed with another user's edit. The current database row is re-read
    ''' with SelectText, and OldRow's columns are walked by index. Where the user changed a field
    ''' and the database value also differs from the user's original, a Yes/No/Cancel prompt decides
    ''' whose value is kept. Cancel stops the walk and saves nothing. SelectText must return at
    ''' least one row, in OldRow's column order, and OldRow must have an Original version.
    ''' gConcurrencyFlag ends as Refresh after a save, or Cancel.
    ''' </summary>
    Public Shared Sub MergeRows(ByVal DBCon As OdbcConnection, ByVal SelectText As String, ByVal OldRow As DataRow _
      , ByVal TableName As String, ByVal DBTrans As OdbcTransaction, Optional ByVal GetDDCodeFunc As GetDropDownCode = Nothing)

        Dim dt As New DataTable
        Dim da As New OdbcDataAdapter
        Dim loopIndex As Integer
        Dim Response As MsgBoxResult = MsgBoxResult.Yes
        Dim dr As DataRow
        Dim sMsg As String = ""
        Dim OldValue As String = ""
        Dim OriginalValue As String = ""
        Dim NewValue As String = ""
        Dim ColumnName As String = ""

        Try
            ' The adapter supplies the builder's insert, update and delete commands. Only its
            ' select text is replaced before filling.
            da = MyODBC.InitalizeAdapter(DBCon, TableName, DBTrans)

            da.SelectCommand.CommandText = SelectText

            da.Fill(dt)
            dr = dt.Rows(0)

            ' Response carries over from column to column and starts at Yes. A column the user
            ' changed without a clash is copied only while the last answer given was Yes, so after
            ' a No such changes are not applied.
            For loopIndex = 0 To OldRow.Table.Columns.Count - 1

                If OldRow.Item(loopIndex, DataRowVersion.Current) Is DBNull.Value Then
                    OldValue = ""
                Else
                    OldValue = OldRow.Item(loopIndex, DataRowVersion.Current).ToString
                End If

                If OldRow.Item(loopIndex, DataRowVersion.Original) Is DBNull.Value Then
                    OriginalValue = ""
                Else
                    OriginalValue = OldRow.Item(loopIndex, DataRowVersion.Original).ToString
                End If

                If dr.Item(loopIndex, DataRowVersion.Current) Is DBNull.Value Then
                    NewValue = ""
                Else
                    NewValue = dr.Item(loopIndex, DataRowVersion.Current).ToString
                End If

                ColumnName = dr.Table.Columns.Item(loopIndex).ColumnName

                ' For columns named "ddc" plus more, all three values pass through the delegate
                ' before being compared, with "" standing in for null. The prompt shows the name
                ' without the prefix, so "ddcStatus" appears as "Status".
                If ColumnName.Length > 3 AndAlso ColumnName.Substring(0, 3) = "ddc" AndAlso GetDDCodeFunc IsNot Nothing Then
                    OldValue = GetDDCodeFunc(OldValue)
                    OriginalValue = GetDDCodeFunc(OriginalValue)
                    NewValue = GetDDCodeFunc(NewValue)
                    ColumnName = ColumnName.Substring(3)
                End If

                ' Values are compared as text, with DBNull read as "", so null and an empty string
                ' count as the same.
                If OldValue = OriginalValue Then
                    'No changes
                Else
                    ' The "Modified" test is case-sensitive, while checkoutdate is compared in
                    ' lower case. For these columns the user's change is applied without asking,
                    ' under the current Response.
                    If OriginalValue <> NewValue _
                      AndAlso ColumnName.IndexOf("Modified") < 0 _
                      AndAlso ColumnName.ToLower <> "checkoutdate" Then
                        'This field has been changed by another user, ask the user if they want to overwrite
                        ' the other users data
                        sMsg = "Another User has changed the same field of data that you have:" & vbCrLf & vbCrLf _
                        & "Field Name '" & ColumnName & "'" & vbCrLf _
                        & "Your Data '" & OldValue & "'" & vbCrLf & vbCrLf _
                        & "Their Data '" & NewValue & "'" & vbCrLf & vbCrLf _
                        & "Select 'Yes' To Overwrite Their Data With Yours, 'No' To Save Their Data Or " & vbCrLf _
                        & "Cancel' To Abort Save."
                        Response = MsgBox(sMsg, MsgBoxStyle.YesNoCancel, modDeclarations.gMsgTitle)
                    End If

                    If Response = MsgBoxResult.Yes Then
                        ' The raw current value is copied, not the delegate's output.
                        dr(loopIndex) = OldRow(loopIndex, DataRowVersion.Current)
                    ElseIf Response = MsgBoxResult.Cancel Then
                        Exit For
                    End If
                End If

            Next

            ' Update sends only rows whose state changed. If the user kept every value of theirs,
            ' nothing is written, but the flag still becomes Refresh.
            If Response <> MsgBoxResult.Cancel Then
                da.Update(dt)
                modDeclarations.gConcurrencyFlag = ConcurrencyFlags.Refresh
            Else
                modDeclarations.gConcurrencyFlag = ConcurrencyFlags.Cancel
            End If
        Catch ex As Exception
            Throw
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' The values MergeRows leaves in modDeclarations.gConcurrencyFlag. None is never set in this
    ''' class.
    ''' </summary>
    Friend Enum ConcurrencyFlags
        Refresh
        Cancel
        None
    End Enum

    ''' <summary>
    ''' Maps a stored value to the text MergeRows compares and shows for ddc columns.
    ''' </summary>
    Public Delegate Function GetDropDownCode(ByVal UID As String) As String

    ''' <summary>
    ''' True when the connection string contains "access driver" in any case, as the Access strings
    ''' LogOnServer builds do. It looks only at this connection, not at GlobalVars.mIsMSAccessDB, so
    ''' a DSN string pointing at Access gives False.
    ''' </summary>
    Public Shared Function IsAccessDB(ByVal DBConn As OdbcConnection) As Boolean
        Try
            If DBConn.ConnectionString.ToLower.IndexOf("access driver") >= 0 Then
                Return True
            Else
                Return False
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Does nothing for Nothing and closes only a connection that is not already closed. Errors are
    ''' shown through DisplayError and not thrown. The caller's variable is not set to Nothing here.
    ''' </summary>
    Public Shared Sub CloseConn(ByRef DBCon As OdbcConnection, Optional ByVal DisposeOf As Boolean = False)
        Try
            If DBCon IsNot Nothing Then
                If DBCon.State <> ConnectionState.Closed Then DBCon.Close()
                If DisposeOf Then DisposeObject(DBCon)
            End If
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' A failure while closing is shown through DisplayError instead of being thrown.
    ''' </summary>
    Public Shared Sub CloseDR(ByRef DBReader As OdbcDataReader)
        Try
            If DBReader IsNot Nothing Then DBReader.Close()
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Backs up a SQL Server database to a file on the server and returns False after showing any
    ''' error. The connection is opened only when closed, and closed in Finally only if opened here;
    ''' the four methods below share this pattern. Apostrophes in the path are doubled, so with
    ''' Compressed, "D:\a'b\x.bak" gives "Backup database Sales to disk = 'D:\a''b\x.bak' WITH
    ''' Compression".
    ''' </summary>
    Public Shared Function BackupSQLDB(ByVal DBCon As OdbcConnection, ByVal DBToBKup As String, ByVal BackupToFile As String, ByVal Compressed As Boolean) As Boolean
        Dim DBToBeClosed As Boolean = False
        Dim myCmd As OdbcCommand = Nothing
        Dim oSQL As String = ""
        Dim IsSuccess As Boolean = False

        Try
            If DBCon.State = ConnectionState.Closed Then
                DBCon.Open()
                DBToBeClosed = True
            End If

            ' The database name is inserted as given, unquoted.
            oSQL = "Backup database " & DBToBKup & " to disk = '" & Replace(BackupToFile, "'", "''") & "' "
            If Compressed Then
                oSQL &= "WITH Compression"
            End If

            myCmd = New Odbc.OdbcCommand(oSQL, DBCon)
            myCmd.ExecuteNonQuery()
            IsSuccess = True
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            If DBToBeClosed Then
                MyODBC.CloseConn(DBCon)
            End If
        End Try
        Return IsSuccess
    End Function

    ''' <summary>
    ''' Restores a database from a backup file. WITH Replace lets the restore overwrite an existing
    ''' database of that name. Connection handling and error reporting work as in BackupSQLDB.
    ''' </summary>
    Public Shared Function RestoreSQLDB(ByVal DBCon As OdbcConnection, ByVal DBToRestore As String, ByVal RestoreFromFile As String) As Boolean
        Dim DBToBeClosed As Boolean = False
        Dim myCmd As OdbcCommand = Nothing
        Dim oSQL As String = ""
        Dim IsSuccess As Boolean = False

        Try
            If DBCon.State = ConnectionState.Closed Then
                DBCon.Open()
                DBToBeClosed = True
            End If

            oSQL = "Restore database " & DBToRestore & " from disk = '" & Replace(RestoreFromFile, "'", "''") & "' "
            oSQL &= "WITH Replace"

            myCmd = New Odbc.OdbcCommand(oSQL, DBCon)
            myCmd.ExecuteNonQuery()
            IsSuccess = True
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            If DBToBeClosed Then
                MyODBC.CloseConn(DBCon)
            End If
        End Try
        Return IsSuccess
    End Function

    ''' <summary>
    ''' Creates a database. With no folder, the server chooses where its files go. With one, the
    ''' data file is named after the database, so DBName Sales and folder D:\Data give "Create
    ''' database Sales On (NAME = Sales, FILENAME = 'D:\Data\Sales.mdf')".
    ''' </summary>
    Public Shared Function CreateSQLDB(ByVal DBCon As OdbcConnection, ByVal DBName As String, ByVal PhysicalFolder As String) As Boolean
        Dim DBToBeClosed As Boolean = False
        Dim myCmd As OdbcCommand = Nothing
        Dim oSQL As String = ""
        Dim IsSuccess As Boolean = False

        Try
            If DBCon.State = ConnectionState.Closed Then
                DBCon.Open()
                DBToBeClosed = True
            End If

            oSQL = "Create database " & DBName & " "
            If PhysicalFolder <> "" Then
                oSQL &= "On (NAME = " & DBName & ", FILENAME = '" & Replace(PhysicalFolder, "'", "''") & "\" & Replace(DBName, "'", "''") & ".mdf')"
            End If

            myCmd = New Odbc.OdbcCommand(oSQL, DBCon)
            myCmd.ExecuteNonQuery()
            IsSuccess = True
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            If DBToBeClosed Then
                MyODBC.CloseConn(DBCon)
            End If
        End Try
        Return IsSuccess
    End Function

    ''' <summary>
    ''' Attaches an existing data file as DBName, for example "Create database Sales On (FILENAME =
    ''' 'D:\Data\Sales.mdf') FOR ATTACH". With an empty PhysicalFile, the statement is a plain
    ''' Create database, so a new empty database is made instead.
    ''' </summary>
    Public Shared Function AttachSQLDB(ByVal DBCon As OdbcConnection, ByVal DBName As String, ByVal PhysicalFile As String) As Boolean
        Dim DBToBeClosed As Boolean = False
        Dim myCmd As OdbcCommand = Nothing
        Dim oSQL As String = ""
        Dim IsSuccess As Boolean = False

        Try
            If DBCon.State = ConnectionState.Closed Then
                DBCon.Open()
                DBToBeClosed = True
            End If

            oSQL = "Create database " & DBName & " "
            If PhysicalFile <> "" Then
                oSQL &= "On (FILENAME = '" & Replace(PhysicalFile, "'", "''") & "') FOR ATTACH"
            End If

            myCmd = New Odbc.OdbcCommand(oSQL, DBCon)
            myCmd.ExecuteNonQuery()
            IsSuccess = True
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            If DBToBeClosed Then
                MyODBC.CloseConn(DBCon)
            End If
        End Try
        Return IsSuccess
    End Function

    ''' <summary>
    ''' Runs DBCC SHRINKFILE with the given name through Exec, then a log backup written to the NUL
    ''' device, whose output is discarded. Both statements run on the same connection, in this
    ''' order. A failure in either shows the error and returns False.
    ''' </summary>
    Public Shared Function CompressSQLDB(ByVal DBCon As OdbcConnection, ByVal DBToCompress As String) As Boolean
        Dim DBToBeClosed As Boolean = False
        Dim myCmd As OdbcCommand = Nothing
        Dim oSQL As String = ""
        Dim IsSuccess As Boolean = False

        Try
            If DBCon.State = ConnectionState.Closed Then
                DBCon.Open()
                DBToBeClosed = True
            End If

            oSQL = "Exec ('DBCC SHRINKFILE (" & DBToCompress & ")') "
            myCmd = New Odbc.OdbcCommand(oSQL, DBCon)
            myCmd.ExecuteNonQuery()

            oSQL = "Backup Log " & DBToCompress & " to disk = 'NUL'"
            myCmd = New Odbc.OdbcCommand(oSQL, DBCon)
            myCmd.ExecuteNonQuery()
            IsSuccess = True
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            If DBToBeClosed Then
                MyODBC.CloseConn(DBCon)
            End If
        End Try
        Return IsSuccess
    End Function

    '--------------------
    Public Shared Function CheckNullStr(ByVal odbcField As Object) As String
        ' Nothing and DBNull both give "", and any other value gives its ToString.
        ' HasDBFieldBeenChanged relies on this to treat null and empty alike.
        Dim RetStr As String = ""

        Try
            If Not odbcField Is Nothing AndAlso Not odbcField Is DBNull.Value Then
                RetStr = odbcField.ToString
            End If
        Catch
            Throw
        End Try

        Return RetStr
    End Function

    Public Shared Function CheckNullNum(ByVal odbcField As Object) As Single
        ' Nothing and DBNull give 0. Other values go through their text, so a Decimal 1.5 becomes
        ' "1.5" and then 1.5, and non-numeric text throws FormatException. The result is a Single,
        ' so 123456789 comes back as about 1.234568E+08.
        Dim RetInt As Single = 0

        Try
            If Not odbcField Is Nothing AndAlso Not odbcField Is DBNull.Value Then
                RetInt = Convert.ToSingle(odbcField.ToString)
            End If
        Catch
            Throw
        End Try

        Return RetInt
    End Function

    ''' <summary>
    ''' Compares the text forms of the current and original versions. A change from DBNull to ""
    ''' therefore does not count. A row with no Original version, such as a newly added one, counts
    ''' as changed once the field holds any non-empty text.
    ''' </summary>
    Public Shared Function HasDBFieldBeenChanged(ByVal Row As DataRow, ByVal ColumnName As String) As Boolean
        Dim TestValue As Boolean = False

        Try
            If Row.HasVersion(DataRowVersion.Original) Then
                If CheckNullStr(Row(ColumnName, DataRowVersion.Current)) <> CheckNullStr(Row(ColumnName, DataRowVersion.Original)) Then
                    TestValue = True
                End If
            Else
                If CheckNullStr(Row(ColumnName, DataRowVersion.Current)) = "" Then
                    'Do nothing because it was never set, changed or created
                Else
                    TestValue = True
                End If
            End If
        Catch
            Throw
        End Try

        Return TestValue

    End Function

    ''' <summary>
    ''' Its member names are written straight into the SQL that DeleteItem builds, as "Drop Column"
    ''' or "Drop Constraint".
    ''' </summary>
    Friend Enum TableItemType
        Constraint
        Column
    End Enum

    Friend Class Indexes

        ''' <summary>
        ''' The statement form depends on GlobalVars.mIsMSAccessDB: "Drop Index [T].[I]" for SQL
        ''' Server and "Drop Index [I] On [T]" for Access. The command is disposed whether or not it
        ''' fails.
        ''' </summary>
        Public Shared Sub Delete(ByVal DBCon As OdbcConnection, ByVal TableName As String, ByVal IndexName As String, ByVal DBTrans As OdbcTransaction)
            Dim AccessSQL As String
            Dim ServerSQL As String
            Dim myCmd As OdbcCommand

            ServerSQL = "Drop Index [" & TableName & "].[" & IndexName & "]"
            AccessSQL = "Drop Index [" & IndexName & "] On [" & TableName & "]"
            myCmd = New OdbcCommand("", DBCon, DBTrans)
            Try
                If GlobalVars.mIsMSAccessDB Then
                    myCmd.CommandText = AccessSQL
                Else
                    myCmd.CommandText = ServerSQL
                End If
                myCmd.ExecuteNonQuery()
            Catch ex As Exception
                Throw
            Finally
                myCmd.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Looks up the name in Sys.Indexes across every table, with Nothing read as "". Any error,
        ''' including a database without Sys.Indexes, gives False. The return value is set in
        ''' Finally, so it holds even when an exception is caught.
        ''' </summary>
        Public Shared Function DoesExist(ByVal DBCon As OdbcConnection, ByVal DBTrans As OdbcTransaction, ByVal IndexName As String) As Boolean
            Dim Exists As Boolean
            Dim da As OdbcDataAdapter
            Dim dt As New DataTable

            da = New OdbcDataAdapter("Select * From Sys.Indexes Where Name = ?", DBCon)
            Try
                da.SelectCommand.Transaction = DBTrans
                da.SelectCommand.Parameters.AddWithValue("Name", If(IndexName, ""))
                da.Fill(dt)
                Exists = Not (dt.Rows.Count = 0)
            Catch ex As Exception
                Exists = False
            Finally
                DoesExist = Exists
                da.Dispose()
                dt.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Checks through the ODBC schema collection, and errors propagate. When DataSource reads
        ''' ACCESS, all indexes of the table are fetched and column 5, the index name in ODBC
        ''' statistics rows, is compared without case. Otherwise table and index name are both
        ''' passed as restrictions, and any returned row counts as found.
        ''' </summary>
        Public Shared Function DoesExist(ByVal DBCon As OdbcConnection, ByVal DBTrans As OdbcTransaction, ByVal IndexName As String, ByVal TableName As String) As Boolean
            Dim Restrictions As String()
            Dim Exists As Boolean = False
            Dim dt As New DataTable

            Try
                If DBCon.DataSource.ToUpper = "ACCESS" Then
                    Restrictions = {Nothing, Nothing, TableName}
                    dt = DBCon.GetSchema("Indexes", Restrictions)
                    For Each dr As DataRow In dt.Rows
                        If dr(5).ToString.ToUpper = IndexName.ToUpper Then
                            Exists = True
                            Exit For
                        End If
                    Next
                Else
                    Restrictions = {"", "", TableName, IndexName}
                    Restrictions(2) = TableName
                    Restrictions(3) = IndexName
                    dt = DBCon.GetSchema("Indexes", Restrictions)
                    If dt.Rows.Count > 0 Then
                        Exists = True
                    End If
                End If
            Catch ex As Exception
                Throw
            Finally
                DoesExist = Exists
                dt.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Creates an index only when the four-argument DoesExist finds none by that name on the
        ''' table. Ascending sets the order for every column. For SQL Server, unique, not clustered,
        ''' on columns A and B, the text is "Create Unique NonClustered  Index [IX] On [dbo].[T]([A]
        ''' Asc, [B] Asc) On [Primary] ". The Access form drops clustering, owner and filegroup. On
        ''' failure the SQL text is stored in ex.Data under "AI".
        ''' </summary>
        Public Shared Sub Add(ByVal DBCon As OdbcConnection, ByVal DBTrans As OdbcTransaction, ByVal TableName As String, ByVal IndexName As String, ByVal IndexColumns As String(), ByVal Unique As Boolean, Optional ByVal Clustered As Boolean = False, Optional ByVal Owner As String = "dbo", Optional ByVal Ascending As Boolean = True, Optional ByVal CreateONFileGroup As String = "Primary")
            Dim myCmd As OdbcCommand
            Dim ColumnList As String
            Dim sSQL As String = "Create "

            ColumnList = ""
            myCmd = New OdbcCommand("", DBCon, DBTrans)
            If DoesExist(DBCon, DBTrans, IndexName, TableName) = False Then
                Dim ColName As String
                Try
                    For Each ColName In IndexColumns
                        If Ascending Then
                            ColumnList = ColumnList & "[" & ColName & "] Asc, "
                        Else
                            ColumnList = ColumnList & "[" & ColName & "] Desc, "
                        End If
                    Next
                    ' Cuts the trailing ", ". An empty IndexColumns leaves length 0, so Substring
                    ' gets -2 and throws, and that exception is rethrown with the SQL attached.
                    ColumnList = ColumnList.Substring(0, ColumnList.Length - 2)

                    If Unique Then
                        sSQL &= "Unique "
                    End If

                    If GlobalVars.mIsMSAccessDB Then
                        sSQL = sSQL & " Index [" & IndexName & "] On [" & TableName & "](" & ColumnList & ")"
                    Else
                        If Clustered Then
                            sSQL &= "Clustered "
                        Else
                            sSQL &= "NonClustered "
                        End If
                        sSQL = sSQL & " Index [" & IndexName & "] On [" & Owner & "].[" & TableName & "](" & ColumnList & ") On [" & CreateONFileGroup & "] "
                    End If

                    myCmd.CommandText = sSQL
                    myCmd.ExecuteNonQuery()
                Catch ex As Exception
                    ex.Data.Add("AI", sSQL)
                    Throw
                End Try
            End If
        End Sub

    End Class

    Friend Class Columns

        ''' <summary>
        ''' Alters a column when its SQL type name differs from NewType's name, ignoring case, or,
        ''' if the type is the same, when MaxLength is below NewSize. A column that is varchar(50)
        ''' and asked for VarChar with size 100 gets "Alter Table [T] Alter Column [C] VarChar
        ''' (100)". Nothing happens when the type matches and the column is already at least
        ''' NewSize, so columns are never narrowed. ColumnName must exist, or dt.Columns returns
        ''' Nothing and the lookup throws.
        ''' </summary>
        Public Shared Sub ChangeTypeOrSize(ByVal DBCon As OdbcConnection, ByVal DBTrans As OdbcTransaction, ByVal TableName As String, ByVal ColumnName As String, ByVal NewType As OdbcType, ByVal NewSize As Long, Optional ByVal Required As Boolean = False)
            Dim sSQL As String
            Dim da As OdbcDataAdapter
            Dim myCmd As OdbcCommand
            Dim dt As New DataTable

            da = New OdbcDataAdapter("Select * From [" & TableName & "] Where 1=2", DBCon)
            myCmd = New OdbcCommand("", DBCon, DBTrans)
            sSQL = ""
            Dim TypeName As String = "", ColTypeName As String = ""
            Try
                da.SelectCommand.Transaction = DBTrans
                ' With the key schema, Fill also sets each column's MaxLength.
                da.MissingSchemaAction = MissingSchemaAction.AddWithKey
                ' Fill opens and closes a closed connection on its own, but ExecuteReader below
                ' needs it open, so DBCon must already be open.
                da.Fill(dt)
                TypeName = [Enum].GetName(NewType.GetType, NewType)
                ' The column's own SQL type name, e.g. "varchar", is compared with the OdbcType name.
                Using Rdr As OdbcDataReader = da.SelectCommand.ExecuteReader()
                    ColTypeName = Rdr.GetDataTypeName(dt.Columns(ColumnName).Ordinal)
                End Using

                If ColTypeName.ToLower <> TypeName.ToLower Then
                    ' The OdbcType member name is written as the SQL type. BigInt takes no size and
                    ' forces Not Null, Decimal is always (18,2), a positive NewSize adds a length,
                    ' and -2 adds (MAX). VarChar, 50, Required gives "Alter Table [T] Alter Column
                    ' [C] VarChar (50) Not Null".
                    sSQL = "Alter Table [" & TableName & "] Alter Column [" & ColumnName & "] " & TypeName
                    If NewType = OdbcType.BigInt Then
                        Required = True
                    ElseIf NewType = OdbcType.Decimal Then
                        sSQL &= " (18,2) "
                    ElseIf NewSize > 0 Then
                        sSQL = sSQL & " (" & NewSize & ")"
                    ElseIf NewSize = -2 Then
                        sSQL &= " (MAX)"
                    End If
                    If Required Then
                        sSQL &= " Not Null"
                    End If
                    myCmd.CommandText = sSQL
                    myCmd.ExecuteNonQuery()
                ElseIf dt.Columns(ColumnName).MaxLength < NewSize Then
                    dt.Clear()
                    sSQL = "Alter Table [" & TableName & "] Alter Column [" & ColumnName & "] " & [Enum].GetName(NewType.GetType, NewType) & " (" & NewSize.ToString & ")"
                    If Required Then
                        sSQL &= " Not Null"
                    End If
                    myCmd.CommandText = sSQL
                    myCmd.ExecuteNonQuery()
                End If
            Catch ex As Exception
                Throw
            Finally
                da.Dispose()
                dt.Dispose()
                myCmd.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Renames a column with SQL Server's sp_rename. The old name is qualified and the new one
        ''' bare, so table Orders, Qty and Quantity rename Orders.Qty to Quantity. Both names go in
        ''' as parameters, so no quoting is needed.
        ''' </summary>
        Public Shared Sub ChangeName(ByVal DBCon As OdbcConnection, ByVal DBTrans As OdbcTransaction, ByVal TableName As String, ByVal OldColumnName As String, ByVal NewColumnName As String)
            Dim myCmd As OdbcCommand

            myCmd = New OdbcCommand("Exec sp_rename ?, ?, 'Column'", DBCon, DBTrans)
            myCmd.Parameters.AddWithValue("OldName", TableName & "." & OldColumnName)
            myCmd.Parameters.AddWithValue("NewName", If(NewColumnName, ""))
            Try
                myCmd.ExecuteNonQuery()
            Catch ex As Exception
                Throw
            Finally
                myCmd.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Adds a column unless Columns.DoesExist already finds it. For Access, defaults are
        ''' dropped and Decimal, Text and BigInt become Currency, Memo and AutoIncrement. Decimal
        ''' and BigInt are also switched to Numeric, so the size branches below skip them. For SQL
        ''' Server, Text becomes varchar(max), and every BigInt column becomes a required
        ''' IDENTITY(1,1). On failure the SQL is stored in ex.Data.
        ''' </summary>
        Public Shared Sub Add(ByVal DBCon As OdbcConnection, ByVal DBTrans As OdbcTransaction, ByVal TableName As String, ByVal ColumnName As String, ByVal ColumnType As OdbcType, ByVal Required As Boolean, Optional ByVal Width As Integer = -1, Optional ByVal DefaultValue As Object = Nothing)
            Dim myCmd As OdbcCommand
            Dim sSQL As String = ""
            Dim TypeName As String = ""

            myCmd = New OdbcCommand("", DBCon, DBTrans)
            If DoesExist(DBCon, DBTrans, TableName, ColumnName) = False Then
                Try
                    TypeName = [Enum].GetName(ColumnType.GetType, ColumnType)
                    If MyODBC.IsAccessDB(DBCon) Then
                        DefaultValue = Nothing
                        If ColumnType = OdbcType.Decimal Then
                            TypeName = "Currency"
                            ColumnType = OdbcType.Numeric
                        ElseIf ColumnType = OdbcType.Text Then
                            TypeName = "Memo"
                            Width = 0
                        ElseIf ColumnType = OdbcType.BigInt Then
                            TypeName = "AutoIncrement"
                            ColumnType = OdbcType.Numeric
                        End If
                    ElseIf ColumnType = OdbcType.Text Then
                        TypeName = "varchar(max)"
                        Width = -1
                    End If

                    sSQL = "Alter Table [" & TableName & "] Add [" & ColumnName & "] " & TypeName
                    If ColumnType = OdbcType.BigInt Then
                        sSQL &= " IDENTITY(1,1) "
                        Required = True
                    ElseIf ColumnType = OdbcType.Decimal Then
                        sSQL &= " (18,2) "
                    ElseIf Width > 0 Then
                        sSQL = sSQL & " (" & Width & ")"
                    ElseIf Width = -2 Then
                        sSQL &= " (MAX)"
                    End If
                    If Required Then
                        sSQL &= " Not Null"
                    End If
                    ' The default is appended raw, so text needs its own quotes. VarChar,
                    ' required, width 20, with "''" gives "Alter Table [T] Add [C] VarChar (20)
                    ' Not Null Constraint [DF_T_C] Default ''". This DF_ name is the one
                    ' DeleteItem and DeleteColumn drop before removing a column.
                    If DefaultValue IsNot Nothing Then
                        sSQL = sSQL & " Constraint [DF_" & TableName & "_" & ColumnName & "] Default "
                        sSQL &= DefaultValue.ToString
                    End If

                    myCmd.CommandText = sSQL
                    myCmd.ExecuteNonQuery()
                Catch ex As Exception
                    ex.Data.Add(modErrorHandler.ErrorDataTypes.SQL, sSQL)
                    Throw
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Reads only the schema through a select that matches no rows. A name containing a dot,
        ''' such as "dbo.T", is used without brackets so both parts are kept. Any error, such as a
        ''' missing table, gives False, so a missing table cannot be told apart from a missing
        ''' column.
        ''' </summary>
        Public Shared Function DoesExist(ByRef DBCon As OdbcConnection, ByVal DBTrans As OdbcTransaction, ByVal TableName As String, ByVal ColumnName As String) As Boolean
            Dim Exists As Boolean
            Dim da As OdbcDataAdapter
            Dim sSQL As String
            Dim dt As New DataTable

            da = Nothing
            sSQL = ""
            Try
                If TableName.IndexOf(".") > 0 Then
                    sSQL = "Select * From " & TableName & " Where 1=2"
                Else
                    sSQL = "Select * From [" & TableName & "] Where 1=2"
                End If
                da = New OdbcDataAdapter(sSQL, DBCon)
                da.SelectCommand.Transaction = DBTrans
                da.Fill(dt)
                Exists = dt.Columns.Contains(ColumnName)
            Catch ex As Exception
                Exists = False
            Finally
                da.Dispose()
                dt.Dispose()
            End Try
            Return Exists
        End Function

        ''' <summary>
        ''' Checks the row's own table, without a database query. An exception, such as from a
        ''' Nothing row, gives False.
        ''' </summary>
        Public Shared Function DoesExist(ByVal Row As DataRow, ByVal ColName As String) As Boolean
            Dim Exists As Boolean = False

            Try
                If Row.Table.Columns.Contains(ColName) Then
                    Exists = True
                End If
            Catch ex As Exception
                Exists = False
            Finally
                DoesExist = Exists
            End Try
        End Function

    End Class

    Friend Class Tables

        ''' <summary>
        ''' On Access, counting rows succeeds for any existing table, even an empty one, and fails
        ''' for a missing one. SQL Server 9 and later uses Sys.Tables or Sys.Views. Any lower
        ''' SQLVersion, including -1, uses SysObjects type 'U' and ignores IsView. No row gives
        ''' Nothing and any error gives False. The connection is opened only if needed and closed
        ''' again in Finally.
        ''' </summary>
        Public Shared Function DoesExist(ByVal DBCon As OdbcConnection, ByVal DBTRans As OdbcTransaction, ByVal TableOrViewName As String, Optional ByVal IsView As Boolean = False) As Boolean
            Dim ConnToBeClosed As Boolean
            Dim myCmd As OdbcCommand
            Dim Exists As Boolean = False

            myCmd = Nothing
            ConnToBeClosed = False
            Dim Result As String
            Dim sSQL As String = ""
            Result = Nothing
            Try
                If GlobalVars.mIsMSAccessDB Then
                    sSQL = "Select Count(*) From [" & TableOrViewName & "]"
                ElseIf GlobalVars.SQLVersion >= 9 Then
                    If IsView = False Then
                        sSQL = "Select Name From Sys.Tables Where Name = ?"
                    Else
                        sSQL = "Select Name From Sys.Views Where Name = ?"
                    End If
                Else
                    sSQL = "Select Name From SysObjects Where [Type] = 'U' And Name = ?"
                End If

                myCmd = New OdbcCommand(sSQL, DBCon, DBTRans)
                If Not GlobalVars.mIsMSAccessDB Then
                    myCmd.Parameters.AddWithValue("Name", If(TableOrViewName, ""))
                End If
                If DBCon.State <> ConnectionState.Open Then
                    DBCon.Open()
                    ConnToBeClosed = True
                End If
                Result = myCmd.ExecuteScalar
                If Result IsNot Nothing Then
                    Exists = True
                End If
            Catch ex As Exception
                Exists = False
            Finally
                myCmd.Dispose()
                If ConnToBeClosed Then
                    DBCon.Close()
                End If
            End Try
            Return Exists
        End Function

        ''' <summary>
        ''' The drop runs only when Tables.DoesExist finds the table, so a missing table is no
        ''' error.
        ''' </summary>
        Public Shared Sub Delete(ByVal DBCon As OdbcConnection, ByVal TableName As String, ByVal DBTrans As OdbcTransaction)
            Dim sSQL As String = "Drop Table [" & TableName & "]"
            Dim myCmd As New OdbcCommand(sSQL, DBCon, DBTrans)

            Try
                If DoesExist(DBCon, DBTrans, TableName) Then
                    myCmd.ExecuteNonQuery()
                End If
            Catch ex As Exception
                Throw
            Finally
                myCmd.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Builds SQL with the names unbracketed, for example "Alter Table T Drop Column C". For a
        ''' column, it first drops the default constraint named DF_T_C, ignoring any error such as
        ''' no such constraint, since SQL Server will not drop a column still bound to a default.
        ''' The second statement's errors propagate.
        ''' </summary>
        Public Shared Sub DeleteItem(ByVal DBCon As OdbcConnection, ByVal TableName As String, ByVal ItemName As String, ByVal ItemType As TableItemType, ByVal DBTrans As OdbcTransaction)
            Dim DefaultSQL As String
            Dim sSQL As String
            Dim myCmd As OdbcCommand

            sSQL = "Alter Table " & TableName & " Drop " & ItemType.ToString & " " & ItemName & " "
            DefaultSQL = "Alter Table " & TableName & " Drop Constraint DF_" & TableName & "_" & ItemName & ""
            myCmd = Nothing
            Try
                If ItemType = TableItemType.Column Then
                    Try
                        myCmd = New OdbcCommand(DefaultSQL, DBCon, DBTrans)
                        myCmd.ExecuteNonQuery()
                    Catch ex As Exception
                    End Try
                End If
                myCmd = New OdbcCommand(sSQL, DBCon, DBTrans)
                myCmd.ExecuteNonQuery()
            Catch ex As Exception
                Throw
            Finally
                myCmd.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Renames a table with sp_rename, without an object type, passing both names as
        ''' parameters.
        ''' </summary>
        Public Shared Sub ChangeName(ByVal DBCon As OdbcConnection, ByVal DBTrans As OdbcTransaction, ByVal OldTableName As String, ByVal NewTableName As String)
            Dim myCmd As OdbcCommand

            myCmd = New OdbcCommand("Exec sp_rename ?, ?", DBCon, DBTrans)
            myCmd.Parameters.AddWithValue("OldName", If(OldTableName, ""))
            myCmd.Parameters.AddWithValue("NewName", If(NewTableName, ""))
            Try
                myCmd.ExecuteNonQuery()
            Catch ex As Exception
                Throw
            Finally
                myCmd.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Counts every row, or with ActiveOnly only rows where Active = 1. The table name is used
        ''' unbracketed, so qualified names work. Any error, including a table without an Active
        ''' column, gives 0, the same as an empty table.
        ''' </summary>
        Public Shared Function RecordCount(ByVal DBCon As OdbcConnection, ByVal DBTRans As OdbcTransaction, ByVal TableName As String, Optional ByVal ActiveOnly As Boolean = False) As Long
            Dim ConnToBeClosed As Boolean
            Dim myCmd As OdbcCommand
            Dim RecCount As Long = 0

            myCmd = Nothing
            ConnToBeClosed = False
            Dim sSQL As String = ""
            Try
                sSQL = "Select Count(*) From " & TableName
                If ActiveOnly Then
                    sSQL &= " Where Active = 1 "
                End If
                myCmd = New OdbcCommand(sSQL, DBCon, DBTRans)
                If DBCon.State <> ConnectionState.Open Then
                    DBCon.Open()
                    ConnToBeClosed = True
                End If
                RecCount = CLng(myCmd.ExecuteScalar)
            Catch ex As Exception
                RecCount = 0
            Finally
                myCmd.Dispose()
                If ConnToBeClosed Then
                    DBCon.Close()
                End If
            End Try
            Return RecCount
        End Function

        ''' <summary>
        ''' Writes each row as "Name = value" lines to the console, followed by a separator line.
        ''' DBNull values print as empty text.
        ''' </summary>
        Public Shared Sub DisplayData(ByVal Table As DataTable)
            Dim Row As DataRow
            Dim Col As DataColumn

            Try
                For Each Row In Table.Rows
                    For Each Col In Table.Columns
                        Console.WriteLine("{0} = {1}", Col.ColumnName, Row(Col))
                    Next
                    Console.WriteLine("============================")
                Next
            Catch ex As Exception
                Throw
            End Try
        End Sub

    End Class

    Friend Class Triggers

        ''' <summary>
        ''' Returns False without querying when the connection is not open, and does not open it.
        ''' Otherwise sysobjects is searched for a trigger ('TR') of that name, and query errors
        ''' propagate.
        ''' </summary>
        Public Shared Function DoesExist(ByVal DBCon As OdbcConnection, ByVal DBTrans As OdbcTransaction, ByVal TriggerName As String) As Boolean
            Dim myCmd As OdbcCommand
            Dim Exists As Boolean = False

            myCmd = New OdbcCommand("", DBCon, DBTrans)
            Try
                If DBCon.State <> ConnectionState.Open Then
                    Exists = False
                Else
                    myCmd.CommandText = "Select Name from sysobjects where name = ? and type = 'TR'"
                    myCmd.Parameters.AddWithValue("Name", If(TriggerName, ""))
                    Dim Result As Object = myCmd.ExecuteScalar()
                    Exists = Not (Result Is Nothing OrElse Result Is DBNull.Value)
                End If
            Catch ex As Exception
                Throw
            Finally
                myCmd.Dispose()
            End Try
            Return Exists
        End Function

    End Class

    Friend Class OldMethods

        ''' <summary>
        ''' Drops the DF_Table_Column default, ignoring any error, then drops the column only if
        ''' Columns.DoesExist still finds it. Unlike DeleteItem, names are bracketed. One command
        ''' object is reused with new text for the second statement.
        ''' </summary>
        Public Sub DeleteColumn(ByVal DBCon As OdbcConnection, ByVal TableName As String, ByVal ColumnName As String, ByVal DBTrans As OdbcTransaction)
            Dim sSQL As String
            Dim DefaultSQL As String
            Dim myCmd As OdbcCommand

            sSQL = "Alter Table [" & TableName & "] Drop Column [" & ColumnName & "]"
            DefaultSQL = "Alter Table [" & TableName & "] Drop Constraint [DF_" & TableName & "_" & ColumnName & "]"
            myCmd = New OdbcCommand(DefaultSQL, DBCon, DBTrans)
            Try
                Try
                    myCmd.ExecuteNonQuery()
                Catch ex As Exception
                End Try
                If MyODBC.Columns.DoesExist(DBCon, DBTrans, TableName, ColumnName) Then
                    myCmd.CommandText = sSQL
                    myCmd.ExecuteNonQuery()
                End If
            Catch ex As Exception
                Throw
            Finally
                myCmd.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Drops a named constraint with bracketed names, and errors propagate.
        ''' </summary>
        Public Sub DeleteConstraint(ByVal DBCon As OdbcConnection, ByVal TableName As String, ByVal ConstraintName As String, ByVal DBTrans As OdbcTransaction)
            Dim sSQL As String
            Dim myCmd As OdbcCommand

            sSQL = "Alter Table [" & TableName & "] Drop Constraint [" & ConstraintName & "]"
            myCmd = New OdbcCommand(sSQL, DBCon, DBTrans)
            Try
                myCmd.ExecuteNonQuery()
            Catch ex As Exception
                Throw
            Finally
                myCmd.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Same rules as the shared SetDBFieldOld, but the column is looked up in the row's own
        ''' table.
        ''' </summary>
        Public Sub SetDBFieldOld(ByVal DRow As DataRow, ByVal Column As String, ByVal NewValue As String)
            Dim DCol As DataColumn = DRow.Table.Columns(Column)
            Try
                If (DCol.AllowDBNull = True) AndAlso (NewValue.Trim = "") Then
                    DRow.Item(Column) = DBNull.Value
                ElseIf Len(NewValue) > DCol.MaxLength AndAlso DCol.MaxLength > 0 Then
                    DRow.Item(Column) = Mid(NewValue, 1, DCol.MaxLength)
                Else
                    DRow.Item(Column) = NewValue
                End If
            Catch ex As Exception
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' IDENT_CURRENT returns the last identity value made for the table in any session, so it
        ''' may come from another session's insert. A table with no identity gives NULL, which CLng
        ''' cannot convert, so the call throws. A connection that was closed is opened just for this
        ''' query.
        ''' </summary>
        Public Shared Function GetIdentityInteger(ByVal DBCon As OdbcConnection, ByVal TableName As String, Optional ByVal DBTran As OdbcTransaction = Nothing) As Long
            Dim Identity As Long
            Dim myCmd As New OdbcCommand("Select IDENT_CURRENT (?)", DBCon, DBTran)

            myCmd.Parameters.AddWithValue("TableName", If(TableName, ""))
            Identity = -1
            Try
                If DBCon.State = ConnectionState.Closed Then
                    DBCon.Open()
                    Identity = CLng(myCmd.ExecuteScalar)
                    DBCon.Close()
                Else
                    Identity = CLng(myCmd.ExecuteScalar)
                End If
            Catch ex As Exception
                Throw
            Finally
                myCmd.Dispose()
                GetIdentityInteger = Identity
            End Try
        End Function

        ''' <summary>
        ''' A string is wrapped in single quotes for embedding in SQL text, so "abc" becomes
        ''' "'abc'". Any other value, a Guid object included, is returned as is.
        ''' </summary>
        Public Function EncodeGUID(ByVal GUID As Object) As Object
            Try
                If TypeOf GUID Is String Then
                    Return "'" & GUID.ToString & "'"
                Else
                    Return GUID
                End If
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Nothing and DBNull give False. Otherwise CBool decides, so "True" and 1 give True, and
        ''' text like "yes" throws.
        ''' </summary>
        Public Shared Function CheckNullBool(ByVal odbcField As Object) As Boolean
            Dim RetBool As Boolean = False

            Try
                If odbcField IsNot Nothing AndAlso odbcField IsNot DBNull.Value Then
                    RetBool = CBool(odbcField)
                End If
            Catch ex As Exception
                Throw
            Finally
                CheckNullBool = RetBool
            End Try
        End Function

        ''' <summary>
        ''' Returns the first column of the first row as text, with WhereClause inserted as written.
        ''' No matching row gives Nothing, and any error, including a DBNull value that cannot
        ''' become a String, gives "". A connection opened here is closed through CloseConn.
        ''' </summary>
        Public Function GetDBField(ByRef DBCon As OdbcConnection, ByVal TableName As String, ByVal ColumnName As String, ByVal WhereClause As String) As String
            Dim ConnToBeClosed As Boolean
            Dim myCmd As OdbcCommand
            Dim RetStr As String = ""

            ConnToBeClosed = False
            myCmd = New OdbcCommand("Select [" & ColumnName & "] From [" & TableName & "] Where " & WhereClause, DBCon)
            Try
                If DBCon.State = ConnectionState.Closed Then
                    DBCon.Open()
                    ConnToBeClosed = True
                End If
                RetStr = myCmd.ExecuteScalar
            Catch ex As Exception
                RetStr = ""
            Finally
                GetDBField = RetStr
                myCmd.Dispose()
                If ConnToBeClosed Then
                    MyODBC.CloseConn(DBCon)
                End If
            End Try
        End Function

        ''' <summary>
        ''' On Access the GUID is made locally, and on SQL Server by NewID(), both returned in
        ''' hyphenated text form. A connection that was closed is opened just for the query and
        ''' closed again.
        ''' </summary>
        Public Shared Function GetNewGUID(ByVal DBCon As OdbcConnection, Optional ByVal DBTran As OdbcTransaction = Nothing) As String
            Dim NewGUID As String
            Dim myCmd As New OdbcCommand("Select NewID()", DBCon, DBTran)

            NewGUID = ""
            Try
                If GlobalVars.mIsMSAccessDB Then
                    NewGUID = Guid.NewGuid.ToString
                ElseIf DBCon.State = ConnectionState.Closed Then
                    DBCon.Open()
                    NewGUID = myCmd.ExecuteScalar.ToString
                    DBCon.Close()
                Else
                    NewGUID = myCmd.ExecuteScalar.ToString
                End If
            Catch ex As Exception
                Throw
            Finally
                myCmd.Dispose()
                GetNewGUID = NewGUID
            End Try
        End Function

        ''' <summary>
        ''' Unlike the shared CloseDR, an error while closing is not caught here.
        ''' </summary>
        Public Sub CloseDR(ByRef DR As OdbcDataReader)
            If DR IsNot Nothing Then
                DR.Close()
            End If
        End Sub

        ''' <summary>
        ''' Opens only a Closed connection. One in any other state, such as Broken, is left as it
        ''' is.
        ''' </summary>
        Public Sub OpenConn(ByRef DBCon As OdbcConnection)
            If DBCon.State = ConnectionState.Closed Then
                DBCon.Open()
            End If
        End Sub

    End Class

End Class

End Namespace
