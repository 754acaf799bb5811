#Region " Namespaces "
Imports System.Windows.Forms
Imports SeltaNia.MyUtils.DotNetUtils
Imports SeltaNia.Report_Declares
Imports System.Data.Odbc
Imports SeltaNia.MyUtils
Imports System.Reflection
Imports SeltaNia.MyReports
Imports System.Runtime.InteropServices
#End Region

''' <summary>
''' Abstract base for objects that each wrap one database table through ODBC. A DataTable holds the
''' loaded rows, and mRow is the current record. The navigation methods move mRow through the table.
''' The save, remove, delete and reactivate methods write it back, either inside the caller's
''' transaction or inside one they open and close themselves.
''' </summary>
Public MustInherit Class classGenericDataAccess

#Region " Declarations "

	''' <summary>
	''' True only while mRow points at a usable record. The property getters, Count and NewRecord
	''' all check it, and navigation past the end sets it back to False.
	''' </summary>
	Public mValidRecord As Boolean

	Protected Friend mDBCon As OdbcConnection = Nothing
	''' <summary>
	''' When this is Nothing, Save, Remove, Delete, DeleteAll and Reactivate each open and commit
	''' their own transaction. When it is set, they join it and leave the commit or rollback to
	''' whoever owns it.
	''' </summary>
	Protected Friend mDBTrans As OdbcTransaction = Nothing
	Protected mDBConnStr As String = ""
	Protected mTable As New DataTable
	Protected Friend mRow As DataRow
	Protected mAdapter As OdbcDataAdapter
	''' <summary>
	''' Row position for the navigation methods, -1 when nothing is selected. GetNext treats it as
	''' the index of the next row to read. GetNextExact, GetItem, GetFirst and GetLast treat it as
	''' the index of the current row.
	''' </summary>
	Protected mCurrRow As Long = -1
	Protected mTableName As String = ""

	'Generic Classes
	'---------------
	Private mAlternateIDCls As classAlternateID = Nothing
	Private mDDCls As classDropDownCodes = Nothing
#End Region

#Region " Constructor/Clear "

#Region " New "
	''' <summary>
	''' Standalone form: the object builds its own connection from the string and starts with no
	''' transaction, so its write methods manage transactions themselves.
	''' </summary>
	Public Sub New(ByVal TableName As String, ByVal DBConnStr As String)
		Try
			mTableName = TableName
			mDBCon = New OdbcConnection(DBConnStr)
			mDBConnStr = DBConnStr
			mAdapter = MyODBC.InitalizeAdapter(mDBCon, mTableName, Nothing, False, False, False, "")
		Catch ex As Exception
			' Tags the exception with this object's ToString under ErrorLocation before
			' rethrowing, so outer handlers can tell which data class failed.
			ex.Data.Add(ErrorDataTypes.ErrorLocation, ToString)
			Throw
		End Try
	End Sub

#End Region

#Region " New "
	''' <summary>
	''' Shared form: the object reuses a connection and transaction owned by the caller. Writes then
	''' take part in that transaction, and the three flags are passed straight to the adapter setup.
	''' </summary>
	Public Sub New(ByVal TableName As String, _
			  ByVal DBCon As OdbcConnection, ByVal DBTrans As OdbcTransaction, _
			   Optional ByVal NoUID As Boolean = False, _
			   Optional ByVal SkipInsert As Boolean = False, _
			   Optional ByVal SkipBrackets As Boolean = False)
		Try
			mTableName = TableName
			mDBCon = DBCon
			mDBTrans = DBTrans
			mAdapter = MyODBC.InitalizeAdapter(DBCon, mTableName, DBTrans, NoUID, SkipInsert, SkipBrackets, "")
		Catch ex As Exception
			ex.Data.Add(ErrorDataTypes.ErrorLocation, ToString)
			Throw
		End Try
	End Sub
#End Region


#End Region

#Region " Me.Add "
	Public Sub Add(Optional ByVal InitUniqueIDField As Boolean = True)
		Dim strSelect As String = ""

		Try
			Clear()

			' The condition 1=2 matches nothing, so Fill brings back the column schema with zero
			' rows; the new row can then be built with the table's columns.
			strSelect = "Select * From " & mTableName & " Where 1=2"
			mAdapter.SelectCommand.CommandText = strSelect

			mAdapter.Fill(mTable)

			'Create a new row
			'----------------
			mRow = mTable.NewRow

			' The new row is detached from mTable. With zero rows in the table, NewRecord reports
			' True, which makes Save add the row instead of updating it.
			If InitUniqueIDField Then
				If MyODBC.Columns.DoesExist(mRow, "UniqueID") Then mRow("UniqueID") = System.Guid.NewGuid.ToString
			End If
			mValidRecord = True


		Catch ex As Exception
			Throw


		Finally
		End Try

	End Sub
#End Region

