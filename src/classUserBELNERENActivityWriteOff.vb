''' <summary>
''' Per-user write-off activity settings, stored in the section "UserBELNERENActivityWriteOff".
''' </summary>
Public Class classUserBELNERENActivityWriteOff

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
                ' The dashboard class uses the same key, but the section taken from the type name
                ' keeps the two values apart.
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "WhichDateOption", SettingValueType.Text)
                If mTmpResult Is Nothing Then
                    ' Used when nothing is saved yet.
                    mTmpResult = "rbLastMonth"
                End If


                Return mTmpResult.ToString

            Catch ex As Exception
                Return "rbLastMonth"
            End Try
        End Get
        Set(value As String)
            mSettingCls(Me.GetType.Name.Replace("class", ""), "WhichDateOption", SettingValueType.Text) = value
        End Set
    End Property

End Class
