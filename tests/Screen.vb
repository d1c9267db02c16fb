Imports System.IO
Imports System.Reflection
Imports TALMEBEX.SystemAdminCSProxyService
Imports TALMEBEX.Organizations.Interface.BusinessEntities

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Opens the program through its own start, with the data files it ships, and answers its
''' dialogs the way a user would.
''' </summary>
Public Module Screen

    Public ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory

    'The main window with the Organizations screen loaded; levels and server may be set
    Public Function Open(Optional ByVal viewLevel As String = "Global", Optional ByVal updateLevel As String = "Global", Optional ByVal server As ISystemAdminClinicService = Nothing) As ShellForm
        Dim data As XElement = XElement.Load(Path.Combine(Folder, "AppData.xml"))
        data.<Permission>.@ViewLevel = viewLevel
        data.<Permission>.@UpdateLevel = updateLevel
        Dim shell As ShellForm = Program.Start(data, If(server, NewServer()))
        Application.DoEvents()
        Return shell
    End Function

    Public Function NewServer() As SystemAdminClinicService
        Return New SystemAdminClinicService(Path.Combine(Folder, "Organizations.xml"))
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function View(ByVal shell As ShellForm) As Organizations
        Return shell.pnlWorkspace.Controls.OfType(Of Organizations)().FirstOrDefault()
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetPresenter(ByVal view As Organizations) As OrganizationsPresenter
        Return GetType(Organizations).GetField("_presenter", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(view)
    End Function

    'Names listed by the navigator
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Listed(ByVal view As Organizations) As String()
        Return view.bsOrganizations.Cast(Of cOrganization)().Select(Function(o) o.OrgName).ToArray()
    End Function

    'Values of the checked clinics, as the last three digits of their IDs
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Checked(ByVal view As Organizations) As String()
        Return view.treOrganizationClinics.SelectedValues.Select(Function(v) v.Substring(33)).OrderBy(Function(v) v).ToArray()
    End Function

    'The clinic tree as "agency:clinic,clinic agency:clinic" by their FFIDs
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Tree(ByVal view As Organizations) As String
        Return String.Join(" ", view.treOrganizationClinics.Nodes.Cast(Of TreeNode)().Select(Function(a) a.Text.Substring(0, 3) & ":" & String.Join(",", a.Nodes.Cast(Of TreeNode)().Select(Function(c) c.Text.Substring(0, 3)))))
    End Function

    'Checks or unchecks the clinic node whose ID ends with the digits
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub Check(ByVal view As Organizations, ByVal clinic As String, ByVal value As Boolean)
        For Each agency As TreeNode In view.treOrganizationClinics.Nodes
            For Each node As TreeNode In agency.Nodes
                If node.Name.EndsWith(clinic) Then node.Checked = value
            Next
        Next
    End Sub

    'The user leaves a box after typing or picking: its binding writes, then Validated runs
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub TypeIn(ByVal box As Control, ByVal text As String)
        box.Text = text
        For Each name As String In {"OnValidating", "OnValidated"}
            Dim args As Object = If(name = "OnValidating", New System.ComponentModel.CancelEventArgs(), EventArgs.Empty)
            GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {args})
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Answers the next modal dialog: picks the choice in its list, if any, and clicks the
    ''' button. The returned function gives the text the dialog showed.
    ''' </summary>
    Public Function Answer(ByVal button As String, Optional ByVal choice As String = Nothing) As Func(Of String)
        Dim shown As String = Nothing
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal)
                                   If dialog Is Nothing Then Return
                                   timer.Stop()
                                   Dim field As FieldInfo = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                   shown = If(field Is Nothing, dialog.Text, field.GetValue(dialog))
                                   For Each list As ListBox In dialog.Controls.OfType(Of ListBox)()
                                       list.SelectedIndex = list.FindStringExact(choice)
                                   Next
                                   dialog.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = button).PerformClick()
                               End Sub
        timer.Start()
        Return Function() shown
    End Function

End Module