#Region " Various Actions "
#Region " Me.Save "

	Public Sub Save()
		Dim bLocalTransactionCreated As Boolean = False
		Dim bClosed As Boolean = False
		Try

			' Transaction ownership: bLocalTransactionCreated records whether this call began the
			' transaction, and bClosed whether it opened the connection. Only then does the
			' Finally block commit, dispose and close. So when Remove or Reactivate call Save
			' inside their own transaction, Save joins it and commits nothing.
			If mDBTrans Is Nothing Then
				If mDBCon.State = ConnectionState.Closed Then
					mDBCon.Open()
					bClosed = True
				End If

				mDBTrans = mDBCon.BeginTransaction
				bLocalTransactionCreated = True

				' Pushes the transaction onto every adapter command and any child objects, so all
				' SQL in this save runs inside it.
				SetTransaction(mDBTrans)

			End If


			' For a new record, audit defaults are filled in before the detached row joins mTable.
			' The row has to be in the table for Update to insert it.
			If NewRecord Then
				Preprocess()
				mTable.Rows.Add(mRow)
				SaveClasses()

				'--------------------------------------------------------------------
				'Categorize or Prioritize being set to active means that
				'the object is being reactivated and its children's classes 
				'need to be reactivated
				'--------------------------------------------------------------------
			ElseIf MyODBC.Columns.DoesExist(mRow, "Active") AndAlso MyODBC.CheckNullStr(mRow("Active", DataRowVersion.Original)) = "0" AndAlso MyODBC.CheckNullStr(mRow("Active", DataRowVersion.Current)) = "1" Then
				' This branch calls ReactivateClasses instead of SaveClasses, not as well. It
				' compares the row's Original and Current versions, so it only fires when Active
				' changed from 0 to 1 since the last load or AcceptChanges.
				ReactivateClasses()
			Else
				SaveClasses()
			End If


			' Update sends every pending change in mTable, not just mRow, to the database.
			' AcceptChanges then makes the current values the new Original version, which the
			' Active comparison above relies on next time.
			mAdapter.Update(mTable)

			'accept changes
			'==============
			mRow.AcceptChanges()

			If bLocalTransactionCreated Then
				mDBTrans.Commit()
			End If

		Catch ex As DBConcurrencyException

			' On a concurrency conflict, the current row is merged with the database copy using
			' the same select text. The exception is not rethrown, so the caller sees a normal
			' return. The table is refilled only when the global concurrency flag asks for
			' Refresh.
			MyODBC.MergeRows(mDBCon, mAdapter.SelectCommand.CommandText, mRow, mTableName, mDBTrans, Nothing)

			If bLocalTransactionCreated Then
				mDBTrans.Commit()
			End If

			If gConcurrencyFlag = MyUtils.MyODBC.ConcurrencyFlags.Refresh Then
				mAdapter.Fill(mTable)
			End If

		Catch ex1 As Exception
			If bLocalTransactionCreated Then
				mDBTrans.Rollback()
			End If
			' On any other failure, a transaction begun here is rolled back. A transaction owned
			' by the caller is left for the caller to roll back.
			Throw
		Finally
			If bLocalTransactionCreated Then
				DisposeObject(mDBTrans)
				SetTransaction(Nothing)
				mDBTrans = Nothing
				' The connection is closed only if this call opened it, so a connection the caller
				' left open stays open.
				If bClosed Then
					mDBCon.Close()
				End If
			End If
		End Try
	End Sub
#End Region
#Region " Me.Remove "

	''' <summary>
	''' Soft delete: the record is kept, its Active flag is cleared and it is saved. This does
	''' nothing when no record is current.
	''' </summary>
	Public Sub Remove()

		Dim bLocalTransactionCreated As Boolean = False
		Dim bClosed As Boolean = False
		Try
			If mValidRecord Then
				If mDBTrans Is Nothing Then
					If mDBCon.State = ConnectionState.Closed Then
						mDBCon.Open()
						bClosed = True
					End If

					mDBTrans = mDBCon.BeginTransaction
					bLocalTransactionCreated = True
					SetTransaction(mDBTrans)

				End If


				' Child objects are removed first, so they share the transaction and roll back
				' together with this record if Save fails.
				RemoveClasses()
				Active = False
				Save()


				If bLocalTransactionCreated Then
					mDBTrans.Commit()
				End If
			End If

		Catch ex As Exception
			If bLocalTransactionCreated Then
				mDBTrans.Rollback()
			End If
			Throw
		Finally
			If bLocalTransactionCreated Then
				DisposeObject(mDBTrans)
				SetTransaction(Nothing)
				mDBTrans = Nothing
				If bClosed Then
					mDBCon.Close()
				End If
			End If
		End Try
	End Sub
#End Region
#Region " RemoveAll "

	Public Overridable Sub RemoveAll()
		Try
			' The loop starts from whatever row GetNext would return next. After Load that is row
			' 0, so every loaded row is marked inactive.
			While GetNext()
				Remove()
			End While
		Catch ex As Exception
			Throw
		End Try
	End Sub
#End Region
#Region " Clear "

	''' <summary>
	''' Resets the table, current row and cursor. It also runs ClearClasses so derived classes drop
	''' any child objects tied to the old row.
	''' </summary>
	Public Sub Clear()

		Try
			mValidRecord = False
			mTable.Clear()
			mRow = Nothing
			mCurrRow = -1
			ClearClasses()


		Catch ex As Exception
			Throw
		End Try
	End Sub
