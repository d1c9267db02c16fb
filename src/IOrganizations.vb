' Declares members for binding an organization by id, setting focus, toggling read-only state,
' supplying zip code lookup data, exposing the bound organization and preparing to close.
Imports TALMEBEX.Infrastructure.Layout.Page
Imports TALMEBEX.ZipCodeLookUpController.Interface.BusinessEntities
Imports TALMEBEX.Organizations.Interface.BusinessEntities

Public Interface IOrganizations
    ''' <summary>
    ''' The entity argument defaults to Nothing, so callers may bind with only the id.
    ''' </summary>
    Sub BindData(ByVal newid As Guid, Optional ByVal _entity As cOrganizationDatasetEntity = Nothing)
    Sub SetFocus()
    Sub MakeReadOnly(ByVal value As Boolean)
    Sub SetDataSource(ByVal cZipCodeLookup As cZipCodeLookUp)
    ReadOnly Property CurrentBoundItem() As cOrganization
    Sub PrepareToClose()
End Interface
