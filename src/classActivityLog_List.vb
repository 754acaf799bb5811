' Lists ActivityLog rows for display, joined to People for each client's name, with read-only
' access to the current row. Load and LoadByUID build only a WHERE fragment and pass it to Search,
' which picks the FROM clause and ORDER BY for Access or the other SQL dialect from
' MyUtils.GlobalVars.mIsMSAccessDB and hands the whole statement to the base Load. Getters read
' mRow while mValidRecord is True and fall back to "", 0 or -1 otherwise. Date bounds are '?'
' parameters on mAdapter's select command, added before Search runs and cleared in Finally.
Option Strict On

Imports SeltaNia.MyUtils.MyODBC


Public Class classActivityLog_List
    Inherits classGenericDataAccessList

    'Const to hold table name
    Private Const mTableName As String = "ActivityLog"

    ''' <summary>
    ''' A left outer join keeps activity rows whose PeopleID has no People row; their FirstName and
    ''' LastName come back null and read as "". Every column a getter reads must be selected here,
    ''' since mRow.Item throws for a column the row lacks.
    ''' </summary>
    Private Const mSQLFromClause As String = "Select ActivityLog.GUID, ActivityLog.PeopleID, " & _
     "ActivityLog.ActivityDate , ActivityLog.ActivityStarted, " & _
     "ActivityLog.ActivityEnded, ActivityLog.CareProviderID , " & _
     "ActivityLog.ActivityID, ActivityLog.Units, ActivityLog.Rate, ActivityLog.Minutes , " & _
     "People.FirstName, People.LastName, ActivityLog.Fee, ActivityLog.Balance, ActivityLog.Price " & _
     "From ActivityLog Left Outer Join [People] ON ActivityLog.PeopleID = People.ID "

    ''' <summary>
    ''' Same column list as mSQLFromClause with the join wrapped in parentheses for Access; a column
    ''' added to one constant must be added to the other.
    ''' </summary>
    Private Const mAccessFromClause As String = "Select ActivityLog.GUID, ActivityLog.PeopleID, " & _
     "ActivityLog.ActivityDate , ActivityLog.ActivityStarted, " & _
       "ActivityLog.ActivityEnded, ActivityLog.CareProviderID , " & _
     "ActivityLog.ActivityID, ActivityLog.Units, ActivityLog.Rate, ActivityLog.Minutes , " & _
     "People.FirstName, People.LastName, ActivityLog.Fee, ActivityLog.Balance, ActivityLog.Price " & _
     "From (ActivityLog Left Outer Join [People] ON ActivityLog.PeopleID = People.ID) "

    Public Sub New(ByVal DBCon As odbc.OdbcConnection, Optional ByVal DBTrans As odbc.OdbcTransaction = Nothing)
        MyBase.New(mTableName, DBCon, DBTrans)
    End Sub

    ''' <summary>
    ''' Active rows are always required and Rate must equal TmpRate exactly, even when TmpRate is 0,
    ''' while the date and client bounds are dropped for empty or invalid input.
    ''' </summary>
    Public Overloads Sub Load(ByVal StartDate As String, ByVal EndDate As String, ByVal ClientID As String, ByVal TmpRate As Integer)
        Dim TmpFilters As String = " ActivityLog.Active = 1 "
        Try
            If IsDate(StartDate) = True Then
                ' Date parameters, as in classActivityLog.Load, suit any culture and database.
                TmpFilters &= "And ActivityDate >= ? "
                ' Placeholders are matched by position, so StartDate must be added before EndDate,
                ' in the same order as their text.
                mAdapter.SelectCommand.Parameters.AddWithValue("StartDate", Convert.ToDateTime(StartDate).Date)
            End If
            If IsDate(EndDate) = True Then
                TmpFilters &= "And ActivityDate <= ? "
                mAdapter.SelectCommand.Parameters.AddWithValue("EndDate", Convert.ToDateTime(EndDate).Date)
            End If
            If String.IsNullOrWhiteSpace(ClientID) = False Then
                ' CLng rejects non-numeric text with an exception, which is rethrown after Finally
                ' clears any date parameters already added.
                TmpFilters &= "And PeopleID = " & CLng(ClientID) & " "
            End If
            TmpFilters &= " And Rate = " & TmpRate
            ' Nothing is passed for the ListView; Search prefixes the fragment with Where.
            Search(Nothing, TmpFilters)
        Catch ex As Exception
            Throw
        Finally
            mAdapter.SelectCommand.Parameters.Clear()
        End Try
    End Sub


    ''' <summary>
    ''' Unlike Load, no Active filter is applied, so an inactive row is still found by its GUID;
    ''' apostrophes are doubled so the GUID stays one SQL literal.
    ''' </summary>
    Public Overridable Overloads Sub LoadByUID(ByVal UID As String)
        Dim TmpSQL As String = " ActivityLog.GUID = '" & Replace(UID, "'", "''") & "' "
        Try
            Search(Nothing, TmpSQL)
        Catch ex As Exception
            Throw
        End Try
    End Sub


    Public Overloads Sub Search(ByVal LVSearch As ListView, Optional ByVal WhereSQL As String = Nothing)
        Dim TmpSQL As String = Nothing
        Dim TmpOrderSQL As String = ""
        Dim TmpFromClause As String
        Try
            If MyUtils.GlobalVars.mIsMSAccessDB = True Then
                TmpFromClause = mAccessFromClause
                ' Access joins text with &, while the other dialect uses + and needs PeopleID
                ' converted to varchar, since + with a number would make the server attempt a
                ' numeric conversion. The sort key has the same shape as the Client property, so
                ' rows come out in the order of that text, then by date and start time.
                TmpOrderSQL = " Order By LastName & ', ' & FirstName & '(' & PeopleID & ')', ActivityDate, ActivityStarted "
            Else
                TmpFromClause = mSQLFromClause
                TmpOrderSQL = " Order By LastName + ', ' + FirstName + '(' + convert(varchar, PeopleID) + ')', ActivityDate, ActivityStarted "
            End If

            ' When WhereSQL is Nothing no WHERE is added and every row comes back, active or not.
            If WhereSQL Is Nothing = False Then
                If TmpSQL Is Nothing = False Then
                    TmpSQL &= " And " & WhereSQL
                Else
                    TmpSQL = " Where " & WhereSQL
                End If
            End If

            Load(TmpFromClause & TmpSQL & TmpOrderSQL)

        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public ReadOnly Property UniqueID As String
        Get
            If mValidRecord = True Then
                If mRow.Item("GUID") IsNot DBNull.Value Then
                    Return mRow.Item("GUID").ToString
                End If
            End If
            Return ""
        End Get
    End Property

    Public ReadOnly Property PeopleID As Long
        Get
            If mValidRecord = True Then
                If mRow.Item("PeopleID") IsNot DBNull.Value Then
                    Return Convert.ToInt64(mRow.Item("PeopleID"))
                End If
            End If
            Return -1
        End Get
    End Property

    Public ReadOnly Property CareProviderID As String
        Get
            If mValidRecord = True Then
                If mRow.Item("CareProviderID") IsNot DBNull.Value Then
                    Return CStr(mRow.Item("CareProviderID"))
                End If
            End If
            Return ""
        End Get
    End Property

    Public ReadOnly Property ActivityDate As String
        Get
            If mValidRecord = True Then
                If mRow.Item("ActivityDate") IsNot DBNull.Value Then
                    Return String.Format(gcDate, mRow.Item("ActivityDate"))
                End If
            End If
            Return ""
        End Get
    End Property

    Public ReadOnly Property ActivityStarted As String
        Get
            If mValidRecord = True Then
                If mRow.Item("ActivityStarted") IsNot DBNull.Value Then
                    Return String.Format(gcTime, mRow.Item("ActivityStarted"))
                End If
            End If
            Return ""
        End Get
    End Property

    Public ReadOnly Property ActivityEnded As String
        Get
            If mValidRecord = True Then
                If mRow.Item("ActivityEnded") IsNot DBNull.Value Then
                    Return String.Format(gcTime, mRow.Item("ActivityEnded"))
                End If
            End If
            Return ""
        End Get
    End Property

    Public ReadOnly Property ActivityID As String
        Get
            If mValidRecord = True Then
                If mRow.Item("ActivityID") IsNot DBNull.Value Then
                    Return CStr(mRow.Item("ActivityID"))
                End If
            End If
            Return ""
        End Get
    End Property

    Public ReadOnly Property Units As Long
        Get
            If mValidRecord = True Then
                If mRow.Item("Units") IsNot DBNull.Value Then
                    Return Convert.ToInt64(mRow.Item("Units"))
                End If
            End If
            Return 0
        End Get
    End Property

    Public ReadOnly Property Rate As Decimal
        Get
            If mValidRecord = True Then
                If mRow.Item("Rate") IsNot DBNull.Value Then
                    Return Convert.ToDecimal(mRow.Item("Rate"))
                End If
            End If
            Return 0
        End Get
    End Property

    Public ReadOnly Property Price As Decimal
        Get
            If mValidRecord = True Then
                If mRow.Item("Price") IsNot DBNull.Value Then
                    Return Convert.ToDecimal(mRow.Item("Price"))
                End If
            End If
            Return 0
        End Get
    End Property

    Public ReadOnly Property Minutes As Long
        Get
            If mValidRecord = True Then
                If mRow.Item("Minutes") IsNot DBNull.Value Then
                    Return Convert.ToInt64(mRow.Item("Minutes"))
                End If
            End If
            Return 0
        End Get
    End Property

    Public ReadOnly Property FirstName As String
        Get
            If mValidRecord = True Then
                If mRow.Item("FirstName") IsNot DBNull.Value Then
                    Return mRow.Item("FirstName").ToString
                End If
            End If
            Return ""
        End Get
    End Property

    Public ReadOnly Property LastName As String
        Get
            If mValidRecord = True Then
                If mRow.Item("LastName") IsNot DBNull.Value Then
                    Return mRow.Item("LastName").ToString
                End If
            End If
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Built from the three getters, e.g. LastName Lee, FirstName Sam and PeopleID 7 give "Lee,
    ''' Sam(7)", with no space before the parenthesis; with no valid record the fallbacks give ",
    ''' (-1)".
    ''' </summary>
    Public ReadOnly Property Client As String
        Get
            Return LastName & ", " & FirstName & "(" & PeopleID & ")"
        End Get
    End Property

    Public ReadOnly Property Fee As Decimal
        Get
            If mValidRecord = True Then
                If mRow.Item("Fee") IsNot DBNull.Value Then
                    Return Convert.ToDecimal(mRow.Item("Fee"))
                End If
            End If
            Return 0
        End Get
    End Property

    Public ReadOnly Property Balance As Decimal
        Get
            If mValidRecord = True Then
                If mRow.Item("Balance") IsNot DBNull.Value Then
                    Return Convert.ToDecimal(mRow.Item("Balance"))
                End If
            End If
            Return 0
        End Get
    End Property

End Class
