' Reads and writes rows of a prefixed DropDownCode table, where each row is one code of a
' DropDownType with a description, an optional owner row and an active flag, and binds those rows
' to combo boxes and grid columns. Loading goes through query builders (Load, LoadAll,
' LoadAllUserDefined) that hand an SQL string to the inherited Load, after which the typed
' properties read and write the current row. Add looks for an existing match before it creates and
' saves a row. Save reformats case and, for address-related types, rewrites old codes stored in
' the Address table after the row itself is saved. The shared members create the table, handle
' quick add and clear keys on a combo box, and turn display text into a DropDownType.
Imports System.Data.Odbc

Public Class classDropDownCodes
    Inherits classGenericDataAccess

#Region " Constructors "
    ''' <summary>
    ''' Every constructor builds the same table name, the prefix plus DropDownCode, and stores it in
    ''' mTableName for the query builders below.
    ''' </summary>
    Public Sub New(ByVal DBCon As OdbcConnection, _
                   ByVal TablePrefix As String, _
                   Optional ByVal DBTrans As OdbcTransaction = Nothing)
        MyBase.New(TablePrefix & "DropDownCode", DBCon, DBTrans)
        mTableName = TablePrefix & "DropDownCode"
    End Sub

    Public Sub New(ByVal DBCon As OdbcConnection, _
                   ByVal UID As String, _
                   ByVal TablePrefix As String, _
                   Optional ByVal DBTrans As OdbcTransaction = Nothing)
        ' A failed load is reported through DisplayError and not rethrown, so the caller still
        ' gets an object and should check for a valid record before using it.
        MyBase.New(TablePrefix & "DropDownCode", DBCon, DBTrans)
        mTableName = TablePrefix & "DropDownCode"
        Try
            LoadByUID(UID, False)
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Takes a connection string instead of an open connection, and no transaction can be passed in
    ''' this form.
    ''' </summary>
    Friend Sub New(ByVal DBConStr As String, _
                   ByVal TablePrefix As String)
        MyBase.New(TablePrefix & "DropDownCode", DBConStr)
        mTableName = TablePrefix & "DropDownCode"
    End Sub
#End Region

    Private mTableName As String = Nothing

    ''' <summary>
    ''' LoadComb uses these member names as column names through ToString, so each must match a
    ''' column of the table.
    ''' </summary>
    Public Enum DropDownKeyField
        Code
        UniqueID
    End Enum

    ''' <summary>
    ''' One choice drives both the Order By clause in LoadAll and the display column in LoadComb.
    ''' </summary>
    Public Enum DropDownSortDisplayField
        Code
        Description
        ExtendedDescription
        NumericCode
    End Enum

#Region " Properties "
    Friend Overloads Property DropDownType() As DropDownType
        Get
            If mValidRecord Then
                Try
                    ' The stored text is parsed without regard to case. Text that names no member
                    ' shows a notice and yields None instead of throwing.
                    Return [Enum].Parse(GetType(DropDownType), CStr(mRow("DropDownType")), True)
                Catch ex As Exception
                    MsgBox("New DropDown Type - " & mRow("DropDownType"), MsgBoxStyle.Information, gMsgTitle)
                    Return DropDownType.None
                End Try
            Else
                Return DropDownType.None
            End If
        End Get
        Set(ByVal Value As DropDownType)
            ' Stored as the member name, which is the form that the getter and the Where clauses
            ' in Load and LoadAll compare against.
            MyUtils.MyODBC.SetDBField(mRow, "DropDownType", Value.ToString())
        End Set
    End Property

    Overloads Property Code() As String
        Get
            ' A null column and an unloaded record both read as an empty string, so callers never
            ' receive DBNull.
            If mValidRecord AndAlso Not mRow("Code") Is DBNull.Value Then
                Return CStr(mRow("Code"))
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            MyUtils.MyODBC.SetDBField(mRow, "Code", Value)
        End Set
    End Property

    Overloads Property Description() As String
        Get
            If mValidRecord AndAlso Not mRow("Description") Is DBNull.Value Then
                Return CStr(mRow("Description"))
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            MyUtils.MyODBC.SetDBField(mRow, "Description", Value)
        End Set
    End Property

    Overloads Property OwnerUID() As String
        Get
            ' An empty result here is what Owner tests to decide whether there is an owner to
            ' load.
            If mValidRecord AndAlso Not mRow("OwnerUID") Is DBNull.Value Then
                Return CStr(mRow("OwnerUID"))
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            MyUtils.MyODBC.SetDBField(mRow, "OwnerUID", Value)
        End Set
    End Property

    Private mDDCls As classDropDownCodes = Nothing
    ''' <summary>
    ''' One extra instance is made on first use and then reused. Each read reloads it from the
    ''' current OwnerUID, so it follows this record; with no owner it is returned unchanged, still
    ''' holding what it last loaded. It is built with the global table prefix.
    ''' </summary>
    ReadOnly Property Owner() As classDropDownCodes
        Get
            If mDDCls Is Nothing Then
                mDDCls = New classDropDownCodes(mDBCon, gTablePrefix, mDBTrans)
            End If

            If mValidRecord AndAlso OwnerUID <> "" Then mDDCls.LoadByUID(OwnerUID, False)

            Return mDDCls
        End Get
    End Property

    Public Overrides ReadOnly Property CombDescription() As String
        Get
            If mValidRecord Then
                ' With Description 'Red' and Code 'R' this gives 'Red  (R)', the same text as the
                ' ExtendedDescription sort expression in LoadAll, so the shown text and the sort
                ' order agree.
                Return Description & "  (" & Code & ")"
            Else
                Return ""
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property CombValueMember() As String
        Get
            'This Property Is Used Instead Of "UID" When Sorting Is To Be Done
            If mValidRecord Then
                ' Rows that share a description also share this value.
                Return Description
            Else
                Return ""
            End If
        End Get
    End Property

