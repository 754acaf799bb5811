Imports SeltaNia.MyUtils.General
Imports SeltaNia.MyUtils.MyODBC
Imports System.Data.Odbc

''' <summary>
''' Data access for the GeneralContact table. String properties return "" when no valid record is
''' loaded or the column is DBNull.
''' </summary>
Public Class classGeneralContact
    Inherits classGenericDataAccess
    '----------------------------------------------------------------------------------------
    '   Table name for this class
    '----------------------------------------------------------------------------------------
    Private Const mTableName As String = "GeneralContact"

#Region "Constructors"
    '----------------------------------------------------------------------------------------
    '   Constructor
    '       Simple constructor
    '----------------------------------------------------------------------------------------
    Public Sub New(ByVal DBCon As OdbcConnection, Optional ByVal DBTrans As OdbcTransaction = Nothing)
        ' Passes the fixed table name to the base class, so every instance is bound to
        ' GeneralContact. No query runs here; rows arrive only through a later Load or LoadByUID
        ' call.
        MyBase.New(mTableName, DBCon, DBTrans)
    End Sub

    '----------------------------------------------------------------------------------------
    '   Constructor
    '       Return's a record matching GUID
    '----------------------------------------------------------------------------------------
    Public Sub New(ByVal DBCon As OdbcConnection, ByVal GUID As String, _
    Optional ByVal DBTrans As OdbcTransaction = Nothing)
        ' Does the same base setup as the simple constructor, then loads one row by GUID through
        ' the base class's LoadByUID.
        MyBase.New(mTableName, DBCon, DBTrans)
        Try
            ' A failed load is passed to DisplayError instead of being thrown, so construction
            ' always completes.
            LoadByUID(GUID)
        Catch Ex As Exception
            ' DisplayError receives the exception with True as its second argument. The
            ' constructor then returns normally, so a caller cannot tell from construction alone
            ' whether a row was loaded.
            DisplayError(Ex, True)
        End Try
    End Sub
#End Region

