' Drives the organization maintenance screen. It loads the organization dataset from the system
' administration service, translates it into client entities and binds it to the view. On save it
' translates edits back to the service. Before loading, it reads the login's local agency and
' clinic and builds two cached local-agency lists for the tree view, one for viewing and one for
' editing, chosen by the view's security levels. Validate fills the shared error text that Save
' checks, so a save is refused while the last validation had errors. Zip code edits fill city,
' county and state, asking the user through global popup events when a zip code has several;
' closing prompts to save pending changes and disposes the view and presenter only when that
' succeeds or is declined.
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.Constants
Imports TALMEBEX.Infrastructure.Interface.WICExtensions

Imports TALMEBEX.SystemAdminCSProxyService
Imports TALMEBEX.Services.SystemAdministration

Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Imports TALMEBEX.Organizations.Interface
Imports TALMEBEX.Organizations.Interface.BusinessEntities

Imports TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities
Imports TALMEBEX.LAClinicCountiesController.Interface.Services

Imports TALMEBEX.SecurityController.Interface
Imports TALMEBEX.SecurityController.Interface.BusinessEntities
Imports TALMEBEX.SecurityController.Interface.Services

Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities

Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker

Imports TALMEBEX.Infrastructure.Interface.Services

Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.Services

Imports TALMEBEX.ZipCodeLookUpController.Interface.BusinessEntities
Imports TALMEBEX.ZipCodeLookUpController.Interface.Services

Imports System.Text
Imports TALMEBEX.SystemParameterController.Interface.BusinessEntities
Imports TALMEBEX.SystemParameterController.Interface.Services

Imports TALMEBEX.LoginController.Interface.Services
Imports TALMEBEX.LoginController.Interface

Imports TALMEBEX.CacheConfigController.Interface.Services
Imports Microsoft.Practices.EnterpriseLibrary.Validation

