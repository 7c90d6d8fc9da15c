Option Explicit On
Option Strict On
Imports System.Threading
Imports System.ComponentModel

''' <summary>
''' This form shows the children for one agency and school pair and checks each child's stored
''' Kinder Connect ID against the web service. The confirmed flags and accepted IDs are saved
''' through StoredProcedures.
''' </summary>
Friend NotInheritable Class frmChild

#Region "frmChild - Member Variables"

    ' bound to the agency combobox
    Private _agencyList As BindingList(Of KinderConnectAgency)
    ' bound to the school combobox
    Private _schoolsList As BindingList(Of RegionSchool)
    ' bound to the grid
    Private _childList As BindingList(Of KcPcChild)

    ''' <summary>
    ''' This is True only after a failed load, and it makes frmChild_FormClosing skip the save.
    ''' </summary>
    Private _globalClose As Boolean
    ''' <summary>
    ''' While either loading flag is True, the grid and combobox handlers return early, so binding
    ''' does not trigger saves, key moves or dirty marking.
    ''' </summary>
    Private _isLoadingComboBoxes As Boolean
    Private _isLoadingGrid As Boolean
    ''' <summary>
    ''' A value of -1 means nothing is selected yet. cmb_SelectedIndexChanged saves only when the
    ''' agency, school and UDF IDs are all set.
    ''' </summary>
    Private _schoolId As Integer = -1
    Private _agencyId As Integer = -1
    Private _providerId As Integer = -1
    Private _agencyUdf As Integer = -1
    Private _isDirty As Boolean
    ''' <summary>
    ''' Only one request can run at a time, because btnConfirm stays disabled until ProcessResponse
    ''' re-enables it.
    ''' </summary>
    Private _workThread As System.Threading.Thread

    ' Holder variables used to ensure we don't pass a parimeter to the child thread that the user might
    ' possibly change if we don't already have them tucked away securely
    Private _tstAgencyID As Integer
    ''' <summary>
    ''' These are copied on the GUI thread in btnConfirm_Click and only read by GetKcChildID.
    ''' </summary>
    Private _tstProviderID As Integer
    Private _tstPassword As String
    Private _tstFirstName As String
    Private _tstLastName As String
    Private _tstMiddle As String
    Private _tstDob As Date

    ' Delegate for response to remote call 
    Private Delegate Sub DelegateComplete(ByVal resp As ChildIDResponse)
    ' Delegate for update to GUI Control (progress)
    Private OnComplete As DelegateComplete = AddressOf ProcessResponse

#End Region   '* frmChild - Member Variables

#Region "frmChild - Load Methods "

    Private Sub frmChild_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Check that the Kinder Connect password has been set in the registry and is available 
        ' (This should have been set using the setup form)
        If (KinderConnectPassword Is Nothing) OrElse (String.IsNullOrEmpty(KinderConnectPassword.PasswordValue)) Then
            MessageBox.Show(Me, "The Kinder Connect Password needs to be set." & vbCrLf & vbCrLf & _
                            "Use the ""Set School Provider IDs"" screen to set the password.", _
                            "Prior Configuration Required", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.Close()
            Exit Sub
        End If

        If String.IsNullOrEmpty(KinderConnectServiceUrl) Then
            MessageBox.Show(Me, "You must first configure the Kinder Connect Service URL by using the ""Set Kinder Connect URLs"" function.", _
                "Configuration is Incomplete", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.Close()
            Exit Sub
        End If

        ' indicate that datbinding is about to occur
        _isLoadingComboBoxes = True

        ' Load Data 
        If Not LoadData() Then
            ' This is set before Close so that frmChild_FormClosing does not try to save a list
            ' that was never loaded.
            _globalClose = True
            Close()
        End If

        ' data binding complete
        _isLoadingComboBoxes = False

        ' This runs after _isLoadingComboBoxes is cleared, so the change event is handled and
        ' loads the grid for the first agency and school.
        If Me.cmbSchool.Items.Count > 0 Then
            ' set the combobox selcection to the first item which will kick off an SelectedIndexChanged 
            ' event that will activate the grid with valid data
            Me.cmbSchool.SelectedIndex = 0
        End If

    End Sub

    Private Sub frmChild_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        ' set the focus appropriately
        FocusGrid()
    End Sub

    ''' <summary>
    ''' Every close path saves pending changes, except when LoadData failed and there is nothing
    ''' loaded.
    ''' </summary>
    Private Sub frmChild_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' we are good to go if the dev has requested that we bypass this save 
        If _globalClose Then Exit Sub

        ' save the grid data to the database if dirty
        SaveData()
    End Sub

#End Region '* frmChild - Load Methods 

#Region "frmChild - Grid Painting and Clicking - Supressed"

    Private Sub FocusGrid()
        ' Once the initial load is complete, attempt to give the datagridview the focus if it has rows
        If (Grid1.RowCount > 0) Then
            ' the onload event does not provide adaquate sizing information and this is a 'cleaner' solution
            ' then the potential redraw-issue where the load event can trigger a grid resize that leads to
            ' grid redraw flicker
            Grid1.Focus()
            Grid1.Rows(0).Cells(colPcKcChildId.Index).Selected = True
            Grid1.Refresh()
        End If
    End Sub

    Private Sub Grid1_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs) Handles Grid1.CellPainting
        ' Paint the current cell without the default focus cue and draw a focus rectangle inside its bounds
        ' A grid bound to a school with no children has no current cell.
        If Grid1.Focused AndAlso Grid1.CurrentCell IsNot Nothing AndAlso _
           e.ColumnIndex = Grid1.CurrentCell.ColumnIndex AndAlso _
           e.RowIndex = Grid1.CurrentCell.RowIndex Then

            e.Paint(e.CellBounds, DataGridViewPaintParts.Background Or DataGridViewPaintParts.Border Or _
                                  DataGridViewPaintParts.ContentBackground Or DataGridViewPaintParts.ContentForeground Or _
                                  DataGridViewPaintParts.SelectionBackground)
            ' The rectangle is shrunk by one pixel so its right and bottom edges fall inside the
            ' cell. For example, an 80x22 cell gets a 79x21 rectangle at the same origin.
            Dim myBounds As New Rectangle(e.CellBounds.X, e.CellBounds.Y, _
                                          e.CellBounds.Width - 1, _
                                          e.CellBounds.Height - 1)
            ControlPaint.DrawFocusRectangle(e.Graphics, myBounds)
            e.Handled = True

        End If
    End Sub

    Private Sub Grid1_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Grid1.CurrentCellChanged
        ' Do not allow altering the first column nor the hide-able columns
        If _isLoadingComboBoxes OrElse _isLoadingGrid Then Exit Sub

        ' The visible columns are the name, the date of birth, the Kinder Connect ID and the
        ' confirmed box, and arrow keys step over hidden ones. Each move below lands on the Kinder
        ' Connect ID.
        Select Case Me.Grid1.CurrentCellAddress.X
            Case colFullName.Index : SendKeys.Send("{Right 2}")
            Case colPcDob.Index : SendKeys.Send("{Right 1}")
            Case colIsConfirmed.Index : SendKeys.Send("{Left 1}")
        End Select

    End Sub

    Private Sub Grid1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Grid1.KeyDown
        ' Tab from the ID column commits the edit and jumps to Confirm instead of moving on to the
        ' read-only checkbox.
        If Me.Grid1.Rows.Count > 0 AndAlso Me.Grid1.CurrentCell.ColumnIndex = colPcKcChildId.Index Then
            Select Case e.KeyCode
                Case Keys.Tab
                    e.Handled = True
                    Me.Grid1.EndEdit()
                    Me.btnConfirm.Focus()
            End Select
        End If
    End Sub

    Private Sub Grid1_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles Grid1.CellValueChanged
        If _isLoadingComboBoxes OrElse _isLoadingGrid Then Exit Sub
        ' Only edits in the ID column mark the list for saving.
        If Me.Grid1.Rows.Count > 0 AndAlso Me.Grid1.CurrentCell.ColumnIndex = colPcKcChildId.Index Then _isDirty = True
    End Sub

    Private Sub Grid1_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles Grid1.EditingControlShowing
        ' The handlers below restrict the ID cell to digits and never leave it empty.
        If Me.Grid1.CurrentCell.ColumnIndex = colPcKcChildId.Index Then
            Dim tb As DataGridViewTextBoxEditingControl = CType(e.Control, DataGridViewTextBoxEditingControl)
            ' The grid reuses its editing control, so the handlers of an earlier edit come off first.
            RemoveHandler tb.KeyPress, AddressOf My_KeyPress
            RemoveHandler tb.KeyUp, AddressOf My_KeyUp
            AddHandler tb.KeyPress, AddressOf My_KeyPress
            AddHandler tb.KeyUp, AddressOf My_KeyUp
        End If
    End Sub

    Private Sub My_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' Control characters pass through so that Backspace still works.
        If Not Char.IsNumber(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub My_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        Dim tb As DataGridViewTextBoxEditingControl = CType(sender, DataGridViewTextBoxEditingControl)
        ' An emptied cell becomes "0", which is the value meaning "no ID".
        If tb.Text = String.Empty Then
            tb.Text = "0"
            tb.Refresh()
        End If
    End Sub

    Private Sub Grid1_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Grid1.CurrentCellDirtyStateChanged
        ' IMPORTANT: the checkbox column is bound to the IsConfirmed field in the datasource.
        ' For change tracking in the database we don't want the checkbox manipulation to mark
        ' the IsConfirmed field as dirty so we set it's value back to false whenever we run across
        ' the grid's dirty indication. This way we only detect user typing into the textbox.
        Dim child As KcPcChild = CType(Grid1.CurrentRow.DataBoundItem, KcPcChild)
        child.IsConfirmed = False
        Grid1.Refresh()
    End Sub

#End Region  '* frmChild - Grid Painting and Clicking   

#Region "frmChild - SProc (Data) Calls and Button CLick Events"

    Private Sub btnConfirm_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnConfirm.Click
        Dim rw As KcPcChild

        ' Do not run if there are no rows or no row is currently selected
        If (Grid1.Rows.Count < 1) Then Exit Sub
        If (Grid1.CurrentRow Is Nothing) Then Exit Sub
        If (Grid1.CurrentRow.DataBoundItem Is Nothing) Then Exit Sub

        ' Load the current record - Needed so the user-entered value can be stucked away from
        ' any possible additional changes from the user while the tread is processing the work
        rw = CType(Grid1.CurrentRow.DataBoundItem, KcPcChild)

        ' A date of 1 Jan 1900 is treated as "no date of birth". The request is not sent without a
        ' real date.
        If rw.PcDob = Constants.NullDate Then
            MessageBox.Show(Me, "The Child's record in Zalnevel must have a date of birth.", _
                            "Unable to Test", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Grid1.Focus()
            Exit Sub
        End If

        ' Lock current values so there is no risk they get changed while queued as a thread
        _tstAgencyID = _agencyId
        _tstProviderID = _providerId
        _tstPassword = KinderConnectPassword.PasswordValue
        _tstFirstName = rw.PcFirst
        _tstLastName = rw.PcLast
        _tstMiddle = rw.PcMiddle
        _tstDob = rw.PcDob

        ' Disable controls
        GroupBox1.Enabled = False
        ' ProcessResponse reads Grid1.CurrentRow when the answer arrives rather than using the
        ' snapshot. Disabling the grid's group box keeps that row from changing while the request
        ' runs.
        GroupBox2.Enabled = False
        btnCancel.Enabled = False
        btnExit.Enabled = False
        btnConfirm.Enabled = False

        ' Display progress controls
        Label4.Visible = True
        ProgressBar1.Visible = True
        ProgressBar1.MarqueeAnimationSpeed = 30
        ProgressBar1.Style = ProgressBarStyle.Marquee
        OutputLine("Start Request ChildID", OutStyle.HeaderBold)

        ' Start new thread to perform actual work (Get the ChildID from KC as a name-test)
        _workThread = New Thread(AddressOf GetKcChildID)
        _workThread.Start()

    End Sub

#End Region  '* frmChild - SProc (Data) Calls and Click Events     

#Region "frmChild - Cross thread methods for frmChild"

    Private Async Sub GetKcChildID()
        Dim response As ChildIDResponse
        response = Await WebServiceCalls.GetKinderConnectChildID(_tstAgencyID, _tstProviderID, _tstPassword, _tstFirstName, _tstMiddle, _tstLastName, _tstDob)

        ' Hand the response back to the GUI thread, unless the form was closed while the request ran
        If response IsNot Nothing AndAlso Not Me.IsDisposed Then
            ' After the Await the method may continue on a thread other than the GUI thread.
            ' Invoke runs ProcessResponse on the thread that owns the controls.
            Me.Invoke(OnComplete, response)
        End If
    End Sub

    ''' <summary>
    ''' This runs on the GUI thread. It re-enables the controls first, so every exit path below
    ''' leaves the form usable.
    ''' </summary>
    Private Sub ProcessResponse(ByVal response As ChildIDResponse)
        Dim s As String
        Dim rw As KcPcChild
        Dim caption As String
        Dim foundMatch As Boolean

        Const StdReAlert As String = "You may check your settings by returning to the main screen and clicking the <Set Provider IDs> button." & vbCrLf & vbCrLf & _
                                     "If your information appears correct, you may need to communicate directly with Kinder Connect for assistance."

        ' Allow user-input on this form
        GroupBox1.Enabled = True
        GroupBox2.Enabled = True
        btnCancel.Enabled = True
        btnExit.Enabled = True
        btnConfirm.Enabled = True

        ' Hide progress controls.
        Label4.Visible = False
        ProgressBar1.Enabled = False
        ProgressBar1.MarqueeAnimationSpeed = 0
        ProgressBar1.Visible = False

        rw = CType(Grid1.CurrentRow.DataBoundItem, KcPcChild)

        s = String.Empty

        ' Status 99 or 100 means no usable answer. This exits before Done, so the closing header
        ' line is not written.
        If (response.requestStatusID = 99 OrElse response.requestStatusID = 100) Then
            s = "Unable to obtain a valid response from the Kinder Connect Web Srevice: " + vbCrLf + vbCrLf + response.requestStatusText
            MessageBox.Show(Me, s, "Invalid Response", MessageBoxButtons.OK, MessageBoxIcon.Error)
            OutputLine(s, OutStyle.ErrBold)
            Grid1.Focus()
            Exit Sub
        End If

        ' Any nonzero status leaves the ID untouched. For -14, -3, -4 and -10 a previous
        ' confirmation is also cleared.
        If (response.requestStatusID <> 0) Then
            Select Case response.requestStatusID
                Case -14
                    ' Child name not found within the Agency:Provider system
                    s = "The selected child " + BuildChildName(rw.PcFirst, rw.PcMiddle, rw.PcLast) + " was not found within the given Agency:Provider system." + vbCrLf + vbCrLf +
                        "Confirm that the child's name ""Last - First - Middle Initial"" are all spelled correctly and that the child's date of birth is correct within Zalnevel. " + vbCrLf + vbCrLf +
                        "You may need to communicate directly with Kinder Connect to confirm the spelling of the child's name and the child's date of birth within the Kinder Connect system."
                    MessageBox.Show(Me, s, "Child not found", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    OutputLine(s.Replace(vbCrLf & vbCrLf, vbCrLf), OutStyle.ErrBold)
                    If rw.IsConfirmed Then
                        ' Just in case the child was confirmed before, reset the confirmed value to false and
                        ' cause the list to save the new data
                        Grid1.BeginEdit(False)
                        rw.IsConfirmed = False
                        ' _isDirty makes SaveData in frmChild_FormClosing write the cleared flag.
                        _isDirty = True
                        Grid1.EndEdit()
                    End If

                Case -10, -4, -3
                    ' Provider Not Valid (The Provider Number or the password was rejected from the Kinder Connect system).
                    ' Send back to user for account validation  
                    caption = ""
                    If response.requestStatusID = -3 Then
                        s = "The Provider ID " & CStr(_providerId) & " has been rejected as invalid." & vbCrLf + vbCrLf
                        caption = "Invalid Provider"
                    ElseIf response.requestStatusID = -4 Then
                        s = "The Provider Password or Provider ID has been rejected as invalid." & vbCrLf + vbCrLf
                        caption = "Provider Password or ID Failed"
                    ElseIf response.requestStatusID = -10 Then
                        s = "The Provider has been rejected as inactive." & vbCrLf + vbCrLf
                        caption = "Provider Inactive"
                    End If
                    s = s & StdReAlert
                    MessageBox.Show(Me, s, caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    OutputLine(s.Replace(vbCrLf & vbCrLf, vbCrLf), OutStyle.ErrBold)
                    If rw.IsConfirmed Then
                        ' Just in case the child was confirmed before, reset the confirmed value to false and
                        ' cause the list to save the new data
                        Grid1.BeginEdit(False)
                        rw.IsConfirmed = False
                        _isDirty = True
                        Grid1.EndEdit()
                    End If

                Case Else
                    s = "The Kinder Connect Web Service returned the following response: " & vbCrLf & _
                        " Response Status ID: " & response.requestStatusID & vbCrLf & _
                        " Response Message Text: " & response.requestStatusText & vbCrLf & _
                        "You may need to communicate directly with Kinder Connect for assistance with this Status ID."
                    OutputLine(s, OutStyle.ErrBold)
                    MessageBox.Show(Me, s, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Select
            GoTo Done
        End If

        ' On the initial return the status code will be "0" which shows that the call was successful
        ' BUT in some cases the count will be, zero, one or more than one
        If (response.childIDs.Count > 0) Then
            If response.childIDs.Count = 1 Then
                ' When the child only has one ID and the same is not matching the current value that value appears 
                ' highly likely to be the correct value because Kinder Connect has confirmed the correct format
                ' within it's system in their limited system search is use to verify the child's identity
                If (rw.PcKcChildId = response.childIDs(0).id) Then
                    s = "The Kinder Connect ID has been confirmed for: " + BuildChildName(rw.PcFirst, rw.PcMiddle, rw.PcLast)
                    MessageBox.Show(Me, s, "ID Found", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    OutputLine(s, OutStyle.InfoBold)
                    If rw.IsConfirmed = False Then
                        Grid1.BeginEdit(False)
                        rw.IsConfirmed = True
                        _isDirty = True
                        Grid1.EndEdit()
                        Grid1.Refresh()
                    End If
                Else
                    caption = String.Empty
                    ' A value of 0 means no ID has been entered. The ID editor also turns a blank
                    ' cell into 0.
                    If (rw.PcKcChildId = 0) Then '----- The current ID is not set at all
                        caption = "ID Found"
                        s = "Kinder Connect returned the ID: " + CStr(response.childIDs(0).id) + " for this Child." + vbCrLf + vbCrLf + "Choose Yes to accept this ID or choose No to cancel."
                        OutputLine(s.Replace(vbCrLf & vbCrLf, vbCrLf), OutStyle.InfoBold)
                    Else '+++++ Does not match the user entered ID
                        caption = "Found ID does not match Entered ID"
                        s = "Kinder Connect returned the ID: " + CStr(response.childIDs(0).id) + " for this Child.  " & _
                            "This does not match the ID that you entered into Zalnevel." + vbCrLf + vbCrLf & _
                            "Choose Yes to update the ID to the one that Kinder Connect returned or choose No to cancel." + vbCrLf + vbCrLf & _
                            "You may want to contact Kinder Connect directly to verify the Child's ID."
                        OutputLine(s.Replace(vbCrLf & vbCrLf, vbCrLf), OutStyle.InfoBold)
                    End If
                    If MessageBox.Show(Me, s, caption, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                        Grid1.BeginEdit(False)
                        rw.IsConfirmed = True
                        _isDirty = True
                        Grid1.EndEdit()
                        ' Yes replaces the stored ID with the returned one and marks it confirmed.
                        ' No changes nothing. It is set after EndEdit, which under Mono writes the
                        ' open ID cell's old text back into the row.
                        rw.PcKcChildId = response.childIDs(0).id
                        Grid1.Refresh()
                        OutputLine("Is confirmed set to true", OutStyle.InfoBold)
                    End If
                End If
            Else
                ' If more than one id is returned loop through them to see if one or more of the ID's returned matched the 
                ' existing value
                For ix As Integer = 0 To response.childIDs.Count - 1

                    If response.childIDs(ix).id = rw.PcKcChildId Then
                        ' at least one value was a match
                        foundMatch = True
                        Exit For
                    End If

                Next ix

                If foundMatch Then
                    s = "Kinder Connect returned more-than-one ID for this child (" & BuildIDList(response.childIDs) & "). One of these is a match for the ID entered in Zalnevel." + vbCrLf + vbCrLf + _
                        "Select Yes to confirm the value entered into Zalnevel select No to cancel." + vbCrLf + vbCrLf + _
                        "You may want to contact Kinder Connect directly to resolve the confusion over this Child's ID!"
                    OutputLine(s.Replace(vbCrLf & vbCrLf, vbCrLf), OutStyle.InfoBold)
                    If MessageBox.Show(Me, s, "ID Found", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        ' This dialog does not change the ID entered in Zalnevel, only the confirmed flag is set
                        If rw.IsConfirmed = False Then
                            Grid1.BeginEdit(False)
                            rw.IsConfirmed = True
                            _isDirty = True
                            Grid1.EndEdit()
                            Grid1.Refresh()
                        End If
                    End If
                Else
                    ' The ID returned(s) did not match the ID in Zalnevel - 
                    s = "Kinder Connect returned more than one ID for this child (" & BuildIDList(response.childIDs) & ") but none of them match the ID entered in Zalnevel." + vbCrLf + vbCrLf + _
                        "You will need to contact Kinder Connect directly to resolve this issue!"
                    OutputLine(s.Replace(vbCrLf & vbCrLf, vbCrLf), OutStyle.ErrBold)
                    MessageBox.Show(Me, s, "ID Not Found", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    If rw.IsConfirmed = True Then
                        Grid1.BeginEdit(False)
                        rw.IsConfirmed = False
                        _isDirty = True
                        Grid1.EndEdit()
                    End If
                End If
            End If
            GoTo Done
        End If
        ' The code should not run into this case which is likely to indicate a case where the web service did not return error messages as expected
        ' Display a generic message here just in case
        s = "The initial response status code ""0"" indicates success however the Child ID List did not contain any values."
        MessageBox.Show(Me, s, "Child not found", MessageBoxButtons.OK, MessageBoxIcon.Error)
        OutputLine(s, OutStyle.ErrBold)
Done:
        OutputLine("End Request ChildID" + vbCrLf, OutStyle.HeaderBold)
        Grid1.Focus()
    End Sub

    Private Function BuildChildName(f As String, m As String, l As String) As String
        ' In VB, Nothing compares equal to String.Empty, so a missing middle name takes the Else
        ' branch. For example, "Last", "First", "M" gives "Last First, M", and "Last", "First", ""
        ' gives "Last First".
        If (m <> String.Empty) Then
            Return (l + " " + f + ", " + m).Trim
        Else
            Return (l + " " + f).Trim
        End If
    End Function

    Private Function BuildIDList(li As List(Of ChildIDResponseItem)) As String
        Dim n As String = String.Empty
        For ix As Integer = 0 To li.Count - 1
            n += (li(ix).id.ToString + ", ")
        Next
        ' For example, IDs 12 and 34 build "12, 34, ". Trim leaves "12, 34," and Trim(","c) gives
        ' "12, 34". An empty list gives "".
        Return n.Trim.Trim(","c)
    End Function

#End Region  '* frmChild - Cross thread methods for frmChild 

#Region "frmChild - Exit and Cancel Buttons"

    ''' <summary>
    ''' Closing still goes through frmChild_FormClosing, so pending changes are saved even on
    ''' Cancel.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExit.Click
        ' Setting DialogResult closes the form only when it was shown with ShowDialog. That close
        ' also saves through frmChild_FormClosing.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

