' Builds and runs an aging query over ActivityLog, summing active, non-zero balances either into
' one system-wide row or per client or care provider. Load picks the description, activity and
' join expressions for the chosen grouping, adds the optional ID and date filters, and fills the
' placeholders of a SQL template. GetAgingSQL turns the ListView's column names into one summed
' column each. The properties then read the current result row by the aliases the query gives,
' with AgingValue taking a ListView column name.
Imports SeltaNia.MyUtils
Imports SeltaNia.SearchUtils

''' <summary>
''' Used to get the aging report for display
''' </summary>
Public Class classDashboardAging_List
    Inherits classGenericDataAccessList

    Private Const mTableName As String = ""

    Private Const mSQLFromClause As String = "SELECT @Desc As Description, @Active As [Active] " +
                                                     ", Sum(IIF(DateDiff('d', InvoiceDate, Now) Is Null, Balance, 0)) As [N/A] " +
                                                     " @Aging " +
                                                     ", Sum(Balance) As [Total] " +
                                             "FROM @Join " +
                                             "Where ActivityLog.Active = 1 And ActivityLog.Balance <> 0 " +
                                             " @Group "

    ''' <summary>
    ''' Client label of last name, first name and ID in parentheses. It doubles as the Group By
    ''' expression, so rows group by this text, not by ID alone.
    ''' </summary>
    Private mDescClient As String = "LastName + ', ' + FirstName + ' (' + CStr(People.ID) + ')' "
    Private mDescProvider As String = "LastName + ', ' + FirstName + ' (' + CareProvider.CareProviderID + ')' "
    ''' <summary>
    ''' Aggregated with Max because the Active column is not part of the Group By.
    ''' </summary>
    Private mActiveClient As String = "Max(People.Active) "
    Private mActiveProvider As String = "Max(CareProvider.Active) "
    ''' <summary>
    ''' Inner joins, so ActivityLog rows without a matching person or provider are left out of every
    ''' total.
    ''' </summary>
    Private mJoinClient As String = "People INNER JOIN ActivityLog ON People.ID = ActivityLog.PeopleID"
    Private mJoinProvider As String = "CareProvider INNER JOIN ActivityLog ON CareProvider.CareProviderID = ActivityLog.CareProviderID"

    ''' <summary>
    ''' Used instead of mSQLFromClause when GlobalVars.mIsMSAccessDB is set, so it must keep the
    ''' same placeholders.
    ''' </summary>
    Private Const mAccessFromClause As String = "SELECT @Desc As Description, @Active As [Active] " +
                                                        ", Sum(IIF(DateDiff('d', InvoiceDate, Now) Is Null, Balance, 0)) As [N/A] " +
                                                        " @Aging " +
                                                        ", Sum(Balance) As [Total] " +
                                                "FROM @Join " +
                                                "Where ActivityLog.Active = 1 And ActivityLog.Balance <> 0 " +
                                                " @Group "


    Public Sub New(ByVal DBCon As Odbc.OdbcConnection, Optional ByVal DBTrans As Odbc.OdbcTransaction = Nothing)
        MyBase.New(mTableName, DBCon, DBTrans)
    End Sub

    Public Overloads Sub Load(ByVal FinancialType As ucDashboard.FinancialTypes, ByVal LVCtrl As ListView, ByVal ByIndividual As Boolean, ByVal StartDate As String, ByVal EndDate As String, ByVal SelectedID As String)
        'Builds the aging report and loads its records

        Dim SQLStatement As String = ""
        Dim GroupByClause As String = ""
        Dim GroupField As String = ""
        Dim WhereClause As String = ""
        Dim ActiveClause As String

        GroupByClause = ""
        ActiveClause = ""

        Try
            ' Without ByIndividual and without a SelectedID the report is a single '<System>' row:
            ' no Group By is added and Active is forced to 1 through Max(1). A SelectedID alone
            ' switches to per-individual grouping restricted to that one ID.
            If Not ByIndividual AndAlso String.IsNullOrWhiteSpace(SelectedID) Then   'everybody to Description is systemwide
                GroupField = "'<System>'"
                ActiveClause = "Max(1) "
            Else
                If FinancialType = ucDashboard.FinancialTypes.Clients Then
                    GroupField = mDescClient
                    GroupByClause = "Group By " + GroupField
                    ActiveClause = mActiveClient
                    If Not String.IsNullOrWhiteSpace(SelectedID) Then       'just this one client
                        ' The client ID goes in unquoted after CLng, so a non-numeric SelectedID
                        ' throws, and 0042, for example, becomes 42.
                        WhereClause += " And People.ID = " + CLng(SelectedID).ToString() + " "
                    End If
                Else
                    GroupField = mDescProvider
                    GroupByClause = "Group By " + GroupField
                    ActiveClause = mActiveProvider
                    If Not String.IsNullOrWhiteSpace(SelectedID) Then       'just this one provider
                        ' Provider IDs are text, so they are quoted, with single quotes doubled.
                        WhereClause += " And CareProvider.CareProviderID = " + "'" + SelectedID.Replace("'", "''") + "'" + " "
                    End If
                End If
            End If

            'apply the date filters
            If IsDate(StartDate) Then
                ' A filter is added only when IsDate accepts the text; a date that does not parse
                ' is dropped without any report.
                WhereClause += " And " + GenerateWhereClause(SearchFieldDataType.DateField, "ActivityLog.ActivityDate", SearchType.GreaterThanOrEqualTo, StartDate, "", False, "")
            End If

            If IsDate(EndDate) Then
                WhereClause += " And " + GenerateWhereClause(SearchFieldDataType.DateField, "ActivityLog.ActivityDate", SearchType.LessThanOrEqualTo, EndDate, "", False, "")
            End If

            If GlobalVars.mIsMSAccessDB Then
                SQLStatement = mAccessFromClause
            Else
                SQLStatement = mSQLFromClause
            End If

            ' GroupField is used both as the Description value here and inside GroupByClause, so
            ' the label and the grouping always agree.
            SQLStatement = SQLStatement.Replace("@Desc", GroupField)
            SQLStatement = SQLStatement.Replace("@Aging", GetAgingSQL(LVCtrl))
            ' @Group receives the extra filters followed by the Group By. Each filter begins with
            ' And, so it continues the template's fixed Where conditions.
            SQLStatement = SQLStatement.Replace("@Group", WhereClause + " " + GroupByClause)
            SQLStatement = SQLStatement.Replace("@Active", ActiveClause)
            ' The join still depends on FinancialType in the system-wide case, so even the
            ' '<System>' total counts only rows linked to a client, or only rows linked to a
            ' provider.
            If FinancialType = ucDashboard.FinancialTypes.Clients Then
                SQLStatement = SQLStatement.Replace("@Join", mJoinClient)
            Else
                SQLStatement = SQLStatement.Replace("@Join", mJoinProvider)
            End If

            ' The base Load runs the finished statement; the properties below then read its
            ' current row.
            Load(SQLStatement)

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Adds one summed column per ListView column whose name holds a day range; other columns
    ''' add nothing. "0-30" sums balances 0 to 30 days past InvoiceDate, inclusive. "&gt;90"
    ''' splits into "" and "90" and sums balances over 90 days old. The name becomes the
    ''' alias that AgingValue reads back, and its parts go into the SQL as they are, so they
    ''' must be plain integers.
    ''' </summary>
    Private Function GetAgingSQL(ByVal LVCtrl As ListView) As String
        Dim NewSQLStatement As String = ""
        Dim AgingNumbers() As String = Nothing

        Try
            'finishes the SQL statement with the aging period info that was setup earlier

            For Each LVcol As ColumnHeader In LVCtrl.Columns

                ' The dash is tested first, so a name holding both characters takes this branch.
                ' For a name like 0-30-60, only the first two parts are used.
                If LVcol.Name.Contains("-") Then
                    AgingNumbers = LVcol.Name.Split("-")
                    NewSQLStatement += ", Sum(IIF(DateDiff('d', InvoiceDate, Now) >=" + AgingNumbers(0) + " And DateDiff('d', InvoiceDate, Now) <=" + AgingNumbers(1) + ", Balance, 0)) As [" + LVcol.Name + "] "
                ElseIf LVcol.Name.Contains(">") Then
                    AgingNumbers = LVcol.Name.Split(">")
                    NewSQLStatement += ", Sum(IIF(DateDiff('d', InvoiceDate, Now) >" + AgingNumbers(1) + ", Balance, 0)) As [" + LVcol.Name + "] "
                End If
            Next

        Catch ex As Exception
            Throw ex
        End Try

        ' Returns an empty string when no column matches, leaving only the N/A and Total columns.
        Return NewSQLStatement
    End Function

    Public Property UniqueID() As String

        'Description

        Get
            ' Reads the Description alias, which is the client, provider or '<System>' label that
            ' identifies a row of this summary.
            If mValidRecord AndAlso mRow("Description") IsNot System.DBNull.Value Then
                Return mRow("Description").ToString
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            ' The setters write into the current row without checking for a valid record.
            mRow("Description") = Value
        End Set
    End Property

    Public Property NA() As Decimal

        'N/A column
        Get
            If mValidRecord AndAlso mRow("N/A") IsNot System.DBNull.Value Then
                Return Convert.ToDecimal(mRow("N/A"))
            Else
                Return 0
            End If
        End Get
        Set(ByVal Value As Decimal)
            mRow("N/A") = Value
        End Set
    End Property

    Default Public Property AgingValue(ByVal WhichValue As String) As Decimal

        'Aging period column
        Get
            ' WhichValue must be one of the aliases GetAgingSQL built from the ListView column
            ' names, such as 0-30. A null sum or no current record reads as 0.
            If mValidRecord AndAlso mRow(WhichValue) IsNot System.DBNull.Value Then
                Return Convert.ToDecimal(mRow(WhichValue))
            Else
                Return 0
            End If
        End Get
        Set(ByVal Value As Decimal)
            mRow(WhichValue) = Value
        End Set
    End Property

    Public Property Active() As Boolean

        Get
            If mValidRecord AndAlso mRow("Active") IsNot System.DBNull.Value Then
                ' The system-wide row always reads True, because its Active value is Max(1).
                Return Convert.ToBoolean(mRow("Active"))
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            mRow("Active") = Value
        End Set
    End Property

End Class
