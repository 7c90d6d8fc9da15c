''' <summary>
''' Lets the user link agencies to a school chosen in a combo box, holding the chosen school's links
''' in a list box and writing them back only when they have been edited. Agencies load first, with
''' an empty placeholder at index 0. Schools load after that, because selecting a school matches its
''' link records against the loaded agencies. Selecting another school or closing the form saves the
''' pending edits, and _isLoading makes both selection handlers ignore events raised while the
''' combos are being filled.
''' </summary>
Friend NotInheritable Class frmAgencySchoolLinks

#Region "Local Data"
    Private _isLoading As Boolean
    ''' <summary>
    ''' The school whose links lstAgencies shows; Nothing until the first selection, which tells the
    ''' school handler there is nothing to save yet.
    ''' </summary>
    Private _currentSelectedSchool As RegionSchool
    ''' <summary>
    ''' Index 0 is a blank agency that the combo resets to after each pick, so choosing the same
    ''' agency again still raises a selection change.
    ''' </summary>
    Private _agencyList As ComponentModel.BindingList(Of KinderConnectAgency)
    ''' <summary>
    ''' Set by adding or removing an agency and cleared after a save, so unchanged schools are never
    ''' rewritten.
    ''' </summary>
    Private _isDirty As Boolean
#End Region

#Region "Local Methods"
    Public Sub New()
        ' This call is required by the designer.
        Me.InitializeComponent()
    End Sub

    Private Sub LoadSchools()
        _isLoading = True
        cmbSchools.Items.Clear()
        For Each school As RegionSchool In KinderConnectShared.RegionSchoolList
            ' Schools without a positive provider ID are left out, so they cannot be linked here.
            If (school.SchoolProviderID > 0) Then
                cmbSchools.Items.Add(school)
            End If
        Next
        ' The flag is cleared before the index is set so that selecting item 0 runs
        ' cmbSchools_SelectedIndexChanged and loads the first school's links.
        _isLoading = False
        Application.DoEvents()
        If cmbSchools.Items.Count > 0 Then
            cmbSchools.SelectedIndex = 0
        End If
    End Sub

    Private Sub LoadAgencies()
        _isLoading = True
        ' Each record key is an agency ID in text form and Data2 holds its name; a key that is not
        ' numeric makes CInt throw, which the Load handler's Catch reports.
        Dim extrasRecords = StoredProcedures.GetExtrasDataRecords(KinderConnectShared.RecType.RECTYPE_AGENCY_USER_DEFINED_LINK)
        _agencyList = New ComponentModel.BindingList(Of KinderConnectAgency)
        _agencyList.Add(New KinderConnectAgency())
        For Each key As String In extrasRecords.Keys
            Dim agency As New KinderConnectAgency
            agency.AgencyId = CInt(key)
            agency.AgencyName = extrasRecords(key).Data2
            _agencyList.Add(agency)
        Next
        ' Binding the data source can raise SelectedIndexChanged, which _isLoading turns away.
        cmbAgencyList.DataSource = _agencyList
        cmbAgencyList.SelectedIndex = 0
        _isLoading = False

        Application.DoEvents()

    End Sub

    Private Sub SaveCurrentSchool()
        If _isDirty Then
            Dim agenciesList As New List(Of Integer)
            For ndx = 0 To lstAgencies.Items.Count - 1
                agenciesList.Add(CType(lstAgencies.Items(ndx), KinderConnectAgency).AgencyId)
            Next
            ' The whole list box content is passed as the school's agency set, so an agency
            ' removed from the list disappears from the saved links.
            StoredProcedures.SaveAgencySchoolLinkRecords(_currentSelectedSchool.SchoolID, agenciesList)
            _isDirty = False
        End If
    End Sub

    Private Sub SetAgencyListText()
        If lstAgencies.Items.Count > 0 Then
            label2.Text = "Select another Agency to associate to the School above"
        Else
            label2.Text = "Select an Agency to associate to the School above"
        End If
    End Sub

#End Region

