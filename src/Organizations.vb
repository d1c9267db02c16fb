Imports System.ComponentModel

Imports TALMEBEX.Infrastructure.Layout


Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.Organizations.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Control
Imports Microsoft.Practices.ObjectBuilder

<Microsoft.Practices.CompositeUI.SmartParts.SmartPart()> _
Public Class Organizations

    Inherits BaseClass_Navigator_Form
    Implements IOrganizations

#Region " Property Variables "
    Dim _presenter As OrganizationsPresenter = Nothing 'The Presenter...
    Dim ext As New WICExtender                 'temp extender to turn off
    Dim _pageLoad As Boolean = True            'used to turn off validation on load
    Dim _editMode As Boolean = False           'used to ensure changed event turns
    Dim _ignoreAdd As Boolean = False          'flag for adding record
    Dim _dataBind As Boolean = False           'used to control data binding to combo boxes
    Dim _deactivationAllowed As Boolean = True 'used to allow deactivation
#End Region

#Region " Constructor "

    'Default constructor
    Public Sub New()
        MyBase.New()

        'Required for Windows Form Designer support
        InitializeComponent()

        'Force the heights to be equal
        Dim sz As New Size(280, 25)
        Me.baseNavigatorUserControl.cboNavigator.Size = sz

        'Set this View as Top Level False
        Me.TopLevel = False
    End Sub

#End Region

#Region " Form Event Handlers "

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        'set to read only before load
        MakeReadOnly(True)
        chkDeactivate.Enabled = False

        'Load the presenter...
        _presenter.OnViewReady()

        'Call base class
        MyBase.OnLoad(e)

        'Must clear boxes and clear and write over treeview if bad data
        treOrganizationClinics.ClearSelection()
        ' Clears any checks left in the tree before the new grouping and source are attached.
        treOrganizationClinics.BindData(Nothing, "")
        treOrganizationClinics.CheckBoxes = True

        'Set group for grid
        treOrganizationClinics.Group = New Group
        ' Two levels: local agencies at the top, their clinics beneath. Clinic IDs are matched
        ' against Cln_ID.
        treOrganizationClinics.Group.RelationName = "cClinicListList"
        treOrganizationClinics.Group.DisplayMember = "ClinicFFID_ClinicName"
        treOrganizationClinics.Group.ValueMember = "ID"
        treOrganizationClinics.Group.Group = Nothing

        'Bind treeview display members
        treOrganizationClinics.DisplayMember = "LocalAgency_FFID_Name"
        treOrganizationClinics.ValueMember = "ID"
        treOrganizationClinics.DataSource = _presenter.GetTreeViewSource(True)

        'writable while it is bound to the first record's clinics, then locked for browsing
        If _presenter.Data.FilteredList.Count > 0 Then
            treOrganizationClinics.ReadOnly = False
            treOrganizationClinics.BindData(_presenter.Data.FilteredList(0).cClinicOrganizationList, "Cln_ID")
            treOrganizationClinics.ReadOnly = True
        Else
            treOrganizationClinics.ReadOnly = True
        End If

        Me.NavigatorControl.DisplayMember = "OrgName"
        Me.NavigatorControl.ValueMember = "ID"

        'turn off all delete functionality...disallowed...'
        NavigatorControl.NavigatorDeleteIsUsed = False

    End Sub

    Protected Overrides Sub OnShown(e As System.EventArgs)

        MyBase.OnShown(e)

        ' Requires the tree to have at least one node.
        Me.treOrganizationClinics.Nodes(0).Expand()
        Me.treOrganizationClinics.Nodes(0).Collapse()
    End Sub

    Protected Overrides Sub MakeReadOnly(ByVal value As Boolean) Implements IOrganizations.MakeReadOnly
        txtOrganizationName.ReadOnly = value
        cboOrganizationType.ReadOnly = value
        cboWICType.ReadOnly = value
        txtEmail.ReadOnly = value

        txtAttentionName.ReadOnly = value
        txtAddressLineTwo.ReadOnly = value
        txtSuite.ReadOnly = value
        txtAddressLineFirst.ReadOnly = value
        txtCity.ReadOnly = value
        txtPOBox.ReadOnly = value
        cboState.ReadOnly = value
        cboCounty.ReadOnly = value
        txtZip.ReadOnly = value
        txtZipExtensions.ReadOnly = value

        txtBusinessPhoneNumber.ReadOnly = value
        txtPhoneExtn.ReadOnly = value
        txtBusinessFaxNumber.ReadOnly = value


        ' Only these fields leave the tab order while read-only.
        txtZip.TabStop = Not value
        txtZipExtensions.TabStop = Not value
        txtBusinessPhoneNumber.TabStop = Not value
        txtPhoneExtn.TabStop = Not value
        txtBusinessFaxNumber.TabStop = Not value

        ' Required markers are shown only while the fields are editable.
        ext.SetRequired(lblAddressLineOne, Not value)
        ext.SetRequired(lblBusinessPhoneNo, Not value)
        ext.SetRequired(lblCity, Not value)
        ext.SetRequired(lblCounty, Not value)
        ext.SetRequired(lblOrganizationsName, Not value)
        ext.SetRequired(lblOrganizationType, Not value)
        ext.SetRequired(lblPOBox, Not value)
        ext.SetRequired(lblState, Not value)
        ext.SetRequired(lblUseByWic, Not value)
        ext.SetRequired(lblZip, Not value)
        treOrganizationClinics.ReadOnly = value
        ' The Deactivate box is enabled only when deactivation is allowed and the fields are
        ' editable.
        chkDeactivate.Enabled = _deactivationAllowed AndAlso Not value
    End Sub


