Imports Xunit

''' <summary>Jobs 2, 3 and 5: the settings saved through their dialogs from the main window.</summary>
Public Class SettingsTests
    ''' <summary>
    ''' Service URL expected once the first state in the list is picked; it is compared exactly.
    ''' </summary>
    Private Const NewYorkApi As String = "https://ccta-newyork.com/vendorapi/api/v3"

    ''' <summary>
    ''' After exit the chosen URLs are in the shared value at once and are also saved. StartMain
    ''' clears the shared URLs, so the second start can only have read them back from the database.
    ''' </summary>
    <Fact> Public Sub UrlsAreSavedOnExitUsedAtOnceAndAtTheNextStart()
        Stubs.FreshDatabase()
        Using main = StartTests.StartMain()
            Ui.OnDialog(Of frmKinderConnectUrls)(
                Sub(f)
                    ' With no saved URLs, the state list shows Custom URLs.
                    Assert.Equal("Custom URLs", f.cmbSelectState.Text)
                    f.cmbSelectState.SelectedIndex = 0
                    f.btnExit.PerformClick()
                End Sub)
            Ui.Click(main.btnURLs)
            Assert.Equal(NewYorkApi, KinderConnectServiceUrl)
        End Using
        Assert.Equal("https://www.ccta-newyork.com/Provider", Setup.Saved(RecType.RECTYPE_KC_PROVIDER_URL, "-2").Data1)
        ' keep:=True restarts the database on the same data file instead of a new copy of the
        ' sample.
        Stubs.FreshDatabase(keep:=True)
        Using main = StartTests.StartMain()
            Assert.Equal(NewYorkApi, KinderConnectServiceUrl)
        End Using
    End Sub

    <Fact> Public Sub UrlOtherThanHttpsIsRefusedAndClearingAsksFirst()
        Stubs.FreshDatabase()
        Using main = StartTests.StartMain()
            Ui.OnDialog(Of frmKinderConnectUrls)(
                Sub(f)
                    f.txtProviderUrl.Text = "http://localhost/provider"
                    f.btnExit.PerformClick()
                    ' Still visible means Exit refused to save and close; the http address is
                    ' rejected with the message asserted below.
                    Assert.True(f.Visible)
                    f.txtProviderUrl.Text = ""
                    f.txtServiceUrl.Text = ""
                    ' Answering No to the clearing question keeps the dialog open, so the entries
                    ' can still be corrected.
                    Ui.Answer("You have cleared a value", DialogResult.No)
                    f.btnExit.PerformClick()
                    Assert.True(f.Visible)
                    f.txtServiceUrl.Text = "https://localhost/vendorapi/api/v3"
                    f.btnExit.PerformClick()
                End Sub)
            Ui.Click(main.btnURLs)
        End Using
        Assert.Contains("Save: URL must begin with https.", Ui.ShownText())
        Assert.Contains("You have cleared a value", Ui.ShownText())
        Assert.Equal("https://localhost/vendorapi/api/v3", Setup.Saved(RecType.RECTYPE_KC_SERVICE_URL, "-3").Data1)
        ' The provider URL was left cleared, so no provider record is saved.
        Assert.Null(Setup.Saved(RecType.RECTYPE_KC_PROVIDER_URL, "-2"))
    End Sub

    <Fact> Public Sub ProviderIdsAndPasswordAreInsertedUpdatedAndDeletedOnExit()
        Stubs.FreshDatabase()
        Using main = StartTests.StartMain()
            ' Each round gives the ids for the first two schools and a password. Round two sets
            ' school 11's id to 0 and leaves a password of spaces only.
            For Each round In {({700100, 700200}, "Pass123"), ({700300, 0}, "")}
                Ui.OnDialog(Of frmRegionsSchools)(
                    Sub(f)
                        f.Grid1.Rows(0).Cells("colSchoolProviderID").Value = round.Item1(0)
                        f.Grid1.Rows(1).Cells("colSchoolProviderID").Value = round.Item1(1)
                        ' The password is padded with spaces. In round two only spaces remain,
                        ' which the test expects to delete the password record.
                        f.txtPassword.Text = " " & round.Item2 & " "
                        f.btnExit.PerformClick()
                    End Sub)
                Ui.Click(main.btnProviderIds)
                Assert.Equal(CStr(round.Item1(0)), Setup.Saved(RecType.RECTYPE_SCHOOL_PROVIDER_ID_LINK, "10").Data1)
                Assert.Equal(round.Item1(1), RegionSchoolList.Single(Function(s) s.SchoolID = 11).SchoolProviderID)
            Next
        End Using
        Assert.Null(Setup.Saved(RecType.RECTYPE_SCHOOL_PROVIDER_ID_LINK, "11"))
        Assert.Null(Setup.Saved(RecType.RECTYPE_COMPANY_PASSWORD, "-1"))
        ' No message box may appear in either round.
        Assert.Equal("", Ui.ShownText())
    End Sub

    <Fact> Public Sub ProviderIdCellTakesDigitsOnly()
        Stubs.FreshDatabase()
        Using main = StartTests.StartMain()
            Ui.OnDialog(Of frmRegionsSchools)(
                Sub(f)
                    Assert.True(Ui.TakesDigitsOnly(f.Grid1, f.Grid1.Rows(0).Cells("colSchoolProviderID")))
                    f.btnCancel.PerformClick()
                End Sub)
            Ui.Click(main.btnProviderIds)
        End Using
    End Sub

    <Fact> Public Sub SchoolAgencyLinksAreSavedWhenTheSchoolChangesAndOnClose()
        Stubs.FreshDatabase()
        Setup.Configure()
        Using main = StartTests.StartMain()
            Ui.OnDialog(Of frmAgencySchoolLinks)(
                Sub(f)
                    Assert.Equal(10, CType(f.cmbSchools.SelectedItem, RegionSchool).SchoolID)
                    f.cmbAgencyList.SelectedIndex = 2
                    ' Switching school saves the first school's list, which the assertions below
                    ' expect to hold agencies 1 and 2. School 20 then shows its one agency from
                    ' Configure.
                    f.cmbSchools.SelectedIndex = 1
                    Assert.Equal(1, f.lstAgencies.Items.Count)
                    f.lstAgencies.SelectedIndex = 0
                    Ui.Answer("This will remove the selected Agency", DialogResult.Yes)
                    f.btnRemove.PerformClick()
                    f.btnExit.PerformClick()
                End Sub)
            Ui.Click(main.btnSchoolsAgencies)
        End Using
        Dim links = StoredProcedures.GetExtrasDataRecords(RecType.RECTYPE_AGENCY_SCHOOL_LINK).Values
        ' The values are sorted because the saved records come in no fixed order.
        Assert.Equal({"1", "2"}, links.Where(Function(l) l.SchoolId = 10).Select(Function(l) l.Data1).OrderBy(Function(x) x))
        Assert.Empty(links.Where(Function(l) l.SchoolId = 20))
    End Sub
End Class
