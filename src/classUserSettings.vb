' Gives typed access to one user's stored preferences, split into settings groups that each read
' and write named values through a classSetting built over the prefixed User table for a single
' user id. classUser keeps the ODBC connection and optional transaction, and builds each group the
' first time its property is read. It keeps that group until Reload is passed or ClearClasses or
' DisposeClasses drops it. Each group takes its section name from its own type name and turns the
' returned object into a typed value. Many getters fall back to a default when the value is
' missing or conversion fails. The user id lives in the global gUserID, so every classUser
' instance shares it.
Imports System.Data.Odbc
''' <summary>
''' Hands its connection, its transaction and the current UserID to every settings group it creates,
''' so all groups work on the same user and connection.
''' </summary>
Public Class classUser

#Region "Class Variables"

    ''' <summary>
    ''' Cached settings groups; Nothing means the next read of the matching property builds a fresh
    ''' one.
    ''' </summary>
    Private mCustomCls As classUserCustomSettings = Nothing
    Private mBackupCls As classUserBackupSettings = Nothing
    Private mListViewCls As classUserListViewSettings = Nothing
    Private mOptionCls As classUserOptionSettings = Nothing
    Private mCalendarCls As classUserCalendarSettings = Nothing
    Private mSeltaNiaCls As classUserSeltaNia = Nothing
    Private mBELNERENActivityWOCls As classUserBELNERENActivityWriteOff = Nothing
    Private mBELNERENDashboardFinancialCls As classUserBELNERENDashboardFinancial = Nothing
    Private mSecurityCls As classUserSecurity = Nothing

    ''' <summary>
    ''' Captured by the main constructor and passed unchanged to every group the lazy properties
    ''' build.
    ''' </summary>
    Private mDBCon As OdbcConnection = Nothing
    Private mDBTrans As OdbcTransaction = Nothing

    Private Const mTableName As String = "[User]"
#End Region

#Region "Constructors"

    Public Sub New(ByVal DBCon As OdbcConnection, Optional ByVal DBTrans As OdbcTransaction = Nothing)
    End Sub

    ''' <summary>
    ''' The fields are set first because every lazy property reads them. Load then records the
    ''' shared user id, and the customization group is built eagerly with the same connection and
    ''' transaction.
    ''' </summary>
    Public Sub New(ByVal DBCon As OdbcConnection, ByVal User_ID As String, Optional ByVal DBTrans As OdbcTransaction = Nothing)
        Try
            mDBCon = DBCon
            mDBTrans = DBTrans
            Load(User_ID)
            mCustomCls = New classUserCustomSettings(DBCon, User_ID, DBTrans)
        Catch ex As Exception
            ' Errors go to DisplayError instead of the caller, so construction can finish with
            ' fields unset. For example, mCustomCls stays Nothing if its constructor threw, and
            ' the Customization property then retries on first read.
            DisplayError(ex, True)
        End Try
    End Sub

#End Region

#Region "Public Procedures"

    Public Sub Load(ByVal User_ID As String)
        Try
            ' Only records the id and reads no data. Groups cached for an earlier id stay in place
            ' until they are reloaded or cleared.
            Me.UserID = User_ID
        Catch
            Throw
        End Try

    End Sub

    Public Sub Save()
        Try
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Only these five groups are dropped. The SeltaNia, BELNERENActivityWO, BELNERENDashboardFinancial
    ''' and Security groups keep their cached objects. The next property read rebuilds any group
    ''' that was dropped.
    ''' </summary>
    Public Sub ClearClasses()
        Try
            mBackupCls = Nothing
            mCustomCls = Nothing
            mListViewCls = Nothing
            mOptionCls = Nothing
            mCalendarCls = Nothing
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Drops the same five references as ClearClasses and calls no Dispose on them; the other four
    ''' cached groups are kept.
    ''' </summary>
    Public Sub DisposeClasses()
        Try
            mBackupCls = Nothing
            mCustomCls = Nothing
            mListViewCls = Nothing
            mOptionCls = Nothing
            mCalendarCls = Nothing
        Catch
            Throw
        End Try
    End Sub


