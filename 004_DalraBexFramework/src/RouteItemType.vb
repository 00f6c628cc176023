Public Enum RouteItemType
    ''' <summary>
    ''' No member is 0, so an unset field matches neither type.
    ''' </summary>
    RouteStop = 1
    OccupiedZone = 2 '2 stops that can not be used by any other route stop
End Enum
