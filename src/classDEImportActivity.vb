' Wraps rows of the DEImportActivity table through classGenericDataAccess and exposes each column
' as a property; when there is no current record or the column is null, that property returns an
' empty string. Rows are loaded either for one import file or for every file of a given format,
' ordered by ActivityDate. ToList turns the current result set into separate objects keyed by
' UniqueID. ImportFile lazily creates a classDEImportFile on the same connection and transaction
' and caches it, and ClearClasses and DisposeClasses empty or release that cached object.
Option Explicit On

Imports SeltaNia.MyUtils
Imports SeltaNia.MyUtils.MyODBC

Public Class classDEImportActivity
    Inherits classGenericDataAccess

    ''' <summary>
    ''' Table name handed to the base constructor; the SQL in both LoadAll overloads names the table
    ''' directly instead of using this constant.
    ''' </summary>
    Private Const mTableName As String = "DEImportActivity"

    ''' <summary>
    ''' Cached file record behind ImportFile; it stays Nothing until that property is first read.
    ''' </summary>
    Private mImportFileCls As classDEImportFile = Nothing

#Region "Constructor"

    Public Sub New(ByVal DBCon As Odbc.OdbcConnection, Optional ByVal DBTrans As Odbc.OdbcTransaction = Nothing)
        MyBase.New(mTableName, DBCon, DBTrans, False, False, False)
    End Sub

    ''' <summary>
    ''' Loads the record with the given UID at once. A failed load is passed to DisplayError instead
    ''' of thrown, so the caller still gets an object, which may then hold no valid record.
    ''' </summary>
    Public Sub New(ByVal DBCon As Odbc.OdbcConnection, ByVal UID As String, Optional ByVal DBTrans As Odbc.OdbcTransaction = Nothing)
        MyBase.New(mTableName, DBCon, DBTrans, False, False, False)
        Try
            LoadByUID(UID)
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

#End Region

    Public Overloads Sub LoadAll(ByVal DEImportFile_UID As String)
        Dim SQL As String
        'Loads the activity records of one import file

        SQL = "Select * From DEImportActivity"

        Try
            ' Single quotes are doubled so the UID stays inside its string literal; for example
            ' ab'c becomes 'ab''c'.
            SQL += " Where DEImportFileUID = '" + Replace(DEImportFile_UID, "'", "''") + "' "
            ' Ordering by ActivityDate fixes the order in which ToList later walks the rows.
            SQL += " Order By ActivityDate "
            Load(SQL, False)

        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Overloads Sub LoadAll(ByVal ImportFormat As String, ByVal AddedOnly As Boolean, ByVal ActiveOnly As Boolean)
        Dim SQL As String
        'Loads the activity records of the import files with this format

        SQL = "Select * From DEImportActivity"

        Try
            ' AddedOnly takes precedence: when it is True, ActiveOnly is ignored and only added
            ' rows come back. With AddedOnly False and ActiveOnly True the filter reads Where
            ' AddedDate Is Null And Active = 1, followed by the format condition.
            If AddedOnly Then
                SQL += " Where AddedDate Is Not Null "
            Else
                SQL += " Where AddedDate Is Null "
                If ActiveOnly Then
                    SQL += "And Active = 1 "
                End If
            End If
            ' Each branch above opens a Where, so this condition can always start with And. The
            ' subquery matches the Format column of DEImportFile, with quotes doubled as in the
            ' other overload.
            SQL += "And DEImportFileUID In (Select UniqueID From DEImportFile Where Format = '" + Replace(ImportFormat, "'", "''") + "') "
            SQL += " Order By ActivityDate "
            Load(SQL, False)

        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Overrides Sub ClearClasses()
        'Clear any sub classes
        Try

            ' Clears the cached file object only if one was created; nothing is created here.
            If mImportFileCls IsNot Nothing Then
                mImportFileCls.Clear()
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Overrides Sub DisposeClasses()
        'Dispose of any sub classes
        Try

            DisposeObject(mImportFileCls)

        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Function ToList() As Collection
        Dim Col As Collection = New Collection
        Dim ItemCls As classDEImportActivity = Nothing

        Try

            ' Each row of the current result set becomes its own object: a new instance on the
            ' same connection and transaction is reloaded by UniqueID, which costs one query per
            ' row. If GetNext returns False at once, the Collection comes back empty.
            While GetNext()
                ItemCls = New classDEImportActivity(mDBCon, mDBTrans)
                ItemCls.LoadByUID(UniqueID)
                ' The UniqueID is also the Collection key, so a repeated UniqueID makes
                ' Collection.Add throw an ArgumentException, which the Catch passes on.
                Col.Add(ItemCls, ItemCls.UniqueID)
            End While

        Catch ex As Exception
            Throw
        End Try

        Return Col
    End Function

    Public Property DEImportFileUID() As String
        'DEImportFileUID
        Get
            ' A missing record and a null value both read as an empty string. The plain text
            ' properties below follow this shape, and their setters hand the text to SetDBField.
            If mValidRecord AndAlso mRow("DEImportFileUID") IsNot System.DBNull.Value Then
                Return mRow("DEImportFileUID")
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "DEImportFileUID", Value)
        End Set
    End Property

    Public Property ClientID() As String
        'ClientID
        Get
            If mValidRecord AndAlso mRow("ClientID") IsNot System.DBNull.Value Then
                Return mRow("ClientID")
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "ClientID", Value)
        End Set
    End Property

    Public Property ClientFirst() As String
        'ClientFirst
        Get
            If mValidRecord AndAlso mRow("ClientFirst") IsNot System.DBNull.Value Then
                Return mRow("ClientFirst")
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "ClientFirst", Value)
        End Set
    End Property

    Public Property ClientMiddle() As String
        'ClientMiddle
        Get
            If mValidRecord AndAlso mRow("ClientMiddle") IsNot System.DBNull.Value Then
                Return mRow("ClientMiddle")
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "ClientMiddle", Value)
        End Set
    End Property

    Public Property ClientLast() As String
        'ClientLast
        Get
            If mValidRecord AndAlso mRow("ClientLast") IsNot System.DBNull.Value Then
                Return mRow("ClientLast")
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "ClientLast", Value)
        End Set
    End Property

    Public Property ProviderID() As String
        'ProviderID
        Get
            If mValidRecord AndAlso mRow("ProviderID") IsNot System.DBNull.Value Then
                Return mRow("ProviderID")
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "ProviderID", Value)
        End Set
    End Property

    Public Property ActivityDate() As String
        'ActivityDate
        Get
            If mValidRecord AndAlso mRow("ActivityDate") IsNot System.DBNull.Value Then
                ' The time is shown whenever the value is not at midnight, 00:45 included.
                If Convert.ToDateTime(mRow("ActivityDate")).TimeOfDay <> TimeSpan.Zero Then
                    ' gcDateTimeSS is used for values with a time of day and gcDate for values at
                    ' exactly midnight, so a time stored as midnight is never displayed.
                    Return String.Format(gcDateTimeSS, mRow("ActivityDate"))
                Else
                    Return String.Format(gcDate, mRow("ActivityDate"))
                End If
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            ' The setter stores the text as given; the display format used by the getter is not
            ' applied on the way in.
            SetDBField(mRow, "ActivityDate", Value)
        End Set
    End Property

    Public Property StartTime() As String
        'StartTime
        Get
            If mValidRecord AndAlso mRow("StartTime") IsNot System.DBNull.Value Then
                ' Formatted with the shared composite format gcTime, so the getter returns display
                ' text rather than the stored value; EndTime does the same.
                Return String.Format(gcTime, mRow("StartTime"))
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "StartTime", Value)
        End Set
    End Property

    Public Property EndTime() As String
        'EndTime
        Get
            If mValidRecord AndAlso mRow("EndTime") IsNot System.DBNull.Value Then
                Return String.Format(gcTime, mRow("EndTime"))
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "EndTime", Value)
        End Set
    End Property

    Public Property ActivityID() As String
        'ActivityID
        Get
            If mValidRecord AndAlso mRow("ActivityID") IsNot System.DBNull.Value Then
                Return mRow("ActivityID")
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "ActivityID", Value)
        End Set
    End Property

    Public Property ActivityAmount() As String
        'ActivityAmount
        Get
            If mValidRecord AndAlso mRow("ActivityAmount") IsNot System.DBNull.Value Then
                ' The stored amount is returned as text through the implicit conversion of the
                ' column value; no number format is applied.
                Return mRow("ActivityAmount")
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "ActivityAmount", Value)
        End Set
    End Property

    Public Property ExternalNote() As String
        'ExternalNote
        Get
            If mValidRecord AndAlso mRow("ExternalNote") IsNot System.DBNull.Value Then
                Return mRow("ExternalNote")
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "ExternalNote", Value)
        End Set
    End Property

    Public Property InternalNote() As String
        'InternalNote
        Get
            If mValidRecord AndAlso mRow("InternalNote") IsNot System.DBNull.Value Then
                Return mRow("InternalNote")
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "InternalNote", Value)
        End Set
    End Property

    Public Property ImportErrors() As String
        'ImportErrors
        Get
            If mValidRecord AndAlso mRow("ImportErrors") IsNot System.DBNull.Value Then
                Return mRow("ImportErrors")
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "ImportErrors", Value)
        End Set
    End Property

    Public ReadOnly Property Added() As Boolean
        Get
            ' True only for a valid record whose AddedDate is not null, because AddedDate returns
            ' an empty string otherwise; this matches the AddedDate Is Not Null filter in LoadAll.
            Return (AddedDate <> "")
        End Get
    End Property

    Public Property AddedDate() As String
        'AddedDate
        Get
            If mValidRecord AndAlso mRow("AddedDate") IsNot System.DBNull.Value Then
                ' Always uses gcDateTime, unlike ActivityDate, which switches between two formats.
                Return String.Format(gcDateTime, mRow("AddedDate"))
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "AddedDate", Value)
        End Set
    End Property

    Public ReadOnly Property ImportFile() As classDEImportFile
        'Sub class representing the Import File record associated with this Activity record
        Get
            'Lazy load the sub class
            If mImportFileCls Is Nothing Then
                ' Created on the first read with this object's connection and transaction.
                mImportFileCls = New classDEImportFile(mDBCon, mDBTrans)
            End If

            'Load this sub class only if the mRow variable is valid
            If mValidRecord Then
                'Only load this class if it is empty
                If Not mImportFileCls.mValidRecord Then
                    ' The cached file is loaded only while it holds no valid record. Once loaded,
                    ' it is kept even if DEImportFileUID later changes, until ClearClasses or the
                    ' Else branch below clears it.
                    mImportFileCls.LoadByUID(DEImportFileUID)
                End If
            Else
                ' With no current activity record the cached file is cleared, so callers get an
                ' empty object rather than Nothing.
                mImportFileCls.Clear()
            End If

            Return mImportFileCls
        End Get
    End Property

    Public Property ImportUID() As String
        'ImportUID
        Get
            If mValidRecord AndAlso mRow("ImportUID") IsNot System.DBNull.Value Then
                Return mRow("ImportUID")
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "ImportUID", Value)
        End Set
    End Property
End Class
