Imports System.Reflection

''' <summary>
''' Test helper: answers the windows that the program opens. A watcher thread finds each new modal
''' window and hands the answer to the window's own thread with BeginInvoke, so it also runs inside
''' nested modal loops. Pump lets a test wait while messages are handled.
''' </summary>
Friend Module Ui
    ''' <summary>Every message box seen, as "caption: text".</summary>
    Private ReadOnly Shown As New List(Of String)
    Private ReadOnly _errors As New List(Of Exception)
    Private ReadOnly _steps As New List(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    Private ReadOnly _handled As New HashSet(Of Form)
    Private ReadOnly _waiting As New Dictionary(Of Form, DateTime)
    Private _watcher As Threading.Thread

    ''' <summary>Starts a test: forgets earlier steps, failures and message boxes.</summary>
    Friend Sub Reset()
        SyncLock _steps
            Shown.Clear() : _steps.Clear() : _handled.Clear() : _errors.Clear() : _waiting.Clear()
        End SyncLock
        If _watcher Is Nothing Then
            _watcher = New Threading.Thread(AddressOf Watch) With {.IsBackground = True}
            _watcher.Start()
        End If
    End Sub

    ''' <summary>Throws the first failure met inside a dialog step.</summary>
    Friend Sub Done()
        SyncLock _steps
            If _errors.Count > 0 Then Throw New Exception("In a dialog: " & _errors(0).Message, _errors(0))
        End SyncLock
    End Sub

    ''' <summary>Clicks a button of the program, then throws the first failure of the dialogs it opened.</summary>
    Friend Sub Click(button As Button)
        button.PerformClick()
        Done()
    End Sub

    ''' <summary>The next dialog of type T, once ready(form) holds, gets act(form).</summary>
    Friend Sub OnDialog(Of T As Form)(act As Action(Of T), Optional ready As Func(Of T, Boolean) = Nothing)
        SyncLock _steps
            _steps.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
            Function(f) TypeOf f Is T AndAlso (ready Is Nothing OrElse ready(DirectCast(f, T))),
            Sub(f) act(DirectCast(f, T))))
        End SyncLock
    End Sub

    ''' <summary>The next message box whose text holds part is answered with result.</summary>
    Friend Sub Answer(part As String, result As DialogResult)
        SyncLock _steps
            _steps.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
            Function(f) IsMessageBox(f) AndAlso MessageText(f).Contains(part),
            Sub(f) f.DialogResult = result))
        End SyncLock
    End Sub

    Friend Function ShownText() As String
        SyncLock _steps
            Return String.Join(Environment.NewLine, Shown)
        End SyncLock
    End Function

    Private Function IsMessageBox(f As Form) As Boolean
        Return f.GetType().Name = "MessageBoxForm"
    End Function

    ''' <summary>True once the form's Shown event was raised, that is once its Load has finished.</summary>
    Private Function IsShown(f As Form) As Boolean
        Return IsMessageBox(f) OrElse CBool(GetType(Form).GetField("shown_raised", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
    End Function

    Private Function MessageText(f As Form) As String
        Return f.Text & ": " & CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
    End Function

    Private Sub Watch()
        Do
            Threading.Thread.Sleep(50)
            Dim forms As Form()
            Try
                forms = Application.OpenForms.Cast(Of Form).ToArray()
            Catch ex As Exception
                Continue Do
            End Try
            For Each f In forms
                Dim act As Action(Of Form) = Nothing
                SyncLock _steps
                    If _handled.Contains(f) OrElse f.IsDisposed OrElse Not f.Visible OrElse Not f.Modal OrElse Not IsShown(f) Then Continue For
                    Dim stepIndex = _steps.FindIndex(Function(s) s.Key(f))
                    If IsMessageBox(f) Then
                        _handled.Add(f)
                        Shown.Add(MessageText(f))
                        act = Sub(box) box.DialogResult = DialogResult.OK
                    ElseIf stepIndex >= 0 Then
                        _handled.Add(f)
                    ElseIf Not _waiting.ContainsKey(f) Then
                        _waiting(f) = DateTime.Now
                    ElseIf DateTime.Now - _waiting(f) > TimeSpan.FromSeconds(60) Then
                        ' A window no step answers fails the test instead of hanging it.
                        _handled.Add(f)
                        _errors.Add(New TimeoutException(f.Name & " was left open"))
                        act = Sub(w) w.DialogResult = DialogResult.Cancel
                    End If
                    If stepIndex >= 0 Then
                        act = _steps(stepIndex).Value
                        _steps.RemoveAt(stepIndex)
                    End If
                End SyncLock
                If act IsNot Nothing Then f.BeginInvoke(New MethodInvoker(Sub() Run(act, f)))
            Next
        Loop
    End Sub

    Private Sub Run(act As Action(Of Form), f As Form)
        Try
            act(f)
        Catch ex As Exception
            SyncLock _steps
                _errors.Add(ex)
            End SyncLock
            If Not f.IsDisposed Then f.DialogResult = DialogResult.Cancel
        End Try
    End Sub

    ''' <summary>Opens the cell's editor and types a letter and a digit; True when only the digit gets in.</summary>
    Friend Function TakesDigitsOnly(grid As DataGridView, cell As DataGridViewCell) As Boolean
        grid.CurrentCell = cell
        grid.BeginEdit(True)
        Dim letter As New KeyPressEventArgs("x"c), digit As New KeyPressEventArgs("7"c)
        CallPrivate(grid.EditingControl, "OnKeyPress", letter)
        CallPrivate(grid.EditingControl, "OnKeyPress", digit)
        grid.CancelEdit()
        Return letter.Handled AndAlso Not digit.Handled
    End Function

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
            Ui.Done()
            If DateTime.Now > until Then Throw New TimeoutException("Waited in vain; message boxes: " & ShownText())
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub
End Module
