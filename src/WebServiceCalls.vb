''' <summary>
''' Wraps three REST requests so that failures are reported on the main form rather than thrown.
''' Each request method clears the two shared flags, awaits the matching RESTService call, and on an
''' exception formats a message and passes it through OutputError, which uses Invoke to run
''' ErrStringToTextBox on the form's thread; that method sets the error flag and writes the text to
''' the output. setParentForm must be called before any failure occurs, and callers read
''' IsResultAnError and IsResultTimedOut after the await. Because the flags are shared, overlapping
''' calls overwrite each other's results.
''' </summary>
Friend NotInheritable Class WebServiceCalls

    Private Delegate Sub DelegateOutputErrString(ByVal s As String)

    Private Const FmtKCRspErr As String = "KinderConnect Returned: Response Code {0} Response Message {1}"
    Private Const ThrownExErr As String = "{0}: {1}" & vbCrLf & "InnerException: {2}"
    ''' <summary>
    ''' Compared exactly against WebException.Message, so a timeout is flagged only when the text
    ''' matches exactly.
    ''' </summary>
    Private Const TIME_OUT As String = "The operation has timed out"

    Private Shared _frmMain As Form

    ''' <summary>
    ''' One RESTService instance is shared by all three request methods.
    ''' </summary>
    Private Shared restService As New RESTService

    Private Shared OutputErrString As New DelegateOutputErrString(AddressOf ErrStringToTextBox)
    ''' <summary>
    ''' The error flag is set only in ErrStringToTextBox, on the form's thread, while the timeout
    ''' flag is set directly in the catch blocks.
    ''' </summary>
    Private Shared _isResultAnError, _isResultTimedOut As Boolean

    Public Shared Sub setParentForm(f As Form)
        _frmMain = f
    End Sub

    Public Shared Function IsResultAnError() As Boolean
        Return _isResultAnError
    End Function

    Public Shared Function IsResultTimedOut() As Boolean
        Return _isResultTimedOut
    End Function

    Private Shared Sub OutputError(ByVal errString As String)
        ' Invoke waits until the delegate finishes, so the error flag is already set when the
        ' catch block continues and the method returns.
        _frmMain.Invoke(OutputErrString, New Object() {errString})
    End Sub

    Private Shared Sub ErrStringToTextBox(ByVal s As String)
        _isResultAnError = True
        KinderConnectShared.OutputLine(s, KinderConnectShared.OutStyle.ErrBold)
    End Sub

    ''' <summary>
    ''' Returns Nothing when the request throws.
    ''' </summary>
    Friend Shared Async Function GetKinderConnectAgenciesListAsync(password As String) As Task(Of AgencyListResponse)
        _isResultAnError = False
        _isResultTimedOut = False

        Dim lastResponse As AgencyListResponse = Nothing

        Try
            lastResponse = Await restService.RequestProviderGroupAgencyList(password)
        Catch webExcptn As System.Net.WebException
            OutputError(String.Format(ThrownExErr, "WebException", webExcptn.Message, KinderConnectShared.GetInnerExceptionMessage(webExcptn)))
            If webExcptn.Message = TIME_OUT Then
                _isResultTimedOut = True
            End If
        Catch excptn As Exception
            OutputError(String.Format(ThrownExErr, "Exception", excptn.Message, KinderConnectShared.GetInnerExceptionMessage(excptn)))
        End Try
        Return lastResponse
    End Function

    Friend Shared Async Function GetKinderConnectChildID(agencyId As Integer, providerId As Integer, password As String, firstName As String, middleInitial As String, lastName As String, dob As Date) As Task(Of ChildIDResponse)
        ' Starts with a new instance, so a failed call returns an empty response instead of
        ' Nothing.
        Dim lastResponse As New ChildIDResponse

        _isResultAnError = False
        _isResultTimedOut = False

        Try
            lastResponse = Await restService.RequestChildIDList(agencyId, providerId, password, dob, firstName, middleInitial, lastName)
        Catch webExcptn As System.Net.WebException
            OutputError(String.Format(ThrownExErr, "WebException", webExcptn.Message, KinderConnectShared.GetInnerExceptionMessage(webExcptn)))
            If webExcptn.Message = TIME_OUT Then
                ' The response itself carries status 100 on a timeout, so callers can detect it
                ' without reading the shared flag.
                lastResponse.requestStatusID = 100
                _isResultTimedOut = True
            End If
        Catch excptn As Exception
            OutputError(String.Format(ThrownExErr, "Exception", excptn.Message, KinderConnectShared.GetInnerExceptionMessage(excptn)))
        End Try

        Return lastResponse
    End Function

    ''' <summary>
    ''' As with the agency list, returns Nothing when the request throws.
    ''' </summary>
    Friend Shared Async Function TransmitAttendanceAsync(ByVal attendList As String) As Task(Of UploadAttendanceResponse)
        _isResultAnError = False
        _isResultTimedOut = False

        Dim lastResponse As UploadAttendanceResponse = Nothing

        Try
            lastResponse = Await restService.TransmitAttendance(attendList)
        Catch webExcptn As System.Net.WebException
            OutputError(String.Format(ThrownExErr, "WebException", webExcptn.Message, KinderConnectShared.GetInnerExceptionMessage(webExcptn)))
            If webExcptn.Message = TIME_OUT Then
                _isResultTimedOut = True
            End If
        Catch excptn As Exception
            OutputError(String.Format(ThrownExErr, "Exception", excptn.Message, KinderConnectShared.GetInnerExceptionMessage(excptn)))
        End Try
        Return lastResponse
    End Function

End Class
