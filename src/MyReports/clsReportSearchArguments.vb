' Stores and loads report setup rows through ODBC in three classes: search criteria, sort/group
' settings, and the tables a report searches. Each class inherits classGenericDataAccess, whose
' current row (mRow, valid only while mValidRecord is True) backs every property. Add starts a new
' row with MyBase.Add(True), fills the fields, marks it active, then runs Preprocess and Save, in
' that order. LoadAll builds a SELECT with single quotes doubled and hands it to Load. The search
' and sort classes also keep one classSearchField helper, which SearchField loads on demand for
' the current row.
Imports System.Data.Odbc
Imports SeltaNia.MyUtils.MyODBC

Namespace MyReports

#Region "Report Setup Search Class"
	''' <summary>
	''' Holds the search criteria of a report setup, one row per criterion, with a value pair and a
	''' SearchType for each row.
	''' </summary>
	Public Class classReportSetupSearch
		Inherits classGenericDataAccess
		''' <summary>
		''' Only one helper serves every row. SearchField loads it only while it holds no valid
		''' record, so it keeps returning the last loaded field until ClearClasses clears it.
		''' </summary>
		Private mSearchFieldCls As classSearchField
		Private mTableName As String

		''' <summary>
		''' The table name is the prefix plus "ReportSetupSearch", so prefix "ab" gives
		''' "abReportSetupSearch". If the helper cannot be built, the error goes to DisplayError
		''' instead of being thrown, and mSearchFieldCls stays Nothing.
		''' </summary>
		Public Sub New(ByVal DBCon As OdbcConnection, ByVal TablePrefix As String, Optional ByVal DBTrans As OdbcTransaction = Nothing)
            MyBase.New(TablePrefix & "ReportSetupSearch", DBCon, DBTrans, False, False, False)
			mTableName = TablePrefix & "ReportSetupSearch"
			Try
				mSearchFieldCls = New classSearchField(mDBCon, TablePrefix, DBTrans)
			Catch ex As Exception
                DisplayError(ex, True)
			End Try
        End Sub

        ''' <summary>
        ''' Same as the other constructor, then loads the row with this UID. A failed load is only
        ''' displayed, so the caller still gets an object.
        ''' </summary>
        Public Sub New(ByVal DBCon As OdbcConnection, ByVal UID As String, ByVal TablePrefix As String, Optional ByVal DBTrans As OdbcTransaction = Nothing)
            MyBase.New(TablePrefix & "ReportSetupSearch", DBCon, DBTrans, False, False, False)
            mTableName = TablePrefix & "ReportSetupSearch"
            Try
                mSearchFieldCls = New classSearchField(mDBCon, TablePrefix, DBTrans)
                LoadByUID(UID, False)
            Catch ex As Exception
                DisplayError(ex, True)
            End Try
        End Sub

		''' <summary>
		''' The field values go into the row that MyBase.Add(True) just created. Preprocess and Save
		''' run only after every field is set, so the saved row holds all of them. Any error is
		''' rethrown to the caller unchanged.
		''' </summary>
		Friend Sub Add(ByVal RptSetupID As String, ByVal ItemOrder As Integer, ByVal SrchFieldID As String, ByVal SrchType As modSearchField.SearchType, ByVal Val1 As String, ByVal Val2 As String, ByVal UserID As String)
			Try
				MyBase.Add(True)
				With Me
                    .ReportSetupUniqueID = RptSetupID
                    .SearchFieldUniqueID = SrchFieldID
                    .Order = ItemOrder
                    .SearchType = SrchType
                    .Value1 = Val1
                    .Value2 = Val2
                    .EnteredUserID = UserID
                    .Active = True
                    .Preprocess()
					.Save()
				End With
			Catch ex As Exception
				Throw
			End Try
		End Sub

		''' <summary>
		''' "UniqueID Is Not Null" is a condition that every row meets, so each optional filter can
		''' be appended as " And ...". An empty RptSetupUID adds no filter and loads the rows of
		''' every report setup.
		''' </summary>
		Friend Sub LoadAll(ByVal RptSetupUID As String, ByVal ActiveOnly As Boolean)
			Dim lSQL As String = "Select * From " & mTableName & " Where UniqueID Is Not Null "
			Try
				If RptSetupUID <> "" Then
					' Doubling single quotes keeps the value inside the SQL literal, so O'Neil
					' becomes 'O''Neil'.
					lSQL &= " And ReportSetupUniqueID = '" & Replace(RptSetupUID, "'", "''") & "' "
				End If
				If ActiveOnly Then
					lSQL &= " And Active = 1 "
				End If
                ' Order is a reserved SQL word, so it needs brackets. No leading space is needed
                ' here because every earlier fragment ends with a space.
                lSQL &= "Order By [Order]"
                Load(lSQL, False)
			Catch ex As Exception
				Throw
			End Try
		End Sub

		''' <summary>
		''' Clearing the helper makes the next SearchField read reload it for the current row
		''' instead of returning a stale field.
		''' </summary>
		Public Overrides Sub ClearClasses()
			Try
				If mSearchFieldCls IsNot Nothing Then
					mSearchFieldCls.Clear()
				End If
			Catch ex As Exception
				Throw
			End Try
		End Sub

		Public Overrides Sub DisposeClasses()
			Try
				SeltaNia.MyUtils.DotNetUtils.DisposeObject(mSearchFieldCls)
			Catch ex As Exception
				Throw
			End Try
		End Sub

		Public Sub Remove(ByVal NotImplemented As Object)

		End Sub

		''' <summary>
		''' Like the other getters, this one returns a default ("" here) both when no record is
		''' current and when the column is DBNull, so callers cannot tell these cases apart.
		''' </summary>
		Public Property ReportSetupUniqueID() As String
			Get
				If mValidRecord Then
					If mRow("ReportSetupUniqueID") IsNot DBNull.Value Then
						Return CType(mRow("ReportSetupUniqueID"), String)
					End If
				End If
				Return ""
			End Get
			Set(ByVal value As String)
				SetDBField(mRow, "ReportSetupUniqueID", value)
			End Set
		End Property

		Public Property SearchFieldUniqueID() As String
			Get
				If mValidRecord Then
					If mRow("SearchFieldUniqueID") IsNot DBNull.Value Then
						Return CType(mRow("SearchFieldUniqueID"), String)
					End If
				End If
				Return ""
			End Get
			Set(ByVal value As String)
				SetDBField(mRow, "SearchFieldUniqueID", value)
			End Set
		End Property

        ''' <summary>
        ''' While a record is current, the helper is loaded by this row's SearchFieldUniqueID only
        ''' if it holds no valid record yet. Without a current record the helper is cleared and
        ''' returned empty. Errors are displayed, and the helper is returned as it is.
        ''' </summary>
        Public ReadOnly Property SearchField() As classSearchField
            Get
                Try
                    If mValidRecord Then
                        If Not mSearchFieldCls.mValidRecord Then
                            mSearchFieldCls.LoadByUID(SearchFieldUniqueID, False)
                        End If
                        Return mSearchFieldCls
                    Else
                        mSearchFieldCls.Clear()
                        Return mSearchFieldCls
                    End If
                Catch ex As Exception
                    DisplayError(ex, True)
                    Return mSearchFieldCls
                End Try
            End Get
        End Property

        ''' <summary>
        ''' The column holds the enum member's name as text and is parsed case-insensitively, so
        ''' "none" maps to SearchType.None. A name the enum does not have shows a message box and
        ''' yields None.
        ''' </summary>
        Friend Property SearchType() As modSearchField.SearchType
            Get
                If mValidRecord Then
                    If mRow("SearchType") IsNot DBNull.Value Then
                        Try
                            Return CType([Enum].Parse(GetType(modSearchField.SearchType), CType(mRow("SearchType"), String), True), modSearchField.SearchType)
                        Catch ex As Exception
                            MsgBox("New Search Type - " & mRow("SearchType"), MsgBoxStyle.Information, gMsgTitle)
                            Return modSearchField.SearchType.None
                        End Try
                    End If
                End If
                Return modSearchField.SearchType.None
            End Get
			Set(ByVal value As modSearchField.SearchType)
				' The value is saved as its name (ToString) rather than its number, matching the
				' name-based parse in the getter.
				SetDBField(mRow, "SearchType", value.ToString())
			End Set
		End Property

		Public Property Value1() As String
			Get
				If mValidRecord Then
					If mRow("Value1") IsNot DBNull.Value Then
						Return CType(mRow("Value1"), String)
					End If
				End If
				Return ""
			End Get
			Set(ByVal value As String)
                SetDBField(mRow, "Value1", value)
			End Set
		End Property

		Public Property Value2() As String
			Get
				If mValidRecord Then
					If mRow("Value2") IsNot DBNull.Value Then
						Return CType(mRow("Value2"), String)
					End If
				End If
				Return ""
			End Get
			Set(ByVal value As String)
                SetDBField(mRow, "Value2", value)
			End Set
		End Property

		''' <summary>
		''' Returns 0 when no record is current or the column is DBNull. LoadAll sorts rows by this
		''' column.
		''' </summary>
		Public Property Order() As Integer
			Get
				If mValidRecord Then
					If mRow("Order") IsNot DBNull.Value Then
						Return CType(mRow("Order"), Integer)
					End If
				End If
				Return 0
			End Get
			Set(ByVal value As Integer)
				SetDBField(mRow, "Order", value)
			End Set
		End Property

	End Class
#End Region

#Region "Report Setup Sort Class"
	''' <summary>
	''' Holds the sort and grouping settings of a report setup: direction, grouping, a group option
	''' and a page break, one row per field.
	''' </summary>
	Public Class classReportSetupSort
		Inherits classGenericDataAccess
		Private mSearchFieldCls As classSearchField
		Private mTableName As String

		Public Sub New(ByVal DBCon As OdbcConnection, ByVal TablePrefix As String, Optional ByVal DBTrans As OdbcTransaction = Nothing)
            MyBase.New(TablePrefix & "ReportSetupSort", DBCon, DBTrans, False, False, False)
			mTableName = TablePrefix & "ReportSetupSort"
			Try
				mSearchFieldCls = New classSearchField(mDBCon, TablePrefix, DBTrans)
			Catch ex As Exception
                DisplayError(ex, True)
			End Try
        End Sub

        ''' <summary>
        ''' Loads one sort row by UID. As in the search class, a failed load is only displayed.
        ''' </summary>
        Public Sub New(ByVal DBCon As OdbcConnection, ByVal UID As String, ByVal TablePrefix As String, Optional ByVal DBTrans As OdbcTransaction = Nothing)
            MyBase.New(TablePrefix & "ReportSetupSort", DBCon, DBTrans, False, False, False)
            mTableName = TablePrefix & "ReportSetupSort"
            Try
                mSearchFieldCls = New classSearchField(mDBCon, TablePrefix, DBTrans)
                LoadByUID(UID, False)
            Catch ex As Exception
                DisplayError(ex, True)
            End Try
        End Sub

		''' <summary>
		''' Follows the same pattern as the search Add: the fields go into the new row before
		''' Preprocess and Save, and Active is forced to True.
		''' </summary>
		Friend Sub Add(ByVal RptSetupID As String, ByVal ItemOrder As Integer, ByVal SrchFieldID As String, ByVal Asc As Boolean, ByVal Grp As Boolean, ByVal GrpOption As String, ByVal NewPG As Boolean, ByVal UserID As String)
			Try
				MyBase.Add(True)
				With Me
                    .ReportSetupUniqueID = RptSetupID
                    .SearchFieldUniqueID = SrchFieldID
                    .Order = ItemOrder
                    .Ascending = Asc
                    .Group = Grp
                    .GroupOption = GrpOption
                    .NewPage = NewPG
                    .EnteredUserID = UserID
                    .Active = True
                    .Preprocess()
					.Save()
				End With
			Catch ex As Exception
				Throw
			End Try
		End Sub

        ''' <summary>
        ''' Unlike the search LoadAll, this one always filters by RptSetupUID. An empty string
        ''' therefore matches only rows whose ReportSetupUniqueID is the empty string, not every
        ''' row.
        ''' </summary>
        Public Sub LoadAll(ByVal RptSetupUID As String, ByVal ActiveOnly As Boolean)
            Dim lSQL As String = "Select * From " & mTableName & " Where ReportSetupUniqueID = '" & Replace(RptSetupUID, "'", "''") & "' "
            Try
                If ActiveOnly Then
                    lSQL &= " And Active = 1 "
                End If
                lSQL &= "Order By [Order]"
                Load(lSQL, False)
                ' Clearing the helper after loading stops SearchField from returning a field left
                ' over from the previous result set.
                ClearClasses()
            Catch ex As Exception
                Throw
            End Try
        End Sub

        Public Overrides Sub ClearClasses()
			Try
				If mSearchFieldCls IsNot Nothing Then
					mSearchFieldCls.Clear()
				End If
			Catch ex As Exception
				Throw
			End Try
        End Sub

        Public Overrides Sub DisposeClasses()
            Try
                SeltaNia.MyUtils.DotNetUtils.DisposeObject(mSearchFieldCls)
            Catch ex As Exception
                Throw
            End Try
        End Sub

        Public Sub Remove(ByVal NotImplemented As Object)

		End Sub

		Public Property ReportSetupUniqueID() As String
			Get
				If mValidRecord Then
					If mRow("ReportSetupUniqueID") IsNot DBNull.Value Then
						Return CType(mRow("ReportSetupUniqueID"), String)
					End If
				End If
				Return ""
			End Get
			Set(ByVal value As String)
				SetDBField(mRow, "ReportSetupUniqueID", value)
			End Set
		End Property

		Public Property SearchFieldUniqueID() As String
			Get
				If mValidRecord Then
					If mRow("SearchFieldUniqueID") IsNot DBNull.Value Then
						Return CType(mRow("SearchFieldUniqueID"), String)
					End If
				End If
				Return ""
			End Get
			Set(ByVal value As String)
				SetDBField(mRow, "SearchFieldUniqueID", value)
			End Set
		End Property

		''' <summary>
		''' Uses the same load-on-demand rule as the search class's SearchField.
		''' </summary>
		Public ReadOnly Property SearchField() As classSearchField
			Get
				Try
					If mValidRecord Then
                        If Not mSearchFieldCls.mValidRecord Then
                            mSearchFieldCls.LoadByUID(SearchFieldUniqueID, False)
                        End If
                        Return mSearchFieldCls
                    Else
                        mSearchFieldCls.Clear()
                        Return mSearchFieldCls
					End If
				Catch ex As Exception
                    DisplayError(ex, True)
                    Return mSearchFieldCls
				End Try
			End Get
		End Property

		Public Property Order() As Integer
			Get
				If mValidRecord Then
					If mRow("Order") IsNot DBNull.Value Then
						Return CType(mRow("Order"), Integer)
					End If
				End If
				Return 0
			End Get
			Set(ByVal value As Integer)
				SetDBField(mRow, "Order", value)
			End Set
		End Property

		''' <summary>
		''' Defaults to True when no record is current or the column is DBNull, while Group and
		''' NewPage default to False.
		''' </summary>
		Public Property Ascending() As Boolean
			Get
				If (mValidRecord) Then
					If mRow("Ascending") IsNot DBNull.Value Then
						Return CType(mRow("Ascending"), Boolean)
					End If
				End If
				Return True
			End Get
			Set(ByVal value As Boolean)
				SetDBField(mRow, "Ascending", value)
			End Set
		End Property

        Public Property Group() As Boolean
            Get
                If mValidRecord Then
                    If mRow("Group") IsNot DBNull.Value Then
                        Return CType(mRow("Group"), Boolean)
                    End If
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                SetDBField(mRow, "Group", value)
            End Set
        End Property

		Public Property NewPage() As Boolean
			Get
				If mValidRecord Then
					If mRow("NewPage") IsNot DBNull.Value Then
						Return CType(mRow("NewPage"), Boolean)
					End If
				End If
				Return False
			End Get
			Set(ByVal value As Boolean)
				SetDBField(mRow, "NewPage", value)
			End Set
		End Property

		''' <summary>
		''' Free text stored alongside Group. An empty string is returned when it is missing.
		''' </summary>
		Public Property GroupOption() As String
			Get
				If mValidRecord Then
					If mRow("GroupOption") IsNot DBNull.Value Then
						Return CType(mRow("GroupOption"), String)
					End If
				End If
				Return ""
			End Get
			Set(ByVal value As String)
				SetDBField(mRow, "GroupOption", value)
			End Set
		End Property

	End Class
#End Region

#Region "Report Search Field Class"
	''' <summary>
	''' Lists the tables a report searches, one row per table name, linked to the report by
	''' ReportUniqueID.
	''' </summary>
	Public Class classReportSearchField
		Inherits classGenericDataAccess
		Private mTableName As String

		Public Sub New(ByVal DBCon As OdbcConnection, ByVal TablePrefix As String, Optional ByVal DBTrans As OdbcTransaction = Nothing)
            MyBase.New(TablePrefix & "ReportSearchField", DBCon, DBTrans, False, False, False)
			mTableName = TablePrefix & "ReportSearchField"
        End Sub

        ''' <summary>
        ''' Loads one row by UID. Errors are displayed instead of thrown.
        ''' </summary>
        Public Sub New(ByVal DBCon As OdbcConnection, ByVal UID As String, ByVal TablePrefix As String, Optional ByVal DBTrans As OdbcTransaction = Nothing)
            MyBase.New(TablePrefix & "ReportSearchField", DBCon, DBTrans, False, False, False)
            mTableName = TablePrefix & "ReportSearchField"
            Try
                LoadByUID(UID, False)
            Catch ex As Exception
                DisplayError(ex, True)
            End Try
        End Sub

		''' <summary>
		''' Adds a single table row for the report, marked active, and saves it at once.
		''' </summary>
		Friend Sub Add(ByVal RptID As String, ByVal TblName As String, ByVal UserID As String)
			Try
				MyBase.Add(True)
				With Me
                    .ReportUniqueID = RptID
                    .TableName = TblName
                    .EnteredUserID = UserID
                    .Active = True
                    .Preprocess()
					.Save()
				End With
			Catch ex As Exception
				Throw
			End Try
		End Sub

		''' <summary>
		''' Loads every search field of the group GrpName and adds one row for each distinct
		''' TableName. Fields in Customer, Customer and Orders give two rows. The helper uses the
		''' global gTablePrefix rather than the prefix this instance was built with.
		''' </summary>
		Friend Sub AddByGroup(ByVal RptID As String, ByVal GrpName As String, ByVal UserID As String)
			Dim lSrchFieldCls As classSearchField = Nothing
			Dim lTable As New Collection
			Try
				lSrchFieldCls = New classSearchField(mDBCon, gTablePrefix, mDBTrans)
                lSrchFieldCls.LoadAll(New String() {GrpName})
                ' Each pass handles the next field that GetNext provides. The loop ends when
                ' GetNext returns False.
                While lSrchFieldCls.GetNext()
                    ' The Collection is keyed by table name and its string keys compare without
                    ' case, so "Customer" and "customer" count as the same table.
                    If Not lTable.Contains(lSrchFieldCls.TableName) Then
                        MyBase.Add(True)
                        With Me
                            .ReportUniqueID = RptID
                            .TableName = lSrchFieldCls.TableName
                            .EnteredUserID = UserID
                            .Active = True
                            .Preprocess()
                            .Save()
                        End With
                        lTable.Add(lSrchFieldCls.TableName, lSrchFieldCls.TableName)
                    End If
                End While
            Catch ex As Exception
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' The result is ordered by TableName, not by insertion order.
        ''' </summary>
        Public Sub LoadAll(ByVal RptUID As String, ByVal ActiveOnly As Boolean)
            Dim lSQL As String = "Select * From " & mTableName & " Where ReportUniqueID = '" & Replace(RptUID, "'", "''") & "' "
            Try
                If ActiveOnly Then
                    lSQL &= " And Active = 1 "
                End If
                lSQL &= "Order By TableName"
                Load(lSQL, False)
            Catch ex As Exception
                Throw
            End Try
		End Sub

		Public Sub Remove(ByVal NotImplemented As Object)

		End Sub

		Public Property ReportUniqueID() As String
			Get
				If mValidRecord Then
					If mRow("ReportUniqueID") IsNot DBNull.Value Then
						Return CType(mRow("ReportUniqueID"), String)
					End If
				End If
				Return ""
			End Get
			Set(ByVal value As String)
				SetDBField(mRow, "ReportUniqueID", value)
			End Set
		End Property

		Public Property TableName() As String
			Get
				If mValidRecord Then
					If mRow("TableName") IsNot DBNull.Value Then
						Return CType(mRow("TableName"), String)
					End If
				End If
				Return ""
			End Get
			Set(ByVal value As String)
                ' Names are trimmed on save, so " Orders " is stored as "Orders".
                SetDBField(mRow, "TableName", value.Trim())
			End Set
		End Property

		''' <summary>
		''' The array is sized from Count, so a Count of 3 gives indices 0 to 2. It is filled with
		''' TableName in the order GetFirst and then GetNext visit the rows, which moves the current
		''' record.
		''' </summary>
		Public ReadOnly Property Tables() As String()
			Get
				Try
					Dim lTables() As String = New String(CInt(Me.Count - 1)) {}
					Dim liIndex As Short = 0
					GetFirst()
					Do While GetNext()
						lTables(liIndex) = TableName
						liIndex += 1
					Loop
					Return lTables
				Catch ex As Exception
					Throw
				End Try
			End Get
		End Property

	End Class
#End Region

End Namespace
