''' <summary>
''' Holds one configurable field: its storage column name, a display label, an active flag and a
''' value kept in one of four typed slots. All four slots exist at the same time, but ValueAsObject
''' returns just one of them, chosen by the prefix of DatabaseColumnName. So the column name decides
''' which setter's value is read back as an object. Because the class is marked Serializable, the
''' unused slots are serialized along with the one in use.
''' </summary>
<Serializable()> Public Class UserDefinedField

    ''' <summary>
    ''' Starts at 1, so Shipments is 1, Customers 2, Vehicles 3 and Users 4; no field of this class
    ''' holds a RecordTypes value.
    ''' </summary>
    Public Enum RecordTypes
        Shipments = 1
        Customers
        Vehicles
        Users
    End Enum

#Region " Fields "

    Private _DatabaseColumnName As String
    Private _Label As String
    Private _IsActive As Boolean

    Private _ValueAsString As String
    Private _ValueAsDouble As Double
    Private _ValueAsBoolean As Boolean
    Private _ValueAsDate As Date

#End Region

#Region " Methods "

#End Region

#Region " Properties "

    Public Property DatabaseColumnName() As String
        Get
            Return _DatabaseColumnName
        End Get
        Set(ByVal value As String)
            _DatabaseColumnName = value
        End Set
    End Property

    Public Property Label() As String
        Get
            Return _Label
        End Get
        Set(ByVal value As String)
            _Label = value
        End Set
    End Property

    Public Property IsActive() As Boolean
        Get
            Return _IsActive
        End Get
        Set(ByVal value As Boolean)
            _IsActive = value
        End Set
    End Property

    Public Property ValueAsString() As String
        Get
            Return _ValueAsString
        End Get
        Set(ByVal value As String)
            _ValueAsString = value
        End Set
    End Property

    Public Property ValueAsDouble() As Double
        Get
            Return _ValueAsDouble
        End Get
        Set(ByVal value As Double)
            _ValueAsDouble = value
        End Set
    End Property

    Public Property ValueAsBoolean() As Boolean
        Get
            Return _ValueAsBoolean
        End Get
        Set(ByVal value As Boolean)
            _ValueAsBoolean = value
        End Set
    End Property

    Public Property ValueAsDate() As Date
        Get
            Return _ValueAsDate
        End Get
        Set(ByVal value As Date)
            _ValueAsDate = value
        End Set
    End Property

    ''' <summary>
    ''' Picks a slot by the column name's prefix: "String" gives ValueAsString, "Bool"
    ''' ValueAsBoolean, "Decimal" the Double slot and "DateTime" ValueAsDate. For example,
    ''' "DecimalCost" returns ValueAsDouble. None of the four prefixes begins another, so at most
    ''' one test matches. With no match, the initial value is returned. DatabaseColumnName must be
    ''' set first, because StartsWith throws on Nothing.
    ''' </summary>
    Public ReadOnly Property ValueAsObject() As Object
        Get

            'get the current value
            Dim objReturn As Object = ""

            If Me.DatabaseColumnName.StartsWith("String") Then
                objReturn = Me.ValueAsString
            End If
            If Me.DatabaseColumnName.StartsWith("Bool") Then
                objReturn = Me.ValueAsBoolean
            End If
            If Me.DatabaseColumnName.StartsWith("Decimal") Then
                objReturn = Me.ValueAsDouble
            End If
            If Me.DatabaseColumnName.StartsWith("DateTime") Then
                objReturn = Me.ValueAsDate
            End If

            Return objReturn

        End Get
    End Property

#End Region

#Region " Events "

#End Region

End Class