#End Region
#Region " Preprocess "

	''' <summary>
	''' Fills audit and default columns on a new row, skipping any column the table lacks. The inner
	''' Catch discards any error raised while filling defaults, so the method always returns an
	''' empty string.
	''' </summary>
	Public Function Preprocess() As String
		Dim strResult As String = ""

		Try
			Try


				If MyODBC.Columns.DoesExist(mRow, "UniqueID") AndAlso mRow("UniqueID") Is DBNull.Value Then
					mRow("UniqueID") = System.Guid.NewGuid.ToString
				End If

				' EnteredDate returns "" for a null column, and IsDate("") is False, so an unset
				' entry date becomes Now. A date the caller already set is kept.
				If MyODBC.Columns.DoesExist(mRow, "EnteredDate") AndAlso Not IsDate(EnteredDate) Then
					EnteredDate = Now
				End If

				If MyODBC.Columns.DoesExist(mRow, "EnteredUserID") AndAlso EnteredUserID = "" Then
					EnteredUserID = gUserID
				End If

				' ModifiedDate is always overwritten, while ModifiedUserID is set only when it is
				' empty.
				If MyODBC.Columns.DoesExist(mRow, "ModifiedDate") Then
					ModifiedDate = Now
				End If

				If MyODBC.Columns.DoesExist(mRow, "ModifiedUserID") AndAlso ModifiedUserID = "" Then
					ModifiedUserID = gUserID
				End If

				If MyODBC.Columns.DoesExist(mRow, "Active") Then
					If mRow("Active") Is DBNull.Value Then
						Active = True
					End If
				End If

				'Set all Nullables to DBNull.value.  This code was initially written
				'-----------------------------------------------------------------------------------
				'to replace "garbage" in data fields for Crystal Reports to handle.
				'------------------------------------------------------------------
				MyODBC.SetNullFields(mTable, mRow)


			Catch
			End Try
		Catch ex As Exception
			Throw

		Finally
		End Try

		Return strResult
	End Function
#End Region
#Region " Delete "
	''' <summary>
	''' Hard delete of the current row and its child rows. Passing UpdateTable False only marks the
	''' row Deleted in memory, which lets DeleteAll send all the deletions in a single Update.
	''' </summary>
	Public Overridable Sub Delete(Optional ByVal UpdateTable As Boolean = True)

		Dim bLocalTransactionCreated As Boolean = False
		Dim bClosed As Boolean = False


		Try
			If mValidRecord Then

				If mDBTrans Is Nothing Then
					If mDBCon.State = ConnectionState.Closed Then
						mDBCon.Open()
						bClosed = True
					End If
					mDBTrans = mDBCon.BeginTransaction
					bLocalTransactionCreated = True
					SetTransaction(mDBTrans)
				End If

				' Children go first while mRow is still readable, because DeleteClasses reads
				' UniqueID from the row that is about to be marked Deleted.
				DeleteClasses()
				mRow.Delete()
				If UpdateTable Then
					mAdapter.Update(mTable)
					' After a committed delete, the object holds no record and mValidRecord is
					' False.
					Clear()
				End If

				If bLocalTransactionCreated Then
					mDBTrans.Commit()
				End If


			End If

		Catch ex As Exception
			If bLocalTransactionCreated Then
				mDBTrans.Rollback()
			End If
			Throw
		Finally
			If bLocalTransactionCreated Then
				DisposeObject(mDBTrans)
				SetTransaction(Nothing)
				mDBTrans = Nothing
				If bClosed Then
					mDBCon.Close()
				End If
			End If
		End Try
	End Sub
#End Region
#Region " DeleteAll "

	''' <summary>
	''' Rows that Fill loaded stay in the Rows collection after Delete, marked Deleted. That keeps
	''' GetNext's index walk in step, so every row gets marked before the one Update at the end.
	''' </summary>
	Public Overridable Sub DeleteAll()

		Dim bLocalTransactionCreated As Boolean = False
		Dim bClosed As Boolean = False
		Try
			If mValidRecord Then

				If mDBTrans Is Nothing Then
					If mDBCon.State = ConnectionState.Closed Then
						mDBCon.Open()
						bClosed = True
					End If
					mDBTrans = mDBCon.BeginTransaction
					bLocalTransactionCreated = True
					SetTransaction(mDBTrans)
				End If

				While GetNext()
					Delete(False)
				End While
				mAdapter.Update(mTable)

				Clear()

				If bLocalTransactionCreated Then
					mDBTrans.Commit()
				End If
			End If

		Catch ex As Exception
			If bLocalTransactionCreated Then
				mDBTrans.Rollback()
			End If
			Throw
		Finally
			If bLocalTransactionCreated Then
				DisposeObject(mDBTrans)
				SetTransaction(Nothing)
				mDBTrans = Nothing
				If bClosed Then
					mDBCon.Close()
				End If
			End If
		End Try
	End Sub
#End Region

#End Region

#Region " Dispose "
	''' <summary>
	''' Releases the table, adapter and child objects. The connection and transaction are only
	''' dereferenced, not closed or disposed, since they may belong to the caller.
	''' </summary>
	Public Sub Dispose()
		Try
			mRow = Nothing
			DisposeObject(mTable)
			DisposeObject(mAdapter)
			DisposeClasses()

			mDBTrans = Nothing
			mDBCon = Nothing
		Catch ex As Exception
			Throw
		End Try
	End Sub
#End Region

#Region " Load Combos "
	''' <summary>
	''' Fills a combo box from every remaining row. Each display or value name is either a column of
	''' mTable or, failing that, a public property of the derived class, read by reflection against
	''' the current row. When the loop ends, GetNext has set mValidRecord False and the cursor to
	''' -1, so the object holds no current record afterwards.
	''' </summary>
	Protected Sub LoadComb(ByVal CombCtrl As ComboBox, ByVal DisplayMemberColumn As String, ByVal ValueMemberColumn As String, Optional ByVal SelectedValue As String = "", Optional ByVal IgnoreDupeError As Boolean = False)
		Dim Col As Collection = Nothing
		Dim CombValue As classCombValues = Nothing

		Dim Obj As Type = Nothing
		Dim Prop As PropertyInfo = Nothing

		Try
			Col = New Collection

			While GetNext()
				' DoEvents keeps the form responsive while large result sets are walked.
				Application.DoEvents()
				CombValue = New classCombValues

				If Not mTable.Columns.Contains(DisplayMemberColumn) Then
					'Not a column in the Data Table
					'------------------------------
					Obj = Me.GetType()
					Prop = Obj.GetProperty(DisplayMemberColumn)
					CombValue.DisplayMember = Prop.GetValue(Me, Nothing)
				Else
					'Is a column in the Data Table
					'-----------------------------
					CombValue.DisplayMember = mRow(mTable.Columns(DisplayMemberColumn).Ordinal)
				End If

				If Not mTable.Columns.Contains(ValueMemberColumn) Then
					'Not a column in the Data Table
					'------------------------------
					Obj = Me.GetType()
					Prop = Obj.GetProperty(ValueMemberColumn)
					CombValue.ValueMember = Prop.GetValue(Me, Nothing)
				Else
					'Is a column in the Data Table
					'-----------------------------
					CombValue.ValueMember = mRow(mTable.Columns(ValueMemberColumn).Ordinal)
				End If

				Try
					' Collection.Add throws ArgumentException when the key is already present.
					' Rows whose value repeats an earlier one are therefore either skipped, when
					' IgnoreDupeError is set, or raised.
					Col.Add(CombValue, CombValue.ValueMember)
				Catch ex As ArgumentException
					If Not IgnoreDupeError Then
						Throw
					End If
				Catch ex As Exception
					Throw
				End Try
			End While

			'SORTED CONTROLS SET THEIR OWN DATA SOURCE
			GeneralControls.SetCombDataSource(CombCtrl, Col, SelectedValue, "DisplayMember", "ValueMember")

		Catch ex As Exception
			Throw
		Finally
		End Try
	End Sub
	''' <summary>
	''' Grid-column form of LoadComb: both names must be columns of mTable. UseCombDesc takes the
	''' display text from the overridable CombDescription instead of a column.
	''' </summary>
	Protected Sub LoadComb(ByVal CombCtrl As DataGridViewComboBoxColumn, ByVal DisplayMemberColumn As String, ByVal ValueMemberColumn As String, Optional ByVal SelectedValue As String = "", Optional ByVal UseCombDesc As Boolean = False, Optional ByVal IgnoreDupeError As Boolean = False)
		Dim Col As Collection = Nothing
		Dim CombValue As classCombValues = Nothing

		Try
			Col = New Collection

			While GetNext()
				Application.DoEvents()
				CombValue = New classCombValues

				If UseCombDesc Then
					CombValue.DisplayMember = CombDescription
				Else
					CombValue.DisplayMember = mRow(mTable.Columns(DisplayMemberColumn).Ordinal)
				End If
				CombValue.ValueMember = mRow(mTable.Columns(ValueMemberColumn).Ordinal)


				Try
					Col.Add(CombValue, CStr(mRow(mTable.Columns(ValueMemberColumn).Ordinal)))
				Catch ex As ArgumentException
					If Not IgnoreDupeError Then
						Throw
					End If
				Catch ex As Exception
					Throw
				End Try
			End While
			GeneralControls.SetCombDataSource(CombCtrl, Col, SelectedValue, "ValueMember")

		Catch ex As Exception
			Throw

		Finally
		End Try
	End Sub
#End Region

	''' <summary>
	''' Builds and runs a search query. FromClause, the WHERE text and OrderByClause are joined with
	''' no spacing added, so callers supply any spaces they need. A Where_Clause passed in must
	''' already start with "Where". For example, "Where Active = 1" plus a ListView selection of
	''' "Name = 'x'" gives "Where Active = 1 And Name = 'x'".
	''' </summary>
	Protected Sub Search(ByVal FromClause As String, ByVal OrderByClause As String, ByVal LVSearch As ListView, Optional ByVal Where_Clause As String = Nothing, Optional ByVal DBConSystem As OdbcConnection = Nothing)

		Dim nDoIt As MsgBoxResult = MsgBoxResult.Yes
		Dim strWhere As String = ""

		Try

			If Not LVSearch Is Nothing Then

				'We can't use the dbcon name if we're running a search 
				'in SystemData....only run search off of a database connection
				'if we are not searching in SystemData.
				'-----------------------------------------------------
				If Not DBConSystem Is Nothing Then
					' When DBConSystem is given, the selection string is built against that
					' connection instead of this object's own connection.
					strWhere = Rpts.CreateSelectionString(DBConSystem, Nothing, LVSearch, False)
				Else
					strWhere = Rpts.CreateSelectionString(Me.mDBCon, Nothing, LVSearch, False)
				End If
			End If

			If Not Where_Clause Is Nothing Then
				If strWhere <> "" Then
					strWhere = Where_Clause & " And " & strWhere
				Else
					strWhere = Where_Clause
				End If
			Else
				If strWhere <> "" Then
					strWhere = "Where " & strWhere
				End If
			End If


			Load(FromClause & strWhere & OrderByClause, False)

			' Count reads the rows just loaded; above 5000 rows the user is asked whether to keep
			' them, and answering No clears the results.
			If Me.Count > 5000 Then
				nDoIt = MsgBox("Your search returned " & Me.Count & " records. Continue?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, gMsgTitle)
			End If

			If nDoIt = MsgBoxResult.No Then
				Clear()
			End If

		Catch
			Throw
		End Try
	End Sub

	''' <summary>
	''' Returns a detached copy of the current row with a fresh UniqueID. It is not added to mTable
	''' or saved, so the caller decides where the copy goes.
	''' </summary>
	Public Function Clone(Optional ByVal ResetEnterModifiedFields As Boolean = False) As DataRow

		Dim rRow As DataRow = Nothing

		Try
			rRow = mTable.NewRow

			For i As Integer = 0 To mTable.Columns.Count - 1
				rRow(i) = mRow(i)
			Next

			If MyODBC.Columns.DoesExist(mRow, "UniqueID") Then
				rRow("UniqueID") = System.Guid.NewGuid.ToString
			End If


			If ResetEnterModifiedFields Then
				If MyODBC.Columns.DoesExist(mRow, "EnteredDate") Then
					rRow("EnteredDate") = Now
				End If

				If MyODBC.Columns.DoesExist(mRow, "EnteredUserID") Then
					rRow("EnteredUserID") = gUserID
				End If

				If MyODBC.Columns.DoesExist(mRow, "ModifiedDate") Then
					rRow("ModifiedDate") = Now
				End If

				If MyODBC.Columns.DoesExist(mRow, "ModifiedUserID") Then
					rRow("ModifiedUserID") = gUserID
				End If

			End If


		Catch ex As Exception
			Throw
		End Try

		Return rRow
	End Function

	''' <summary>
	''' Copies the current row and writes the copy to the database at once. It sets a new UniqueID,
	''' which assumes the table has a UniqueID column, and sets OwnerUID only when one is given. It
	''' returns the new UniqueID.
	''' </summary>
	Public Overridable Function Clone(ByVal NewOwnerUID As String, _
									  ByVal ResetEnterModifiedFields As Boolean) As String

		Dim rRow As DataRow = Nothing
		Dim strUID As String = ""

		Try
			rRow = mTable.NewRow

			For i As Integer = 0 To mTable.Columns.Count - 1
				rRow(i) = mRow(i)
			Next


			strUID = System.Guid.NewGuid.ToString
			rRow("UniqueID") = strUID

			If Not NewOwnerUID Is Nothing Then
				rRow("OwnerUID") = NewOwnerUID
			End If

			If ResetEnterModifiedFields Then
				If MyODBC.Columns.DoesExist(mRow, "EnteredDate") Then
					rRow("EnteredDate") = Now
				End If

				If MyODBC.Columns.DoesExist(mRow, "EnteredUserID") Then
					rRow("EnteredUserID") = gUserID
				End If

				If MyODBC.Columns.DoesExist(mRow, "ModifiedDate") Then
					rRow("ModifiedDate") = Now
				End If

				If MyODBC.Columns.DoesExist(mRow, "ModifiedUserID") Then
					rRow("ModifiedUserID") = gUserID
				End If

			End If

			mTable.Rows.Add(rRow)
			' The adapter commands carry whatever transaction SetTransaction last set, so the
			' insert joins it when one is active.
			mAdapter.Update(mTable)

		Catch ex As Exception
			Throw
		End Try

		Return strUID
	End Function

	''' <summary>
	''' Attaches the transaction to all four adapter commands, then to child objects. Passing
	''' Nothing detaches them, which the write methods do in their Finally blocks.
	''' </summary>
	Public Overridable Sub SetTransaction(ByVal DBTrans As OdbcTransaction)
		Try
			mDBTrans = DBTrans
			mAdapter.SelectCommand.Transaction = mDBTrans
			mAdapter.InsertCommand.Transaction = mDBTrans
			mAdapter.UpdateCommand.Transaction = mDBTrans
			mAdapter.DeleteCommand.Transaction = mDBTrans

			' SetTransactionClasses reads mDBTrans, which the line above has just set to the same
			' value as DBTrans.
			SetTransactionClasses(DBTrans)
		Catch ex As Exception
			Throw
		End Try
	End Sub

	''' <summary>
	''' Undoes a soft delete: children are reactivated first, then Active is set and the row is
	''' saved in the same transaction.
	''' </summary>
	Public Overridable Sub Reactivate()
		Dim bLocalTransactionCreated As Boolean = False
		Dim bClosed As Boolean = False
		Try
			If mValidRecord Then
				If mDBTrans Is Nothing Then
					If mDBCon.State = ConnectionState.Closed Then
						mDBCon.Open()
						bClosed = True
					End If

					mDBTrans = mDBCon.BeginTransaction
					bLocalTransactionCreated = True
					SetTransaction(mDBTrans)
				End If


				ReactivateClasses()
				Active = True
				Save()

				If bLocalTransactionCreated Then
					mDBTrans.Commit()
				End If
			End If

		Catch ex As Exception
			If bLocalTransactionCreated Then
				mDBTrans.Rollback()
			End If
			Throw
		Finally

			If bLocalTransactionCreated Then
				DisposeObject(mDBTrans)
				SetTransaction(Nothing)
				mDBTrans = Nothing

				If bClosed Then
					mDBCon.Close()
				End If

			End If
		End Try
	End Sub
