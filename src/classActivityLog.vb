' Reads and writes single ActivityLog records through the generic data-access base class.
' LoadByUID selects one record by GUID, Load selects active records by date range and client, and
' ToList turns the loaded rows into classDEImportActivity objects. Getters read the current row,
' mRow, only while mValidRecord is True, and otherwise or on DBNull return "", 0 or -1; setters
' write through SetDBField. Date bounds travel as parameters on mAdapter's select command, added
' before the base Load runs and cleared after it.
Option Strict On

Imports SeltaNia.MyUtils.MyODBC
Imports SeltaNia.MyUtils.DotNetUtils


Public Class classActivityLog
    Inherits classGenericDataAccess

    'Const to hold table name
    Private Const mTableName As String = "ActivityLog"


    ''' <summary>
    ''' Builds the accessor without querying; a record is only available after LoadByUID or a Load
    ''' overload has run.
    ''' </summary>
    Public Sub New(ByVal DBCon As odbc.OdbcConnection, Optional ByVal DBTrans As odbc.OdbcTransaction = Nothing)
        MyBase.New(mTableName, DBCon, DBTrans, False, False, False)

    End Sub

    ''' <summary>
    ''' Loads the record at once, but a failed lookup is reported through DisplayError instead of
    ''' being thrown, so the caller still gets an object and cannot assume a record was found.
    ''' </summary>
    Public Sub New(ByVal DBCon As odbc.OdbcConnection, ByVal GUID As String, Optional ByVal DBTrans As odbc.OdbcTransaction = Nothing)
        MyBase.New(mTableName, DBCon, DBTrans, False, False, False)
        Try
            LoadByUID(GUID)
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Apostrophes in the GUID are doubled so the value stays one SQL string literal, e.g. ab'c is
    ''' written as 'ab''c'. Rows are not filtered on Active, so an inactive entry is still found by
    ''' its GUID.
    ''' </summary>
    Public Sub LoadByUID(ByVal TmpGUID As String)
        Dim TmpSQL As String = "Select * From ActivityLog"
        Try
            TmpSQL &= " Where GUID = '" & Replace(TmpGUID, "'", "''") & "' "
            Load(TmpSQL, False)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Selects active rows, optionally bounded by ActivityDate and limited to one client. Each
    ''' argument that is empty or not a date is skipped, so three empty strings return every active
    ''' row.
    ''' </summary>
    Public Overloads Sub Load(ByVal StartDate As String, ByVal EndDate As String, ByVal ClientID As String)
        Dim TmpSQL As String = "Select * From ActivityLog "
        Try
            TmpSQL &= "Where Active = 1 "
            If IsDate(StartDate) = True Then
                ' Each bound goes in as a date parameter (its day, at midnight), so neither the
                ' culture's date format nor the database's date literal comes into it.
                TmpSQL &= "And ActivityDate >= ? "
                ' ODBC placeholders are matched by position, so parameters must be added in the
                ' order their question marks appear; StartDate's clause comes first, so its
                ' parameter is added first.
                mAdapter.SelectCommand.Parameters.AddWithValue("StartDate", Convert.ToDateTime(StartDate).Date)
            End If
            If IsDate(EndDate) = True Then
                ' EndDate is also cut to midnight, so this bound takes in the end day only for
                ' rows whose ActivityDate carries no time of day.
                TmpSQL &= "And ActivityDate <= ? "
                mAdapter.SelectCommand.Parameters.AddWithValue("EndDate", Convert.ToDateTime(EndDate).Date)
            End If
            If String.IsNullOrWhiteSpace(ClientID) = False Then
                ' CLng throws for non-numeric text before the query runs and rounds fractional
                ' text, e.g. "12.6" becomes 13.
                TmpSQL &= "And PeopleID = " & CLng(ClientID) & " "
            End If
            ' Sorting by PeopleID first keeps each client's rows together, then in date and
            ' start-time order.
            TmpSQL &= "Order By PeopleID, ActivityDate, ActivityStarted "
            Load(TmpSQL, False)
        Catch ex As Exception
            Throw
        Finally
            ' Runs on success and failure alike, so the next query built on the same select
            ' command does not inherit stale date values or surplus placeholders.
            mAdapter.SelectCommand.Parameters.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Walks the loaded rows with GetNext and, for each, creates a classDEImportActivity on the
    ''' same connection and transaction and loads it by this row's GUID. Items are keyed by the
    ''' object's UniqueID; Collection.Add raises an error on a repeated key, and the rethrow means
    ''' no partial list is returned.
    ''' </summary>
    Public Function ToList() As Collection
        Dim TmpCol As New Collection
        Dim TmpImportActivity As classDEImportActivity = Nothing
        Try
            Do While GetNext()
                TmpImportActivity = New classDEImportActivity(mDBCon, mDBTrans)
                TmpImportActivity.LoadByUID(UniqueID, False)
                TmpCol.Add(TmpImportActivity, TmpImportActivity.UniqueID)
            Loop
        Catch ex As Exception
            Throw
        End Try
        Return TmpCol
    End Function

    ''' <summary>
    ''' Unlike the getter, the setter does not check mValidRecord before passing mRow to SetDBField.
    ''' </summary>
    Public Property UniqueID As String
        Get
            If mValidRecord = True Then
                If mRow.Item("GUID") IsNot DBNull.Value Then
                    Return mRow.Item("GUID").ToString
                End If
            End If
            Return ""
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "GUID", Value)
        End Set
    End Property

    ''' <summary>
    ''' Values are read with Convert.ToInt64, so any stored integer type or numeric text converts,
    ''' while non-numeric text throws.
    ''' </summary>
    Public Property PeopleID As Long
        Get
            If mValidRecord = True Then
                If mRow.Item("PeopleID") IsNot DBNull.Value Then
                    Return Convert.ToInt64(mRow.Item("PeopleID"))
                End If
            End If
            Return -1
        End Get
        Set(ByVal Value As Long)
            SetDBField(mRow, "PeopleID", Value)
        End Set
    End Property

    Public Property UserID As String
        Get
            If mValidRecord = True Then
                If mRow.Item("UserID") IsNot DBNull.Value Then
                    Return CStr(mRow.Item("UserID"))
                End If
            End If
            Return ""
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "UserID", Value)
        End Set
    End Property

    Public Property CareProviderID As String
        Get
            If mValidRecord = True Then
                If mRow.Item("CareProviderID") IsNot DBNull.Value Then
                    Return CStr(mRow.Item("CareProviderID"))
                End If
            End If
            Return ""
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "CareProviderID", Value)
        End Set
    End Property

    ''' <summary>
    ''' Returns the stored date as text laid out by gcDate; the setter hands its string to
    ''' SetDBField unchanged, with no parsing here.
    ''' </summary>
    Public Property ActivityDate As String
        Get
            If mValidRecord = True Then
                If mRow.Item("ActivityDate") IsNot DBNull.Value Then
                    Return String.Format(gcDate, mRow.Item("ActivityDate"))
                End If
            End If
            Return ""
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "ActivityDate", Value)
        End Set
    End Property

    Public Property ActivityStarted As String
        Get
            If mValidRecord = True Then
                If mRow.Item("ActivityStarted") IsNot DBNull.Value Then
                    Return String.Format(gcTime, mRow.Item("ActivityStarted"))
                End If
            End If
            Return ""
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "ActivityStarted", Value)
        End Set
    End Property

    Public Property ActivityEnded As String
        Get
            If mValidRecord = True Then
                If mRow.Item("ActivityEnded") IsNot DBNull.Value Then
                    Return String.Format(gcTime, mRow.Item("ActivityEnded"))
                End If
            End If
            Return ""
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "ActivityEnded", Value)
        End Set
    End Property

    Public Property ActivityID As String
        Get
            If mValidRecord = True Then
                If mRow.Item("ActivityID") IsNot DBNull.Value Then
                    Return CStr(mRow.Item("ActivityID"))
                End If
            End If
            Return ""
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "ActivityID", Value)
        End Set
    End Property

    ''' <summary>
    ''' Units, Rate, Fee, Balance and Minutes all return 0 for no record or a null column, so a
    ''' missing value cannot be told from a stored zero.
    ''' </summary>
    Public Property Units As Long
        Get
            If mValidRecord = True Then
                If mRow.Item("Units") IsNot DBNull.Value Then
                    Return Convert.ToInt64(mRow.Item("Units"))
                End If
            End If
            Return 0
        End Get
        Set(ByVal Value As Long)
            SetDBField(mRow, "Units", Value)
        End Set
    End Property

    Public Property Rate As Decimal
        Get
            If mValidRecord = True Then
                If mRow.Item("Rate") IsNot DBNull.Value Then
                    Return Convert.ToDecimal(mRow.Item("Rate"))
                End If
            End If
            Return 0
        End Get
        Set(ByVal Value As Decimal)
            SetDBField(mRow, "Rate", Value)
        End Set
    End Property

    Public Property Fee As Decimal
        Get
            If mValidRecord = True Then
                If mRow.Item("Fee") IsNot DBNull.Value Then
                    Return Convert.ToDecimal(mRow.Item("Fee"))
                End If
            End If
            Return 0
        End Get
        Set(ByVal Value As Decimal)
            SetDBField(mRow, "Fee", Value)
        End Set
    End Property

    Public Property Balance As Decimal
        Get
            If mValidRecord = True Then
                If mRow.Item("Balance") IsNot DBNull.Value Then
                    Return Convert.ToDecimal(mRow.Item("Balance"))
                End If
            End If
            Return 0
        End Get
        Set(ByVal Value As Decimal)
            SetDBField(mRow, "Balance", Value)
        End Set
    End Property

    Public Property Minutes As Long
        Get
            If mValidRecord = True Then
                If mRow.Item("Minutes") IsNot DBNull.Value Then
                    Return Convert.ToInt64(mRow.Item("Minutes"))
                End If
            End If
            Return 0
        End Get
        Set(ByVal Value As Long)
            SetDBField(mRow, "Minutes", Value)
        End Set
    End Property

    Public Property ImportBatchKey As String
        Get
            If mValidRecord = True Then
                If mRow.Item("ImportBatchKey") IsNot DBNull.Value Then
                    Return CStr(mRow.Item("ImportBatchKey"))
                End If
            End If
            Return ""
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "ImportBatchKey", Value)
        End Set
    End Property

    ''' <summary>
    ''' With UnFormatted False the stored text comes back as is; with True it is loaded into a
    ''' RichTextBox as RTF and its Text, without formatting codes, is returned, so this path expects
    ''' RTF in the column.
    ''' </summary>
    Public Property InternalNote(Optional ByVal UnFormatted As Boolean = False) As String
        Get
            If mValidRecord = True Then
                If mRow.Item("InternalNote") IsNot DBNull.Value Then
                    If UnFormatted = False Then
                        Return mRow.Item("InternalNote").ToString
                    Else
                        Dim TmpTextBox As New RichTextBox
                        TmpTextBox.Rtf = mRow.Item("InternalNote").ToString
                        Return TmpTextBox.Text
                    End If
                End If
            End If
            Return ""
        End Get
        Set(ByVal Value As String)
            ' The string is stored unchanged, so a caller that later reads with UnFormatted True
            ' must have written RTF.
            SetDBField(mRow, "InternalNote", Value)
        End Set
    End Property

End Class
