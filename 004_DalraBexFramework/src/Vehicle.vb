' Holds a vehicle record: its ID and branch text through IBranchable, descriptive fields, a
' picture and its maintenance history. The picture is kept only as PNG bytes; each read decodes a
' new Image and each write re-encodes it. MaintenanceDue checks every history item against the
' current Odometer and today's date to pick the items that are due. The constructor creates an
' empty history list because MaintenanceDue iterates that list and needs it to be non-Nothing.
Imports System.ComponentModel
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging

<Serializable()> _
Public Class Vehicle
    Implements IBranchable

    Private _ID As Guid
    Private _VehicleType As VehicleType
    Private _Capacity As String
    Private _FleetIDNumber As String
    ''' <summary>
    ''' MaintenanceDue compares this reading with each item's last mileage plus its interval.
    ''' </summary>
    Private _Odometer As Integer
    Private _VIN As String
    Private _LicensePlateNumber As String
    Private _Comments As String
    Private _Make As String
    Private _Model As String
    Private _Year As Integer
    Private _OwnedBy As String
    Private _IsCompanyVehicle As Boolean
    Private _Capabilities As String
    Private _MaintenanceHistory As List(Of VehicleMaintenanceHistory)
    Private _Archived As Boolean
    Private _LastModified As DateTime
    Private _Created As DateTime
    Private _LastModifiedBy As Guid
    Private _SyncVersion As Long
    ''' <summary>
    ''' The only store for Picture; Nothing means the vehicle has no picture.
    ''' </summary>
    Private _PictureBytes As Byte()
    Public Property ID As Guid Implements IBranchable.ID
        Get
            Return _ID
        End Get
        Set(ByVal value As Guid)
            _ID = value
        End Set
    End Property
    Public Event Created(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event Changed(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Each read returns a new Image, owned by the caller, or Nothing when no bytes are stored.
    ''' </summary>
    Public Property Picture As Image
        Get
            Dim result As Image = Nothing
            If _PictureBytes IsNot Nothing Then
                ' The stream stays open for the image's life, as Image.FromStream requires.
                result = Image.FromStream(New MemoryStream(_PictureBytes))
            End If
            Return result
        End Get
        Set(value As Image)
            ' Assigning Nothing clears the stored picture.
            If value Is Nothing Then
                _PictureBytes = Nothing
            Else
                Using ms As New MemoryStream
                    ' Whatever format the source image had, it is re-encoded and stored as PNG.
                    value.Save(ms, ImageFormat.Png)
                    _PictureBytes = ms.ToArray()
                End Using
            End If
        End Set
    End Property
    Private _Branches As String
    Public Property Branches As String Implements IBranchable.Branches
        Get
            Return _Branches
        End Get
        Set(value As String)
            _Branches = value
        End Set
    End Property

    Public Property VehicleType As VehicleType
        Get
            Return _VehicleType
        End Get
        Set(value As VehicleType)
            _VehicleType = value
        End Set
    End Property

    Public Property Capacity As String
        Get
            Return _Capacity
        End Get
        Set(value As String)
            _Capacity = value
        End Set
    End Property

    Public Property FleetIDNumber As String
        Get
            Return _FleetIDNumber
        End Get
        Set(value As String)
            _FleetIDNumber = value
        End Set
    End Property

    Public Property Odometer As Integer
        Get
            Return _Odometer
        End Get
        Set(value As Integer)
            _Odometer = value
        End Set
    End Property

    Public Property VIN As String
        Get
            Return _VIN
        End Get
        Set(value As String)
            _VIN = value
        End Set
    End Property

    Public Property LicensePlateNumber As String
        Get
            Return _LicensePlateNumber
        End Get
        Set(value As String)
            _LicensePlateNumber = value
        End Set
    End Property

    Public Property Comments As String
        Get
            Return _Comments
        End Get
        Set(value As String)
            _Comments = value
        End Set
    End Property

    Public Property Make As String
        Get
            Return _Make
        End Get
        Set(value As String)
            _Make = value
        End Set
    End Property

    Public Property Model As String
        Get
            Return _Model
        End Get
        Set(value As String)
            _Model = value
        End Set
    End Property

    Public Property Year As Integer
        Get
            Return _Year
        End Get
        Set(value As Integer)
            _Year = value
        End Set
    End Property

    Public Property OwnedBy As String
        Get
            Return _OwnedBy
        End Get
        Set(value As String)
            _OwnedBy = value
        End Set
    End Property

    Public Property IsCompanyVehicle As Boolean
        Get
            Return _IsCompanyVehicle
        End Get
        Set(value As Boolean)
            _IsCompanyVehicle = value
        End Set
    End Property

    Public Property Capabilities As String
        Get
            Return _Capabilities
        End Get
        Set(value As String)
            _Capabilities = value
        End Set
    End Property

    Public Property MaintenanceHistory As List(Of VehicleMaintenanceHistory)
        Get
            Return _MaintenanceHistory
        End Get
        Set(value As List(Of VehicleMaintenanceHistory))
            _MaintenanceHistory = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a new list on each read. Example: if MileageLastPerformed is 10000, MileageInterval
    ''' is 5000 and Odometer is 15200, the item is due by mileage. If it was last done 100 days ago
    ''' with a DateInterval of 90, it is also due by date, and it is added. When only one of the two
    ''' checks is met, WhicheverComesFirst decides. When neither is met, the item is left out.
    ''' </summary>
    Public ReadOnly Property MaintenanceDue As List(Of VehicleMaintenanceHistory)
        Get
            Dim result As New List(Of VehicleMaintenanceHistory)
            For Each item In _MaintenanceHistory
                Dim itemDue As Boolean = False
                Dim mileageDue As Boolean = False
                Dim dateDue As Boolean = False
                ' Both values are widened to Long before adding, so the sum cannot overflow
                ' Integer. Reaching the target exactly counts as due.
                If (CLng(item.MileageLastPerformed) + CLng(item.MileageInterval)) <= _Odometer Then mileageDue = True
                ' Today is midnight, so the time of day in DateLastPerformed counts: an item done
                ' at 14:00 with a zero interval is not due until the next day.
                If item.DateLastPerformed.AddDays(item.DateInterval) <= Today Then dateDue = True
                If mileageDue And dateDue Then
                    itemDue = True
                ElseIf mileageDue Or dateDue Then
                    itemDue = item.WhicheverComesFirst 'if true, then the item is due. if false, then it isnt
                End If
                If itemDue Then result.Add(item)
            Next
            Return result
        End Get
    End Property

    Public Property Archived As Boolean
        Get
            Return _Archived
        End Get
        Set(value As Boolean)
            _Archived = value
        End Set
    End Property

    Public Property LastModified As Date
        Get
            Return _LastModified
        End Get
        Set(value As Date)
            _LastModified = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by _Created, not by a field named after the property.
    ''' </summary>
    Public Property CreationDate As DateTime
        Get
            Return _Created
        End Get
        Set(value As DateTime)
            _Created = value
        End Set
    End Property

    Public Property LastModifiedBy As Guid
        Get
            Return _LastModifiedBy
        End Get
        Set(value As Guid)
            _LastModifiedBy = value
        End Set
    End Property

    Public Property SyncVersion As Long
        Get
            Return _SyncVersion
        End Get
        Set(value As Long)
            _SyncVersion = value
        End Set
    End Property

    ''' <summary>
    ''' Creating the empty history list here lets MaintenanceDue iterate it on a new vehicle without
    ''' checking for Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        _MaintenanceHistory = New List(Of VehicleMaintenanceHistory)
    End Sub

End Class
