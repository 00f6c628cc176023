''' <summary>
''' Records one miscellaneous compensation entry tied to an order and a user: the user's role, a
''' description, a numeric Value, the kind of compensation, and audit, archive and sync fields. It
''' only holds data; nothing here validates or computes anything.
''' </summary>
<Serializable()> _
Public Class UserMiscCompensation
    ''' <summary>
    ''' Both enums start with None at 0, so a new instance reads None for UserRole and Type until
    ''' they are set.
    ''' </summary>
    Public Enum UserRoles
        None = 0
        Dispatcher = 1
        Driver = 2
    End Enum

    Public Enum TypesOfCompensation
        None = 0
        Money = 1
        Time = 2
    End Enum

    Public Property ID() As Guid
        Get
            Return _ID
        End Get
        Set(ByVal value As Guid)
            _ID = value
        End Set
    End Property
    Private _ID As Guid

    Public Property OrderID() As Guid
        Get
            Return _OrderID
        End Get
        Set(ByVal value As Guid)
            _OrderID = value
        End Set
    End Property
    Private _OrderID As Guid

    Public Property UserID() As Guid
        Get
            Return _UserID
        End Get
        Set(ByVal value As Guid)
            _UserID = value
        End Set
    End Property
    Private _UserID As Guid

    Public Property UserRole() As UserRoles
        Get
            Return _UserRole
        End Get
        Set(ByVal value As UserRoles)
            _UserRole = value
        End Set
    End Property
    Private _UserRole As UserRoles

    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property
    Private _Description As String


    ''' <summary>
    ''' Value is a plain Double; this class neither ties its unit to Type nor checks its sign or
    ''' range.
    ''' </summary>
    Public Property Value() As Double
        Get
            Return _Value
        End Get
        Set(ByVal value As Double)
            _Value = value
        End Set
    End Property
    Private _Value As Double


    Public Property Type() As TypesOfCompensation
        Get
            Return _Type
        End Get
        Set(ByVal value As TypesOfCompensation)
            _Type = value
        End Set
    End Property
    Private _Type As TypesOfCompensation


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
    ''' CreationDate and LastModified are independent settable values; neither is filled in
    ''' automatically.
    ''' </summary>
    Public Property CreationDate() As DateTime
        Get
            Return _CreationDate
        End Get
        Set(ByVal value As DateTime)
            _CreationDate = value
        End Set
    End Property
    Private _CreationDate As DateTime

    Public Property Archived() As Boolean
        Get
            Return _Archived
        End Get
        Set(ByVal value As Boolean)
            _Archived = value
        End Set
    End Property
    Private _Archived As Boolean

    ''' <summary>
    ''' SyncVersion is only stored here; the class never changes it itself.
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
