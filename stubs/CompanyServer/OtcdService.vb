' Stands in for the OTCD web service "Service" (SOAP 1.1, namespace
' http://dratelor.com/dalrabex/webservices/): GeocodeAddress, answered from the store's Gazetteer
' table (Address, Region, Latitude, Longitude) as seeded.
Imports System.Xml.Serialization

Namespace CompanyServer

    <XmlType([Namespace]:=OtcdService.Ns)>
    Public Class LatLong
        Public Property Latitude As Double
        Public Property Longitude As Double
    End Class

    <XmlType([Namespace]:=OtcdService.Ns)>
    Public Class Location
        Public Property DataSourceName As String
        Public Property LatLong As LatLong
    End Class

    <XmlType([Namespace]:=OtcdService.Ns)>
    Public Class FindResult
        Public Property BestViewableLocation As Location
        Public Property FoundLocation As Location
        Public Property Score As Double
    End Class

    <XmlType([Namespace]:=OtcdService.Ns)>
    Public Class FindResults
        Public Property NumberFound As Integer
        Public Property Results As FindResult()
    End Class

    Public Class OtcdService
        Inherits SoapService

        Public Const Ns As String = "http://dratelor.com/dalrabex/webservices/"

        Public Overrides ReadOnly Property [Namespace] As String
            Get
                Return Ns
            End Get
        End Property

        Public Overrides Sub CreateTables()
            Execute("CREATE TABLE IF NOT EXISTS Gazetteer (Address TEXT, Region TEXT, Latitude REAL, Longitude REAL)")
        End Sub

        ''' <summary>
        ''' The gazetteer entries whose address equals the one asked for, ignoring case and runs of
        ''' spaces, in the region asked for or in none.
        ''' </summary>
        Public Function GeocodeAddress(accountID As Guid, address As String, region As String) As FindResults
            Dim wanted As String = String.Join(" ", If(address, String.Empty).Split({" "c}, StringSplitOptions.RemoveEmptyEntries))
            Dim found As FindResult() = Table("Gazetteer", "SELECT Latitude, Longitude FROM Gazetteer WHERE Address = @p0 COLLATE NOCASE AND (IFNULL(Region, '') = '' OR Region = @p1 COLLATE NOCASE)", wanted, region).Rows.Cast(Of DataRow)().Select(
                Function(row) New FindResult With {.Score = 1, .FoundLocation = New Location With {.DataSourceName = "Gazetteer", .LatLong = New LatLong With {.Latitude = row("Latitude"), .Longitude = row("Longitude")}}}).ToArray()
            Return New FindResults With {.NumberFound = found.Length, .Results = found}
        End Function

    End Class

End Namespace
