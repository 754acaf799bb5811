' Wraps rows of the DEImportFile table, each describing one imported file by type, name, creation
' date, format and record counts. A file is found by type, name and creation date through the
' Friend Load overload, or by UID through the constructor. ActivityDetail lazily loads the file's
' DEImportActivity rows on the same connection and transaction. DeleteClasses deletes those rows
' through that object, while ClearClasses and DisposeClasses empty or release it.
Option Explicit On

Imports SeltaNia.MyUtils
Imports SeltaNia.MyUtils.MyODBC

Public Class classDEImportFile
    Inherits classGenericDataAccess

    Private Const mTableName As String = "DEImportFile"

    Private mActivityDetailCls As classDEImportActivity = Nothing

    'Dropdown option values for the File_Type field of a Import File record
    Friend Enum ImportFileType
        Activity
        None
    End Enum

#Region "Constructor"

    Public Sub New(ByVal DBCon As Odbc.OdbcConnection, Optional ByVal DBTrans As Odbc.OdbcTransaction = Nothing)
        MyBase.New(mTableName, DBCon, DBTrans, False, False, False)
    End Sub

    ''' <summary>
    ''' A load failure is reported through DisplayError rather than thrown, so the object is still
    ''' returned.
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

    Friend Overloads Sub Load(ByVal File_Type As classDEImportFile.ImportFileType, ByVal File_Name As String, ByVal Create_Date As String)
        'Loads the record associated with the File Type, File Name and Created Date
        Dim SQL As String

        SQL = "Select * From DEImportFile"

        Try
            ' FileType is written as the enum member name, and FileName has its quotes doubled, so
            ' it's.csv becomes 'it''s.csv'. Create_Date is placed between # delimiters after any #
            ' in it is removed, so the text must already be a date literal the database accepts.
            SQL += " Where FileType = '" + File_Type.ToString + "' And FileName = '" + Replace(File_Name, "'", "''") + "' And FileCreatedDate = #" + Replace(Create_Date, "#", "") + "# "
            Load(SQL, False)

        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Overrides Sub ClearClasses()
        'Clear any sub classes
        Try

            If mActivityDetailCls IsNot Nothing Then
                mActivityDetailCls.Clear()
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Overrides Sub DisposeClasses()
        'Dispose of any sub classes
        Try

            DisposeObject(mActivityDetailCls)

        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Overrides Sub DeleteClasses()
        'Delete any sub classes
        Try

            ' Reading ActivityDetail loads this file's activity rows by UniqueID when its cache
            ' has no valid record, so DeleteAll works on this file's rows. With no current file
            ' record the cache is cleared instead.
            ActivityDetail.DeleteAll()

        Catch ex As Exception
            Throw
        End Try
    End Sub

    Friend Property FileType() As ImportFileType
        'DropDownItem
        Get
            Dim tmpType As ImportFileType

            If mValidRecord Then
                Try
                    ' Parsing ignores case, so stored text such as activity maps to Activity.
                    tmpType = [Enum].Parse(GetType(ImportFileType), mRow("FileType"), True)

                Catch ex As Exception
                    ' Text that matches no member raises a message box and reads as None rather
                    ' than throwing.
                    MsgBox("New DropDown Type - " & mRow("FileType"), MsgBoxStyle.Information, gMsgTitle)
                    tmpType = ImportFileType.None
                End Try
            Else
                ' No current record also reads as None, without the message.
                Return ImportFileType.None
            End If

            Return tmpType
        End Get
        Set(ByVal Value As ImportFileType)
            ' Stores the member name, e.g. Activity, which the getter parses back.
            SetDBField(mRow, "FileType", Value.ToString)
        End Set
    End Property

    Public Property Format() As String
        'Format
        Get
            If mValidRecord AndAlso mRow("Format") IsNot System.DBNull.Value Then
                Return mRow("Format")
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "Format", Value)
        End Set
    End Property

    'File Name
    Public Property FileName() As String
        Get
            If mValidRecord AndAlso mRow("FileName") IsNot System.DBNull.Value Then
                Return mRow("FileName")
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "FileName", Value)
        End Set
    End Property

    'File Created Date
    Public Property FileCreatedDate() As String
        Get
            If mValidRecord AndAlso mRow("FileCreatedDate") IsNot System.DBNull.Value Then
                Return String.Format(gcDateTime, mRow("FileCreatedDate"))
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            SetDBField(mRow, "FileCreatedDate", Value)
        End Set
    End Property

    Public Property RecordsImported() As Long
        'Records Imported
        Get
            If mValidRecord AndAlso mRow("RecordsImported") IsNot System.DBNull.Value Then
                ' Converted to Int64 so any numeric column type reads as Long; a null value or no
                ' record reads as 0, the same as a real zero count.
                Return Convert.ToInt64(mRow("RecordsImported"))
            Else
                Return 0
            End If
        End Get
        Set(ByVal Value As Long)
            SetDBField(mRow, "RecordsImported", Value)
        End Set
    End Property

    Public Property RecordsAdded() As Long
        'Records Added
        Get
            If mValidRecord AndAlso mRow("RecordsAdded") IsNot System.DBNull.Value Then
                Return Convert.ToInt64(mRow("RecordsAdded"))
            Else
                Return 0
            End If
        End Get
        Set(ByVal Value As Long)
            SetDBField(mRow, "RecordsAdded", Value)
        End Set
    End Property

    Public ReadOnly Property ActivityDetail() As classDEImportActivity
        'Sub class representing the Activity Detail records for this Import File
        Get
            'Lazy load the sub class
            If mActivityDetailCls Is Nothing Then
                ' Created on first read with this file's connection and transaction.
                ' classDEImportActivity.ImportFile does the same in the other direction, so each
                ' side keeps its own cached copy.
                mActivityDetailCls = New classDEImportActivity(mDBCon, mDBTrans)
            End If

            'Load this sub class only if the mRow variable is valid
            If mValidRecord Then
                'Only load this class if it is empty
                If Not mActivityDetailCls.mValidRecord Then
                    ' Loaded only while the cache has no valid record, so a later change of
                    ' UniqueID does not reload it until it is cleared.
                    mActivityDetailCls.LoadAll(UniqueID)
                End If
            Else
                mActivityDetailCls.Clear()
            End If

            Return mActivityDetailCls
        End Get
    End Property
End Class