#End Region  '* frmChild - Exit and Cancel Buttons   

#Region "frmChild - Combos and Grid Data Load \ Save code"

    ' Load the data into the comboboxes that will support a parent / child data relationship that
    ' allows a School\Provider combination record to be linked to an agency.
    Private Function LoadData() As Boolean
        Dim extrasRecords As Dictionary(Of String, ExtrasDataRecord)

        ' Each record gives the agency ID from KeyValue, the UDF ID from Data1 and the name from
        ' Data2. CInt throws if any of these is not numeric.
        extrasRecords = StoredProcedures.GetExtrasDataRecords(RecType.RECTYPE_AGENCY_USER_DEFINED_LINK)
        Me._agencyList = New BindingList(Of KinderConnectAgency)
        Dim agency As KinderConnectAgency = Nothing
        ' Build list entries
        For Each k As String In extrasRecords.Keys
            agency = New KinderConnectAgency
            agency.AgencyId = CInt(extrasRecords(k).KeyValue)
            agency.AgencyName = extrasRecords(k).Data2
            agency.UserDefinedFieldId = CInt(extrasRecords(k).Data1)
            agency.UdfName = StoredProcedures.GetUdfNameForAgency(agency.UserDefinedFieldId)
            _agencyList.Add(agency)
        Next

        If _agencyList.Count < 1 Then
            MessageBox.Show("Warning: Agencies have not yet been linked to Child User Defined Fields." & vbCrLf & vbCrLf & _
                            "Use the ""Set Agency User Defined Field"" screen to set these links." & vbCrLf & vbCrLf & _
                            "You will need to define these links before you can complete this form.", _
                            "Prior Configuration Required", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        Else
            ' Bind list to combo box
            Me.cmbAgency.DataSource = _agencyList
            Me.cmbAgency.DisplayMember = "AgencyName"
            Me.cmbAgency.ValueMember = "AgencyId"
            ' The change event raised here is ignored because _isLoadingComboBoxes is still True.
            Me.cmbAgency.SelectedIndex = 0
        End If

        ' Only schools that have a provider-link record keyed by their SchoolID string are listed.
        ' Data1 of that record is the provider ID.
        extrasRecords = StoredProcedures.GetExtrasDataRecords(RecType.RECTYPE_SCHOOL_PROVIDER_ID_LINK)
        Me._schoolsList = New BindingList(Of RegionSchool)

        ' Filter down to all schools that have been linked to a Provider ID
        For Each r As RegionSchool In RegionSchoolList
            If extrasRecords.ContainsKey(r.SchoolID.ToString) Then
                Dim school As New RegionSchool
                school.SchoolID = r.SchoolID
                school.SchoolName = r.SchoolName
                school.SchoolProviderID = CInt(extrasRecords(r.SchoolID.ToString).Data1)
                _schoolsList.Add(school)
            End If
        Next

        If _schoolsList.Count < 1 Then
            MessageBox.Show("Warning: There are no Schools with assigned ""Provider Ids""." & vbCrLf & vbCrLf & _
                            "Use the ""Set School Provider IDs"" screen to set these links." & vbCrLf & vbCrLf & _
                            "You will need to define these links before you can complete this form.", _
                            "Prior Configuration Required", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        Else
            ' Bind list to combo box
            Me.cmbSchool.DataSource = _schoolsList
            Me.cmbSchool.DisplayMember = "SchoolName"
            Me.cmbSchool.ValueMember = "SchoolID"
            ' Left at -1 on purpose. Binding already selects item 0, so setting 0 again in
            ' frmChild_Load would raise no SelectedIndexChanged and the grid would never load.
            Me.cmbSchool.SelectedIndex = -1
        End If

        Return True

    End Function

    Private Sub SaveData()
        ' Save any changed children objects to SQL
        If _isDirty Then
            StoredProcedures.SaveChildIdIsConfirmedRecords(_schoolId, _agencyId, _agencyUdf, _childList)
            ' The flag is reset only here. The save on a combobox change leaves it set.
            _isDirty = False
        End If
    End Sub

    Private Sub cmb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAgency.SelectedIndexChanged, cmbSchool.SelectedIndexChanged

        ' Only store-back if this is not the first time through or the result of a dataload
        If _isLoadingComboBoxes Then Exit Sub
        ' Grid handlers are suppressed while the list is swapped out.
        _isLoadingGrid = True

        ' Stucked away current data back to SQL before swapping out with new data
        If _childList IsNot Nothing AndAlso _childList.Count > 0 AndAlso _agencyId <> -1 AndAlso _schoolId <> -1 AndAlso _agencyUdf <> -1 Then
            StoredProcedures.SaveChildIdIsConfirmedRecords(_schoolId, _agencyId, _agencyUdf, _childList)

        End If

        ' Load select objects
        Dim agy As KinderConnectAgency = CType(Me.cmbAgency.SelectedItem, KinderConnectAgency)
        Dim sch As RegionSchool = CType(Me.cmbSchool.SelectedItem, RegionSchool)

        If agy IsNot Nothing AndAlso sch IsNot Nothing Then
            ' Assign context IDs
            _agencyId = agy.AgencyId
            _schoolId = sch.SchoolID
            _providerId = sch.SchoolProviderID
            _agencyUdf = agy.UserDefinedFieldId

            ' Update UDF Textbox
            lblUDF.Text = agy.UdfName

            ' Create and bind a new list of children to the grid
            _childList = StoredProcedures.GetChildren(_schoolId, _agencyUdf)

            ' Set the confirmed flag from the saved values
            Dim codes As Dictionary(Of String, ExtrasDataRecord)
            codes = StoredProcedures.GetExtrasDataRecords(RecType.RECTYPE_KC_CHILD_ID_CONFIRMED)

            Dim searchKey As String = String.Empty
            If (codes IsNot Nothing) Then
                For Each rw As KcPcChild In _childList
                    ' The key is the three IDs joined with "_", as SaveChildIdIsConfirmedRecords
                    ' writes it. For example, person 12, agency 3 and school 45 give "12_3_45".
                    searchKey = rw.PcPersonId.ToString + "_" + agy.AgencyId.ToString + "_" + sch.SchoolID.ToString
                    If codes.ContainsKey(searchKey) Then
                        If codes(searchKey).SchoolId = sch.SchoolID AndAlso _
                           CInt(codes(searchKey).Data1) = agy.AgencyId Then
                            rw.IsConfirmed = True
                        End If
                    End If
                Next
            End If

            _isLoadingGrid = False

            ' Bind new datasource (children) to the Grid
            Grid1.DataSource = _childList

            ' This puts the cursor on the first row's ID cell.
            FocusGrid()
        End If

    End Sub

#End Region  '* frmChild - Combos and Grid Data Load \ Save code

End Class
