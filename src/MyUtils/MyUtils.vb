' Declares the list view item formats and calendar range choices available under the MyUtils
' namespace.
Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic

Namespace MyUtils
Public Enum ListViewItemFormatType

    CurrencyValue
    DateValue
    DateTimeValue
    DateTimeSValue
    DecimalValue
    ''' <summary>
    ''' None is not first, so a zero value is CurrencyValue.
    ''' </summary>
    None
    BooleanValue
    BooleanValueX
    BooleanValueYes
    HomePhoneValue
    OfficePhoneValue
    CellPhoneValue
    OtherPhoneValue
    SSNValue
    RTF
    NonZeroNumber
End Enum

Enum CalendarDateSelection

    ThisMonth
    LastMonth
    ThisYear
    LastYear
    ThisQuarter
    LastQuarter

End Enum

End Namespace
