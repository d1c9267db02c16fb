' Stand-in for the remote SystemAdministration server: organization data set and an
' in-process clinic service backed by an XML file.
Imports System.Data
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects

Namespace TALMEBEX.Services.SystemAdministration.BusinessObjects

#Region " OrganizationDatasetEntity "
    ' Organizations and their clinic links.
    Public Class OrganizationDatasetEntity
        Inherits DataSet

        Public Sub New()
            MyBase.New("OrganizationDatasetEntity")
            Dim org = AddTable("Organization", "Name OrganizationTypeCd WICUseCd EmailAddress PhoneNumber BusinessPhoneExt FaxNumber AttentionNm StreetAddrLine1 StreetAddrLine2 Suite POBox City State ZipCode ZipPlus4 CountyNm")
            org.Columns.Add("Deactivate", GetType(Boolean)).DefaultValue = False
            org.Columns.Add("LocalModifiedDate", GetType(DateTime))
            org.Columns.Add("ModifiedUserName", GetType(String)).DefaultValue = ""
            Dim link = AddTable("ClinicOrganization", "")
            link.Columns.Add("Cln_ID", GetType(Guid))
            link.Columns.Add("Org_ID", GetType(Guid))
        End Sub

        ' Table with a Guid ID key plus string columns defaulting to "".
        Private Function AddTable(name As String, stringColumns As String) As DataTable
            Dim table = Tables.Add(name)
            table.PrimaryKey = {table.Columns.Add("ID", GetType(Guid))}
            For Each col In stringColumns.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                table.Columns.Add(col, GetType(String)).DefaultValue = ""
            Next
            Return table
        End Function
    End Class
#End Region

End Namespace

Namespace TALMEBEX.SystemAdminCSProxyService

#Region " Service "
    Public Interface ISystemAdminClinicService
        Function GetOrganization() As OrganizationDatasetEntity
        Function SaveOrganization(data As OrganizationDatasetEntity) As OrganizationDatasetEntity
    End Interface

    ' Keeps the organizations in memory, loaded once from the data file.
    Public Class SystemAdminClinicService
        Implements ISystemAdminClinicService
        Private ReadOnly _store As New OrganizationDatasetEntity

        Public Sub New(dataFile As String)
            _store.ReadXml(dataFile, XmlReadMode.IgnoreSchema)
            _store.AcceptChanges()
        End Sub

        ' A fresh copy; all rows Unchanged.
        Public Function GetOrganization() As OrganizationDatasetEntity Implements ISystemAdminClinicService.GetOrganization
            Dim copy As New OrganizationDatasetEntity
            copy.Merge(_store)
            Return copy
        End Function

        ' Merges new, changed and deleted rows, stamps saved organizations, returns the whole set.
        Public Function SaveOrganization(data As OrganizationDatasetEntity) As OrganizationDatasetEntity Implements ISystemAdminClinicService.SaveOrganization
            Dim saved = data.Tables("Organization").Select("", "", DataViewRowState.Added Or DataViewRowState.ModifiedCurrent).Select(Function(r) r("ID")).ToList()
            _store.Merge(data)
            For Each id In saved
                Dim row = _store.Tables("Organization").Rows.Find(id)
                row("LocalModifiedDate") = Now
                row("ModifiedUserName") = Environment.UserName
            Next
            _store.AcceptChanges()
            Return GetOrganization()
        End Function
    End Class
#End Region

End Namespace
