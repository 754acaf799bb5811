''' <summary>
''' Reads and writes one user's import and export preferences through a classSetting store over the
''' prefixed "User" table, with one key per property in a single section. Each getter looks its key
''' up and substitutes a default when the lookup returns Nothing or throws, then converts the result
''' to the property type. Setters write straight through and let errors reach the caller. Folders
''' default to the current Windows user's Documents folder, formats to "CSV (Generic)", numbers to 0
''' and flags to False. The provider and activity keys are prefixed with the current
''' ActivityImportFormat, so that format must be stored before they are written.
''' </summary>
Public Class classUserSeltaNia
    ''' <summary>
    ''' Holds the latest lookup and is shared by all getters, and each getter assigns it before
    ''' reading it. In the provider and activity getters, the nested ActivityImportFormat call
    ''' overwrites it before the outer lookup assigns it again, so no stale value is read.
    ''' </summary>
    Private mTmpResult As Object = Nothing

    Private mSettingCls As classSetting = Nothing

    ''' <summary>
    ''' Builds the store from a connection string for the "User" table with gTablePrefix prepended,
    ''' keyed by User_ID. The Catch only rethrows, so constructor failures reach the caller with
    ''' their original stack.
    ''' </summary>
    Public Sub New(ByVal DBConString As String, ByVal User_ID As String)
        Try
            mSettingCls = New classSetting(DBConString, gTablePrefix & "User", User_ID)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Serves callers that already hold an ODBC connection, and hands the optional transaction
    ''' (Nothing by default) to classSetting along with it.
    ''' </summary>
    Public Sub New(ByVal DBCon As Odbc.OdbcConnection, ByVal User_ID As String, Optional ByVal DBTrans As Odbc.OdbcTransaction = Nothing)
        Try
            mSettingCls = New classSetting(DBCon, gTablePrefix & "User", User_ID, DBTrans)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Property ActivityImportFolder As String
        Get
            Try
                ' The section name is the runtime type name with "class" removed, here
                ' "UserSeltaNia". Renaming the class, or reading through a subclass, changes
                ' the section and leaves saved values behind, so every getter returns its default.
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "ActivityImportFolder", SettingValueType.Text)
                ' A key that was never saved comes back as Nothing and takes the default.
                ' MyDocuments is evaluated on each call, so the default follows the Windows
                ' account running the program and is never written back.
                If mTmpResult Is Nothing Then
                    mTmpResult = My.Computer.FileSystem.SpecialDirectories.MyDocuments
                End If

                Return mTmpResult.ToString
            Catch ex As Exception
                ' An exception from the lookup or from ToString gives the same Documents default,
                ' so a failed lookup looks exactly like a missing one.
                Return My.Computer.FileSystem.SpecialDirectories.MyDocuments
            End Try
        End Get
        Set(value As String)
            ' There is no Try here, so a write error reaches the caller, and the value is stored
            ' as given without checking that the folder exists.
            mSettingCls(Me.GetType.Name.Replace("class", ""), "ActivityImportFolder", SettingValueType.Text) = value
        End Set
    End Property

    Public Property ActivityImportFormat As String
        Get
            Try
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "ActivityImportFormat", SettingValueType.Text)
                If mTmpResult Is Nothing Then
                    ' This default also sets the key prefix used by ActivityImportProvider and
                    ' ActivityImportActivity when no format has been saved.
                    mTmpResult = "CSV (Generic)"
                End If

                Return mTmpResult.ToString
            Catch ex As Exception
                Return "CSV (Generic)"
            End Try
        End Get
        Set(value As String)
            ' Changing the format does not move the provider and activity values. They stay under
            ' keys prefixed with the old format and reappear if that format is chosen again.
            mSettingCls(Me.GetType.Name.Replace("class", ""), "ActivityImportFormat", SettingValueType.Text) = value
        End Set
    End Property

    Public Property ActivityImportProvider As String
        Get
            Try
                ' The key is built from the current format, so format "CSV (Generic)" gives the
                ' key "CSV (Generic)-ActivityImportProvider" and each format keeps its own
                ' provider choice. ActivityImportFormat catches its own errors, so the nested read
                ' yields either the stored value or its default.
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), Me.ActivityImportFormat & "-ActivityImportProvider", SettingValueType.Text)
                If mTmpResult Is Nothing Then
                    mTmpResult = "CSV (Generic)"
                End If

                Return mTmpResult.ToString
            Catch ex As Exception
                Return "CSV (Generic)"
            End Try
        End Get
        Set(value As String)
            ' This setter reads ActivityImportFormat too, so store the format first. Writing the
            ' provider before the format files it under the previous format's key.
            mSettingCls(Me.GetType.Name.Replace("class", ""), Me.ActivityImportFormat & "-ActivityImportProvider", SettingValueType.Text) = value
        End Set
    End Property

    Public Property ActivityImportActivity As String
        Get
            Try
                ' This is keyed per format just like ActivityImportProvider, for example "CSV
                ' (Generic)-ActivityImportActivity", and it also defaults to "CSV (Generic)" when
                ' nothing is stored.
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), Me.ActivityImportFormat & "-ActivityImportActivity", SettingValueType.Text)
                If mTmpResult Is Nothing Then
                    mTmpResult = "CSV (Generic)"
                End If

                Return mTmpResult.ToString
            Catch ex As Exception
                Return "CSV (Generic)"
            End Try
        End Get
        Set(value As String)
            ' The same ordering rule applies as for the provider setter: the format in effect at
            ' write time chooses the key.
            mSettingCls(Me.GetType.Name.Replace("class", ""), Me.ActivityImportFormat & "-ActivityImportActivity", SettingValueType.Text) = value
        End Set
    End Property

    Public Property ExportFolderRP As String
        Get
            Try
                ' The RP export folder and format here, and the GC, Client and CC groups below,
                ' repeat the same pattern, each with its own key and the same defaults.
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "ExportFolderRP", SettingValueType.Text)
                If mTmpResult Is Nothing Then
                    mTmpResult = My.Computer.FileSystem.SpecialDirectories.MyDocuments
                End If

                Return mTmpResult.ToString
            Catch ex As Exception
                Return My.Computer.FileSystem.SpecialDirectories.MyDocuments
            End Try
        End Get
        Set(value As String)
            mSettingCls(Me.GetType.Name.Replace("class", ""), "ExportFolderRP", SettingValueType.Text) = value
        End Set
    End Property

    Public Property ExportFormatRP As String
        Get
            Try
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "ExportFormatRP", SettingValueType.Text)
                If mTmpResult Is Nothing Then
                    mTmpResult = "CSV (Generic)"
                End If

                Return mTmpResult.ToString
            Catch ex As Exception
                Return "CSV (Generic)"
            End Try
        End Get
        Set(value As String)
            mSettingCls(Me.GetType.Name.Replace("class", ""), "ExportFormatRP", SettingValueType.Text) = value
        End Set
    End Property

    Public Property TabIndexMain As Integer
        Get
            Try
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "TabIndexMain", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then
                    mTmpResult = 0
                End If

                ' CInt rounds a fractional number to the nearest integer with halves going to
                ' even, so 2.5 gives 2 and 3.5 gives 4. A value CInt cannot convert, such as
                ' non-numeric text, lands in the Catch and gives 0.
                Return CInt(mTmpResult)
            Catch ex As Exception
                Return 0
            End Try
        End Get
        Set(value As Integer)
            ' The index is written without a range check, and the getter returns whatever integer
            ' was stored.
            mSettingCls(Me.GetType.Name.Replace("class", ""), "TabIndexMain", SettingValueType.Numeric) = value
        End Set
    End Property

    Public Property IncludeInactiveRP As Boolean
        Get
            Try
                ' Flags are stored under the Numeric type although the property is Boolean.
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "IncludeInactiveRP", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then
                    mTmpResult = False
                End If

                ' CBool maps 0 to False and any other number to True, so a stored -1 and a stored
                ' 1 both read as True. An unconvertible value lands in the Catch and gives False.
                Return CBool(mTmpResult)
            Catch ex As Exception
                Return False
            End Try
        End Get
        Set(value As Boolean)
            ' The Boolean is handed to the store as is, so the getter depends on the store
            ' returning something CBool accepts.
            mSettingCls(Me.GetType.Name.Replace("class", ""), "IncludeInactiveRP", SettingValueType.Numeric) = value
        End Set
    End Property

    Public Property AutoOpenRP As Boolean
        Get
            Try
                ' AutoOpenRP and EmailOnlyRP follow IncludeInactiveRP exactly: Numeric type, CBool
                ' conversion, and False on Nothing or error.
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "AutoOpenRP", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then
                    mTmpResult = False
                End If

                Return CBool(mTmpResult)
            Catch ex As Exception
                Return False
            End Try
        End Get
        Set(value As Boolean)
            mSettingCls(Me.GetType.Name.Replace("class", ""), "AutoOpenRP", SettingValueType.Numeric) = value
        End Set
    End Property

    Public Property EmailOnlyRP As Boolean
        Get
            Try
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "EmailOnlyRP", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then
                    mTmpResult = False
                End If

                Return CBool(mTmpResult)
            Catch ex As Exception
                Return False
            End Try
        End Get
        Set(value As Boolean)
            mSettingCls(Me.GetType.Name.Replace("class", ""), "EmailOnlyRP", SettingValueType.Numeric) = value
        End Set
    End Property

    Public Property ExportFolderGC As String
        Get
            Try
                ' The GC group has the same folder, format and three flags as the RP group, under
                ' keys ending in GC, so a value set for one group never shows in another.
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "ExportFolderGC", SettingValueType.Text)
                If mTmpResult Is Nothing Then
                    mTmpResult = My.Computer.FileSystem.SpecialDirectories.MyDocuments
                End If

                Return mTmpResult.ToString
            Catch ex As Exception
                Return My.Computer.FileSystem.SpecialDirectories.MyDocuments
            End Try
        End Get
        Set(value As String)
            mSettingCls(Me.GetType.Name.Replace("class", ""), "ExportFolderGC", SettingValueType.Text) = value
        End Set
    End Property

    Public Property ExportFormatGC As String
        Get
            Try
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "ExportFormatGC", SettingValueType.Text)
                If mTmpResult Is Nothing Then
                    mTmpResult = "CSV (Generic)"
                End If

                Return mTmpResult.ToString
            Catch ex As Exception
                Return "CSV (Generic)"
            End Try
        End Get
        Set(value As String)
            mSettingCls(Me.GetType.Name.Replace("class", ""), "ExportFormatGC", SettingValueType.Text) = value
        End Set
    End Property

    Public Property IncludeInactiveGC As Boolean
        Get
            Try
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "IncludeInactiveGC", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then
                    mTmpResult = False
                End If

                Return CBool(mTmpResult)
            Catch ex As Exception
                Return False
            End Try
        End Get
        Set(value As Boolean)
            mSettingCls(Me.GetType.Name.Replace("class", ""), "IncludeInactiveGC", SettingValueType.Numeric) = value
        End Set
    End Property

    Public Property AutoOpenGC As Boolean
        Get
            Try
                ' Each GC flag reads its own key, such as "AutoOpenGC", so a stored RP flag has no
                ' effect here.
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "AutoOpenGC", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then
                    mTmpResult = False
                End If

                Return CBool(mTmpResult)
            Catch ex As Exception
                Return False
            End Try
        End Get
        Set(value As Boolean)
            mSettingCls(Me.GetType.Name.Replace("class", ""), "AutoOpenGC", SettingValueType.Numeric) = value
        End Set
    End Property

    Public Property EmailOnlyGC As Boolean
        Get
            Try
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "EmailOnlyGC", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then
                    mTmpResult = False
                End If

                Return CBool(mTmpResult)
            Catch ex As Exception
                Return False
            End Try
        End Get
        Set(value As Boolean)
            mSettingCls(Me.GetType.Name.Replace("class", ""), "EmailOnlyGC", SettingValueType.Numeric) = value
        End Set
    End Property

    Public Property ExportFolderClient As String
        Get
            Try
                ' The Client group has the same layout, and its key suffix is the full word
                ' Client, as in "ExportFolderClient".
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "ExportFolderClient", SettingValueType.Text)
                If mTmpResult Is Nothing Then
                    mTmpResult = My.Computer.FileSystem.SpecialDirectories.MyDocuments
                End If

                Return mTmpResult.ToString
            Catch ex As Exception
                Return My.Computer.FileSystem.SpecialDirectories.MyDocuments
            End Try
        End Get
        Set(value As String)
            mSettingCls(Me.GetType.Name.Replace("class", ""), "ExportFolderClient", SettingValueType.Text) = value
        End Set
    End Property

    Public Property ExportFormatClient As String
        Get
            Try
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "ExportFormatClient", SettingValueType.Text)
                If mTmpResult Is Nothing Then
                    mTmpResult = "CSV (Generic)"
                End If

                Return mTmpResult.ToString
            Catch ex As Exception
                Return "CSV (Generic)"
            End Try
        End Get
        Set(value As String)
            mSettingCls(Me.GetType.Name.Replace("class", ""), "ExportFormatClient", SettingValueType.Text) = value
        End Set
    End Property

    Public Property IncludeInactiveClient As Boolean
        Get
            Try
                ' A missing key and a bad value both read as False, so the getter cannot tell the
                ' caller whether a Client flag was ever saved.
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "IncludeInactiveClient", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then
                    mTmpResult = False
                End If

                Return CBool(mTmpResult)
            Catch ex As Exception
                Return False
            End Try
        End Get
        Set(value As Boolean)
            mSettingCls(Me.GetType.Name.Replace("class", ""), "IncludeInactiveClient", SettingValueType.Numeric) = value
        End Set
    End Property

    Public Property AutoOpenClient As Boolean
        Get
            Try
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "AutoOpenClient", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then
                    mTmpResult = False
                End If

                Return CBool(mTmpResult)
            Catch ex As Exception
                Return False
            End Try
        End Get
        Set(value As Boolean)
            mSettingCls(Me.GetType.Name.Replace("class", ""), "AutoOpenClient", SettingValueType.Numeric) = value
        End Set
    End Property

    Public Property EmailOnlyClient As Boolean
        Get
            Try
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "EmailOnlyClient", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then
                    mTmpResult = False
                End If

                Return CBool(mTmpResult)
            Catch ex As Exception
                Return False
            End Try
        End Get
        Set(value As Boolean)
            mSettingCls(Me.GetType.Name.Replace("class", ""), "EmailOnlyClient", SettingValueType.Numeric) = value
        End Set
    End Property

    Public Property ExportFolderCC As String
        Get
            Try
                ' The CC group is the last of the four. As in the others, its folder default is
                ' computed at read time, so an unset folder reads as Documents each time.
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "ExportFolderCC", SettingValueType.Text)
                If mTmpResult Is Nothing Then
                    mTmpResult = My.Computer.FileSystem.SpecialDirectories.MyDocuments
                End If

                Return mTmpResult.ToString
            Catch ex As Exception
                Return My.Computer.FileSystem.SpecialDirectories.MyDocuments
            End Try
        End Get
        Set(value As String)
            mSettingCls(Me.GetType.Name.Replace("class", ""), "ExportFolderCC", SettingValueType.Text) = value
        End Set
    End Property

    Public Property ExportFormatCC As String
        Get
            Try
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "ExportFormatCC", SettingValueType.Text)
                If mTmpResult Is Nothing Then
                    mTmpResult = "CSV (Generic)"
                End If

                Return mTmpResult.ToString
            Catch ex As Exception
                Return "CSV (Generic)"
            End Try
        End Get
        Set(value As String)
            ' The format is written as given, and the getter does not check it against known
            ' format names, so any text stored here is returned unchanged.
            mSettingCls(Me.GetType.Name.Replace("class", ""), "ExportFormatCC", SettingValueType.Text) = value
        End Set
    End Property

    Public Property IncludeInactiveCC As Boolean
        Get
            Try
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "IncludeInactiveCC", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then
                    mTmpResult = False
                End If

                Return CBool(mTmpResult)
            Catch ex As Exception
                Return False
            End Try
        End Get
        Set(value As Boolean)
            mSettingCls(Me.GetType.Name.Replace("class", ""), "IncludeInactiveCC", SettingValueType.Numeric) = value
        End Set
    End Property

    Public Property AutoOpenCC As Boolean
        Get
            Try
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "AutoOpenCC", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then
                    mTmpResult = False
                End If

                Return CBool(mTmpResult)
            Catch ex As Exception
                Return False
            End Try
        End Get
        Set(value As Boolean)
            mSettingCls(Me.GetType.Name.Replace("class", ""), "AutoOpenCC", SettingValueType.Numeric) = value
        End Set
    End Property

    Public Property EmailOnlyCC As Boolean
        Get
            Try
                ' The key is a literal string that matches the property name, as throughout this
                ' class, so renaming the property in code does not change the stored key unless
                ' the string is edited too.
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "EmailOnlyCC", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then
                    mTmpResult = False
                End If

                Return CBool(mTmpResult)
            Catch ex As Exception
                Return False
            End Try
        End Get
        Set(value As Boolean)
            ' Like every setter here, this one has no Try, so a failed write stops the caller
            ' instead of being absorbed as in the getters.
            mSettingCls(Me.GetType.Name.Replace("class", ""), "EmailOnlyCC", SettingValueType.Numeric) = value
        End Set
    End Property

End Class
