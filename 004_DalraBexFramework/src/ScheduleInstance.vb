''' <summary>Instances are actual occurences of a schedule item, with all of its logic applied. They are stored in a separate table and allow editing of a particular occurence of a repeating schedule (or as part of an exception list for a schedule). </summary>
<Serializable()>
Public Class ScheduleInstance

#Region "  Private Members  "

  Private _ID As Guid
  Private _ScheduleID As Guid
  Private _InstanceType As ScheduleItemType
  ''' <summary>
  ''' The Use flags start False, so a new instance falls back to its original times until an
  ''' override is switched on.
  ''' </summary>
  Private _UsePickupTime As Boolean
  ''' <summary>
  ''' Unset override times hold Date.MinValue, and they are ignored while the matching Use flag is
  ''' False.
  ''' </summary>
  Private _PickupTime As Date
  Private _UseDueByTime As Boolean
  Private _DueByTime As Date
  Private _OriginalPickupTime As Date
  Private _OriginalDueByTime As Date
  Private _InstanceDate As Date
  ''' <summary>
  ''' Because the class is marked Serializable, any object stored in Tag must itself be
  ''' serializable, or serializing the instance throws.
  ''' </summary>
  Private _Tag As Object

#End Region

  ''' <summary>The ID of this schedule instance. You can safely set the ID when creating an instance.</summary>
  Public Property ID As Guid
    Get
      Return _ID
    End Get
    Set(value As Guid)
      _ID = value
    End Set
  End Property

  ''' <summary>The ID of the schedule item that generated this instance. Do not change this ID.</summary>
  Public Property ScheduleID As Guid
    Get
      Return _ScheduleID
    End Get
    Set(value As Guid)
      ' The setter accepts any value, so keeping the link to the generating schedule item is
      ' left to callers.
      _ScheduleID = value
    End Set
  End Property

  ''' <summary> The type of the instance. Always matches the type of the parent schedule entry.</summary>
  Public Property InstanceType As ScheduleItemType
    Get
      Return _InstanceType
    End Get
    Set(value As ScheduleItemType)
      _InstanceType = value
    End Set
  End Property

  ''' <summary>The date of this instance.</summary>
  Public Property InstanceDate As Date
    Get
      Return _InstanceDate
    End Get
    Set(value As Date)
      _InstanceDate = value
    End Set
  End Property

  ''' <summary>The original pickup time at which the matching ScheduleItem was calculated to occur.</summary>
  Public Property OriginalPickupTime As Date
    Get
      Return _OriginalPickupTime
    End Get
    Set(value As Date)
      _OriginalPickupTime = value
    End Set
  End Property

  ''' <summary>The original due by time at which the matching ScheduleItem was calculated to occur.</summary>
  Public Property OriginalDueByTime As Date
    Get
      Return _OriginalDueByTime
    End Get
    Set(value As Date)
      _OriginalDueByTime = value
    End Set
  End Property

  ''' <summary>If True, the PickupTime provided by this ScheduleItem should be used. Otherwise, the original pickup time should be used.</summary>
  Public Property UsePickupTime As Boolean
    Get
      Return _UsePickupTime
    End Get
    Set(value As Boolean)
      _UsePickupTime = value
    End Set
  End Property

  ''' <summary>The instance-specific pickup time. This value is only used if UsePickupTime is True</summary>
  Public Property PickupTime As Date
    Get
      Return _PickupTime
    End Get
    Set(value As Date)
      ' Setting this does not set UsePickupTime. Example: original 9:00 and PickupTime 10:30
      ' give 10:30 only once UsePickupTime is True, otherwise 9:00.
      _PickupTime = value
    End Set
  End Property

  ''' <summary>If True, the DueByTime provided by this ScheduleItem should be used. Otherwise, the original Due By time should be used.</summary>
  Public Property UseDueByTime As Boolean
    Get
      Return _UseDueByTime
    End Get
    Set(value As Boolean)
      _UseDueByTime = value
    End Set
  End Property

  ''' <summary>The instance-specific DueBy time. This value is only used if UseDueByTime is True</summary>
  Public Property DueByTime As Date
    Get
      Return _DueByTime
    End Get
    Set(value As Date)
      ' As with PickupTime, this takes effect only when UseDueByTime is also set.
      _DueByTime = value
    End Set
  End Property

  ''' <summary>You can assign a Tag property to this structure. It can be any value you wish.</summary>
  Public Property Tag() As Object
    Get
      Return _Tag
    End Get
    Set(ByVal value As Object)
      _Tag = value
    End Set
  End Property

End Class
