Imports System.Data.Odbc
Imports SeltaNia.modDeclarations
Imports SeltaNia.MyUtils
Imports SeltaNia.modDatabase

''' <summary>
''' Hosts one of three utility panels chosen at start-up. Load takes the user, database folder,
''' file, display name and utility either from fixed debugger defaults or from five or six
''' command-line arguments. Initialize then connects, updates the schema, builds the shared user and
''' settings objects and docks the chosen control into splitMain's right panel. The left panel is
''' shown only for the exchange utility with an unactivated key, where butActivate checks a typed
''' code against that key and records the licence in the AddOn table. Closing saves the window size
''' and position to the user's customization.
''' </summary>
Public Class forMain
    Private mucExchange As ucSeltaNia = Nothing
    Private mucActivityWO As ucActivityWriteOff = Nothing
    Private mucDashboard As ucDashboard = Nothing
    ''' <summary>
    ''' Key that activation codes are checked against; set only by the debugger branch of Load or
    ''' from the fifth argument in Initialize.
    ''' </summary>
    Private mKeyCode As String = ""
    ''' <summary>
    ''' If this stays None, Initialize's Select Case matches no branch and no panel is loaded.
    ''' </summary>
    Private mUtilityType As UtilityType = UtilityType.None
    Enum UtilityType
        Exchange
        ActivityAdjustment
        Dashboard
        None
    End Enum
#Region "Constructors"
#End Region

#Region "My Events"
    Private Sub forMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            If Debugger.IsAttached = True Then
                gBELNERENPath = "C:\Program Files (x86)\CareManagerPro"
                gBELNERENName = "DemoTst"
                gBELNERENFile = "YPHMHCD.MDB"
                gUserID = "DemoUser"
                gActivated = True
                mKeyCode = "506F8-GZ00L-4M526-506U0-VJ7K6"
                mUtilityType = UtilityType.Exchange
            ElseIf My.Application.CommandLineArgs.Count = 6 Then
                gUserID = My.Application.CommandLineArgs(0)
                gBELNERENPath = My.Application.CommandLineArgs(1)
                gBELNERENFile = My.Application.CommandLineArgs(2)
                gBELNERENName = My.Application.CommandLineArgs(3)
                gActivated = True
                mUtilityType = CInt([Enum].Parse(GetType(UtilityType), My.Application.CommandLineArgs(5), True))
            ElseIf My.Application.CommandLineArgs.Count = 5 Then
                gUserID = My.Application.CommandLineArgs(0)
                gBELNERENPath = My.Application.CommandLineArgs(1)
                gBELNERENFile = My.Application.CommandLineArgs(2)
                gBELNERENName = My.Application.CommandLineArgs(3)
                gActivated = True
                mUtilityType = UtilityType.Exchange
            End If
            gCommonDocsFolder = SeltaNia.MyUtils.DotNetUtils.GetCommonDocsFolder("")
            If gUserID = "" Then
                MsgBox("Unable To Load Interface", MsgBoxStyle.Critical, gMsgTitle)
                Me.Close()
                Exit Sub
            End If
            ' Initialize rethrows, so its errors are shown by this Catch and the form closes.
            Initialize()
        Catch ex As Exception
            DisplayError(ex, True)
            Me.Close()
        End Try
    End Sub

    Private Sub forMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            With gUser
                ' Bounds are stored only when the form is not minimized, so the minimized position
                ' and size are never saved.
                If Me.WindowState <> FormWindowState.Minimized Then
                    ' gUser is still Nothing if Load closed early or the database connection
                    ' failed.
                    If Not gUser Is Nothing Then
                        gUser.Customization.FormSize(Me) = Me.Size
                        gUser.Customization.WindowX = Me.Location.X
                        gUser.Customization.WindowY = Me.Location.Y
                    End If
                End If
            End With
        Catch ex As Exception
            DisplayError(ex, True)
        End Try
    End Sub

#End Region

