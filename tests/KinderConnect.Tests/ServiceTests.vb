Imports Xunit

''' <summary>Jobs 4 and 6: the dialogs that ask the web service stand-in.</summary>
Public Class ServiceTests
    ''' <summary>
    ''' The save takes no argument, so the password goes through the shared KinderConnectPassword,
    ''' which must be set first.
    ''' </summary>
    Private Shared Sub SavePassword(password As String)
        KinderConnectPassword = New Password With {.PasswordValue = password}
        StoredProcedures.SaveKinderConnectPassword()
    End Sub

    <Fact> Public Sub AgenciesComeFromTheServiceAndEachIsLinkedToOneNumberField()
        ' FreshDatabase also resets Ui, which clears earlier steps and message boxes.
        ' EnsureService starts the service only when it is not already running.
        Stubs.FreshDatabase() : Stubs.EnsureService() : SavePassword("Pass123")
        Using main = StartTests.StartMain()
            ' The step is queued before the click because Ui.Click returns only after the modal
            ' dialog closes. The ready check holds the step back until the agency list is bound,
            ' that is, until the service has answered.
            Ui.OnDialog(Of frmAgency)(
                Sub(f)
                    Assert.Equal({"County Child Care Agency", "State Subsidy Agency"}, f.cmbAgency.Items.Cast(Of KinderConnectAgency).Select(Function(a) a.AgencyName))
                    ' The blank entry is index 0, so indexes 1 and 2 are the fields saved below as
                    ' 101 and 102.
                    Assert.Equal({"", "KC Agency A ID", "KC Agency B ID", "KC Spare ID"}, f.cmbUserDefined.Items.Cast(Of UserDefinedField).Select(Function(u) u.UserDefinedDescription))
                    f.cmbAgency.SelectedIndex = 0 : f.cmbUserDefined.SelectedIndex = 1
                    ' The second agency asks for the field the first agency just took, which
                    ' brings up the in-use message asserted below. Index 2 then links it instead.
                    f.cmbAgency.SelectedIndex = 1 : f.cmbUserDefined.SelectedIndex = 1
                    f.cmbUserDefined.SelectedIndex = 2
                    f.btnExit.PerformClick()
                End Sub, Function(f) f.cmbAgency.DataSource IsNot Nothing)
            Ui.Click(main.btnAgencies)
        End Using
        Assert.Contains("it is in use by the County Child Care Agency agency!", Ui.ShownText())
        ' Link records are keyed by the agency id as text, with the field id in Data1 and the
        ' agency name in Data2.
        Dim first = Setup.Saved(RecType.RECTYPE_AGENCY_USER_DEFINED_LINK, "1")
        Assert.Equal({"101", "County Child Care Agency"}, {first.Data1, first.Data2})
        Assert.Equal("102", Setup.Saved(RecType.RECTYPE_AGENCY_USER_DEFINED_LINK, "2").Data1)
    End Sub

    ''' <summary>
    ''' A saved link for an agency the service no longer lists stays in the dialog, marked
    ''' &lt;Missing&gt; and keeping its field 103, while the saved name stays unmarked.
    ''' </summary>
    <Fact> Public Sub SavedAgencyTheServiceNoLongerReturnsComesBackMissing()
        Stubs.FreshDatabase() : Stubs.EnsureService() : SavePassword("Pass123")
        StoredProcedures.SaveAgencyUserDefinedLinkRecords(New ComponentModel.BindingList(Of KinderConnectAgency) From {
            New KinderConnectAgency With {.AgencyId = 7, .AgencyName = "Closed Agency", .UserDefinedFieldId = 103}})
        Using main = StartTests.StartMain()
            Ui.OnDialog(Of frmAgency)(
                Sub(f)
                    Dim missing = f.cmbAgency.Items.Cast(Of KinderConnectAgency).Single(Function(a) a.AgencyId = 7)
                    Assert.Equal({"Closed Agency <Missing>", "103"}, {missing.AgencyName, CStr(missing.UserDefinedFieldId)})
                    f.btnExit.PerformClick()
                End Sub, Function(f) f.cmbAgency.DataSource IsNot Nothing)
            Ui.Click(main.btnAgencies)
        End Using
        ' Contains is case-sensitive, so the capital in Not must match the program's text.
        Assert.Contains("Kinder Connect Agencies: ""Closed Agency"" were Not returned", Ui.ShownText())
        Assert.Equal("Closed Agency", Setup.Saved(RecType.RECTYPE_AGENCY_USER_DEFINED_LINK, "7").Data2)
    End Sub

    <Fact> Public Sub WrongPasswordGetsNoAgencies()
        Stubs.FreshDatabase() : Stubs.EnsureService() : SavePassword("Wrong")
        Using main = StartTests.StartMain()
            Ui.OnDialog(Of frmAgency)(
                Sub(f)
                    ' A rejected password still binds the list, only empty, so the ready check
                    ' still lets this step run.
                    Assert.Equal(0, f.cmbAgency.Items.Count)
                    f.btnExit.PerformClick()
                End Sub, Function(f) f.cmbAgency.DataSource IsNot Nothing)
            Ui.Click(main.btnAgencies)
        End Using
        Assert.Contains("The Provider Password has been rejected as invalid.", Ui.ShownText())
    End Sub

    <Fact> Public Sub ChildIdsAreConfirmedOfferedOrReportedAndSaved()
        Stubs.FreshDatabase() : Stubs.EnsureService() : Setup.Configure()
        Using main = StartTests.StartMain()
            Ui.OnDialog(Of frmChild)(
                Sub(f)
                    Dim confirm = Sub(first As String)
                                      ' Cell 8 is the ID column, the cell the digits-only test
                                      ' types into. The row is found by its bound child's first
                                      ' name.
                                      f.Grid1.CurrentCell = f.Grid1.Rows.Cast(Of DataGridViewRow).First(Function(r) CType(r.DataBoundItem, KcPcChild).PcFirst = first).Cells(8)
                                      f.btnConfirm.PerformClick()
                                      ' Waiting for Confirm to be enabled again keeps each request
                                      ' from overlapping the previous one.
                                      Ui.Pump(Function() f.btnConfirm.Enabled)
                                  End Sub
                    ' Answers match by message text and are used once each, so they can be queued
                    ' before the boxes appear. Any other box gets OK from the watcher.
                    Ui.Answer("Kinder Connect returned the ID: 5002", DialogResult.Yes)
                    Ui.Answer("One of these is a match", DialogResult.Yes)
                    For Each first In {"Ann", "Ben", "Fay", "Cara"}
                        confirm(first)
                    Next
                    f.cmbSchool.SelectedIndex = 1
                    confirm("Eve")
                    ' Only the in-memory password changes, so this second lookup for Eve sends a
                    ' wrong password and brings up the failure message.
                    KinderConnectPassword.PasswordValue = "Wrong"
                    confirm("Eve")
                    f.btnExit.PerformClick()
                End Sub)
            Ui.Click(main.btnChildIds)
        End Using
        Dim shown = Ui.ShownText()
        Assert.Contains("ID Found: The Kinder Connect ID has been confirmed for: Lee Ann, B", shown)
        Assert.Contains("must have a date of birth", shown)
        Assert.Contains("The selected child Gray Eve was not found", shown)
        Assert.Contains("Provider Password or ID Failed", shown)
        ' Reading the children back shows that the offered ID 5002, accepted above, was stored for
        ' Ben. The shown text serves as the failure message.
        Assert.True(5002 = StoredProcedures.GetChildren(10, 101).Single(Function(c) c.PcFirst = "Ben").AsLoadedPcKcChildId, shown)
        For Each person In {"1001", "1002", "1006"}
            ' Confirmation keys join the person id with _1_10.
            Assert.NotNull(Setup.Saved(RecType.RECTYPE_KC_CHILD_ID_CONFIRMED, person & "_1_10"))
        Next
    End Sub

    ''' <summary>
    ''' The window is closed while its request is still running. The test passes if the late answer
    ''' raises nothing, because Pump rethrows any dialog failure while it waits.
    ''' </summary>
    <Fact> Public Sub ClosingConfirmChildIdsWhileARequestRunsLeavesTheProgramRunning()
        Stubs.FreshDatabase() : Stubs.EnsureService() : Setup.Configure()
        Using main = StartTests.StartMain()
            Ui.OnDialog(Of frmChild)(
                Sub(f)
                    f.Grid1.CurrentCell = f.Grid1.Rows(0).Cells(8)
                    f.btnConfirm.PerformClick()
                    f.Close()
                End Sub)
            Ui.Click(main.btnChildIds)
            ' No state marks the answer's arrival, so the test simply pumps messages for five
            ' seconds.
            Dim answered = DateTime.Now.AddSeconds(5)
            Ui.Pump(Function() DateTime.Now > answered)
        End Using
    End Sub

    <Fact> Public Sub SchoolWithNoChildrenShowsAnEmptyGrid()
        Stubs.FreshDatabase() : Setup.Configure()
        StoredProcedures.GetRegionsAndSchools(1)
        ' School 30 gets a provider id here so that it is listed; Configure gives ids only to
        ' schools 10 and 20.
        RegionSchoolList.Single(Function(s) s.SchoolID = 30).SchoolProviderID = 700200
        StoredProcedures.SaveSchoolProviderIdLinkRecords(RegionSchoolList)
        Using main = StartTests.StartMain()
            Ui.OnDialog(Of frmChild)(
                Sub(f)
                    f.cmbSchool.SelectedIndex = 2
                    ' Focusing and drawing the grid makes it paint with no rows, so an error
                    ' raised while painting an empty grid fails the test here.
                    f.Grid1.Focus()
                    Using picture As New Drawing.Bitmap(f.Grid1.Width, f.Grid1.Height)
                        f.Grid1.DrawToBitmap(picture, New Drawing.Rectangle(Drawing.Point.Empty, picture.Size))
                    End Using
                    Assert.Equal({"West Campus", "0"}, {f.cmbSchool.Text, CStr(f.Grid1.RowCount)})
                    f.btnExit.PerformClick()
                End Sub)
            Ui.Click(main.btnChildIds)
        End Using
    End Sub

    <Fact> Public Sub ServiceUrlOfAStateFindsThatStatesCredential()
        Stubs.FreshDatabase()
        ' A credential record naming its state is saved, then the service URL is set to that
        ' state's constant; the private lookup must return that record.
        StoredProcedures.SaveKinderConnectUrl(New ExtrasDataRecord With {.RecordType = RecType.RECTYPE_KC_COGNITO_AUTH, .KeyValue = "AWS_CREDENTIALS_ENCRYPTED_MO", .Data1 = "Missouri"}, -1)
        KinderConnectServiceUrl = Constants.MissouriApiProd
        Assert.Equal("Missouri", CType(Ui.CallPrivate(New RESTService, "GetAwsSecretDataRecord"), ExtrasDataRecord).Data1)
    End Sub

    <Fact> Public Sub ChildIdCellTakesDigitsOnly()
        Stubs.FreshDatabase() : Setup.Configure()
        Using main = StartTests.StartMain()
            Ui.OnDialog(Of frmChild)(
                Sub(f)
                    Assert.True(Ui.TakesDigitsOnly(f.Grid1, f.Grid1.Rows(0).Cells(8)))
                    f.btnCancel.PerformClick()
                End Sub)
            Ui.Click(main.btnChildIds)
        End Using
    End Sub
End Class
