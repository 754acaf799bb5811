Imports SeltaNia

Public Class StartTests

    ''' <summary>
    ''' A fresh host database gets the add-on's tables and version 1.14 at the first start; each
    ''' module's screen then loads its data from it.
    ''' </summary>
    <Fact>
    Public Sub FirstStartCreatesTablesAndEachModuleLoads()
        Using Answers As New Dialogs
            TestHost.Start()
            Assert.Equal(1L, CLng(TestHost.Scalar("Select Count(*) From NetDBVersion Where Version = 1.14")))
            Assert.True(CLng(TestHost.Scalar("Select Count(*) From NetCtrlSetupListView")) > 0)
            UpdateDB(gDBConnection, gUserID)
            Assert.Equal(1L, CLng(TestHost.Scalar("Select Count(*) From NetDBVersion")))

            Dim Exchange As New ucSeltaNia
            Using TestHost.Host(Exchange)
                Exchange.LoadData()
                Assert.Contains("DRLEE", Exchange.combImportActivityProvider.Items.Cast(Of String))
            End Using
            Dim WriteOff As New ucActivityWriteOff
            Using TestHost.Host(WriteOff)
                WriteOff.LoadData()
            End Using
            Dim Dashboard As New ucDashboard
            Using TestHost.Host(Dashboard)
                Dashboard.LoadData()
            End Using
            Assert.Empty(Answers.Messages)
        End Using
    End Sub

    ''' <summary>
    ''' The Exchange module's activation check turns a code made for another key code away, says
    ''' so, and writes nothing.
    ''' </summary>
    <Fact>
    Public Sub ActivateRefusesAWrongCode()
        Using Answers As New Dialogs
            TestHost.Start()
            Dim Main As New forMain
            GetType(forMain).GetField("mKeyCode", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Main, "506F8-GZ00L-4M526-506U0-VJ7K6")
            Answers.InputAnswer = "ABCDE-FGHIJ-KLMNO-PQRST-UVWXY"
            GetType(forMain).GetMethod("butActivate_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Main, {Main.butActivate, EventArgs.Empty})
            Assert.Equal({"Invalid Activation Code"}, Answers.Messages)
            Assert.False(gActivated)
            Assert.Equal(0L, CLng(TestHost.Scalar("Select Count(*) From AddOn Where AddOnType = 'DataExchange'")))
        End Using
    End Sub

    ''' <summary>
    ''' Closing the main window keeps no size while minimized, and closes quietly when the log-on
    ''' failed and there is no user.
    ''' </summary>
    <Fact>
    Public Sub CloseKeepsNoMinimizedSizeAndNeedsNoUser()
        Using Answers As New Dialogs
            TestHost.Start()
            Dim Closing As Reflection.MethodInfo = GetType(forMain).GetMethod("forMain_FormClosing", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim Main As New forMain With {.WindowState = FormWindowState.Minimized}
            Closing.Invoke(Main, {Main, New FormClosingEventArgs(CloseReason.UserClosing, False)})
            Assert.Equal(0L, CLng(TestHost.Scalar("Select Count(*) From NetUserSetting Where Name = 'forMain-Size'")))
            gUser = Nothing
            Main = New forMain
            Closing.Invoke(Main, {Main, New FormClosingEventArgs(CloseReason.UserClosing, False)})
            Assert.Empty(Answers.Messages)
        End Using
    End Sub

    ''' <summary>
    ''' A newer build registered by another product sharing the version table asks for no upgrade
    ''' and adds no error row.
    ''' </summary>
    <Fact>
    Public Sub AnotherProductsNewerBuildAsksForNoUpgrade()
        Using Answers As New Dialogs
            TestHost.Start()
            gDBConnection.Open()
            classEXEVersion.CreateTable(gDBConnection, "Net", Nothing)
            TestHost.Scalar("Insert Into NetEXEVersion (UniqueID, Application, ComputerName, Major, Minor, Revision, EnteredUserID) Values ('other', 'OtherProduct', 'PC', 99, 0, 0, 'Other')")
            Dim Ver As New classEXEVersion(gDBConnection, "Net")
            Ver.Add(gUserID)
            Ver.Add(gUserID)
            Assert.False(classEXEVersion.CheckForUpdate(gDBConnection, "Net", True))
            Assert.Equal(2L, CLng(TestHost.Scalar("Select Count(*) From NetEXEVersion")))
            Assert.Empty(Answers.Messages)
        End Using
    End Sub

End Class
