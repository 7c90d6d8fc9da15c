' Stand-in for the host's lock-screen helpers, used when the host locks and unlocks its windows;
' not the real library.
Imports System.Drawing
Imports System.Windows.Forms

Namespace LockScreenHelper

    ''' <summary>
    ''' Moves the program's open forms aside while the host is locked and puts them back afterwards.
    ''' </summary>
    Public Class FormIterate
        Private ReadOnly _formName As String
        Private ReadOnly _positions As New Dictionary(Of Form, Point)

        Public Sub New(formName As String)
            _formName = formName
        End Sub

        ''' <summary>
        ''' Moves every open form to the top left corner and returns the size that covers them all.
        ''' </summary>
        Public Function RepositionOpenForms() As Size
            Dim cover As New Size
            _positions.Clear()
            For Each f As Form In Application.OpenForms
                _positions(f) = f.Location
                f.Location = Point.Empty
                cover.Width = Math.Max(cover.Width, f.Width)
                cover.Height = Math.Max(cover.Height, f.Height)
            Next
            Return cover
        End Function

        Public Sub RestoreOpenFormPositions()
            For Each entry In _positions
                If Not entry.Key.IsDisposed Then entry.Key.Location = entry.Value
            Next
            _positions.Clear()
        End Sub
    End Class

    ''' <summary>
    ''' A plain cover shown modally over its parent while the host is locked.
    ''' </summary>
    Public Class LockSplash
        Inherits Form

        Public Sub New(parentForm As Form, size As Size)
            FormBorderStyle = FormBorderStyle.None
            ShowInTaskbar = False
            StartPosition = FormStartPosition.Manual
            Location = parentForm.Location
            Me.Size = size
            BackColor = SystemColors.ControlDark
            Controls.Add(New Label With {.Text = "Locked", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter})
        End Sub
    End Class

End Namespace
