Namespace Global.TALMEBEX.Infrastructure.Layout

#Region " NavigatorControl "
    'Record navigator bound to a BindingSource
    Public Class NavigatorControl
        Inherits UserControl

        ''' <summary>
        ''' The buttons and the combo are public WithEvents, so views can reach them directly; their
        ''' Click handlers are at the end of the class.
        ''' </summary>
        Public WithEvents btnAdd As New Button With {.Text = "Add"}
        Public WithEvents btnEdit As New Button With {.Text = "Edit"}
        Public WithEvents btnDelete As New Button With {.Text = "Delete"}
        Public WithEvents btnPrevious As New Button With {.Text = "<", .Width = 30}
        Public WithEvents btnNext As New Button With {.Text = ">", .Width = 30}
        ''' <summary>
        ''' DropDownList lets the user only pick a record, not type one.
        ''' </summary>
        Public WithEvents cboNavigator As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 200}
        Dim lblNavigator As New Label With {.AutoSize = True, .Margin = New Padding(3, 8, 3, 0)}
        Dim _bindingSource As BindingSource
        ''' <summary>
        ''' The last non-empty DataMember the source had; OnListReplaced puts it back if it is lost.
        ''' </summary>
        Dim _dataMember As String = ""

        ''' <summary>
        ''' Add, Edit, Previous, Next and the combo choice are passed on as events. Delete is
        ''' handled here with no event.
        ''' </summary>
        Public Event AddClick As EventHandler
        Public Event EditClick As EventHandler
        Public Event PreviousClick As EventHandler
        Public Event NextClick As EventHandler
        Public Event NavigatorSelected As EventHandler

        Public Sub New()
            Dim panel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .WrapContents = False}
            ' Left to right: the three record buttons, the label, then Previous, the combo and
            ' Next.
            panel.Controls.AddRange(New System.Windows.Forms.Control() {btnAdd, btnEdit, btnDelete, lblNavigator, btnPrevious, cboNavigator, btnNext})
            Controls.Add(panel)
            Height = 31
        End Sub