#Region "Methods"

    '----------------------------------------------------------------------------------------
    '   Load
    '       Returns the matching records for GCID and Category
    '----------------------------------------------------------------------------------------
    ''' <param name="Category">(Office,Cust,Vendor,Professionals)</param>
    Public Sub Load(ByVal GCID As String, ByVal Category As String)
        ' Select * is relied on here: every property below reads mRow by a column name, so the
        ' query must return ID, GeneralContactID, Company, the name, address and phone columns,
        ' Category, GeneralContactType, Email, Pager and the two Ext columns.
        Dim SQLstr As String = "Select * From GeneralContact "

        Try
            ' This condition is always present, so each optional filter after it can start with
            ' "And". Rows with a null GeneralContactID are never loaded.
            SQLstr &= "Where GeneralContactID Is Not Null "
            ' A blank GCID or Category drops that filter. With both blank, every contact is
            ' loaded; with only Category set, all contacts in that category are loaded.
            If String.IsNullOrWhiteSpace(GCID) = False Then SQLstr &= "And GeneralContactID =  '" & EncodeQuote(GCID) & "' "
            ' Each value goes through EncodeQuote before it is placed between single quotes.
            ' Example: GCID "GC7" and Category "Vendor" build Select * From GeneralContact Where
            ' GeneralContactID Is Not Null And GeneralContactID =  'GC7' And Category =  'Vendor'
            ' Order By Category, GeneralContactID.
            If String.IsNullOrWhiteSpace(Category) = False Then SQLstr &= "And Category =  '" & EncodeQuote(Category) & "' "
            ' Rows come back grouped by Category, then by GeneralContactID within each category.
            SQLstr &= "Order By Category, GeneralContactID "

            ' MyBase is needed here. This class's Load(String, String) is declared without
            ' Overloads, so in Visual Basic it shadows the base Load by name. An unqualified
            ' Load(SQLstr, False) would not reach the base overload that runs the finished
            ' statement.
            MyBase.Load(SQLstr, False)
        Catch ex As Exception
            ' Rethrows with the original stack trace, so query and load failures reach the caller.
            ' The GUID constructor, by contrast, reports its failures through DisplayError.
            Throw
        End Try
    End Sub

#End Region

#Region "Public Poperties"
    ''' <summary>
    ''' Reads the numeric ID column and returns it as text. With no valid record or a null ID it
    ''' returns "-1".
    ''' </summary>
    Public Property UniqueID() As String
        Get
            If mValidRecord = True AndAlso mRow("ID") IsNot System.DBNull.Value Then
                ' Convert.ToInt64 makes a whole number, and the implicit conversion to the String
                ' return type turns it into text. A stored 42 gives "42"; a fractional value is
                ' rounded first, so 42.5 gives 42.
                Return Convert.ToInt64(mRow("ID"))
            Else
                ' This is the only getter in the class whose fallback is not an empty string. Here
                ' the Integer -1 is converted to text.
                Return -1
            End If
        End Get
        Set(ByVal value As String)
            ' The setter does not test mValidRecord. It hands the text to SetDBField as given, and
            ' nothing here checks that it is numeric.
            SetDBField(mRow, "ID", value)
        End Set
    End Property
    ''' <summary>
    ''' GeneralContactID is the column Load filters on when GCID is given, and the second sort key
    ''' within each category.
    ''' </summary>
    Public Property GeneralContactID() As String
        Get
            ' Every getter in this class has this shape. AndAlso short-circuits, so mRow is
            ' indexed only after mValidRecord is True, and both a missing record and a null column
            ' give an empty string.
            If mValidRecord = True AndAlso mRow("GeneralContactID") IsNot System.DBNull.Value Then
                ' The Object taken from mRow becomes the String return value through Visual
                ' Basic's implicit conversion, so a non-text column value comes back in its text
                ' form.
                Return mRow("GeneralContactID")
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "GeneralContactID", value)
        End Set
    End Property

    Public Property Company() As String
        Get
            If mValidRecord = True AndAlso mRow("Company") IsNot System.DBNull.Value Then
                Return mRow("Company")
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "Company", value)
        End Set
    End Property

    Public Property FirstName() As String
        Get
            If mValidRecord = True AndAlso mRow("FirstName") IsNot System.DBNull.Value Then
                Return mRow("FirstName")
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            ' Like every setter here, it writes into mRow through SetDBField without first
            ' checking mValidRecord.
            SetDBField(mRow, "FirstName", value)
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

    Public Property Address() As String
        Get
            If mValidRecord = True AndAlso mRow("Address") IsNot System.DBNull.Value Then
                Return mRow("Address")
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "Address", value)
        End Set
    End Property

    Public Property Address2() As String
        Get
            If mValidRecord = True AndAlso mRow("Address2") IsNot System.DBNull.Value Then
                Return mRow("Address2")
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "Address2", value)
        End Set
    End Property

    Public Property City() As String
        Get
            If mValidRecord = True AndAlso mRow("City") IsNot System.DBNull.Value Then
                Return mRow("City")
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "City", value)
        End Set
    End Property

    Public Property State() As String
        Get
            If mValidRecord = True AndAlso mRow("State") IsNot System.DBNull.Value Then
                Return mRow("State")
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "State", value)
        End Set
    End Property

    Public Property ZipCode() As String
        Get
            If mValidRecord = True AndAlso mRow("ZipCode") IsNot System.DBNull.Value Then
                Return mRow("ZipCode")
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "ZipCode", value)
        End Set
    End Property

    ''' <summary>
    ''' Category is Load's second optional filter and its first sort key. The Load parameter lists
    ''' Office, Cust, Vendor and Professionals as values, but nothing in this class limits what the
    ''' setter stores.
    ''' </summary>
    Public Property Category() As String
        Get
            If mValidRecord = True AndAlso mRow("Category") IsNot System.DBNull.Value Then
                Return mRow("Category")
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "Category", value)
        End Set
    End Property

    '(Auto, Asset, Cash, Casualty, Comm, Card, Creditor, Life, Techs)

    Public Property GeneralContactType() As String
        Get
            If mValidRecord = True AndAlso mRow("GeneralContactType") IsNot System.DBNull.Value Then
                Return mRow("GeneralContactType")
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            ' The type names listed above the property are not enforced. Any string is passed to
            ' SetDBField.
            SetDBField(mRow, "GeneralContactType", value)
        End Set

    End Property

    Public Property Email() As String
        Get
            If mValidRecord = True AndAlso mRow("Email") IsNot System.DBNull.Value Then
                Return mRow("Email")
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "Email", value)
        End Set
    End Property

    Public Property Phone() As String
        Get
            If mValidRecord = True AndAlso mRow("Phone") IsNot System.DBNull.Value Then
                Return mRow("Phone")
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "Phone", value)
        End Set
    End Property

    Public Property Fax() As String
        Get
            If mValidRecord = True AndAlso mRow("Fax") IsNot System.DBNull.Value Then
                Return mRow("Fax")
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "Fax", value)
        End Set
    End Property

    Public Property Cell() As String
        Get
            If mValidRecord = True AndAlso mRow("Cell") IsNot System.DBNull.Value Then
                Return mRow("Cell")
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "Cell", value)
        End Set
    End Property

    Public Property Other() As String
        Get
            ' Other reads and writes the column named "Pager". A column rename has to change both
            ' the getter and the setter.
            If mValidRecord = True AndAlso mRow("Pager") IsNot System.DBNull.Value Then
                Return mRow("Pager")
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "Pager", value)
        End Set
    End Property

    Public Property PhoneExt() As String
        Get
            If mValidRecord = True AndAlso mRow("PhoneExt") IsNot System.DBNull.Value Then
                Return mRow("PhoneExt")
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "PhoneExt", value)
        End Set
    End Property

    ''' <summary>
    ''' OtherExt keeps its own column name, unlike Other, which reads and writes the Pager column.
    ''' </summary>
    Public Property OtherExt() As String
        Get
            If mValidRecord = True AndAlso mRow("OtherExt") IsNot System.DBNull.Value Then
                Return mRow("OtherExt")
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "OtherExt", value)
        End Set
    End Property

#End Region
End Class
