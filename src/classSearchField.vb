' Reads and writes rows of a "<prefix>SearchField" table, in which each row describes one
' searchable field: its source table, display name, database column, criteria group, data type,
' control type and extra setting. Lookup methods build SQL text, escaping quotes in each value,
' and pass it to the inherited Load; typed properties then read the current row through mRow and
' mValidRecord. Add looks up the table, display name and group first and inserts only when no row
' matches, which keeps the unique index that CreateTable puts on those three columns. The loaded
' field's data type, column and extra setting feed the SearchUtils helpers that build WHERE
' clauses and selection text. Shared helpers create the table and fill a combo box with the
' SearchType values.
Imports System.Data.Odbc
Imports System.Windows.Forms

Imports SeltaNia.MyUtils
Imports SeltaNia.SearchUtils

Public Class classSearchField
    Inherits classGenericDataAccess

    ''' <summary>
    ''' Full table name with the caller's prefix, set by both constructors before any query is
    ''' built.
    ''' </summary>
    Private mTableName As String = Nothing

    Public Sub New(ByVal DBCon As OdbcConnection, ByVal TablePrefix As String, Optional ByVal DBTrans As OdbcTransaction = Nothing)
        MyBase.New(TablePrefix & "SearchField", DBCon, DBTrans)
        mTableName = TablePrefix & "SearchField"
    End Sub

    ''' <summary>
    ''' A failed LoadByUID is shown through DisplayError rather than thrown, so the object still
    ''' gets built and callers must check the record themselves.
    ''' </summary>
    Public Sub New(ByVal DBCon As OdbcConnection, ByVal UID As String, ByVal TablePrefix As String, Optional ByVal DBTrans As OdbcTransaction = Nothing)
        MyBase.New(TablePrefix & "SearchField", DBCon, DBTrans)
        mTableName = TablePrefix & "SearchField"

        Try
            Me.LoadByUID(UID)
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''
    '' File Methods
    '''''''''''''''''''''''''''''''''''''''''''''''
    Friend Overloads Sub Add(ByVal Table_Name As String, ByVal Display_Name As String, ByVal DB_Name As String, _
                             ByVal Data_Type As SearchFieldDataType, ByVal Control_Type As SearchFieldControlType, ByVal Addl As String, ByVal Criteria_Group As String)
        Try
            ' The lookup runs with no message, so a missing row only leaves mValidRecord False,
            ' which is the signal to insert.
            Call Load(Table_Name, Display_Name, Criteria_Group, False)

            If Not mValidRecord Then
                ' The properties are set after MyBase.Add(True), which they need because each
                ' setter writes straight into mRow.
                Call MyBase.Add(True)

                With Me
                    .TableName = Table_Name
                    .DBName = DB_Name
                    .DisplayName = Display_Name
                    .DataType = Data_Type
                    .ControlType = Control_Type
                    .Additional = Addl
                    ' A Nothing group leaves the column untouched, while "" is written as an empty
                    ' string.
                    If Not Criteria_Group Is Nothing Then .CriteriaGroup = Criteria_Group
                    .Save()
                End With
            Else
                ' A matching row already exists, so nothing is inserted and the loaded record is
                ' cleared; duplicate calls are therefore harmless.
                Call Clear()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub


    Friend Overloads Sub AddOld(ByVal Table_Name As String, ByVal Display_Name As String, ByVal DB_Name As String, _
                             ByVal Data_Type As SearchFieldDataType, ByVal Control_Type As SearchFieldControlType, ByVal Addl As String)
        Try
            ' Passes "" as the group, which the lookup in Add treats like no group and matches
            ' against CriteriaGroup Is Null.
            Add(Table_Name, Display_Name, DB_Name, Data_Type, Control_Type, Addl, "")
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Overloads Sub Load(ByVal Table_Name As String, ByVal Display_Name As String, ByVal Criteria_Group As String, _
                        ByVal MsgNotFound As Boolean)
        ' Single quotes are doubled before being placed in the SQL text, so "O'Brien" becomes
        ' 'O''Brien'.
        Dim SQLStr As String = "Select * From " & mTableName & " Where TableName = '" & Replace(Table_Name, "'", "''") & "' And DisplayName = '" & Replace(Display_Name, "'", "''") & "' "
        Try
            ' Both Nothing and "" select rows whose group is NULL rather than rows whose group is
            ' an empty string.
            If Criteria_Group IsNot Nothing AndAlso Criteria_Group <> "" Then
                SQLStr = SQLStr & " And CriteriaGroup = '" & Replace(Criteria_Group, "'", "''") & "' "
            Else
                SQLStr = SQLStr & " And CriteriaGroup Is Null "
            End If

            Call Load(SQLStr, False)

            If MsgNotFound AndAlso Not mValidRecord Then
                MsgBox("Search Field Not Found - '" & Display_Name & "', Table '" & Table_Name & "'", MsgBoxStyle.Critical, gMsgTitle)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Overloads Sub LoadOld(ByVal Table_Name As String, ByVal Display_Name As String)
        Try
            ' Nothing as the group means only rows with a NULL CriteriaGroup match, and a message
            ' box appears when none is found.
            Call Load(Table_Name, Display_Name, Nothing, True)
        Catch ex As Exception
            Throw
        End Try
    End Sub


    Friend Overloads Sub LoadAll(ByVal TblName() As String, ByVal ActiveOnly As Boolean)
        Dim SQLStr As String = "Select * From " & mTableName & " Where "
        Dim strWhere As String = ""
        Try
            'Build the Where clause
            For Each sTbl As String In TblName
                ' Example: {"A", "B"} gives "( TableName = 'A'  Or TableName = 'B' ) ". The
                ' parentheses keep the Active filter applied to every alternative. An empty array
                ' leaves only ")", so at least one name is needed.
                If strWhere = "" Then
                    strWhere = "( TableName = '" & Replace(sTbl, "'", "''") & "' "
                Else
                    strWhere = strWhere & " Or TableName = '" & Replace(sTbl, "'", "''") & "' "
                End If
            Next

            SQLStr = SQLStr & strWhere & ") "
            If ActiveOnly Then SQLStr = SQLStr & " And Active = 1 "

            ' Sorting by group and then by name lets a combo list fields grouped together.
            SQLStr = SQLStr & "Order By CriteriaGroup, DisplayName"
            Call Load(SQLStr, False)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Always restricted to active rows, with the same parenthesised OR list as the table overload,
    ''' so the array also must not be empty.
    ''' </summary>
    Friend Overloads Sub LoadAll(ByVal Criteria_Group() As String)
        Dim SQLStr As String = "Select * From " & mTableName & " Where "
        Dim strWhere As String = ""
        Try
            'Build the Where clause
            For Each sGroup As String In Criteria_Group
                If strWhere = "" Then
                    strWhere = "( CriteriaGroup = '" & Replace(sGroup, "'", "''") & "' "
                Else
                    strWhere = strWhere & " Or CriteriaGroup = '" & Replace(sGroup, "'", "''") & "' "
                End If
            Next

            SQLStr = SQLStr & strWhere & ") "
            SQLStr = SQLStr & " And Active = 1 Order By CriteriaGroup, DisplayName"
            Call Load(SQLStr, False)
        Catch ex As Exception
            Throw
        End Try
    End Sub


    '''''''''''''''''''''''''''''''''''''''''''''''
    '' Combo Methods
    '''''''''''''''''''''''''''''''''''''''''''''''
    Overloads Sub LoadComb(ByVal CombCtrl As ComboBox, ByVal TblName() As String, ByVal UseExtDesc As Boolean, Optional ByVal SelectedValue As String = "")
        Try
            ' Only active fields are offered in the combo.
            Call LoadAll(TblName, True)

            ' The item text is either the "group - display name" text from CombDescription or the
            ' bare DisplayName, and UniqueID is always the value.
            If UseExtDesc Then : Call LoadComb(CombCtrl, "CombDescription", "UniqueID", SelectedValue, False)
            Else : LoadComb(CombCtrl, "DisplayName", "UniqueID", SelectedValue, False)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''
    '' Generic Methods
    '''''''''''''''''''''''''''''''''''''''''''''''
    Friend Overloads Function GenerateWhereClause(ByVal SearchType As SearchType, ByVal Value1 As String, ByVal Value2 As String, ByVal ForCRW As Boolean) As String
        Dim strWhereClause As String = ""

        Try
            ' Works on the currently loaded row; with no valid record, DataType is None and DBName
            ' and Additional are "".
            strWhereClause = SearchUtils.GenerateWhereClause(Me.DataType, Me.DBName(), SearchType, Value1, Value2, ForCRW, Me.Additional)
        Catch ex As Exception
            Throw
        End Try

        Return strWhereClause
    End Function

    'Don't use this with a lot of records!
    Overloads Function ConfigureDBFieldForDisplay() As String
        Dim strDBField As String = ""
        Try
            ' DBName(True) wraps the column name in braces, e.g. "Cust.Name" becomes
            ' "{Cust.Name}".
            strDBField = SearchUtils.ConfigureDBField(Me.DataType, Me.DBName(True), True)
        Catch ex As Exception
            Throw
        End Try

        Return strDBField
    End Function

    Friend Overloads Function GenerateSelectionString(ByVal SearchType As String, ByVal Value1 As String, ByVal Value2 As String) As String
        Dim strSelectionString As String = ""

        Try
            ' Uses the user-facing DisplayName, not the database column, because this text is
            ' meant for people to read.
            strSelectionString = SearchUtils.GenerateSelectionString(Me.DataType, Me.DisplayName, SearchType, Value1, Value2, Me.Additional)
        Catch ex As Exception
            Throw
        End Try

        Return strSelectionString
    End Function

    Private Sub LoadAll_Deprecated(ByVal TblName As String, ByVal ActiveOnly As Boolean)

    End Sub

    Private Sub LoadCombo_Deprecated(ByVal DDCombo As ComboBox, ByVal TableName As String)

        Try
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            Me.Clear()
        End Try
    End Sub


    Overloads Sub Remove(ByVal NotImplemented As Object)

    End Sub