#Region " Properties "
        'The combo shares the BindingSource, and so its position
        Public Property BindingSource As BindingSource
            Get
                Return _bindingSource
            End Get
            Set(ByVal value As BindingSource)
                _bindingSource = value
                ' The combo and the navigator use the same BindingSource, so choosing in the combo
                ' and moving the Position stay in step.
                cboNavigator.DataSource = value
                ' Only a non-empty DataMember is remembered, so clearing it keeps the earlier
                ' value for OnListReplaced.
                AddHandler value.DataMemberChanged, Sub() If value.DataMember <> "" Then _dataMember = value.DataMember
                AddHandler value.CurrencyManager.MetaDataChanged, AddressOf OnListReplaced
                'Mono's combo lets go of its selection when the list is reset, although the position stays
                AddHandler value.ListChanged, Sub(s, e) If e.ListChangedType = System.ComponentModel.ListChangedType.Reset Then cboNavigator.SelectedIndex = value.Position
            End Set
        End Property

        'Mono drops a DataMember set before a Type DataSource, and announces a new list's position
        'before setting it: the DataMember comes back with the data, and a new list starts on its
        'first record (the combo is refilled only later, so it lets go meanwhile).
        Private Sub OnListReplaced(ByVal sender As Object, ByVal e As EventArgs)
            ' First case: the member is gone while the source is a real list, so the remembered
            ' member is put back. A Type source is left alone because it has no data yet.
            If _bindingSource.DataMember = "" AndAlso _dataMember <> "" AndAlso Not TypeOf _bindingSource.DataSource Is Type Then
                _bindingSource.DataMember = _dataMember
            ElseIf _bindingSource.Position < 0 AndAlso _bindingSource.Count > 0 Then
                Dim display As String = cboNavigator.DisplayMember
                cboNavigator.DataSource = Nothing
                _bindingSource.Position = 0
                cboNavigator.DataSource = _bindingSource
                cboNavigator.DisplayMember = display
            End If
        End Sub

        ''' <summary>
        ''' Display and value members go straight to the combo, naming which property of each record
        ''' it lists.
        ''' </summary>
        Public Property DisplayMember As String
            Get
                Return cboNavigator.DisplayMember
            End Get
            Set(ByVal value As String)
                cboNavigator.DisplayMember = value
            End Set
        End Property

        Public Property ValueMember As String
            Get
                Return cboNavigator.ValueMember
            End Get
            Set(ByVal value As String)
                cboNavigator.ValueMember = value
            End Set
        End Property

        Public Property NavigatorLabelText As String
            Get
                Return lblNavigator.Text
            End Get
            Set(ByVal value As String)
                lblNavigator.Text = value
            End Set
        End Property

        'IsUsed shows the button, IsEnabled enables it
        Public WriteOnly Property NavigatorAddIsUsed As Boolean
            Set(ByVal value As Boolean)
                ' Visible hides the button; the Enabled properties below only grey it out, and
                ' SetSecurity sets those.
                btnAdd.Visible = value
            End Set
        End Property

        Public WriteOnly Property NavigatorEditIsUsed As Boolean
            Set(ByVal value As Boolean)
                btnEdit.Visible = value
            End Set
        End Property

        Public WriteOnly Property NavigatorDeleteIsUsed As Boolean
            Set(ByVal value As Boolean)
                btnDelete.Visible = value
            End Set
        End Property

        Public Property NavigatorAddIsEnabled As Boolean
            Get
                Return btnAdd.Enabled
            End Get
            Set(ByVal value As Boolean)
                btnAdd.Enabled = value
            End Set
        End Property

        Public Property NavigatorEditIsEnabled As Boolean
            Get
                Return btnEdit.Enabled
            End Get
            Set(ByVal value As Boolean)
                btnEdit.Enabled = value
            End Set
        End Property

        Public Property NavigatorDeleteIsEnabled As Boolean
            Get
                Return btnDelete.Enabled
            End Get
            Set(ByVal value As Boolean)
                btnDelete.Enabled = value
            End Set
        End Property

        'Previous, Next and the combo
        Public Property EnableNavigation As Boolean
            Get
                ' Reports only Next's state; the three are set together, so they agree unless
                ' changed through the public fields.
                Return btnNext.Enabled
            End Get
            Set(ByVal value As Boolean)
                btnPrevious.Enabled = value
                btnNext.Enabled = value
                cboNavigator.Enabled = value
            End Set
        End Property
#End Region

#Region " Button Events "
        'The form's hook runs first, then the new record is added
        Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
            _bindingSource.AllowNew = True  'before the form's hook: Mono resets the list here
            RaiseEvent AddClick(Me, e)
            ' AddNew lets the list create the item, through the AddingNew event or the item type's
            ' parameterless constructor.
            Dim item As Object = _bindingSource.AddNew()
            _bindingSource.Position = _bindingSource.IndexOf(item)  'Mono's AddNew leaves the position behind
        End Sub

        Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEdit.Click
            RaiseEvent EditClick(Me, e)
        End Sub

        Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click
            ' Removes the current record from the list straight away; the form gets no event.
            _bindingSource.RemoveCurrent()
        End Sub

        Private Sub btnPrevious_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrevious.Click
            ' Previous and Next only raise events; the base form's overridable handlers do the
            ' moving.
            RaiseEvent PreviousClick(Me, e)
        End Sub

        Private Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click
            RaiseEvent NextClick(Me, e)
        End Sub

        ''' <summary>
        ''' SelectionChangeCommitted fires only for a user's choice, not when code sets
        ''' SelectedIndex, so setting it after a reset raises no NavigatorSelected.
        ''' </summary>
        Private Sub cboNavigator_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles cboNavigator.SelectionChangeCommitted
            RaiseEvent NavigatorSelected(Me, e)
        End Sub
#End Region
    End Class
#End Region

