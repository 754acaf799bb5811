' Reads rows of the People table through the inherited data-access base and exposes their ID and
' name columns as properties. Rows are loaded by building a SQL string and passing it to the base
' Load, either by ID or by first, last and optional middle name among active rows. ToList walks
' the loaded rows with GetNext and reloads each one into its own instance on the same connection
' and transaction. Lookup shows a modal picker over active people, with columns built by
' LookupConfigure, and returns the chosen ID as text, "new", or an empty string.
Imports SeltaNia.MyUtils
Imports SeltaNia.MyUtils.General
Imports SeltaNia.MyUtils.MyODBC
Imports System.Data.Odbc

Public Class classPeople
    Inherits classGenericDataAccess
    '----------------------------------------------------------------------------------------
    '   Table name for this class
    '----------------------------------------------------------------------------------------
    Private Const mTableName As String = "People"

#Region "Constructors"
    '----------------------------------------------------------------------------------------
    '   Constructor
    '       Simple constructor
    '----------------------------------------------------------------------------------------
    Public Sub New(ByVal DBCon As OdbcConnection, Optional ByVal DBTrans As OdbcTransaction = Nothing)
        ' The table name constant goes to the base together with the connection and the optional
        ' transaction, which may be Nothing.
        MyBase.New(mTableName, DBCon, DBTrans)
    End Sub

    '----------------------------------------------------------------------------------------
    '   Constructor
    '       Return's a record matching People_ID
    '----------------------------------------------------------------------------------------
    Public Sub New(ByVal DBCon As System.Data.Odbc.OdbcConnection, ByVal People_ID As Long, _
    Optional ByVal DBTrans As OdbcTransaction = Nothing)
        MyBase.New(mTableName, DBCon, DBTrans)
        Try
            ' Any error from the load is handed to DisplayError instead of being rethrown from
            ' this constructor.
            LoadByID(People_ID)
        Catch Ex As Exception
            DisplayError(Ex, True)
        End Try
    End Sub
#End Region