#End Region

#Region " Methods "
    Friend Sub Add(ByVal DDType As DropDownType, _
                   ByVal DDCode As String, _
                   Optional ByVal Desc As String = "", _
                   Optional ByVal Owner_UID As String = Nothing, _
                   Optional ByVal UserID As String = "")
        Try
            'Bust Out If Not A Realistic Code/Desc
            If DDCode.Trim = "" Then Me.Clear() : Exit Sub
            'Bust Out If Already Exists
            Load(DDType, DDCode, Owner_UID)
            ' When Owner_UID is Nothing the lookup ignores the owner, so a matching type and code
            ' under any owner counts as existing. Both exit paths clear the record, and
            ' combDropDownCodeKeyDown reads that as a duplicate.
            If mValidRecord Then Me.Clear() : Exit Sub

            MyBase.Add(True)

            With Me
                .DropDownType = DDType
                .Code = DDCode
                ' Without a description the code is reused, so adding 'OH' alone stores 'OH' as
                ' both code and description.
                If Desc = "" Then .Description = DDCode Else .Description = Desc
                If Not (Owner_UID Is Nothing) Then .OwnerUID = Owner_UID
                .EnteredUserID = UserID
                .ModifiedUserID = UserID
                ' This calls the Save below, so case formatting is applied before the row is
                ' written.
                .Save()
            End With
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Used To Save Record And Track Changed DropDownCodes (OverWrites classGeneric)
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Sub Save()
        Dim bPreviouslyClosed As Boolean = False
        Dim cmd As OdbcCommand = Nothing
        Dim sQ As String = ""
        Dim sOldCode As String = ""
        Dim sDDType As String = ""
        Dim sTable As String = ""

        Try
            'If There Was No Data To Save (Trapping An Error With "Added String With Empty Value")
            If mTable.Rows.Count = 0 Then GoTo LeaveAndDoIt

            'Write All DDField's To Change Code In Database To Any Table (Lookup By Field Name)
            sDDType = DropDownType.ToString()
            ' Only these address types have their codes copied into another table. For any other
            ' type sTable stays empty and no linked update runs.
            Select Case sDDType
                Case "City", "State", "ZipCode", "County", "Country"
                    sTable = "Address"
            End Select
            ' A newly added row has no Original version and no old code to carry over.
            If sTable <> "" AndAlso mRow.RowState <> DataRowState.Added Then
                'Check If Code Changed
                sOldCode = mRow("Code", DataRowVersion.Original)
                ' Compares the Original and Current versions of the row; an unchanged code empties
                ' sOldCode so the linked update is skipped. Example: a State row edited from
                ' 'Ohio' to 'OH' keeps sOldCode as 'Ohio'.
                If sOldCode = mRow("Code", DataRowVersion.Current) Then sOldCode = ""
            End If