#End Region

#Region "Public Sub and Functions "

    'Primary Binding function for this view
    Public Sub BindData(newid As Guid, Optional _entity As cOrganizationDatasetEntity = Nothing) Implements IOrganizations.BindData
        ' Stops CurrentChanged from rebinding the lookups while the data source is replaced, and
        ' leaves edit mode.
        _dataBind = False
        _editMode = False
        If _entity Is Nothing Then
            bsOrganizations.DataSource = _presenter.Data
        Else
            bsOrganizations.DataSource = _entity
        End If
        _presenter.ShowFilteredRecords(bsOrganizations, chkShowAll.Checked)

        'Bind Controls to Data Source
        BindControls()

        'Bind State lookup
        BindStateLookup()

        'Bind County lookup
        BindCountyLookup()

        'Bind OrganizationTypes to go with office name
        BindOrganizationTypes()

        'Bind WIC Use Types
        BindWICUseTypes()

        'turn on validation
        _dataBind = True
        MakeReadOnly(True)
        chkDeactivate.Enabled = False
        Me.NavigatorControl.NavigatorEditIsEnabled = True

        ' Check that a new Organization has been added on the Screen
        If Not newid.Equals(Guid.Empty) Then _presenter.MakeCurrent(bsOrganizations, newid, "ID")
        ' The tree is writable while it is rebound to the current record's clinics, then locked
        ' again for browsing.
        treOrganizationClinics.ReadOnly = False
        treOrganizationClinics.DataSource = _presenter.GetTreeViewSource(True)
        If Not CurrentBoundItem Is Nothing Then
            treOrganizationClinics.BindData(CurrentBoundItem.cClinicOrganizationList, "Cln_ID")
        End If
        treOrganizationClinics.ReadOnly = True

    End Sub

    'Binds all Controls to the DataSource
    Private Sub BindControls()

        ' Clearing first lets BindData run repeatedly. Adding a second binding for the same
        ' property raises an exception.
        cboCounty.DataBindings.Clear()
        cboCounty.DataBindings.Add(New WicBinding("SelectedValue", bsOrganizations, "CountyNm"))
    End Sub

    Public Sub BindOrganizationTypes()
        'Bind the OrganizationTypes to the combo Office Name lookup
        Dim ct As cCodeType = _presenter.OrganizationCodeTypes
        cboOrganizationType.ValueMember = "AssignedCd"
        cboOrganizationType.DisplayMember = "LongDc"
        cboOrganizationType.MyList = ct.cCodeList
        cboOrganizationType.MyActiveList = _presenter.OrganizationCodeTypesActive.cCodeList
        ' Assumes the single designer binding on SelectedValue. Re-reading it after the lists
        ' change makes the selection match the current record.
        cboOrganizationType.DataBindings.Item(0).ReadValue()
    End Sub

    Public Sub BindWICUseTypes()
        'Bind the WICUseTypes to the combo WIC Use lookup
        Dim ct As cCodeType = _presenter.WICUseTypes
        cboWICType.ValueMember = "AssignedCd"
        cboWICType.DisplayMember = "LongDc"
        cboWICType.MyList = ct.cCodeList
        cboWICType.MyActiveList = _presenter.WICUseTypesActive.cCodeList
        cboWICType.DataBindings.Item(0).ReadValue()
    End Sub

    Private Sub PrepareToClose() Implements IOrganizations.PrepareToClose
        If Not bsOrganizations Is Nothing Then
            ' Stops ListChanged handlers from firing while the form is torn down.
            bsOrganizations.RaiseListChangedEvents = False
            bsOrganizations = Nothing
        End If
        If Not extBase Is Nothing Then
            extBase.CleanUp()
            extBase.Dispose()
            extBase = Nothing
        End If
    End Sub

    Public ReadOnly Property CurrentBoundItem() As cOrganization Implements IOrganizations.CurrentBoundItem
        Get
            ' Returns Nothing when there is no current item.
            Return CType(bsOrganizations.Current, cOrganization)
        End Get
    End Property

