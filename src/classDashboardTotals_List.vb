' Totals fees, payments and write-offs from ActivityLog for the dashboard, as one system-wide row
' or one row per client or care provider. Load picks a description expression, grouping,
' active-flag expression and join for the chosen case, adds optional ID and date filters, and puts
' them into a SQL template by replacing the @Desc, @Group, @Active and @Join markers as text
' before calling the base Load. Result rows are read through the properties, and Balance is worked
' out in memory from the three sums.
Option Strict On

Imports SeltaNia.MyUtils.MyODBC


Public Class classDashboardTotals_List
    Inherits classGenericDataAccessList

    'Const to hold table name
    Private Const mTableName As String = ""

    ''' <summary>
    ''' Fees and payments are summed in separate branches so a fee is not counted once per payment
    ''' row it joins to; each branch fills the other's columns with 0 and the outer query sums the
    ''' branches back together per Description. The @ markers are plain text replaced in Load, not
    ''' parameters.
    ''' </summary>
    Private Const mSQLFromClause As String = "Select Description, Sum(FeeSub) As Fees, Sum(PaymentSub) As Payments " & _
        ", Sum(WriteOffSub) As WriteOffs, Max(IsActive) As Active From " & _
        "(SELECT @Desc As Description , Sum(Fee) As FeeSub, 0 As PaymentSub, 0 as WriteOffSub, @Active As IsActive " & _
        "FROM @Join Where ActivityLog.Active = 1 " & _
        " @Group " & _
        "Union " & _
        "SELECT @Desc As Description , 0 as FeeSub, Sum(Payment) As PaymentSub, Sum(WriteOff) as WriteOffSub, @Active As IsActive " & _
        "FROM @Join " & _
        "LEFT JOIN Payment ON ActivityLog.GUID = Payment.ActivityLogGUID Where ActivityLog.Active = 1 And Payment.Active = 1 " & _
        " @Group " & _
        ") Derived " & _
        "Group By Description "

    ''' <summary>
    ''' Used both as the selected Description and in Group By, so client rows are grouped by this
    ''' display text.
    ''' </summary>
    Private mDescClient As String = "LastName + ', ' + FirstName + ' (' + CStr(People.ID) + ')' "
    Private mDescProvider As String = "LastName + ', ' + FirstName + ' (' + CareProvider.CareProviderID + ')' "

    Private mActiveClient As String = "Max(People.Active) "
    Private mActiveProvider As String = "Max(CareProvider.Active) "

    Private mJoinClient As String = "People INNER JOIN ActivityLog ON People.ID = ActivityLog.PeopleID"
    Private mJoinProvider As String = "CareProvider INNER JOIN ActivityLog ON CareProvider.CareProviderID = ActivityLog.CareProviderID"


    ''' <summary>
    ''' Same template for Access, with the payment branch's join wrapped in parentheses so it nests
    ''' with the Payment join in the form Access expects.
    ''' </summary>
    Private Const mAccessFromClause As String = "Select Description, Sum(FeeSub) As Fees, Sum(PaymentSub) As Payments " & _
    ", Sum(WriteOffSub) As WriteOffs, Max(IsActive) As Active From " & _
        "(SELECT @Desc As Description , Sum(Fee) As FeeSub, 0 As PaymentSub, 0 as WriteOffSub, @Active As IsActive " & _
        "FROM @Join Where ActivityLog.Active = 1 " & _
        " @Group " & _
        "Union " & _
        "SELECT @Desc As Description , 0 as FeeSub, Sum(Payment) As PaymentSub, Sum(WriteOff) as WriteOffSub, @Active As IsActive " & _
        "FROM (@Join) " & _
        "LEFT JOIN Payment ON ActivityLog.GUID = Payment.ActivityLogGUID Where ActivityLog.Active = 1 And Payment.Active = 1 " & _
        " @Group " & _
        ") Derived " & _
        "Group By Description "

    Public Sub New(ByVal DBCon As odbc.OdbcConnection, Optional ByVal DBTrans As odbc.OdbcTransaction = Nothing)
        MyBase.New(mTableName, DBCon, DBTrans)
    End Sub

    ''' <summary>
    ''' With ByIndividual False and no SelectedID, one '&lt;System&gt;' row is produced with no
    ''' Group By and Active forced to 1. Otherwise FinancialType Clients groups by client and any
    ''' other value by care provider, and a SelectedID narrows that grouping to one entity even when
    ''' ByIndividual is False.
    ''' </summary>
    Public Overloads Sub Load(ByVal FinancialType As ucDashboard.FinancialTypes, ByVal ByIndividual As Boolean, ByVal StartDate As String, ByVal EndDate As String, _
                              ByVal SelectedID As String)
        Dim TmpSQL As String = ""
        Dim TmpDesc As String = ""
        Dim TmpWhere As String = ""
        Dim TmpGroupSQL As String = ""
        Dim TmpActive As String = ""

        Try
            If ByIndividual = False AndAlso String.IsNullOrWhiteSpace(SelectedID) = True Then
                TmpDesc = "'<System>'"
                TmpActive = "Max(1) "
            ElseIf FinancialType = ucDashboard.FinancialTypes.Clients Then
                TmpDesc = mDescClient
                TmpGroupSQL = "Group By " & TmpDesc
                TmpActive = mActiveClient
                If String.IsNullOrWhiteSpace(SelectedID) = False Then
                    ' CLng throws for a non-numeric SelectedID before any SQL is built.
                    TmpWhere &= " And People.ID = " & CLng(SelectedID) & " "
                End If
            Else
                TmpDesc = mDescProvider
                TmpGroupSQL = "Group By " & TmpDesc
                TmpActive = mActiveProvider
                If String.IsNullOrWhiteSpace(SelectedID) = False Then
                    TmpWhere &= " And CareProvider.CareProviderID = '" & Replace(SelectedID, "'", "''") & "' "
                End If
            End If
            If IsDate(StartDate) = True Then
                TmpWhere &= " And " & SearchUtils.GenerateWhereClause(modSearchField.SearchFieldDataType.DateField, "ActivityLog.ActivityDate", _
                                                    modSearchField.SearchType.GreaterThanOrEqualTo, StartDate, "", False, "")
            End If
            If IsDate(EndDate) = True Then
                TmpWhere &= " And " & SearchUtils.GenerateWhereClause(modSearchField.SearchFieldDataType.DateField, "ActivityLog.ActivityDate", _
                                                    modSearchField.SearchType.LessThanOrEqualTo, EndDate, "", False, "")
            End If


            If MyUtils.GlobalVars.mIsMSAccessDB = True Then
                TmpSQL = mAccessFromClause
            Else
                TmpSQL = mSQLFromClause
            End If
            TmpSQL = TmpSQL.Replace("@Desc", TmpDesc)
            ' TmpWhere goes into @Group so its "And ..." conditions follow each branch's Where and
            ' come before its Group By; Replace changes every marker, so both branches get the
            ' same filters.
            TmpSQL = TmpSQL.Replace("@Group", TmpWhere & " " & TmpGroupSQL)
            TmpSQL = TmpSQL.Replace("@Active", TmpActive)
            ' The join follows FinancialType even for the '<System>' row, and as an inner join it
            ' counts only activity rows with a matching People row for Clients, or a matching
            ' CareProvider row otherwise.
            If FinancialType = ucDashboard.FinancialTypes.Clients Then
                TmpSQL = TmpSQL.Replace("@Join", mJoinClient)
            Else
                TmpSQL = TmpSQL.Replace("@Join", mJoinProvider)
            End If

            Load(TmpSQL)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Holds the Description text, e.g. "Lee, Sam (7)" for a client or &lt;System&gt; for the
    ''' overall row.
    ''' </summary>
    Public Property UniqueID As String
        Get
            If mValidRecord = True Then
                If mRow.Item("Description") IsNot DBNull.Value Then
                    Return mRow.Item("Description").ToString
                End If
            End If
            Return ""
        End Get
        Set(value As String)
            mRow.Item("Description") = value
        End Set
    End Property

    Public Property Fees As Decimal
        Get
            If mValidRecord = True Then
                If mRow.Item("Fees") IsNot DBNull.Value Then
                    Return Convert.ToDecimal(mRow.Item("Fees"))
                End If
            End If
            Return 0
        End Get
        Set(value As Decimal)
            mRow.Item("Fees") = value
        End Set
    End Property

    Public Property Payments As Decimal
        Get
            If mValidRecord = True Then
                If mRow.Item("Payments") IsNot DBNull.Value Then
                    Return Convert.ToDecimal(mRow.Item("Payments"))
                End If
            End If
            Return 0
        End Get
        Set(value As Decimal)
            mRow.Item("Payments") = value
        End Set
    End Property

    Public Property WriteOffs As Decimal
        Get
            If mValidRecord = True Then
                If mRow.Item("WriteOffs") IsNot DBNull.Value Then
                    Return Convert.ToDecimal(mRow.Item("WriteOffs"))
                End If
            End If
            Return 0
        End Get
        Set(value As Decimal)
            mRow.Item("WriteOffs") = value
        End Set
    End Property

    ''' <summary>
    ''' Recomputed on each read, e.g. Fees 100, Payments 60 and WriteOffs 15 give 25.
    ''' </summary>
    Public ReadOnly Property Balance As Decimal
        Get
            If mValidRecord = True Then
                Return Fees - Payments - WriteOffs
            End If
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Convert.ToBoolean maps any nonzero Active value to True, so the '&lt;System&gt;' row's
    ''' Max(1) always reads True.
    ''' </summary>
    Public Property Active As Boolean
        Get
            If mValidRecord = True Then
                If mRow.Item("Active") IsNot DBNull.Value Then
                    Return Convert.ToBoolean(mRow.Item("Active"))
                End If
            End If
            Return False
        End Get
        Set(value As Boolean)
            mRow.Item("Active") = value
        End Set
    End Property

End Class