#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Backed by the global gUserID rather than a field, so setting it on any instance changes the
    ''' id that every later group creation uses.
    ''' </summary>
    Public Property UserID As String
        Get
            Return gUserID
        End Get
        Set(ByVal value As String)
            gUserID = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the cached group, building it on first read or whenever Reload is True. Building
    ''' uses the current UserID, so after Load with a new id, pass Reload=True to pick it up. Every
    ''' property below follows the same pattern.
    ''' </summary>
    Public ReadOnly Property Customization(Optional ByVal Reload As Boolean = False) As classUserCustomSettings
        Get
            If mCustomCls Is Nothing OrElse Reload Then
                mCustomCls = New classUserCustomSettings(mDBCon, Me.UserID, mDBTrans)
            End If
            Return mCustomCls
        End Get
    End Property

    Public ReadOnly Property Backup(Optional ByVal Reload As Boolean = False) As classUserBackupSettings
        Get
            If mBackupCls Is Nothing OrElse Reload Then
                mBackupCls = New classUserBackupSettings(mDBCon, Me.UserID, mDBTrans)
            End If
            Return mBackupCls
        End Get
    End Property

    Public ReadOnly Property ListView(Optional ByVal Reload As Boolean = False) As classUserListViewSettings
        Get
            If mListViewCls Is Nothing OrElse Reload Then
                mListViewCls = New classUserListViewSettings(mDBCon, Me.UserID, mDBTrans)
            End If
            Return mListViewCls
        End Get
    End Property

    Public ReadOnly Property Options(Optional ByVal Reload As Boolean = False) As classUserOptionSettings
        Get
            If mOptionCls Is Nothing OrElse Reload Then
                mOptionCls = New classUserOptionSettings(mDBCon, Me.UserID, mDBTrans)
            End If
            Return mOptionCls
        End Get
    End Property


    Public ReadOnly Property Calendar(Optional ByVal Reload As Boolean = False) As classUserCalendarSettings
        Get
            If mCalendarCls Is Nothing OrElse Reload Then
                mCalendarCls = New classUserCalendarSettings(mDBCon, Me.UserID, mDBTrans)
            End If
            Return mCalendarCls
        End Get
    End Property

    Public ReadOnly Property SeltaNia(Optional ByVal Reload As Boolean = False) As classUserSeltaNia
        Get
            If mSeltaNiaCls Is Nothing OrElse Reload Then
                mSeltaNiaCls = New classUserSeltaNia(mDBCon, Me.UserID, mDBTrans)
            End If
            Return mSeltaNiaCls
        End Get
    End Property

    Public ReadOnly Property BELNERENActivityWO(Optional ByVal Reload As Boolean = False) As classUserBELNERENActivityWriteOff
        Get
            If mBELNERENActivityWOCls Is Nothing OrElse Reload Then
                mBELNERENActivityWOCls = New classUserBELNERENActivityWriteOff(mDBCon, Me.UserID, mDBTrans)

            End If
            Return mBELNERENActivityWOCls
        End Get
    End Property

    Public ReadOnly Property BELNERENDashboardFinancial(Optional ByVal Reload As Boolean = False) As classUserBELNERENDashboardFinancial
        Get
            If mBELNERENDashboardFinancialCls Is Nothing OrElse Reload Then
                mBELNERENDashboardFinancialCls = New classUserBELNERENDashboardFinancial(mDBCon, Me.UserID, mDBTrans)

            End If
            Return mBELNERENDashboardFinancialCls
        End Get
    End Property

    ''' <summary>
    ''' ClearClasses does not drop this group, so only Reload=True replaces it once built.
    ''' </summary>
    Public ReadOnly Property Security(Optional ByVal Reload As Boolean = False) As classUserSecurity
        Get
            If mSecurityCls Is Nothing OrElse Reload Then
                mSecurityCls = New classUserSecurity(mDBCon, Me.UserID, mDBTrans)
            End If
            Return mSecurityCls
        End Get
    End Property
#End Region

End Class

''' <summary>
''' Reads and writes backup preferences for one user through a classSetting over the prefixed User
''' table.
''' </summary>
Public Class classUserBackupSettings

