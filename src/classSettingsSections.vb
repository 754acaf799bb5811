' Wraps a classSetting store behind typed properties for four groups of settings: backup, patient,
' general and activity write-off. Each class builds one classSetting in its constructor, either
' from a connection string or from an open ODBC connection with an optional transaction. Every
' property reads or writes one named key under a section derived from the runtime type name.
' Getters convert the raw object returned by the store to the property type and substitute a fixed
' default when the store returns Nothing; several also catch conversion or store errors and return
' that default. The patient and general classes cache values per instance, and their setters clear
' the cache so the next read reloads from the store; the write-off class passes the prefix with
' "User" appended and the given user ID, while the other three pass the plain prefix and Nothing.
Option Explicit On

Imports System.Data.Odbc
Imports CSDBUtils


''' -----------------------------------------------------------------------------
''' Project	 : SeltaNia
''' Class	 : classSettingsBackup
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Provide an easy way to get and set settings associated with backup.
''' </summary>
''' -----------------------------------------------------------------------------
Public Class classSettingsBackup
    ''' <summary>
    ''' Scratch holder for the raw object last returned by the store; every getter overwrites it, so
    ''' it carries no meaning from one call to the next.
    ''' </summary>
    Private mTmpResult As Object = Nothing
    ''' <summary>
    ''' The single store object all properties of this instance go through; it is set only by the
    ''' constructors.
    ''' </summary>
    Private mSettingCls As classSetting = Nothing

    ''' <summary>
    ''' Builds the store from a connection string with no user ID; any exception from classSetting
    ''' is rethrown unchanged to the caller.
    ''' </summary>
    Public Sub New(ByVal DBConString As String, ByVal User_ID As String)
        Try
            mSettingCls = New classSetting(DBConString, gTablePrefix, Nothing)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same as the string constructor, but hands classSetting an existing connection and the
    ''' optional transaction, so the caller keeps ownership of both.
    ''' </summary>
    Public Sub New(ByVal DBCon As OdbcConnection, ByVal User_ID As String, Optional ByVal DBTrans As OdbcTransaction = Nothing)
        Try
            mSettingCls = New classSetting(DBCon, gTablePrefix, Nothing, DBTrans)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Property Folder() As String
        Get
            Try
                ' Me.GetType.Name is the runtime type name, so the section here is
                ' "SettingsBackup"; a derived class would read a different section. Replace
                ' removes every case-sensitive occurrence of "class".
                mTmpResult = mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "Folder", SettingValueType.Text)

                ' A missing key and, below, any failure both fall back to the user's My Documents
                ' folder, so this getter never throws to the caller.
                If mTmpResult Is Nothing Then Return My.Computer.FileSystem.SpecialDirectories.MyDocuments
                Return mTmpResult.ToString
            Catch ex As Exception
                Return My.Computer.FileSystem.SpecialDirectories.MyDocuments
            End Try
        End Get
        Set(ByVal Value As String)
            mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "Folder", SettingValueType.Text) = Value
        End Set
    End Property

    Public Property LastBackupDate() As String
        Get
            Try
                mTmpResult = mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "LastBackupDate", SettingValueType.Dates)
                If mTmpResult Is Nothing Then Return ""
                ' A DateTime result is formatted as month/day/year with 24-hour time; the "/" in a
                ' custom format is replaced by the current culture's date separator. If the store
                ' hands back a plain String, the format specifier has no effect and the text is
                ' returned as stored.
                Return String.Format("{0:MM/dd/yyyy HH:mm:ss}", mTmpResult)
            Catch ex As Exception
                Return ""
            End Try
        End Get
        Set(ByVal Value As String)
            ' The setter passes the caller's string unchanged with the Dates type; any parsing
            ' into a date is left to classSetting.
            mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "LastBackupDate", SettingValueType.Dates) = Value
        End Set
    End Property

    Public Property WarningDays() As Int32
        Get
            Try
                mTmpResult = mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "WarningDays", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then Return 1
                ' CInt rounds half to even, so a stored 2.5 gives 2 and 3.5 gives 4; text that is
                ' not numeric throws and is handled below.
                Return CInt(mTmpResult)
            Catch ex As Exception
                ' Unlike Folder and Compress, a failure here is reported through DisplayError
                ' before the default of 1 day is returned.
                DisplayError(ex, True)
                Return 1
            End Try
        End Get
        Set(ByVal Value As Int32)
            mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "WarningDays", SettingValueType.Numeric) = Value
        End Set
    End Property

    Public Property BackupsToKeep() As Int32
        Get
            Try
                mTmpResult = mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "BackupsToKeep", SettingValueType.Numeric)
                ' A missing key yields 0; read failures are reported and also yield 0.
                If mTmpResult Is Nothing Then Return 0
                Return CInt(mTmpResult)
            Catch ex As Exception
                DisplayError(ex, True)
                Return 0
            End Try
        End Get
        Set(ByVal Value As Int32)
            mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "BackupsToKeep", SettingValueType.Numeric) = Value
        End Set
    End Property

    Public Property Compress() As Boolean
        Get
            Try
                mTmpResult = mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "Compress", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then Return False
                ' Convert.ToBoolean maps numeric 0 to False and any other number to True; the
                ' strings "True" and "False" parse, while other text such as "1" throws and falls
                ' to the False default.
                Return System.Convert.ToBoolean(mTmpResult)
            Catch ex As Exception
                Return False
            End Try
        End Get
        Set(ByVal Value As Boolean)
            ' A Boolean is written with the Numeric type, so the stored form depends on how
            ' classSetting converts it.
            mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "Compress", SettingValueType.Numeric) = Value
        End Set
    End Property

End Class

''' -----------------------------------------------------------------------------
''' Project	 : SeltaNia
''' Class	 : classSettingsPatient
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Provide an easy way to get and set settings associated with patients.
''' </summary>
''' -----------------------------------------------------------------------------
Public Class classSettingsPatient
    Private mTmpResult As Object = Nothing
    Private mSettingCls As classSetting = Nothing
    ''' <summary>
    ''' Per-instance cache for DefaultImage; Nothing means "not loaded yet".
    ''' </summary>
    Private sDefaultImage As Object = Nothing

    ''' <summary>
    ''' Create an instance of classSettingsPatient.
    ''' </summary>
    Public Sub New(ByVal DBConString As String, ByVal User_ID As String)
        Try
            mSettingCls = New classSetting(DBConString, gTablePrefix, Nothing)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Create an instance of classSettingsPatient.
    ''' </summary>
    Public Sub New(ByVal DBCon As OdbcConnection, ByVal User_ID As String, Optional ByVal DBTrans As OdbcTransaction = Nothing)
        Try
            mSettingCls = New classSetting(DBCon, gTablePrefix, Nothing, DBTrans)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Provide access to the UseLastMiddleFirst setting.
    ''' </summary>
    Public Property UseLastMiddleFirst() As Boolean
        Get
            Try
                ' Same conversion and fallback rules as Compress: missing key or any failure gives
                ' False.
                mTmpResult = mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "UseLastMiddleFirst", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then Return False
                Return System.Convert.ToBoolean(mTmpResult)
            Catch ex As Exception
                Return False
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "UseLastMiddleFirst", SettingValueType.Numeric) = Value
        End Set
    End Property

    ''' <summary>
    ''' Provide access to the NextPatientID setting.
    ''' </summary>
    Public Property NextPatientID(Optional ByVal Increment As Boolean = False) As Int64
        Get
            ' NextPatientID hands out the stored counter value and, when Increment is True, writes
            ' back one more, so the caller gets the value as it was before the increment.
            Dim lPatientID As Int64

            Try
                mTmpResult = mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "NextPatientID", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then
                    lPatientID = 1
                Else
                    ' CType to Int64 rounds a fractional numeric result half to even and throws
                    ' for non-numeric text, which is handled below.
                    lPatientID = CType(mTmpResult, Int64)
                End If

                ' Example: a stored 41 read with Increment True returns 41 and leaves 42 in the
                ' store; a missing key returns 1 and leaves 2.
                If Increment Then
                    mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "NextPatientID", SettingValueType.Numeric) = lPatientID + 1
                End If
            Catch ex As Exception
                ' Any failure, whether in the read or in the write-back, is reported and returns
                ' -1, so callers must treat -1 as "no ID" rather than as a patient number.
                DisplayError(ex, True)
                lPatientID = -1
            End Try

            Return lPatientID
        End Get
        Set(ByVal Value As Int64)
            ' The setter overwrites the counter directly, which is how it can be reset or moved
            ' forward.
            mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "NextPatientID", SettingValueType.Numeric) = Value
        End Set
    End Property

    Public Property DefaultImage() As Object
        Get
            ' Cached per instance like the format properties until the setter clears it. A
            ' Nothing result is not cached, so a missing image is looked up again on every call.
            If sDefaultImage Is Nothing Then
                ' There is no Try block here, so any exception from the store goes straight to the
                ' caller.
                sDefaultImage = mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "DefaultImage", SettingValueType.Image)
            End If

            Return sDefaultImage

        End Get
        Set(ByVal Value As Object)
            mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "DefaultImage", SettingValueType.Image) = Value
            sDefaultImage = Nothing
        End Set
    End Property

End Class

''' -----------------------------------------------------------------------------
''' Project	 : SeltaNia
''' Class	 : classSettingsGeneral
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Provide an easy way to get and set general settings.
''' </summary>
''' -----------------------------------------------------------------------------
Public Class classSettingsGeneral
    Private mTmpResult As Object = Nothing
    Private mSettingCls As classSetting = Nothing
    ''' <summary>
    ''' Per-instance caches for the general settings; Nothing means "not loaded yet". Once a value
    ''' is cached, changes made through another instance or another process are not seen until this
    ''' instance's setter clears it.
    ''' </summary>
    Private sHomePhoneFormat As String = Nothing
    Private sOfficePhoneFormat As String = Nothing
    Private sCellPhoneFormat As String = Nothing
    Private sOtherPhoneFormat As String = Nothing
    Private sOtherPhoneType As String = Nothing
    Private sSSNFormat As String = Nothing
    Private sInplaceSpellCheck As String = Nothing
    ''' <summary>
    ''' None serves as the "not loaded" marker for both case-format caches.
    ''' </summary>
    Private sDDCodeCaseFormat As StringCaseFormat = StringCaseFormat.None
    Private sDDDescriptionCaseFormat As StringCaseFormat = StringCaseFormat.None

    Public Sub New(ByVal DBConString As String, ByVal User_ID As String)
        Try
            mSettingCls = New classSetting(DBConString, gTablePrefix, Nothing)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub New(ByVal DBCon As OdbcConnection, ByVal User_ID As String, Optional ByVal DBTrans As OdbcTransaction = Nothing)
        Try
            mSettingCls = New classSetting(DBCon, gTablePrefix, Nothing, DBTrans)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Property HomePhoneFormat() As String
        Get
            ' The phone formats are cached per instance; each setter clears its own cache, so
            ' the next read loads the value just stored.

            If sHomePhoneFormat Is Nothing Then
                ' When the key is missing, the default is stored in the cache, so a missing key is
                ' queried only once per instance, unlike DefaultImage.
                mTmpResult = mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "HomePhoneFormat", SettingValueType.Text)
                If mTmpResult Is Nothing Then
                    sHomePhoneFormat = "(###) ###-####"
                Else
                    sHomePhoneFormat = mTmpResult.ToString
                End If
            End If

            Return sHomePhoneFormat
        End Get
        Set(ByVal Value As String)
            mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "HomePhoneFormat", SettingValueType.Text) = Value
            sHomePhoneFormat = Nothing
        End Set
    End Property

    Public Property OfficePhoneFormat() As String
        Get
            If sOfficePhoneFormat Is Nothing Then
                mTmpResult = mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "OfficePhoneFormat", SettingValueType.Text)
                If mTmpResult Is Nothing Then
                    ' The office default adds a five-digit group after the number, in the same
                    ' mask style as the other phone formats.
                    sOfficePhoneFormat = "(###) ###-#### (#####)"
                Else
                    sOfficePhoneFormat = mTmpResult.ToString
                End If
            End If

            Return sOfficePhoneFormat
        End Get
        Set(ByVal Value As String)
            mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "OfficePhoneFormat", SettingValueType.Text) = Value
            sOfficePhoneFormat = Nothing
        End Set
    End Property

    Public Property CellPhoneFormat() As String
        Get
            If sCellPhoneFormat Is Nothing Then
                mTmpResult = mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "CellPhoneFormat", SettingValueType.Text)
                If mTmpResult Is Nothing Then
                    sCellPhoneFormat = "(###) ###-####"
                Else
                    sCellPhoneFormat = mTmpResult.ToString
                End If
            End If

            Return sCellPhoneFormat
        End Get
        Set(ByVal Value As String)
            mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "CellPhoneFormat", SettingValueType.Text) = Value
            sCellPhoneFormat = Nothing
        End Set
    End Property

    Public Property OtherPhoneFormat() As String
        Get
            If sOtherPhoneFormat Is Nothing Then
                mTmpResult = mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "OtherPhoneFormat", SettingValueType.Text)
                If mTmpResult Is Nothing Then
                    sOtherPhoneFormat = "(###) ###-####"
                Else
                    sOtherPhoneFormat = mTmpResult.ToString
                End If
            End If

            Return sOtherPhoneFormat
        End Get
        Set(ByVal Value As String)
            mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "OtherPhoneFormat", SettingValueType.Text) = Value
            sOtherPhoneFormat = Nothing
        End Set
    End Property

    Public Property OtherPhoneType() As String
        Get
            If sOtherPhoneType Is Nothing Then
                mTmpResult = mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "OtherPhoneType", SettingValueType.Text)
                If mTmpResult Is Nothing Then
                    ' A missing OtherPhoneType yields an empty string; because that is not Nothing
                    ' it stays cached, and a stored empty value is cached the same way.
                    sOtherPhoneType = ""
                Else
                    sOtherPhoneType = mTmpResult.ToString
                End If
            End If

            Return sOtherPhoneType
        End Get
        Set(ByVal Value As String)
            mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "OtherPhoneType", SettingValueType.Text) = Value
            sOtherPhoneType = Nothing
        End Set
    End Property

    Public Property SSNFormat() As String
        Get
            If sSSNFormat Is Nothing Then
                mTmpResult = mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "SSNFormat", SettingValueType.Text)
                If mTmpResult Is Nothing Then
                    sSSNFormat = "###-##-####"
                Else
                    sSSNFormat = mTmpResult.ToString
                End If
            End If

            Return sSSNFormat
        End Get
        Set(ByVal Value As String)
            mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "SSNFormat", SettingValueType.Text) = Value
            sSSNFormat = Nothing
        End Set
    End Property

    Public Property InplaceSpellCheck() As Boolean
        Get
            If sInplaceSpellCheck Is Nothing Then
                ' None of the general getters catch exceptions; store errors and conversion
                ' failures propagate to the caller.
                mTmpResult = mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "InplaceSpellCheck", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then
                    ' The Boolean is cached as its text form from CStr ("True" or "False") and
                    ' turned back into a Boolean by CBool on the return below; a missing key
                    ' defaults to True.
                    sInplaceSpellCheck = CStr(True)
                Else
                    sInplaceSpellCheck = CStr(System.Convert.ToBoolean(mTmpResult))
                End If
            End If

            Return CBool(sInplaceSpellCheck)
        End Get
        Set(ByVal Value As Boolean)
            mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "InplaceSpellCheck", SettingValueType.Numeric) = Value
            sInplaceSpellCheck = Nothing
        End Set
    End Property


    Friend Property DDCodeCaseFormat() As StringCaseFormat
        Get
            'We are using a cached field for performance reasons (and because the value may be needed several times in the same code).
            ' None marks "not yet read". A missing value or a stored "None" is never cached,
            ' so each call queries the store again.
            If sDDCodeCaseFormat = StringCaseFormat.None Then
                ' This getter uses the full type name without Replace, so the key is read from
                ' section "classSettingsGeneral", not "SettingsGeneral" as the other general
                ' settings are; the setter uses the same section, so reads and writes match.
                mTmpResult = mSettingCls.Value(Me.GetType.Name, "DDCode", SettingValueType.Text)
                If mTmpResult Is Nothing Then
                    sDDCodeCaseFormat = StringCaseFormat.None
                Else
                    ' Enum.Parse accepts a member name or a numeric string and is case-sensitive
                    ' here; any other text throws ArgumentException, which is not caught.
                    sDDCodeCaseFormat = CType([Enum].Parse(GetType(StringCaseFormat), mTmpResult.ToString), StringCaseFormat)
                End If
            End If

            Return sDDCodeCaseFormat

        End Get
        Set(ByVal Value As StringCaseFormat)
            ' The value is stored as its enum member name, which Enum.Parse reads back; setting
            ' None just stores "None", which the getter then rereads on every call.
            mSettingCls.Value(Me.GetType.Name, "DDCode", SettingValueType.Text) = Value.ToString
            sDDCodeCaseFormat = StringCaseFormat.None
        End Set
    End Property

    Friend Property DDDescriptionCaseFormat() As StringCaseFormat
        Get
            'We are using a cached field for performance reasons (and because the value may be needed several times in the same code).
            If sDDDescriptionCaseFormat = StringCaseFormat.None Then
                ' Follows the same None-as-marker rule as DDCodeCaseFormat, under the unreplaced
                ' section name and the key "DDDescription".
                mTmpResult = mSettingCls.Value(Me.GetType.Name, "DDDescription", SettingValueType.Text)
                If mTmpResult Is Nothing Then
                    sDDDescriptionCaseFormat = StringCaseFormat.None
                Else
                    sDDDescriptionCaseFormat = CType([Enum].Parse(GetType(StringCaseFormat), mTmpResult.ToString), StringCaseFormat)
                End If
            End If

            Return sDDDescriptionCaseFormat

        End Get
        Set(ByVal Value As StringCaseFormat)
            ' Stored by member name, and the cache is reset so the next read reloads the stored
            ' value.
            mSettingCls.Value(Me.GetType.Name, "DDDescription", SettingValueType.Text) = Value.ToString
            sDDDescriptionCaseFormat = StringCaseFormat.None
        End Set
    End Property