#Region "Methods"
    '----------------------------------------------------------------------------------------
    '   LoadByID
    '       Returns the matching record for People_ID
    '----------------------------------------------------------------------------------------
    Public Sub LoadByID(ByVal People_ID As Long)
        Dim SQLstr As String = "Select * From People"

        Try
            ' People_ID 42 gives "Select * From People Where ID = 42 ", which is then passed to
            ' the base Load.
            SQLstr &= " Where ID = " & People_ID & " "
            MyBase.Load(SQLstr, False)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub LoadByName(ByVal First As String, ByVal Middle As String, ByVal Last As String)
        ' Only rows with Active = 1 can match a name search.
        Dim SQLstr As String = "Select * From People Where Active = 1 "

        Try
            SQLstr &= "And FirstName = '" & EncodeQuote(First) & "' "
            SQLstr &= "And LastName = '" & EncodeQuote(Last) & "' "
            ' An empty middle name adds no MiddleName clause, so "Ann", "", "Smith" matches Ann
            ' Smith whatever her middle name is.
            If Middle <> "" Then SQLstr &= "And MiddleName = '" & EncodeQuote(Middle) & "' "
            MyBase.Load(SQLstr, False)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Function ToList() As Collection
        Dim objList As New Collection
        Dim objPerson As classPeople = Nothing

        'Load them all
        Try
            ' GetNext moves this instance through its loaded rows, so Me.ID below is the ID of the
            ' current row.
            Do While GetNext() = True
                ' Each person is a fresh instance on this object's connection and transaction,
                ' reloaded on its own by ID so it holds just that one row.
                objPerson = New classPeople(mDBCon, mDBTrans)
                objPerson.LoadByID(Me.ID)
                ' The collection is keyed by the person's ID. A repeated key makes Add throw, and
                ' the Catch rethrows it to the caller.
                objList.Add(objPerson, CStr(objPerson.ID))
            Loop
        Catch ex As Exception
            Throw
        End Try

        ' If GetNext is False on the first call, the collection is returned empty.
        Return objList
    End Function

    Friend Function Lookup(ByVal AllowNew As Boolean, Optional ByVal DefaultField As String = "Name", Optional ByVal LoadAll As Boolean = True) As String
        Dim Columns() As System.Windows.Forms.ColumnHeader
        Dim strKey As String
        Dim frmLook As forLookup = Nothing
        Dim SQLFrom As String = ""
        ReDim Columns(0)
        ' Hides inactive people and any row whose ID is zero or negative.
        Dim SQLWhere As String = " And People.Active = 1 And People.ID > 0 "

        Try
            If GlobalVars.mIsMSAccessDB Then
                SQLFrom = " From People "
            Else
                SQLFrom = " From People "
            End If
            ' Columns is replaced by LookupConfigure, so the single-element array made above is
            ' discarded.
            LookupConfigure(Columns)
            frmLook = New forLookup(gConnectionString, SQLFrom, SQLWhere, Columns, "", LoadAll, "")
            frmLook.Text = "Lookup Client"
            frmLook.butNew.Visible = AllowNew
            frmLook.combSelectField.Text = DefaultField
            ' OK with a selection returns that row's text, Yes (the New button) returns "new", and
            ' any other result or OK with nothing selected returns "".
            Select Case frmLook.ShowDialog()
                Case Windows.Forms.DialogResult.OK
                    If frmLook.lvMain.SelectedItems.Count > 0 Then
                        ' The first column built by LookupConfigure is People.ID, so this is the
                        ' selected person's ID as a string.
                        strKey = frmLook.lvMain.SelectedItems.Item(0).Text
                    Else
                        strKey = ""
                    End If
                Case Windows.Forms.DialogResult.Yes
                    strKey = "new"
                Case Else
                    strKey = ""
            End Select
        Catch Ex As Exception
            Throw
        Finally
            ' The dialog is disposed whether it closed normally or an exception was rethrown.
            If frmLook IsNot Nothing Then frmLook.Dispose()
        End Try
        Return strKey

    End Function

    Private Sub LookupConfigure(ByRef Columns() As System.Windows.Forms.ColumnHeader)
        Dim iCol As Integer = 0

        Try
            ' ReDim creates a new array, so the parameter must be ByRef for the caller to see it.
            ReDim Columns(iCol)

            Columns(iCol) = New System.Windows.Forms.ColumnHeader()
            With Columns(iCol)
                .TextAlign = System.Windows.Forms.HorizontalAlignment.Right
                .Text = "ID"
                ' Each header's Tag holds the SQL column expression for the picker, and Text holds
                ' the caption the user sees.
                .Tag = "People.ID"
                .Width = 60
            End With
            iCol += 1

            ReDim Preserve Columns(iCol)
            Columns(iCol) = New System.Windows.Forms.ColumnHeader()
            With Columns(iCol)
                .TextAlign = System.Windows.Forms.HorizontalAlignment.Left
                .Text = "Name"
                ' Builds one display column from two fields, for example LastName "Smith" and
                ' FirstName "Ann" give "Smith, Ann".
                .Tag = "People.LastName + ', ' + People.FirstName As Name"
                .Width = 150
            End With
            iCol += 1
            ' Each step grows the array by one with Preserve, so the headers made earlier are
            ' kept.
            ReDim Preserve Columns(iCol)
            Columns(iCol) = New System.Windows.Forms.ColumnHeader()
            With Columns(iCol)
                .TextAlign = System.Windows.Forms.HorizontalAlignment.Left
                .Text = "Address"
                .Tag = "People.Address"
                .Width = 200
            End With

            iCol += 1
            ReDim Preserve Columns(iCol)
            Columns(iCol) = New System.Windows.Forms.ColumnHeader()
            With Columns(iCol)
                .TextAlign = System.Windows.Forms.HorizontalAlignment.Left
                .Text = "City"
                .Tag = "People.City"
                .Width = 200
            End With
            iCol += 1
            ReDim Preserve Columns(iCol)
            Columns(iCol) = New System.Windows.Forms.ColumnHeader()
            With Columns(iCol)
                .TextAlign = System.Windows.Forms.HorizontalAlignment.Left
                .Text = "State"
                .Tag = "People.State"
                .Width = 80
            End With
            ' This last step brings the array to six headers, indexes 0 to 5.
            iCol += 1
            ReDim Preserve Columns(iCol)
            Columns(iCol) = New System.Windows.Forms.ColumnHeader()
            With Columns(iCol)
                .TextAlign = System.Windows.Forms.HorizontalAlignment.Left
                .Text = "Zip"
                .Tag = "People.ZipCode"
                .Width = 100
            End With
        Catch Ex As Exception
            Throw
        End Try
    End Sub


#End Region

#Region "Public Properties"

    Public Property ID() As Long
        Get
            ' With no valid record loaded, or a NULL ID, the getter returns -1 instead of failing.
            If mValidRecord = True AndAlso mRow("ID") IsNot System.DBNull.Value Then
                Return Convert.ToInt64(mRow("ID"))
            Else
                Return -1
            End If
        End Get
        Set(ByVal value As Long)
            ' The setter writes into mRow without checking mValidRecord.
            SetDBField(mRow, "ID", value)
        End Set
    End Property


    Public Property FirstName() As String
        Get
            ' A missing record or a NULL column reads as an empty string, and MiddleName and
            ' LastName follow the same rule.
            If mValidRecord = True AndAlso mRow("FirstName") IsNot System.DBNull.Value Then
                Return mRow("FirstName")
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "FirstName", value)
        End Set
    End Property

    Public Property MiddleName() As String
        Get
            If mValidRecord = True AndAlso mRow("MiddleName") IsNot System.DBNull.Value Then
                Return mRow("MiddleName")
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "MiddleName", value)
        End Set
    End Property

    Public Property LastName() As String
        Get
            If mValidRecord = True AndAlso mRow("LastName") IsNot System.DBNull.Value Then
                Return mRow("LastName")
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "LastName", value)
        End Set
    End Property

#End Region
End Class
