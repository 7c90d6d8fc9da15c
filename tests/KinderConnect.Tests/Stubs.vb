Imports System.Data.SqlClient
Imports System.IO

''' <summary>
''' Test helper: runs the stand-ins from stubs/ under Mono. Each test that calls FreshDatabase gets
''' the database stand-in on a new copy of the sample data, on the port of this process's
''' connection string; the web service stand-in runs once for the whole run.
''' </summary>
Friend Module Stubs
    Friend ReadOnly Root As String = FindRoot()
    Friend ReadOnly ConnectionString As String = Environment.GetCommandLineArgs()(1)
    Friend ReadOnly DataFile As String = Path.Combine(Path.GetTempPath(), "kc-test-database.xml")
    Friend ReadOnly AttendanceFile As String = Path.Combine(Path.GetTempPath(), "kc-test-attendance.jsonl")
    Private _database, _service As Process

    Private Function FindRoot() As String
        Dim dir = AppDomain.CurrentDomain.BaseDirectory
        While Not Directory.Exists(Path.Combine(dir, "stubs"))
            dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Return dir
    End Function

    Private Sub Start(exe As String, args As String, readyText As String, ByRef started As Process)
        started = Process.Start(New ProcessStartInfo("mono", $"""{Path.Combine(Root, exe)}"" {args}") With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        Dim output = started.StandardOutput
        Dim line = output.ReadLine()
        While line IsNot Nothing AndAlso Not line.Contains(readyText)
            line = output.ReadLine()
        End While
        If line Is Nothing Then Throw New InvalidOperationException(exe & " did not start")
        Call New Threading.Thread(Sub() output.ReadToEnd()) With {.IsBackground = True}.Start()
    End Sub

    ''' <summary>Restarts the database stand-in on the data file as it is (keep) or on the sample.</summary>
    Friend Sub FreshDatabase(Optional keep As Boolean = False)
        Ui.Reset()
        StopProcess(_database)
        If Not keep Then File.Copy(Path.Combine(Root, "stubs/HostDatabase/sample-data.xml"), DataFile, True)
        Dim port = New SqlConnectionStringBuilder(ConnectionString).DataSource.Split(","c)(1)
        Start("stubs/HostDatabase/bin/Debug/net48/HostDatabase.exe", $"{port} ""{DataFile}""", "listening", _database)
        SqlConnection.ClearAllPools()
        DatabaseHelper.DatabaseConnection = ConnectionString
    End Sub

    Friend Sub EnsureService()
        If _service IsNot Nothing AndAlso Not _service.HasExited Then Return
        File.Delete(AttendanceFile)
        Dim dir = Path.Combine(Root, "stubs/KinderConnectService")
        Start("stubs/KinderConnectService/bin/Debug/net48/KinderConnectService.exe",
                         $"443 ""{dir}/sample-service.json"" ""{dir}/cert/server.pfx"" ""{AttendanceFile}""", "ready", _service)
    End Sub

    Private Sub StopProcess(p As Process)
        If p Is Nothing OrElse p.HasExited Then Return
        p.Kill()
        p.WaitForExit()
    End Sub

    Friend Sub StopAll()
        StopProcess(_database)
        StopProcess(_service)
    End Sub
End Module