LeaveAndDoIt:

            'Change Case Of Code And Description
            If gSettings.mConnectStr = "" Then
                mRow("Code") = mRow("Code")
                mRow("Description") = mRow("Description")
            Else
                ' When a connection string is set, code and description are reformatted with their
                ' own configured case styles before the write, so later lookups by Load see the
                ' formatted text.
                mRow("Code") = MyUtils.General.FormatStringCase(CStr(mRow("Code")), gSettings.General.DDCodeCaseFormat, 2)
                mRow("Description") = MyUtils.General.FormatStringCase(CStr(mRow("Description")), gSettings.General.DDDescriptionCaseFormat, 2)
            End If

            'Save DropDownCode Change (We Do This Here, AFTER We've Read The OLD Value
            MyBase.Save()

            'Update Any Records Linked To Old Code
            If sOldCode <> "" Then
                Try
                    ' The connection is opened only if it was closed, and the Finally closes it
                    ' only in that case, so a connection the caller had open stays open.
                    If mDBCon.State = ConnectionState.Closed Then mDBCon.Open() : bPreviouslyClosed = True
                    ' Continuing the example, this runs Update [Address] Set [State] = 'OH' Where
                    ' [State] = 'Ohio', with quotes encoded in both values. Code is read after the
                    ' base save and formatting, so the stored form is what gets written.
                    sQ = "Update [" & sTable & "] " & _
                         "Set [" & sDDType & "]  = '" & MyUtils.General.EncodeQuote(Code) & "' " & _
                         "Where [" & sDDType & "]  = '" & MyUtils.General.EncodeQuote(sOldCode) & "' "
                    cmd = New OdbcCommand(sQ, mDBCon, mDBTrans)
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    ' This failure is shown to the user and not rethrown, so the code row stays
                    ' saved even if linked Address rows keep the old value.
                    MsgBox("Error Converting Existing Records To New Code. Error Message Will Follow And Please Give This Information To Support", MsgBoxStyle.Critical, gMsgTitle)
                    DisplayError(ex, True)
                Finally
                    If bPreviouslyClosed Then mDBCon.Close()
                End Try
            End If
        Catch ex As Exception
            Throw
        Finally
            MyUtils.DotNetUtils.DisposeObject(cmd)
        End Try
    End Sub

    Friend Overloads Sub Load(ByVal DropDownType As DropDownType, _
                              ByVal DDCode As String, _
                              Optional ByVal OwnerUID As String = Nothing)
        ' Matches type and code exactly. Passing an owner narrows the match, and the index made in
        ' CreateTable covers these three columns.
        Dim sQ As String = "Select * From " & mTableName & _
                           " Where DropDownType = '" & DropDownType.ToString() & "'" & _
                           " And Code = '" & MyUtils.General.EncodeQuote(DDCode) & "'"
        Try
            If Not OwnerUID Is Nothing Then
                sQ &= " And OwnerUID = '" & MyUtils.General.EncodeQuote(OwnerUID) & "' "
            End If
            Load(sQ, False)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Friend Overloads Sub LoadAll(ByVal DropDownType As DropDownType, _
                                 ByVal SortByField As DropDownSortDisplayField, _
                                 Optional ByVal ActiveOnly As Boolean = True, _
                                 Optional ByVal OwnerUID As String = Nothing)
        Dim sQ As String = "Select * From " & mTableName

        Try
            ' An owner UID replaces the type filter entirely, so every type under that owner is
            ' returned.
            If OwnerUID Is Nothing Then
                'Standard Usage
                If DropDownType = DropDownType.None Then
                    ' Access Like uses * as its wildcard where other engines use %. Those engines
                    ' also read _ as any one character, so there it is bracketed to mean itself.
                    If MyUtils.GlobalVars.mIsMSAccessDB Then
                        sQ &= " Where DropDownType Not Like '_*' "
                    Else
                        sQ &= " Where DropDownType Not Like '[_]%' "
                    End If
                Else
                    sQ &= " Where DropDownType = '" & DropDownType.ToString() & "' "
                End If
            Else
                'Special Cases Like Mfg To Model, Usually Specify All, Not A Particular Type
                sQ &= " Where OwnerUID = '" & MyUtils.General.EncodeQuote(OwnerUID) & "'"
            End If

            ' Every branch above adds a Where clause, so this And always extends it. Example:
            ' State sorted by Code gives Select * From <prefix>DropDownCode Where DropDownType =
            ' 'State'  And Active = 1 Order By Code.
            If ActiveOnly Then sQ &= " And Active = 1"
            Select Case SortByField
                Case DropDownSortDisplayField.Code
                    sQ &= " Order By Code"
                Case DropDownSortDisplayField.Description
                    sQ &= " Order By Description"
                Case DropDownSortDisplayField.ExtendedDescription
                    ' Sorts by the same text that CombDescription builds.
                    sQ &= " Order By Description + '  (' + Code + ')'"
                Case DropDownSortDisplayField.NumericCode
                    ' Expects every code of the type to be numeric. Access has no CAST; Val reads
                    ' the number there.
                    If MyUtils.GlobalVars.mIsMSAccessDB Then
                        sQ &= " Order By Val(Code)"
                    Else
                        sQ &= " Order By CAST(Code AS Decimal)"
                    End If
                Case Else
                    ' Reached only for a value outside the enum, such as an integer cast to it.
                    Throw New ApplicationException("Invalid SortDisplayField - '" & SortByField.ToString() & "'")
            End Select
            Load(sQ, False)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Very Common Load And Combobox Of DropDowns
    ''' </summary>
    ''' <param name="CombCtrl"></param>
    ''' <param name="DDType"></param>
    ''' <param name="KeyField"></param>
    ''' <param name="SortDisplayField"></param>
    ''' <param name="SelectedValue"></param>
    ''' <param name="OwnerUID"></param>
    ''' <param name="UseCombValueMember">Some Unique Case That Sometimes Uses CombValueMember As Potential Unique SearchKey</param>
    ''' <remarks></remarks>
    Friend Overloads Sub LoadComb(ByVal CombCtrl As ComboBox, _
                                  ByVal DDType As DropDownType, _
                                  ByVal KeyField As DropDownKeyField, _
                                  ByVal SortDisplayField As DropDownSortDisplayField, _
                                  Optional ByVal SelectedValue As String = "", _
                                  Optional ByVal OwnerUID As String = Nothing, _
                                  Optional ByVal UseCombValueMember As Boolean = False)
        Dim DisplayColumn As String = ""
        Dim ValueColumn As String = ""

        Try
            ' Only active rows are loaded before they are bound to the control.
            LoadAll(DDType, SortDisplayField, True, OwnerUID)

            ' No column holds the combined text, so ExtendedDescription binds to the
            ' CombDescription property, and NumericCode shows the Code column. The other enum names
            ' are used directly as field names and must match the table columns.
            If SortDisplayField = DropDownSortDisplayField.ExtendedDescription Then
                DisplayColumn = "CombDescription"
            ElseIf SortDisplayField = DropDownSortDisplayField.NumericCode Then
                DisplayColumn = "Code"
            Else
                DisplayColumn = SortDisplayField.ToString()
            End If

            If UseCombValueMember Then
                ' Each item's value then becomes its description, as CombValueMember returns it.
                ValueColumn = "CombValueMember"
            Else
                ValueColumn = KeyField.ToString()
            End If

            LoadComb(CombCtrl, DisplayColumn, ValueColumn, SelectedValue, False)
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub
    Friend Overloads Sub LoadCombDataGrid(ByVal CombCtrl As DataGridViewComboBoxColumn, _
                                          ByVal DDType As DropDownType, _
                                          ByVal UseUIDAsKey As Boolean, _
                                          ByVal SelectedValue As String, _
                                          Optional ByVal UseExtDesc As Boolean = False, _
                                          Optional ByVal NumericCodeSort As Boolean = False)
        Try
            ' The grid column always shows Description and sorts by Code unless numeric order is
            ' asked for. UseUIDAsKey picks UniqueID or Code as the key, and the rows are always
            ' active ones with no owner filter.
            LoadAll(DDType, If(NumericCodeSort, DropDownSortDisplayField.NumericCode, DropDownSortDisplayField.Code), True, Nothing)

            If UseUIDAsKey Then
                LoadComb(CombCtrl, "Description", "UniqueID", SelectedValue, UseExtDesc, False)
            Else
                LoadComb(CombCtrl, "Description", "Code", SelectedValue, UseExtDesc, False)
            End If
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

    Public Overloads Sub LoadAllUserDefined()
        ' No type or Active filter applies. Under SQL comparison rules, rows with a null
        ' EnteredUserID fail the <> test and are left out.
        Dim sQ As String = "Select * From " & mTableName
        Try
            ' Rows from the quick add in combDropDownCodeKeyDown carry an empty user ID, so they
            ' count as user-defined here.
            sQ &= " Where EnteredUserID <> '_System'"
            Load(sQ, False)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub Delete()

    End Sub

    Public Sub DeleteAll()

    End Sub
#End Region

#Region " MISC "
    ''' <summary>
    ''' A table that already exists is left untouched. Otherwise the table is created with UniqueID
    ''' alone, each other column is added through the helper, and then the primary key and an index
    ''' on type, code and owner are added.
    ''' </summary>
    Public Shared Sub CreateTable(ByVal DBCon As OdbcConnection, _
                                  ByVal TablePrefix As String, _
                                  ByVal DBTrans As OdbcTransaction)
        Dim tblName As String = TablePrefix & "DropDownCode"
        Dim cmd As OdbcCommand = New OdbcCommand("", DBCon, DBTrans)
        Dim sQuery As String = ""
        Try
            If Not MyUtils.MyODBC.Tables.DoesExist(DBCon, DBTrans, tblName, False) Then
                sQuery = "Create Table [" & tblName & "] " & _
                         "([UniqueID] VarChar (50) Not Null)"
                cmd.CommandText = sQuery
                cmd.ExecuteNonQuery()

                MyUtils.MyODBC.Columns.Add(DBCon, DBTrans, tblName, "DropDownType", OdbcType.VarChar, False, 50, Nothing)
                MyUtils.MyODBC.Columns.Add(DBCon, DBTrans, tblName, "Code", OdbcType.VarChar, False, 50, Nothing)
                ' The 50-character width matches the limit checked in combDropDownCodeKeyDown.
                MyUtils.MyODBC.Columns.Add(DBCon, DBTrans, tblName, "Description", OdbcType.VarChar, False, 50, Nothing)
                ' Active is a small integer, which LoadAll compares with 1.
                MyUtils.MyODBC.Columns.Add(DBCon, DBTrans, tblName, "Active", OdbcType.SmallInt, False, -1, Nothing)
                MyUtils.MyODBC.Columns.Add(DBCon, DBTrans, tblName, "OwnerUID", OdbcType.VarChar, False, 50, Nothing)
                MyUtils.MyODBC.Columns.Add(DBCon, DBTrans, tblName, "EnteredDate", OdbcType.DateTime, False, -1, Nothing)
                MyUtils.MyODBC.Columns.Add(DBCon, DBTrans, tblName, "EnteredUserID", OdbcType.VarChar, False, 25, Nothing)
                MyUtils.MyODBC.Columns.Add(DBCon, DBTrans, tblName, "ModifiedDate", OdbcType.DateTime, False, -1, Nothing)
                MyUtils.MyODBC.Columns.Add(DBCon, DBTrans, tblName, "ModifiedUserID", OdbcType.VarChar, False, 25, Nothing)

                sQuery = "ALTER TABLE " & tblName & " ADD CONSTRAINT PK_" & tblName & " " & _
                         "PRIMARY KEY (UniqueID)"
                cmd.CommandText = sQuery
                cmd.ExecuteNonQuery()

                sQuery = "Create Index IDX01_" & tblName & " " & _
                         "On [" & tblName & "] ([DropDownType], [Code], [OwnerUID])"
                cmd.CommandText = sQuery
                cmd.ExecuteNonQuery()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Insert or F2 asks for a new code when the user has quick-add rights and AllowIns is set.
    ''' Delete or Backspace clears the selection when AllowDel is set, and other keys do nothing.
    ''' </summary>
    Friend Shared Sub combDropDownCodeKeyDown(ByVal ComboCtrl As ComboBox, _
                                              ByVal e As KeyEventArgs, _
                                              ByVal DDType As DropDownType, _
                                              Optional ByVal KeyField As DropDownKeyField = DropDownKeyField.UniqueID, _
                                              Optional ByVal SortDisplayField As DropDownSortDisplayField = DropDownSortDisplayField.Description, _
                                              Optional ByVal AllowDel As Boolean = True, _
                                              Optional ByVal OwnerUID As String = Nothing, _
                                              Optional ByVal AllowIns As Boolean = True)
        Dim sNew As String = ""
        Dim sShow As String = ""
        ' A new instance for each key press does the owner lookup, the insert and the rebind.
        Dim cls As New classDropDownCodes(gDBConnection, gTablePrefix)
        Try
            Select Case e.KeyValue
                Case Keys.Insert, Keys.F2
                    Try
                        If gUser.Security.AllowDDQuickAdd Then
                            If AllowIns Then
                                ' The prompt label comes from the type name, split by case, with
                                ' underscores removed.
                                sShow = MyUtils.General.ParseByCase(DDType.ToString(), False).Replace("_", "")
                                If Not OwnerUID Is Nothing Then
                                    ' The owner is named by its code when it loads, and otherwise
                                    ' by the raw owner UID split by case.
                                    cls.LoadByUID(OwnerUID, False)
                                    If cls.mValidRecord Then
                                        sShow &= " For '" & cls.Code & "'"
                                    Else
                                        sShow &= " For '" & MyUtils.General.ParseByCase(OwnerUID, False) & "'"
                                    End If
                                End If
                                sNew = InputBox("Enter New " & sShow, gMsgTitle, "", -1, -1)
                                If sNew.Trim <> "" Then
                                    ' The trimmed text is what gets checked and stored as the
                                    ' code, while the description receives the untrimmed input.
                                    If sNew.Trim.Length > 50 Then
                                        MsgBox("Please Limit To 50 Characters", MsgBoxStyle.Information, gMsgTitle)
                                    Else
                                        cls.Add(DDType, sNew.Trim, sNew, OwnerUID, "")
                                        ' This message text is matched by the catch below.
                                        ' Changing one means changing the other.
                                        If Not cls.mValidRecord Then Throw New ApplicationException("duplicate values")
                                        ' The list is reloaded with the same owner filter, and the
                                        ' typed text is passed as the value to select.
                                        cls.LoadComb(ComboCtrl, DDType, KeyField, SortDisplayField, sNew, OwnerUID, False)
                                    End If
                                End If
                            End If
                        Else
                            MsgBox("You Do Not Have Permission To Add Codes", MsgBoxStyle.Information, gMsgTitle)
                        End If
                    Catch ex As Exception
                        If ex.ToString.IndexOf("duplicate values") > 0 Then
                            MsgBox("Duplicate Values Not Allowed For '" & sShow & "'", MsgBoxStyle.Information, gMsgTitle)
                        Else
                            ' Any other failure, including one raised by Add or Save, goes to
                            ' DisplayError.
                            DisplayError(ex, True)
                        End If
                    End Try
                Case Keys.Delete, Keys.Back
                    If AllowDel Then
                        ' An index of -1 leaves the combo box with no item selected.
                        ComboCtrl.SelectedIndex = -1
                    End If
            End Select
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            cls = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Spaces are removed and case is ignored, so text such as 'zip code' would match a member
    ''' named ZipCode. Text that names no member makes Enum.Parse throw, and that exception is
    ''' passed on.
    ''' </summary>
    Friend Shared Function DropDownTypeStringToEnum(ByVal DropDownText As String) As DropDownType
        Dim dt As DropDownType = DropDownType.None

        Try
            dt = [Enum].Parse(GetType(DropDownType), DropDownText.Replace(" ", ""), True)
        Catch ex As Exception
            Throw
        End Try

        Return dt
    End Function

#End Region
End Class
