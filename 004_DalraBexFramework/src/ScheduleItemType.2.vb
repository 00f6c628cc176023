''' <summary>
''' Marks a schedule item as normal, deleted or modified, valued 0 to 2.
''' </summary>
Public Enum ScheduleItemType
    Normal
    Deleted
    Modified
End Enum