#End Region

#Region " Base Class Overrides "

    '//////////////////////////////////////
    ' Navigator
    '//////////////////////////////////////
#Region " Navigator Overrides "
    'Navigator Edit
    Protected Overrides Sub OnEditItemClick()
        MyBase.OnEditItemClick()

        txtOrganizationName.Focus()
        _editMode = True
        ' A deactivated record stays read-only even in edit mode. Only the Deactivate box is
        ' offered to it.
        MakeReadOnly(chkDeactivate.Checked)
        If chkDeactivate.Checked Then
            'If the current organization has already been deactivated, we want to allow
            'the user to undeactavte it, regardless of security.
            _deactivationAllowed = True
        Else
            Dim ua As Infrastructure.Interface.IUnitAccess = _presenter.SetSecurity(Me.ViewName)
            ' If no unit access is returned, deactivation is allowed.
            _deactivationAllowed = (ua Is Nothing OrElse ua.CanEdit)
        End If
        chkDeactivate.Enabled = _deactivationAllowed

        Me.NavigatorControl.NavigatorEditIsEnabled = False

        ' Edit mode uses the False tree source, the same one PositionChanged picks while _editMode
        ' is set.
        treOrganizationClinics.DataSource = _presenter.GetTreeViewSource(False)
        treOrganizationClinics.BindData(CurrentBoundItem.cClinicOrganizationList, "Cln_ID")
        treOrganizationClinics.ReadOnly = chkDeactivate.Checked

        'Fill the Zip and county lists
        _presenter.FillZipCodeLists()
    End Sub

    Protected Overrides Sub OnCboNavigatorSelectedIndexChanged()
        MyBase.OnCboNavigatorSelectedIndexChanged()
        _editMode = False
    End Sub

    'Navigator Move Next
    Protected Overrides Sub OnMoveNextItemClick()
        MyBase.OnMoveNextItemClick()
        _editMode = False

        Me.treOrganizationClinics.Nodes(0).Expand()
        Me.treOrganizationClinics.Nodes(0).Collapse()
    End Sub

    'Navigator Move Previous
    Protected Overrides Sub OnMovePreviousItemClick()
        MyBase.OnMovePreviousItemClick()
        _editMode = False
    End Sub

    'Navigator Add
    Protected Overrides Sub OnAddNewItemClick()

        MyBase.OnAddNewItemClick()
        chkDeactivate.Enabled = False
        ' _ignoreAdd is consumed by the next PositionChanged.
        _editMode = True
        _ignoreAdd = True
    End Sub

    ' Set Focus
    Public Sub SetFocus() Implements IOrganizations.SetFocus
        Me.txtFocus.Focus()
    End Sub

