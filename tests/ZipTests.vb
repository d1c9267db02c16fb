Imports Xunit
Imports TALMEBEX.Organizations.Interface.BusinessEntities

Public Class ZipTests

    'Edits the first organization and leaves the ZIP box with the code typed in
    Private Function EnterZip(ByVal shell As ShellForm, ByVal zip As String) As cOrganization
        Dim view As Organizations = shell.View()
        view.NavigatorControl.btnEdit.PerformClick()
        view.txtZip.TypeIn(zip)
        ' Returning the bound entity lets tests check what the lookup wrote to the model, not only
        ' to the controls.
        Return view.CurrentBoundItem
    End Function

    <Fact>
    Public Sub AZipWithSeveralCitiesAsksForOneAndSetsTheRest()
        Using shell As ShellForm = Open()
            ' The answers are set up before the ZIP is typed, because the chooser opens during the
            ' lookup. The returned function is read afterwards to get the chooser's title.
            Dim shown As Func(Of String) = Answer("OK", "Leander")
            Dim org As cOrganization = EnterZip(shell, "78613")
            Assert.Equal("Choose City", shown())
            ' Choosing Leander also sets its county. The entity stores the state as TX while the
            ' combo shows Texas.
            Assert.Equal({"Leander", "Williamson", "TX"}, {org.City, org.CountyNm, org.State})
            Assert.Equal({"Williamson", "Texas"}, {shell.View().cboCounty.Text, shell.View().cboState.Text})
        End Using
    End Sub

    <Fact>
    Public Sub CancellingTheChooserKeepsTheField()
        Using shell As ShellForm = Open()
            ' After a cancel, the record still holds values for this ZIP, not the start record's
            ' Austin and Travis.
            Answer("Cancel")
            Dim org As cOrganization = EnterZip(shell, "42223")
            Assert.Equal({"Fort Campbell", "Christian", "TX"}, {org.City, org.CountyNm, org.State})
        End Using
    End Sub

    <Fact>
    Public Sub AnUnknownZipClearsCityCountyAndState()
        Using shell As ShellForm = Open()
            ' A five-digit code with no match empties all three fields and the county list.
            Dim org As cOrganization = EnterZip(shell, "99999")
            Assert.Equal({"", "", ""}, {org.City, org.CountyNm, org.State})
            Assert.Equal(0, shell.View().cboCounty.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub AZipOfAnotherLengthLooksNothingUp()
        Using shell As ShellForm = Open()
            ' Four digits skip the lookup, so the start record's Austin, Travis and TX remain.
            Dim org As cOrganization = EnterZip(shell, "7870")
            Assert.Equal({"Austin", "Travis", "TX"}, {org.City, org.CountyNm, org.State})
        End Using
    End Sub

    <Fact>
    Public Sub AfterALookupTheTreeStillTakesChecks()
        Using shell As ShellForm = Open()
            Answer("OK", "Cedar Park")
            Dim org As cOrganization = EnterZip(shell, "78613")
            ' The check is made after the lookup, and the assertion searches the entity's link
            ' list. So ticking the tree must still update the bound item, matched by the ID's last
            ' three digits.
            shell.View().Check("013", True)
            Assert.Contains(org.cClinicOrganizationList, Function(l) l.Cln_ID.ToString().EndsWith("013"))
        End Using
    End Sub

End Class
