''' <summary>
''' A named route with its RouteItem stops, assigned driver, color, type and occupied zones. The
''' constructor gives Items an empty list, OccupiedZones starts empty from its initializer, and
''' Created is read-only and left at its default value.
''' </summary>
Public Class Route

    Public Enum RouteTypes
        [Static] = 0
        Dynamic = 1 '(stops can change based on price)
    End Enum

    Public Property ID As Guid
    Public Property Items As List(Of RouteItem)
    Public Property Name As String
    Public Property AssignedDriver As User
    Public ReadOnly Property Created As Date
    Public Property ColorCoding As Drawing.Color
    Public Property Archived As Boolean
    Public Property Type As RouteTypes
    Public Property OccupiedZones As New List(Of OccupiedZone)
    Public Property Active As Boolean
    Public Property LastModified As Date
    Public Property LastModifiedBy As Guid
    Public Property SyncVersion As Long

    Public Sub New()
        Items = New List(Of RouteItem)
    End Sub

End Class