#End Region
#End Region

#Region "Events"

    'Sets MTB
    Private Sub bsOrganizations_PositionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles bsOrganizations.PositionChanged
        If CurrentBoundItem Is Nothing = False Then
            Dim cc As cOrganization = CurrentBoundItem
            If cc.isNew Then
                txtOrganizationName.Focus()
            Else
                Me.txtFocus.Focus()
            End If

            treOrganizationClinics.ReadOnly = False
            If treOrganizationClinics.DataSource IsNot Nothing Then
                If _editMode Then
                    treOrganizationClinics.DataSource = _presenter.GetTreeViewSource(False)
                Else
                    treOrganizationClinics.DataSource = _presenter.GetTreeViewSource(True)
                End If
            End If

            treOrganizationClinics.BindData(cc.cClinicOrganizationList, "Cln_ID", 0)
            SetDataSourceForCountyState(cc.ZipCode)
        End If

        'Telling if you are adding and turn it false
        If _ignoreAdd = False Then
            treOrganizationClinics.ReadOnly = True
        Else
            'turning flag off
            _ignoreAdd = False
        End If
    End Sub

    Private Sub bsOrganizations_CurrentChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SetDataSourceForCountyState(CurrentBoundItem.ZipCode)
    End Sub

    'Handle Edit Deactivate for Top Form
    Private Sub OnListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles bsOrganizations.ListChanged
        ' Reacts only to edits of an item. The And does not short-circuit, so Validate runs even
        ' outside edit mode.
        If _presenter Is Nothing = False AndAlso _enableValidate AndAlso e.ListChangedType = ListChangedType.ItemChanged Then
            Dim bValidate As Boolean = _presenter.Validate(CurrentBoundItem) And _editMode
            NavigatorControl.EnableNavigation = bValidate
            chkDeactivate.Enabled = _deactivationAllowed AndAlso bValidate
            chkShowAll.Enabled = bValidate
        End If
    End Sub

    ' Set the DataSource for the County and State ComboBox when the Zip is Changed
    Public Sub SetDataSourceForCountyState(ByVal zipCode As String)
        ' Skips the ZIP lookup for the position change caused by an add. _ignoreAdd is set in
        ' OnAddNewItemClick and cleared at the end of PositionChanged.
        If _ignoreAdd = False Then
            Dim zipCodeLookup As TALMEBEX.ZipCodeLookUpController.Interface.BusinessEntities.cZipCodeLookUp
            zipCodeLookup = _presenter.GetZipCode(zipCode)
            SetDataSource(zipCodeLookup)
        End If
    End Sub

    Public Sub SetDataSource(ByVal zipCodeLookup As TALMEBEX.ZipCodeLookUpController.Interface.BusinessEntities.cZipCodeLookUp) Implements IOrganizations.SetDataSource
        cboCounty.DataSource = zipCodeLookup.cCountyList
        cboCounty.ValueMember = "CountyName"
        cboCounty.DisplayMember = "CountyName"

        cboState.DataSource = zipCodeLookup.cStateList
        cboState.ValueMember = "StateAbbreviation"
        cboState.DisplayMember = "StateName"
    End Sub

    'Creates the new organization record when one is added
    Private Sub bsOrganizations_AddingNew(ByVal sender As Object, ByVal e As System.ComponentModel.AddingNewEventArgs) Handles bsOrganizations.AddingNew

        'new assumed true
        _deactivationAllowed = True

        Dim newOrganization As cOrganization = _presenter.CreateOrganization   ' new organization's defaults
        e.NewObject = newOrganization
        ' With Show All unchecked, the new record is also appended to
        ' _presenter.Data.cOrganizationList. With Show All checked, it is not.
        If chkShowAll.Checked = False Then _presenter.Data.cOrganizationList.Add(newOrganization)

        treOrganizationClinics.ReadOnly = False
        ' Show All stays disabled during an add until a validation handler re-enables it.
        chkShowAll.Enabled = False

        txtOrganizationName.Focus()

    End Sub

