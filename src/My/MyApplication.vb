' Shows the message of any unhandled exception, and its inner exception's message if one exists,
' in an error box, then closes the application.
Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_UnhandledException(sender As Object, e As Global.Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            Dim message As String = e.Exception.Message
            If e.Exception.InnerException IsNot Nothing Then
                message = message & vbCrLf & vbCrLf & e.Exception.InnerException.Message
            End If
            message &= vbCrLf & vbCrLf & "To avoid an unable state the program must close!"
            MessageBox.Show(message, "Unhandled Exception", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            ' With ExitApplication set, the application framework ends the program once this
            ' handler returns, rather than letting it keep running.
            e.ExitApplication = True
        End Sub

    End Class
End Namespace
