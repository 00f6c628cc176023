' Models a route, a named list of route items with an assigned driver, a display color, a static
' or dynamic type, active and archived flags and sync metadata. Alongside it is OccupiedZone, a
' Zone extended with a start and end time of day and the ID of a route. Route's constructor
' creates empty Items and OccupiedZones lists, so both can be used until a caller replaces them.
' System.Drawing supplies the Color used for ColorCoding.
Imports System.Drawing
Imports System.Environment

''' <summary>
''' Inherits every Zone member, including Zone's own ID, while also carrying a separate ZoneID and
''' RouteID; nothing here keeps ID and ZoneID in step.
''' </summary>
Public Class OccupiedZone
    Inherits Zone

    Public Property Start() As TimeSpan
        Get
            Return _Start
        End Get
        Set(ByVal value As TimeSpan)
            _Start = value
        End Set
    End Property
    Private _Start As TimeSpan

    ''' <summary>
    ''' Brackets are required because End is a Visual Basic keyword; after a dot, callers can still
    ''' write obj.End.
    ''' </summary>
    Public Property [End]() As TimeSpan
        Get
            Return _End
        End Get
        Set(ByVal value As TimeSpan)
            _End = value
        End Set
    End Property
    Private _End As TimeSpan

    Public Property RouteID() As Guid
        Get
            Return _RouteID
        End Get
        Set(ByVal value As Guid)
            _RouteID = value
        End Set
    End Property
    Private _RouteID As Guid


    Public Property ZoneID() As Guid
        Get
            Return _ZoneID
        End Get
        Set(ByVal value As Guid)
            _ZoneID = value
        End Set
    End Property
    Private _ZoneID As Guid

End Class

Public Class Route
    Public Enum RouteTypes
       ''' <summary>
       ''' Brackets let the keyword Static serve as a member name.
       ''' </summary>
       [Static] = 0
       Dynamic = 1
   End Enum

   Public Sub New()
       _OccupiedZones = New List(Of OccupiedZone)
       _Items = New List(Of RouteItem)
   End Sub

   Public Property ID() As Guid
       Get
           Return _ID
       End Get
       Set(ByVal value As Guid)
           _ID = value
       End Set
   End Property
   Private _ID As Guid


   Public Property Items() As List(Of RouteItem)
       Get
           Return _Items
       End Get
       Set(ByVal value As List(Of RouteItem))
           _Items = value
       End Set
   End Property
   Private _Items As List(Of RouteItem)

   Public Property Name() As String
       Get
           Return _Name
       End Get
       Set(ByVal value As String)
           _Name = value
       End Set
   End Property
   Private _Name As String

   Public Property AssignedDriver() As User
       Get
           Return _AssignedDriver
       End Get
       Set(ByVal value As User)
           _AssignedDriver = value
       End Set
   End Property
   Private _AssignedDriver As User

   Public ReadOnly Property Created() As DateTime
       Get
           Return _Created
       End Get
   End Property
   Private _Created As DateTime

   Public Property ColorCoding() As Color
       Get
           Return _ColorCoding
       End Get
       Set(ByVal value As Color)
           _ColorCoding = value
       End Set
   End Property
   Private _ColorCoding As Color

   Public Property Archived() As Boolean
       Get
           Return _Archived
       End Get
       Set(ByVal value As Boolean)
           _Archived = value
       End Set
   End Property
   Private _Archived As Boolean

   Public Property Type() As RouteTypes
       Get
           Return _Type
       End Get
       Set(ByVal value As RouteTypes)
           _Type = value
       End Set
   End Property
   Private _Type As RouteTypes

   ''' <summary>
   ''' The setter replaces the whole list, so code holding the old list reference no longer sees the
   ''' route's current zones.
   ''' </summary>
   Public Property OccupiedZones() As List(Of OccupiedZone)
       Get
           Return _OccupiedZones
       End Get
       Set(ByVal value As List(Of OccupiedZone))
           _OccupiedZones = value
       End Set
   End Property
   Private _OccupiedZones As List(Of OccupiedZone)

   Public Property Active() As Boolean
       Get
           Return _Active
       End Get
       Set(ByVal value As Boolean)
           _Active = value
       End Set
   End Property
   Private _Active As Boolean

   Public Property LastModified() As DateTime
       Get
           Return _LastModified
       End Get
       Set(ByVal value As DateTime)
           _LastModified = value
       End Set
   End Property
   Private _LastModified As DateTime

   Public Property LastModifiedBy() As Guid
       Get
           Return _LastModifiedBy
       End Get
       Set(ByVal value As Guid)
           _LastModifiedBy = value
       End Set
   End Property
   Private _LastModifiedBy As Guid

   ''' <summary>
   ''' SyncVersion, LastModified and LastModifiedBy are plain stored values; nothing in this class
   ''' updates them when other properties change.
   ''' </summary>
   Public Property SyncVersion() As Long
       Get
           Return _SyncVersion
       End Get
       Set(ByVal value As Long)
           _SyncVersion = value
       End Set
   End Property
   Private _SyncVersion As Long

End Class
