''' <summary>
''' Represents a type of schedule
''' </summary>
Public Enum ScheduleItemType
    ''' <summary>
    ''' Normal is 0, so an unset value reads as Normal.
    ''' </summary>
    Normal = 0
    Deleted = 1
    Modified = 2
End Enum
