Imports Xunit
Imports TALMEBEX.SystemAdminCSProxyService
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.CacheConfigController.Interface.Services

Public Class SaveCloseTests

    'The server stand-in, keeping what each save sent
    Private Class RecordingServer
        Implements ISystemAdminClinicService
        ''' <summary>
        ''' Each RecordingServer loads its own store from Organizations.xml. Saves therefore survive
        ''' a reopened shell that shares this instance, but never reach another test.
        ''' </summary>
        Private ReadOnly _server As SystemAdminClinicService = NewServer()
        Public ReadOnly Sent As New List(Of OrganizationDatasetEntity)

        Public Function GetOrganization() As OrganizationDatasetEntity Implements ISystemAdminClinicService.GetOrganization
            Return _server.GetOrganization()
        End Function

        Public Function SaveOrganization(ByVal data As OrganizationDatasetEntity) As OrganizationDatasetEntity Implements ISystemAdminClinicService.SaveOrganization
            ' Copy keeps the rows and their RowState exactly as sent, whatever the caller does to
            ' data once the call returns.
            Sent.Add(data.Copy())
            Return _server.SaveOrganization(data)
        End Function
    End Class

    'Renames the second organization in edit mode
    Private Function Rename(ByVal shell As ShellForm, ByVal name As String) As Organizations
        Dim view As Organizations = shell.View()
        ' Rename moves to the second organization, Central Health Clinic, and goes through Edit
        ' first, since browsing leaves the name read-only.
        view.NavigatorControl.btnNext.PerformClick()
        view.NavigatorControl.btnEdit.PerformClick()
        view.txtOrganizationName.TypeIn(name)
        Return view
    End Function

    <Fact>
    Public Sub SaveSendsOnlyTheChangesAndRebindsToTheServersList()
        Dim server As New RecordingServer
        Using shell As ShellForm = Open(server:=server)
            Dim view As Organizations = Rename(shell, "Central Health Center")
            view.Check("021", True)
            shell.mnuSave.PerformClick()

            ' Single also proves the save reached the server exactly once.
            Dim sent As DataSet = server.Sent.Single()
            ' Only the changed organization is sent, marked Modified. Unchanged organizations stay
            ' out, and the only link row is the new 021 one, marked Added.
            Assert.Equal({"Central Health Center:Modified"}, sent.Tables("Organization").Rows.Cast(Of DataRow)().Select(Function(r) r("Name") & ":" & r.RowState.ToString()))
            Assert.Equal({"Added"}, sent.Tables("ClinicOrganization").Rows.Cast(Of DataRow)().Select(Function(r) r.RowState.ToString()))
            Dim cache As CacheConfigService = shell.WorkItem.Services.Get(Of ICacheConfigService)()
            ' The cache service's copy of the organizations must carry the new name exactly once,
            ' not beside the old row.
            Assert.Equal(1, cache.Organizations.Tables("Organization").Select("Name = 'Central Health Center'").Length)

            ' The server sets ModifiedUserName to Environment.UserName and LocalModifiedDate to
            ' Now on each saved row. Seeing both on the view proves it rebound to the list the
            ' server returned.
            Assert.Equal({"Central Health Center", Environment.UserName}, {view.CurrentBoundItem.Name, view.lblModifiedUser.Text})
            Assert.Equal(Date.Today, view.CurrentBoundItem.LocalModifiedDate.Value.Date)
            ' After the rebind, nothing is left marked changed or new, so a second save would send
            ' nothing.
            Assert.False(view.CurrentBoundItem.isChanged OrElse view.CurrentBoundItem.cClinicOrganizationList.Any(Function(l) l.isNew))
            Assert.Equal({"011", "013", "021"}, view.Checked())
        End Using
        Using shell As ShellForm = Open(server:=server)
            ' Reopening with the same server still lists the new name, so the save reached the
            ' store and not only the screen.
            Assert.Contains("Central Health Center", shell.View().Listed())
        End Using
    End Sub

    <Fact>
    Public Sub SavingANewOrganizationInsertsItAndMakesItCurrent()
        Dim server As New RecordingServer
        Using shell As ShellForm = Open(server:=server)
            Dim view As Organizations = shell.View()
            view.NavigatorControl.btnAdd.PerformClick()
            view.Check("011", True)
            ' Only the ZIP is typed, so City, State and County, which the rules also require, have
            ' to be filled from it for this save to go through.
            view.txtOrganizationName.TypeIn("Eastside Pantry")
            view.cboOrganizationType.TypeIn("Food Bank")
            view.cboWICType.TypeIn("Outreach Partner")
            view.txtPOBox.TypeIn("PO Box 9")
            view.txtBusinessPhoneNumber.TypeIn("5125550199")
            view.txtZip.TypeIn("78701")
            shell.mnuSave.PerformClick()
            ' Both tables arrive with their first row Added: the new organization and its link to
            ' clinic 011.
            Assert.Equal({"Added", "Added"}, server.Sent.Single().Tables.Cast(Of DataTable)().Select(Function(t) t.Rows(0).RowState.ToString()))
            ' After the save, the new organization appears in the navigator list and is current,
            ' and it is no longer new.
            Assert.Equal({"Austin Food Bank", "Central Health Clinic", "Eastside Pantry"}, view.Listed())
            Assert.Equal("Eastside Pantry", view.CurrentBoundItem.Name)
            Assert.False(view.CurrentBoundItem.isNew)
        End Using
    End Sub

    <Fact>
    Public Sub SaveSendsNothingWhenNothingChangedOrARuleIsBroken()
        Dim server As New RecordingServer
        Using shell As ShellForm = Open(server:=server)
            ' No answer is armed before this click, so it passes only if saving unchanged data
            ' shows no modal dialog.
            shell.mnuSave.PerformClick()
            Rename(shell, "")
            ' Answer must be armed before the click, because the dialog is modal and would
            ' otherwise block the test.
            Dim shown As Func(Of String) = Answer("OK")
            shell.mnuSave.PerformClick()
            ' An empty name breaks the required rule. The dialog lists the broken rules and
            ' nothing is sent, neither here nor for the unchanged save above.
            Assert.StartsWith("Organization Name is required.", shown())
            Assert.Empty(server.Sent)
        End Using
    End Sub

    <Fact>
    Public Sub CloseWithoutChangesClosesAtOnceAndLeavesNothingBehind()
        Using shell As ShellForm = Open()
            Dim view As Organizations = shell.View()
            ' Closing with no changes asks nothing. It disposes the view, takes it out of the
            ' workspace, removes the Save menu item and hides the message list, and the shell can
            ' still close afterwards.
            shell.mnuClose.PerformClick()
            Assert.True(view.IsDisposed)
            Assert.Null(shell.View())
            Assert.Null(shell.mnuSave)
            Assert.False(shell.lstMessages.Visible)
            shell.Close()
            Assert.True(shell.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingWithChangesAsksCancelKeepsNoClosesYesSaves()
        Dim server As New RecordingServer
        Using shell As ShellForm = Open(server:=server)
            Rename(shell, "Central Health Center")
            Dim shown As Func(Of String) = Answer("Cancel")
            ' Closing the shell with unsaved changes asks first, and Cancel keeps both the shell
            ' and the view open.
            shell.Close()
            Assert.Equal("Do you want to save your changes?", shown())
            Assert.False(shell.IsDisposed)
            Assert.NotNull(shell.View())

            ' No closes the view and drops the changes without sending anything.
            Answer("No")
            shell.mnuClose.PerformClick()
            Assert.Null(shell.View())
            Assert.Empty(server.Sent)
        End Using
        Using shell As ShellForm = Open(server:=server)
            Rename(shell, "Central Health Center")
            ' Yes saves once, sending exactly one data set, and then closes the view.
            Answer("Yes")
            shell.mnuClose.PerformClick()
            Assert.Null(shell.View())
            Assert.Single(server.Sent)
        End Using
    End Sub

    <Fact>
    Public Sub DeleteConfirmationIsTrueOnlyForYes()
        Using shell As ShellForm = Open()
            Dim presenter As OrganizationsPresenter = shell.View().GetPresenter()
            Dim shown As Func(Of String) = Answer("Yes")
            ' GetDeleteConfirmation returns True only when Yes is clicked, and No gives False.
            Assert.True(presenter.GetDeleteConfirmation())
            Assert.Equal("Are you sure you want to delete this Organization?", shown())
            Answer("No")
            Assert.False(presenter.GetDeleteConfirmation())
            ' With the Global levels Open uses, the navigator's Delete button is still hidden.
            Assert.False(shell.View().NavigatorControl.btnDelete.Visible)
        End Using
    End Sub

End Class
