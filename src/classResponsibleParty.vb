Imports SeltaNia.MyUtils.General
Imports SeltaNia.MyUtils.MyODBC
Imports System.Data.Odbc

''' <summary>
''' Data access for the RespParty table. String properties return "" when no valid record is loaded
''' or the column is DBNull.
''' </summary>
Public Class classResponsibleParty
    Inherits classGenericDataAccess
    '----------------------------------------------------------------------------------------
    '   Table name for this class
    '----------------------------------------------------------------------------------------
    Private Const mTableName As String = "RespParty"

#Region "Constructors"
    '----------------------------------------------------------------------------------------
    '   Constructor
    '       Simple constructor
    '----------------------------------------------------------------------------------------
    Public Sub New(ByVal DBCon As OdbcConnection, Optional ByVal DBTrans As OdbcTransaction = Nothing)
        ' Binds the instance to the RespParty table through the base constructor. No query runs
        ' until LoadByID or LoadByUID is called.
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
            ' constructor returns normally whether or not the load worked.
            DisplayError(Ex, True)
        End Try
    End Sub
#End Region

#Region "Methods"

    '----------------------------------------------------------------------------------------
    '   LoadByID
    '       Returns the matching record for RPID
    '----------------------------------------------------------------------------------------
    Public Sub LoadByID(ByVal RPID As String)
        ' Select * supplies every column the properties read by name, including Office, BirthDate
        ' and the SS column behind SSN.
        Dim SQLstr As String = "Select * From RespParty "

        Try
            ' This condition is always present, so every optional filter after it can start with
            ' "And". Rows with a null RespPartyID are never loaded.
            SQLstr &= "Where RespPartyID Is Not Null "
            ' A null, empty or whitespace RPID drops this filter. Every responsible party with a
            ' non-null RespPartyID is then loaded, ordered by RespPartyID.
            If String.IsNullOrWhiteSpace(RPID) = False Then SQLstr &= "And RespPartyID =  '" & EncodeQuote(RPID) & "' "
            ' Example: RPID "RP100" builds Select * From RespParty Where RespPartyID Is Not Null
            ' And RespPartyID =  'RP100' Order By RespPartyID. The value passes through
            ' EncodeQuote before the single quotes are added.
            SQLstr &= "Order By RespPartyID "

            ' The finished statement goes to the base Load with False as its second argument. This
            ' method is named LoadByID, so it does not hide the base Load.
            MyBase.Load(SQLstr, False)
        Catch ex As Exception
            ' Rethrows with the original stack trace, so errors here reach the caller. The GUID
            ' constructor instead reports its errors through DisplayError.
            Throw
        End Try
    End Sub

#End Region

#Region "Public Poperties"
    ''' <summary>
    ''' Reads the numeric ID column and returns it as text, e.g. a stored 42 gives "42". With no
    ''' valid record or a null ID it returns "-1".
    ''' </summary>
    Public Property UniqueID() As String
        Get
            If mValidRecord = True AndAlso mRow("ID") IsNot System.DBNull.Value Then
                ' Convert.ToInt64 makes a whole number, and the implicit conversion to the String
                ' return type makes it text. A fractional value is rounded first, so 42.5 gives
                ' 42.
                Return Convert.ToInt64(mRow("ID"))
            Else
                ' This is the only getter in the class that falls back to -1 rather than an empty
                ' string.
                Return -1
            End If
        End Get
        Set(ByVal value As String)
            ' Like every setter here, it skips the mValidRecord test and hands the text to
            ' SetDBField unchanged. Nothing checks that it is numeric.
            SetDBField(mRow, "ID", value)
        End Set
    End Property
    ''' <summary>
    ''' RespPartyID is the value LoadByID filters on and its only sort key.
    ''' </summary>
    Public Property RespPartyID() As String
        Get
            ' AndAlso short-circuits, so mRow is indexed only once mValidRecord is True. A null
            ' column and a missing record both give an empty string, and every getter below
            ' follows the same pattern.
            If mValidRecord = True AndAlso mRow("RespPartyID") IsNot System.DBNull.Value Then
                Return mRow("RespPartyID")
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "RespPartyID", value)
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
    ''' RespPartyType is stored and returned as free text. Nothing in this class restricts its
    ''' values.
    ''' </summary>
    Public Property RespPartyType() As String
        Get
            If mValidRecord = True AndAlso mRow("RespPartyType") IsNot System.DBNull.Value Then
                Return mRow("RespPartyType")
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "RespPartyType", value)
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

    Public Property Office() As String
        Get
            If mValidRecord = True AndAlso mRow("Office") IsNot System.DBNull.Value Then
                Return mRow("Office")
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "Office", value)
        End Set
    End Property

    Public Property BirthDate() As String
        Get
            ' Convert.ToDateTime takes a DateTime column value directly. If the column held text,
            ' it would be parsed with the current culture and could throw FormatException, which
            ' this getter does not catch.
            If mValidRecord = True AndAlso mRow("BirthDate") IsNot System.DBNull.Value Then
                ' Returned as MM/dd/yyyy text, e.g. a stored 5 March 1970 gives "03/05/1970". The
                ' setter hands the string to SetDBField as given, without formatting it.
                Return String.Format(gcDate, Convert.ToDateTime(mRow("BirthDate")))
            Else
                ' A null birth date and no loaded record both give an empty string, never a
                ' formatted default date.
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "BirthDate", value)
        End Set
    End Property

    Public Property SSN() As String
        Get
            ' SSN reads and writes the column named "SS", not "SSN". A column rename has to change
            ' both the getter and the setter.
            If mValidRecord = True AndAlso mRow("SS") IsNot System.DBNull.Value Then
                ' The value is returned as stored, with no formatting or masking applied, through
                ' the implicit conversion to String.
                Return mRow("SS")
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            SetDBField(mRow, "SS", value)
        End Set
    End Property


#End Region
End Class
