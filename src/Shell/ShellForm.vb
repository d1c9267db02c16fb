Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities

''' <summary>
''' The main window: the Close and Save commands, the place of the view, the message list for the
''' view's system messages and the chooser dialog of the ZIP lookup.
''' </summary>
Public Class ShellForm
    Inherits Form

#Region " Controls "
    ''' <summary>
    ''' The menu holds Close from the start; the Save item is added and removed by the view.
    ''' </summary>
    Friend ReadOnly mnuMain As New MenuStrip
    Friend ReadOnly mnuClose As New ToolStripMenuItem("&Close")
    ''' <summary>
    ''' Holds only the item from the latest AddSaveTask, which is the one RemoveSaveTask removes.
    ''' </summary>
    Friend mnuSave As ToolStripMenuItem
    Friend ReadOnly pnlWorkspace As New Panel With {.Dock = DockStyle.Fill}
    ''' <summary>
    ''' Hidden until ShowSystemMessage(True).
    ''' </summary>
    Friend ReadOnly lstMessages As New ListBox With {.Dock = DockStyle.Bottom, .Height = 80, .Visible = False}
#End Region

#Region " Constructor "
    Public Sub New()
        Text = "TALMEBEX"
        ClientSize = New Size(820, 620)
        mnuMain.Items.Add(mnuClose)
        ' The fill panel is added first, so it is docked last and takes only the space the menu
        ' and message list leave.
        Controls.Add(pnlWorkspace)
        Controls.Add(lstMessages)
        Controls.Add(mnuMain)
        MainMenuStrip = mnuMain
        ' Close only publishes CloseYourView with True; the window itself is closed through
        ' OnFormClosing.
        AddHandler mnuClose.Click, Sub() RaiseEvent CloseYourView(Me, New EventArgs(Of Boolean)(True))
    End Sub

    ''' <summary>
    ''' Filled by the builder after construction, so it is Nothing inside the constructor.
    ''' </summary>
    <ServiceDependency()> _
    Public Property WorkItem As WorkItem
#End Region

#Region " Events "
    <EventPublication("CloseYourView", PublicationScope.Global)> _
    Public Event CloseYourView As EventHandler(Of EventArgs(Of Boolean))

    ''' <summary>
    ''' Published under the topic "Close", not under the event's name.
    ''' </summary>
    <EventPublication("Close", PublicationScope.Global)> _
    Public Event WindowClosing As EventHandler(Of EventArgs(Of Boolean))

    'A False answer from a subscriber keeps the window open
    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        ' Starts as True, so with no subscriber the window closes. Subscribers run synchronously
        ' on the same args, so their answer is set when RaiseEvent returns.
        Dim args As New EventArgs(Of Boolean)(True)
        RaiseEvent WindowClosing(Me, args)
        e.Cancel = Not args.Data
        MyBase.OnFormClosing(e)
    End Sub

    <EventSubscription("ShowMessages", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnShowMessages(ByVal sender As Object, ByVal e As EventArgs(Of ClientList(Of cErrorMessage)))
        ' Replaces the previous messages but leaves the list's visibility to ShowSystemMessage.
        lstMessages.Items.Clear()
        For Each message As cErrorMessage In e.Data
            lstMessages.Items.Add(message.PublicErrorDc)
        Next
    End Sub

    <EventSubscription("PopupChooseCity", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnChooseCity(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The second argument is the property each choice is shown by.
        Choose("Choose City", "CityName")
    End Sub

    <EventSubscription("PopupChooseCounty", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnChooseCounty(ByVal sender As Object, ByVal e As System.EventArgs)
        Choose("Choose County", "CountyName")
    End Sub

    <EventSubscription("PopupChooseState", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnChooseState(ByVal sender As Object, ByVal e As System.EventArgs)
        Choose("Choose State", "StateName")
    End Sub
#End Region

#Region " Public Subs "
    ''' <summary>
    ''' Removes the border and docks the view so it fills the workspace panel.
    ''' </summary>
    Public Sub ShowView(ByVal view As Form)
        view.FormBorderStyle = FormBorderStyle.None
        view.Dock = DockStyle.Fill
        pnlWorkspace.Controls.Add(view)
        view.Show()
    End Sub

    ''' <summary>
    ''' The Boolean that save returns is ignored when the item is clicked.
    ''' </summary>
    Public Sub AddSaveTask(ByVal name As String, ByVal text As String, ByVal save As Func(Of Boolean))
        mnuSave = New ToolStripMenuItem(text) With {.Name = name}
        AddHandler mnuSave.Click, Sub() save()
        mnuMain.Items.Add(mnuSave)
    End Sub

    Public Sub RemoveSaveTask()
        mnuMain.Items.Remove(mnuSave)
        mnuSave = Nothing
    End Sub

    'Hiding the message list also clears it
    Public Sub ShowSystemMessage(ByVal visible As Boolean)
        If Not visible Then lstMessages.Items.Clear()
        lstMessages.Visible = visible
    End Sub
#End Region

    'Offers the list in State("PopupInput"); the choice, or Nothing on Cancel, goes to State("PopupOutput")
    Private Sub Choose(ByVal title As String, ByVal displayMember As String)
        Dim root As WorkItem = WorkItem.RootWorkItem
        Using dialog As New Form With {.Text = title, .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent, .ClientSize = New Size(260, 200)}
            ' A missing PopupInput key reads Nothing, so the list is then empty.
            Dim lstChoices As New ListBox With {.Dock = DockStyle.Fill, .DisplayMember = displayMember, .DataSource = root.State("PopupInput")}
            Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
            Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Bottom}
            ' Cancel is added last, so it docks at the very bottom with OK above it, and the list
            ' fills the rest.
            dialog.Controls.AddRange({lstChoices, btnOK, btnCancel})
            dialog.AcceptButton = btnOK
            dialog.CancelButton = btnCancel
            ' The dialog is modal and subscribers run synchronously, so a publisher can read
            ' PopupOutput as soon as its event returns.
            root.State("PopupOutput") = If(dialog.ShowDialog(Me) = DialogResult.OK, lstChoices.SelectedItem, Nothing)
        End Using
    End Sub

End Class