#Region "Class Variables"

    Private mTmpResult As Object = Nothing
    Private mSettingCls As classSetting = Nothing

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Builds the store from a connection string; the other constructor takes an existing
    ''' connection and optional transaction and is the one classUser calls.
    ''' </summary>
    Public Sub New(ByVal DBConString As String, ByVal User_ID As String)
        Try
            mSettingCls = New classSetting(DBConString, gTablePrefix & "User", User_ID)
        Catch
            Throw
        End Try
    End Sub

    Public Sub New(ByVal DBCon As OdbcConnection, ByVal User_ID As String, Optional ByVal DBTrans As OdbcTransaction = Nothing)
        Try
            mSettingCls = New classSetting(DBCon, gTablePrefix & "User", User_ID, DBTrans)
        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "Settings"

    Public Property BackupFolder As String
        Get
            Dim result As String
            Try

                ' The section is the type name with "class" removed, so classUserBackupSettings
                ' gives UserBackupSettings; renaming the class moves every stored value to a new
                ' section.
                mTmpResult = mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "BackupFolder", SettingValueType.Text)
                ' A missing value returns Nothing rather than an empty string; only a thrown error
                ' yields "".
                If mTmpResult Is Nothing Then
                    result = mTmpResult
                Else
                    result = mTmpResult.ToString
                End If


            Catch
                result = ""
            End Try
            Return result
        End Get
        Set(ByVal value As String)
            Me.mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "BackupFolder", SettingValueType.Text) = value
        End Set
    End Property

    Public Property BackupsToKeep As Integer
        Get
            Dim result As Long
            Try
                ' Both a missing value and a failing read give 10 backups; on failure the error is
                ' first shown through DisplayError.
                mTmpResult = mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "BackupsToKeep", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then
                    result = 10
                Else
                    result = mTmpResult
                End If

            Catch ex As Exception
                DisplayError(ex, True)
                result = 10
            End Try
            Return result
        End Get
        Set(ByVal value As Integer)
            Me.mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "BackupsToKeep", SettingValueType.Numeric) = value
        End Set
    End Property


    Public Property Compress As Boolean
        Get
            Dim result As Boolean
            Try
                ' Stored as a number. Convert.ToBoolean maps 0 to False and any other number to
                ' True, and stored text such as "True" also parses.
                mTmpResult = mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "Compress", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then
                    result = False
                Else
                    result = Convert.ToBoolean(mTmpResult)
                End If

            Catch
                result = False
            End Try
            Return result
        End Get
        Set(ByVal value As Boolean)
            Me.mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "Compress", SettingValueType.Numeric) = value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Window, splitter and folder preferences for one user under the section UserCustomSettings; keys
''' for forms, splitters and panels include the name passed in.
''' </summary>
Public Class classUserCustomSettings

#Region "Class Variables"

    Private mTmpResult As Object = Nothing
    Private mSettingCls As classSetting = Nothing

#End Region

