' Shows the shared region-school list in a grid, in one of two modes fixed at construction. In
' choose mode the user ticks schools to process, with a check-all box; in configure mode the user
' types a provider ID per school and a password. Load binds the grid through LoadGridData. The
' click, mouse and key handlers toggle Selected on the bound RegionSchool objects, then resync
' chkAll through AreAllSelected with _isCheckingAll cleared. On closing, OK in configure mode
' saves and reloads the data, while Cancel in choose mode restores the selection captured at load.
Imports System.ComponentModel

Friend NotInheritable Class frmRegionsSchools

    ''' <summary>
    ''' Every handler branches on this value, so behaviour differs per mode throughout the form.
    ''' </summary>
    Private _mode As KinderConnectShared.FrmRegionsSchoolsMode
    ''' <summary>
    ''' Holds the IDs of the schools that were Selected when choose mode loaded; grid edits change
    ''' the shared RegionSchool objects directly, so FormClosing uses this snapshot on Cancel to put
    ''' the flags back.
    ''' </summary>
    Private _originalSelectedSchools As List(Of Integer) = New List(Of Integer)
    ''' <summary>
    ''' True while LoadGridData binds the grid; binding moves the current cell, and
    ''' CurrentCellChanged must not send keystrokes then.
    ''' </summary>
    Private _isLoading As Boolean
    ''' <summary>
    ''' Set by Exit before Close so CurrentCellChanged stops steering the cursor while the form
    ''' closes.
    ''' </summary>
    Private _isClosing As Boolean
    ''' <summary>
    ''' Gate read by chkAll_CheckedChanged; handlers clear it before setting chkAll.Checked so that
    ''' a resync does not overwrite every school's flag, while a user click on chkAll (gate True)
    ''' applies to all rows.
    ''' </summary>
    Private _isCheckingAll As Boolean = True
    ''' <summary>
    ''' Built only in choose mode, holding the same objects as the shared list; SetCheckState and
    ''' AreAllSelected iterate it, so they rely on LoadGridData having run in that mode.
    ''' </summary>
    Private _schoolListForChooseSchool As BindingList(Of RegionSchool)

    Public Sub New(ByVal mode As KinderConnectShared.FrmRegionsSchoolsMode)
        InitializeComponent()
        _mode = mode
    End Sub

    Private Sub frmRegionsSchools_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' A missing or empty list warns and closes before any binding happens.
        If KinderConnectShared.RegionSchoolList Is Nothing OrElse KinderConnectShared.RegionSchoolList.Count < 1 Then
            MessageBox.Show("There are no Schools exposed to the current user or there are no Schools configured in Zalnevel." & vbCrLf & vbCrLf,
                "Configuration Required", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.Close()
            Return
        End If
        ' The flag brackets the binding because clearing and setting DataSource raise
        ' CurrentCellChanged.
        _isLoading = True
        Me.Grid1.DataSource = Nothing
        Me.LoadGridData()
        _isLoading = False
    End Sub

    Private Sub frmRegionsSchools_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' Places the first current cell per mode, then positions chkAll once the form is shown and
        ' the grid has its final layout.
        If (Grid1.RowCount > 0) Then
            If _mode = KinderConnectShared.FrmRegionsSchoolsMode.ConfigureSchools Then
                Grid1.Rows(0).Cells(Grid1.Columns("colSchoolProviderID").Index).Selected = True
                Grid1.Refresh()
            ElseIf _mode = KinderConnectShared.FrmRegionsSchoolsMode.ChooseSchools Then
                Grid1.Rows(0).Cells(Grid1.Columns("colSelected").Index).Selected = True
                Grid1.Refresh()
            End If
        End If
        PositionCheckAllCheckBox()
    End Sub

    Private Sub frmRegionsSchools_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Closing with the window's close box on a dialog also yields Cancel, so it takes the
            ' restore path too.
            If Me.DialogResult = DialogResult.OK Then
                If _mode <> KinderConnectShared.FrmRegionsSchoolsMode.ChooseSchools Then
                    Me.SaveValues()
                End If
            ElseIf Me.DialogResult = DialogResult.Cancel AndAlso _mode = KinderConnectShared.FrmRegionsSchoolsMode.ChooseSchools Then
                ' Clears every flag first, then re-selects each school whose ID is in the
                ' snapshot; the snapshot spans the whole shared list, so schools hidden from the
                ' choose grid are restored as well.
                For Each obj As RegionSchool In KinderConnectShared.RegionSchoolList
                    obj.Selected = False
                Next
                For Each schoolId As Integer In _originalSelectedSchools
                    For Each obj As RegionSchool In KinderConnectShared.RegionSchoolList
                        If obj.SchoolID = schoolId Then
                            obj.Selected = True
                        End If
                    Next
                Next
            End If
        Catch UnExpectedException As Exception
            ' Any error forces Cancel and is reported; the close itself still goes ahead.
            Me.DialogResult = DialogResult.Cancel
            MessageBox.Show("Error in frmRegionsSchoolsFormClosing: " & vbCrLf & vbCrLf & UnExpectedException.Message,
                "KinderConnect Program", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        ' The OK path; _isClosing is set before Close so focus changes during closing trigger no
        ' keystrokes.
        _isClosing = True
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub PositionCheckAllCheckBox()
        ' Centres chkAll over colSelected, taken as the grid's rightmost column; e.g. grid 400,
        ' column 60, box 14 gives 340 + 46 \ 2 = 363.
        Dim rightPosition As Integer = Me.Grid1.Width - colSelected.Width + (colSelected.Width - chkAll.Width) \ 2
        Dim vsbScroller As Integer = 0
        ' A visible vertical scroll bar shifts the columns left by its width, e.g. 17 moves 363 to
        ' 346; the top stays 5 pixels inside the grid, which is chkAll's parent in choose mode.
        For Each obj As Control In Me.Grid1.Controls
            Dim vsb As VScrollBar = TryCast(obj, VScrollBar)
            If vsb IsNot Nothing AndAlso vsb.Visible Then 'this is important if the form is minimized and then restored the dimensions are not necessarily zero
                vsbScroller = vsb.Width
            End If
        Next obj
        chkAll.SetBounds(rightPosition - vsbScroller, 5, chkAll.Width, chkAll.Height)
    End Sub

    Private Sub Grid1_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs) Handles Grid1.CellPainting
        'Turn off the nice cell selection colors, draw the cell using the
        'colors in the default style, then draw the focus rectangle overtop
        'of the existing colors.
        If Grid1.Focused AndAlso Grid1.CurrentCell IsNot Nothing _
            AndAlso e.ColumnIndex = Grid1.CurrentCell.ColumnIndex _
            AndAlso e.RowIndex = Grid1.CurrentCell.RowIndex Then
            e.Paint(e.CellBounds, DataGridViewPaintParts.Background Or _
                DataGridViewPaintParts.Border Or _
                DataGridViewPaintParts.ContentBackground Or _
                DataGridViewPaintParts.ContentForeground Or _
                DataGridViewPaintParts.SelectionBackground)

            ' Shrinking by one pixel keeps the focus rectangle's right and bottom edges inside the
            ' cell.
            Dim cellInside As New Rectangle(e.CellBounds.X, e.CellBounds.Y, _
                e.CellBounds.Width - 1, e.CellBounds.Height - 1)

            ControlPaint.DrawFocusRectangle(e.Graphics, cellInside)
            ' Handled stops the default painting from drawing over the focus rectangle.
            e.Handled = True
        End If
    End Sub

    Private Sub Grid1_CurrentCellChanged(sender As Object, e As EventArgs) Handles Grid1.CurrentCellChanged
        ' Keeps the cursor off the leading columns: from colAsLoadedschoolProviderID two Right
        ' keystrokes, from colPK one; both mode branches do the same, and any error is swallowed.
        If _isLoading OrElse _isClosing Then Return
        Try
            Dim column As Integer = Me.Grid1.CurrentCellAddress.X
            If _mode = KinderConnectShared.FrmRegionsSchoolsMode.ConfigureSchools Then
                If column = colAsLoadedschoolProviderID.Index Then
                    SendKeys.Send("{Right 2}")
                ElseIf column = colPK.Index Then
                    SendKeys.Send("{Right 1}")
                End If
            ElseIf _mode = KinderConnectShared.FrmRegionsSchoolsMode.ChooseSchools Then
                If column = colAsLoadedschoolProviderID.Index Then
                    SendKeys.Send("{Right 2}")
                ElseIf column = colPK.Index Then
                    SendKeys.Send("{Right 1}")
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Grid1_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles Grid1.CellContentClick
        ' Only colSelected clicks are handled; dirtying and ending the edit commits the tick to
        ' Selected at once rather than when the cell loses focus.
        Dim isCheckBoxCell As Boolean = TypeOf Grid1.Columns(e.ColumnIndex) Is DataGridViewCheckBoxColumn
        If isCheckBoxCell Then
            Dim name As String = Grid1.Columns(e.ColumnIndex).Name
            If name = "colSelected" Then
                Grid1.NotifyCurrentCellDirty(True)
                Grid1.EndEdit()
                Grid1.UpdateCellValue(e.ColumnIndex, e.RowIndex) 'update the binding list for gui and ram
                Grid1.Refresh()
                ' The gate is cleared around the resync so chkAll only mirrors the rows and does
                ' not reset them all.
                _isCheckingAll = False
                chkAll.Checked = AreAllSelected()
                _isCheckingAll = True
                Application.DoEvents()
            End If
        End If
    End Sub

    Private Sub Grid1_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles Grid1.CellMouseDown
        'if a cell other than the current cell is clicked, this is its opportunity to handle it
        If _mode = KinderConnectShared.FrmRegionsSchoolsMode.ChooseSchools AndAlso
            Not (e.X > 27 And e.X < 41) AndAlso 'rows that are empty do not allow the drawing of the check box and so e.x is not between 28 and 40
            e.RowIndex > -1 Then
            Grid1.EndEdit()
            ' Toggles the bound school itself, then resyncs chkAll behind the gate like the other
            ' toggle paths.
            Dim school As RegionSchool = DirectCast(Grid1.Rows(e.RowIndex).DataBoundItem, RegionSchool)
            school.Selected = Not school.Selected
            Grid1.Refresh()
            _isCheckingAll = False
            chkAll.Checked = AreAllSelected()
            _isCheckingAll = True
            Application.DoEvents()
        End If
    End Sub

    Private Sub Grid1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Grid1.KeyDown
        ' Space toggles the current row in choose mode; Tab leaves the grid for btnCancel in
        ' choose mode or txtPassword in configure mode.
        If Grid1.CurrentRow Is Nothing OrElse Not Grid1.CurrentRow.Index > -1 Then Return
        If _mode = KinderConnectShared.FrmRegionsSchoolsMode.ChooseSchools Then
            If e.KeyCode = Keys.Space Then
                e.Handled = True 'this turns off the system "ding" for anything but a tab key in this instance
                Grid1.EndEdit()
                Dim school As RegionSchool = DirectCast(Grid1.CurrentRow.DataBoundItem, RegionSchool)
                school.Selected = Not school.Selected
                Grid1.Refresh()
                _isCheckingAll = False
                chkAll.Checked = AreAllSelected()
                _isCheckingAll = True
                Application.DoEvents()
            ElseIf e.KeyCode = Keys.Tab Then
                e.Handled = True 'this turns off the system "ding" for anything but a tab key in this instance
                Grid1.EndEdit()
                btnCancel.Focus()
            End If
        ElseIf _mode = KinderConnectShared.FrmRegionsSchoolsMode.ConfigureSchools Then
            If e.KeyCode = Keys.Tab Then
                e.Handled = True 'this turns off the system "ding" for anything but a tab key in this instance
                Grid1.EndEdit()
                txtPassword.Focus()
            End If
        End If
    End Sub

    Private Sub Grid1_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles Grid1.EditingControlShowing
        ' Only provider ID edits in configure mode get filtering; the cast assumes that column
        ' edits through a text box.
        If _mode <> KinderConnectShared.FrmRegionsSchoolsMode.ConfigureSchools Then Return
        If Grid1.CurrentCell.ColumnIndex <> colSchoolProviderID.Index Then Return
        Dim tb As DataGridViewTextBoxEditingControl = CType(e.Control, DataGridViewTextBoxEditingControl)
        ' The grid reuses its editing control, so the handlers of an earlier edit come off first.
        RemoveHandler tb.KeyPress, AddressOf My_KeyPress
        RemoveHandler tb.KeyUp, AddressOf My_KeyUp
        AddHandler tb.KeyPress, AddressOf My_KeyPress
        AddHandler tb.KeyUp, AddressOf My_KeyUp
    End Sub

    Private Sub My_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' Digits and control characters such as Backspace pass; every other typed key is dropped.
        If Not Char.IsNumber(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub My_KeyUp(sender As Object, e As KeyEventArgs)
        Dim tb As DataGridViewTextBoxEditingControl = CType(sender, DataGridViewTextBoxEditingControl)
        ' An emptied box is refilled with "0", so the provider ID text is never blank.
        If tb.Text = String.Empty Then
            tb.Text = "0"
            tb.Refresh()
        End If
    End Sub

    Private Sub Grid1_GotFocus(sender As Object, e As EventArgs) Handles Grid1.GotFocus
        If Me.Grid1.Rows.Count = 0 OrElse Me.Grid1.SelectedCells Is Nothing Then Return
    End Sub

    Private Sub LoadGridData()

        Dim bs As New BindingSource

        If _mode = KinderConnectShared.FrmRegionsSchoolsMode.ChooseSchools Then
            ' The snapshot is taken over the full shared list, before filtering.
            _originalSelectedSchools.Clear()
            For Each school As RegionSchool In KinderConnectShared.RegionSchoolList
                If school.Selected Then
                    _originalSelectedSchools.Add(school.SchoolID)
                End If
            Next
            _schoolListForChooseSchool = New BindingList(Of RegionSchool)
            For Each school As RegionSchool In KinderConnectShared.RegionSchoolList
                ' Schools whose provider ID is zero or negative are left out of the choose grid.
                If school.SchoolProviderID > 0 Then
                    Me._schoolListForChooseSchool.Add(school)
                End If
            Next
            bs.DataSource = Me._schoolListForChooseSchool

            Me.Grid1.DataSource = bs
            Me.Grid1.Columns("colSchoolProviderID").Visible = False
            Me.Grid1.SelectionMode = DataGridViewSelectionMode.FullRowSelect

            Me.Label2.Visible = False
            Me.Label1.Visible = False
            Me.txtPassword.Visible = False

            ' Parenting chkAll to the grid makes its coordinates grid-relative, which
            ' PositionCheckAllCheckBox depends on.
            chkAll.Parent = Me.Grid1
            chkAll.Visible = True
            chkAll.Checked = AreAllSelected()

            Me.lblTopInfo.Text = "Select the Schools that you want to process."

            Me.Text = "Regions and Schools"
        Else
            ' Configure mode binds the shared list itself, so typed provider IDs land on the
            ' shared objects that SaveValues writes out.
            bs.DataSource = KinderConnectShared.RegionSchoolList
            Me.Grid1.DataSource = bs
            Me.Grid1.Columns("colSelected").Visible = False
            Me.Grid1.SelectionMode = DataGridViewSelectionMode.FullRowSelect

            Me.Label2.Visible = True
            Me.Label1.Visible = True
            Me.txtPassword.Visible = True
            chkAll.Visible = False
            Me.lblTopInfo.Text = "Enter the KinderConnect Provider ID for each participating School"

            Me.Text = "Zalnevel School to KinderConnect ProviderID links"
        End If
        ' The password is fetched and copied into the text box in both modes, though only
        ' configure mode shows it.
        StoredProcedures.GetKinderConnectPassword()
        Me.txtPassword.Text = KinderConnectShared.KinderConnectPassword.PasswordValue

    End Sub

    Private Sub SaveValues()
        ' Ends editing on the grid
        Me.Grid1.EndEdit()
        If _mode = KinderConnectShared.FrmRegionsSchoolsMode.ConfigureSchools Then
            ' Saves the links, then the trimmed password, then reloads regions and schools for the
            ' current user so the shared list reflects what was stored.
            StoredProcedures.SaveSchoolProviderIdLinkRecords(KinderConnectShared.RegionSchoolList)
            Me.txtPassword.Text = Me.txtPassword.Text.Trim
            KinderConnectShared.KinderConnectPassword.PasswordValue = Me.txtPassword.Text
            StoredProcedures.SaveKinderConnectPassword()
            StoredProcedures.GetRegionsAndSchools(KinderConnectShared.ZalnevelUserInfoInstance.UserId)
        End If
    End Sub

    Private Sub chkAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkAll.CheckedChanged
        ' Applies the box's state to all rows only when the gate is True; the gate is then reset
        ' to True unconditionally.
        If _isCheckingAll Then
            If chkAll.Checked Then SetCheckState(True) Else SetCheckState(False)
        End If
        _isCheckingAll = True
    End Sub

    Private Sub SetCheckState(state As Boolean)

        ' Writes through the filtered list to the shared objects; RefreshEdit makes the current
        ' cell show the new value too.
        For Each school As RegionSchool In _schoolListForChooseSchool
            school.Selected = state
        Next
        Grid1.RefreshEdit()
        Grid1.Refresh()
    End Sub

    Private Function AreAllSelected() As Boolean
        ' Stops at the first unselected school, e.g. with three schools and the second unticked it
        ' returns False there; an empty list returns True.
        For Each school As RegionSchool In _schoolListForChooseSchool
            If Not school.Selected Then Return False
        Next
        Return True
    End Function
End Class
