Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.SystemAdminCSProxyService
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects

' The services the Organizations screen calls. Each reads its part of the program's data file
' (AppData.xml), handed in by the start as its root element.

#Region " Local Agencies and Clinics "
Namespace Global.TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities
    ''' <summary>
    ''' One local agency as Load builds it. The display name joins FFID and Name, so FFID "0101" and
    ''' Name "North" give "0101 - North". The clinic list is created with the object and filled by
    ''' Load; it stays empty when clinics are not requested.
    ''' </summary>
    Public Class cLocalAgency
        Public Property ID As Guid
        Public Property LocalAgency_FFID_Name As String
        Public ReadOnly Property cClinicListList As New ClientList(Of cClinicList)
    End Class

    Public Class cClinicList
        Public Property ID As Guid
        Public Property ClinicFFID_ClinicName As String
    End Class
End Namespace

Namespace Global.TALMEBEX.LAClinicCountiesController.Interface.Services
    ''' <summary>
    ''' The two GetLocalAgencies overloads differ by the leading id: without it every agency is read
    ''' and clinics are always included; with it only the agency whose parsed ID equals id is read.
    ''' </summary>
    Public Interface ILocalAgencyService
        Function GetLocalAgencies(ByVal includeInactive As Boolean, ByVal includeInactiveClinics As Boolean) As ClientList(Of BusinessEntities.cLocalAgency)
        Function GetMyLocalAgencies(ByVal includeInactive As Boolean, ByVal includeInactiveClinics As Boolean, ByVal includeClinics As Boolean) As ClientList(Of BusinessEntities.cLocalAgency)
        Function GetLocalAgency(ByVal id As Guid) As BusinessEntities.cLocalAgency
        Function GetLocalAgencies(ByVal id As Guid, ByVal includeInactive As Boolean, ByVal includeInactiveClinics As Boolean, ByVal includeClinics As Boolean) As ClientList(Of BusinessEntities.cLocalAgency)
    End Interface

    Public Class LocalAgencyService
        Implements ILocalAgencyService
        ''' <summary>
        ''' Root element of the data file; each method reads its child elements by name on every
        ''' call, so nothing is cached here.
        ''' </summary>
        Private _data As XElement

        Public Sub New(ByVal data As XElement)
            _data = data
        End Sub

        'Every local agency
        Public Function GetLocalAgencies(ByVal includeInactive As Boolean, ByVal includeInactiveClinics As Boolean) As ClientList(Of BusinessEntities.cLocalAgency) Implements ILocalAgencyService.GetLocalAgencies
            ' Passes True for includeClinics, so this overload always fills each agency's clinic
            ' list.
            Return Load(_data.<LocalAgency>, includeInactive, includeInactiveClinics, True)
        End Function

        'The signed-in user's own local agencies
        Public Function GetMyLocalAgencies(ByVal includeInactive As Boolean, ByVal includeInactiveClinics As Boolean, ByVal includeClinics As Boolean) As ClientList(Of BusinessEntities.cLocalAgency) Implements ILocalAgencyService.GetMyLocalAgencies
            ' Splits the attribute on single spaces and matches the raw ID text, so an agency is
            ' found only when its ID attribute reads exactly as written in the user's list. This
            ' differs from the Guid comparison in the id overload. If there are several User
            ' elements, the attribute is read from the first.
            Dim mine() As String = _data.<User>.@LocalAgencies.Split(" "c)
            Return Load(_data.<LocalAgency>.Where(Function(la) mine.Contains(la.@ID)), includeInactive, includeInactiveClinics, includeClinics)
        End Function

        ''' <summary>
        ''' Asks for inactive agencies and clinics too, so an inactive agency is still found by its
        ''' ID; Nothing comes back when no agency matches.
        ''' </summary>
        Public Function GetLocalAgency(ByVal id As Guid) As BusinessEntities.cLocalAgency Implements ILocalAgencyService.GetLocalAgency
            Return GetLocalAgencies(id, True, True, True).FirstOrDefault()
        End Function

        Public Function GetLocalAgencies(ByVal id As Guid, ByVal includeInactive As Boolean, ByVal includeInactiveClinics As Boolean, ByVal includeClinics As Boolean) As ClientList(Of BusinessEntities.cLocalAgency) Implements ILocalAgencyService.GetLocalAgencies
            ' Each agency's ID is parsed to a Guid before comparing, so case or brace differences
            ' in the file still match, but an ID that is not a valid Guid throws FormatException
            ' while the list is scanned.
            Return Load(_data.<LocalAgency>.Where(Function(la) New Guid(la.@ID) = id), includeInactive, includeInactiveClinics, includeClinics)
        End Function

        ''' <summary>
        ''' Shared by every read: filters agencies by Active, builds one cLocalAgency each in
        ''' document order, and optionally adds its clinics with their own Active filter.
        ''' </summary>
        Private Function Load(ByVal agencies As IEnumerable(Of XElement), ByVal includeInactive As Boolean, ByVal includeInactiveClinics As Boolean, ByVal includeClinics As Boolean) As ClientList(Of BusinessEntities.cLocalAgency)
            Dim list As New ClientList(Of BusinessEntities.cLocalAgency)
            ' When includeInactive is True, the OrElse skips the Active attribute entirely.
            ' Otherwise CBool converts its text, so "True" or "1" keeps the agency and "False" or
            ' "0" drops it.
            For Each la As XElement In agencies.Where(Function(a) includeInactive OrElse CBool(a.@Active))
                Dim agency As New BusinessEntities.cLocalAgency With {.ID = New Guid(la.@ID), .LocalAgency_FFID_Name = la.@FFID & " - " & la.@Name}
                If includeClinics Then
                    ' The clinic filter is independent of the agency filter: an inactive agency
                    ' kept by includeInactive still loses its inactive clinics unless
                    ' includeInactiveClinics is True.
                    For Each c As XElement In la.<Clinic>.Where(Function(x) includeInactiveClinics OrElse CBool(x.@Active))
                        agency.cClinicListList.Add(New BusinessEntities.cClinicList With {.ID = New Guid(c.@ID), .ClinicFFID_ClinicName = c.@FFID & " - " & c.@Name})
                    Next
                End If
                list.Add(agency)
            Next
            Return list
        End Function
    End Class
End Namespace
#End Region

#Region " Security "
Namespace Global.TALMEBEX.SecurityController.Interface.BusinessEntities
    ''' <summary>
    ''' Carries a single yes or no answer from GetUnitPermission; CanEdit is fixed by the
    ''' constructor and cannot change afterwards.
    ''' </summary>
    Public Class cUnitAccess
        Implements IUnitAccess

        Public Sub New(ByVal canEdit As Boolean)
            Me.CanEdit = canEdit
        End Sub

        Public ReadOnly Property CanEdit As Boolean Implements IUnitAccess.CanEdit
    End Class
End Namespace

Namespace Global.TALMEBEX.SecurityController.Interface.Services
    Public Interface ISecurityService
        Function GetViewPermissionLevel(ByVal view As String) As Level
        Function GetUpdatePermissionLevel(ByVal view As String) As Level
        ''' <summary>
        ''' Combines the view's update level with the user's agency or clinic to decide whether
        ''' every listed clinic may be edited.
        ''' </summary>
        Function GetUnitPermission(ByVal view As String, ByVal unit As Object, ByVal clinicIds As List(Of Guid)) As IUnitAccess
    End Interface

    'The signed-in user's levels for each view
    Public Class SecurityService
        Implements ISecurityService
        Private _data As XElement

        Public Sub New(ByVal data As XElement)
            _data = data
        End Sub

        Public Function GetViewPermissionLevel(ByVal view As String) As Level Implements ISecurityService.GetViewPermissionLevel
            ' Enum.Parse matches the ViewLevel text to a Level member name, case-sensitively;
            ' Permission throws InvalidOperationException when no Permission element names the
            ' view.
            Return [Enum].Parse(GetType(Level), Permission(view).@ViewLevel)
        End Function

        Public Function GetUpdatePermissionLevel(ByVal view As String) As Level Implements ISecurityService.GetUpdatePermissionLevel
            Return [Enum].Parse(GetType(Level), Permission(view).@UpdateLevel)
        End Function

        ''' <summary>
        ''' The user may edit when every clinic is in reach of the update level: Global any,
        ''' Local those of the user's agency, Clinic the user's clinic.
        ''' </summary>
        Public Function GetUnitPermission(ByVal view As String, ByVal unit As Object, ByVal clinicIds As List(Of Guid)) As IUnitAccess Implements ISecurityService.GetUnitPermission
            ' The update level, not the view level, decides the reach checked below.
            Dim updateLevel As Level = GetUpdatePermissionLevel(view)
            ' First throws when the data has no User element.
            Dim user As XElement = _data.<User>.First()
            ' Global accepts any clinic. Local accepts a clinic listed under the agency whose ID
            ' text equals the user's LAID. Clinic accepts only the user's own clinic. Any other
            ' Level value gives False for every clinic.
            Dim mine As Func(Of Guid, Boolean) = Function(id) _
                updateLevel = Level.Global _
                OrElse (updateLevel = Level.Local AndAlso _data.<LocalAgency>.Any(Function(la) la.@ID = user.@LAID AndAlso la.<Clinic>.Any(Function(c) New Guid(c.@ID) = id))) _
                OrElse (updateLevel = Level.Clinic AndAlso New Guid(user.@ClinicID) = id)
            ' All returns True for an empty list, so no clinics means CanEdit is True at any
            ' level. With level Clinic, user clinic A and clinicIds {A, B}, the check fails on B
            ' and CanEdit is False.
            Return New BusinessEntities.cUnitAccess(clinicIds.All(mine))
        End Function

        Private Function Permission(ByVal view As String) As XElement
            ' Exact, case-sensitive match on the View attribute; the first matching element wins.
            Return _data.<Permission>.First(Function(p) p.@View = view)
        End Function
    End Class
End Namespace
#End Region

#Region " Login "
Namespace Global.TALMEBEX.LoginController.Interface
    Public Class cUserApplicationSettings
        Public Property LAID As Guid
        Public Property ClinicID As Guid
    End Class
End Namespace

Namespace Global.TALMEBEX.LoginController.Interface.Services
    Public Interface ILoginService
        Function GetUserApplicationSetting() As cUserApplicationSettings
    End Interface

    'The signed-in user's agency and clinic
    Public Class LoginService
        Implements ILoginService
        Private _data As XElement

        Public Sub New(ByVal data As XElement)
            _data = data
        End Sub

        Public Function GetUserApplicationSetting() As cUserApplicationSettings Implements ILoginService.GetUserApplicationSetting
            ' Reads both attributes from the first User element; a missing or malformed value
            ' makes the Guid constructor throw, so no partial settings are returned.
            Return New cUserApplicationSettings With {.LAID = New Guid(_data.<User>.@LAID), .ClinicID = New Guid(_data.<User>.@ClinicID)}
        End Function
    End Class
End Namespace
#End Region

#Region " Error Messages "
Namespace Global.TALMEBEX.ErrorMessageController.Interface.BusinessEntities
    Public Class cErrorMessage
        Public Property PublicErrorDc As String
        Public Property MessageboxIcon As MessageBoxIcon
    End Class
End Namespace

Namespace Global.TALMEBEX.ErrorMessageController.Interface.Services
    Public Interface IErrorMessageService
        Function GetErrorMessage(ByVal number As Integer) As BusinessEntities.cErrorMessage
    End Interface

    'Each call returns a new copy, as callers fill in its text
    Public Class ErrorMessageService
        Implements IErrorMessageService
        Private _data As XElement

        Public Sub New(ByVal data As XElement)
            _data = data
        End Sub

        Public Function GetErrorMessage(ByVal number As Integer) As BusinessEntities.cErrorMessage Implements IErrorMessageService.GetErrorMessage
            ' The Number attribute is converted with CInt before comparing; First throws when no
            ' message has that number.
            Dim message As XElement = _data.<ErrorMessage>.First(Function(m) CInt(m.@Number) = number)
            ' Value is the element's whole text content. Icon must name a MessageBoxIcon member,
            ' for example "Warning".
            Return New BusinessEntities.cErrorMessage With {.PublicErrorDc = message.Value, .MessageboxIcon = [Enum].Parse(GetType(MessageBoxIcon), message.@Icon)}
        End Function
    End Class
End Namespace
#End Region

#Region " Codes "
Namespace Global.TALMEBEX.CodeController.Interface.BusinessEntities
    Public Class cCodeType
        ''' <summary>
        ''' The code list is created with the object; GetCodeList only adds to it.
        ''' </summary>
        Public ReadOnly Property cCodeList As New ClientList(Of cCode)
    End Class

    Public Class cCode
        Public Property AssignedCd As String
        Public Property LongDc As String
    End Class