#Region "Custom Methods"
    Private Sub Initialize()
        Dim strTitleVersion As String = ""
        Try
            strTitleVersion = " (" & MyAssemblyVersion() & ")"
            ' On failure only the title changes; the user, settings and schema steps are skipped,
            ' but the Select Case below still loads the panel.
            If MyODBC.LogOnServer(gDBConnection, "", gBELNERENPath & "\" & gBELNERENFile, "", "<database-password>", gConnectionString, Nothing, False, False) = False Then
                strTitleVersion = strTitleVersion & " - Error Connecting To Database"
            Else
                strTitleVersion = strTitleVersion & " - " & gUserID & " Logged Onto " & gBELNERENName

                ' The schema update runs before the user and settings objects are built from the
                ' same connection.
                UpdateDB(gDBConnection, gUserID)
                gUser = New classUser(gDBConnection, gUserID, Nothing)
                gSettings = New classSettings(gConnectionString, gUserID)
                gBELNERENSettings = New classBELNERENSettings
                If Me.WindowState = FormWindowState.Normal Then
                    Me.Size = gUser.Customization.FormSize(Me)
                    ' Centred first, for a first start with no stored location; then Manual, as
                    ' Mono would centre the form again after Load.
                    Me.CenterToScreen()
                    Me.Location = New System.Drawing.Point(gUser.Customization.WindowX, gUser.Customization.WindowY)
                    Me.StartPosition = FormStartPosition.Manual
                End If
            End If
            Select Case mUtilityType
                Case UtilityType.Exchange
                    gMsgTitle = "BELNEREN Data Exchange"
                    Me.Text = "BELNEREN Data Exchange" & strTitleVersion
                    ' A fifth argument of "1" means already activated; any other value becomes the
                    ' key and clears gActivated. Under the debugger the key set in Load is kept
                    ' and the add-on counts as activated.
                    If Debugger.IsAttached = False AndAlso My.Application.CommandLineArgs(4) <> "1" Then
                        mKeyCode = My.Application.CommandLineArgs(4)
                        gActivated = False
                    End If
                    mucExchange = New ucSeltaNia
                    mucExchange.Dock = DockStyle.Fill
                    splitMain.Panel2.Controls.Add(mucExchange)
                    ' An activated add-on collapses the activation panel; an unactivated one
                    ' leaves it visible.
                    splitMain.Panel1Collapsed = gActivated
                    mucExchange.LoadData()
                Case UtilityType.ActivityAdjustment
                    gMsgTitle = "BELNEREN Activity Adjustment"
                    Me.Text = "BELNEREN Activity Adjustment" & strTitleVersion
                    mucActivityWO = New ucActivityWriteOff()
                    mucActivityWO.Dock = DockStyle.Fill
                    splitMain.Panel2.Controls.Add(mucActivityWO)
                    ' The other utilities never show the activation panel.
                    splitMain.Panel1Collapsed = True
                    mucActivityWO.LoadData()
                Case UtilityType.Dashboard
                    gMsgTitle = "BELNEREN Dashboard"
                    Me.Text = "BELNEREN Dashboard" & strTitleVersion
                    mucDashboard = New ucDashboard()
                    mucDashboard.Dock = DockStyle.Fill
                    splitMain.Panel2.Controls.Add(mucDashboard)
                    splitMain.Panel1Collapsed = True
                    mucDashboard.LoadData()
            End Select

        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Control Events"

    Private Sub butActivate_Click(sender As System.Object, e As System.EventArgs) Handles butActivate.Click
        Dim strActivation As String = ""
        Dim cmd As OdbcCommand = Nothing
        Dim strLicenseDate As String = ""
        Dim SQLInsert As String = ""
        Dim strTrialEndDate As String = ""
        Dim strSql As String = ""

        Try
            ' InputBox returns an empty string on Cancel, which fails validation; the ElseIf below
            ' then shows nothing.
            strActivation = InputBox("Please Enter Activiation Code", "Activating DataExchange")
            ' Dashes are removed from both codes so positions line up one to one: five groups of
            ' five become 25 characters.
            strActivation = strActivation.Replace("-", "")
            mKeyCode = mKeyCode.Replace("-", "")
            Dim ValidActivationCode As Boolean = ValidateAddOnActivationCode("", mKeyCode, strActivation)
            If ValidActivationCode = True Then
                ' The date is assembled from the same positions the validator checked: 8 and 11,
                ' then 2 and 5, then 14, 17, 20 and 23 for the year.
                strLicenseDate = Mid(strActivation, 8, 1) & Mid(strActivation, 11, 1) & "/" _
                    & Mid(strActivation, 2, 1) & Mid(strActivation, 5, 1) & "/" _
                    & Mid(strActivation, 14, 1) & Mid(strActivation, 17, 1) & Mid(strActivation, 20, 1) & Mid(strActivation, 23, 1)
                ' Position 24 set to "Y" marks a trial licence, which ends 14 days from today.
                If Mid(strActivation, 24, 1) = "Y" Then
                    strTrialEndDate = Now.AddDays(14).ToShortDateString
                    SQLInsert = "Insert Into AddOn (AddOnType, LicenseDate, UserCount, TrialEndDate, ActivationCode)" _
                        & " Values('DataExchange', '" & strLicenseDate & "', 1, '" & strTrialEndDate & "', ?)"
                Else
                    SQLInsert = "Insert Into AddOn (AddOnType, LicenseDate, UserCount, ActivationCode)" _
                        & " Values('DataExchange', '" & strLicenseDate & "', 1, ?)"
                End If
                ' UpdateDB closed the connection during Initialize, so it is reopened here; the
                ' Finally closes it again.
                gDBConnection.Open()
                ' The existing DataExchange row is deleted first so only one licence row remains.
                ' The same command is then reused for the insert, whose ? placeholder ODBC fills
                ' by position, not by parameter name.
                cmd = New OdbcCommand("Delete From AddOn Where AddOnType = 'DataExchange'", gDBConnection)
                cmd.ExecuteNonQuery()
                cmd.CommandText = SQLInsert
                cmd.Parameters.AddWithValue("@ActivationCode", strActivation)
                cmd.ExecuteNonQuery()
                gActivated = True
                splitMain.Panel1Collapsed = gActivated
                MsgBox("Thank you for Activating the BELNEREN Data Exchange Add-On", MsgBoxStyle.Information, gMsgTitle)
            ElseIf strActivation.Trim <> "" Then
                MsgBox("Invalid Activation Code", MsgBoxStyle.Information, gMsgTitle)
            End If
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            MyODBC.CloseConn(gDBConnection, False)
        End Try
    End Sub

    Private Function ValidateAddOnActivationCode(ByVal AddOn As String, ByVal KeyCode As String, ByVal ActivationCode As String) As Boolean
        On Error GoTo L0

        Dim intCnt As Integer
        ' Seven passes over intCnt = 1, 4, ... 19 check positions intCnt and intCnt+2. The first
        ' must be the key character minus one (key "F" needs "E"), with "A" wrapping to "9" and
        ' "0" to "Z". The second must be the key character plus one (key "7" needs "8"), with "Z"
        ' wrapping to "0" and "9" to "A".
        For intCnt = 1 To 21 Step 3
            If Mid(KeyCode, intCnt, 1) = "A" Then
                If Mid(ActivationCode, intCnt, 1) <> "9" Then Return False
            ElseIf Mid(KeyCode, intCnt, 1) = "0" Then
                If Mid(ActivationCode, intCnt, 1) <> "Z" Then Return False
            Else
                If Mid(ActivationCode, intCnt, 1) <> Chr(Asc(Mid(KeyCode, intCnt, 1)) - 1) Then Return False
            End If
            If Mid(KeyCode, intCnt + 2, 1) = "Z" Then
                If Mid(ActivationCode, intCnt + 2, 1) <> "0" Then Return False
            ElseIf Mid(KeyCode, intCnt + 2, 1) = "9" Then
                If Mid(ActivationCode, intCnt + 2, 1) <> "A" Then Return False
            Else
                If Mid(ActivationCode, intCnt + 2, 1) <> Chr(Asc(Mid(KeyCode, intCnt + 2, 1)) + 1) Then Return False
            End If
        Next
        Dim strDate As String = Mid(ActivationCode, 8, 1) & Mid(ActivationCode, 11, 1) & "/" _
            & Mid(ActivationCode, 2, 1) & Mid(ActivationCode, 5, 1) & "/" _
            & Mid(ActivationCode, 14, 1) & Mid(ActivationCode, 17, 1) & Mid(ActivationCode, 20, 1) & Mid(ActivationCode, 23, 1)
        ' IsDate parses in the current culture and guards the CDate calls below.
        If IsDate(strDate) = False Then Return False
        ' The code is accepted only within two days either side of the date it carries.
        If DateDiff(DateInterval.Day, CDate(strDate), Now) > 2 OrElse DateDiff(DateInterval.Day, CDate(strDate), Now) < -2 Then Return False
        ' The last of the 25 positions must hold 4.
        If Mid(ActivationCode, 25, 1) <> 4 Then Return False

        ValidateAddOnActivationCode = True
        Exit Function
' Any runtime error lands here and is raised again to the caller with this function's name
' prefixed to its message.
L0:
        Select Case Err.Number
            Case Else
                Err.Description = "Error In ValidateAddOnActivationCode" & vbNewLine & Err.Description
                Err.Raise(Err.Number, , Err.Description)
        End Select

        Resume
    End Function

#End Region


End Class
