' Wraps one row of the CareProvider table on top of classGenericDataAccess, and both constructors
' pass it the table name, the ODBC connection and the optional transaction. LoadByID builds a
' Select on CareProviderID and hands it to the inherited Load. The name properties then read that
' row and write back through MyODBC.SetDBField. Lookup does not touch the loaded row: it gets
' column definitions from LookupConfigure, shows a forLookup dialog over active providers, and
' returns the picked row's text, "new" or an empty string.
Imports System.Data.Odbc
Imports SeltaNia.MyUtils

Public Class classCareProvider
    Inherits classGenericDataAccess

    Private Const mTableName As String = "CareProvider"

    Public Sub New(ByVal DBCon As OdbcConnection, Optional ByVal DBTrans As OdbcTransaction = Nothing)
        MyBase.New(mTableName, DBCon, DBTrans)
    End Sub

    ''' <summary>
    ''' Loads the row at once, so the new object's properties reflect that provider.
    ''' </summary>
    Public Sub New(ByVal DBCon As OdbcConnection, ByVal Provider_ID As String, Optional ByVal DBTrans As OdbcTransaction = Nothing)
        MyBase.New(mTableName, DBCon, DBTrans)
        Try
            LoadByID(Provider_ID)
        Catch ex As Exception
            ' A load failure goes to DisplayError instead of being rethrown by this constructor,
            ' so the caller still gets an instance even when the Select fails.
            DisplayError(ex, True)
        End Try
    End Sub

    Public Sub LoadByID(ByVal Provider_ID As String)
        Dim SQL As String = "Select * From CareProvider"
        Try
            ' Single quotes are doubled so the ID stays inside the SQL literal, e.g. O'Brien
            ' becomes 'O''Brien'.
            SQL &= " Where CareProviderID = '" & Replace(Provider_ID, "'", "''") & "' "
            Load(SQL, False)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Returns the selected row's item text on OK, "new" when the dialog ends with Yes, and "" on
    ''' cancel or on OK with nothing selected. Any exception is rethrown after the dialog is
    ''' disposed.
    ''' </summary>
    Friend Overloads Function Lookup(ByVal AllowNew As Boolean, Optional ByVal DefaultField As String = "LastName", Optional ByVal LoadAll As Boolean = True) As String
        Dim ReturnStr As String = ""
        Dim aLookupScreen As forLookup = Nothing
        Dim Columns(0) As ColumnHeader
        Dim dRtn As DialogResult
        Dim SQLFrom As String
        ' The filter limits the list to providers whose Active flag is 1.
        Dim SQLWhere As String = " And CareProvider.Active = 1 "

        Try
            If GlobalVars.mIsMSAccessDB Then
                SQLFrom = " From CareProvider "
            Else
                SQLFrom = " From CareProvider "
            End If

            ' Columns is passed ByRef and replaced inside LookupConfigure, so its one-slot
            ' declaration only gives the call a variable to fill.
            LookupConfigure(Columns)
            aLookupScreen = New forLookup(gConnectionString, SQLFrom, SQLWhere, Columns, "", LoadAll, "")
            aLookupScreen.Text = "Lookup Provider"
            aLookupScreen.butNew.Visible = AllowNew
            aLookupScreen.combSelectField.Text = DefaultField
            dRtn = aLookupScreen.ShowDialog()
            ' The Count check keeps an OK with no selected row from indexing an empty collection.
            If dRtn = Windows.Forms.DialogResult.OK AndAlso aLookupScreen.lvMain.SelectedItems.Count > 0 Then
                ReturnStr = aLookupScreen.lvMain.SelectedItems(0).Text
            ElseIf dRtn = Windows.Forms.DialogResult.Yes Then
                ReturnStr = "new"
            Else
                ReturnStr = ""
            End If
        Catch
            Throw
        Finally
            ' Runs on success and on rethrown errors alike, so the modal form is always released.
            If aLookupScreen IsNot Nothing Then aLookupScreen.Dispose()
        End Try

        Return ReturnStr
    End Function

    ''' <summary>
    ''' Builds seven column headers, growing the array one slot at a time. Text is the heading,
    ''' Width is in pixels, and Tag carries the SQL select expression for that column.
    ''' </summary>
    Private Overloads Sub LookupConfigure(ByRef Columns() As ColumnHeader)
        'Library variables
        Dim intI As Integer = 0

        Try
            ' The first ReDim drops whatever array the caller passed in, so only the columns built
            ' here remain.
            ReDim Columns(intI)                                           '** Redefine the number of columns required
            Columns(intI) = New ColumnHeader()
            With Columns(intI)
                .TextAlign = HorizontalAlignment.Left
                .Text = "ID"
                .Tag = "CareProvider.CareProviderID"
                .Width = 60
            End With

            intI += 1
            ReDim Preserve Columns(intI)                                 '** Redefine the number of columns required
            Columns(intI) = New ColumnHeader()
            With Columns(intI)
                .TextAlign = HorizontalAlignment.Left
                .Text = "Name"
                ' The name column is a computed expression joined with + and aliased Name, e.g.
                ' Smith, John.
                .Tag = "CareProvider.LastName + ', ' + CareProvider.FirstName As Name"
                .Width = 150
            End With

            intI += 1
            ReDim Preserve Columns(intI)                                 '** Redefine the number of columns required
            Columns(intI) = New ColumnHeader()
            With Columns(intI)
                .TextAlign = HorizontalAlignment.Left
                .Text = "Address"
                .Tag = "CareProvider.Address"
                .Width = 200
            End With

            intI += 1
            ReDim Preserve Columns(intI)                                 '** Redefine the number of columns required
            Columns(intI) = New ColumnHeader()
            With Columns(intI)
                .TextAlign = HorizontalAlignment.Left
                .Text = "City"
                .Tag = "CareProvider.City"
                .Width = 200
            End With

            intI += 1
            ReDim Preserve Columns(intI)                                 '** Redefine the number of columns required
            Columns(intI) = New ColumnHeader()
            With Columns(intI)
                .TextAlign = HorizontalAlignment.Left
                .Text = "State"
                .Tag = "CareProvider.State"
                .Width = 80
            End With

            intI += 1
            ReDim Preserve Columns(intI)                                 '** Redefine the number of columns required
            Columns(intI) = New ColumnHeader()
            With Columns(intI)
                .TextAlign = HorizontalAlignment.Left
                .Text = "Zip"
                .Tag = "CareProvider.Zip"
                .Width = 100
            End With

            intI += 1
            ReDim Preserve Columns(intI)                                 '** Redefine the number of columns required
            Columns(intI) = New ColumnHeader()
            With Columns(intI)
                .TextAlign = HorizontalAlignment.Left
                .Text = "Attributes"
                .Tag = "CareProvider.Attributes"
                .Width = 100
            End With
        Catch
            Throw
        End Try

    End Sub