Public Class OrganizationsPresenter
    Inherits TALMEBEX.Infrastructure.Interface.Presenter(Of IOrganizations)
    Private _systemAdminService As ISystemAdminClinicService
    Private _errorService As TALMEBEX.ErrorMessageController.Interface.Services.IErrorMessageService
    Private _translator As TALMEBEX.Infrastructure.Interface.Services.IEntityTranslatorService
    Private _organizationEntity As TALMEBEX.Organizations.Interface.BusinessEntities.cOrganizationDatasetEntity
    Private _codeEntity As cCodeType
    ''' <summary>
    ''' Error text from the most recent Validate call. Save refuses to save while it holds any
    ''' content, so it reflects only the last item validated.
    ''' </summary>
    Private _strErrorMsg As StringBuilder = New StringBuilder
    Private _zipCodeService As IZipCodeService
    Private _laservice As ILocalAgencyService
    Private _codeService As ICodeService
    Private _defaultAreaCode As cSystemParameter
    Private _systemParameterService As ISystemParameterService
    Private _loginservice As ILoginService
    ''' <summary>
    ''' Set from the login's application settings in OnViewReady, together with _loginClinic; both
    ''' stay Guid.Empty if no settings are returned. GetLAList and every SetMyClinic call depend on
    ''' them.
    ''' </summary>
    Private _loginLa As Guid
    ' BEST PRACTICE - Constructor using injection

    Public Sub New(<ServiceDependency()> ByVal systemAdminService As TALMEBEX.SystemAdminCSProxyService.ISystemAdminClinicService, _
    <ServiceDependency()> ByVal translator As TALMEBEX.Infrastructure.Interface.Services.IEntityTranslatorService, _
    <ServiceDependency()> ByVal SystemParameterService As ISystemParameterService, _
   <ServiceDependency()> ByVal zipCodeService As IZipCodeService, _
   <ServiceDependency()> ByVal laService As ILocalAgencyService)


        ' The remaining services come by constructor injection. The code and login services arrive
        ' through the injected properties below, so those fields are Nothing until the container
        ' has set them.
        _translator = translator
        _systemAdminService = systemAdminService
        _zipCodeService = zipCodeService
        _laservice = laService
        _systemParameterService = SystemParameterService
    End Sub
    ' BEST PRACTICE - Use a property for injection
    <ServiceDependency()> _
    Public WriteOnly Property CodeService() As ICodeService
        Set(ByVal value As ICodeService)
            _codeService = value
        End Set
    End Property
    <ServiceDependency()> _
  Public WriteOnly Property LoginService() As ILoginService
        Set(ByVal value As ILoginService)
            _loginservice = value
        End Set
    End Property
    ' BEST PRACTICE - Override the OnViewReady
    Public Overrides Sub OnViewReady()
        MyBase.OnViewReady()
        Dim tempOrg As TALMEBEX.Services.SystemAdministration.BusinessObjects.OrganizationDatasetEntity
        ' Order matters here: the login agency and clinic must be read before GetLAList and the
        ' SetMyClinic loop use them.
        Dim loginApplicationSetting As cUserApplicationSettings = _loginservice.GetUserApplicationSetting()
        If loginApplicationSetting IsNot Nothing Then
            _loginLa = loginApplicationSetting.LAID
            _loginClinic = loginApplicationSetting.ClinicID
        End If

        ' Builds the view and edit agency lists once. GetTreeViewSource later only hands out these
        ' cached lists.
        GetLAList()

        Me.AddSaveTask("Save", "&Save")

        tempOrg = _systemAdminService.GetOrganization()

        ' The service-side dataset is translated into the client dataset that the view binds to
        ' and that Save later translates back.
        _organizationEntity = _translator.Translate(Of TALMEBEX.Organizations.Interface.BusinessEntities.cOrganizationDatasetEntity)(tempOrg)

        ' Every organization is told the login clinic, which is what BuildFilteredList's
        ' IsMyClinic key later filters on.
        For Each org As cOrganization In _organizationEntity.cOrganizationList
            org.SetMyClinic(_loginClinic)
        Next

        'bind creates list
        Me.View.BindData(Guid.Empty, Nothing)
        Me.ShowSystemMessage()

    End Sub
    ''' <summary>
    ''' Cached agency lists for the tree view, filled by GetLAList. _viewAccess and _updateAccess
    ''' start True there and turn False only when the matching level is NoAccess.
    ''' </summary>
    Private _laListInView As ClientList(Of cLocalAgency)
    Private _laListInEdit As ClientList(Of cLocalAgency)
    Private _viewAccess, _updateAccess As Boolean
    ''new Security 2011-05-03
    Public Function SetSecurity(ByVal viewName As String) As IUnitAccess
        Dim securityService As ISecurityService = Me.WorkItem.Services.Get(Of ISecurityService)(True)
        Dim unitAccess As IUnitAccess = Nothing
        Dim myClinics As List(Of Guid)
        ' Permission is requested for the clinics linked to the currently bound organization. With
        ' no bound item the method returns Nothing, so callers must expect a missing IUnitAccess.
        If Me.View.CurrentBoundItem IsNot Nothing Then
            myClinics = New List(Of Guid)
            For Each clinicOrg As cClinicOrganization In Me.View.CurrentBoundItem.cClinicOrganizationList
                myClinics.Add(clinicOrg.Cln_ID)
            Next
            unitAccess = securityService.GetUnitPermission(viewName, Nothing, myClinics)
        End If
        Return unitAccess
    End Function
    ''' <summary>
    ''' These fetch the security service from the WorkItem on every call. GetLAList uses both levels
    ''' to pick the agency lists.
    ''' </summary>
    Public Function GetUpdateAccessLevel(ByVal viewName As String) As Level
        Dim securityService As ISecurityService = WorkItem.Services.Get(Of ISecurityService)(True)
        Return securityService.GetUpdatePermissionLevel(viewName)
    End Function
    Public Function GetViewAccessLevel(ByVal viewName As String) As Level
        Dim securityService As ISecurityService = WorkItem.Services.Get(Of ISecurityService)(True)
        Return securityService.GetViewPermissionLevel(viewName)
    End Function
    ''' <summary>
    ''' Moves the binding source to the first row whose property named idName equals id. For rows
    ''' with IDs A, B, C and id = B, the loop stops at i = 1 and sets Position to 1. With
    ''' Guid.Empty, or when no row matches, the position is left unchanged.
    ''' </summary>
    Public Sub MakeCurrent(ByVal bs As BindingSource, ByVal id As Guid, ByVal idName As String)
        Dim pi As System.Reflection.PropertyInfo = Nothing
        Dim o As Object = Nothing
        Dim orgID As Guid
        If Not Guid.Empty.Equals(id) Then
            For i As Integer = 0 To bs.Count - 1
                o = bs(i)
                ' The PropertyInfo is looked up once, from the first row, and reused for all rows.
                ' Rows are therefore expected to share one type exposing idName as a public
                ' instance property.
                If pi Is Nothing Then pi = o.GetType.GetProperty(idName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
                orgID = pi.GetValue(o, Nothing)
                If orgID = id Then
                    bs.Position = i
                    Exit For
                End If
            Next
        End If
    End Sub
    Public Function GetDefaultAreaCode() As String
        ' The parameter is fetched only on the first call and cached. A missing character value
        ' becomes an empty string, and a present one is trimmed, so " 213 " comes back as "213".
        If _defaultAreaCode Is Nothing Then
            Dim nameValue As String = "System.DefaultAreaCode"
            _defaultAreaCode = _systemParameterService.GetSystemParameter(nameValue)
            If _defaultAreaCode.CharacterValue Is Nothing Then
                _defaultAreaCode.CharacterValue = String.Empty
            Else
                _defaultAreaCode.CharacterValue = _defaultAreaCode.CharacterValue.Trim()
            End If
        End If
        Return _defaultAreaCode.CharacterValue
    End Function
    ''zipcode implementaion
    Private _countyList As ClientList(Of cCounty)
    Private _stateList As ClientList(Of cState)

    ''' <summary>
    ''' These return the lists last filled by GetZipCode. If no lookup has run yet, empty lists are
    ''' created, so callers never get Nothing.
    ''' </summary>
    Public Function GetCountyList() As ClientList(Of cCounty)
        If _countyList Is Nothing Then
            _countyList = New ClientList(Of cCounty)()
        End If
        Return _countyList
    End Function

    Public Function GetStateList() As ClientList(Of cState)
        If _stateList Is Nothing Then
            _stateList = New ClientList(Of cState)()
        End If
        Return _stateList
    End Function

    Public Function GetZipCode(ByVal zipCode As String) As cZipCodeLookUp
        Dim zip As New cZipCodeLookUp
        ' Only a five-character code triggers the lookup. It is sent as an integer, so "02134"
        ' becomes 2134. Any other length returns an empty lookup and leaves the cached state and
        ' county lists unchanged.
        If zipCode.Length = 5 Then
            zip = Me._zipCodeService.GetZipCodeLookUp(Convert.ToInt32(zipCode))
            '_countyList contains data on Delete
            _stateList = zip.cStateList
            _countyList = zip.cCountyList
        End If
        Return zip
    End Function
    ''' <summary>
    ''' Before raising any of these, OnZipCodeChange puts the candidate list in the root WorkItem
    ''' state under "PopupInput". It reads the choice back from "PopupOutput" right after raising,
    ''' so the subscriber has to store its result before returning.
    ''' </summary>
    <EventPublication("PopupChooseCity", PublicationScope.Global)> _
    Public Event ChooseCity As EventHandler(Of EventArgs) 'used to open dialog box to select city in case it is more than one for the ZipCode
    <EventPublication("PopupChooseCounty", PublicationScope.Global)> _
    Public Event ChooseCounty As EventHandler(Of EventArgs) 'used to open dialog box to select county in case it is more than one for the ZipCode
    <EventPublication("PopupChooseState", PublicationScope.Global)> _
    Public Event ChooseState As EventHandler(Of EventArgs) 'used to open dialog box to select state in case it is more than one for the ZipCode

    <EventPublication("ShowMessages", PublicationScope.Global)> _
    Public Event SendMessages As EventHandler(Of EventArgs(Of ClientList(Of cErrorMessage))) ' used to send validation erorr list of BR

    ''' <summary>
    ''' Refreshes the cached state and county lists from the bound organization's zip code; the
    ''' lookup result itself is discarded.
    ''' </summary>
    Public Sub FillZipCodeLists()
        If Me.View.CurrentBoundItem IsNot Nothing Then
            GetZipCode(Me.View.CurrentBoundItem.ZipCode)
        End If
    End Sub

    Public Function OnZipCodeChange(ByVal org As cOrganization) As cOrganization
        ''This will be used to implement ZipCode related logic in Presenter like 
        'inluding city,county, state lists being populated from ZipCode
        'if ZipCode entered is not valid then city,county, state will be deleted
        'if ZipCode entered is valid to which more than one City,County or State is applicable then dialogues will be raised for user to select one
        If Not String.IsNullOrEmpty(org.ZipCode) AndAlso org.ZipCode.Length = 5 Then
            Dim myZipcode As cZipCodeLookUp = Me.GetZipCode(org.ZipCode)

            Dim selectedCity As cCity
            Dim selectedCounty As cCounty
            Dim selectedState As cState
            Dim cityListCount As Integer = myZipcode.cCityList.Count
            ' City, county and state each follow the same rule: one candidate is taken directly,
            ' several go through the popup, and none clears the field. For two cities, a blank or
            ' missing choice from the popup leaves the previous City value in place.
            If cityListCount = 1 Then
                org.City = myZipcode.cCityList.Item(0).CityName
            ElseIf cityListCount > 0 Then

                Me.WorkItem.RootWorkItem.State("PopupInput") = myZipcode.cCityList
                RaiseEvent ChooseCity(Me, New EventArgs())
                selectedCity = CType(Me.WorkItem.RootWorkItem.State("PopupOutput"), cCity)
                If selectedCity IsNot Nothing Then
                    If Not String.IsNullOrEmpty(selectedCity.CityName) Then
                        org.City = selectedCity.CityName
                    End If
                End If
            Else
                org.City = String.Empty
            End If

            Dim countyListCount As Integer = myZipcode.cCountyList.Count
            If countyListCount = 1 Then
                selectedCounty = myZipcode.cCountyList.Item(0)
                org.CountyNm = myZipcode.cCountyList.Item(0).CountyName

            ElseIf countyListCount > 0 Then

                Me.WorkItem.RootWorkItem.State("PopupInput") = myZipcode.cCountyList
                RaiseEvent ChooseCounty(Me, New EventArgs())
                selectedCounty = CType(Me.WorkItem.RootWorkItem.State("PopupOutput"), cCounty)
                If selectedCounty IsNot Nothing Then
                    If Not String.IsNullOrEmpty(selectedCounty.CountyName) Then
                        org.CountyNm = selectedCounty.CountyName
                    End If
                End If
            Else
                org.CountyNm = String.Empty
            End If

            Dim stateListCount As Integer = myZipcode.cStateList.Count

            If stateListCount = 1 Then
                selectedState = myZipcode.cStateList.Item(0)
                ' The state is stored as its abbreviation, both here and when chosen through the
                ' popup below.
                org.State = myZipcode.cStateList.Item(0).StateAbbreviation

            ElseIf stateListCount > 0 Then

                Me.WorkItem.RootWorkItem.State("PopupInput") = myZipcode.cStateList
                RaiseEvent ChooseState(Me, New EventArgs())
                selectedState = CType(Me.WorkItem.RootWorkItem.State("PopupOutput"), cState)
                If selectedState IsNot Nothing Then
                    If Not String.IsNullOrEmpty(selectedState.StateAbbreviation) Then
                        org.State = selectedState.StateAbbreviation
                    End If
                End If
            Else
                org.State = String.Empty
            End If
        End If
        Return org

    End Function

    Private _loginClinic As Guid
    ''' <summary>
    ''' With inView True, the view list is returned only when view access was granted; otherwise the
    ''' edit list is used. With inView False, the edit list is always used. A missing list is
    ''' replaced by a new empty one, so the tree never receives Nothing.
    ''' </summary>
    Public Function GetTreeViewSource(ByVal inView As Boolean) As ClientList(Of cLocalAgency)
        Dim myTreeList As ClientList(Of cLocalAgency) = Nothing
        ''Outside LA
        If inView Then
            If _viewAccess Then
                myTreeList = _laListInView
            Else
                myTreeList = _laListInEdit
            End If
        Else
            myTreeList = _laListInEdit

        End If
        If myTreeList Is Nothing Then
            myTreeList = New ClientList(Of cLocalAgency)
        End If

        Return myTreeList
    End Function

    Private Sub GetLAList()
        Dim viewAccess As Level
        Dim viewName As String


        ' The view must be the concrete Organizations class for this cast. An empty ViewName falls
        ' back to "Organizations" as the security key.
        viewName = CType(Me.View, Organizations).ViewName
        If String.IsNullOrEmpty(viewName) Then
            viewName = "Organizations"
        End If
        viewAccess = Me.GetViewAccessLevel(viewName)
        ' A level not handled by the Select below leaves _viewAccess True with _laListInView
        ' unset. GetTreeViewSource then returns an empty list for it.
        _viewAccess = True

        Select Case viewAccess
            Case Level.Global
                _laListInView = _laservice.GetLocalAgencies(False, True)

            Case Level.Local
                _laListInView = _laservice.GetMyLocalAgencies(False, True, True)

            Case Level.Clinic
                ' At clinic level, viewing is limited to the login's own agency, and the list
                ' stays empty if the service does not find it.
                Dim myLA As cLocalAgency = _laservice.GetLocalAgency(_loginLa)
                _laListInView = New ClientList(Of cLocalAgency)
                If myLA IsNot Nothing Then
                    _laListInView.Add(myLA)
                End If

            Case Level.NoAccess
                _viewAccess = False
        End Select

        Dim updateAccess As Level = Me.GetUpdateAccessLevel(viewName)
        _updateAccess = True
        Select Case updateAccess
            Case Level.Global
                _laListInEdit = _laservice.GetLocalAgencies(False, False)
            Case Level.Local
                _laListInEdit = _laservice.GetLocalAgencies(_loginLa, False, False, True)

            Case Level.Clinic
                'if we have the update access check the local agency from the login identity and get back only the clinic they are working on.

                _laListInEdit = _laservice.GetLocalAgencies(_loginLa, False, False, True)

                ''2) Retrieve data from login identity and rebuild the localAgencyList
                If _laListInEdit IsNot Nothing AndAlso _laListInEdit.Count > 0 Then
                    ' For clinic-level update access, only the first returned agency is trimmed.
                    ' Its clinic list is cut down to the clinic whose ID matches the login clinic.
                    ' If that clinic is not in the list, the agency is left with no clinics at
                    ' all.
                    Dim la As cLocalAgency = _laListInEdit(0)
                    Dim keys As Hashtable = New Hashtable()
                    keys.Add("ID", _loginClinic)
                    Dim clinic As cClinicList = la.cClinicListList.FindFirstInTheList(keys)
                    la.cClinicListList.Clear()
                    If clinic IsNot Nothing Then
                        la.cClinicListList.Add(clinic)
                    End If
                End If

            Case Level.NoAccess
                _updateAccess = False
        End Select

    End Sub

    ''' <summary>
    ''' The current client dataset. It is replaced by a new object after every save that reaches the
    ''' service, so an earlier reference goes stale.
    ''' </summary>
    Public ReadOnly Property Data() As cOrganizationDatasetEntity
        Get
            Return _organizationEntity
        End Get
    End Property
    Public ReadOnly Property OrganizationCodeTypes() As TALMEBEX.CodeController.Interface.BusinessEntities.cCodeType
        Get
            ' Each read of these four properties calls the code service again, with no caching,
            ' and _codeEntity just holds whatever the last read returned. The Active variants
            ' differ only by the extra True argument.
            _codeEntity = Me._codeService.GetCodeList(3, True)
            Return _codeEntity
        End Get
    End Property
    Public ReadOnly Property OrganizationCodeTypesActive() As TALMEBEX.CodeController.Interface.BusinessEntities.cCodeType
        Get
            _codeEntity = Me._codeService.GetCodeList(3, True, True)
            Return _codeEntity
        End Get
    End Property
    Public ReadOnly Property WICUseTypes() As TALMEBEX.CodeController.Interface.BusinessEntities.cCodeType
        Get
            _codeEntity = Me._codeService.GetCodeList(6, True)
            Return _codeEntity
        End Get
    End Property
    Public ReadOnly Property WICUseTypesActive() As TALMEBEX.CodeController.Interface.BusinessEntities.cCodeType
        Get
            _codeEntity = Me._codeService.GetCodeList(6, True, True)
            Return _codeEntity
        End Get
    End Property

    Public Function GetDeleteConfirmation() As Boolean
        Dim errService As IErrorMessageService = Me.WorkItem.Services.Get(Of IErrorMessageService)(True)
        Dim err As cErrorMessage = errService.GetErrorMessage(9040)
        ' The message text has a placeholder filled with "Organization". Only a Yes answer returns
        ' True.
        err.PublicErrorDc = String.Format(err.PublicErrorDc, "Organization")
        Dim result As DialogResult = MessageBox.Show(err.PublicErrorDc, "Delete Confirmation", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Return result.Equals(DialogResult.Yes)
    End Function
 
    Protected Overrides Function Save() As Boolean

        ' Returns False and shows the collected text when the last Validate found errors.
        ' Otherwise it saves only when CheckIfSaveNeeded reports changes, and in either case
        ' rebinds the view.
        Me.View.SetFocus()
        Dim savedItem As cOrganization
        Dim saveSuccessful As Boolean = True  'Returned value for super classes.
        Dim tempOrg As TALMEBEX.Services.SystemAdministration.BusinessObjects.OrganizationDatasetEntity
        Dim cacheConfigService As ICacheConfigService
        If Me._strErrorMsg.Length <= 0 Then

            ''Cache the Data object from View. Then call service layer to save and get back.
            'Capture the current object
            savedItem = Me.View.CurrentBoundItem
            ' The bound item was captured before this point because the dataset is replaced below.
            ' Its ID is later used to reselect the same record in the new data.
            If Me._organizationEntity.CheckIfSaveNeeded Then
                'Always perform remove deleted records from the data set before saving. This will ensure tha processing time is minimum.
                _organizationEntity.RemoveUnchanged()
                ' Unchanged rows are stripped first. The remaining client data is translated to
                ' the service type and saved, and the dataset returned by the service becomes the
                ' new client data.
                tempOrg = _systemAdminService.SaveOrganization(_translator.Translate(Of TALMEBEX.Services.SystemAdministration.BusinessObjects.OrganizationDatasetEntity)(_organizationEntity))
                'Refresh the Cache
                cacheConfigService = WorkItem.Services.Get(Of ICacheConfigService)(True)
                ' The organization cache is refreshed after each save that reached the service.
                cacheConfigService.UpdateOrganization()
                _organizationEntity = _translator.Translate(Of cOrganizationDatasetEntity)(tempOrg)
                ' The returned organizations are new objects, so the login clinic has to be set on
                ' them again for the IsMyClinic filter.
                For Each org As cOrganization In _organizationEntity.cOrganizationList
                    org.SetMyClinic(_loginClinic)
                Next

            End If

            'Refresh the View
            If savedItem IsNot Nothing Then
                ' Rebinding by the captured ID reselects the same organization among the new
                ' objects. With no bound item, the view is bound with Guid.Empty.
                Me.View.BindData(savedItem.ID, Me._organizationEntity)
            Else
                Me.View.BindData(Guid.Empty, Me._organizationEntity)
            End If
        Else
            MessageBox.Show(Me._strErrorMsg.ToString(), "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            saveSuccessful = False
        End If
        Return saveSuccessful
    End Function

    Public Function CreateOrganization() As cOrganization
        ' New organizations receive the cached default area code from GetDefaultAreaCode.
        Return New cOrganization(True, Me.GetDefaultAreaCode())
    End Function

    Public Function Validate(ByVal item As cOrganization) As Boolean
        Dim result As ValidationResults
        Dim wicResult As WICValidationResult
        Dim errService As IErrorMessageService
        Dim errMessage As cErrorMessage
        Dim errList As ClientList(Of cErrorMessage)

        ' Runs attribute validation on item, then a duplicate-name check. Each message is
        ' collected both into _strErrorMsg for Save and into a list sent to the message display.
        ' Returns True only when neither check found anything.
        result = Validation.Validate(item)
        errService = WorkItem.Services.Get(Of IErrorMessageService)(True)
        errList = New ClientList(Of cErrorMessage)
        If Me._strErrorMsg Is Nothing Then
            _strErrorMsg = New StringBuilder
        Else
            ' The shared buffer is emptied rather than replaced, so text from a previous
            ' validation never reaches Save.
            _strErrorMsg.Length = 0
        End If

        For Each wicResult In result
            ' Each result's Message holds a numeric error ID, which is looked up in the error
            ' message service. The result's Parameters then fill the placeholders in the public
            ' text.
            errMessage = errService.GetErrorMessage(Convert.ToInt32(wicResult.Message))
            errMessage.PublicErrorDc = String.Format(errMessage.PublicErrorDc, wicResult.Parameters)
            _strErrorMsg.AppendLine(errMessage.PublicErrorDc)
            errList.Add(errMessage)
        Next

        If Not String.IsNullOrWhiteSpace(item.Name) Then
            Dim duplicateName As cOrganization
            ' The search skips item itself by reference and compares its name with EqualsMe
            ' against every other organization in the full list, including ones hidden by the
            ' filtered view.
            duplicateName = _organizationEntity.cOrganizationList.FirstOrDefault(Function(thisOrg) Not (thisOrg Is item) AndAlso thisOrg.Name.EqualsMe(item.Name))

            If (duplicateName IsNot Nothing) Then
                Dim dupErr As cErrorMessage
                dupErr = errService.GetErrorMessage(9006)
                dupErr.PublicErrorDc = String.Format(dupErr.PublicErrorDc, "Organization Name")
                _strErrorMsg.AppendLine(dupErr.PublicErrorDc)
                errList.Add(dupErr)
            End If
        End If
        ' The event is raised even when errList is empty, so subscribers receive every validation
        ' outcome.
        RaiseEvent SendMessages(Me, New EventArgs(Of ClientList(Of cErrorMessage))(errList))
        Return (errList.Count = 0)

    End Function

    Protected Overrides Sub PrepareToClose()
        MyBase.PrepareToClose()
        Me.View.PrepareToClose()
    End Sub
    Public Sub OnCloseView()

        ' Teardown runs in this order: base close, removal of the save task and system message,
        ' disposal of the view if it supports it, then disposal of the presenter. Nothing on this
        ' presenter should be used afterwards.
        MyBase.CloseView()
        Me.RemoveSaveTask()
        Me.RemoveSystemMessage()
        If TypeOf Me.View Is IDisposable Then
            CType(Me.View, IDisposable).Dispose()
        End If
        Me.Dispose()
    End Sub
    Private Sub CloseMyView(ByVal e As TALMEBEX.Infrastructure.Interface.EventArgs(Of Boolean))

        'Ask the user a decision whether to save
        Me.View.SetFocus()
        ' e.Data carries the outcome back to the publisher of the close event. It is True when the
        ' data was saved or the user declined to save, and False when the save failed or was
        ' cancelled.
        e.Data = Me.CheckAndSave() 'Base presenters

        If e.Data Then
            ''Mark the return value to True if successful.
            Me.OnCloseView()
        End If
    End Sub
    ''' <summary>
    ''' Both the CloseYourView and Close subscriptions route to CloseMyView on the UI thread.
    ''' </summary>
    <EventSubscription("CloseYourView", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnCloseMyView(ByVal sender As Object, ByVal e As TALMEBEX.Infrastructure.Interface.EventArgs(Of Boolean))

        ''Mark the return value to True if successful.
        Me.CloseMyView(e)
    End Sub
Protected Function CheckAndSave() As Boolean

        ' Prompts only when there is a new or changed organization, a new or changed clinic link,
        ' or any pending deleted clinic link; otherwise it returns True at once.
        Dim saveSuccessful As Boolean = True  'Returned value for super classes.
        ''New Code              
        Dim needToSave As Boolean = False 'This guard if for the scenario where the user enters data and decided to save it
        For Each org As cOrganization In _organizationEntity.cOrganizationList
            If org.isNew Or org.isChanged Then
                needToSave = True
                ' This Exit For leaves the organization loop. The one below leaves only the inner
                ' clinic loop, so scanning continues with the deleted list and the next
                ' organization.
                Exit For
            End If
            For Each ico As cClinicOrganization In org.cClinicOrganizationList
                If ico.isNew OrElse ico.isChanged Then
                    needToSave = True
                    Exit For
                End If
            Next
            ' Any entry in the deleted list counts as an unsaved change, whatever it contains.
            For Each ico As cClinicOrganization In org.cClinicOrganizationDeletedList
                needToSave = True
            Next
        Next
        If needToSave Then
            'Need to save data.               
            Dim result As DialogResult
            Dim savMsg As cErrorMessage
            Dim errService As IErrorMessageService = WorkItem.Services.Get(Of IErrorMessageService)(True)

            'Save message
            savMsg = errService.GetErrorMessage(9041)

            'Prompt the user for his decision to save the dataset.
            result = MessageBox.Show(savMsg.PublicErrorDc, "Save Confirmation", MessageBoxButtons.YesNoCancel, savMsg.MessageboxIcon)

            'Take appropriate action based on the result of the dialog.

            Select Case result
                ' Yes runs Save, so a failed validation keeps the view open. No reports success
                ' and lets the view close without saving. Cancel reports failure so the view stays
                ' open.
                Case DialogResult.Yes
                    'Perform a save operation, which performs validations.
                    saveSuccessful = Me.Save()  'Returns value based on success
                Case DialogResult.No
                    'Update the status to true. Make the presenter close
                    saveSuccessful = True
                Case DialogResult.Cancel
                    ''We don't want to save and we don't want to exit either
                    saveSuccessful = False
                Case DialogResult.Abort, DialogResult.Ignore, DialogResult.Retry
                    'Never happens

            End Select
        Else
            saveSuccessful = True
        End If
        Return saveSuccessful
    End Function
    <EventSubscription("Close", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnClose(ByVal sender As Object, ByVal e As TALMEBEX.Infrastructure.Interface.EventArgs(Of Boolean))
        Me.CloseMyView(e)
    End Sub

    Friend Sub BuildFilteredList()
        Dim keys As Hashtable = New Hashtable()
        keys.Add("IsMyClinic", True)
        ' Fills Data.FilteredList with the organizations whose IsMyClinic is True, as set by
        ' SetMyClinic from the login clinic.
        Me.Data.cOrganizationList.FindIntheList(keys, Me.Data.FilteredList)
    End Sub
    Friend Sub ShowActiveRecords(ByVal bindingSource As BindingSource)
        Me.BuildFilteredList()
        ' If the source is already bound to FilteredList, the rebuilt list only needs its bindings
        ' reset. Otherwise the position is moved to 0 before switching the data member.
        If bindingSource.DataMember = "FilteredList" Then
            bindingSource.ResetBindings(False)
        Else
            bindingSource.Position = 0  'Mono pushes data at the old position into the shorter list before moving it
            bindingSource.DataMember = "FilteredList"
        End If
    End Sub

    Friend Sub ShowAllRecords(ByVal bindingSource As BindingSource)
        ' Switches the binding source back to the full organization list without touching
        ' FilteredList.
        bindingSource.DataMember = "cOrganizationList"
    End Sub

    Friend Sub ShowFilteredRecords(ByVal bindingSource As BindingSource, ByVal showAll As Boolean)
        If showAll Then
            Me.ShowAllRecords(bindingSource)
        Else
            Me.ShowActiveRecords(bindingSource)
        End If
    End Sub
End Class
