' Runs a desktop form that starts from three command-line values (connection string, user id,
' school id), connects to the database and loads the user, regions and schools, provider URLs and
' password into shared state. Setup buttons open modal configuration dialogs and then call
' EnableSelectSchools, which decides whether schools may be chosen. Choosing schools sets a count
' that enables processing. Processing checks the configuration, asks for a date range, and hands
' everything to an AttendanceUploader whose AllDone event re-enables the form. Two custom window
' messages show and remove a lock splash over the open forms.
Imports System.Configuration
Imports System.Web.Script.Serialization
Imports KinderConnect.KinderConnectShared
Imports LockScreenHelper

Friend NotInheritable Class frmMain

#Region "  Variables  "
    ''' <summary>
    ''' Set only by the constructor when the arguments are unusable; Load checks it first and closes
    ''' the form before any database work.
    ''' </summary>
    Private _globalClose As Boolean = False
    Private _userId As Integer
    ''' <summary>
    ''' Command-line argument 1, assigned to DatabaseHelper.DatabaseConnection in Load before any
    ''' database call.
    ''' </summary>
    Private _connString As String
    ''' <summary>
    ''' Command-line argument 3; used for the tracking record, the export log entry and the URL
    ''' dialog.
    ''' </summary>
    Private _schoolId As Integer

    ''' <summary>
    ''' Start at NullDate and keep the last chosen range, so the date picker reopens with the
    ''' previous export's dates.
    ''' </summary>
    Private _dateStart As Date = Constants.NullDate
    Private _dateEnd As Date = Constants.NullDate

    ''' <summary>
    ''' Recomputed only when the school dialog returns OK; btnProcess is enabled only while it is
    ''' above zero.
    ''' </summary>
    Private _countOfSchoolsToProcess As Integer

    ''' <summary>
    ''' Stops LockExtra from opening a second splash while one is shown; cleared by the unlock
    ''' message.
    ''' </summary>
    Private isLocked As Boolean

    ''' <summary>
    ''' Size returned by RepositionOpenForms, enlarged in LockExtra before the splash is built.
    ''' </summary>
    Private maxSize As New Size
    Private lockScreen As LockSplash = Nothing
    ''' <summary>
    ''' Created on the first lock message and reused so the unlock message restores the same forms.
    ''' </summary>
    Private _formLoop As LockScreenHelper.FormIterate
#End Region

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Index 0 is the program path, so exactly four entries means three user values; "app.exe
        ' conn 12 7" gives a count of 4.
        Dim cmdArgs() As String = Environment.GetCommandLineArgs

        ' Any other count, such as 3 when the school id is missing, leaves the fields at their
        ' defaults and flags the form to close.
        If cmdArgs Is Nothing OrElse cmdArgs.Count <> 4 Then  ' args(0) = Program Name
            _globalClose = True
            Return
        End If

        _connString = cmdArgs(1)

        ' A non-numeric value such as "abc" flags the form; the school id is then never parsed.
        If Not Integer.TryParse(cmdArgs(2), _userId) Then
            _globalClose = True
            Return
        End If

        If Not Integer.TryParse(cmdArgs(3), _schoolId) Then
            _globalClose = True
            Return
        End If

    End Sub


