Imports System.Reflection

Public Class StartTests

    ''' <summary>
    ''' The Exchange module's activation check turns a code made for another key code away.
    ''' </summary>
    <Fact>
    Public Sub ActivationCheckRefusesAWrongCode()
        Dim Main As New SeltaNia.forMain
        Dim Validate As MethodInfo = GetType(SeltaNia.forMain).GetMethod("ValidateAddOnActivationCode", BindingFlags.NonPublic Or BindingFlags.Instance)
        Assert.False(CBool(Validate.Invoke(Main, New Object() {"", "506F8GZ00L4M526506U0VJ7K6", "ABCDEFGHIJKLMNOPQRSTUVWXY"})))
        Assert.False(CBool(Validate.Invoke(Main, New Object() {"", "506F8GZ00L4M526506U0VJ7K6", ""})))
    End Sub

End Class
