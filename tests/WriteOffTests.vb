Imports System.Reflection
Imports SeltaNia

''' <summary>
''' Activity Adjustment (ucActivityWriteOff) on the demo short calls (stubs/hostdb.sql), all made
''' 12 days before the database: Carla Diaz (3) at 9:00, 9:20, 9:30, 10:00 for 5, 4, 8 and 3
''' minutes, Ann Smith (1) once for 5, Bob Jones (2) once for 10 with part of the fee paid; each is
''' one unit of 15 minutes at 35.
''' </summary>
Public Class WriteOffTests

    Private Const Carla As String = "6f1d2c3b-0a4e-4b8f-9c21-0000000000"

    ''' <summary>
    ''' Shows the screen and loads the calls of that day at 15 minutes a unit, as a user picks them.
    ''' </summary>
    Private Shared Function ShowCalls(ByVal ClientID As String, Optional ByVal Days As Integer = 1) As ucActivityWriteOff
        Dim WriteOff As New ucActivityWriteOff
        TestHost.Host(WriteOff)
        WriteOff.LoadData()
        WriteOff.rbSelectDates.Checked = True
        WriteOff.ucdStart.DateValue = Now.AddDays(-12).ToShortDateString
        WriteOff.ucdEnd.DateValue = Now.AddDays(Days - 13).ToShortDateString
        WriteOff.tbActivityWORate.Text = "15"
        WriteOff.tbActivityWOClientFilter.Text = ClientID
        WriteOff.butRefresh.PerformClick()
        Return WriteOff
    End Function

    Private Shared Function Column(ByVal WriteOff As ucActivityWriteOff, ByVal Name As String) As String()
        Return WriteOff.lvActivity.Items.Cast(Of ListViewItem).Select(Function(i) If(Name = "Client", i.Text, i.SubItems(Name).Text)).ToArray()
    End Function

    ''' <summary>
    ''' Carla's calls: the preview joins 9:20 into 9:00 (9 minutes) and 10:00 into 9:30 (11), the
    ''' last group of the list too; the save writes them with the batch key and an audit row for
    ''' each changed field.
    ''' </summary>
    <Fact>
    Public Sub PreviewAndSaveJoinShortCallsWithTheirAuditTrail()
        Using Answers As New Dialogs
            TestHost.Start()
            Dim WriteOff As ucActivityWriteOff = ShowCalls("3")
            Using WriteOff.FindForm()
                Assert.Equal({"5", "4", "8", "3"}, Column(WriteOff, "Minutes"))
                WriteOff.butPreviewChanges.PerformClick()
                Assert.Equal({"9", "0", "11", "0"}, Column(WriteOff, "NewMinutes"))
                Assert.Equal({"$35.00", "0", "$35.00", "0"}, Column(WriteOff, "NewFee"))
                Answers.MessageAnswer = DialogResult.Yes
                WriteOff.butSaveChanges.PerformClick()
            End Using
            Assert.Equal({"Update Selected Activities?"}, Answers.Messages)
            Assert.Equal("1 9 35 35,0 0 0 0,1 11 35 35,0 0 0 0", TestHost.Scalar("Select group_concat(Units || ' ' || Minutes || ' ' || Fee || ' ' || Balance) From (Select * From ActivityLog Where GUID Between '" & Carla & "10' And '" & Carla & "13' Order By GUID)"))
            Assert.Equal("Minutes 8>11", TestHost.Scalar("Select group_concat(Field || ' ' || OriginalValue || '>' || NewValue) From AuditLog Where OwnerGUID = '" & Carla & "12' And Field <> 'ImportBatchKey'"))
            Assert.Equal("Minutes 3>0,Fee 35>0,Balance 35>0,Units 1>0", TestHost.Scalar("Select group_concat(Field || ' ' || OriginalValue || '>' || NewValue) From AuditLog Where OwnerGUID = '" & Carla & "13' And Field <> 'ImportBatchKey'"))
            Assert.Equal(4L, CLng(TestHost.Scalar("Select Count(*) From AuditLog Inner Join ActivityLog On ActivityLog.GUID = AuditLog.OwnerGUID Where Field = 'ImportBatchKey' And NewValue = ImportBatchKey And EnteredUserID = 'TestUser'")))
            Assert.Equal(14L, CLng(TestHost.Scalar("Select Count(*) From AuditLog")))
        End Using
    End Sub

    ''' <summary>
    ''' A call whose fee is not its balance (Bob's) comes unchecked and red, and checking it is
    ''' undone; the short calls come checked.
    ''' </summary>
    <Fact>
    Public Sub LoadChecksOnlyShortCallsWhoseFeeIsStillOwed()
        Using Answers As New Dialogs
            TestHost.Start()
            Dim WriteOff As ucActivityWriteOff = ShowCalls("")
            Using WriteOff.FindForm()
                Assert.Equal({"Diaz, Carla(3)", "Diaz, Carla(3)", "Diaz, Carla(3)", "Diaz, Carla(3)", "Jones, Bob(2)", "Smith, Ann(1)"}, Column(WriteOff, "Client"))
                Assert.Equal({True, True, True, True, False, True}, WriteOff.lvActivity.Items.Cast(Of ListViewItem).Select(Function(i) i.Checked).ToArray())
                Dim Bob As ListViewItem = WriteOff.lvActivity.Items(4)
                Assert.Equal(Drawing.Color.Red, Bob.ForeColor)
                Bob.Checked = True
                Assert.False(Bob.Checked)
            End Using
            Assert.Empty(Answers.Messages)
        End Using
    End Sub

    ''' <summary>
    ''' A call started the timespan or more after its group's first call, a call of another client,
    ''' and a call at a higher price each start a new group.
    ''' </summary>
    <Fact>
    Public Sub PreviewStartsANewGroupAfterTheTimespanForAnotherClientOrAHigherPrice()
        Using Answers As New Dialogs
            TestHost.Start()
            Dim WriteOff As ucActivityWriteOff = ShowCalls("")
            Using WriteOff.FindForm()
                WriteOff.tbActivityWOMins.Text = "25"
                WriteOff.butPreviewChanges.PerformClick()
                Assert.Equal({"9", "0", "", "", "", ""}, Column(WriteOff, "NewMinutes"))

                TestHost.Scalar("Update ActivityLog Set Price = 40 Where GUID = '" & Carla & "11'")
                WriteOff.tbActivityWOMins.Text = "120"
                WriteOff.butRefresh.PerformClick()
                WriteOff.butPreviewChanges.PerformClick()
                Assert.Equal({"", "15", "0", "0", "", ""}, Column(WriteOff, "NewMinutes"))
            End Using
            Assert.Empty(Answers.Messages)
        End Using
    End Sub

    ''' <summary>
    ''' Beside the demo calls, on the next day: Ann at 8:00, 8:30, 9:10, 9:40 (6, 5, 7, 3 minutes), Carla
    ''' at 10:00, 10:10, 10:20 (5, 5, 4) and six full hours of Bob's, 19 rows in all. Each client's
    ''' calls stay in date and start-time order, so the preview joins each into the earlier one.
    ''' </summary>
    <Fact>
    Public Sub PreviewOfMoreThanSixteenRowsJoinsEachClientsCallsInTimeOrder()
        Using Answers As New Dialogs
            TestHost.Start()
            For Each DemoCall As String In {"20 1 08:00 6", "21 1 08:30 5", "22 1 09:10 7", "23 1 09:40 3", "24 3 10:00 5", "25 3 10:10 5", "26 3 10:20 4",
                                            "27 2 13:00 60", "28 2 14:00 60", "29 2 15:00 60", "30 2 16:00 60", "31 2 17:00 60", "32 2 18:00 60"}
                Dim Fields() As String = DemoCall.Split(" "c)
                TestHost.Scalar("Insert Into ActivityLog (GUID, PeopleID, CareProviderID, ActivityID, ActivityDate, ActivityStarted, Units, Rate, Minutes, Price, Fee, Balance, Active) " &
                                "Values (?, ?, 'DRLEE', '90834', ?, ?, 1, 15, ?, 35, 35, 35, 1)", Carla & Fields(0), CInt(Fields(1)),
                                Now.AddDays(-11).ToString("yyyy-MM-dd 00:00:00.000"), "1899-12-30 " & Fields(2) & ":00.000", CInt(Fields(3)))
            Next
            Dim WriteOff As ucActivityWriteOff = ShowCalls("", 2)
            Using WriteOff.FindForm()
                Assert.Equal(19, WriteOff.lvActivity.Items.Count)
                WriteOff.butPreviewChanges.PerformClick()
                Dim Rows() As String = WriteOff.lvActivity.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems("ActivityStarted").Text & " " & i.SubItems("NewMinutes").Text).ToArray()
                Assert.Equal({"09:00 9", "09:20 0", "09:30 11", "10:00 0", "10:00 14", "10:10 0", "10:20 0"}, Rows.Take(7))
                Assert.Equal({"11:00 ", "08:00 11", "08:30 0", "09:10 10", "09:40 0"}, Rows.Skip(14))
            End Using
            Assert.Empty(Answers.Messages)
        End Using
    End Sub

    ''' <summary>
    ''' Nothing checked, a save answered No, or an empty minutes per unit: the screen says so and
    ''' writes nothing.
    ''' </summary>
    <Fact>
    Public Sub MistakesAreRefusedAndNothingIsWritten()
        Using Answers As New Dialogs
            TestHost.Start()
            Dim WriteOff As ucActivityWriteOff = ShowCalls("1")
            Using WriteOff.FindForm()
                WriteOff.lvActivity.Items(0).Checked = False
                WriteOff.butPreviewChanges.PerformClick()
                WriteOff.butSaveChanges.PerformClick()
                Assert.Equal({"No Activities Checked For Updating", "No Activities Checked For Updating"}, Answers.Messages)

                WriteOff.tbActivityWOClientFilter.Text = "3"
                WriteOff.butRefresh.PerformClick()
                WriteOff.butPreviewChanges.PerformClick()
                Answers.MessageAnswer = DialogResult.No
                WriteOff.butSaveChanges.PerformClick()
                Assert.Equal("Update Selected Activities?", Answers.Messages(2))

                WriteOff.tbActivityWORate.Text = ""
                WriteOff.butRefresh.PerformClick()
                Assert.Contains("Conversion from string """" to type 'Integer' is not valid", Answers.Messages(3))
                Assert.Empty(WriteOff.lvActivity.Items)
            End Using
            Assert.Equal(4, Answers.Messages.Count)
            Assert.Equal(0L, CLng(TestHost.Scalar("Select Count(*) From AuditLog")))
            Assert.Equal(0L, CLng(TestHost.Scalar("Select Count(*) From ActivityLog Where ImportBatchKey Is Not Null")))
        End Using
    End Sub

    ''' <summary>
    ''' Last Month and This Month fill the dates with the first and last day of that month; a typed
    ''' client ID shows the client's name, an unknown one empties the filter.
    ''' </summary>
    <Fact>
    Public Sub DateOptionsFillTheMonthAndATypedClientIsLookedUp()
        Using Answers As New Dialogs
            TestHost.Start()
            Dim WriteOff As New ucActivityWriteOff
            Using TestHost.Host(WriteOff)
                Dim First As Date = Today.AddDays(1 - Today.Day)
                WriteOff.rbThisMonth.Checked = True
                Assert.Equal(First.ToString("MM/dd/yyyy") & " " & First.AddMonths(1).AddDays(-1).ToString("MM/dd/yyyy"), WriteOff.ucdStart.DateValue & " " & WriteOff.ucdEnd.DateValue)
                WriteOff.rbLastMonth.Checked = True
                Assert.Equal(First.AddMonths(-1).ToString("MM/dd/yyyy") & " " & First.AddDays(-1).ToString("MM/dd/yyyy"), WriteOff.ucdStart.DateValue & " " & WriteOff.ucdEnd.DateValue)

                Dim Validating As MethodInfo = GetType(ucActivityWriteOff).GetMethod("tbActivityWOClientFilter_Validating", BindingFlags.NonPublic Or BindingFlags.Instance)
                WriteOff.tbActivityWOClientFilter.Text = "3"
                Validating.Invoke(WriteOff, {WriteOff.tbActivityWOClientFilter, New ComponentModel.CancelEventArgs})
                Assert.Equal("Carla Diaz", WriteOff.labImportActivityClient.Text)
                WriteOff.tbActivityWOClientFilter.Text = "99"
                Validating.Invoke(WriteOff, {WriteOff.tbActivityWOClientFilter, New ComponentModel.CancelEventArgs})
                Assert.Equal("", WriteOff.tbActivityWOClientFilter.Text & WriteOff.labImportActivityClient.Text)
            End Using
            Assert.Empty(Answers.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub HelpExplainsTheMergeRules()
        Using Answers As New Dialogs
            TestHost.Start()
            Dim WriteOff As New ucActivityWriteOff
            Using TestHost.Host(WriteOff)
                CType(WriteOff.Controls.Find("butAdjustActivityHelp", True)(0), Button).PerformClick()
            End Using
            Assert.Contains("Rules For Determining Merging", Assert.Single(Answers.Messages))
        End Using
    End Sub

    ''' <summary>
    ''' Logs on as forMain does for another user of the same database.
    ''' </summary>
    Private Shared Sub LogOn(ByVal UserID As String)
        gUserID = UserID
        Using Main As New forMain
            GetType(forMain).GetMethod("Initialize", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Main, Nothing)
        End Using
    End Sub

    Private Shared Function Choices(ByVal WriteOff As ucActivityWriteOff) As String
        Return WriteOff.splitImportActivityProcess.Panel1.Controls.OfType(Of RadioButton).First(Function(r) r.Checked).Name & " " &
            WriteOff.tbActivityWORate.Text & " " & WriteOff.tbActivityWOMins.Text & " " & WriteOff.lvActivity.Columns(0).Width
    End Function

    ''' <summary>
    ''' The date option, minutes per unit, timespan and column widths one user picks are his on the
    ''' next start; another user starts from the defaults and keeps his own.
    ''' </summary>
    <Fact>
    Public Sub ChoicesAndColumnLayoutAreKeptPerUser()
        Using Answers As New Dialogs
            TestHost.Start("Ann")
            Dim WriteOff As New ucActivityWriteOff
            Dim Frm As Form = TestHost.Host(WriteOff)
            WriteOff.LoadData()
            WriteOff.rbThisMonth.Checked = True
            WriteOff.tbActivityWORate.Text = "15"
            WriteOff.tbActivityWOMins.Text = "90"
            WriteOff.lvActivity.Columns(0).Width = 200
            Frm.Close()

            LogOn("Bob")
            WriteOff = New ucActivityWriteOff
            Using TestHost.Host(WriteOff)
                Assert.Equal("rbLastMonth 6 120 130", Choices(WriteOff))
                WriteOff.tbActivityWORate.Text = "10"
            End Using

            LogOn("Ann")
            WriteOff = New ucActivityWriteOff
            Using TestHost.Host(WriteOff)
                Assert.Equal("rbThisMonth 15 90 200", Choices(WriteOff))
            End Using
            Assert.Empty(Answers.Messages)
        End Using
    End Sub

    ''' <summary>
    ''' Under a day-first culture the date range still selects the day it names: Carla's calls moved
    ''' to 4 March 2024 are found from "04/03/2024" to "04/03/2024", by the list and by the log.
    ''' </summary>
    <Fact>
    Public Sub DateRangeUnderADayFirstCultureSelectsThatDay()
        TestHost.Start()
        TestHost.Scalar("Update ActivityLog Set ActivityDate = '2024-03-04 00:00:00.000' Where GUID Between '" & Carla & "10' And '" & Carla & "13'")
        Dim Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Try
            Dim List As New classActivityLog_List(gDBConnection)
            List.Load("04/03/2024", "04/03/2024", "3", 15)
            Dim Log As New classActivityLog(gDBConnection)
            Log.Load("04/03/2024", "04/03/2024", "3")
            Assert.Equal({4L, 4L}, {List.Count, Log.Count})
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Culture
        End Try
    End Sub

End Class