#Region " Reactivate All "
	Public Overridable Sub ReactivateAll()

		Try
			While GetNext()
				Reactivate()
			End While
		Catch ex As Exception
			Throw
		End Try

	End Sub
#End Region

#Region " LoadByUID "
	''' <summary>
	''' The UID goes through EncodeQuote before being placed inside single quotes. With DoNotClear
	''' the matches are appended to the rows already loaded. For example, a table holding 3 rows
	''' that loads 1 more ends with 4 rows, and mRow is reset to the first of the 4.
	''' </summary>
	Public Overridable Sub LoadByUID(ByVal UID As String, _
		   Optional ByVal DoNotClear As Boolean = False)
		Dim strSQL As String

		strSQL = "Select * From " & mTableName _
			   & " Where UniqueID = '" & MyUtils.General.EncodeQuote(UID) & "'"

		Try
			Load(strSQL, DoNotClear)
		Catch ex As Exception
			Throw
		Finally
		End Try

	End Sub
#End Region
#Region " LoadByIDSpecial "
	Public Overridable Sub LoadByIDSpecial(ByVal ID As String)
		Dim strSQL As String

		strSQL = "Select * From " & mTableName _
			   & " Where ID = '" & MyUtils.General.EncodeQuote(ID) & "'"

		Try
			Load(strSQL, False)
		Catch ex As Exception
			Throw
		Finally
		End Try

	End Sub
#End Region

#Region " LoadAll "
	Public Overridable Sub LoadAll(Optional ByVal ActiveOnly As Boolean = False, Optional ByVal OrderByColumn As String = "")
		Dim strSQL As String

		' The always-true UniqueID test gives a WHERE to append "And Active = 1" to. OrderByColumn
		' is inserted into the SQL as given.
		strSQL = "Select * From " & mTableName _
			   & " Where UniqueID Is Not Null "


		Try
			If ActiveOnly Then
				strSQL &= "And Active = 1 "
			End If

			If Not String.IsNullOrWhiteSpace(OrderByColumn) Then
				strSQL &= "Order By " & OrderByColumn
			End If

			Load(strSQL, False)
		Catch ex As Exception
			Throw
		End Try
	End Sub
#End Region

#Region " LoadByOwnerUID "
	Public Overridable Sub LoadByOwnerUID(ByVal Owner_UID As String, Optional ByVal ActiveOnly As Boolean = False, Optional ByVal SortField As String = Nothing)
		Dim strSQL As String = "Select * From " & mTableName & " "

		Try
			strSQL &= "Where OwnerUID = '" & MyUtils.General.EncodeQuote(Owner_UID) & "' "
			If ActiveOnly Then
				strSQL &= "And Active = 1 "
			End If
			If SortField IsNot Nothing Then
				strSQL &= "Order By " & SortField
			End If

			Load(strSQL, False)
		Catch ex As Exception
			Throw
		End Try

	End Sub
#End Region
#Region " LoadByColumn "

	Public Overridable Sub LoadByColumn(ByVal ColumnName As String, ByVal ColumnValue As String, Optional ByVal ActiveOnly As Boolean = False)
		Dim strSQL As String
		strSQL = "Select * From " & mTableName

		Try
			' The column name is bracketed, so names with spaces work, but the name itself is
			' inserted as given.
			strSQL &= " Where [" & ColumnName & "] = '" & MyUtils.General.EncodeQuote(ColumnValue) & "' "
			If ActiveOnly Then
				strSQL &= " And Active = 1"
			End If
			Load(strSQL, False)
		Catch ex As Exception
			Throw
		End Try
	End Sub

#End Region

	''' <summary>
	''' Central loader used by all the Load and Search methods. When at least one row comes back, it
	''' positions on row 0 with mCurrRow 0. When none come back after a clear, mValidRecord stays
	''' False from Clear.
	''' </summary>
	Protected Sub Load(ByVal SQLString As String, Optional ByVal DoNotClear As Boolean = False)

		Try

			If Not DoNotClear Then
				Clear()
			End If

			mAdapter.SelectCommand.CommandText = SQLString
			mAdapter.Fill(mTable)

			If mTable.Rows.Count >= 1 Then
				mValidRecord = True
				mRow = mTable.Rows(0)
				mCurrRow = 0
			End If


		Catch ex As Exception
			Throw
		Finally
		End Try
	End Sub


