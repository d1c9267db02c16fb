Imports TALMEBEX.Organizations.Interface.BusinessEntities
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects

Namespace Global.TALMEBEX.Infrastructure.Interface.Services

    ''' <summary>
    ''' Translates between the server's data set and the screen's entities. Columns and
    ''' properties share their names; isNew, isChanged and the deleted links travel as row states.
    ''' </summary>
    Public Class EntityTranslatorService
        Implements IEntityTranslatorService

        ''' <summary>
        ''' The direction follows the runtime type of source. Anything that is not the server's data
        ''' set is converted to cOrganizationDatasetEntity on the call, which throws
        ''' InvalidCastException for other types. T must match the type produced.
        ''' </summary>
        Public Function Translate(Of T)(ByVal source As Object) As T Implements IEntityTranslatorService.Translate
            If TypeOf source Is OrganizationDatasetEntity Then Return CObj(ToEntity(source))
            Return CObj(ToDataSet(source))
        End Function

        Private Function ToEntity(ByVal data As OrganizationDatasetEntity) As cOrganizationDatasetEntity
            Dim entity As New cOrganizationDatasetEntity
            ' Every link row is scanned for every organization row, so the work grows with
            ' organizations times links.
            For Each row As DataRow In data.Tables("Organization").Rows
                Dim org As cOrganization = Fill(New cOrganization(), row)
                For Each linkRow As DataRow In data.Tables("ClinicOrganization").Rows
                    ' A deleted row has only its Original version; reading Current from it would
                    ' throw.
                    Dim version As DataRowVersion = If(linkRow.RowState = DataRowState.Deleted, DataRowVersion.Original, DataRowVersion.Current)
                    ' Equals compares the boxed values, so the Org_ID column and the ID property
                    ' must hold the same type for links to be found.
                    If linkRow("Org_ID", version).Equals(org.ID) Then
                        Dim link As cClinicOrganization = Fill(New cClinicOrganization(), linkRow)
                        If linkRow.RowState = DataRowState.Deleted Then org.cClinicOrganizationDeletedList.Add(link) Else org.cClinicOrganizationList.Add(link)
                    End If
                Next
                entity.cOrganizationList.Add(org)
            Next
            Return entity
        End Function

        Private Function ToDataSet(ByVal entity As cOrganizationDatasetEntity) As OrganizationDatasetEntity
            Dim data As New OrganizationDatasetEntity
            For Each org As cOrganization In entity.cOrganizationList
                AddRow(data.Tables("Organization"), org, org.isNew, org.isChanged, False)
                For Each link As cClinicOrganization In org.cClinicOrganizationList
                    AddRow(data.Tables("ClinicOrganization"), link, link.isNew, link.isChanged, False)
                Next
                'A link that never reached the server has nothing to delete there
                For Each link As cClinicOrganization In org.cClinicOrganizationDeletedList.Where(Function(l) Not l.isNew)
                    ' Added as plain rows and then marked deleted in AddRow, so the server
                    ' receives them in the Deleted state.
                    AddRow(data.Tables("ClinicOrganization"), link, False, False, True)
                Next
            Next
            Return data
        End Function

        'Copies the row's columns into the item's properties; the row state gives isNew and isChanged
        Private Function Fill(Of TItem)(ByVal item As TItem, ByVal row As DataRow) As TItem
            Dim version As DataRowVersion = If(row.RowState = DataRowState.Deleted, DataRowVersion.Original, DataRowVersion.Current)
            For Each column As DataColumn In row.Table.Columns
                ' DBNull columns are skipped and leave the property at its default. Every column
                ' needs a public property of the same name, because GetProperty would otherwise
                ' return Nothing.
                If Not IsDBNull(row(column, version)) Then GetType(TItem).GetProperty(column.ColumnName).SetValue(item, row(column, version), Nothing)
            Next
            ' Set late-bound, so each item type needs writable isNew and isChanged members; a
            ' deleted row gives False for both.
            CObj(item).isNew = (row.RowState = DataRowState.Added)
            CObj(item).isChanged = (row.RowState = DataRowState.Modified)
            Return item
        End Function

        'Only new, changed or deleted rows travel to the server
        Private Sub AddRow(ByVal table As DataTable, ByVal item As Object, ByVal isNew As Boolean, ByVal isChanged As Boolean, ByVal isDeleted As Boolean)
            If Not (isNew OrElse isChanged OrElse isDeleted) Then Return
            Dim row As DataRow = table.NewRow()
            For Each column As DataColumn In table.Columns
                ' A Nothing property value is stored as DBNull.
                row(column) = If(item.GetType().GetProperty(column.ColumnName).GetValue(item, Nothing), DBNull.Value)
            Next
            table.Rows.Add(row)
            ' A new item's row stays in the Added state the table gave it.
            If isNew Then Return
            ' Makes the row Unchanged first. SetModified works only on an Unchanged row, and
            ' Delete on an Added row would remove it instead of marking it Deleted.
            row.AcceptChanges()
            If isChanged Then row.SetModified()
            If isDeleted Then row.Delete()
        End Sub

    End Class

End Namespace
