Imports DalraBex.DataUtilities
Imports Xunit

Public Class WebServicesTests

    ' A client built without an address reaches the company server that the library's setting names.
    <Fact>
    Public Sub ClientReachesTheServerThatTheSettingNames()
        Using server As New StubServer(
            "CREATE TABLE Tracking (ID GUID PRIMARY KEY, TotalCost NUMERIC);
             INSERT INTO Tracking VALUES ('11111111-1111-1111-1111-111111111111', 12.5);")
            server.Serve("DalraBex_DataUtilities_DalraBexMS_CompanyAdminService", "DalraBexMS/CompanyAdminService.asmx")

            Using service As New DalraBexMS.CompanyAdminService()
                Assert.Equal(12.5D, service.GetTotalCost({New Guid("11111111-1111-1111-1111-111111111111")}))
            End Using
        End Using
    End Sub

End Class
