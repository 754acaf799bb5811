Imports System.IO
Imports System.Reflection
Imports SeltaNia
Imports SeltaNia.MyUtils

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test works on a fresh copy of the demo host database (stubs/hostdb.sql, made with sqlite3)
''' and logs on to it as forMain.Initialize does. It moves to the repository's root, where
''' stubs/odbcinst.ini finds the driver stand-in.
''' </summary>
Friend Module TestHost

    Friend Function Start(Optional ByVal UserID As String = "TestUser") As String
        While Not File.Exists("stubs/hostdb.sql")
            Directory.SetCurrentDirectory("..")
        End While
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "seltania-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        Dim Maker As Process = Process.Start(New ProcessStartInfo("sh", "-c ""sqlite3 '" & Folder & "/YPHMHCD.MDB' < stubs/hostdb.sql""") With {.UseShellExecute = False})
        Maker.WaitForExit()
        Assert.Equal(0, Maker.ExitCode)
        gUserID = UserID
        gBELNERENPath = Folder
        gBELNERENFile = "YPHMHCD.MDB"
        gBELNERENName = "Test"
        gActivated = False
        gDBConnection = Nothing
        Assert.True(MyODBC.LogOnServer(gDBConnection, "", gBELNERENPath & "\" & gBELNERENFile, "", "<database-password>", gConnectionString, Nothing, False, False))
        UpdateDB(gDBConnection, gUserID)
        gUser = New classUser(gDBConnection, gUserID, Nothing)
        gSettings = New classSettings(gConnectionString, gUserID)
        gBELNERENSettings = New classBELNERENSettings
        Return Folder
    End Function

    ''' <summary>
    ''' The first column of the first row that SqlStr selects from the test database, with Values
    ''' for its ? parameters in order.
    ''' </summary>
    Friend Function Scalar(ByVal SqlStr As String, ByVal ParamArray Values() As Object) As Object
        Using Conn As New Odbc.OdbcConnection(gConnectionString)
            Conn.Open()
            Dim Cmd As New Odbc.OdbcCommand(SqlStr, Conn)
            For Each Value As Object In Values
                Cmd.Parameters.AddWithValue("", Value)
            Next
            Return Cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' Shows Ctrl on a form, as forMain does, so that its handles and events exist.
    ''' </summary>
    Friend Function Host(ByVal Ctrl As Control) As Form
        Dim Frm As New Form With {.Size = New Drawing.Size(1100, 700)}
        Ctrl.Dock = DockStyle.Fill
        Frm.Controls.Add(Ctrl)
        Frm.Show()
        Application.DoEvents()
        Return Frm
    End Function

End Module

''' <summary>
''' Answers the program's modal dialogs while a test runs: each message box is recorded in
''' Messages and answered with MessageAnswer (Cancel closes it); an input box gets InputAnswer and OK.
''' </summary>
Friend Class Dialogs
    Implements IDisposable

    Friend ReadOnly Messages As New List(Of String)
    Friend InputAnswer As String = ""
    Friend MessageAnswer As DialogResult = DialogResult.Cancel
    ' Answers any other modal form (a lookup screen, say) when set.
    Friend OnForm As Action(Of Form) = Nothing
    Private WithEvents mTimer As New Timer With {.Interval = 100}

    Friend Sub New()
        mTimer.Start()
    End Sub

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs) Handles mTimer.Tick
        For Each Frm As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not Frm.Modal Then Continue For
            Dim Text As FieldInfo = Frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If Text IsNot Nothing Then
                Messages.Add(CStr(Text.GetValue(Frm)))
                Frm.DialogResult = MessageAnswer
            ElseIf OnForm IsNot Nothing Then
                OnForm(Frm)
            Else
                Dim Box As TextBox = Frm.Controls.OfType(Of TextBox)().FirstOrDefault()
                If Box IsNot Nothing Then Box.Text = InputAnswer
                Frm.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = "OK")?.PerformClick()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mTimer.Stop()
        mTimer.Dispose()
    End Sub

End Class