#Region "Constructors"

    Public Sub New(ByVal DBConString As String, ByVal User_ID As String)
        Try
            mSettingCls = New classSetting(DBConString, gTablePrefix & "User", User_ID)
        Catch
            Throw
        End Try
    End Sub

    Public Sub New(ByVal DBCon As OdbcConnection, ByVal User_ID As String, Optional ByVal DBTrans As OdbcTransaction = Nothing)
        Try
            mSettingCls = New classSetting(DBCon, gTablePrefix & "User", User_ID, DBTrans)
        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "Settings"


    Public Property FormSize(ByVal TheForm As System.Windows.Forms.Form) As Drawing.Size
        Get
            ' The key is the form's Name plus "-Size", for example "MainForm-Size"; with no stored
            ' value the form's present size is returned.
            mTmpResult = mSettingCls.Value(Me.GetType().Name.Replace("class", ""), TheForm.Name & "-Size", SettingValueType.Text)
            If mTmpResult Is Nothing Then
                Return TheForm.Size
            Else

                ' Expects the text form of a Size, for example "{Width=800, Height=600}". The
                ' comma split gives "{Width=800" and " Height=600}", and stripping the labels
                ' leaves 800 and 600. There is no Try here, so text in another form throws to the
                ' caller.
                Dim tmpParts As String() = mTmpResult.ToString().Split(","c)
                Return New Drawing.Size(CInt(tmpParts(0).Replace("{Width=", "")), CInt(tmpParts(1).Replace(" Height=", "").Replace("}", "")))
            End If
        End Get
        Set(ByVal value As Drawing.Size)
            Me.mSettingCls.Value(Me.GetType().Name.Replace("class", ""), TheForm.Name & "-Size", SettingValueType.Text) = value
        End Set
    End Property

    Public Property MainBackColor As Drawing.Color
        Get
            Dim result As Drawing.Color
            Try
                ' Stored as the packed ARGB integer and rebuilt with Color.FromArgb; opaque red,
                ' for example, is stored as -65536. Missing values give Gray, as do unreadable
                ' ones after DisplayError.
                mTmpResult = mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "MainBackColor", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then
                    result = Drawing.Color.Gray
                Else
                    result = Drawing.Color.FromArgb(mTmpResult)
                End If

            Catch ex As Exception
                DisplayError(ex)
                result = Drawing.Color.Gray
            End Try
            Return result
        End Get
        Set(ByVal value As Drawing.Color)
            ' ToArgb packs alpha, red, green and blue into one Int32, the form the getter reads
            ' back.
            Me.mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "MainBackColor", SettingValueType.Numeric) = value.ToArgb
        End Set
    End Property

    Public Property WindowX As Integer
        Get
            Dim result As Integer
            Try

                ' With no stored value this falls back to forMain's current X position, while any
                ' error yields 0.
                mTmpResult = mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "WindowX", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then
                    result = forMain.Location.X
                Else
                    result = Convert.ToInt32(mTmpResult)
                End If

            Catch ex As Exception
                result = 0
            End Try
            Return result
        End Get
        Set(ByVal value As Integer)
            Me.mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "WindowX", SettingValueType.Numeric) = value
        End Set
    End Property

    Public Property WindowY As Integer
        Get
            Dim result As Integer
            Try

                ' Same rule as WindowX, using forMain's current Y position.
                mTmpResult = mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "WindowY", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then
                    result = forMain.Location.Y
                Else
                    result = Convert.ToInt32(mTmpResult)
                End If

            Catch ex As Exception
                result = 0
            End Try
            Return result
        End Get
        Set(ByVal value As Integer)
            Me.mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "WindowY", SettingValueType.Numeric) = value
        End Set
    End Property


    Public Property SplitterDistance(ByVal SplitterName As String) As Long
        Get
            Dim result As Long
            Try
                ' The key is "SplitterDistance-" plus the splitter name. A result of -1 marks a
                ' missing or unreadable value and cannot clash with any non-negative distance.
                mTmpResult = mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "SplitterDistance-" & SplitterName, SettingValueType.Numeric)
                If mTmpResult Is Nothing Then
                    result = -1
                Else
                    result = mTmpResult
                End If

            Catch
                result = -1
            End Try
            Return result
        End Get
        Set(ByVal value As Long)
            Me.mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "SplitterDistance-" & SplitterName, SettingValueType.Numeric) = value
        End Set
    End Property

    Public Property SplitterPanelCollapsed(ByVal SplitterPanelName As String) As Boolean
        Get
            Dim result As Boolean
            Try
                ' The key is "SPC-" plus the panel name; missing or unreadable values mean not
                ' collapsed.
                mTmpResult = mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "SPC-" & SplitterPanelName, SettingValueType.Numeric)
                If mTmpResult Is Nothing Then
                    result = False
                Else
                    result = mTmpResult
                End If

            Catch
                result = False
            End Try
            Return result
        End Get
        Set(ByVal value As Boolean)
            Me.mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "SPC-" & SplitterPanelName, SettingValueType.Numeric) = value
        End Set
    End Property

    Public Property ImportFolder As String
        Get
            Try
                mTmpResult = mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "ImportFolder", SettingValueType.Text)
                ' Both a missing value and an error fall back to the user's Documents folder.
                If mTmpResult Is Nothing Then mTmpResult = My.Computer.FileSystem.SpecialDirectories.MyDocuments
                Return mTmpResult.ToString
            Catch
                Return My.Computer.FileSystem.SpecialDirectories.MyDocuments
            End Try
        End Get
        Set(ByVal value As String)
            Me.mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "ImportFolder", SettingValueType.Text) = value
        End Set
    End Property

    Public Property AttachmentFolder As String
        Get
            Try
                ' Follows the same fallback rule as ImportFolder, under its own key.
                mTmpResult = mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "AttachmentFolder", SettingValueType.Text)
                If mTmpResult Is Nothing Then mTmpResult = My.Computer.FileSystem.SpecialDirectories.MyDocuments
                Return mTmpResult.ToString
            Catch
                Return My.Computer.FileSystem.SpecialDirectories.MyDocuments
            End Try
        End Get
        Set(ByVal value As String)
            Me.mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "AttachmentFolder", SettingValueType.Text) = value
        End Set
    End Property