End Namespace

Namespace Global.TALMEBEX.CodeController.Interface.Services
    Public Interface ICodeService
        Function GetCodeList(ByVal codeType As Integer, ByVal sortByDescription As Boolean, Optional ByVal activeOnly As Boolean = False) As BusinessEntities.cCodeType
    End Interface

    Public Class CodeService
        Implements ICodeService
        Private _data As XElement

        Public Sub New(ByVal data As XElement)
            _data = data
        End Sub

        Public Function GetCodeList(ByVal codeType As Integer, ByVal sortByDescription As Boolean, Optional ByVal activeOnly As Boolean = False) As BusinessEntities.cCodeType Implements ICodeService.GetCodeList
            ' Takes the Code children of every CodeType with a matching Type, so two CodeType
            ' elements sharing a number contribute their codes together. An unknown type yields an
            ' empty list.
            Dim codes As IEnumerable(Of XElement) = _data.<CodeType>.Where(Function(t) CInt(t.@Type) = codeType).<Code>.Where(Function(c) Not activeOnly OrElse CBool(c.@Active))
            ' OrderBy is stable, so codes with equal descriptions keep document order; a code with
            ' no LongDc sorts first. Without sorting, document order is kept.
            If sortByDescription Then codes = codes.OrderBy(Function(c) c.@LongDc)
            Dim result As New BusinessEntities.cCodeType
            For Each code As XElement In codes
                result.cCodeList.Add(New BusinessEntities.cCode With {.AssignedCd = code.@AssignedCd, .LongDc = code.@LongDc})
            Next
            Return result
        End Function
    End Class
