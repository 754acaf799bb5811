Namespace MyUtils
''' <summary>
''' Store global variables
''' </summary>
Friend Module GlobalVars
    ''' <summary>
    ''' Shared connection settings start empty or False and hold values only once other code assigns
    ''' them.
    ''' </summary>
    Public mIsMSAccessDB As Boolean = False
    Public mDBName As String = ""
    Public mServerName As String = ""
    Public SQLVersion As Long = 0
    Public mMinDateAccess As String = "12/30/1899"
    Public mSqlClient As String = ""
    ''' <summary>
    ''' Hold the error messgae that can occur in Read Write SiteCode. Use this to determine if the Logon Dialog should be displayed.
    ''' </summary>
    Public mLogonErrorMsg As String = ""
End Module
End Namespace
