''' <summary>
''' Per-user dashboard choices, stored in the section "UserBELNERENDashboardFinancial". The defaults are
''' "All", Clients and "Standard".
''' </summary>
Public Class classUserBELNERENDashboardFinancial

    Private mTmpResult As Object = Nothing
    Private mSettingCls As classSetting = Nothing
    Public Sub New(ByVal DBConString As String, ByVal User_ID As String)

        Try
            mSettingCls = New classSetting(DBConString, gTablePrefix & "User", User_ID)
        Catch ex As Exception
            Throw
        End Try

    End Sub

    Public Sub New(ByVal DBCon As Odbc.OdbcConnection, ByVal User_ID As String, Optional ByVal DBTrans As Odbc.OdbcTransaction = Nothing)

        Try
            mSettingCls = New classSetting(DBCon, gTablePrefix & "User", User_ID, DBTrans)
        Catch ex As Exception
            Throw
        End Try

    End Sub

    Public Property WhichDateOption As String
        Get
            Try
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "WhichDateOption", SettingValueType.Text)
                If mTmpResult Is Nothing Then
                    mTmpResult = "All"
                End If

                Return mTmpResult.ToString

            Catch ex As Exception
                Return "All"
            End Try
        End Get
        Set(value As String)
            mSettingCls(Me.GetType.Name.Replace("class", ""), "WhichDateOption", SettingValueType.Text) = value
        End Set
    End Property

    Public Property FinancialType As ucDashboard.FinancialTypes
        Get
            Try
                ' Stored as text holding the enum member name that the setter writes.
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "FinancialType", SettingValueType.Text)
                If mTmpResult Is Nothing Then
                    Return ucDashboard.FinancialTypes.Clients
                End If

                ' Enum.Parse ignores case and also accepts numeric text. A number outside the
                ' defined members passes through unchecked, while an unknown name throws and falls
                ' back to Clients. Renaming a member therefore resets saved choices to Clients.
                Return CType([Enum].Parse(GetType(ucDashboard.FinancialTypes), mTmpResult.ToString, True), ucDashboard.FinancialTypes)

            Catch ex As Exception
                Return ucDashboard.FinancialTypes.Clients
            End Try
        End Get
        Set(value As ucDashboard.FinancialTypes)
            ' Stores the member name, not its number, so reordering the enum keeps saved choices.
            mSettingCls(Me.GetType.Name.Replace("class", ""), "FinancialType", SettingValueType.Text) = value.ToString()
        End Set
    End Property

    Public Property AgingFormat As String
        Get
            Try
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "AgingFormat", SettingValueType.Text)
                If mTmpResult Is Nothing Then
                    mTmpResult = "Standard"
                End If


                Return mTmpResult.ToString

            Catch ex As Exception
                Return "Standard"
            End Try
        End Get
        Set(value As String)
            mSettingCls(Me.GetType.Name.Replace("class", ""), "AgingFormat", SettingValueType.Text) = value
        End Set
    End Property

End Class
