''' <summary>
''' An Zone with a Start and End time span, tagged with a route ID and a zone ID.
''' </summary>
Public Class OccupiedZone
    Inherits Zone

    Public Property Start As TimeSpan
    Public Property [End] As TimeSpan
    Public Property RouteID As Guid
    Public Property ZoneID As Guid

End Class
