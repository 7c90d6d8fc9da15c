Imports System.Reflection

''' <summary>
''' Test helper: answers the windows that the program opens, from a WinForms timer on the test's
''' thread (it keeps ticking inside modal loops), and pumps messages while a test waits.
''' </summary>
Friend Module Ui
    ''' <summary>Every message box seen, as "caption: text".</summary>
    Friend ReadOnly Shown As New List(Of String)
    Private ReadOnly _steps As New List(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    Private ReadOnly _handled As New HashSet(Of Form)
    Private _timer As Timer

    ''' <summary>Starts a test: forgets earlier steps and message boxes.</summary>
    Friend Sub Reset()
        If _timer IsNot Nothing Then _timer.Dispose()
        Shown.Clear() : _steps.Clear() : _handled.Clear()
        _timer = New Timer With {.Interval = 50}
        AddHandler _timer.Tick, AddressOf Tick
        _timer.Start()
    End Sub

    ''' <summary>The next dialog of type T, once ready(form) holds, gets act(form).</summary>
    Friend Sub OnDialog(Of T As Form)(act As Action(Of T), Optional ready As Func(Of T, Boolean) = Nothing)
        _steps.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
            Function(f) TypeOf f Is T AndAlso (ready Is Nothing OrElse ready(DirectCast(f, T))),
            Sub(f) act(DirectCast(f, T))))
    End Sub

    ''' <summary>The next message box whose text holds part is answered with result.</summary>
    Friend Sub Answer(part As String, result As DialogResult)
        _steps.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
            Function(f) IsMessageBox(f) AndAlso MessageText(f).Contains(part),
            Sub(f) f.DialogResult = result))
    End Sub

    Friend Function ShownText() As String
        Return String.Join(Environment.NewLine, Shown)
    End Function

    Private Function IsMessageBox(f As Form) As Boolean
        Return f.GetType().Name = "MessageBoxForm"
    End Function

    Private Function MessageText(f As Form) As String
        Return f.Text & ": " & CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
    End Function

    Private Sub Tick(sender As Object, e As EventArgs)
        Dim forms As Form()
        Try
            forms = Application.OpenForms.Cast(Of Form).ToArray()
        Catch ex As InvalidOperationException
            Return
        End Try
        For Each f In forms
            If _handled.Contains(f) OrElse Not f.Visible OrElse Not f.Modal Then Continue For
            Dim stepIndex = _steps.FindIndex(Function(s) s.Key(f))
            If IsMessageBox(f) Then
                _handled.Add(f)
                Shown.Add(MessageText(f))
                If stepIndex < 0 Then f.DialogResult = DialogResult.OK
            ElseIf stepIndex >= 0 Then
                _handled.Add(f)
            End If
            If stepIndex >= 0 Then
                Dim act = _steps(stepIndex).Value
                _steps.RemoveAt(stepIndex)
                act(f)
            End If
        Next
    End Sub

    ''' <summary>Sets a private field of the program's object, as its constructor would.</summary>
    Friend Sub SetField(target As Object, name As String, value As Object)
        target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(target, value)
    End Sub

    ''' <summary>Calls a non-public method of the program's object, as its event wiring would.</summary>
    Friend Function CallPrivate(target As Object, name As String, ParamArray args As Object()) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
    End Function

    ''' <summary>Pumps messages until done() holds; fails after the given seconds.</summary>
    Friend Sub Pump(done As Func(Of Boolean), Optional seconds As Integer = 60)
        Dim until = DateTime.Now.AddSeconds(seconds)
        While Not done()
            If DateTime.Now > until Then Throw New TimeoutException("Waited in vain; message boxes: " & ShownText())
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub
End Module
