Imports Xunit
Imports TALMEBEX.Organizations.Interface.BusinessEntities

''' <summary>
''' Edit-mode behaviour, checked through the bound cOrganization and its link lists rather than only
''' through the controls.
''' </summary>
Public Class EditTests

    <Fact>
    Public Sub AddMakesANewEditableOrganizationThatHoldsTheNavigation()
        Using shell As ShellForm = Open()
            Dim view As Organizations = shell.View()
            view.NavigatorControl.btnAdd.PerformClick()
            ' DoEvents lets the UI work queued by Add run before the new record is inspected.
            Application.DoEvents()
            Dim org As cOrganization = view.CurrentBoundItem
            Assert.True(org.isNew)
            ' The new record's phone and fax both start as "512", the same area code RulesTests
            ' passes to the cOrganization constructor.
            Assert.Equal({"512", "512"}, {org.PhoneNumber, org.FaxNumber})
            Assert.Contains(org, view.GetPresenter().Data.cOrganizationList)
            ' While a new record is open, navigation and Show All are held as well as the fields
            ' being unlocked.
            Assert.Equal({False, False, False, False}, {view.txtOrganizationName.ReadOnly, view.treOrganizationClinics.ReadOnly, view.NavigatorControl.EnableNavigation, view.chkShowAll.Enabled})
            ' The required-name rule is reported as soon as the blank record appears, before
            ' anything is typed.
            Assert.Contains("Organization Name is required.", shell.lstMessages.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub EditUnlocksTheFieldsButNotOnADeactivatedOrganization()
        Using shell As ShellForm = Open()
            Dim view As Organizations = shell.View()
            view.NavigatorControl.btnEdit.PerformClick()
            Assert.False(view.txtOrganizationName.ReadOnly OrElse view.cboCounty.ReadOnly OrElse view.treOrganizationClinics.ReadOnly)
            Assert.True(view.chkDeactivate.Enabled)

            view.chkShowAll.Checked = True
            ' With Show All on, index 3 is Riverside Daycare. Edit on it leaves the fields and
            ' tree locked, but Deactivate stays enabled.
            view.NavigatorControl.cboNavigator.SelectedIndex = 3
            view.NavigatorControl.btnEdit.PerformClick()
            Assert.Equal("Riverside Daycare", view.txtOrganizationName.Text)
            Assert.True(view.txtOrganizationName.ReadOnly AndAlso view.treOrganizationClinics.ReadOnly)
            Assert.True(view.chkDeactivate.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CheckingAClinicLinksItAndUncheckingKeepsTheLinkForLater()
        Using shell As ShellForm = Open()
            Dim view As Organizations = shell.View()
            view.NavigatorControl.btnEdit.PerformClick()
            Dim org As cOrganization = view.CurrentBoundItem
            ' Checking a clinic that was never linked appends a new link at the end of the list:
            ' it is new, points to that clinic, and its Org_ID is the organization's ID.
            view.Check("013", True)
            Dim added As cClinicOrganization = org.cClinicOrganizationList.Last()
            Assert.True(added.isNew AndAlso added.Cln_ID.ToString().EndsWith("013") AndAlso added.Org_ID = org.ID)

            Dim link As cClinicOrganization = org.cClinicOrganizationList.First(Function(l) l.Cln_ID.ToString().EndsWith("011"))
            ' Unchecking an existing link moves that same object to the deleted list. Checking it
            ' again moves it back, so the list never holds two links for one clinic.
            view.Check("011", False)
            Assert.Equal({link}, org.cClinicOrganizationDeletedList)
            view.Check("011", True)
            Assert.Empty(org.cClinicOrganizationDeletedList)
            Assert.Equal({link}, org.cClinicOrganizationList.Where(Function(l) l.Cln_ID = link.Cln_ID))
        End Using
    End Sub

    'A removed clinic and a never-linked one checked in one change of the tree are both linked
    <Fact>
    Public Sub OneSelectionChangeRelinksARemovedClinicAndLinksANewOne()
        Using shell As ShellForm = Open()
            Dim view As Organizations = shell.View()
            view.NavigatorControl.btnEdit.PerformClick()
            Dim org As cOrganization = view.CurrentBoundItem
            ' Substring(33) of a 36-character GUID string keeps its last three characters. For
            ' example, "cccccccc-0000-0000-0000-000000000021" gives "021". The digits are sorted
            ' so the comparison does not depend on list order.
            Dim linked = Function() org.cClinicOrganizationList.Select(Function(l) l.Cln_ID.ToString().Substring(33)).OrderBy(Function(v) v).ToArray()
            view.Check("021", False)
            ' After 021 has been unchecked, a single change naming 011, 013 and 021 must do two
            ' things at once: restore the removed 021 link and create a new one for 013.
            CheckAtOnce(view, "011", "013", "021")
            Assert.Equal({"011", "013", "021"}, linked())
            view.Check("011", False)
            ' The second round mixes a restored link (011) and a never-linked clinic (022).
            ' Afterwards nothing may remain in the deleted list.
            CheckAtOnce(view, "011", "013", "021", "022")
            Assert.Equal({"011", "013", "021", "022"}, linked())
            Assert.Empty(org.cClinicOrganizationDeletedList)
        End Using
    End Sub

    'The tree reports a single change after which exactly these clinics are checked
    Private Sub CheckAtOnce(ByVal view As Organizations, ByVal ParamArray clinics() As String)
        ' Each three-digit value is padded into the GUID text the tree uses, so "022" becomes
        ' "cccccccc-0000-0000-0000-000000000022".
        view.treOrganizationClinics.BindData(clinics.Select(Function(c) "cccccccc-0000-0000-0000-000000000" & c), "")
        ' The private handler is found by name. If it is renamed, GetMethod returns Nothing and
        ' the Invoke call fails with a NullReferenceException.
        GetType(Organizations).GetMethod("treOrganizationClinics_SelectedValuesChanged", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(view, {view.treOrganizationClinics, EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub DeactivateDropsTheClinicsAndLocksTheFields()
        Using shell As ShellForm = Open()
            Dim view As Organizations = shell.View()
            view.NavigatorControl.btnEdit.PerformClick()
            Dim org As cOrganization = view.CurrentBoundItem
            ' Deactivating moves both existing links into the deleted list and clears every check.
            ' It locks the fields but leaves Deactivate enabled so it can be undone.
            view.chkDeactivate.Checked = True
            Assert.True(org.Deactivate)
            Assert.Empty(org.cClinicOrganizationList)
            Assert.Equal(2, org.cClinicOrganizationDeletedList.Count)
            Assert.Empty(view.Checked())
            Assert.True(view.txtOrganizationName.ReadOnly AndAlso view.treOrganizationClinics.ReadOnly AndAlso view.chkDeactivate.Enabled)

            ' Unchecking Deactivate unlocks the fields again, as it does on entering edit mode.
            view.chkDeactivate.Checked = False
            Assert.False(view.txtOrganizationName.ReadOnly OrElse view.treOrganizationClinics.ReadOnly)
        End Using
    End Sub

    <Fact>
    Public Sub ADuplicateNameIsReportedAndHoldsNavigationShowAllAndDeactivate()
        Using shell As ShellForm = Open()
            Dim view As Organizations = shell.View()
            view.NavigatorControl.btnNext.PerformClick()
            view.NavigatorControl.btnEdit.PerformClick()
            ' TypeIn raises Validating and Validated, so the name check runs. The check ignores
            ' case: "austin FOOD bank" clashes with "Austin Food Bank".
            view.txtOrganizationName.TypeIn("austin FOOD bank")
            Assert.Equal({"Organization Name already exists."}, shell.lstMessages.Items.Cast(Of String)())
            ' While the duplicate stands, navigation, Show All and Deactivate are all held, and
            ' the message list holds exactly that one message.
            Assert.False(view.NavigatorControl.EnableNavigation OrElse view.chkShowAll.Enabled OrElse view.chkDeactivate.Enabled)

            ' A unique name clears the message list and releases every held control.
            view.txtOrganizationName.TypeIn("Central Health Center")
            Assert.Empty(shell.lstMessages.Items)
            Assert.True(view.NavigatorControl.EnableNavigation AndAlso view.chkShowAll.Enabled AndAlso view.chkDeactivate.Enabled)
        End Using
    End Sub

End Class