#Region " Form Events "

    Private Sub frmMain_HelpButtonClicked(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        Try
            ' Opens the link with the default handler; any failure becomes a warning instead of an
            ' unhandled error.
            Process.Start("https://support.example/desktop/docs/kindersystem")
        Catch ex As Exception
            MessageBox.Show("An unexpected error was encountered while launching the help link.", "Help", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Each fatal step below shows a message and closes the form. Order matters: the connection
    ''' string is set before the version check and stored procedures, and the user is loaded before
    ''' regions and schools, which need its UserId.
    ''' </summary>
    Private Sub frmMain_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        'There was a probelm with the command line data
        If _globalClose Then
            Me.Close()
            Return
        End If

        ' The form and output box are registered before the first OutputLine call at the end of
        ' this method.
        WebServiceCalls.setParentForm(Me)
        SetOutputTextBox(txtMainOutput)

        SetComputerName(System.Environment.MachineName)

        DatabaseHelper.DatabaseConnection = _connString
        Dim connVersion As Version = DatabaseHelper.GetDatabaseVersion
        ' A major version of 0 is taken to mean the connection failed.
        If connVersion.Major = 0 Then
            Dim msg As String = "Unable to connect to database."
            MessageBox.Show(msg, "KinderConnect Program", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Return
        End If

        Try
            ' Stored in the shared user-info instance that later calls read for UserId and name.
            ZalnevelUserInfoInstance = StoredProcedures.GetUserInfo(_userId)
        Catch ex As Exception
            Dim msg As String = "Unable to find the current user in the database. " & ControlChars.NewLine & ControlChars.NewLine & ex.Message
            MessageBox.Show(msg, "KinderConnect Program", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Return
        End Try

        Try
            ' Called only for its effect; nothing is returned to this method.
            StoredProcedures.GetRegionsAndSchools(ZalnevelUserInfoInstance.UserId)
        Catch ex As Exception
            Dim msg As String = "Unable to load Regions and Schools for the current user. " & ControlChars.NewLine & ControlChars.NewLine & ex.Message
            MessageBox.Show(msg, "KinderConnect Program", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Return
        End Try

        'insert tracking record
        Dim BAMID As Integer = ExtraTracking.GetBAMId(_schoolId, DatabaseHelper.GetConnectionString)
        Dim puName As String = ExtraTracking.GetZalnevelUserName(_userId, DatabaseHelper.GetConnectionString)
        Dim ver As String = My.Application.Info.Version.ToString()
        If Not ExtraTracking.PostExtraTrackingRecord(BAMID, 1, _schoolId, puName, "", "", ver) Then
            MessageBox.Show(ExtraTracking.AccessDeniedMessage, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Return
        End If


        ' The trailing separator is needed because file names are appended straight onto this
        ' path.
        _myDataPath = Application.StartupPath & IO.Path.DirectorySeparatorChar

        ' Both stay disabled until a school selection or output text enables them.
        btnProcess.Enabled = False
        btnNotepad.Enabled = False

        ' Loads the shared password that EnableSelectSchools and btnProcess_Click both check.
        StoredProcedures.GetKinderConnectPassword()

        ' Load Kinder Connect URL values
        Dim excd As ExtrasDataRecord = LoadValueFromExtrasData(RecType.RECTYPE_KC_SERVICE_URL, SERVICE_URL_KEYVALUE)
        If Not String.IsNullOrEmpty(excd.Data1) Then
            If IsUrlValid(excd.Data1) Then
                KinderConnectServiceUrl = excd.Data1
            End If
        End If

        excd = LoadValueFromExtrasData(RecType.RECTYPE_KC_PROVIDER_URL, PROVIDER_URL_KEYVALUE)
        If Not String.IsNullOrEmpty(excd.Data1) Then
            If IsUrlValid(excd.Data1) Then
                KinderConnectProviderUrl = excd.Data1
            End If
        End If

        ' Runs after the password and URLs are loaded so its checks see them.
        EnableSelectSchools()

        ' Writing output raises TextChanged, which enables the Notepad button.
        OutputLine("User: " & ZalnevelUserInfoInstance.FirstName & " " & ZalnevelUserInfoInstance.LastName, OutStyle.InfoBold)
        OutputLine("Machine: " & GetComputerName(), OutStyle.InfoBold)
        OutputLine("Program Version: " & ver, OutStyle.InfoBold)
        OutputLine("Database Version: " & connVersion.ToString() & ControlChars.NewLine, OutStyle.InfoBold)

    End Sub

    Private Sub btnSelectSchool_Click(sender As Object, e As EventArgs) Handles btnSelectSchool.Click

        Using chooseSchools As New frmRegionsSchools(FrmRegionsSchoolsMode.ChooseSchools)
            chooseSchools.ShowDialog(Me)
            ' On cancel the previous count, labels and text are kept, and btnProcess is recomputed
            ' from the old count.
            If chooseSchools.DialogResult = Windows.Forms.DialogResult.OK Then
                lblCurrentlySelected.Text = String.Empty
                txtInfo.Text = String.Empty

                _countOfSchoolsToProcess = 0
                Dim sText As String
                Dim sOut As String
                Dim newLineIndent As String = ControlChars.NewLine & "    "

                ' Only selected schools are listed, numbered in list order.
                For Each school As RegionSchool In RegionSchoolList

                    If school.Selected = True Then
                        _countOfSchoolsToProcess += 1
                        sOut = String.Empty

                        ' Every block except the first starts with a line break, so blocks are
                        ' separated without a leading blank line.
                        If _countOfSchoolsToProcess > 1 Then
                            sOut = ControlChars.NewLine
                        End If

                        ' The second school's header is a line break, "(2) " and 70 dashes.
                        sOut = sOut & "(" & _countOfSchoolsToProcess & ") " & New String("-"c, 70)
                        sOut = sOut & newLineIndent & school.SchoolName

                        If school.SchoolCode <> String.Empty Then
                            sOut = sOut & newLineIndent & "School Code: " & school.SchoolCode
                        End If

                        ' A provider ID of 0 is shown as missing rather than as "0".
                        If school.SchoolProviderID = 0 Then
                            sOut = sOut & newLineIndent & "Provider ID: <missing>"
                        Else
                            sOut = sOut & newLineIndent & "Provider ID: " & school.SchoolProviderID
                        End If

                        If school.Address1 <> String.Empty Then
                            sOut = sOut & newLineIndent & "Address: " & school.Address1
                        End If

                        ' An empty formatted number leaves out the whole phone line; the same
                        ' holds for phone 2 and fax.
                        sText = FormatPhoneNumber(school.AreaCode1, school.PhoneNumber1)
                        If sText <> String.Empty Then
                            sOut = sOut & newLineIndent & "Phone 1: " & sText
                        End If

                        sText = FormatPhoneNumber(school.AreaCode2, school.PhoneNumber2)
                        If sText <> String.Empty Then
                            sOut = sOut & newLineIndent & "Phone 2: " & sText
                        End If

                        sText = FormatPhoneNumber(school.AreaCodeFax, school.FaxNumber)
                        If sText <> String.Empty Then
                            sOut = sOut & newLineIndent & "Fax: " & sText
                        End If

                        txtInfo.Text &= sOut & ControlChars.NewLine
                    End If

                Next

                Select Case _countOfSchoolsToProcess
                    Case 0
                        lblCurrentlySelected.Text = ""

                    Case 1
                        lblCurrentlySelected.Text = "1 School Selected"

                    Case Else
                        lblCurrentlySelected.Text = _countOfSchoolsToProcess.ToString & " Schools Selected"

                End Select
            End If
        End Using

        btnProcess.Enabled = (_countOfSchoolsToProcess > 0)
    End Sub

    ''' <summary>
    ''' Checks run in order and each returns early with a message, so nothing changes and no dialog
    ''' opens until every check passes and the user confirms.
    ''' </summary>
    Private Sub btnProcess_Click(sender As Object, e As EventArgs) Handles btnProcess.Click

        If _countOfSchoolsToProcess < 1 Then
            MessageBox.Show("There are no Schools selected to process.", "Process Attendance", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' The KinderConnect service URL must be configured
        If String.IsNullOrEmpty(KinderConnectServiceUrl) Then
            MessageBox.Show(Me, "You must first configure the KinderConnect Service URL by using the ""Set KinderConnect URLs"" function.", "Configuration is Incomplete", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Dim ecdAgencyMap As Dictionary(Of String, ExtrasDataRecord)
        Dim ecdProviderMap As Dictionary(Of String, ExtrasDataRecord)
        Dim ecdAgencySchoolMap As Dictionary(Of String, ExtrasDataRecord)

        ' The Agency-User mapping (holds the Agency name, Id, and list of allowed Order IDs) must exist
        ecdAgencyMap = StoredProcedures.GetExtrasDataRecords(RecType.RECTYPE_AGENCY_USER_DEFINED_LINK)
        If ecdAgencyMap.Count < 1 Then
            MessageBox.Show("You must first configure your KinderConnect Agencies by using the ""Set Agency User Defined Field"" function.", "Configuration is Incomplete", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' The School-Provider ID mapping must exist
        ecdProviderMap = StoredProcedures.GetExtrasDataRecords(RecType.RECTYPE_SCHOOL_PROVIDER_ID_LINK)
        If ecdProviderMap.Count < 1 Then
            MessageBox.Show("You must first configure your School-Provider IDs by using the ""Set School Provider IDs"" function.", "Configuration is Incomplete", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' The School-Agency mapping must exist
        ecdAgencySchoolMap = StoredProcedures.GetExtrasDataRecords(RecType.RECTYPE_AGENCY_SCHOOL_LINK)
        If ecdAgencySchoolMap.Count < 1 Then
            MessageBox.Show("You must first configure your School-Agency associations by using the ""Set School-Agency Associations"" function.", "Configuration is Incomplete", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Dim password = KinderConnectPassword.PasswordValue

        ' The KinderConnect password must be configured
        If String.IsNullOrEmpty(password) Then
            MessageBox.Show("You must first configure your password using the ""Set School Provider IDs"" function.", "Configuration is Incomplete", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' Make sure the user wants to export
        If MessageBox.Show("You are about to export school information from your school." & ControlChars.NewLine & ControlChars.NewLine &
                         "Are you sure?", "Export", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

            Using dp As New frmDatePicker
                dp.DateStart = _dateStart
                dp.DateEnd = _dateEnd
                dp.ShowDialog(Me)
                ' Any result other than Cancel is accepted and the chosen dates are kept for next
                ' time.
                If dp.DialogResult <> Windows.Forms.DialogResult.Cancel Then

                    _dateStart = dp.DateStart
                    _dateEnd = dp.DateEnd

                Else

                    ' User cancelled
                    Return
                End If
            End Using

            ' The user name is read before the run for the log entry written after StartUploading.
            Dim uname = ExtraTracking.GetZalnevelUserName(_userId, DatabaseHelper.GetConnectionString)

            ' These controls stay disabled until the uploader raises AllDone and OnProcessingDone
            ' runs.
            GroupBox2.Enabled = False
            GroupBox3.Enabled = False
            btnExit.Enabled = False
            btnNotepad.Enabled = False

            OutputLine("Processing: " & _countOfSchoolsToProcess.ToString & " Schools..." & ControlChars.NewLine, OutStyle.HeaderBold)

            Label2.Visible = True

            ProgressBar1.Visible = True
            ProgressBar1.Enabled = True
            ProgressBar1.MarqueeAnimationSpeed = 30
            ' A marquee bar shows activity without a known amount of progress.
            ProgressBar1.Style = ProgressBarStyle.Marquee

            Dim au As New AttendanceUploader(Me, password, _dateStart, _dateEnd, ecdProviderMap, ecdAgencySchoolMap, ecdAgencyMap)

            ' The handler is attached before StartUploading so a completion raised during that
            ' call is still received.
            AddHandler au.AllDone, AddressOf OnProcessingDone
            au.StartUploading()

            ' Written once StartUploading returns, with the user name in brackets.
            ExtraTracking.LogToZalnevel(0, 0, 25, _userId, _schoolId, "Exported KinderConnect Information [" & uname & "]", DatabaseHelper.GetConnectionString)
        End If

    End Sub

    ''' <summary>
    ''' Returns the record stored under keyValue. An empty dictionary, a missing key (the
    ''' KeyNotFoundException is caught) or any database error all give a new empty record, whose
    ''' empty Data1 callers treat as "not set".
    ''' </summary>
    Private Function LoadValueFromExtrasData(recordToLoad As RecType, keyValue As String) As ExtrasDataRecord
        Try
            Dim dict As Dictionary(Of String, ExtrasDataRecord) = StoredProcedures.GetExtrasDataRecords(recordToLoad)
            If dict.Count > 0 Then
                Return dict(keyValue)
            End If
            Return New ExtrasDataRecord
        Catch ex As Exception
            Return New ExtrasDataRecord
        End Try
    End Function

    Private Function IsUrlValid(url As String) As Boolean

        Try

            Dim uri As New Uri(url)

            If Not uri.Scheme.ToLower() = "https" Then
                Return False
            End If

        Catch ex As Exception

            Return False

        End Try

        Return True

    End Function


    ' Raised from the AttendanceUploader object
    Private Sub OnProcessingDone()

        ' Undoes the disabling done in btnProcess_Click once the uploader reports completion.
        OutputLine("All Done" & ControlChars.NewLine, OutStyle.HeaderBold)
        GroupBox2.Enabled = True

        GroupBox3.Enabled = True
        btnExit.Enabled = True
        btnNotepad.Enabled = True

        Label2.Visible = False
        ProgressBar1.Enabled = False
        ' A speed of 0 stops the marquee animation before the bar is hidden.
        ProgressBar1.MarqueeAnimationSpeed = 0
        ProgressBar1.Visible = False
    End Sub

    Private Sub btnChildIds_Click(sender As Object, e As EventArgs) Handles btnChildIds.Click

        Try
            ' A setup dialog; any exception only shows its message.
            Using cid As New frmChild
                cid.ShowDialog(Me)
            End Using

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub btnProviderIds_Click(sender As Object, e As EventArgs) Handles btnProviderIds.Click

        Try
            ' After the dialog closes, regions, schools and the password are reloaded, since the
            ' dialog may have changed either.
            Using crs As New frmRegionsSchools(FrmRegionsSchoolsMode.ConfigureSchools)
                crs.ShowDialog(Me)
            End Using

            ' May have added a new school, so refresh region/school data
            StoredProcedures.GetRegionsAndSchools(ZalnevelUserInfoInstance.UserId)

            ' May have added a provider id, so check again for the kinder connect password
            StoredProcedures.GetKinderConnectPassword()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        ' Runs even when the dialog or reload failed, so the button state reflects whatever was
        ' loaded.
        EnableSelectSchools()

    End Sub

    Private Sub btnAgencies_Click(sender As Object, e As EventArgs) Handles btnAgencies.Click

        Try
            Using agencies As New frmAgency
                agencies.ShowDialog(Me)
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        ' The agency setup affects the agency map checked by EnableSelectSchools.
        EnableSelectSchools()

    End Sub

    Private Sub btnSchoolsAgencies_Click(sender As Object, e As EventArgs) Handles btnSchoolsAgencies.Click

        Try
            Using asl As New frmAgencySchoolLinks
                asl.ShowDialog(Me)
            End Using

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        EnableSelectSchools()

    End Sub

    Private Sub BtnNotePad_Click(sender As Object, e As EventArgs) Handles btnNotepad.Click

        ' With no output, nothing is written and Notepad is not started.
        If txtMainOutput.Text.Length > 0 Then
            Try
                ' Overwrites the log in the startup folder each time, turning bare line feeds into
                ' the platform newline.
                System.IO.File.WriteAllText(_myDataPath & "kc_Output.log", txtMainOutput.Text.Replace(ControlChars.Lf, System.Environment.NewLine), System.Text.Encoding.UTF8)
                Process.Start("notepad", _myDataPath & "kc_Output.log")
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Display Log", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

#End Region

#Region " Controller Events "

    Private Sub txtMainOutput_TextChanged(sender As Object, e As EventArgs) Handles txtMainOutput.TextChanged
        ' Keeps the Notepad button tied to whether there is any output to save.
        btnNotepad.Enabled = (txtMainOutput.Text.Length > 0)
    End Sub

#End Region

    'button hidden so support can turn on the output to XML file.
    Private Sub ButtonHiddenSaveXML_Click(sender As Object, e As EventArgs) Handles BtnHiddenSaveXML.Click

        MessageBox.Show("XML output file will be written to temp file for your review.", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' Sets a shared flag on AttendanceUploader that stays set for the rest of the session;
        ' nothing here turns it off.
        AttendanceUploader.SaveXML = True

    End Sub

    Private Sub BtnKinderConnectLink_Click(sender As Object, e As EventArgs) Handles BtnKinderConnectLink.Click

        Try
            ' Launch the Kinder Connect Web Site to the Provider URL
            Dim url = KinderConnectProviderUrl
            ' An empty provider URL is reported as incomplete configuration instead of being
            ' opened.
            If String.IsNullOrEmpty(url) Then
                MessageBox.Show(Me, "You must first configure the KinderConnect Provider URL by using the ""Set KinderConnect URLs"" function.", "Configuration is Incomplete", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return

            Else
                Process.Start(url)
            End If

        Catch ex As Exception
            MessageBox.Show("Unable to open link to KinderConnect Web Site. Error Message:  " & ControlChars.NewLine & ControlChars.NewLine & ex.Message,
                                   "KinderConnect Program", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub btnURLs_Click(sender As Object, e As EventArgs) Handles btnURLs.Click

        Using urls As New frmKinderConnectUrls(_schoolId)
            urls.ShowDialog(Me)

        End Using

        ' Re-runs the checks, since the dialog may have changed the stored URLs.
        EnableSelectSchools()
    End Sub

    ''' <summary>
    ''' Enables school selection only when all five hold: a school with a provider ID above 0, a
    ''' non-empty password, a service URL, and non-empty agency-user and agency-school maps. If
    ''' every school has ID 0, the button is disabled. The provider-ID map is checked only by
    ''' btnProcess_Click.
    ''' </summary>
    Private Sub EnableSelectSchools()
        ' There must be at least one school with a provider ID
        Dim schoolsWithProviderId As Integer = 0
        If RegionSchoolList IsNot Nothing Then
            For Each rs As RegionSchool In RegionSchoolList
                If rs.SchoolProviderID > 0 Then
                    schoolsWithProviderId += 1
                End If
            Next
        End If

        If schoolsWithProviderId < 1 Then
            btnSelectSchool.Enabled = False
            Return
        End If

        ' The KinderConnect password must be configured
        If KinderConnectPassword Is Nothing OrElse String.IsNullOrEmpty(KinderConnectPassword.PasswordValue) Then
            btnSelectSchool.Enabled = False
            Return
        End If

        ' The KinderConnect service URL must be configured
        If String.IsNullOrEmpty(KinderConnectServiceUrl) Then
            btnSelectSchool.Enabled = False
            Return
        End If

        Dim ecd As Dictionary(Of String, ExtrasDataRecord) = StoredProcedures.GetExtrasDataRecords(RecType.RECTYPE_AGENCY_USER_DEFINED_LINK)
        If ecd Is Nothing OrElse ecd.Count < 1 Then
            btnSelectSchool.Enabled = False
            Return
        End If

        ecd = StoredProcedures.GetExtrasDataRecords(RecType.RECTYPE_AGENCY_SCHOOL_LINK)
        If ecd.Count < 1 Then
            btnSelectSchool.Enabled = False
            Return
        End If

        btnSelectSchool.Enabled = True
    End Sub


#Region "Form LOCKING Code"
    Protected Overrides Sub WndProc(ByRef m As Message)
        ' Messages with values 33360 (lock) and 34640 (unlock) are handled here and not passed to
        ' the base class; every other message is.
        If m.Msg = 33360 Then
            'Do lock code for this form.
            If _formLoop Is Nothing Then _formLoop = New LockScreenHelper.FormIterate(Me.Name)
            maxSize = _formLoop.RepositionOpenForms
            ' LockExtra shows the splash with ShowDialog, whose modal loop keeps handling
            ' messages, so the unlock message can close it while this call waits.
            Me.Invoke(New MethodInvoker(AddressOf LockExtra))
        ElseIf m.Msg = 34640 Then
            'Do unlock code for this form.
            If Not lockScreen Is Nothing Then
                lockScreen.Close()
                lockScreen.Dispose()
                lockScreen = Nothing
                isLocked = False
            End If
            If _formLoop IsNot Nothing Then _formLoop.RestoreOpenFormPositions()
        Else
            'Call MyBase.WndProc and pass in all other messages
            'that are not being handled specifically by special code.
            MyBase.WndProc(m)
        End If
    End Sub
    Private Sub LockExtra()
        If Not isLocked Then
            isLocked = True
            ' The splash is made larger than the repositioned area; a returned size of 800 x 600
            ' becomes 950 x 640.
            maxSize.Width += 150
            maxSize.Height += 40
            lockScreen = New LockSplash(Me, maxSize)
            lockScreen.ShowDialog(Me)
        End If
    End Sub

#End Region

End Class