#Region "Control Events"
    Private Sub frmAgencySchoolLinks_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Check for School records
        If KinderConnectShared.RegionSchoolList Is Nothing OrElse KinderConnectShared.RegionSchoolList.Count < 1 Then
            MessageBox.Show("There are no Schools exposed to the current user or there are no Schools configured in Zalnevel." & vbNewLine & vbNewLine, "Configuration Required", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.Close()
            Exit Sub
        End If

        Try
            ' Load Agencies list
            LoadAgencies()
            ' A count below 2 means only the placeholder is present, so no agencies are available.
            If _agencyList.Count < 2 Then
                Me.Visible = False
                MessageBox.Show("Agencies have not yet been linked to Child User Defined Fields." & vbNewLine & vbNewLine &
                                "Use the ""Set Agency User Defined Field"" screen to set these links." & vbNewLine & vbNewLine &
                                "You will need to define these links before you can complete this form.", "Configuration Required", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.Close()
                Exit Sub
            End If

            ' Load Schools list
            LoadSchools()
            ' Reaching zero here means no school passed the provider ID filter in LoadSchools.
            If cmbSchools.Items.Count < 1 Then
                Me.Visible = False
                MessageBox.Show("There are no Schools with assigned ""Provider Ids""." & vbNewLine & vbNewLine &
                                "Use the ""Set School Provider IDs"" screen to set these links." & vbNewLine & vbNewLine &
                                "You will need to define these links before you can complete this form.", "Configuration Required", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.Close()
                Exit Sub
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Unexpected Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Closing raises FormClosing, but _isDirty is still False at this point, so nothing is
            ' saved.
            Me.Close()
        End Try
    End Sub

    Private Sub frmAgencySchoolLinks_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        cmbSchools.Focus()
        cmbSchools.Refresh()
        ' Remove stays disabled until the list box gains focus or its selection changes.
        btnRemove.Enabled = False
    End Sub

    Private Sub frmAgencySchoolLinks_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveCurrentSchool()
    End Sub

    Private Sub cmbSchools_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSchools.SelectedIndexChanged
        If _isLoading Then Exit Sub
        If _currentSelectedSchool IsNot Nothing Then
            ' The outgoing school's edits are saved before _currentSelectedSchool is replaced,
            ' because SaveCurrentSchool writes to whichever school that field holds.
            SaveCurrentSchool()
        End If
        Dim selectedSchool As RegionSchool = CType(cmbSchools.SelectedItem, RegionSchool)
        If selectedSchool Is Nothing Then Exit Sub
        _currentSelectedSchool = selectedSchool

        ' Load list of associated Agencies
        Dim linkRecords = StoredProcedures.GetExtrasDataRecords(KinderConnectShared.RecType.RECTYPE_AGENCY_SCHOOL_LINK)
        lstAgencies.Items.Clear()
        For Each key As String In linkRecords.Keys
            Dim agencyId As Integer = CInt(linkRecords(key).Data1)
            If linkRecords(key).SchoolId = selectedSchool.SchoolID Then
                For Each kca As KinderConnectAgency In _agencyList
                    If kca.AgencyId = agencyId Then
                        lstAgencies.Items.Add(kca)
                    End If
                Next
            End If
        Next

        btnRemove.Enabled = False
        SetAgencyListText()
    End Sub

    Private Sub cmbAgencyList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAgencyList.SelectedIndexChanged
        If _isLoading Then Exit Sub
        Dim selectedAgency As KinderConnectAgency = CType(cmbAgencyList.SelectedItem, KinderConnectAgency)
        ' Rejects a missing selection or an entry without a name or with a negative ID.
        If (selectedAgency Is Nothing) OrElse (selectedAgency.AgencyId < 0) OrElse (String.IsNullOrEmpty(selectedAgency.AgencyName)) Then Exit Sub

        ' Add selected Agency to list
        ' -> First, make sure Agency is not already in the list
        Dim recFound As Boolean
        ' Compares IDs, not object references, so the same agency cannot be listed twice for one
        ' school.
        For ndx = 0 To lstAgencies.Items.Count - 1
            If CType(lstAgencies.Items(ndx), KinderConnectAgency).AgencyId = selectedAgency.AgencyId Then
                recFound = True
                Exit For
            End If
        Next
        If Not recFound Then
            ' Not found, add to list
            lstAgencies.Items.Add(selectedAgency)
            _isDirty = True
        End If
        ' Reset comboBox
        If cmbAgencyList.SelectedIndex <> 0 Then
            ' Setting the index raises this event again; the guard above ends that second call.
            cmbAgencyList.SelectedIndex = 0
        End If

        SetAgencyListText()

    End Sub

    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        If lstAgencies.SelectedIndex < 0 Then Exit Sub
        Dim result As DialogResult = MessageBox.Show("This will remove the selected Agency from this Schools list of associated Agencies." &
                                                     vbNewLine & vbNewLine & "Are you sure?", "Remove", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        ' Only a Yes reply removes the agency, but the label text is refreshed either way.
        If result = Windows.Forms.DialogResult.Yes Then
            lstAgencies.Items.Remove(lstAgencies.SelectedItem)
            _isDirty = True
        End If
        SetAgencyListText()
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        ' Close raises FormClosing, which saves the current school's pending edits.
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub lstAgencies_GotFocus(sender As Object, e As EventArgs) Handles lstAgencies.GotFocus
        If lstAgencies.Items.Count <= 0 Then Exit Sub
        ' Focusing a non-empty list selects its first item, so Remove always has a target.
        lstAgencies.SelectedIndex = 0
        btnRemove.Enabled = True
    End Sub

    Private Sub lstAgencies_LostFocus(sender As Object, e As EventArgs) Handles lstAgencies.LostFocus
        If lstAgencies.Items.Count < 1 Then
            btnRemove.Enabled = False
        ElseIf lstAgencies.SelectedIndex < 0 Then
            ' Remove is disabled whenever focus leaves with nothing selected.
            btnRemove.Enabled = False
        End If
    End Sub

    Private Sub lstAgencies_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstAgencies.SelectedIndexChanged
        btnRemove.Enabled = True
    End Sub
#End Region

End Class