End Namespace
#End Region

#Region " System Parameters "
Namespace Global.TALMEBEX.SystemParameterController.Interface.BusinessEntities
    Public Class cSystemParameter
        Public Property CharacterValue As String
    End Class
End Namespace

Namespace Global.TALMEBEX.SystemParameterController.Interface.Services
    Public Interface ISystemParameterService
        Function GetSystemParameter(ByVal name As String) As BusinessEntities.cSystemParameter
    End Interface

    Public Class SystemParameterService
        Implements ISystemParameterService
        Private _data As XElement

        Public Sub New(ByVal data As XElement)
            _data = data
        End Sub

        Public Function GetSystemParameter(ByVal name As String) As BusinessEntities.cSystemParameter Implements ISystemParameterService.GetSystemParameter
            ' First throws when no parameter has that name; a parameter without a CharacterValue
            ' attribute gives Nothing.
            Return New BusinessEntities.cSystemParameter With {.CharacterValue = _data.<SystemParameter>.First(Function(p) p.@Name = name).@CharacterValue}
        End Function
    End Class
End Namespace
#End Region

#Region " ZIP Codes "
Namespace Global.TALMEBEX.ZipCodeLookUpController.Interface.BusinessEntities
    'What one ZIP code covers; empty when new
    Public Class cZipCodeLookUp
        ''' <summary>
        ''' Each list gathers its entries from every Zip element that matches, in document order;
        ''' all three stay empty when none matches.
        ''' </summary>
        Public ReadOnly Property cCityList As New ClientList(Of cCity)
        Public ReadOnly Property cCountyList As New ClientList(Of cCounty)
        Public ReadOnly Property cStateList As New ClientList(Of cState)
    End Class

    Public Class cCity
        Public Property CityName As String
    End Class

    Public Class cCounty
        Public Property CountyName As String
    End Class

    Public Class cState
        Public Property StateAbbreviation As String
        Public Property StateName As String
    End Class