#Region " Navigation "
	Public Function GetNext() As Boolean

		Try
			' mCurrRow is the index to read next. With 3 rows after Load (mCurrRow 0), three calls
			' return rows 0, 1 and 2, leaving mCurrRow at 3. The fourth call finds 3 equal to
			' Count, resets to -1 and returns False. This is why While GetNext() loops end with no
			' current record.
			If Not mValidRecord OrElse (mCurrRow = mTable.Rows.Count) Then
				mCurrRow = -1
				mValidRecord = False
				Return False
			Else
				mRow = mTable.Rows(CInt(mCurrRow))
				mCurrRow += 1
				mValidRecord = True
				' Every move runs ClearClasses, so child objects cached for the previous row are
				' not reused for the new one.
				ClearClasses()
				Return True
			End If

		Catch ex As Exception
			mValidRecord = False
			Throw
		End Try

	End Function
#Region " GetNextExact "
	''' <summary>
	''' Unlike GetNext, this treats mCurrRow as the current row and advances before reading. Mixing
	''' the two skips a row: after GetNext returns row 0 (mCurrRow 1), GetNextExact moves to row 2.
	''' </summary>
	Public Function GetNextExact() As Boolean

		Try
			If Not mValidRecord OrElse (mCurrRow = mTable.Rows.Count - 1) Then
				mCurrRow = -1
				mValidRecord = False
				Return False
			Else
				mCurrRow += 1
				mRow = mTable.Rows(CInt(mCurrRow))
				mValidRecord = True
				ClearClasses()
				Return True
			End If

		Catch ex As Exception
			mValidRecord = False
			Throw
		End Try

	End Function
