' Lets the user link each Kinder Connect agency to one numeric child user-defined field, and saves
' those links when the form closes. On load it checks the password, the service URL and the field
' list, then fetches agencies from the web service while the controls are disabled.
' WorkThreadComplete then re-enables the controls, and LoadData merges the stored links into the
' agency list, adding stored agencies that the service no longer returns. The _isLoading flag
' keeps both combo handlers idle until the lists are bound. The agency combo drives the field
' combo's selection, and the field combo writes the choice back to the agency, refusing a field
' that another agency already holds.
Imports System.ComponentModel

Friend NotInheritable Class frmAgency

    ''' <summary>
    ''' Bound to cmbAgency, so edits made through the combos change these items directly, and
    ''' SaveData passes this list to the stored procedure.
    ''' </summary>
    Private _agencyList As BindingList(Of KinderConnectAgency)
    Private _userDefinedFieldList As BindingList(Of UserDefinedField)
    ''' <summary>
    ''' True from the start of setup in Load until both lists are bound, so the SelectedIndexChanged
    ''' events raised by setting DataSource and SelectedIndex during setup do nothing.
    ''' </summary>
    Private _isLoading As Boolean
    Private _workThread As Threading.Thread

    ''' <summary>
    ''' {0} receives the service's status code and {1} its status text, both used in the Case Else
    ''' branch of GetAgenciesWSAsync.
    ''' </summary>
    Private Const FmtRspErr As String = "Kinder Connect returned unexpected error: Response Code {0} Response Message {1}"

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub frmAgency_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Refresh()
    End Sub

    Private Sub frmAgency_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        ' Runs on every close, including the early closes in Load before any fetch. In those cases
        ' _agencyList is still Nothing and SaveData skips the write.
        SaveData()
        DialogResult = DialogResult.OK

    End Sub

    ''' <summary>
    ''' Called through Invoke once the agency request has finished. On an error only Exit stays
    ''' usable, so no links can be edited against an incomplete agency list.
    ''' </summary>
    Private Sub WorkThreadComplete()
        Label2.Visible = False
        ProgressBar1.Enabled = False
        ProgressBar1.MarqueeAnimationSpeed = 0
        ProgressBar1.Visible = False

        If WebServiceCalls.IsResultAnError Then
            GroupBox1.Enabled = False
            GroupBox2.Enabled = False
            btnExit.Enabled = True
            _isLoading = False
        Else
            GroupBox1.Enabled = True
            GroupBox2.Enabled = True
            btnExit.Enabled = True

            LoadData()

            ' Cleared only after LoadData has bound both combos, then the agency handler is called
            ' directly so that the field combo, tooltip and id label show the first agency's link.
            _isLoading = False
            If cmbAgency.Items.Count > -1 Then
                Call cmbAgency_SelectedIndexChanged(cmbAgency, New EventArgs)
            End If

            cmbAgency.Focus()
        End If
    End Sub

    Private Sub LoadData()

        'Get all existing KinderConnect - AgencyID to UserDefinedFieldId links
        Dim DefinedAssociations = StoredProcedures.GetExtrasDataRecords(RecType.RECTYPE_AGENCY_USER_DEFINED_LINK)

        ' The dictionary is keyed by AgencyId as text; Data1 holds the linked field id and Data2
        ' the agency name saved with the link. Agencies without a stored link keep the -1 values
        ' set when they were fetched.
        For Each Agency In _agencyList
            If DefinedAssociations.ContainsKey(Agency.AgencyId.ToString) Then
                Agency.PK = DefinedAssociations(Agency.AgencyId.ToString).ExtrasDataId_Pk
                Agency.UserDefinedFieldId = DefinedAssociations(Agency.AgencyId.ToString).Data1
                Agency.AsLoadedUserDefinedFieldId = Agency.UserDefinedFieldId  'for audit
                Agency.AsLoadedAgencyName = DefinedAssociations(Agency.AgencyId.ToString).Data2
            End If
        Next

        ' New Code to update agencies from centralized db that have become
        ' missing from Kinder Connect Web Services
        Dim missingAgencyNames As String = String.Empty
        Dim found As Boolean
        ' Reverse pass: each stored key not matched by a fetched agency gets a placeholder agency,
        ' so its link still appears in the combo and is still checked for conflicts.
        For Each agencyKey As String In DefinedAssociations.Keys
            found = False
            For Each agency In _agencyList
                If agency.AgencyId.ToString = agencyKey Then
                    found = True
                    Exit For
                End If
            Next

            If Not found Then
                ' We still need to add it because it won't be loaded automatically
                Dim a As New KinderConnectAgency
                a.AgencyId = Integer.Parse(agencyKey)
                a.AgencyName = DefinedAssociations(agencyKey).Data2 &
                               " <Missing>"
                ' It keeps its stored field, so no other agency can take that field while
                ' this saved link still holds it.
                a.UserDefinedFieldId = CInt(DefinedAssociations(agencyKey).Data1)
                _agencyList.Add(a)
                missingAgencyNames = missingAgencyNames & DefinedAssociations(agencyKey).Data2 & ", "
            End If
        Next

        If missingAgencyNames <> String.Empty Then
            ' For example, "A, B, " becomes "A, B," after Trim and "A, B" after TrimEnd.
            missingAgencyNames = missingAgencyNames.Trim.TrimEnd(","c)
            MessageBox.Show("Kinder Connect Agencies: """ & missingAgencyNames & """ were Not" &
                    " returned by the Kinder Connect system when retrieving all Agencies" &
                    " associated to your password." & vbNewLine & vbNewLine &
                    "This could be a problem because associations to Child User Defined" &
                    " Fields have been set for these Agencies.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

        ' Setting DataSource can raise SelectedIndexChanged, which both handlers ignore because
        ' _isLoading is still True here.
        cmbAgency.DataSource = _agencyList
        cmbAgency.DisplayMember = "AgencyName"
        cmbAgency.ValueMember = "AgencyId"

        cmbUserDefined.DataSource = _userDefinedFieldList
        cmbUserDefined.DisplayMember = "UserDefinedDescription"
        cmbUserDefined.ValueMember = "UserDefinedFieldId"

    End Sub

    Private Sub SaveData()
        If _agencyList IsNot Nothing Then
            StoredProcedures.SaveAgencyUserDefinedLinkRecords(_agencyList)
        End If
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Close()
    End Sub

    Private Sub cmbAgency_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAgency.SelectedIndexChanged

        If Not _isLoading Then
            Dim agency As KinderConnectAgency = cmbAgency.SelectedItem
            If agency IsNot Nothing Then
                lblAgencyId.Text = agency.AgencyId.ToString

                ' Resyncs only when the field combo shows a field other than the agency's own. An
                ' id of -1 means no link and never matches an item, so an unlinked agency clears
                ' the selection and the tooltip.
                If cmbUserDefined.SelectedItem Is Nothing OrElse CType(cmbUserDefined.SelectedItem, UserDefinedField).UserDefinedFieldId <> agency.UserDefinedFieldId Then
                    For i = 0 To cmbUserDefined.Items.Count - 1
                        Dim u As UserDefinedField = CType(cmbUserDefined.Items(i), UserDefinedField)
                        If u.UserDefinedFieldId = agency.UserDefinedFieldId AndAlso u.UserDefinedFieldId <> -1 Then
                            ' Setting SelectedIndex raises cmbUserDefined_SelectedIndexChanged,
                            ' which runs its conflict check and writes the same id back to this
                            ' agency.
                            cmbUserDefined.SelectedIndex = i
                            Exit Sub
                        End If
                    Next
                    cmbUserDefined.SelectedIndex = -1
                    lblToolTip.Text = String.Empty
                End If
            End If
        End If
    End Sub

    Private Sub cmbUserDefined_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbUserDefined.SelectedIndexChanged

        If Not _isLoading Then
            Dim userDefinedField As UserDefinedField = cmbUserDefined.SelectedItem
            If userDefinedField IsNot Nothing Then
                lblToolTip.Text = userDefinedField.UserDefinedToolTip

                Dim selectedAgency As KinderConnectAgency = cmbAgency.SelectedItem

                If selectedAgency IsNot Nothing Then
                    ' Keeps each field id on at most one agency. The selected agency itself is
                    ' skipped, so reselecting its own field passes. On a conflict the agency keeps
                    ' its previous id.
                    For Each agency In _agencyList
                        If agency.UserDefinedFieldId = userDefinedField.UserDefinedFieldId AndAlso agency.AgencyId <> selectedAgency.AgencyId Then
                            picWarning.Visible = True
                            lblError.Visible = True

                            Dim msg As String = "Unable to assign this User Defined Field to this agency because it is in use by the " & agency.AgencyName & " agency!"
                            MessageBox.Show(msg, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If
                    Next

                    picWarning.Visible = False
                    lblError.Visible = False
                    ' This is the only place a user choice changes an agency's link, and SaveData
                    ' stores it on close.
                    selectedAgency.UserDefinedFieldId = userDefinedField.UserDefinedFieldId
                End If

            End If
        End If
    End Sub

    Private Async Sub frmAgency_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Each failed prerequisite closes the form before any request starts, so _agencyList stays
        ' Nothing.
        If KinderConnectPassword Is Nothing OrElse String.IsNullOrEmpty(KinderConnectPassword.PasswordValue) Then
            MessageBox.Show(Me, "The Kinder Connect Password needs to be set." & vbCrLf & vbCrLf &
                    "Use the ""Set School Provider IDs"" screen to set the password.", "Prior Configuration Required",
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Close()
            Exit Sub
        End If


        If String.IsNullOrEmpty(KinderConnectServiceUrl) Then
            MessageBox.Show(Me, "You must first configure the Kinder Connect Service URL by using the ""Set Kinder Connect URLs"" function.", "Configuration is Incomplete", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Close()
            Exit Sub
        End If

        _isLoading = True
        _userDefinedFieldList = StoredProcedures.GetUserDefinedFields(True)

        ' Without at least one field there is nothing to link an agency to, so the form closes
        ' here.
        If _userDefinedFieldList.Count < 1 Then
            MessageBox.Show("There are no ""Child User Defined Fields"" of type ""Number"" defined in Zalnevel." & vbCrLf & vbCrLf &
                    "You will need to define one for each Agency before you can complete this form.", "Prior Configuration Required", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Close()
            Exit Sub
        End If


        lblWarning.Text = "Select the Child User Defined Field to associate to the agency above." & vbCrLf &
            "This list contains fields of type Number only."

        ' The controls stay disabled until WorkThreadComplete, so no combo edits can happen while
        ' the agency list is being replaced.
        GroupBox1.Enabled = False
        GroupBox2.Enabled = False
        btnExit.Enabled = False

        Label2.Visible = True
        ProgressBar1.Visible = True
        ProgressBar1.Enabled = True
        ' A marquee is used because the request reports no progress, only completion.
        ProgressBar1.MarqueeAnimationSpeed = 30
        ProgressBar1.Style = ProgressBarStyle.Marquee

        ' Load returns at the request's first wait, so the form shows while the request runs.
        ' Awaiting it passes an error in it on to the program's unhandled-error handler.
        Await GetAgenciesWSAsync()

    End Sub

    Private Async Function GetAgenciesWSAsync() As Task
        ' This retrieves a complete list of agencies associated to the school.

        _agencyList = New BindingList(Of KinderConnectAgency)

        ' _agencyList was replaced just before this call, so after a failed or rejected request it
        ' is empty rather than Nothing, and closing still passes it to SaveData.
        Dim r = Await WebServiceCalls.GetKinderConnectAgenciesListAsync(KinderConnectPassword.PasswordValue)
        If Not r Is Nothing Then
            Dim statCode = r.requestStatusID
            Dim statText = r.requestStatusText

            ' Status codes arrive as strings: "0" means success and "-4" a rejected password, and
            ' any other code is shown with its text through FmtRspErr. Only success fills the
            ' list.
            Select Case statCode

                Case "0"         ' No errors

                    For Each Agency In r.agencyList
                        Dim newAgency = New KinderConnectAgency
                        ' -1 marks both no stored link record and no field, and LoadData
                        ' overwrites these values for agencies that have a stored link.
                        newAgency.PK = -1
                        newAgency.AgencyName = Agency.agencyName
                        newAgency.AgencyId = Agency.agencyID
                        newAgency.UserDefinedFieldId = -1
                        newAgency.AsLoadedUserDefinedFieldId = -1
                        _agencyList.Add(newAgency)
                    Next

                Case "-4"
                    MessageBox.Show("The Provider Password has been rejected as invalid." & vbCrLf & vbCrLf &
                            "You may check your settings by returning to the main screen and clicking the <Set Provider IDs> button." & vbCrLf & vbCrLf &
                            "If your information appears correct, you may need to communicate directly with Kinder Connect for assistance.", "Provider Password", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                Case Else
                    Dim msg As String
                    msg = String.Format(FmtRspErr, statCode, statText) & vbCrLf & vbCrLf
                    MessageBox.Show(msg, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End Select
        End If

        ' This is reached on every path, including a null response and error codes, so the
        ' progress bar is always stopped and Exit is re-enabled, unless the form was closed
        ' while the request ran.
        If Not IsDisposed Then Invoke(New MethodInvoker(AddressOf WorkThreadComplete))

    End Function

End Class
