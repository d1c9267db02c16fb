Imports Xunit

Public Class SecurityTests

    ''' <summary>
    ''' Each case opens the shell with one update level. Add and edit are enabled only when that
    ''' level is offered. Delete stays hidden at both levels.
    ''' </summary>
    <Theory>
    <InlineData("None", False)>
    <InlineData("Clinic", True)>
    Public Sub AddAndEditNeedAnUpdateLevel(ByVal updateLevel As String, ByVal offered As Boolean)
        Using shell As ShellForm = Open(updateLevel:=updateLevel)
            Dim navigator As TALMEBEX.Infrastructure.Layout.NavigatorControl = shell.View().NavigatorControl
            ' Comparing arrays checks all three button states in one assertion, so a failure shows
            ' the whole set.
            Assert.Equal({offered, offered, False}, {navigator.btnAdd.Enabled, navigator.btnEdit.Enabled, navigator.btnDelete.Visible})
        End Using
    End Sub

    ''' <summary>
    ''' Each expected string gives a top-level code followed by the codes under it. A narrower view
    ''' level drops whole branches. NoAccess keeps every branch but loses 012.
    ''' </summary>
    <Theory>
    <InlineData("Global", "001:011,012,013 002:021,022 003:031")>
    <InlineData("Local", "001:011,012,013 002:021,022")>
    <InlineData("Clinic", "001:011,012,013")>
    <InlineData("NoAccess", "001:011,013 002:021,022 003:031")>
    Public Sub TheBrowsingTreeFollowsTheViewLevel(ByVal viewLevel As String, ByVal tree As String)
        Using shell As ShellForm = Open(viewLevel:=viewLevel)
            Assert.Equal(tree, shell.View().Tree())
        End Using
    End Sub

    ''' <summary>
    ''' After edit is clicked, the tree shows the editing set. At every level this lacks 012, and it
    ''' narrows from three branches at Global to the single clinic 011 at Clinic.
    ''' </summary>
    <Theory>
    <InlineData("Global", "001:011,013 002:021,022 003:031")>
    <InlineData("Local", "001:011,013")>
    <InlineData("Clinic", "001:011")>
    Public Sub TheEditingTreeFollowsTheUpdateLevel(ByVal updateLevel As String, ByVal tree As String)
        Using shell As ShellForm = Open(updateLevel:=updateLevel)
            shell.View().NavigatorControl.btnEdit.PerformClick()
            Assert.Equal(tree, shell.View().Tree())
        End Using
    End Sub

    'Austin Food Bank is linked to clinics 011 and 021, Central Health Clinic to 011 and 013
    <Theory>
    <InlineData("Global", True, True)>
    <InlineData("Local", False, True)>
    <InlineData("Clinic", False, False)>
    Public Sub DeactivateNeedsEveryClinicInReach(ByVal updateLevel As String, ByVal first As Boolean, ByVal second As Boolean)
        ' Each pass opens a fresh shell, so the second organization is reached by one Next click
        ' from the start record. Example: at Local the editing reach is 011 and 013. That covers
        ' both of the second organization's links but not 021 of the first, so only the second may
        ' be deactivated.
        Dim expected() As Boolean = {first, second}
        For i As Integer = 0 To 1
            Using shell As ShellForm = Open(updateLevel:=updateLevel)
                Dim view As Organizations = shell.View()
                If i = 1 Then view.NavigatorControl.btnNext.PerformClick()
                view.NavigatorControl.btnEdit.PerformClick()
                Assert.Equal(expected(i), view.chkDeactivate.Enabled)
            End Using
        Next
    End Sub

End Class
