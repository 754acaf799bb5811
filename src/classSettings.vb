''' <summary>
''' Holds the connection string and user ID. Each settings object is created on first read and the
''' same instance is reused afterwards.
''' </summary>
Public Class classSettings
    '----------------------------------------------------------------------------------------
    '   Cache needed vars
    '----------------------------------------------------------------------------------------
    Friend mConnectStr As String = ""
    Private mUserID As String = ""

    Private mGeneralCls As classSettingsGeneral = Nothing
    Private mBELNERENActivityWOCls As classSettingsBELNERENActivityWriteOff = Nothing

    '----------------------------------------------------------------------------------------
    '   Constructor 
    '       Simply sets the vars needed
    '----------------------------------------------------------------------------------------
    Public Sub New(ByVal ConnectStr As String, ByVal UserID As String)
        mConnectStr = ConnectStr
        mUserID = UserID
    End Sub

    '------------------------------------------------------------------------------------
    '   Name:           
    '           General
    '   Description:    Lets us use the classSettingsGeneral class
    '   Arguments:      Reload - tells us to whether to reload all options 
    '------------------------------------------------------------------------------------
    Public ReadOnly Property General(Optional ByVal Reload As Boolean = False) As classSettingsGeneral
        Get
            ' Reload = True discards the cached object and builds a new one from the stored
            ' connection string and user ID. Otherwise the first instance is returned every time.
            If mGeneralCls Is Nothing OrElse Reload = True Then
                mGeneralCls = New classSettingsGeneral(mConnectStr, mUserID)
            End If
            General = mGeneralCls
        End Get
    End Property

    '------------------------------------------------------------------------------------
    '   Name:           
    '           BELNERENActivityWO
    '   Description:    Lets us use the classSettingsBELNERENActivityWriteOff class
    '   Arguments:      Reload - tells us to whether to reload all options 
    '------------------------------------------------------------------------------------
    Public ReadOnly Property BELNERENActivityWO(Optional ByVal Reload As Boolean = False) As classSettingsBELNERENActivityWriteOff
        Get
            ' Same caching rule as General: built once, and rebuilt only when Reload is True.
            If mBELNERENActivityWOCls Is Nothing OrElse Reload = True Then
                mBELNERENActivityWOCls = New classSettingsBELNERENActivityWriteOff(mConnectStr, mUserID)
            End If
            BELNERENActivityWO = mBELNERENActivityWOCls
        End Get
    End Property


End Class
