Imports Xunit

''' <summary>Job 1 (start), job 14 (unhandled error) and job 15 (Exit).</summary>
Public Class StartTests
    ''' <summary>Opens the main window as a new start of the program would, with no shared state left.</summary>
    Friend Shared Function StartMain() As frmMain
        ' The shared URLs and the XML flag are cleared so nothing from an earlier test carries
        ' over. Show then runs the form's start-up, which fills them again.
        KinderConnectProviderUrl = Nothing
        KinderConnectServiceUrl = Nothing
        AttendanceUploader.SaveXML = False
        Dim main As New frmMain()
        main.Show()
        Return main
    End Function

    <Fact> Public Sub StartLogsUserMachineAndVersions()
        Stubs.FreshDatabase()
        Using main = StartMain()
            Dim log = main.txtMainOutput.Text
            ' On failure, the message boxes shown explain why the window closed.
            Assert.True(main.Visible, Ui.ShownText())
            Assert.Contains("User: Jane Smith", log)
            Assert.Contains("Machine: " & Environment.MachineName, log)
            Assert.Contains("Program Version: " & GetType(frmMain).Assembly.GetName().Version.ToString(), log)
            Assert.Contains("Database Version: 21.3.1.0", log)
        End Using
    End Sub

    <Fact> Public Sub StartLookupsGiveTheirConnectionBack()
        Stubs.FreshDatabase()
        ' With a pool of one and a two-second timeout, the second round times out unless each
        ' lookup gave its connection back.
        Dim oneConnection = Stubs.ConnectionString & ";Max Pool Size=1;Connect Timeout=2"
        For round = 1 To 2
            Assert.Equal("jsmith", ExtraTracking.GetZalnevelUserName(1, oneConnection))
            Assert.NotEqual(0, ExtraTracking.GetBAMId(10, oneConnection))
        Next
    End Sub

    <Fact> Public Sub WrongCommandLineClosesTheWindow()
        ' The process is started once with no arguments and once with a database address on port 1
        ' and a non-numeric user id; either way it must exit within 30 seconds.
        For Each args In {"", """Data Source=127.0.0.1,1"" one 10"}
            Using p = Process.Start(New ProcessStartInfo("mono", $"""{IO.Path.Combine(Stubs.Root, "src/bin/Debug/net48/KinderConnect.exe")}"" {args}") With {.UseShellExecute = False})
                Assert.True(p.WaitForExit(30000), "still open with: " & args)
            End Using
        Next
    End Sub

    <Fact> Public Sub UnreachableDatabaseSaysSoAndCloses()
        Ui.Reset()
        Using main As New frmMain()
            ' The private connection string is replaced before Show, so start-up connects with it
            ' and gives up after the two-second timeout.
            Ui.SetField(main, "_connString", "Data Source=127.0.0.1,1;Initial Catalog=Zalnevel;User ID=kc;Password=kc;Connect Timeout=2")
            main.Show()
            Ui.Pump(Function() Ui.ShownText().Contains("KinderConnect Program: Unable to connect to database."))
            Assert.False(main.Visible)
        End Using
    End Sub

    <Fact> Public Sub UnknownUserSaysSoAndCloses()
        Stubs.FreshDatabase()
        Ui.Reset()
        Using main As New frmMain()
            ' User id 999 is set before Show, and the test expects the sample data to have no such
            ' user.
            Ui.SetField(main, "_userId", 999)
            main.Show()
            Assert.Contains("Unable to find the current user in the database.", Ui.ShownText())
            Assert.False(main.Visible)
        End Using
    End Sub

    <Fact> Public Sub UnhandledErrorShowsItsMessageAndEndsTheProgram()
        Ui.Reset()
        Dim app As New Global.KinderConnect.My.MyApplication()
        Dim e As New Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs(False, New InvalidOperationException("outer fault", New Exception("inner cause")))
        ' The private handler is called directly with an exception that wraps an inner one; the
        ' shown text must join both messages.
        Ui.CallPrivate(app, "MyApplication_UnhandledException", app, e)
        Assert.True(e.ExitApplication)
        Assert.Contains("outer fault" & vbCrLf & vbCrLf & "inner cause" & vbCrLf & vbCrLf & "To avoid an unable state the program must close!", Ui.ShownText())
    End Sub

    <Fact> Public Sub ExitClosesTheProgram()
        Stubs.FreshDatabase()
        Using main = StartMain()
            Ui.Click(main.btnExit)
            Assert.False(main.Visible)
        End Using
    End Sub
End Class
