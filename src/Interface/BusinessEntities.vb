Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports Microsoft.Practices.EnterpriseLibrary.Validation
Imports Microsoft.Practices.EnterpriseLibrary.Validation.Validators
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace Global.TALMEBEX.Organizations.Interface.BusinessEntities

    ''' <summary>
    ''' The organizations as the screen binds them: the full list and the list filtered to the
    ''' login clinic.
    ''' </summary>
    Public Class cOrganizationDatasetEntity
        ''' <summary>
        ''' Both lists are created once and can't be replaced, so bindings keep the same list
        ''' objects while callers refill them.
        ''' </summary>
        Public ReadOnly Property cOrganizationList As New ClientList(Of cOrganization)
        Public ReadOnly Property FilteredList As New ClientList(Of cOrganization)

        Public Function CheckIfSaveNeeded() As Boolean
            ' Empty list gives False.
            Return cOrganizationList.Any(AddressOf NeedsSave)
        End Function

        'Leaves only the new, changed or link-changed organizations
        Public Sub RemoveUnchanged()
            ' ToList takes a copy before removing, since removing from the list being enumerated
            ' would throw. With A new, B untouched and C with a changed link, only B is removed.
            For Each org As cOrganization In cOrganizationList.Where(Function(o) Not NeedsSave(o)).ToList()
                cOrganizationList.Remove(org)
            Next
        End Sub

        Private Shared Function NeedsSave(ByVal org As cOrganization) As Boolean
            ' An organization needs saving if it is new or changed, has any deleted link, or has a
            ' new or changed link.
            Return org.isNew OrElse org.isChanged OrElse org.cClinicOrganizationDeletedList.Count > 0 _
                OrElse org.cClinicOrganizationList.Any(Function(link) link.isNew OrElse link.isChanged)
        End Function
    End Class

    ''' <summary>
    ''' The Enterprise Library validator calls the methods marked SelfValidation, here Validate,
    ''' when it checks an instance.
    ''' </summary>
    <HasSelfValidation()> _
    Public Class cOrganization
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Raised by SetField; the ClientList holding the organization reports it as an
        ''' ItemChanged.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region " Constructors "
        ''' <summary>
        ''' Leaves ID as Guid.Empty and isNew False. Each setter that changes a value sets
        ''' isChanged, so filling an instance from stored data leaves it marked changed.
        ''' </summary>
        Public Sub New()
        End Sub

        'A new organization gets its own ID, and its phone and fax start with the area code
        Public Sub New(ByVal isNew As Boolean, ByVal defaultAreaCode As String)
            ' Each new organization gets its own Guid.
            ID = Guid.NewGuid()
            Me.isNew = isNew
            ' Validate wants at least ten digits in the phone, so an area code such as "555" on
            ' its own (3 digits) fails. A non-empty code also sets isChanged through SetField.
            PhoneNumber = defaultAreaCode
            FaxNumber = defaultAreaCode
        End Sub
#End Region

#Region " Properties "
        ''' <summary>
        ''' Backing fields start as Nothing; the getters turn Nothing into "".
        ''' </summary>
        Private _name, _organizationTypeCd, _wicUseCd, _emailAddress, _phoneNumber, _businessPhoneExt, _faxNumber As String
        Private _attentionNm, _streetAddrLine1, _streetAddrLine2, _suite, _poBox, _city, _state As String
        Private _zipCode, _zipPlus4, _countyNm, _modifiedUserName As String
        Private _deactivate As Boolean
        Private _localModifiedDate As Date?
        ''' <summary>
        ''' Set only by SetMyClinic, not through SetField, so updating it neither marks the
        ''' organization changed nor raises PropertyChanged.
        ''' </summary>
        Private _isMyClinic As Boolean

        ''' <summary>
        ''' The auto properties ID, isNew and isChanged raise no PropertyChanged.
        ''' </summary>
        Public Property ID As Guid
        Public Property isNew As Boolean
        Public Property isChanged As Boolean
        ''' <summary>
        ''' Links to clinics; a link taken off goes into the deleted list, and any entry there makes
        ''' the organization need saving.
        ''' </summary>
        Public ReadOnly Property cClinicOrganizationList As New ClientList(Of cClinicOrganization)
        Public ReadOnly Property cClinicOrganizationDeletedList As New ClientList(Of cClinicOrganization)

        'The name the navigator lists
        Public ReadOnly Property OrgName As String
            Get
                Return Name
            End Get
        End Property

        'True when the organization is linked to the login clinic (see SetMyClinic)
        Public ReadOnly Property IsMyClinic As Boolean
            Get
                Return _isMyClinic
            End Get
        End Property

        ''' <summary>
        ''' Returns "" rather than Nothing, so binding and validation never get a null name.
        ''' </summary>
        Public Property Name As String
            Get
                Return If(_name, "")
            End Get
            Set(ByVal value As String)
                SetField(_name, value)
            End Set
        End Property

        Public Property OrganizationTypeCd As String
            Get
                Return If(_organizationTypeCd, "")
            End Get
            Set(ByVal value As String)
                SetField(_organizationTypeCd, value)
            End Set
        End Property

        Public Property WICUseCd As String
            Get
                Return If(_wicUseCd, "")
            End Get
            Set(ByVal value As String)
                SetField(_wicUseCd, value)
            End Set
        End Property

        Public Property EmailAddress As String
            Get
                Return If(_emailAddress, "")
            End Get
            Set(ByVal value As String)
                SetField(_emailAddress, value)
            End Set
        End Property

        Public Property PhoneNumber As String
            Get
                Return If(_phoneNumber, "")
            End Get
            Set(ByVal value As String)
                SetField(_phoneNumber, value)
            End Set
        End Property

        Public Property BusinessPhoneExt As String
            Get
                Return If(_businessPhoneExt, "")
            End Get
            Set(ByVal value As String)
                SetField(_businessPhoneExt, value)
            End Set
        End Property

        Public Property FaxNumber As String
            Get
                Return If(_faxNumber, "")
            End Get
            Set(ByVal value As String)
                SetField(_faxNumber, value)
            End Set
        End Property

        Public Property AttentionNm As String
            Get
                Return If(_attentionNm, "")
            End Get
            Set(ByVal value As String)
                SetField(_attentionNm, value)
            End Set
        End Property

        Public Property StreetAddrLine1 As String
            Get
                Return If(_streetAddrLine1, "")
            End Get
            Set(ByVal value As String)
                SetField(_streetAddrLine1, value)
            End Set
        End Property

        Public Property StreetAddrLine2 As String
            Get
                Return If(_streetAddrLine2, "")
            End Get
            Set(ByVal value As String)
                SetField(_streetAddrLine2, value)
            End Set
        End Property

        Public Property Suite As String
            Get
                Return If(_suite, "")
            End Get
            Set(ByVal value As String)
                SetField(_suite, value)
            End Set
        End Property

        Public Property POBox As String
            Get
                Return If(_poBox, "")
            End Get
            Set(ByVal value As String)
                SetField(_poBox, value)
            End Set
        End Property

        Public Property City As String
            Get
                Return If(_city, "")
            End Get
            Set(ByVal value As String)
                SetField(_city, value)
            End Set
        End Property

        Public Property State As String
            Get
                Return If(_state, "")
            End Get
            Set(ByVal value As String)
                SetField(_state, value)
            End Set
        End Property

        Public Property ZipCode As String
            Get
                Return If(_zipCode, "")
            End Get
            Set(ByVal value As String)
                SetField(_zipCode, value)
            End Set
        End Property

        Public Property ZipPlus4 As String
            Get
                Return If(_zipPlus4, "")
            End Get
            Set(ByVal value As String)
                SetField(_zipPlus4, value)
            End Set
        End Property

        Public Property CountyNm As String
            Get
                Return If(_countyNm, "")
            End Get
            Set(ByVal value As String)
                SetField(_countyNm, value)
            End Set
        End Property

        ''' <summary>
        ''' SetField compares "True" and "False", so setting the same value again changes nothing.
        ''' </summary>
        Public Property Deactivate As Boolean
            Get
                Return _deactivate
            End Get
            Set(ByVal value As Boolean)
                SetField(_deactivate, value)
            End Set
        End Property

        Public Property LocalModifiedDate As Date?
            Get
                Return _localModifiedDate
            End Get
            Set(ByVal value As Date?)
                SetField(_localModifiedDate, value)
            End Set
        End Property

        Public Property ModifiedUserName As String
            Get
                Return If(_modifiedUserName, "")
            End Get
            Set(ByVal value As String)
                SetField(_modifiedUserName, value)
            End Set
        End Property

        'A change marks the organization changed and tells the lists bound to it; Nothing and "" are alike
        Private Sub SetField(Of T)(ByRef field As T, ByVal value As T, <CallerMemberName()> Optional ByVal name As String = "")
            ' Compares text forms: Nothing and "" both give "", so putting "" into an unset field
            ' is not a change. Dates and Booleans compare through their string forms.
            If String.Concat(field) = String.Concat(value) Then Return
            field = value
            ' isChanged is never set back here; once True it stays True.
            isChanged = True
            ' CallerMemberName gives the calling property's name, e.g. "City" from City's setter.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
        End Sub
#End Region

#Region " Methods "
        Public Sub SetMyClinic(ByVal clinicId As Guid)
            ' Uses the links as they are now; links added later count only after it is called
            ' again. No links give False.
            _isMyClinic = cClinicOrganizationList.Any(Function(link) link.Cln_ID = clinicId)
        End Sub

        ''' <summary>
        ''' The rules follow the labels the view marks required. Each broken rule carries the
        ''' number of its error message and the words that fill it.
        ''' </summary>
        <SelfValidation()> _
        Public Sub Validate(ByVal results As ValidationResults)
            ' IsNullOrWhiteSpace also treats "   " as missing, with message 9001 and the label as
            ' its word.
            Required(results, Name, "Organization Name")
            Required(results, OrganizationTypeCd, "Organization Type")
            Required(results, WICUseCd, "Use By WIC")
            If String.IsNullOrWhiteSpace(StreetAddrLine1) AndAlso String.IsNullOrWhiteSpace(POBox) Then
                results.AddResult(New WICValidationResult(9002, "Address Line 1", "P.O. Box"))
            End If
            Required(results, City, "City")
            Required(results, State, "State")
            ' Like "#####" needs exactly five digits, so "" (ZIP is required), "1234" and
            ' "12345-6789" all fail; the 5 fills the length in message 9003.
            If Not ZipCode Like "#####" Then results.AddResult(New WICValidationResult(9003, "ZIP", 5))
            ' ZIP+4 may be empty, but when given it has to be exactly four digits.
            If ZipPlus4 <> "" AndAlso Not ZipPlus4 Like "####" Then results.AddResult(New WICValidationResult(9003, "ZIP+4", 4))
            Required(results, CountyNm, "County")
            'A phone holding only the area code is not given yet
            If PhoneNumber.Count(AddressOf Char.IsDigit) < 10 Then results.AddResult(New WICValidationResult(9001, "Business Phone Number"))
        End Sub

        ''' <summary>
        ''' Adds error 9001 with the label when the value is empty or blank.
        ''' </summary>
        Private Sub Required(ByVal results As ValidationResults, ByVal value As String, ByVal label As String)
            If String.IsNullOrWhiteSpace(value) Then results.AddResult(New WICValidationResult(9001, label))
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' A link between a clinic (Cln_ID) and an organization (Org_ID); its plain properties raise no
    ''' change notices, so isNew and isChanged are set by the code using it.
    ''' </summary>
    Public Class cClinicOrganization
        Public Sub New()
        End Sub

        Public Sub New(ByVal isNew As Boolean)
            ' Unlike cOrganization's constructor, no ID is made here; it stays Guid.Empty until
            ' set.
            Me.isNew = isNew
        End Sub

        Public Property ID As Guid
        Public Property Cln_ID As Guid
        Public Property Org_ID As Guid
        Public Property isNew As Boolean
        Public Property isChanged As Boolean
    End Class

End Namespace
