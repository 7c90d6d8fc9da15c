Imports System.Threading
Imports Xunit.Runners

''' <summary>
''' Runs this assembly's tests in this process, one at a time. The process is started the way the
''' host starts the program (connection string, user id, school id), so frmMain reads the same
''' command line. Ends with the line "N passed, N failed".
''' </summary>
Public Module TestMain
    Private ReadOnly _finished As New ManualResetEvent(False)
    Private _passed, _failed As Integer

    Public Function Main(args As String()) As Integer
        Using runner = AssemblyRunner.WithoutAppDomain(GetType(TestMain).Assembly.Location)
            runner.OnTestPassed =
                Sub(i)
                    Interlocked.Increment(_passed)
                    Console.WriteLine("PASS " & i.TestDisplayName)
                End Sub
            runner.OnTestFailed =
                Sub(i)
                    Interlocked.Increment(_failed)
                    Console.WriteLine("FAIL " & i.TestDisplayName & ": " & i.ExceptionMessage & Environment.NewLine & i.ExceptionStackTrace)
                End Sub
            runner.OnExecutionComplete = Sub(i) _finished.Set()
            Dim only = Environment.GetEnvironmentVariable("KC_TEST")
            If Not String.IsNullOrEmpty(only) Then runner.TestCaseFilter = Function(t) t.DisplayName.Contains(only)
            runner.Start(parallel:=False)
            _finished.WaitOne()
            While runner.Status <> AssemblyRunnerStatus.Idle : Thread.Sleep(100) : End While
        End Using
        Stubs.StopAll()
        Console.WriteLine($"{_passed} passed, {_failed} failed")
        Return If(_failed = 0 AndAlso _passed > 0, 0, 1)
    End Function
End Module