#End Region

#Region " GetItem "

	''' <summary>
	''' Needs a current record already. On success mCurrRow equals the index, so a following GetNext
	''' returns this same row again before moving on.
	''' </summary>
	Public Function GetItem(ByVal ZeroBasedIndex As Long) As Boolean
		Try

			If Not mValidRecord OrElse ZeroBasedIndex >= mTable.Rows.Count Then
				mCurrRow = -1
				mValidRecord = False
				Return False
			End If

			mRow = mTable.Rows(CInt(ZeroBasedIndex))
			mCurrRow = ZeroBasedIndex
			mValidRecord = True
			ClearClasses()
			Return True
		Catch ex As Exception
			mValidRecord = False
			Throw
		End Try
	End Function
#End Region
	''' <summary>
	''' Does not require mValidRecord, so it can restart navigation after a loop has run off the
	''' end, as long as rows are still loaded.
	''' </summary>
	Public Function GetFirst() As Boolean

		Try
			If mTable.Rows.Count = 0 Then
				mCurrRow = -1
				mValidRecord = False
				Return False
			Else
				mCurrRow = 0
				mRow = mTable.Rows(CInt(mCurrRow))
				ClearClasses()
				mValidRecord = True
				Return True
			End If

		Catch ex As Exception
			mValidRecord = False
			Throw
		End Try

	End Function
	Public Function GetLast() As Boolean

		Try
			If mTable.Rows.Count = 0 Then
				mCurrRow = -1
				mValidRecord = False
				Return False
			Else
				' With mCurrRow on the last index, a following GetNext returns the last row again
				' and the next call ends the walk.
				mCurrRow = mTable.Rows.Count - 1
				mRow = mTable.Rows(CInt(mCurrRow))
				ClearClasses()
				mValidRecord = True
				Return True
			End If

		Catch ex As Exception
			mValidRecord = False
			Throw
		End Try

	End Function
	''' <summary>
	''' Works from mRow's actual position in the table rather than mCurrRow, so it is not thrown off
	''' by GetNext's one-ahead counter. A first row (index 0) or a detached row (index -1) makes it
	''' return False and invalidates the record.
	''' </summary>
	Public Function GetPrevious() As Boolean
		Try

			If Not mValidRecord OrElse mTable.Rows.IndexOf(mRow) < 1 Then
				mCurrRow = -1
				mValidRecord = False
				Return False
			End If

			mCurrRow = mTable.Rows.IndexOf(mRow) - 1
			mRow = mTable.Rows(CInt(mCurrRow))
			mValidRecord = True
			ClearClasses()
			Return True
		Catch ex As Exception
			mValidRecord = False
			Throw
		End Try

	End Function
#Region " GetByValue "

	''' <summary>
	''' Linear scan from the first row, comparing each non-null value's ToString with Value. On a
	''' match mRow is the matched row and mCurrRow is one past it. Without a match the cursor ends
	''' at -1 with no current record.
	''' </summary>
	Public Function GetByValue(ByVal ColumnIndex As Integer, ByVal Value As String) As Boolean
		Try
			GetFirst()
			While GetNext()
				If mRow(ColumnIndex) IsNot DBNull.Value AndAlso mRow(ColumnIndex).ToString = Value Then
					Return True
				End If
			End While
			mValidRecord = False
			Return False

		Catch ex As Exception
			Throw
		End Try
	End Function
	Public Function GetByValue(ByVal ColumnName As String, ByVal Value As String) As Boolean

		Try
			GetFirst()
			While GetNext()
				If mRow(ColumnName) IsNot DBNull.Value AndAlso mRow(ColumnName).ToString = Value Then
					Return True
				End If
			End While
			mValidRecord = False
			Return False

		Catch ex As Exception
			Throw
		End Try

	End Function
	''' <summary>
	''' Requires a UniqueID column; it searches only rows already in memory, not the database.
	''' </summary>
	Public Function GetByUID(ByVal UID As String) As Boolean
		Try
			Return GetByValue(mTable.Columns("UniqueID").Ordinal, UID)
		Catch ex As Exception
			Throw
		End Try
	End Function
#End Region
#End Region

#Region " Classes "
	''' <summary>
	''' SaveClasses, RemoveClasses, ClearClasses and ReactivateClasses are empty hooks here. Derived
	''' classes override them to cascade each operation to their own child objects within the same
	''' transaction.
	''' </summary>
	Public Overridable Sub SaveClasses()
		Try
		Catch ex As Exception
			Throw
		End Try
	End Sub
	Public Overridable Sub RemoveClasses()
	End Sub