#Region "OrganizationDesignation"

#End Region

#Region "ClinicAssignment"


#End Region

    Private Sub Organizations_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If Not _presenter Is Nothing Then
            Dim value As Boolean = _presenter.Validate(CurrentBoundItem)
            NavigatorControl.EnableNavigation = value
            chkShowAll.Enabled = value
        End If
    End Sub

    Private Sub BindCountyLookup()
        'County

        cboCounty.DataSource = Nothing
        cboCounty.Items.Clear()

        cboCounty.ValueMember = "CountyName"
        cboCounty.DisplayMember = "CountyName"
        ' Replaces any ZIP-specific list that SetDataSource put in place with the full county
        ' list.
        cboCounty.MyList = _presenter.GetCountyList()
        cboCounty.MyActiveList = _presenter.GetCountyList()

        ' Item(0) is the WicBinding added in BindControls, so BindControls must run before this.
        cboCounty.DataBindings.Item(0).ReadValue()
    End Sub

    Private Sub BindStateLookup()
        'State

        cboState.DataSource = Nothing
        cboState.Items.Clear()
        cboState.ValueMember = "StateAbbreviation"
        cboState.DisplayMember = "StateName"
        cboState.MyList = _presenter.GetStateList()
        cboState.MyActiveList = _presenter.GetStateList()

        ' Item(0) is the designer binding to State.
        cboState.DataBindings.Item(0).ReadValue()
    End Sub

    Private Sub OnZipValidated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtZip.Validated
        ' Validated also fires while browsing. The ZIP-driven county and state update runs only in
        ' edit mode.
        If _editMode Then
            Dim org As cOrganization = _presenter.OnZipCodeChange(CType(bsOrganizations.Current, cOrganization))

            BindCountyLookup()
            BindStateLookup()
            ' Refreshes every bound control from the record that OnZipCodeChange may have updated.
            ' Mono's ResetBindings raises PositionChanged although the position stays: the handler,
            ' meant for moving to another record, would lock the tree and move the focus.
            RemoveHandler bsOrganizations.PositionChanged, AddressOf bsOrganizations_PositionChanged
            bsOrganizations.ResetBindings(False)
            AddHandler bsOrganizations.PositionChanged, AddressOf bsOrganizations_PositionChanged

            chkShowAll.Enabled = _presenter.Validate(org)
            CType(bsOrganizations.Current, cOrganization).CountyNm = org.CountyNm
        End If
    End Sub
    'Updates the orgclinics so the data can work right when you save the data
    Private Sub treOrganizationClinics_SelectedValuesChanged(sender As Object, e As System.EventArgs) Handles treOrganizationClinics.SelectedValuesChanged
        If Not Me.treOrganizationClinics.ReadOnly Then

            Dim _reset As Boolean
            Dim found As Boolean
            Dim tmpClinicOrg As cClinicOrganization

            'first check for additions
            For Each _clinicID As String In treOrganizationClinics.SelectedValues
                found = False
                _reset = False
                For Each tmpClinicOrg In CurrentBoundItem.cClinicOrganizationList
                    ' Selected values are compared as strings against the Guid text of Cln_ID, so
                    ' they must use the same Guid formatting.
                    If _clinicID = tmpClinicOrg.Cln_ID.ToString Then
                        found = True
                    End If
                Next

                If Not found Then
                    'check if record was deleted and then checked again - we don't allow duplicates!
                    Dim X As Integer = CurrentBoundItem.cClinicOrganizationDeletedList.Count - 1
                    ' Walks the deleted list from the end because matching entries are removed
                    ' from it inside the loop, and removing behind the index does not skip
                    ' unvisited items.
                    While X >= 0
                        tmpClinicOrg = CurrentBoundItem.cClinicOrganizationDeletedList(X)

                        found = False
                        For Each item As String In treOrganizationClinics.SelectedValues
                            If item = tmpClinicOrg.Cln_ID.ToString Then
                                'The re-add is done below, because the record would otherwise be re-added for every
                                'finding of the first line of code
                                found = True
                            End If
                        Next

                        If found Then
                            CurrentBoundItem.cClinicOrganizationList.Add(tmpClinicOrg)
                            CurrentBoundItem.cClinicOrganizationDeletedList.Remove(tmpClinicOrg)
                            ' Only a re-add of this value stands in for its new link.
                            _reset = _reset OrElse _clinicID = tmpClinicOrg.Cln_ID.ToString
                        End If
                        X -= 1
                    End While

                    If Not _reset Then
                        tmpClinicOrg = New cClinicOrganization(True)
                        ' Throws if the selected value is not a valid Guid string.
                        tmpClinicOrg.Cln_ID = New Guid(_clinicID)
                        ' A new link gets a fresh ID of its own and points at the current
                        ' organization.
                        tmpClinicOrg.Org_ID = CurrentBoundItem.ID
                        tmpClinicOrg.ID = Guid.NewGuid
                        CurrentBoundItem.cClinicOrganizationList.Add(tmpClinicOrg)
                    End If
                End If
            Next

            'Now check for deletes from backend like clinics deleted
            If Not treOrganizationClinics.DataSource Is Nothing Then
                Dim treeSource As Infrastructure.Interface.BusinessEntities.ClientList(Of TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities.cLocalAgency) = CType(treOrganizationClinics.DataSource, Infrastructure.Interface.BusinessEntities.ClientList(Of TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities.cLocalAgency))

                ' Walks backwards for the same reason: links may be removed from this list while
                ' it is being scanned.
                Dim X As Integer = CurrentBoundItem.cClinicOrganizationList.Count - 1
                While X >= 0
                    tmpClinicOrg = CurrentBoundItem.cClinicOrganizationList(X)
                    found = False

                    For Each _clinicID As String In treOrganizationClinics.SelectedValues
                        If _clinicID = tmpClinicOrg.Cln_ID.ToString Then
                            found = True
                        End If
                    Next

                    ' An unchecked link moves to the deleted list only when its clinic still
                    ' appears in the tree source. A link whose clinic is absent from the tree
                    ' stays in the current list untouched.
                    If Not found Then
                        found = False
                        'Namely clinic no longer belong to this organization because of
                        'change in the County.
                        For Each _la As TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities.cLocalAgency In treeSource
                            For Each clinic As TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities.cClinicList In _la.cClinicListList
                                If clinic.ID.Equals(tmpClinicOrg.Cln_ID) Then
                                    found = True
                                End If
                            Next
                        Next

                        'do not delete the record, but instead move it to the delete list (otherwise orphans will crash the app in saving)
                        'If it stays in the the current list then it will be retained, so the act of deleting this way does not work

                        If found Then
                            CurrentBoundItem.cClinicOrganizationList.Remove(tmpClinicOrg)
                            CurrentBoundItem.cClinicOrganizationDeletedList.Add(tmpClinicOrg)
                        End If

                    End If
                    X -= 1
                End While
            End If

            Dim value As Boolean = _presenter.Validate(CurrentBoundItem)
            NavigatorControl.EnableNavigation = value
            chkDeactivate.Enabled = _deactivationAllowed AndAlso value
            chkShowAll.Enabled = value
        End If
    End Sub

    Private Sub chkDeactivate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDeactivate.CheckedChanged
        If _editMode Then
            ' The Deactivate binding uses the default OnValidation update mode. Writing here
            ' pushes the new checked state into the record at once, rather than when the box loses
            ' focus.
            chkDeactivate.DataBindings(0).WriteValue()
            If chkDeactivate.Checked Then
                RemoveClinics()
                MakeReadOnly(True)
                treOrganizationClinics.ReadOnly = True
            Else
                MakeReadOnly(False)
                treOrganizationClinics.ReadOnly = False
            End If
            ' MakeReadOnly(True) disables this box. Re-enabling it here lets the user uncheck
            ' Deactivate again in the same edit.
            chkDeactivate.Enabled = _deactivationAllowed
        End If
    End Sub

    Private Sub RemoveClinics()
        Dim tmpClinicOrg As cClinicOrganization
        Dim X As Integer = CurrentBoundItem.cClinicOrganizationList.Count - 1
        ' Runs from the end because each pass removes the item at the current index. Links are
        ' moved to the deleted list rather than dropped.
        While X >= 0
            tmpClinicOrg = CurrentBoundItem.cClinicOrganizationList(X)
            CurrentBoundItem.cClinicOrganizationList.Remove(tmpClinicOrg)
            CurrentBoundItem.cClinicOrganizationDeletedList.Add(tmpClinicOrg)
            X -= 1
        End While
        ' Rebinds the tree to the now empty list so that no clinic stays checked.
        treOrganizationClinics.BindData(CurrentBoundItem.cClinicOrganizationList, "Cln_ID", 0)
    End Sub

    Private Sub bsOrganizations_CurrentChanged_1(sender As System.Object, e As System.EventArgs) Handles bsOrganizations.CurrentChanged
        'prev set to true by add button

        'Security check here to not let the record go to
        'read/write mode if you have read only access.  Without this
        'you have read/write access to the record for just a few secs
        'until you click on an enabled widget ON THE SAME SCREEN.
        If Not _editMode Then
            MakeReadOnly(True)
        End If

        _presenter.FillZipCodeLists()

        ' _dataBind is False until BindData has finished. CurrentChanged raised while BindData
        ' swaps the data source does not rebuild the lookups.
        If _dataBind Then
            BindCountyLookup()
            BindStateLookup()
        End If

        If Not CurrentBoundItem Is Nothing _
        AndAlso (CurrentBoundItem.isNew Or CurrentBoundItem.isChanged) _
        AndAlso _editMode Then
            Dim bValidate As Boolean = _presenter.Validate(CurrentBoundItem)
            NavigatorControl.EnableNavigation = bValidate
            chkDeactivate.Enabled = bValidate AndAlso _deactivationAllowed
            chkShowAll.Enabled = bValidate
        End If

    End Sub

    Protected Overrides Sub SetSecurity()
        Dim _access As Infrastructure.Interface.Level = _presenter.GetUpdateAccessLevel(Me.ViewName)

        ' Any access level other than None grants add, edit and delete. Delete is still hidden,
        ' because OnLoad turns NavigatorDeleteIsUsed off.
        If _access <> Infrastructure.Interface.Level.None Then
            _canAdd = True
            _canEdit = True
            _canDelete = True
        Else
            _canAdd = False
            _canEdit = False
            _canDelete = False
        End If

        MyBase.SetSecurity()
    End Sub

    ' Event Handler for the Show All Check Button
    Private Sub chkShowAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkShowAll.CheckedChanged

        ' Stays Guid.Empty when there is no current record. Refiltering can move the position, and
        ' the saved ID is used to return to the same record.
        Dim _guid As Guid = Guid.Empty
        If Not CurrentBoundItem Is Nothing Then
            _guid = CurrentBoundItem.ID
        End If

        _presenter.ShowFilteredRecords(Me.bsOrganizations, Me.chkShowAll.Checked)

        If Not CurrentBoundItem Is Nothing Then
            If Not _guid.Equals(CurrentBoundItem.ID) Then

                ShowMasterRecord(_guid)
            End If
        End If

    End Sub

    Public Sub ShowMasterRecord(guid As Guid)

        ' Linear search. If no record has the ID, the position is left where the filter put it.
        For i As Integer = 0 To bsOrganizations.Count - 1
            If CType(bsOrganizations.Item(i), cOrganization).ID = guid Then
                bsOrganizations.Position = i
                Exit For
            End If
        Next

    End Sub

#End Region

#Region " SmartParts "

    <CreateNew()> _
    Public WriteOnly Property Presenter As OrganizationsPresenter
        'Run when creating the Presenter...
        Set(ByVal value As OrganizationsPresenter)
            _presenter = value
            ' The presenter must be injected before OnLoad, which calls it directly.
            _presenter.View = Me
        End Set
    End Property

#End Region

End Class
