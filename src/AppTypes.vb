''' <summary>
''' Defines named constants describing a search field: the control that edits it, its data type, the
''' comparison applied and relative date ranges, plus standalone enums for setting value kinds,
''' string casing and report destinations.
''' </summary>
Module modSearchField

    'Control Types to be used
    Friend Enum SearchFieldControlType
        ComboBox
        DateField
        TextBox
        Lookup
        ''' <summary>
        ''' None comes last, so it equals 4 and a default zero value means ComboBox, not None.
        ''' </summary>
        None
    End Enum

    'different data types
    Friend Enum SearchFieldDataType
        TextField
        NumericField
        DateField
        YesNoField
        None
    End Enum

    'Different types of searches that are supported
    Friend Enum SearchType
        Between
        Contains
        EqualTo
        GreaterThan
        GreaterThanOrEqualTo
        IsBlank
        IsNotBlank
        IsOneOf
        LessThan
        LessThanOrEqualTo
        NotBetween
        NotEqualTo
        StartsWith
        None
    End Enum

    'Special Date Types
    Friend Enum SearchSpecialDateTypes
        Yesterday
        Today
        Tomorrow
        LastWeek
        WTD
        NextWeek
        LastMonth
        MTD
        NextMonth
        LastQTR
        QTD
        NextQTR
        LastYear
        YTD
        NextYear
    End Enum

End Module
Enum SettingValueType
    Numeric
    Text
    Dates
    Image
    Memo
End Enum

Enum StringCaseFormat
    ''' <summary>
    ''' Explicit values pin each case format to a fixed integer.
    ''' </summary>
    None = 0
    UPPER = 1
    lower = 2
    Proper = 3
End Enum

Namespace MyReports
Friend Enum Destination
    Printer
    Print
    View
    Email
End Enum

End Namespace