#Region " ClearClasses "
	Public Overridable Sub ClearClasses()
	End Sub
#End Region
	''' <summary>
	''' When the prefixed AlternateID table exists, every alternate ID owned by this record is
	''' hard-deleted. The child object is created on first use with the same connection and current
	''' transaction.
	''' </summary>
	Public Overridable Sub DeleteClasses()
		Try

			'AlternateID
			'------------
			If MyODBC.Tables.DoesExist(mDBCon, mDBTrans, gTablePrefix & "AlternateID", False) Then
				If mAlternateIDCls Is Nothing Then
					mAlternateIDCls = New classAlternateID(mDBCon, gTablePrefix, mDBTrans)
				End If

				Me.mAlternateIDCls.LoadByOwnerUID(UniqueID, False, Nothing)

				If Me.mAlternateIDCls.mValidRecord Then
					mAlternateIDCls.DeleteAll()
				End If
			End If

		Catch ex As Exception
			Throw
		End Try
	End Sub
	Public Overridable Sub DisposeClasses()
		Try
			DisposeObject(mAlternateIDCls)
			DisposeObject(mDDCls)

		Catch ex As Exception
			Throw
		End Try
	End Sub
	''' <summary>
	''' Child objects created earlier are updated so they keep following the parent's transaction as
	''' it is set and cleared.
	''' </summary>
	Public Overridable Sub SetTransactionClasses(ByVal DBTrans As OdbcTransaction)
		Try
			If Not mDDCls Is Nothing Then
				mDDCls.SetTransaction(mDBTrans)
			End If
			If Not mAlternateIDCls Is Nothing Then
				mAlternateIDCls.SetTransaction(mDBTrans)
			End If
		Catch ex As Exception
			Throw
		End Try
	End Sub
#Region "ReactivateClasses"
	Public Overridable Sub ReactivateClasses()
	End Sub
#End Region

#End Region

	''' <summary>
	''' Holder for one list entry. Its property names match the "DisplayMember" and "ValueMember"
	''' strings that LoadComb passes to SetCombDataSource.
	''' </summary>
	Friend Class classCombValues
		Private mDisplay As String
		Private mValue As String

		Public Property DisplayMember() As String
			Get
				Return mDisplay
			End Get
			Set(ByVal Value As String)
				mDisplay = Value
			End Set
		End Property
		Public Property ValueMember() As String
			Get
				Return mValue
			End Get
			Set(ByVal Value As String)
				mValue = Value
			End Set
		End Property
	End Class

	''' <summary>
	''' Returns "" rather than failing when there is no current record or the column is null.
	''' </summary>
	Public Property UniqueID() As String
		Get
			If mValidRecord AndAlso mRow("UniqueID") IsNot DBNull.Value Then
				Return mRow("UniqueID")
			Else
				Return ""
			End If
		End Get
		Set(ByVal value As String)
			MyODBC.SetDBField(mRow, "UniqueID", value)
		End Set
	End Property


	Public Property Active() As Boolean
		Get
			' False when there is no current record or the column is null; otherwise the stored
			' value converted to Boolean.
			Return mValidRecord AndAlso mRow("Active") IsNot DBNull.Value AndAlso mRow("Active")
		End Get

		Set(ByVal Value As Boolean)
			MyODBC.SetDBField(mRow, "Active", Value)
		End Set

	End Property
	Public Property EnteredDate() As String
		Get
			If mValidRecord AndAlso mRow("EnteredDate") IsNot DBNull.Value Then
				' The raw date is formatted with the gcDateTime pattern, so callers get display
				' text rather than a Date value.
				Return String.Format(gcDateTime, mRow("EnteredDate"))
			Else
				Return ""
			End If
		End Get
		Set(ByVal Value As String)
			MyODBC.SetDBField(mRow, "EnteredDate", Value)
		End Set
	End Property
	Public Property EnteredUserID() As String
		Get
			If mValidRecord AndAlso mRow("EnteredUserID") IsNot DBNull.Value Then
				Return mRow("EnteredUserID")
			Else
				Return ""
			End If
		End Get
		Set(ByVal Value As String)
			MyODBC.SetDBField(mRow, "EnteredUserID", Value)
		End Set
	End Property
	Public Property ModifiedDate() As String
		Get
			If mValidRecord AndAlso mRow("ModifiedDate") IsNot DBNull.Value Then
				Return String.Format(gcDateTime, mRow("ModifiedDate"))
			Else
				Return ""
			End If
		End Get
		Set(ByVal Value As String)
			MyODBC.SetDBField(mRow, "ModifiedDate", Value)
		End Set
	End Property
	Public Property ModifiedUserID() As String
		Get
			If mValidRecord AndAlso mRow("ModifiedUserID") IsNot DBNull.Value Then
				Return mRow("ModifiedUserID")
			Else
				Return ""
			End If
		End Get
		Set(ByVal Value As String)
			MyODBC.SetDBField(mRow, "ModifiedUserID", Value)
		End Set
	End Property
	''' <summary>
	''' Rows held in memory, but only while a record is current. After a While GetNext() loop
	''' finishes, this reports 0 even though the rows are still loaded.
	''' </summary>
	Public ReadOnly Property Count() As Long
		Get

			Try
				If mValidRecord Then
					Return mTable.Rows.Count
				Else
					Return 0
				End If

			Catch e As Exception
				Return 0
			End Try
		End Get
	End Property
	''' <summary>
	''' Unlike the plain Count, this queries the database table each time instead of counting loaded
	''' rows.
	''' </summary>
	Public ReadOnly Property Count(ByVal Active As Boolean) As Long
		Get
			Return MyODBC.Tables.RecordCount(mDBCon, mDBTrans, mTableName, Active)
		End Get
	End Property
