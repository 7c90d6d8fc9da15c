' Uploads attendance for each selected school to a web service on a background thread and reports
' progress to the main form. UploadAllAsync walks RegionSchoolList and gets each school's provider
' ID and linked agencies from the three dictionaries given to the constructor. For each agency it
' fetches a payload through StoredProcedures, serializes it to JSON and sends it with
' WebServiceCalls. Progress lines go through OutputString, which passes them to the form's thread
' with Invoke, and the AllDone event is raised the same way when the loop ends or fails.
' StartUploading starts the run; the constructor only stores settings.
Imports System.Net.Http
Imports KinderConnect.KinderConnectShared
Imports System.IO
Imports System.Web
Imports System.Windows.Forms
Imports System.Threading
Imports System.Web.Script.Serialization

''' <summary>
''' One instance holds one run's settings; each call to StartUploading starts another thread over
''' the same settings and replaces _workThread.
''' </summary>
Friend NotInheritable Class AttendanceUploader
    ''' <summary>
    ''' Set by ErrStringToTextBox whenever an ErrBold line is written; nothing in this class resets
    ''' it, so once True it stays True for the life of the instance.
    ''' </summary>
    Private _isResultAnError As Boolean
    Private _frmMain As frmMain
    ''' <summary>
    ''' Passed unchanged to GetAttendanceDataForSchool for every school and agency in the run.
    ''' </summary>
    Private _password As String = String.Empty
    ''' <summary>
    ''' _dateStart and _dateEnd bound the attendance fetched for every agency, and the no-data
    ''' message refers to this range.
    ''' </summary>
    Private _dateStart As Date
    Private _dateEnd As Date
    ''' <summary>
    ''' Keyed by school ID as text (SchoolID.ToString); the record's Data1 holds the provider ID as
    ''' text and is converted with CInt, which throws on non-numeric text and ends the whole run.
    ''' </summary>
    Private _dictionaryOfProviderID As Dictionary(Of String, ExtrasDataRecord)
    ''' <summary>
    ''' Only the values are read: each record's SchoolId ties it to a school, and its Data1 is both
    ''' the key into the configured-agency dictionary and, through CInt, the agency ID passed to the
    ''' fetch.
    ''' </summary>
    Private _dictionaryOfAgencySchoolLinks As Dictionary(Of String, ExtrasDataRecord)
    ''' <summary>
    ''' Keyed by the agency key taken from a link record; a key missing here makes Item throw
    ''' KeyNotFoundException, which ends the whole run.
    ''' </summary>
    Private _dictionaryOfConfiguredAgencies As Dictionary(Of String, ExtrasDataRecord)
    Private _isLoading As Boolean
    Private _workThread As Thread

    ''' <summary>
    ''' Shared, so one setting applies to every instance. When True, each agency's payload is
    ''' written as JSON text to one fixed file in the temp folder, and FileMode.Create truncates
    ''' that file, leaving only the last agency's payload.
    ''' </summary>
    Public Shared SaveXML As Boolean  'Static, Session property

    Public Event AllDone()

    ''' <summary>
    ''' Stores references only, so the dictionaries are not copied. The loop therefore sees later
    ''' changes to them, and changing the link dictionary while its Keys are enumerated throws
    ''' InvalidOperationException.
    ''' </summary>
    Public Sub New(frm As frmMain, password As String, dateStart As Date, dateEnd As Date, dictionaryOfProviderID As Dictionary(Of String, ExtrasDataRecord), dictionaryOfAgencySchoolLinks As Dictionary(Of String, ExtrasDataRecord), dictionaryOfConfiguredAgencies As Dictionary(Of String, ExtrasDataRecord))
        _frmMain = frm
        _password = password
        _dateStart = dateStart
        _dateEnd = dateEnd
        _dictionaryOfProviderID = dictionaryOfProviderID
        _dictionaryOfAgencySchoolLinks = dictionaryOfAgencySchoolLinks
        _dictionaryOfConfiguredAgencies = dictionaryOfConfiguredAgencies
    End Sub

    ''' <summary>
    ''' Returns at once; the run happens on _workThread, and callers learn that it has ended only
    ''' through AllDone.
    ''' </summary>
    Public Sub StartUploading()
        _workThread = New Thread(AddressOf UploadAllAsync)
        _workThread.Start()
    End Sub

    ''' <summary>
    ''' Called through the form's Invoke so that AllDone handlers run on the form's thread.
    ''' </summary>
    Private Sub RaiseAllDoneEvent()
        RaiseEvent AllDone()
    End Sub

    ''' <summary>
    ''' Its signature matches ErrStringToTextBox so it can be passed to Control.Invoke together with
    ''' its two arguments.
    ''' </summary>
    Private Delegate Sub DelegateOutputErrString(ByVal s As String, ByVal style As OutStyle)

    ''' <summary>
    ''' Built once per instance and reused for every output line.
    ''' </summary>
    Private delOutputString As New DelegateOutputErrString(AddressOf ErrStringToTextBox)

    ''' <summary>
    ''' Control.Invoke is synchronous, so the worker waits here until the form has handled the line,
    ''' and lines appear in the order they were produced.
    ''' </summary>
    Private Sub OutputString(ByVal errString As String, style As OutStyle)
        _frmMain.Invoke(delOutputString, errString, style)
    End Sub

    ''' <summary>
    ''' Runs on the form's thread; the ErrBold style also flags the run as having an error before
    ''' OutputLine writes the text.
    ''' </summary>
    Private Sub ErrStringToTextBox(ByVal s As String, ByVal style As OutStyle)
        Select Case style
            Case OutStyle.ErrBold
                _isResultAnError = True
            Case Else
        End Select

        OutputLine(s, style)
    End Sub

    ''' <summary>
    ''' Runs the whole upload. An exception not caught inside skips the remaining schools and
    ''' agencies and is reported by the handler at the end, which still raises AllDone. After each
    ''' Await the code may resume on another thread, so all output to the form goes through Invoke.
    ''' </summary>
    Private Async Sub UploadAllAsync()
        Try
            ' Counts only selected schools, so if the second and fourth schools in the list are
            ' selected they print as [1] and [2].
            Dim schoolNumber As Integer = 0

            For Each school As RegionSchool In RegionSchoolList
                If (school.Selected = True) Then

                    schoolNumber += 1
                    OutputString("[" & schoolNumber & "] School : " & school.SchoolName, OutStyle.HeaderBold)

                    ' -1 marks a school with no provider mapping; its agencies are skipped, but
                    ' its header and End School lines are still written.
                    Dim providerID As Integer = -1
                    If _dictionaryOfProviderID.ContainsKey(school.SchoolID.ToString) Then
                        providerID = CInt(_dictionaryOfProviderID.Item(school.SchoolID.ToString).Data1)
                    Else
                        OutputString("Skipping School - No Provider ID", OutStyle.ErrBold)
                    End If

                    If providerID > -1 Then
                        ' Every link is scanned for every selected school and filtered by
                        ' SchoolId, so a school with no links writes only its header and footer.
                        For Each linkKey As String In _dictionaryOfAgencySchoolLinks.Keys
                            Dim agencyKey As String = _dictionaryOfAgencySchoolLinks.Item(linkKey).Data1

                            If _dictionaryOfAgencySchoolLinks.Item(linkKey).SchoolId <> school.SchoolID Then
                                Continue For
                            End If

                            ' Trimmed so that padding in the stored name reaches neither the
                            ' output nor the event log text.
                            Dim agencyName As String = _dictionaryOfConfiguredAgencies.Item(agencyKey).Data2.Trim()
                            OutputString("Start Agency: " & agencyName, OutStyle.InfoBold)

                            ' Data1 of a configured agency holds the ID of its child user defined
                            ' field; Data2 holds the display name.
                            Dim userDefinedFieldId As Integer = CInt(_dictionaryOfConfiguredAgencies.Item(agencyKey).Data1)
                            ' These two counts are passed to the fetch and later formatted into
                            ' the event log entry; they stay 0 unless that call sets them.
                            Dim studentCount As Integer
                            Dim attendanceRecordCount As Integer
                            Dim attendanceData As UploadAttendancePayload = StoredProcedures.GetAttendanceDataForSchool(school.SchoolID,
                                                                                                                        providerID,
                                                                                                                        CInt(agencyKey),
                                                                                                                        userDefinedFieldId,
                                                                                                                        _dateStart,
                                                                                                                        _dateEnd,
                                                                                                                        studentCount,
                                                                                                                        attendanceRecordCount, _password)

                            ' Save XML if enabled
                            Try
                                ' Any failure creating or writing the file is caught and ignored
                                ' below, so the upload itself continues.
                                If (SaveXML = True) Then
                                    Dim name As String = IO.Path.GetTempPath & "KenderConnectXML.txt"
                                    Dim fs As New FileStream(name, FileMode.Create)
                                    Dim sb As New StreamWriter(fs)
                                    sb.Write(New JavaScriptSerializer().Serialize(attendanceData))
                                    sb.Close()
                                    fs.Close()
                                End If

                            Catch ex As Exception
                            End Try

                            ' Nothing means the fetch found no records in the range; only the info
                            ' line is written, with no transmission and no event log row.
                            If (attendanceData Is Nothing) Then
                                OutputString("    No attendance records found for date range", OutStyle.InfoBold)
                            Else

                                ' The payload is serialized again here, apart from the saved copy,
                                ' and the response's requestStatusID selects the branch below.
                                Dim response As UploadAttendanceResponse = Await WebServiceCalls.TransmitAttendanceAsync(New JavaScriptSerializer().Serialize(attendanceData))

                                ' Status 0 is acceptance and needs no message, only the event log
                                ' row. Every other status shows a message box and logs the same
                                ' text as an error.
                                If (response.requestStatusID = 0) Then
                                    StoredProcedures.WriteEventLog(school.SchoolID, String.Format(EVENT_LOG_FORMAT, studentCount, attendanceRecordCount, school.SchoolName, agencyName))
                                Else
                                    ' Provider ID or Password error
                                    Dim userMessageBoxText As String = String.Empty
                                    Dim userMessageBoxCaption As String = ""
                                    ' Each listed failure status gets its own caption and text,
                                    ' and each text ends in advice; unlisted statuses fall to Case
                                    ' Else, which shows the raw ID and text.
                                    Select Case response.requestStatusID
                                        Case Is = -3,
                                                  -4,
                                                  -10

                                            ' -3, -4 and -10 share the settings advice appended
                                            ' after this If; only the first sentence and the
                                            ' caption differ.
                                            If (response.requestStatusID = -3) Then
                                                userMessageBoxText = "The Provider ID " & providerID & " has been rejected as invalid." & vbCrLf & vbCrLf
                                                userMessageBoxCaption = "Invalid Provider"
                                            ElseIf (response.requestStatusID = -4) Then
                                                userMessageBoxText = "The Provider Password or Provider ID of " & providerID & " has been rejected as invalid." & vbCrLf & vbCrLf
                                                userMessageBoxCaption = "Provider Password or ID Failed"
                                            ElseIf (response.requestStatusID = -10) Then
                                                userMessageBoxText = "The Provider has been rejected as inactive." & vbCrLf & vbCrLf
                                                userMessageBoxCaption = "Provider Inactive"
                                            End If

                                            userMessageBoxText &= "You may check your settings by returning to the main screen and clicking the <Set Provider IDs> button." & vbCrLf & vbCrLf &
                                                                  "If your information appears correct, you may need to communicate directly with KinderConnect for assistance."

                                        Case Is = -17
                                            ' Invalid Child ID

                                            Dim invalidChildIDList As String = response.requestStatusText.Substring(response.requestStatusText.IndexOf(";") + 1)
                                            ' The ID list is the text after the first semicolon,
                                            ' or the whole text if there is none (IndexOf gives
                                            ' -1, so Substring(0)). For example "x;101,202" gives
                                            ' "101,202", whose comma selects the plural wording;
                                            ' "x;101" gives the singular wording; "x;" gives empty
                                            ' text and the generic sentence. A comma at position 0
                                            ' does not count.
                                            If (invalidChildIDList Is Nothing OrElse
                                                invalidChildIDList.Trim.Length = 0) Then

                                                userMessageBoxText = "An invalid Child ID was found in the attendance List."
                                            ElseIf (invalidChildIDList.IndexOf(",") > 0) Then

                                                userMessageBoxText = "Invalid Child IDs (" & invalidChildIDList & ") were found in the attendance List."
                                            Else
                                                userMessageBoxText = "An invalid Child ID (" & invalidChildIDList & ") was found in the attendance List."
                                            End If

                                            userMessageBoxCaption = "Invalid Child ID"
                                            userMessageBoxText &= vbCrLf & vbCrLf & "You may check your settings by returning to the main screen and clicking the <Confirm Child IDs> button." & vbCrLf & vbCrLf &
                                                          "If your information appears correct, you may need to communicate directly with KinderConnect for assistance."

                                        Case Is = -18
                                            ' Invalid Attendance ID
                                            userMessageBoxText = "An invalid attendance type was found in the attendance List."
                                            userMessageBoxCaption = "Invalid Attendance ID"
                                            userMessageBoxText &= vbCrLf & vbCrLf & "You may need to communicate directly with KinderConnect for assistance."

                                        Case Is = -20
                                            ' Database error
                                            userMessageBoxText = "Error adding attendance in the host database"
                                            userMessageBoxCaption = "Database error"
                                            userMessageBoxText &= vbCrLf & vbCrLf & "You may need to communicate directly with KinderConnect for assistance."

                                        Case Is = -21
                                            ' Child not scheduled
                                            Dim invalidChildIDList As String = response.requestStatusText.Substring(response.requestStatusText.IndexOf(";") + 1)
                                            ' Same extraction and singular or plural choice as for
                                            ' -17, worded about schedules instead of invalid IDs.
                                            If (invalidChildIDList Is Nothing OrElse
                                                invalidChildIDList.Trim.Length = 0) Then

                                                userMessageBoxText = "A Child in the attendance list is currently unscheduled in KinderConnect for this date range."
                                                userMessageBoxCaption = "Unscheduled Child"
                                            ElseIf (invalidChildIDList.IndexOf(",") > 0) Then

                                                userMessageBoxText = "Children (Child IDs " & invalidChildIDList & ") in the attendance list are currently unscheduled in KinderConnect for this date range."
                                                userMessageBoxCaption = "Unscheduled Child"
                                            Else
                                                userMessageBoxText = "A Child (Child ID " & invalidChildIDList & ") in the attendance list is currently unscheduled in KinderConnect for this date range."
                                                userMessageBoxCaption = "Unscheduled Child"
                                            End If

                                            userMessageBoxCaption = "Invalid Child"

                                            userMessageBoxText &= vbCrLf & vbCrLf & "You should return to the main screen and clicking the <Confirm Child IDs> button to determine the name matching the Child ID(s).  " &
                                                                  "You can then log onto the KinderConnect site and adjust the child's current schedule for this date range." & vbCrLf & vbCrLf &
                                                                  "You may need to communicate directly with KinderConnect for assistance with this Status ID."

                                        Case Is = -24
                                            ' Invalid modify count changed - This should NEVER happen
                                            userMessageBoxText = "KinderConnect is reporting that the Modify Count is incorrect."
                                            userMessageBoxCaption = "Modify Count Error"
                                            userMessageBoxText &= vbCrLf & vbCrLf & "You may need to communicate directly with KinderConnect for assistance."

                                        Case Else
                                            ' -23, -22 and -19 are SubmitAsync Errors and should NEVER happen; anything else is an unplanned error
                                            userMessageBoxText = "The KinderConnect Web Service returned the following response: " & vbCrLf &
                                                " Response Status ID: " & response.requestStatusID & vbCrLf &
                                                " Response Message Text: " & response.requestStatusText & vbCrLf & vbCrLf &
                                                "You may need to communicate directly with KinderConnect for assistance with this Status ID."
                                    End Select

                                    ' Called directly from the worker rather than through Invoke,
                                    ' so it blocks this loop, not the form, until the user
                                    ' dismisses it; the next agency waits until then.
                                    System.Windows.Forms.MessageBox.Show(userMessageBoxText, userMessageBoxCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    ' Paragraph breaks are collapsed for the log, so "A" & vbCrLf
                                    ' & vbCrLf & "B" becomes "A" & vbCrLf & "B"; the ErrBold style
                                    ' also marks the run as having an error.
                                    OutputString(userMessageBoxText.Replace(vbCrLf & vbCrLf, vbCrLf), OutStyle.ErrBold)
                                End If
                            End If

                            ' Written after success, after a failure status and when no data was
                            ' found, so every Start Agency line gets a matching end line.
                            OutputString("End Agency: " & agencyName, OutStyle.InfoBold)
                        Next
                    End If

                    OutputString("End School" & vbCrLf, OutStyle.HeaderBold)
                End If
            Next
            ' Reached only when every school finished without an uncaught exception.
            _frmMain.Invoke(New MethodInvoker(AddressOf RaiseAllDoneEvent))

        Catch ex As Exception
            ' The error is written to the form, shown in a dialog and followed by AllDone, so
            ' listeners learn of the end after a failure too. If any of these steps throws, for
            ' example because the form is gone, the remaining steps are skipped silently.
            Try
                OutputString("Unexpected Error: " & ex.Message & vbCrLf & vbCrLf, OutStyle.ErrBold)
                System.Windows.Forms.MessageBox.Show(ex.Message, "Unexpected Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                _frmMain.Invoke(New MethodInvoker(AddressOf RaiseAllDoneEvent))

            Catch ex2 As Exception
            End Try
        End Try
    End Sub
End Class
