Imports Xunit

Public Class StartTests

    ''' <summary>
    ''' Opening with no arguments lands on the first listed organization. The test pins every bound
    ''' field, the three top-level clinic groups and the checked clinics.
    ''' </summary>
    <Fact>
    Public Sub StartShowsTheUsersOrganizationsReadOnly()
        Using shell As ShellForm = Open()
            Dim view As Organizations = shell.View()
            Assert.Equal({"Austin Food Bank", "Central Health Clinic"}, view.Listed())
            Assert.Equal("Austin Food Bank", view.baseNavigatorUserControl.cboNavigator.Text)
            ' The state box shows the full name, while the ZIP tests show the bound entity holding
            ' the code TX.
            Assert.Equal({"Austin Food Bank", "Food Bank", "Referral Source", "100 Congress Ave", "Austin", "Texas", "Travis", "78701", "(512) 555-0101", "(512) 555-0102", "info@austinfood.example", "jsmith"},
                         {view.txtOrganizationName.Text, view.cboOrganizationType.Text, view.cboWICType.Text, view.txtAddressLineFirst.Text, view.txtCity.Text, view.cboState.Text, view.cboCounty.Text, view.txtZip.Text, view.txtBusinessPhoneNumber.Text, view.txtBusinessFaxNumber.Text, view.txtEmail.Text, view.lblModifiedUser.Text})
            Assert.Equal("07/15/2026", view.lblmodifiedDate.Text)
            Assert.Equal({"001 - Capital Area WIC", "002 - Hill Country WIC", "003 - Coastal Bend WIC"}, view.treOrganizationClinics.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            ' Checked returns only ticked clinic codes, which match the links 011 and 021 given in
            ' SecurityTests.
            Assert.Equal({"011", "021"}, view.Checked())
            Assert.Equal({True, True, True, True}, {view.txtOrganizationName.ReadOnly, view.txtZip.ReadOnly, view.cboState.ReadOnly, view.treOrganizationClinics.ReadOnly})
            ' Deactivation stays disabled until edit is clicked, which
            ' DeactivateNeedsEveryClinicInReach relies on.
            Assert.False(view.chkDeactivate.Enabled)
            ' The ampersand is the WinForms access-key marker, so the menu shows Save with S as
            ' its key.
            Assert.Equal("&Save", shell.mnuSave.Text)
        End Using
    End Sub

End Class