#Region "Shared Methods"
    '''''''''''''''''''''''''''''''''''''''''
    ''Table
    '''''''''''''''''''''''''''''''''''''''''
    Shared Sub CreateTable(ByVal DBCon As OdbcConnection, ByVal TablePrefix As String, ByVal DBTrans As OdbcTransaction)
        Dim TableName As String = TablePrefix & "SearchField"

        Dim DBComm As New OdbcCommand("", DBCon, DBTrans)
        Dim SQLStr As String = ""

        Try
            ' Does nothing when the table already exists, so it can be called on every start-up.
            If Not MyODBC.Tables.DoesExist(DBCon, DBTrans, TableName, False) Then
                'Table definition
                If MyODBC.IsAccessDB(DBCon) Then
                    SQLStr = "Create Table [" & TableName & "] ([UniqueID] VarChar(50) Not Null) "
                Else
                    SQLStr = "Create Table [" & TableName & "] ([UniqueID] VarChar (50) Not Null Constraint [DF_" & TableName & "_UniqueID] Default (NewID())) "
                End If
                DBComm.CommandText = SQLStr
                DBComm.ExecuteNonQuery()

                'Columns
                MyODBC.Columns.Add(DBCon, DBTrans, TableName, "TableName", OdbcType.VarChar, False, 50, Nothing)
                MyODBC.Columns.Add(DBCon, DBTrans, TableName, "DisplayName", OdbcType.VarChar, False, 30, Nothing)
                MyODBC.Columns.Add(DBCon, DBTrans, TableName, "DBName", OdbcType.VarChar, False, 80, Nothing)
                MyODBC.Columns.Add(DBCon, DBTrans, TableName, "CriteriaGroup", OdbcType.VarChar, False, 50, Nothing)
                MyODBC.Columns.Add(DBCon, DBTrans, TableName, "DataType", OdbcType.VarChar, False, 30, Nothing)
                MyODBC.Columns.Add(DBCon, DBTrans, TableName, "ControlType", OdbcType.VarChar, False, 30, Nothing)
                MyODBC.Columns.Add(DBCon, DBTrans, TableName, "Additional", OdbcType.VarChar, False, 50, Nothing)
                MyODBC.Columns.Add(DBCon, DBTrans, TableName, "Active", OdbcType.SmallInt, False, -1, Nothing)
                MyODBC.Columns.Add(DBCon, DBTrans, TableName, "EnteredDate", OdbcType.DateTime, False, -1, Nothing)
                MyODBC.Columns.Add(DBCon, DBTrans, TableName, "EnteredUserID", OdbcType.VarChar, False, 25, Nothing)
                MyODBC.Columns.Add(DBCon, DBTrans, TableName, "ModifiedDate", OdbcType.DateTime, False, -1, Nothing)
                MyODBC.Columns.Add(DBCon, DBTrans, TableName, "ModifiedUserID", OdbcType.VarChar, False, 25, Nothing)

                'Primary Key
                SQLStr = "ALTER TABLE [" & TableName & "] ADD CONSTRAINT PK_" & TableName & "1 PRIMARY KEY (UniqueID)"
                DBComm.CommandText = SQLStr
                DBComm.ExecuteNonQuery()

                'Indexes
                SQLStr = "Create Unique Index [Idx_" & TableName & "1] On [" & TableName & "] ([TableName], [DisplayName], [CriteriaGroup] Asc)"
                DBComm.CommandText = SQLStr
                DBComm.ExecuteNonQuery()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Friend Shared Function StringToEnum(ByVal SearchText As String) As SearchType
        Dim eSearchType As SearchType = SearchType.None
        Try
            ' Spaces are removed and case is ignored, so "ab cd" is parsed as "AbCd"; text that
            ' names no member throws from Enum.Parse and is rethrown.
            eSearchType = [Enum].Parse(GetType(SearchType), SearchText.Replace(" ", ""), True)
        Catch ex As Exception
            Throw
        End Try

        Return eSearchType
    End Function

    Shared Sub LoadCombSearchType(ByVal CombCtrl As ComboBox)
        Dim colComboValues As Collection = Nothing
        Dim comboValue As classCombSearchTypeValues = Nothing

        Try
            colComboValues = New Collection

            ' Application.DoEvents lets the UI process messages between items.
            For Each eType As SearchType In System.Enum.GetValues(GetType(SearchType))
                Application.DoEvents()

                ' None is skipped so it never shows up as a choice.
                If eType <> SearchType.None Then
                    comboValue = New classCombSearchTypeValues
                    With comboValue
                        .DisplayMember = MyUtils.General.ParseByCase(eType.ToString(), False)
                        .ValueMember = eType
                    End With

                    ' The key is CStr of the enum, which is its numeric value; two members sharing
                    ' a number would make Collection.Add throw.
                    colComboValues.Add(comboValue, _
                                       CStr(eType))
                End If
            Next

            GeneralControls.SetCombDataSource(CombCtrl, colComboValues, "", "DisplayMember", "ValueMember")
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

    Private Sub AlterTableSearchField(ByVal DBCon As OdbcConnection, ByVal DBTrans As OdbcTransaction)
        Dim strTableName As String = "SearchField"
        Try
            ' The table name has no prefix here, unlike in CreateTable, and the Additional column
            ' is resized to VarChar 50.
            MyODBC.Columns.ChangeTypeOrSize(DBCon, DBTrans, strTableName, "Additional", OdbcType.VarChar, 50, False)

        Catch ex As Exception
            Throw
        Finally
        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Properties
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property TableName() As String
        Get
            ' Each string getter returns "" when no record is loaded or the column is DBNull, so
            ' callers never receive Nothing.
            If mValidRecord AndAlso Not mRow.Item("TableName") Is DBNull.Value Then
                Return CStr(mRow.Item("TableName"))
            End If

            Return ""
        End Get
        Set(ByVal Value As String)
            MyODBC.SetDBField(mRow, "TableName", Value)
        End Set
    End Property

    Public Property DisplayName() As String
        Get
            If mValidRecord AndAlso Not mRow.Item("DisplayName") Is DBNull.Value Then
                Return CStr(mRow.Item("DisplayName"))
            End If
            Return ""
        End Get
        Set(ByVal Value As String)
            MyODBC.SetDBField(mRow, "DisplayName", Value)
        End Set
    End Property

    Public Property DBName(Optional ByVal ForCRW As Boolean = False) As String
        Get
            If mValidRecord AndAlso Not mRow.Item("DBName") Is DBNull.Value Then
                If ForCRW Then
                    ' ForCRW gives the braced field form used by the CRW paths in
                    ' GenerateWhereClause and ConfigureDBFieldForDisplay.
                    Return "{" & mRow.Item("DBName") & "}"
                Else
                    Return CStr(mRow.Item("DBName"))
                End If
            End If
            Return ""
        End Get

        Set(ByVal Value As String)
            MyODBC.SetDBField(mRow, "DBName", Value)
        End Set
    End Property

    Friend Property DataType() As SearchFieldDataType
        Get
            Dim eSearchFieldDataType As SearchFieldDataType

            If mValidRecord AndAlso Not mRow.Item("DataType") Is DBNull.Value Then
                Try
                    ' The stored text is the enum name written by the setter, parsed without
                    ' regard to case; unknown text shows a message and falls back to None.
                    eSearchFieldDataType = [Enum].Parse(GetType(SearchFieldDataType), CStr(mRow.Item("DataType")), True)
                Catch ex As Exception
                    MsgBox("New Search Field Data Type - " & mRow.Item("DataType"))
                    eSearchFieldDataType = SearchFieldDataType.None
                End Try
            Else
                Return SearchFieldDataType.None
            End If

            Return eSearchFieldDataType
        End Get

        Set(ByVal Value As SearchFieldDataType)
            MyODBC.SetDBField(mRow, "DataType", Value.ToString())
        End Set
    End Property

    Friend Property ControlType() As SearchFieldControlType
        Get
            Dim eControlType As SearchFieldControlType

            If mValidRecord AndAlso Not mRow.Item("ControlType") Is DBNull.Value Then
                Try
                    ' Falls back to TextBox both when no value is stored and when the stored name
                    ' is unknown.
                    eControlType = [Enum].Parse(GetType(SearchFieldControlType), CStr(mRow.Item("ControlType")), True)
                Catch ex As Exception
                    MsgBox("New Search Field Data Type - " & mRow.Item("ControlType"))
                    eControlType = SearchFieldControlType.TextBox
                End Try
            Else
                Return SearchFieldControlType.TextBox
            End If

            Return eControlType
        End Get

        Set(ByVal Value As SearchFieldControlType)
            MyODBC.SetDBField(mRow, "ControlType", Value.ToString())
        End Set
    End Property

    Public Property Additional() As String
        Get
            If mValidRecord AndAlso Not mRow.Item("Additional") Is DBNull.Value Then
                Return CStr(mRow.Item("Additional"))
            End If
            Return ""
        End Get
        Set(ByVal Value As String)
            MyODBC.SetDBField(mRow, "Additional", Value)
        End Set
    End Property

    Public Property CriteriaGroup() As String
        Get
            If mValidRecord AndAlso Not mRow.Item("CriteriaGroup") Is DBNull.Value Then
                Return CStr(mRow.Item("CriteriaGroup"))
            End If

            'Default to the crystal table
            Return TableName
        End Get
        Set(ByVal Value As String)
            MyODBC.SetDBField(mRow, "CriteriaGroup", Value)
        End Set
    End Property

    Public Overrides ReadOnly Property CombDescription() As String
        Get
            If mValidRecord Then
                ' Example: group "Orders" and display name "Date" give "Orders - Date".
                Return CriteriaGroup() & " - " & DisplayName
            End If
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Holds one display text and enum value pair so that LoadCombSearchType can bind the combo by
    ''' the DisplayMember and ValueMember property names.
    ''' </summary>
    Private Class classCombSearchTypeValues

        Private mDisplay As String
        Private mValue As SearchType

        Public Property DisplayMember() As String
            Get
                Return mDisplay
            End Get
            Set(ByVal value As String)
                mDisplay = value
            End Set
        End Property

        Public Property ValueMember() As SearchType
            Get
                Return mValue
            End Get
            Set(ByVal value As SearchType)
                mValue = value
            End Set
        End Property
    End Class

End Class