#Region " BaseClass_Navigator_Form "
    'Base of the navigator views: header, navigator, modified-by labels
    Public MustInherit Class BaseClass_Navigator_Form
        Inherits Form

        ''' <summary>
        ''' The navigator and the header both dock Top; WinForms docks the later-added control
        ''' first, so the header ends up above the navigator.
        ''' </summary>
        Friend WithEvents baseNavigatorUserControl As New NavigatorControl With {.Dock = DockStyle.Top}
        Friend WithEvents lblmodifiedDate As New Label With {.AutoSize = True}
        Friend WithEvents lblModifiedUser As New Label With {.AutoSize = True}
        ''' <summary>
        ''' Its place off the form keeps it out of sight while it takes the focus.
        ''' </summary>
        Friend WithEvents txtFocus As New TextBox With {.Location = New Point(-50, -50), .Width = 5}  'parks the focus
        Dim lblHeader As New Label With {.Dock = DockStyle.Top, .Height = 25, .Font = New Font("Arial", 12, FontStyle.Bold)}

        ''' <summary>
        ''' Derived views set the _can flags before OnLoad's SetSecurity applies them;
        ''' _enableValidate stays False until loading is done.
        ''' </summary>
        Protected _canAdd, _canEdit, _canDelete, _enableValidate As Boolean

        Public Property ViewName As String

        Public Sub New()
            ' Set before the child controls are added, so they inherit this font.
            Font = New Font("Arial", 8.25!)     'the font the views' label sizes are made for
            Controls.AddRange(New System.Windows.Forms.Control() {baseNavigatorUserControl, lblHeader, txtFocus, lblmodifiedDate, lblModifiedUser})
        End Sub

        Public ReadOnly Property NavigatorControl As NavigatorControl
            Get
                Return baseNavigatorUserControl
            End Get
        End Property

        Public Property HeaderText As String
            Get
                Return lblHeader.Text
            End Get
            Set(ByVal value As String)
                lblHeader.Text = value
            End Set
        End Property

        ''' <summary>
        ''' The base OnLoad runs the Load handlers first, so flags set there are seen by
        ''' SetSecurity; validation is enabled only after that.
        ''' </summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            SetSecurity()
            _enableValidate = True
            ' Only the modified-date label's bindings are read again; the user label's are left as
            ' they are.
            For Each b As Binding In lblmodifiedDate.DataBindings
                b.FormattingEnabled = True  'Mono's Binding constructor drops the flag, and the date its format
                b.ReadValue()
            Next
        End Sub

#Region " Overridables "
        ''' <summary>
        ''' Called with False when Add or Edit is clicked, to unlock the fields.
        ''' </summary>
        Protected MustOverride Sub MakeReadOnly(ByVal value As Boolean)

        'Applies the _can flags to the navigator buttons
        Protected Overridable Sub SetSecurity()
            baseNavigatorUserControl.NavigatorAddIsEnabled = _canAdd
            baseNavigatorUserControl.NavigatorEditIsEnabled = _canEdit
            baseNavigatorUserControl.NavigatorDeleteIsEnabled = _canDelete
        End Sub

        'Navigator events land here (Handles calls the derived overrides)
        Protected Overridable Sub OnAddNewItemClick() Handles baseNavigatorUserControl.AddClick
            ' AddClick is raised before the navigator's AddNew, so the fields are unlocked before
            ' the new record becomes current.
            MakeReadOnly(False)
        End Sub

        Protected Overridable Sub OnEditItemClick() Handles baseNavigatorUserControl.EditClick
            MakeReadOnly(False)
        End Sub

        Protected Overridable Sub OnMoveNextItemClick() Handles baseNavigatorUserControl.NextClick
            ' At the last record MoveNext leaves the Position where it is; it does not wrap
            ' around.
            baseNavigatorUserControl.BindingSource.MoveNext()
        End Sub

        Protected Overridable Sub OnMovePreviousItemClick() Handles baseNavigatorUserControl.PreviousClick
            baseNavigatorUserControl.BindingSource.MovePrevious()
        End Sub

        Protected Overridable Sub OnCboNavigatorSelectedIndexChanged() Handles baseNavigatorUserControl.NavigatorSelected
            ' The combo lists the same BindingSource, so its index is the record's Position; -1,
            ' meaning nothing selected, is ignored.
            Dim index As Integer = baseNavigatorUserControl.cboNavigator.SelectedIndex
            If index >= 0 Then baseNavigatorUserControl.BindingSource.Position = index
        End Sub
#End Region
    End Class
#End Region

End Namespace
