''' <summary>
''' Two item kinds with explicit values 1 and 2, so the default 0 matches neither.
''' </summary>
Public Enum RouteItemType As Integer
    RouteStop = 1
    OccupiedZone = 2
End Enum