#Region " IsEmpty "


	''' <summary>
	''' True when there is no current record or mTable holds no rows. After Add, the detached row
	''' leaves the table empty, so this stays True until Save adds the row.
	''' </summary>
	Public ReadOnly Property NewRecord() As Boolean
		Get

			Try
				If mValidRecord Then
					Return mTable.Rows.Count = 0
				Else
					Return True
				End If
			Catch e As Exception
				Return True
			End Try
		End Get
	End Property
#End Region
	''' <summary>
	''' Without GetDesc the UID is returned unchanged. With GetDesc, the drop-down code record is
	''' loaded by that UID through a child object created on first use, and its Code is returned.
	''' </summary>
	Public ReadOnly Property DDCCode(ByVal UID As String, Optional ByVal GetDesc As Boolean = False) As String
		Get
			If GetDesc Then
				If mDDCls Is Nothing Then
					mDDCls = New classDropDownCodes(mDBCon, gTablePrefix, mDBTrans)
				End If

				mDDCls.LoadByUID(UID, False)
				Return mDDCls.Code
			End If
			Return UID
		End Get
	End Property

	''' <summary>
	''' Alternate IDs are keyed by this record's UniqueID and the given type. The getter returns ""
	''' after any load error, and the setter adds a new alternate ID entry.
	''' </summary>
	Friend Property AlternateID(ByVal AlternateIDType As AlternateIDType) As String
		Get
			Try
				If mAlternateIDCls Is Nothing Then
					mAlternateIDCls = New classAlternateID(mDBCon, gTablePrefix, mDBTrans)
				End If

				mAlternateIDCls.Load(AlternateIDType, UniqueID)
				Return mAlternateIDCls.AlternateID

			Catch ex As Exception
				mAlternateIDCls.Clear()
				Return ""
			End Try
		End Get
		Set(ByVal value As String)

			If mAlternateIDCls Is Nothing Then
				mAlternateIDCls = New classAlternateID(mDBCon, gTablePrefix, mDBTrans)
			End If
			mAlternateIDCls.Add(AlternateIDType, UniqueID, value)

		End Set
	End Property

	''' <summary>
	''' CombDescription and CombValueMember are overridable defaults that return "". The grid
	''' LoadComb uses CombDescription when UseCombDesc is set.
	''' </summary>
	Public Overridable ReadOnly Property CombDescription() As String
		Get
			Return ""
		End Get
	End Property

	Public Overridable ReadOnly Property CombValueMember() As String
		Get
			Return ""
		End Get
	End Property

	''' <summary>
	''' Reports whether mRow is unset, which is the case after Clear and before any Load or Add.
	''' </summary>
	Public ReadOnly Property RowIsNothing() As Boolean
		Get
			Try
				Return mRow Is Nothing
			Catch ex As Exception
				Return True
			End Try
		End Get
	End Property

End Class
