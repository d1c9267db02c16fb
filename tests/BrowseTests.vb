Imports Xunit

''' <summary>
''' Each test opens a fresh shell through Open with Global view and update levels and a new
''' in-memory server, so nothing carries over from one test to the next.
''' </summary>
Public Class BrowseTests

    <Fact>
    Public Sub NextPreviousAndTheComboMoveTheRecordReadOnly()
        Using shell As ShellForm = Open()
            Dim view As Organizations = shell.View()
            ' Next from the first record lands on Central Health Clinic, and every field,
            ' including both combos and the modified-user label, must follow the move.
            view.NavigatorControl.btnNext.PerformClick()
            Assert.Equal({"Central Health Clinic", "Health Clinic", "Outreach Partner", "15 Lamar Blvd", "mjones"},
                         {view.txtOrganizationName.Text, view.cboOrganizationType.Text, view.cboWICType.Text, view.txtAddressLineFirst.Text, view.lblModifiedUser.Text})
            ' The modified date label shows the stored date as two-digit month, two-digit day and
            ' four-digit year.
            Assert.Equal("06/02/2026", view.lblmodifiedDate.Text)
            ' Checked sorts the last three digits of each checked clinic ID, so this means clinics
            ' ending in 011 and 013 are linked to this organization.
            Assert.Equal({"011", "013"}, view.Checked())
            ' Browsing alone never unlocks anything: the name, the clinic tree and Deactivate stay
            ' locked until Edit or Add.
            Assert.True(view.txtOrganizationName.ReadOnly AndAlso view.treOrganizationClinics.ReadOnly AndAlso Not view.chkDeactivate.Enabled)

            view.NavigatorControl.btnPrevious.PerformClick()
            Assert.Equal("Austin Food Bank", view.txtOrganizationName.Text)
            Assert.Equal({"011", "021"}, view.Checked())

            ' Setting the navigator combo's index moves the record just as the buttons do. Index 1
            ' is the second listed organization.
            view.NavigatorControl.cboNavigator.SelectedIndex = 1
            Assert.Equal("Central Health Clinic", view.txtOrganizationName.Text)
            Assert.True(view.txtOrganizationName.ReadOnly AndAlso view.treOrganizationClinics.ReadOnly)
        End Using
    End Sub

    <Fact>
    Public Sub ShowAllListsEveryOrganizationAndKeepsTheCurrentOne()
        Using shell As ShellForm = Open()
            Dim view As Organizations = shell.View()
            view.NavigatorControl.btnNext.PerformClick()
            ' Show All widens the list from the two organizations of this clinic to all four, and
            ' the record that was current stays current.
            view.chkShowAll.Checked = True
            Assert.Equal({"Austin Food Bank", "Central Health Clinic", "Hill Country Pantry", "Riverside Daycare"}, view.Listed())
            Assert.Equal("Central Health Clinic", view.CurrentBoundItem.Name)

            'A record of another clinic: the county and state combos follow its ZIP
            view.NavigatorControl.btnNext.PerformClick()
            Assert.Equal({"Hill Country Pantry", "Cedar Park", "Williamson", "Texas"}, {view.txtOrganizationName.Text, view.txtCity.Text, view.cboCounty.Text, view.cboState.Text})
            ' Only clinic 021 is linked to Hill Country Pantry.
            Assert.Equal({"021"}, view.Checked())

            view.NavigatorControl.btnPrevious.PerformClick()
            ' Turning Show All off narrows the list back to two. Central Health Clinic is still in
            ' it, so it stays current.
            view.chkShowAll.Checked = False
            Assert.Equal({"Austin Food Bank", "Central Health Clinic"}, view.Listed())
            Assert.Equal("Central Health Clinic", view.CurrentBoundItem.Name)
        End Using
    End Sub

    <Fact>
    Public Sub ShowAllOffFromAnotherClinicsOrganizationGoesToTheFirst()
        Using shell As ShellForm = Open()
            Dim view As Organizations = shell.View()
            view.chkShowAll.Checked = True
            view.NavigatorControl.btnNext.PerformClick()
            view.NavigatorControl.btnNext.PerformClick()
            view.chkShowAll.Checked = False
            ' Hill Country Pantry is not in the narrowed list, so the current record falls back to
            ' the first one there.
            Assert.Equal({"Austin Food Bank", "Austin Food Bank"}, {view.CurrentBoundItem.Name, view.txtOrganizationName.Text})
        End Using
    End Sub

    <Fact>
    Public Sub TheNavigatorComboFollowsARebind()
        Using shell As ShellForm = Open()
            Dim view As Organizations = shell.View()
            view.chkShowAll.Checked = True
            ' After the rebind, the navigator combo shows the first record again, not stale text.
            Assert.Equal("Austin Food Bank", view.NavigatorControl.cboNavigator.Text)
        End Using
    End Sub

End Class