End Namespace

Namespace Global.TALMEBEX.ZipCodeLookUpController.Interface.Services
    Public Interface IZipCodeService
        Function GetZipCodeLookUp(ByVal zipCode As Integer) As BusinessEntities.cZipCodeLookUp
    End Interface

    Public Class ZipCodeService
        Implements IZipCodeService
        Private _data As XElement

        Public Sub New(ByVal data As XElement)
            _data = data
        End Sub

        Public Function GetZipCodeLookUp(ByVal zipCode As Integer) As BusinessEntities.cZipCodeLookUp Implements IZipCodeService.GetZipCodeLookUp
            Dim result As New BusinessEntities.cZipCodeLookUp
            ' The Code text is converted with CInt, so "02134" in the file matches a zipCode of
            ' 2134.
            For Each zip As XElement In _data.<Zip>.Where(Function(z) CInt(z.@Code) = zipCode)
                ' A city's name is the element's text, while a state comes from its attributes
                ' below.
                For Each city As XElement In zip.<City>
                    result.cCityList.Add(New BusinessEntities.cCity With {.CityName = city.Value})
                Next
                For Each county As XElement In zip.<County>
                    result.cCountyList.Add(New BusinessEntities.cCounty With {.CountyName = county.Value})
                Next
                For Each state As XElement In zip.<State>
                    result.cStateList.Add(New BusinessEntities.cState With {.StateAbbreviation = state.@Abbreviation, .StateName = state.@Name})
                Next
            Next
            Return result
        End Function
    End Class
End Namespace
#End Region

#Region " Cache "
Namespace Global.TALMEBEX.CacheConfigController.Interface.Services
    Public Interface ICacheConfigService
        Sub UpdateOrganization()
    End Interface

    'Keeps the program's copy of the organizations
    Public Class CacheConfigService
        Implements ICacheConfigService
        ''' <summary>
        ''' Source of the organization data set; UpdateOrganization calls it each time it runs.
        ''' </summary>
        Private _server As ISystemAdminClinicService

        Public Sub New(ByVal server As ISystemAdminClinicService)
            _server = server
            ' Loads at once, so the server must answer while the service is being built, and any
            ' exception from GetOrganization leaves the constructor.
            UpdateOrganization()
        End Sub

        ''' <summary>
        ''' Set only through its backing field in UpdateOrganization, so callers see the latest
        ''' load.
        ''' </summary>
        Public ReadOnly Property Organizations As OrganizationDatasetEntity

        'Reloads the cached organizations from the server
        Public Sub UpdateOrganization() Implements ICacheConfigService.UpdateOrganization
            ' Replaces the reference, so anyone still holding the previous data set keeps the old
            ' copy.
            _Organizations = _server.GetOrganization()
        End Sub
    End Class
End Namespace
#End Region