#End Region

End Class


''' <summary>
''' List view display preferences. Each getter here reads the store once per instance and keeps the
''' result in a Static local, which Visual Basic holds per instance for an instance member.
''' </summary>
Public Class classUserListViewSettings

#Region "Class Variables"

    Private mTmpResult As Object = Nothing
    Private mSettingCls As classSetting

#End Region

#Region "Constructors"

    Public Sub New(ByVal DBConString As String, ByVal User_ID As String)
        Try
            mSettingCls = New classSetting(DBConString, gTablePrefix & "User", User_ID)
        Catch : Throw
        End Try
    End Sub

    Public Sub New(ByVal DBCon As OdbcConnection, ByVal User_ID As String, Optional ByVal DBTrans As OdbcTransaction = Nothing)
        Try
            mSettingCls = New classSetting(DBCon, gTablePrefix & "User", User_ID, DBTrans)
        Catch : Throw
        End Try
    End Sub

#End Region

#Region "Settings"

    Friend Property InactiveListingFontStyle() As InactiveListingFontStyle
        Get
            ' Null marks not yet loaded, so the store is read only while result is Null. The value
            ' is stored as the enum member name and parsed with TryParse; missing or unparseable
            ' text gives Both.
            Static result As InactiveListingFontStyle = InactiveListingFontStyle.Null
            If result = InactiveListingFontStyle.Null Then
                mTmpResult = mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "InactiveListingFontStyle", SettingValueType.Text)
                If mTmpResult Is Nothing Then
                    result = InactiveListingFontStyle.Both
                Else
                    If Not System.Enum.TryParse(Of modDeclarations.InactiveListingFontStyle)(mTmpResult.ToString, result) Then
                        result = InactiveListingFontStyle.Both
                    End If
                End If
            End If

            Return result
        End Get
        Set(ByVal value As InactiveListingFontStyle)
            ' Written as the member name text, the form the getter parses.
            mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "InactiveListingFontStyle", SettingValueType.Text) = value.ToString
        End Set
    End Property

    Public Property AlternateRowHighlight As Boolean
        Get
            ' The cache is a String, so the Boolean is kept as its text, for example "True", and
            ' converted back on return; Nothing marks not loaded. A missing value defaults to
            ' True.
            Static result As String = Nothing
            If result Is Nothing Then
                mTmpResult = mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "AlternateRowHighlight", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then
                    result = True
                Else
                    result = Convert.ToBoolean(mTmpResult)
                End If

            End If

            Return result

        End Get
        Set(ByVal value As Boolean)
            Me.mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "AlternateRowHighlight", SettingValueType.Numeric) = value
        End Set
    End Property

    Public Property GridLines As Boolean
        Get
            ' Cached the same way as AlternateRowHighlight, but a missing value defaults to False.
            Static result As String = Nothing
            If result Is Nothing Then
                mTmpResult = mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "GridLines", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then
                    result = False
                Else
                    result = Convert.ToBoolean(mTmpResult)
                End If

            End If


            Return result


        End Get
        Set(ByVal value As Boolean)
            Me.mSettingCls.Value(Me.GetType().Name.Replace("class", ""), "GridLines", SettingValueType.Numeric) = value
        End Set
    End Property

#End Region

End Class
