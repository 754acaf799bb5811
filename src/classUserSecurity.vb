' Reads and writes per-user options through a classSetting bound to the prefixed User table and
' one user ID. Either constructor only creates that object and rethrows any failure.
Imports System.Data.Odbc

Public Class classUserSecurity
    Private mSettingCls As classSetting = Nothing
    Private mTmpResult As Object = Nothing
    Private mAllowDDQuickAdd As String

    Public Sub New(ByVal DBConString As String, ByVal User_ID As String)
        Try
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

    Public Property AllowDDQuickAdd() As Boolean
        Get
            ' mAllowDDQuickAdd keeps the value for this instance, so the setting is read from
            ' storage only on the first Get after construction or a Set.
            If mAllowDDQuickAdd Is Nothing Then
                ' The section name is the type name without "class", e.g. classUserSecurity gives
                ' UserSecurity.
                mTmpResult = mSettingCls(Me.GetType.Name.Replace("class", ""), "AllowDDQuickAdd", SettingValueType.Numeric)
                If mTmpResult Is Nothing Then
                    ' A missing setting counts as allowed. The string field stores it as "True"
                    ' and converts back on return.
                    mAllowDDQuickAdd = True
                Else
                    mAllowDDQuickAdd = Convert.ToBoolean(mTmpResult)
                End If
            End If

            Return mAllowDDQuickAdd
        End Get
        Set(ByVal value As Boolean)
            ' Writes through the settings object's indexed property with the same section, key and
            ' value type as the getter.
            mSettingCls(Me.GetType.Name.Replace("class", ""), "AllowDDQuickAdd", SettingValueType.Numeric) = value
            ' Clearing the cached string makes the next Get read the stored value again.
            mAllowDDQuickAdd = Nothing
        End Set
    End Property

End Class
