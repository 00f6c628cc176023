''' <summary>
''' Serializable named vehicle category with archive and change-tracking fields, held by Vehicle in
''' its VehicleType property. Besides plain properties, it overrides ToString to return Name, so a
''' list bound to these objects displays their names.
''' </summary>
<Serializable()> Public Class VehicleType

#Region " Constructor "

#End Region

#Region " Fields "

    Private _ID As Guid
    Private _Name As String
    Private _LastModified As DateTime
    Private _LastModifiedBy As Guid
    Private _SyncVersion As Int64
    Private _Archived As Boolean

#End Region

#Region " Methods "

#End Region

#Region " Properties "

    Public Property ID() As Guid
        Get
            Return _ID
        End Get
        Set(ByVal Value As Guid)
            _ID = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    Public Property LastModified() As DateTime
        Get
            Return _LastModified
        End Get
        Set(ByVal Value As DateTime)
            _LastModified = Value
        End Set
    End Property

    Public Property Archived() As Boolean
        Get
            Return _Archived
        End Get
        Set(ByVal Value As Boolean)
            _Archived = Value
        End Set
    End Property

    Public Property LastModifiedBy() As Guid
        Get
            Return _LastModifiedBy
        End Get
        Set(ByVal Value As Guid)
            _LastModifiedBy = Value
        End Set
    End Property

    Public Property SyncVersion As Int64
        Get
            Return _SyncVersion
        End Get
        Set
            _SyncVersion = Value
        End Set
    End Property

#End Region

#Region " Events "

#End Region

    ''' <summary>
    ''' Returns Nothing while Name is unset, since _Name starts without a value.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.Name
    End Function


    ''' <summary>
    ''' Uses the same sender and EventArgs signature as the Created and Changed events on Vehicle
    ''' and VehicleMaintenance.
    ''' </summary>
    Public Event Created(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Changed(ByVal sender As Object, ByVal e As EventArgs)

End Class