End Class

''' -----------------------------------------------------------------------------
''' Project	 : SeltaNia
''' Class	 : classSettingsBELNERENActivityWriteOff
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Provide an easy way to get and set per-user settings associated with activity write-off.
''' </summary>
''' -----------------------------------------------------------------------------
Public Class classSettingsBELNERENActivityWriteOff
    Private mTmpResult As Object = Nothing
    Private mSettingCls As classSetting = Nothing

    Public Sub New(ByVal DBConString As String, ByVal User_ID As String)
        Try
            ' This class passes the prefix with "User" appended and the caller's User_ID, so its
            ' values are kept per user rather than shared.
            mSettingCls = New classSetting(DBConString, gTablePrefix & "User", User_ID)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub New(ByVal DBCon As OdbcConnection, ByVal User_ID As String, Optional ByVal DBTrans As OdbcTransaction = Nothing)
        Try
            mSettingCls = New classSetting(DBCon, gTablePrefix & "User", User_ID, DBTrans)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Property MinsPerUnit() As Int32
        Get
            Try
                ' Values are kept with the Text type; Convert.ToInt32 parses numeric text, so "15"
                ' gives 15. Text that is not numeric throws and, unlike WarningDays, falls
                ' silently to the 6-minute default.
                mTmpResult = mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "MinsPerUnit", SettingValueType.Text)
                If mTmpResult Is Nothing Then mTmpResult = 6
                Return System.Convert.ToInt32(mTmpResult)
            Catch ex As Exception
                Return 6
            End Try
        End Get
        Set(ByVal Value As Int32)
            ' The Int32 is written with the Text type; how it is turned into text is left to
            ' classSetting.
            mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "MinsPerUnit", SettingValueType.Text) = Value
        End Set
    End Property

    Public Property TimeSpanMins() As Int32
        Get
            Try
                mTmpResult = mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "TimeSpanMins", SettingValueType.Text)
                ' A missing key gives 120 minutes, and any conversion or store failure returns the
                ' same default.
                If mTmpResult Is Nothing Then mTmpResult = 120
                Return System.Convert.ToInt32(mTmpResult)
            Catch ex As Exception
                Return 120
            End Try
        End Get
        Set(ByVal Value As Int32)
            mSettingCls.Value(Me.GetType.Name.Replace("class", ""), "TimeSpanMins", SettingValueType.Text) = Value
        End Set
    End Property

End Class
