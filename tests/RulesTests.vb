Imports Xunit
Imports Microsoft.Practices.EnterpriseLibrary.Validation
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Organizations.Interface.BusinessEntities

Public Class RulesTests

    'Each broken rule as "message number:parameters"
    Private Function Broken(ByVal org As cOrganization) As String()
        ' Every result is cast to WICValidationResult, so any other result type makes Cast throw.
        ' Parameters are joined with "/", giving for example "9003:ZIP/5".
        Return Validation.Validate(org).Cast(Of WICValidationResult)().Select(Function(r) r.Message & ":" & String.Join("/", r.Parameters)).ToArray()
    End Function

    <Fact>
    Public Sub ANewOrganizationBreaksEveryRequiredField()
        ' Results arrive in rule order. Rule 9002 names two alternative fields, because either an
        ' address line or a P.O. Box is enough.
        Assert.Equal({"9001:Organization Name", "9001:Organization Type", "9001:Use By WIC", "9002:Address Line 1/P.O. Box", "9001:City", "9001:State", "9003:ZIP/5", "9001:County", "9001:Business Phone Number"},
                     Broken(New cOrganization(True, "512")))
    End Sub

    <Fact>
    Public Sub ACompleteOrganizationPassesAndZipCodesNeedTheirDigits()
        Dim org As New cOrganization(True, "512") With {.Name = "Eastside Pantry", .OrganizationTypeCd = "1", .WICUseCd = "2", .POBox = "PO Box 9",
                                                        .City = "Austin", .State = "TX", .ZipCode = "78701", .CountyNm = "Travis", .PhoneNumber = "(512) 555-0199"}
        Assert.Empty(Broken(org))
        ' A letter in the ZIP and a two-digit ZIP+4 each break rule 9003. The required digit count
        ' comes back as the parameter: 5 for ZIP, 4 for ZIP+4.
        org.ZipCode = "7870A"
        org.ZipPlus4 = "12"
        Assert.Equal({"9003:ZIP/5", "9003:ZIP+4/4"}, Broken(org))
    End Sub

End Class
