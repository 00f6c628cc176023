Imports System.Web.Services.Protocols
Imports DalraBex.DataUtilities
Imports Xunit

Public Class WebServicesTests

    ' U3/U13: ServerMethods reaches the company server through its proxy at Properties.WebServiceURL;
    ' the server totals the orders named in the request.
    <Fact>
    Public Sub GetTotalCostIsComputedByTheServerFromTheRequestedOrders()
        Using server As New StubServer(
            "CREATE TABLE Tracking (ID GUID PRIMARY KEY, TotalCost NUMERIC);
             INSERT INTO Tracking VALUES ('11111111-1111-1111-1111-111111111111', 12.5), ('22222222-2222-2222-2222-222222222222', 7.25), ('33333333-3333-3333-3333-333333333333', 100);")
            Properties.WebServiceURL = server.Url

            Dim total As Decimal = ServerMethods.GetTotalCost(New Guid("11111111-1111-1111-1111-111111111111"), New Guid("22222222-2222-2222-2222-222222222222"))

            Assert.Equal(19.75D, total)
        End Using
    End Sub

    <Fact>
    Public Sub AServerFaultReachesTheCallerAsSoapException()
        Using server As New StubServer()
            Using service As New DalraBexMS.CompanyAdminService(server.Url)
                Assert.Throws(Of SoapException)(Function() service.GetDataRows("NoSuchTable", Nothing, {Guid.NewGuid()}))
            End Using
        End Using
    End Sub

End Class
