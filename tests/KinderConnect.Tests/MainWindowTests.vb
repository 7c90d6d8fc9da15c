Imports System.IO
Imports Xunit

''' <summary>Jobs 7 to 11 and 13: the main window's own buttons and messages.</summary>
Public Class MainWindowTests
    ''' <summary>Ticks every school that has a provider id in Select Schools and presses OK.</summary>
    Private Shared Sub SelectAllSchools(main As frmMain)
        ' The handler is registered before the click because the dialog is modal: it runs while
        ' the click is still inside ShowDialog, and pressing OK there lets the click return.
        Ui.OnDialog(Of frmRegionsSchools)(
            Sub(f)
                f.chkAll.Checked = True
                f.btnExit.PerformClick()
            End Sub)
        Ui.Click(main.btnSelectSchool)
    End Sub

    ''' <summary>Process Attendance for the date range, answering Yes, until "All Done".</summary>
    Private Shared Sub ProcessAttendance(main As frmMain, first As Date, last As Date)
        ' The confirmation is answered in advance because the message box opens inside
        ' btnProcess's click handler, where the test could no longer reach it.
        Ui.Answer("Are you sure?", DialogResult.Yes)
        Ui.OnDialog(Of frmDatePicker)(
            Sub(f)
                f.DateStart = first
                f.DateEnd = last
                f.btnOK.PerformClick()
            End Sub)
        Ui.Click(main.btnProcess)
        ' Processing reports through the output box, and the test is only finished once the "All
        ' Done" line has appeared there.
        Ui.Pump(Function() main.txtMainOutput.Text.Contains("All Done"))
    End Sub

    <Fact> Public Sub SelectSchoolsShowsTheTickedSchoolsAndCancelKeepsTheEarlierChoice()
        Stubs.FreshDatabase() : Setup.Configure()
        Using main = StartTests.StartMain()
            SelectAllSchools(main)
            Assert.Equal("2 Schools Selected", main.lblCurrentlySelected.Text)
            Assert.Contains("North Campus", main.txtInfo.Text)
            Assert.Contains("South Campus", main.txtInfo.Text)
            Ui.OnDialog(Of frmRegionsSchools)(
                Sub(f)
                    f.Grid1.CurrentCell = f.Grid1.Rows(0).Cells("colDisplaySchool")
                    ' Space on the first row's cell unticks that school, so "all" must no longer
                    ' be checked. Cancel then has to discard the change, which leaves both schools
                    ' selected and Process still enabled.
                    Ui.CallPrivate(f, "Grid1_KeyDown", f.Grid1, New KeyEventArgs(Keys.Space))
                    Assert.False(f.chkAll.Checked)
                    f.btnCancel.PerformClick()
                End Sub)
            Ui.Click(main.btnSelectSchool)
            Assert.Equal(2, RegionSchoolList.Where(Function(s) s.Selected).Count())
            Assert.True(main.btnProcess.Enabled)
        End Using
    End Sub

    <Fact> Public Sub ProcessAttendanceUploadsSplitsAndReportsRejections()
        Stubs.FreshDatabase() : Stubs.EnsureService() : Setup.Configure()
        ' The service stub appends each accepted record to this file across runs, so the lines
        ' already there are counted and skipped, leaving only what this run sent.
        Dim before = If(File.Exists(Stubs.AttendanceFile), File.ReadAllLines(Stubs.AttendanceFile).Length, 0)
        Using main = StartTests.StartMain()
            SelectAllSchools(main)
            ProcessAttendance(main, #12/1/2026#, #12/3/2026#)
            Assert.True(main.btnExit.Enabled)
        End Using
        Dim sent = File.ReadAllLines(Stubs.AttendanceFile).Skip(before).ToArray()
        Assert.Equal(4, sent.Length)
        ' A punch from 22:00 on 2 December to 02:00 on 3 December is cut at midnight into
        ' 22:0:00–23:59:00 and 00:00:00–2:0:00. The unpadded times are compared exactly as the
        ' program builds them.
        Assert.Contains(sent, Function(l) l.Contains("""ChildID"":5001") AndAlso l.Contains("2026-12-02") AndAlso l.Contains("""TimeIn"":""22:0:00"",""TimeOut"":""23:59:00"""))
        Assert.Contains(sent, Function(l) l.Contains("""ChildID"":5001") AndAlso l.Contains("2026-12-03") AndAlso l.Contains("""TimeIn"":""00:00:00"",""TimeOut"":""2:0:00"""))
        ' ServiceData.Attendance rejects a whole upload with -17 when any child id is unknown to
        ' that agency and provider, and it accepts none of its records. So the school whose list
        ' holds 9999 adds no lines and gets no success event, and the four lines sent are North
        ' Campus's records.
        Assert.Contains("An invalid Child ID (9999) was found in the attendance List.", Ui.ShownText())
        Dim data As New DataSet()
        ' The event log is read from the stub database's data file, which holds the tables as a
        ' DataSet in XML.
        data.ReadXml(Stubs.DataFile)
        Dim events = data.Tables("G_EventLog").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("EventMessage"))).ToArray()
        Assert.Contains("Success for 2 persons having 4 attendance records at North Campus for Agency: County Child Care Agency.", events)
        Assert.DoesNotContain("Success for 1 persons having 1 attendance records at South Campus for Agency: County Child Care Agency.", events)
        Assert.Contains("Exported KinderConnect Information [jsmith]", events)
    End Sub

    <Fact> Public Sub ProcessAttendanceRefusesWhileTheSetupIsIncomplete()
        Stubs.FreshDatabase() : Setup.Configure()
        Using main = StartTests.StartMain()
            SelectAllSchools(main)
            ' Both schools' agency links are emptied after selection, so the first click stops at
            ' the association check. On the second click the links are still empty, yet the URL
            ' message is expected, so the service URL must be checked first.
            StoredProcedures.SaveAgencySchoolLinkRecords(10, New List(Of Integer))
            StoredProcedures.SaveAgencySchoolLinkRecords(20, New List(Of Integer))
            Ui.Click(main.btnProcess)
            KinderConnectServiceUrl = ""
            Ui.Click(main.btnProcess)
        End Using
        Assert.Contains("You must first configure your School-Agency associations", Ui.ShownText())
        Assert.Contains("You must first configure the KinderConnect Service URL", Ui.ShownText())
        ' Neither refusal may reach the confirmation question.
        Assert.DoesNotContain("Are you sure?", Ui.ShownText())
    End Sub

    <Fact> Public Sub PunchesAcrossTheEdgeOfTheRangeAreCutAtMidnight()
        Stubs.FreshDatabase()
        Dim persons, records As Integer
        ' Each one-day range returns one half of the punch that crosses midnight between 2 and 3
        ' December, because the punch is cut at the day boundary.
        Dim lateIn = StoredProcedures.GetAttendanceDataForSchool(10, 700100, 1, 101, #12/2/2026#, #12/2/2026#, persons, records, "p").AttendanceList.Single()
        Dim earlyOut = StoredProcedures.GetAttendanceDataForSchool(10, 700100, 1, 101, #12/3/2026#, #12/3/2026#, persons, records, "p").AttendanceList.Single()
        Assert.Equal({"2026-12-02", "22:0:00", "23:59:00"}, {lateIn.AttendanceDate, lateIn.TimeIn, lateIn.TimeOut})
        Assert.Equal({"2026-12-03", "00:00:00", "2:0:00"}, {earlyOut.AttendanceDate, earlyOut.TimeIn, earlyOut.TimeOut})
        ' A range with no attendance yields Nothing rather than an empty payload.
        Assert.Null(StoredProcedures.GetAttendanceDataForSchool(10, 700100, 1, 101, #12/10/2026#, #12/11/2026#, persons, records, "p"))
    End Sub

    <Fact> Public Sub HiddenButtonWritesTheLastPayloadToTheTempFolder()
        Stubs.FreshDatabase() : Stubs.EnsureService() : Setup.Configure()
        Dim saved = Path.Combine(Path.GetTempPath(), "KenderConnectXML.txt")
        ' The file is deleted first so that a copy left by an earlier run cannot pass the test;
        ' File.Delete does not throw when the file is absent.
        File.Delete(saved)
        Using main = StartTests.StartMain()
            ' The hidden button is pressed before processing, and the file read afterwards is the
            ' JSON of the last upload sent, which for 1 December is the one holding child 9999.
            Ui.Click(main.BtnHiddenSaveXML)
            SelectAllSchools(main)
            ProcessAttendance(main, #12/1/2026#, #12/1/2026#)
        End Using
        Dim payload = New Web.Script.Serialization.JavaScriptSerializer().Deserialize(Of UploadAttendancePayload)(File.ReadAllText(saved))
        Assert.Equal({700100, 1, 9999}, {payload.ProviderID, payload.AgencyID, payload.AttendanceList.Single().ChildID})
        Assert.Equal("Pass123", payload.Password)
    End Sub

    <Fact> Public Sub NotepadWritesTheLogBesideTheProgram()
        Stubs.FreshDatabase()
        ' The log is written next to the program, and the notepad stub only prints it.
        Dim log = Path.Combine(Application.StartupPath, "kc_Output.log")
        File.Delete(log)
        Using main = StartTests.StartMain()
            Ui.Click(main.btnNotepad)
        End Using
        Assert.Contains("User: Jane Smith" & Environment.NewLine & "Machine: ", File.ReadAllText(log))
        ' Opening the log must not show any message box.
        Assert.Equal("", Ui.ShownText())
    End Sub

    <Fact> Public Sub KinderConnectButtonAsksForTheProviderUrlFirst()
        Stubs.FreshDatabase()
        Using main = StartTests.StartMain()
            ' Without Setup.Configure no provider URL is stored, so the link button only shows the
            ' message.
            Ui.Click(main.BtnKinderConnectLink)
        End Using
        Assert.Contains("You must first configure the KinderConnect Provider URL", Ui.ShownText())
    End Sub

    <Fact> Public Sub HostLockCoversTheWindowAndUnlockRestoresIt()
        Stubs.FreshDatabase()
        Using main = StartTests.StartMain()
            Dim place = main.Location, cover As Drawing.Size
            ' An unlock before any lock leaves the window as it is.
            Ui.CallPrivate(main, "WndProc", Message.Create(main.Handle, 34640, IntPtr.Zero, IntPtr.Zero))
            ' The handler runs while the splash is shown modally from the lock message sent below,
            ' so the unlock it sends must close the splash before that WndProc call can return.
            Ui.OnDialog(Of LockScreenHelper.LockSplash)(
                Sub(splash)
                    cover = splash.Size
                    Ui.CallPrivate(main, "WndProc", Message.Create(main.Handle, 34640, IntPtr.Zero, IntPtr.Zero))
                End Sub)
            Ui.CallPrivate(main, "WndProc", Message.Create(main.Handle, 33360, IntPtr.Zero, IntPtr.Zero))
            Ui.Done()
            ' The cover must be 150 wider and 40 taller than the main window; for example, an
            ' 800×600 window gives a 950×640 splash. After the unlock, the window must be back
            ' where it started.
            Assert.Equal(New Drawing.Size(main.Width + 150, main.Height + 40), cover)
            Assert.Equal(place, main.Location)
        End Using
    End Sub
End Class
