' Reads the 'Pricing Type' preference once, during construction, through the shared gDBConnection
' and keeps it for PricingType.
Imports SeltaNia.MyUtils.MyODBC
Imports SeltaNia.MyUtils.DotNetUtils

Public Class classBELNERENSettings
    Private mPricingType As Integer = 0
    Public Sub New()
        Dim TmpCommand As odbc.OdbcCommand = Nothing
        Try
            gDBConnection.Open()
            TmpCommand = New odbc.OdbcCommand("Select SettingValue From Preference Where SettingName = 'Pricing Type'", gDBConnection)
            ' ExecuteScalar gives Nothing when no row matches, which Convert.ToInt32 turns into 0;
            ' Finally closes the connection on success or failure.
            mPricingType = Convert.ToInt32(TmpCommand.ExecuteScalar)
        Catch ex As Exception
            ex.Data.Add(ErrorDataTypes.ErrorLocation, ToString)
            Throw
        Finally
            DisposeObject(TmpCommand)
            CloseConn(gDBConnection, False)
        End Try

    End Sub

    Public ReadOnly Property PricingType As Integer
        Get
            Return mPricingType
        End Get
    End Property

End Class
