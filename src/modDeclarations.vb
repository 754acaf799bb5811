Imports System.Data.Odbc
Imports System.Windows.Forms
Imports SeltaNia.MyUtils
Imports System.Environment
Imports SeltaNia.MyExceptions


''' <summary>
''' Fields here are shared across the whole program; most start empty and are filled elsewhere
''' before use.
''' </summary>
Module modDeclarations

    Friend gSettings As classSettings

    ' Database Path used by the program
    Friend gBELNERENFile As String = ""
    ''' <summary>
    ''' Holds the same folder as the database path but with a trailing backslash, so a file name can
    ''' be appended directly.
    ''' </summary>
    Friend gBELNERENPath As String = ""      ' DB Path but ends in a \
    Friend gBELNERENName As String = ""
    Friend gActivated As Boolean = False

    Friend gNeedToRunOFDWorkAround As Boolean = False

    ' Global Message Title to help display errors
    Friend gMsgTitle As String = "BELNEREN Data Exchange"

    ' Global Database Connection String
    Friend gDBConnection As OdbcConnection = Nothing
    Friend gConnectionString As String = ""

    Friend gAppFolder As String = ""
    Friend gCommonAppFolder As String = ""
    Friend gReportsFolder As String = ""
    Friend gCommonDocsFolder As String = ""

    Friend gUser As classUser = Nothing
    Friend gUserID As String = ""

    Friend gBELNERENSettings As classBELNERENSettings = Nothing

    Friend gConcurrencyFlag As MyODBC.ConcurrencyFlags = MyODBC.ConcurrencyFlags.None


    Public gTablePrefix As String = "Net"

    Public Enum DropDownType
        None = 0

    End Enum

    Public Enum AlternateIDType

        None = 0

    End Enum

    ''' <summary>
    ''' The kind of value an AuditLog row records (its FieldType column).
    ''' </summary>
    Public Enum eAuditTrailDataType
        [String]
        [Integer]
        Currency
    End Enum

    ''' <summary>
    ''' The host's 'Pricing Type' preference: by units of Rate minutes at Price, or by the hour at HourlyPrice.
    ''' </summary>
    Public Enum PricingType
        Units
        Hourly
    End Enum


    Friend Enum MyTabControls

        Report = 0
        None

    End Enum

    Friend Enum MyListViewControl

        ImportActivity = 0
        ActivityWriteOff
        DashboardAging
        DashboardTotals
        GeneralContact
        ResponsibleParty
        Report
        ''' <summary>
        ''' None takes the ordinal after Report, so adding a member before it changes its value.
        ''' </summary>
        None

    End Enum

    Friend Enum InactiveListingFontStyle

        Both = 0
        StrikeThrough
        Red
        Neither
        ''' <summary>
        ''' Null is a reserved word in Visual Basic, so the member name must stay in brackets.
        ''' </summary>
        [Null]

    End Enum

    Friend Enum ReportTab

        None = 0

    End Enum

End Module