#Region "   Database Property Get/Let Routines      "
    ''' <summary>
    ''' Every getter returns "" when no valid record is loaded or the field is DBNull. This one
    ''' converts with ToString, while the name getters rely on implicit conversion of the field to
    ''' String.
    ''' </summary>
    Public Property ProviderID() As String
        Get
            If mValidRecord AndAlso mRow("CareProviderID") IsNot DBNull.Value Then
                Return mRow("CareProviderID").ToString
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            MyODBC.SetDBField(mRow, "CareProviderID", Value)
        End Set
    End Property

    Public Property FirstName() As String
        Get
            If mValidRecord AndAlso mRow("FirstName") IsNot DBNull.Value Then
                Return mRow("FirstName")
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            MyODBC.SetDBField(mRow, "FirstName", Value)
        End Set
    End Property

    Public Property MiddleName() As String
        Get
            If mValidRecord AndAlso mRow("MiddleName") IsNot DBNull.Value Then
                Return mRow("MiddleName")
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            MyODBC.SetDBField(mRow, "MiddleName", Value)
        End Set
    End Property

    Public Property LastName() As String
        Get
            If mValidRecord AndAlso mRow("LastName") IsNot DBNull.Value Then
                Return mRow("LastName")
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            MyODBC.SetDBField(mRow, "LastName", Value)
        End Set
    End Property
#End Region

End Class
